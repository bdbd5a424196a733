' Rounds decimal values by the rule that a serialized calculation-settings string stores for a
' setting item ID. Entry overloads take a dictionary or explicit arguments, parse the settings
' with Get計算設定List, and resolve the rule label with Get端数処理設定 or Get端数処理設定For明細種別. They then hand
' the label to one of two engines, the VB6-style Get端数処理計算結果VB6 or the sign-aware Get端数処理計算結果,
' both of which end in SkStringMath.HasuSyori. An integer mode picks the engine and whether
' negatives are rounded on their absolute value. Instance state is a lazily created skmath and a
' per-unit digit count that Get諸雑費有効桁 sets from lstRow_KeisanSettei_Meisai.
Imports H2Classes.Model
Imports SkClasses.Common.SkStringMath

''' <summary>
''' Results come back through ByRef parameters. The Boolean return of the calculation overloads is
''' True only when a rule was applied. It is False when no rule is found, with the result set to the
''' original value, and also when an exception is caught, with the result set to 0 and the message
''' filled in.
''' </summary>
Public Class HasuKeisan
    ''' <summary>
    ''' Shared SkStringMath instance, created on first use by the methods that test it for Nothing.
    ''' Several helpers declare a local instance of the same name instead. Get算定単位当りの処理 uses this
    ''' field without that test, so it depends on a dispatcher having created it first.
    ''' </summary>
    Dim skmath As SkStringMath

    ''' <summary>
    ''' 計算設定明細
    ''' </summary>
    ''' <returns></returns>
    Public Property lstRow_KeisanSettei_Meisai As SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of Row_KeisanSettei_Meisai)

    ''' <summary>
    ''' Significant-digit count used by both Get算定単位当りの処理 overloads. It stays at 4 until Get諸雑費有効桁
    ''' changes it, and a changed value persists for later calls on the same instance.
    ''' </summary>
    Private int諸雑費有効桁 As Integer = 4

    ''' <summary>
    ''' Generic-dictionary entry point. Each missing key is added with a default before use, so all
    ''' six entries always exist, and they are then handed to the six-argument overloads whose ByRef
    ''' parameters carry the result and message. It reads the key マイナス数量端数処理, defaulting to False,
    ''' and forwards that Object as it is, without the integer mapping the other two dictionary
    ''' overloads apply.
    ''' </summary>
    Public Function 端数処理計算(ByRef gdicPrm As Dictionary(Of String, Object)) As Boolean
        Try
            If gdicPrm.ContainsKey("設定項目ID") = False Then gdicPrm.Add("設定項目ID", "")
            If gdicPrm.ContainsKey("数値") = False Then gdicPrm.Add("数値", 0.0)
            If gdicPrm.ContainsKey("マイナス数量端数処理") = False Then gdicPrm.Add("マイナス数量端数処理", False)
            If gdicPrm.ContainsKey("Data") = False Then gdicPrm.Add("Data", "")
            If gdicPrm.ContainsKey("結果") = False Then gdicPrm.Add("結果", 0D)
            If gdicPrm.ContainsKey("ErrorMessage") = False Then gdicPrm.Add("ErrorMessage", "")
            Return Me.端数処理計算(gdicPrm("設定項目ID"),
                           gdicPrm("数値"),
                           gdicPrm("Data"),
                           gdicPrm("マイナス数量端数処理"),
                           gdicPrm("結果"),
                           gdicPrm("ErrorMessage"))
        Catch ex As Exception
            ' The ! form is a dictionary lookup by the literal key ErrorMessage; assigning through
            ' the indexer stores the message whether or not the key existed yet.
            gdicPrm!ErrorMessage = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Scripting.Dictionary entry point. Unlike the generic overload above, it reads the key
    ''' マイナス数値端数処理 and normalizes it to an integer mode. It also adds a 設定値 entry and calls the
    ''' with設定値 path, so the rule text actually used is returned as well.
    ''' </summary>
    Public Function 端数処理計算(ByRef sdicPrm As Scripting.Dictionary) As Boolean
        Try
            Dim int_マイナス数量端数処理 As Integer
            If sdicPrm.Exists("設定項目ID") = False Then sdicPrm.Add("設定項目ID", "")
            If sdicPrm.Exists("数値") = False Then sdicPrm.Add("数値", 0.0)
            ' A missing mode key yields 0, which later selects the VB6-style engine.
            If sdicPrm.Exists("マイナス数値端数処理") = False Then
                int_マイナス数量端数処理 = 0
            Else
                ' Select Case compares the stored value loosely: Boolean False and integer 0 both
                ' match Case False, and True matches Case -1 because True converts to -1. Example:
                ' True becomes 1 (sign-aware engine, negatives rounded on their absolute value), 2
                ' stays 2 (sign-aware engine, sign kept), and anything else becomes 0.
                Select Case sdicPrm("マイナス数値端数処理")
                    Case False
                        int_マイナス数量端数処理 = 0
                    Case 0, 2
                        ' Only 0 or 2 can reach here, and 0 was already caught by Case False, so
                        ' in practice this copies 2.
                        int_マイナス数量端数処理 = sdicPrm("マイナス数値端数処理")
                    Case -1, 1
                        int_マイナス数量端数処理 = 1
                    Case Else
                        int_マイナス数量端数処理 = 0
                End Select
            End If
            If sdicPrm.Exists("Data") = False Then sdicPrm.Add("Data", "")
            If sdicPrm.Exists("結果") = False Then sdicPrm.Add("結果", 0.0)
            If sdicPrm.Exists("ErrorMessage") = False Then sdicPrm.Add("ErrorMessage", "")
            If sdicPrm.Exists("設定値") = False Then sdicPrm.Add("設定値", "")

            ' Passes the normalized integer rather than the raw entry, so the Integer overload of
            ' 端数処理計算with設定値 is the one called.
            Return Me.端数処理計算with設定値(sdicPrm("設定項目ID"),
                                            sdicPrm("数値"),
                                            sdicPrm("Data"),
                                            int_マイナス数量端数処理,
                                            sdicPrm("結果"),
                                            sdicPrm("ErrorMessage"),
                                            sdicPrm("設定値"))
        Catch ex As Exception
            sdicPrm!ErrorMessage = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same flow as the Scripting.Dictionary overload, applied to a generic dictionary. Defaults
    ''' are added for missing keys, and the mode under マイナス数値端数処理 goes through the same mapping to
    ''' 0, 1 or 2. The with設定値 path then fills 設定値 with the rule text used.
    ''' </summary>
    Public Function 端数処理計算genericDic(ByRef gdicPrm As Dictionary(Of String, Object)) As Boolean
        Try
            If gdicPrm.ContainsKey("設定項目ID") = False Then gdicPrm.Add("設定項目ID", "")
            If gdicPrm.ContainsKey("数値") = False Then gdicPrm.Add("数値", 0.0)

            Dim int_マイナス数量端数処理 As Integer
            If gdicPrm.ContainsKey("マイナス数値端数処理") = False Then
                int_マイナス数量端数処理 = 0
            Else
                Select Case gdicPrm("マイナス数値端数処理")
                    Case False
                        int_マイナス数量端数処理 = 0
                    Case 0, 2
                        int_マイナス数量端数処理 = gdicPrm("マイナス数値端数処理")
                    Case -1, 1
                        int_マイナス数量端数処理 = 1
                    Case Else
                        int_マイナス数量端数処理 = 0
                End Select
            End If
            If gdicPrm.ContainsKey("Data") = False Then gdicPrm.Add("Data", "")
            If gdicPrm.ContainsKey("結果") = False Then gdicPrm.Add("結果", 0.0)
            If gdicPrm.ContainsKey("ErrorMessage") = False Then gdicPrm.Add("ErrorMessage", "")
            If gdicPrm.ContainsKey("設定値") = False Then gdicPrm.Add("設定値", "")

            ' As above, passing the converted integer fixes the overload choice at compile time.
            Return Me.端数処理計算with設定値(gdicPrm("設定項目ID"),
                                            gdicPrm("数値"),
                                            gdicPrm("Data"),
                                            int_マイナス数量端数処理,
                                            gdicPrm("結果"),
                                            gdicPrm("ErrorMessage"),
                                            gdicPrm("設定値"))
        Catch ex As Exception
            gdicPrm!ErrorMessage = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Translates the integer mode into the two flags used by the lower overloads. A mode of -1 or
    ''' 1 rounds negatives on their absolute value, 2 keeps the sign, and 0 sends the value to the
    ''' VB6-style engine. Any other number behaves like 1.
    ''' </summary>
    Public Function 端数処理計算(ByVal str端数処理設定項目ID As String,
                             ByVal OriginalValue As Decimal,
                             ByVal 計算設定データ As String,
                             ByVal マイナス数量端数処理 As Integer,
                             ByRef decResult As Decimal,
                             ByRef strErrorMessage As String) As Boolean

        Dim bln端数処理 As Boolean
        Dim bln位下げ As Boolean

        Select Case マイナス数量端数処理 'True
            Case -1, 1
                bln端数処理 = True
                bln位下げ = False
            Case 2 'False
                bln端数処理 = False
                bln位下げ = False
            Case 0 '設定しない
                bln端数処理 = False
                bln位下げ = True
            Case Else
                bln端数処理 = True
                bln位下げ = False
        End Select

        ' Only mode 0 sets 位下げ, so the VB6 path never receives the sign flag; every other mode
        ' reaches the Boolean overload.
        If bln位下げ = True Then
            Return 端数処理計算VB6(str端数処理設定項目ID, OriginalValue, 計算設定データ, decResult, strErrorMessage)
        Else
            Return 端数処理計算(str端数処理設定項目ID, OriginalValue, 計算設定データ, bln端数処理, decResult, strErrorMessage)
        End If


    End Function

    ''' <summary>
    ''' Integer-mode counterpart that also returns, through str設定値, the rule text or formula the
    ''' lower layer resolved; the mode mapping is identical to the overload above.
    ''' </summary>
    Public Function 端数処理計算with設定値(ByVal str端数処理設定項目ID As String,
                                    ByVal OriginalValue As Decimal,
                                    ByVal 計算設定データ As String,
                                    ByVal マイナス数量端数処理 As Integer,
                                    ByRef decResult As Decimal,
                                    ByRef strErrorMessage As String,
                                    ByRef str設定値 As String) As Boolean

        Dim bln端数処理 As Boolean
        Dim bln位下げ As Boolean

        Select Case マイナス数量端数処理
            Case -1, 1
                bln端数処理 = True
                bln位下げ = False
            Case 2
                bln端数処理 = False
                bln位下げ = False
            Case 0 '設定しない
                bln端数処理 = False
                bln位下げ = True
            Case Else
                bln端数処理 = True
                bln位下げ = False
        End Select

        If bln位下げ = True Then
            Return 端数処理計算VB6with設定値(str端数処理設定項目ID, OriginalValue, 計算設定データ, decResult, strErrorMessage, str設定値)
        Else
            Return 端数処理計算with設定値(str端数処理設定項目ID, OriginalValue, 計算設定データ, bln端数処理, decResult, strErrorMessage, str設定値)
        End If

    End Function

    ''' <summary>
    ''' VB6-style path for mode 0. It resolves the rule label for the item ID and applies it through
    ''' the private two-argument Get端数処理計算結果VB6, which has no sign handling of its own.
    ''' </summary>
    Public Function 端数処理計算VB6(ByVal str端数処理設定項目ID As String,
                             ByVal OriginalValue As Decimal,
                             ByVal 計算設定データ As String,
                             ByRef decResult As Decimal,
                             ByRef strErrorMessage As String) As Boolean
        Try

            ' Empty settings data leaves nothing to look up, so the value is returned unchanged
            ' with False and strErrorMessage is left as it was.
            If String.IsNullOrEmpty(計算設定データ) Then
                decResult = OriginalValue
                Return False
            End If

            Dim lst計算設定明細 As List(Of Row_KeisanSettei_Meisai) = Get計算設定List(計算設定データ)
            Dim str端数処理設定値 As String = Get端数処理設定(str端数処理設定項目ID, lst計算設定明細)

            ' A missing or blank label is treated the same as empty settings, including a label
            ' that could only have been found through the ID fallbacks of Get端数処理設定.
            If String.IsNullOrWhiteSpace(str端数処理設定値) Then
                decResult = OriginalValue
                Return False
            End If

            '数量計算を目的として、符号処理とvb6時代の位下げ処理を行い
            decResult = Get端数処理計算結果VB6(OriginalValue, str端数処理設定値)

            Return True

        Catch ex As Exception
            ' Any failure zeroes the result rather than keeping the original. This includes an
            ' unsupported label, which the rule engine raises as ArgumentException.
            decResult = 0
            strErrorMessage = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Like 端数処理計算VB6, except that the four unit-price item IDs listed below are resolved per value
    ''' by Get端数処理設定For明細種別. str設定値 reports the label or formula that was used.
    ''' </summary>
    Public Function 端数処理計算VB6with設定値(ByVal str端数処理設定項目ID As String,
                                     ByVal OriginalValue As Decimal,
                                     ByVal 計算設定データ As String,
                                     ByRef decResult As Decimal,
                                     ByRef strErrorMessage As String,
                                     ByRef str設定値 As String) As Boolean
        Try

            If String.IsNullOrEmpty(計算設定データ) Then
                decResult = OriginalValue
                str設定値 = String.Empty
                Return False
            End If

            Dim lst計算設定明細 As List(Of Row_KeisanSettei_Meisai) = Get計算設定List(計算設定データ)
            Dim str端数処理設定値 As String

            ' These four unit-price IDs can store a formula or alias in their setting, so their
            ' label depends on OriginalValue. All other IDs have a fixed label, which also becomes
            ' str設定値.
            Select Case str端数処理設定項目ID
                Case "細目_代価表_明細_単価_端数処理",
                     "細目_未設定_明細_単価_端数処理",
                     "別紙明細_代価表_明細_単価_端数処理",
                     "別紙明細_未設定_明細_単価_端数処理"
                    ' Cleared first because Get端数処理設定For明細種別 leaves it untouched when the setting
                    ' is not found or says 処理しない.
                    str設定値 = String.Empty
                    str端数処理設定値 = Get端数処理設定For明細種別(str端数処理設定項目ID, lst計算設定明細, OriginalValue, str設定値)
                Case Else
                    str端数処理設定値 = Get端数処理設定(str端数処理設定項目ID, lst計算設定明細)
                    str設定値 = str端数処理設定値
            End Select


            ' For the formula IDs, a formula whose evaluation came back empty has already been
            ' turned into the label 処理しない, so it reaches the rule engine instead of stopping here.
            If String.IsNullOrWhiteSpace(str端数処理設定値) Then
                decResult = OriginalValue
                Return False
            End If

            '数量計算を目的として、符号処理とvb6時代の位下げ処理を行い
            decResult = Get端数処理計算結果VB6(OriginalValue, str端数処理設定値)

            Return True

        Catch ex As Exception
            decResult = 0
            strErrorMessage = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 契約書等に記載する計算設定を使用して端数処理を行う。
    ''' </summary>
    ''' <param name="str端数処理設定項目ID"></param>
    ''' <param name="OriginalValue"></param>
    ''' <param name="計算設定データ"></param>
    ''' <param name="マイナス数量端数処理"></param>
    ''' <param name="decResult"></param>
    ''' <param name="strErrorMessage"></param>
    ''' <returns></returns>
    Public Function 端数処理計算(ByVal str端数処理設定項目ID As String,
                             ByVal OriginalValue As Decimal,
                             ByVal 計算設定データ As String,
                             ByVal マイナス数量端数処理 As Boolean,
                             ByRef decResult As Decimal,
                             ByRef strErrorMessage As String) As Boolean
        Try
            ' Return convention matches 端数処理計算VB6: empty data or a blank label gives the original
            ' value and False, and an exception gives 0 and False.
            If String.IsNullOrEmpty(計算設定データ) Then
                decResult = OriginalValue
                Return False
            End If

            Dim lst計算設定明細 As List(Of Row_KeisanSettei_Meisai) = Get計算設定List(計算設定データ)
            Dim str端数処理設定値 As String = Get端数処理設定(str端数処理設定項目ID, lst計算設定明細)

            If String.IsNullOrWhiteSpace(str端数処理設定値) Then
                decResult = OriginalValue
                Return False
            End If

            ' Unlike the VB6 path, this engine strips the sign itself when マイナス数量端数処理 is True. For
            ' example, -1234.5 is rounded as 1234.5 and the rounded result is negated.
            decResult = Get端数処理計算結果(OriginalValue, str端数処理設定値, マイナス数量端数処理)

            Return True
        Catch ex As Exception
            decResult = 0
            strErrorMessage = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Boolean-flag counterpart of 端数処理計算VB6with設定値. It does the same label resolution and str設定値
    ''' reporting, followed by the sign-aware engine.
    ''' </summary>
    Public Function 端数処理計算with設定値(ByVal str端数処理設定項目ID As String,
                                    ByVal OriginalValue As Decimal,
                                    ByVal 計算設定データ As String,
                                    ByVal マイナス数量端数処理 As Boolean,
                                    ByRef decResult As Decimal,
                                    ByRef strErrorMessage As String,
                                    ByRef str設定値 As String) As Boolean
        Try
            If String.IsNullOrEmpty(計算設定データ) Then
                decResult = OriginalValue
                str設定値 = String.Empty
                Return False
            End If

            Dim lst計算設定明細 As List(Of Row_KeisanSettei_Meisai) = Get計算設定List(計算設定データ)
            Dim str端数処理設定値 As String

            Select Case str端数処理設定項目ID
                Case "細目_代価表_明細_単価_端数処理",
                     "細目_未設定_明細_単価_端数処理",
                     "別紙明細_代価表_明細_単価_端数処理",
                     "別紙明細_未設定_明細_単価_端数処理"
                    str設定値 = String.Empty
                    str端数処理設定値 = Get端数処理設定For明細種別(str端数処理設定項目ID, lst計算設定明細, OriginalValue, str設定値)
                Case Else
                    str端数処理設定値 = Get端数処理設定(str端数処理設定項目ID, lst計算設定明細)
                    str設定値 = str端数処理設定値
            End Select

            If String.IsNullOrWhiteSpace(str端数処理設定値) Then
                decResult = OriginalValue
                Return False
            End If

            decResult = Get端数処理計算結果(OriginalValue, str端数処理設定値, マイナス数量端数処理)

            Return True
        Catch ex As Exception
            decResult = 0
            strErrorMessage = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Variant for callers that already hold the rule label. It does no settings parsing or ID
    ''' lookup, only the integer mode mapping shared with the ID-based overloads, and then calls the
    ''' chosen engine directly.
    ''' </summary>
    Public Function 端数処理計算(ByVal OriginalValue As Decimal,
                             ByVal 端数処理設定値 As String,
                             ByVal マイナス数量端数処理 As Integer,
                             ByRef decResult As Decimal,
                             ByRef strErrorMessage As String) As Boolean
        Try


            ' A blank label returns the original value with False, while an unknown label raises
            ' inside the engine and ends in the catch with a result of 0.
            If String.IsNullOrWhiteSpace(端数処理設定値) Then
                decResult = OriginalValue
                Return False
            End If

            Dim bln端数処理 As Boolean
            Dim bln位下げ As Boolean

            Select Case マイナス数量端数処理
                Case -1, 1
                    bln端数処理 = True
                    bln位下げ = False
                Case 2
                    bln端数処理 = False
                    bln位下げ = False
                Case 0 '設定しない
                    bln端数処理 = False
                    bln位下げ = True
                Case Else
                    bln端数処理 = True
                    bln位下げ = False
            End Select

            If bln位下げ = True Then
                decResult = Get端数処理計算結果VB6(OriginalValue, 端数処理設定値)
            Else
                decResult = Get端数処理計算結果(OriginalValue, 端数処理設定値, bln端数処理)
            End If


            Return True
        Catch ex As Exception
            decResult = 0
            strErrorMessage = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Label-only variant with a Boolean flag, always using the sign-aware engine.
    ''' </summary>
    Public Function 端数処理計算(ByVal OriginalValue As Decimal,
                             ByVal 端数処理設定値 As String,
                             ByVal マイナス数量端数処理 As Boolean,
                             ByRef decResult As Decimal,
                             ByRef strErrorMessage As String) As Boolean
        Try
            If String.IsNullOrWhiteSpace(端数処理設定値) Then
                decResult = OriginalValue
                Return False
            End If

            decResult = Get端数処理計算結果(OriginalValue, 端数処理設定値, マイナス数量端数処理)


            Return True
        Catch ex As Exception
            decResult = 0
            strErrorMessage = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 計算設定データから端数処理設定を取得
    ''' </summary>
    ''' <param name="str端数処理設定項目ID"></param>
    ''' <param name="lst計算設定明細"></param>
    ''' <returns></returns>
    Private Function Get端数処理設定(ByVal str端数処理設定項目ID As String, ByVal lst計算設定明細 As List(Of Row_KeisanSettei_Meisai)) As String

        ' Looks up a label by 名称_ID. An empty or absent list yields an empty string, which callers
        ' treat as no rule.
        If lst計算設定明細 Is Nothing Then Return ""
        If lst計算設定明細.Count = 0 Then Return ""

        ' When several rows share the ID, only the first one's 設定値 is used.
        Dim arr_端数処理設定 As Row_KeisanSettei_Meisai() =
            lst計算設定明細.Where(Function(x) x.名称_ID = str端数処理設定項目ID).ToArray

        If arr_端数処理設定.FirstOrDefault Is Nothing Then
            ' Each list is wrapped in semicolons and the ID is tested as ;ID;, so only whole IDs
            ' match, not fragments of longer IDs. Example: 内訳_共通仮設費_含右大_N階層_明細_単価_端数処理 is retried
            ' as 内訳_共通仮設費_明細_単価_端数処理. If that is absent too, it is retried as 内訳_明細_単価_端数処理, which
            ' matches neither list and ends the recursion with an empty string.
            Dim str_含右大_N階層 As String = ";内訳_含右大_N階層_明細_単価_端数処理;内訳_左大_N階層_明細_単価_端数処理;内訳_共通仮設費_含右大_N階層_明細_単価_端数処理;内訳_共通仮設費_左大_N階層_明細_単価_端数処理;内訳_含右大_N階層_表題_合計_端数処理;内訳_左大_N階層_表題_合計_端数処理;内訳_共通仮設費_含右大_N階層_表題_合計_端数処理;内訳_共通仮設費_左大_N階層_表題_合計_端数処理;"
            Dim str_共通仮設費 As String = ";内訳_共通仮設費_明細_単価_端数処理;内訳_共通仮設費_表題_合計_端数処理;"
            If str_含右大_N階層.Contains(";" & str端数処理設定項目ID & ";") = True Then
                ' Both markers are removed, so the _含右大_N階層 and _左大_N階層 variants of an ID share
                ' one fallback ID.
                Dim str置き換え後ID As String = str端数処理設定項目ID.Replace("_含右大_N階層", "").Replace("_左大_N階層", "")
                Return Get端数処理設定(str置き換え後ID, lst計算設定明細)
            ElseIf str_共通仮設費.Contains(";" & str端数処理設定項目ID & ";") = True Then
                Dim str置き換え後ID As String = str端数処理設定項目ID.Replace("_共通仮設費", "")
                Return Get端数処理設定(str置き換え後ID, lst計算設定明細)
            Else
                Return ""
            End If
        Else
            Return arr_端数処理設定.FirstOrDefault.設定値
        End If

    End Function

    ''' <summary>
    ''' Resolves the label for the four unit-price IDs. A row can hold a literal label, 計算式 with a
    ''' formula in 条件式, or an alias name that Kihon_ViewModel_明細種類別端数処理 expands into a formula.
    ''' Formulas are evaluated against the value to produce the label, and str設定値 receives the
    ''' formula or the raw setting. An exception is swallowed and the function falls through to its
    ''' end, returning Nothing, which the callers' IsNullOrWhiteSpace check treats as no rule.
    ''' </summary>
    Private Function Get端数処理設定For明細種別(ByVal str端数処理設定項目ID As String,
                                      ByVal lst計算設定明細 As List(Of Row_KeisanSettei_Meisai),
                                      OriginalValue As Decimal,
                                      ByRef str設定値 As String) As String

        If lst計算設定明細 Is Nothing Then Return ""
        If lst計算設定明細.Count = 0 Then Return ""

        Try
            Dim [set] As Row_KeisanSettei_Meisai =
            lst計算設定明細.Where(Function(x) x.名称_ID = str端数処理設定項目ID).FirstOrDefault
            ' No row for the ID returns an empty string without touching str設定値.
            If [set] Is Nothing Then Return ""

            Dim vm As New Kihon_ViewModel_明細種類別端数処理

            Dim str計算式 As String

            Dim strresult As String
            Select Case [set].設定値
                ' The formula is evaluated on the signed OriginalValue, whereas the alias branch
                ' below evaluates on the absolute value.
                Case "計算式"
                    str計算式 = [set].条件式
                    str設定値 = [set].条件式
                    strresult = vm.Get端数処理For処理数値(str計算式, OriginalValue)
                    ' A non-blank formula that yields no label becomes 処理しない, so the value passes
                    ' through rather than being reported as having no setting. A blank formula
                    ' with no result stays empty and does count as no setting.
                    If Not String.IsNullOrWhiteSpace(str計算式) And
                       strresult = "" Then
                        '端数処理計算式有効文字判定で有効でない場合、処理しないとする。
                        strresult = "処理しない"
                    End If

                ' Either spelling is normalized to the single label 処理しない, and str設定値 keeps the
                ' empty value the caller set.
                Case "端数処理しない", "処理しない"
                    Return "処理しない"
                Case Else
                    ' An empty alias expansion means the setting is itself a rule label, and it is
                    ' returned as is.
                    str計算式 = vm.Getエイリアス関数計算式([set].設定値)
                    str設定値 = [set].設定値
                    If str計算式 = "" Then
                        strresult = [set].設定値
                    Else
                        strresult = vm.Get端数処理For処理数値(str計算式, Math.Abs(OriginalValue))
                        If Not String.IsNullOrWhiteSpace(str計算式) And
                       strresult = "" Then
                            '端数処理計算式有効文字判定で有効でない場合、処理しないとする。
                            strresult = "処理しない"
                        End If
                    End If
            End Select

            Return strresult

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Parses the serialized settings into a header object and returns its first detail list; parse
    ''' errors propagate to the caller's catch.
    ''' </summary>
    Private Function Get計算設定List(ByVal 計算設定データ As String) As List(Of Row_KeisanSettei_Meisai)
        Try

            Dim lds As New KeisanSettei_LoadAndSave

            Dim dicPrm As New Dictionary(Of String, Object)
            Dim Row_KeisanSettei_Header As New Row_KeisanSettei_Header

            ' Keisansetei_Read_Main fills the header object passed to it, so the header must exist
            ' before the call.
            lds.Keisansetei_Read_Main(計算設定データ, Row_KeisanSettei_Header)
            Return Row_KeisanSettei_Header.Row_KeisanSettei_Meisai1

        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Public VB6-style rounding for explicit parameters. With 有効桁 above 0, the rounding position
    ''' is derived from the value's integer digit count; otherwise 丸め桁 is used directly. 四捨五入 is
    ''' carried out as add-half-then-truncate instead of being passed to HasuSyori.
    ''' </summary>
    Public Function Get端数処理計算結果VB6(ByVal OriginalValue As Decimal,
                                      ByVal 端数処理方法 As String,
                                      ByVal 丸め桁 As Integer,
                                      ByVal 有効桁 As Integer) As Decimal
        Dim skmath As New SkStringMath
        Dim decResult As Decimal
        Dim int範囲 As Integer
        Dim マイナス数量端数処理 As Integer = 1

        Try

            If String.IsNullOrWhiteSpace(端数処理方法) Then Return OriginalValue
            ' The comparison is against the enum member's name as text, so the label must be
            ' exactly 処理しない.
            If 端数処理方法 = 端数処理.処理しない.ToString("F") Then Return OriginalValue
            ' Zero returns early, which also keeps Math.Log10 below from receiving 0.
            If Convert.ToDouble(OriginalValue) = 0 Then Return OriginalValue

            If 有効桁 > 0 Then
                ' int範囲 is the number of digits before the decimal point, found by flooring log10:
                ' 12345 gives Int(4.09)+1 = 5, while 0.05 gives Int(-1.30)+1 = -1. The position
                ' passed on is 有効桁 - int範囲, so 12345 at three significant digits rounds at -2, and
                ' 0.05 rounds at 4 decimal places.
                int範囲 = Int(Math.Log10(Convert.ToDouble(Math.Abs(OriginalValue)))) + 1
                If 端数処理方法 = "四捨五入" Then
                    端数処理方法 = "切り捨て"
                    ' Half of one unit at the target position is added before truncating. For
                    ' 12345 at three significant digits that is 0.5 * 10^2 = 50, giving 12395,
                    ' which truncates at -2 to 12300. The addition is done in Double and converted
                    ' back with CDec.
                    OriginalValue = CDec(Convert.ToDouble(OriginalValue) + (0.5 * 10 ^ (-有効桁 + int範囲)))
                End If
                decResult = skmath.HasuSyori(端数処理方法, 有効桁 - int範囲, OriginalValue)
            Else
                If 端数処理方法 = "四捨五入" Then
                    端数処理方法 = "切り捨て"
                    ' Same half-unit step at the fixed position: 丸め桁 1 adds 0.05, so 2.46 becomes
                    ' 2.51 and truncates to 2.5.
                    OriginalValue = CDec(Convert.ToDouble(OriginalValue) + (0.5 * 10 ^ (-丸め桁)))
                End If
                decResult = skmath.HasuSyori(端数処理方法, 丸め桁, OriginalValue)
            End If

            If マイナス数量端数処理 = -1 Then
                decResult = decimal.Negate(decResult)
            End If

            Return decResult

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sign-aware rounding for explicit parameters. When the flag is True, a negative value is
    ''' rounded on its absolute value and negated at the end, so -12345 is processed as 12345. The
    ''' method name goes to HasuSyori unchanged, without the add-half conversion for 四捨五入.
    ''' </summary>
    Public Function Get端数処理計算結果(ByVal OriginalValue As Decimal,
                                ByVal 端数処理方法 As String,
                                ByVal 丸め桁 As Integer,
                                ByVal 有効桁 As Integer,
                                ByVal マイナス数量端数処理 As Boolean) As Decimal
        Dim skmath As New SkStringMath
        Dim decResult As Decimal
        Dim int範囲 As Integer
        Dim マイナス数量処理 As Integer = 1

        Try

            If String.IsNullOrWhiteSpace(端数処理方法) Then Return OriginalValue
            If 端数処理方法 = 端数処理.処理しない.ToString("F") Then Return OriginalValue

            If Convert.ToDouble(OriginalValue) = 0 Then Return OriginalValue

            If マイナス数量端数処理 = True Then
                If OriginalValue < 0 Then
                    マイナス数量処理 = -1
                    OriginalValue = Math.Abs(OriginalValue)
                End If
            End If

            ' The digit count is taken after the sign was removed, and Math.Abs keeps Log10
            ' defined when the flag is False and the value is negative.
            If 有効桁 > 0 Then
                int範囲 = Int(Math.Log10(Convert.ToDouble(Math.Abs(OriginalValue)))) + 1
                decResult = skmath.HasuSyori(端数処理方法, 有効桁 - int範囲, OriginalValue)
            Else
                decResult = skmath.HasuSyori(端数処理方法, 丸め桁, OriginalValue)
            End If

            If マイナス数量処理 = -1 Then
                decResult = decimal.Negate(decResult)
            End If

            Return decResult

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Adds 自動位下げ to the sign-aware overload. When it is False, the value is first truncated one
    ''' position finer than the final one, so only the next digit influences the result. Example
    ''' with 切り上げ at 1 decimal: 2.401 is first cut to 2.40, so the result is 2.4 rather than 2.5.
    ''' </summary>
    Public Function Get端数処理計算結果(ByVal OriginalValue As Decimal,
                                ByVal 端数処理方法 As String,
                                ByVal 丸め桁 As Integer,
                                ByVal 有効桁 As Integer,
                                ByVal マイナス数量端数処理 As Boolean,
                                ByVal 自動位下げ As Boolean) As Decimal
        If skmath Is Nothing Then skmath = New SkStringMath
        Dim decResult As Decimal
        Dim int範囲 As Integer
        Dim マイナス数量処理 As Integer = 1

        Try

            If String.IsNullOrWhiteSpace(端数処理方法) Then Return OriginalValue
            If 端数処理方法 = 端数処理.処理しない.ToString("F") Then Return OriginalValue

            If Convert.ToDouble(OriginalValue) = 0 Then Return OriginalValue

            If 自動位下げ = False Then
                Dim int有効桁 As Integer
                ' In significant-digit mode the pre-truncation keeps one extra significant digit.
                ' With 有効桁 0 the count stays 0, so 丸め桁 + 1 is used instead.
                If 有効桁 > 0 Then int有効桁 = 有効桁 + 1 Else int有効桁 = 有効桁
                ' Pre-truncation always strips and restores the sign, so a negative value is cut
                ' on its absolute value whatever flag was passed in.
                OriginalValue = Get端数処理計算結果(OriginalValue, "切り捨て", 丸め桁 + 1, int有効桁, True)
            End If

            ' Sign stripping comes after pre-truncation, so when the flag is True the final
            ' rounding sees the absolute value.
            If マイナス数量端数処理 = True Then
                If OriginalValue < 0 Then
                    マイナス数量処理 = -1
                    OriginalValue = Math.Abs(OriginalValue)
                End If
            End If

            If 有効桁 > 0 Then
                int範囲 = Int(Math.Log10(Convert.ToDouble(Math.Abs(OriginalValue)))) + 1
                decResult = skmath.HasuSyori(端数処理方法, 有効桁 - int範囲, OriginalValue)
            Else
                decResult = skmath.HasuSyori(端数処理方法, 丸め桁, OriginalValue)
            End If

            If マイナス数量処理 = -1 Then
                decResult = decimal.Negate(decResult)
            End If

            Return decResult

        Catch ex As Exception
            Throw
        End Try
    End Function


    ''' <summary>
    ''' VB6版の端数処理の結果を返す
    ''' </summary>
    ''' <param name="OriginalValue"></param>
    ''' <param name="端数処理設定データ"></param>
    ''' <returns></returns>
    Private Function Get端数処理計算結果VB6(ByVal OriginalValue As Decimal, ByVal 端数処理設定データ As String) As Decimal
        ' Rule engine for the VB6-style path. It maps each label to a bracket helper or a fixed
        ' HasuSyori call, and looks up other labels in 端数処理ItemsWith有効桁And五捨五入. Labels starting
        ' with ※ use the table entry for the label without it. Unlike Get端数処理計算結果, it passes the
        ' signed value straight through, and an unknown label raises ArgumentException.
        If skmath Is Nothing Then skmath = New SkStringMath
        Dim マイナス数量処理 As Decimal = 1
        Dim decResult As Decimal

        Select Case 端数処理設定データ

            ' The bracket is chosen on the absolute value, but the signed value is what gets
            ' truncated: 25,678 truncates at -2 and 9,876 at -1.
            Case "10000円以上は100円止め,10000円未満は10円止め"
                If Math.Abs(OriginalValue) >= 10000 Then
                    Get端数処理計算結果VB6 = skmath.HasuSyori("切り捨て", -2, OriginalValue)
                Else
                    Get端数処理計算結果VB6 = skmath.HasuSyori("切り捨て", -1, OriginalValue)
                End If

            Case "100万円以上は1000円未満切り上げ,10万円以上は100円未満切り上げ,1万円以上は10円未満切り上げ"
                Get端数処理計算結果VB6 = Get100万円以上1000円未満切り上げ(OriginalValue)

            ' Two label spellings share one helper, and the helpers below likewise serve every
            ' label listed in their Case.
            Case "100万円以上1万円止め,1万円以上有効3桁",
                 "100万円以上1万円止め,10万円以上1,000円止め"
                Get端数処理計算結果VB6 = Get100万円以上1万円止め1万円以上有効3桁(OriginalValue)

            Case "10万円以上1000円止め,1万円以上有効3桁",
                 "10万円以上1,000円止め,1万円以上100円止め"
                Get端数処理計算結果VB6 = Get10万円以上1000円止め1万円以上有効3桁(OriginalValue)

            Case "百円以上小数第１位切り捨て・百円未満小数第２位切り捨て"
                Get端数処理計算結果VB6 = Get100円以上小数第１位切り捨て百円未満小数第２位切り捨て(OriginalValue)

            Case "百円以上小数第１位切り捨て・百円未満小数第２位切り捨て・十円未満小数第３位切り捨て"
                Get端数処理計算結果VB6 = Get100円以上小数第１位切り捨て百円未満小数第２位切り捨て十円未満小数第3位切り捨て(OriginalValue)

            ' Both the plain and the ※ form of 率あり・率なし truncate at 0 digits; only 算定単位当りの処理
            ' differs by ※, which passes True as its third argument.
            Case "率あり・率なし"
                Get端数処理計算結果VB6 = skmath.HasuSyori("切り捨て", 0, OriginalValue)

            ' The sign flag is False because this engine handles no sign. The third argument False
            ' makes the per-unit helper pre-truncate before rounding up.
            Case "算定単位当りの処理"
                Get端数処理計算結果VB6 = Get算定単位当りの処理(OriginalValue, False, False)

            Case "※率あり・率なし"
                Get端数処理計算結果VB6 = skmath.HasuSyori("切り捨て", 0, OriginalValue)

            Case "※算定単位当りの処理"
                Get端数処理計算結果VB6 = Get算定単位当りの処理(OriginalValue, False, True)

            Case "万円以上有効４桁四捨五入・万円未満有効３桁四捨五入"
                Get端数処理計算結果VB6 = Get万円以上有効４桁四捨五入万円未満有効３桁四捨五入(OriginalValue, False)

            Case "万円以上有効４桁切り捨て・万円未満有効３桁切り捨て"
                Get端数処理計算結果VB6 = Get万円以上有効４桁切り捨て万円未満有効３桁切り捨て(OriginalValue, False)

            Case "10万円以上有効３桁四捨五入,1万円以上は100円未満四捨五入",
                 "10万円以上有効３桁四捨五入,1万円以上は100円未満四捨五入,100円以上は10円未満四捨五入,1円以上は1円未満四捨五入,1円未満は小数第３位四捨五入"
                Get端数処理計算結果VB6 = Get万円以上有効３桁四捨五入１００円以上１０円未満四捨五入(OriginalValue, False)

            Case "100万円以上は1000円未満切り捨て,1000円以上は有効３桁四捨五入,100円以上は10円未満切り捨て",
                 "100万円以上は1000円未満切り捨て,1000円以上は有効３桁四捨五入,100円以上は10円未満切り捨て,1円以上は1円未満切り捨て,1円未満は小数第３位切り捨て"
                Get端数処理計算結果VB6 = Get100万円以上1000円未満切り捨て１００0円以上有効３桁切り捨て１００円未満１円切り捨て(OriginalValue, False)

            Case "100万円以上は1000円未満切り捨て,1000円以上は有効３桁四捨五入,10円以上は10円未満切り捨て",
                 "100万円以上は1000円未満切り捨て,1000円以上は有効３桁四捨五入,10円以上は10円未満切り捨て,1円以上は1円未満切り捨て,1円未満は小数第３位切り捨て"
                Get端数処理計算結果VB6 = Get100万円以上１０００円未満切り捨て１００0円以上有効３桁切り捨て１０円未満１円切り捨て(OriginalValue, False)

            Case "100万円以上1,000円止め,100万円未満100円止め,100円未満1円止め",
                 "100万円以上1000円止め,100万円未満100円止め,100円未満1円止め"
                Get端数処理計算結果VB6 = Get100万円以上1000円止め100万円未満100円止め100円未満1円止め(OriginalValue, False)

            Case "100万円以上1,000円止め,100万円未満100円止め,100円未満切り捨て",
                 "100万円以上1,000円止め,100万円未満100円止め"
                Get端数処理計算結果VB6 = Get100万円以上1000円止め100万円未満100円止め100円未満切り捨て(OriginalValue, False)

            Case Else
                ' A new instance is built on each fallback lookup. It is indexed by the full
                ' label, and each entry supplies the method, positions and flags used below.
                Dim 端数処理ItemsWith有効桁And五捨五入 As New 端数処理ItemsWith有効桁And五捨五入
                If 端数処理ItemsWith有効桁And五捨五入.ContainsKey(端数処理設定データ) = True Then
                    With 端数処理ItemsWith有効桁And五捨五入(端数処理設定データ)
                        ' Entries whose method is 設定しない or 処理しない return the value unchanged.
                        If .端数処理方法 = "設定しない" Then
                            Get端数処理計算結果VB6 = OriginalValue
                        ElseIf .端数処理方法 = "処理しない" Then
                            Get端数処理計算結果VB6 = OriginalValue
                        ' Entries with 端数処理丸め桁 above 10000 are rounded by significant digits
                        ' through the five-argument VB6 overload, honoring the entry's 自動位下げ flag.
                        ' They can be followed by a second rounding to 2 decimal places.
                        ElseIf .端数処理丸め桁 > 10000 Then
                            Get端数処理計算結果VB6 = Get端数処理計算結果VB6(OriginalValue, .端数処理方法, .端数処理丸め桁, .端数処理有効桁, .自動位下げ)
                            If .有効桁処理後に小数第３位四捨五入 = True Then
                                Get端数処理計算結果VB6 = Get端数処理計算結果VB6(Get端数処理計算結果VB6, "四捨五入", 2, 0)
                            End If
                        ' Zero-avoiding mode: if rounding at the entry's position gives 0, the
                        ' position moves one digit finer until the result is non-zero, up to 4
                        ' decimal places. Example with 切り捨て at 0: 0.003 gives 0 at 0, 1 and 2
                        ' places, and 0.003 at 3, where the loop stops.
                        ElseIf .端数処理後ゼロ自動位下げ = True Then
                            Dim int丸め桁 As Integer = .端数処理丸め桁
                            If OriginalValue = 0 Then Return OriginalValue
                            decResult = skmath.HasuSyori(.端数処理方法, int丸め桁, OriginalValue)
                            Do While decResult = 0
                                int丸め桁 = int丸め桁 + 1
                                ' The limit is checked before the next call, so the last position
                                ' tried is 4; a value that is still 0 there is returned as 0.
                                If int丸め桁 > 4 Then
                                    Exit Do
                                End If
                                decResult = skmath.HasuSyori(.端数処理方法, int丸め桁, OriginalValue)
                            Loop
                            Get端数処理計算結果VB6 = decResult
                        Else
                            ' With 自動位下げ the rule is applied once at 丸め桁, through the
                            ' five-argument overload so that 四捨五入 and 五捨五入 get its conversions.
                            If .自動位下げ = True Then
                                Get端数処理計算結果VB6 = Get端数処理計算結果VB6(OriginalValue, .端数処理方法, .端数処理丸め桁, 0, .自動位下げ)
                            Else
                                ' For 切り捨て, a value smaller in magnitude than one unit at 丸め桁 is
                                ' kept unchanged instead of truncating to 0: with 丸め桁 0, 0.7 stays
                                ' 0.7.
                                If .端数処理方法 = "切り捨て" AndAlso
                                    Math.Abs(OriginalValue) < 10 ^ (-.端数処理丸め桁) Then
                                    Get端数処理計算結果VB6 = OriginalValue
                                Else
                                    ' Otherwise the value is first truncated one position finer
                                    ' and then rounded by the five-argument overload. 自動位下げ is
                                    ' passed as True there so that the overload does not truncate
                                    ' a second time.
                                    Get端数処理計算結果VB6 = skmath.HasuSyori("切り捨て", .端数処理丸め桁 + 1, OriginalValue)
                                End If
                                Get端数処理計算結果VB6 = Get端数処理計算結果VB6(Get端数処理計算結果VB6, .端数処理方法, .端数処理丸め桁, 0, True)
                            End If
                        End If
                    End With
                ElseIf 端数処理設定データ.StartsWith("※") Then
                    ' TrimStart removes every leading ※. The entry is then used with the
                    ' zero-avoiding loop, whatever flags the entry itself carries.
                    If 端数処理ItemsWith有効桁And五捨五入.ContainsKey(端数処理設定データ.TrimStart("※")) = True Then
                        With 端数処理ItemsWith有効桁And五捨五入(端数処理設定データ.TrimStart("※"))
                            Dim int丸め桁 As Integer = .端数処理丸め桁
                            If OriginalValue = 0 Then Return OriginalValue
                            decResult = skmath.HasuSyori(.端数処理方法, int丸め桁, OriginalValue)
                            Do While decResult = 0
                                int丸め桁 = int丸め桁 + 1
                                If int丸め桁 > 4 Then
                                    Exit Do
                                End If
                                decResult = skmath.HasuSyori(.端数処理方法, int丸め桁, OriginalValue)
                            Loop
                            Get端数処理計算結果VB6 = decResult
                        End With
                    Else
                        Throw New ArgumentException(String.Format("「{0}」の端数処理計算に対応していません。", 端数処理設定データ))
                    End If
                Else
                    Throw New ArgumentException(String.Format("「{0}」の端数処理計算に対応していません。", 端数処理設定データ))
                End If
        End Select

        If マイナス数量処理 = -1 Then
            Get端数処理計算結果VB6 = decimal.Negate(Get端数処理計算結果VB6)
        End If

    End Function

    ''' <summary>
    ''' Five-argument VB6-style rounding with the same 自動位下げ pre-truncation as the sign-aware
    ''' overload. It maps 四捨五入 to add-half-then-truncate and 五捨五入 to the HasuSyori method JIS四捨五入.
    ''' It leaves the sign alone apart from the pre-truncation step.
    ''' </summary>
    Public Function Get端数処理計算結果VB6(ByVal OriginalValue As Decimal,
                                     ByVal 端数処理方法 As String,
                                     ByVal 丸め桁 As Integer,
                                     ByVal 有効桁 As Integer,
                                     ByVal 自動位下げ As Boolean) As Decimal
        If skmath Is Nothing Then skmath = New SkStringMath

        Dim decResult As Decimal
        Dim int範囲 As Integer

        Try

            If String.IsNullOrWhiteSpace(端数処理方法) Then Return OriginalValue
            If 端数処理方法 = 端数処理.処理しない.ToString("F") Then Return OriginalValue
            If Convert.ToDouble(OriginalValue) = 0 Then Return OriginalValue

            ' Pre-truncation one digit finer, done on the absolute value through the sign-aware
            ' overload; for example, with 丸め桁 0 it cuts 2.49 to 2.4 before the final rounding.
            If 自動位下げ = False Then
                Dim int有効桁 As Integer
                If 有効桁 > 0 Then int有効桁 = 有効桁 + 1 Else int有効桁 = 有効桁
                OriginalValue = Get端数処理計算結果(OriginalValue, "切り捨て", 丸め桁 + 1, int有効桁, True)
            End If

            ' int範囲 is measured on the value after pre-truncation.
            If 有効桁 > 0 Then
                int範囲 = Int(Math.Log10(Convert.ToDouble(Math.Abs(OriginalValue)))) + 1
                If 端数処理方法 = "四捨五入" Then
                    端数処理方法 = "切り捨て"
                    ' Example: 0.0456 at two significant digits has int範囲 -1, so 0.5 * 10^-3 =
                    ' 0.0005 is added, giving 0.0461. Truncation at 3 decimals then leaves 0.046.
                    OriginalValue = CDec(Convert.ToDouble(OriginalValue) + (0.5 * 10 ^ (-有効桁 + int範囲)))
                ElseIf 端数処理方法 = "五捨五入" Then
                    端数処理方法 = "JIS四捨五入"
                End If
                ' JIS四捨五入 is a HasuSyori method name; this class only renames 五捨五入 to it.
                decResult = skmath.HasuSyori(端数処理方法, 有効桁 - int範囲, OriginalValue)
            Else
                If 端数処理方法 = "四捨五入" Then
                    端数処理方法 = "切り捨て"
                    OriginalValue = CDec(Convert.ToDouble(OriginalValue) + (0.5 * 10 ^ (-丸め桁)))
                ElseIf 端数処理方法 = "五捨五入" Then
                    端数処理方法 = "JIS四捨五入"
                End If
                decResult = skmath.HasuSyori(端数処理方法, 丸め桁, OriginalValue)
            End If

            Return decResult

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Rule engine for the sign-aware path, covering the same labels as Get端数処理計算結果VB6. When the
    ''' flag is True, a negative value is made positive up front and the result is negated at the
    ''' very end, so every branch then works on a non-negative value.
    ''' </summary>
    Private Function Get端数処理計算結果(ByVal OriginalValue As Decimal, ByVal 端数処理設定データ As String, ByVal マイナス数量端数処理 As Boolean) As Decimal
        If skmath Is Nothing Then skmath = New SkStringMath
        Dim マイナス数量処理 As Decimal = 1
        Dim decResult As Decimal
        If OriginalValue < 0 Then
            If マイナス数量端数処理 = True Then
                マイナス数量処理 = -1
                OriginalValue = Math.Abs(OriginalValue)
            End If
        End If

        Select Case 端数処理設定データ

            Case "10000円以上は100円止め,10000円未満は10円止め"
                If Math.Abs(OriginalValue) >= 10000 Then
                    Get端数処理計算結果 = skmath.HasuSyori("切り捨て", -2, OriginalValue)
                Else
                    Get端数処理計算結果 = skmath.HasuSyori("切り捨て", -1, OriginalValue)
                End If

            Case "100万円以上は1000円未満切り上げ,10万円以上は100円未満切り上げ,1万円以上は10円未満切り上げ"
                Get端数処理計算結果 = Get100万円以上1000円未満切り上げ(OriginalValue)

            Case "100万円以上1万円止め,1万円以上有効3桁",
                 "100万円以上1万円止め,10万円以上1,000円止め"
                Get端数処理計算結果 = Get100万円以上1万円止め1万円以上有効3桁(OriginalValue)

            Case "10万円以上1000円止め,1万円以上有効3桁",
                 "10万円以上1,000円止め,1万円以上100円止め"
                Get端数処理計算結果 = Get10万円以上1000円止め1万円以上有効3桁(OriginalValue)

            Case "百円以上小数第１位切り捨て・百円未満小数第２位切り捨て"
                Get端数処理計算結果 = Get100円以上小数第１位切り捨て百円未満小数第２位切り捨て(OriginalValue)

            Case "百円以上小数第１位切り捨て・百円未満小数第２位切り捨て・十円未満小数第３位切り捨て"
                Get端数処理計算結果 = Get100円以上小数第１位切り捨て百円未満小数第２位切り捨て十円未満小数第3位切り捨て(OriginalValue)

            Case "率あり・率なし"
                Get端数処理計算結果 = skmath.HasuSyori("切り捨て", 0, OriginalValue)

            Case "算定単位当りの処理"
                ' The sign flag is forwarded even though the value is already non-negative when it
                ' is True. The third argument decides whether the per-unit helper pre-truncates.
                Get端数処理計算結果 = Get算定単位当りの処理(OriginalValue, マイナス数量端数処理, False)

            Case "※率あり・率なし"
                Get端数処理計算結果 = skmath.HasuSyori("切り捨て", 0, OriginalValue)

            Case "※算定単位当りの処理"
                Get端数処理計算結果 = Get算定単位当りの処理(OriginalValue, マイナス数量端数処理, True)

            Case "万円以上有効４桁四捨五入・万円未満有効３桁四捨五入"
                Get端数処理計算結果 = Get万円以上有効４桁四捨五入万円未満有効３桁四捨五入(OriginalValue, マイナス数量端数処理)

            Case "万円以上有効４桁切り捨て・万円未満有効３桁切り捨て"
                Get端数処理計算結果 = Get万円以上有効４桁切り捨て万円未満有効３桁切り捨て(OriginalValue, マイナス数量端数処理)

            Case "10万円以上有効３桁四捨五入,1万円以上は100円未満四捨五入",
                 "10万円以上有効３桁四捨五入,1万円以上は100円未満四捨五入,100円以上は10円未満四捨五入,1円以上は1円未満四捨五入,1円未満は小数第３位四捨五入"
                Get端数処理計算結果 = Get万円以上有効３桁四捨五入１００円以上１０円未満四捨五入(OriginalValue, マイナス数量端数処理)

            Case "100万円以上は1000円未満切り捨て,1000円以上は有効３桁四捨五入,100円以上は10円未満切り捨て",
                 "100万円以上は1000円未満切り捨て,1000円以上は有効３桁四捨五入,100円以上は10円未満切り捨て,1円以上は1円未満切り捨て,1円未満は小数第３位切り捨て"
                ' These helpers receive False, yet still see the absolute value when the flag was
                ' True, because the sign was removed above.
                Get端数処理計算結果 = Get100万円以上1000円未満切り捨て１００0円以上有効３桁切り捨て１００円未満１円切り捨て(OriginalValue, False)

            Case "100万円以上は1000円未満切り捨て,1000円以上は有効３桁四捨五入,10円以上は10円未満切り捨て",
                 "100万円以上は1000円未満切り捨て,1000円以上は有効３桁四捨五入,10円以上は10円未満切り捨て,1円以上は1円未満切り捨て,1円未満は小数第３位切り捨て"
                Get端数処理計算結果 = Get100万円以上１０００円未満切り捨て１００0円以上有効３桁切り捨て１０円未満１円切り捨て(OriginalValue, False)

            Case "100万円以上1,000円止め,100万円未満100円止め,100円未満1円止め",
                 "100万円以上1000円止め,100万円未満100円止め,100円未満1円止め"
                Get端数処理計算結果 = Get100万円以上1000円止め100万円未満100円止め100円未満1円止め(OriginalValue, False)

            Case "100万円以上1,000円止め,100万円未満100円止め,100円未満切り捨て",
                 "100万円以上1,000円止め,100万円未満100円止め"
                Get端数処理計算結果 = Get100万円以上1000円止め100万円未満100円止め100円未満切り捨て(OriginalValue, False)

            Case Else
                Dim 端数処理ItemsWith有効桁And五捨五入 As New 端数処理ItemsWith有効桁And五捨五入

                If 端数処理ItemsWith有効桁And五捨五入.ContainsKey(端数処理設定データ) = True Then
                    With 端数処理ItemsWith有効桁And五捨五入(端数処理設定データ)
                        If .端数処理方法 = "設定しない" Then
                            Get端数処理計算結果 = OriginalValue
                        ElseIf .端数処理方法 = "処理しない" Then
                            Get端数処理計算結果 = OriginalValue
                        ' Significant-digit entries use the six-argument sign-aware overload,
                        ' whose method name reaches HasuSyori without the add-half conversion for
                        ' 四捨五入.
                        ElseIf .端数処理丸め桁 > 10000 Then
                            Get端数処理計算結果 = Get端数処理計算結果(OriginalValue, .端数処理方法, .端数処理丸め桁, .端数処理有効桁, マイナス数量端数処理, .自動位下げ)
                            If .有効桁処理後に小数第３位四捨五入 = True Then
                                Get端数処理計算結果 = Get端数処理計算結果(Get端数処理計算結果, "四捨五入", 2, 0, マイナス数量端数処理)
                            End If
                        ElseIf .端数処理後ゼロ自動位下げ = True Then
                            Dim int丸め桁 As Integer = .端数処理丸め桁
                            If OriginalValue = 0 Then Return OriginalValue
                            decResult = skmath.HasuSyori(.端数処理方法, int丸め桁, OriginalValue)
                            Do While decResult = 0
                                int丸め桁 = int丸め桁 + 1
                                If int丸め桁 > 4 Then
                                    Exit Do
                                End If
                                decResult = skmath.HasuSyori(.端数処理方法, int丸め桁, OriginalValue)
                            Loop
                            Get端数処理計算結果 = decResult
                        Else
                            ' Both branches call HasuSyori directly with the entry's method, so
                            ' 四捨五入 and 五捨五入 are not converted here as they are in the VB6 engine.
                            If .自動位下げ = True Then
                                Get端数処理計算結果 = skmath.HasuSyori(.端数処理方法, .端数処理丸め桁, OriginalValue)
                            Else
                                ' Truncates one position finer first, then rounds at 丸め桁; for
                                ' example, 切り上げ at 0 turns 3.01 into 3.0 and then 3, not 4.
                                Get端数処理計算結果 = skmath.HasuSyori("切り捨て", .端数処理丸め桁 + 1, OriginalValue)
                                Get端数処理計算結果 = skmath.HasuSyori(.端数処理方法, .端数処理丸め桁, Get端数処理計算結果)
                            End If
                        End If
                    End With
                ElseIf 端数処理設定データ.StartsWith("※") Then
                    If 端数処理ItemsWith有効桁And五捨五入.ContainsKey(端数処理設定データ.TrimStart("※")) = True Then
                        With 端数処理ItemsWith有効桁And五捨五入(端数処理設定データ.TrimStart("※"))
                            Dim int丸め桁 As Integer = .端数処理丸め桁
                            If OriginalValue = 0 Then Return OriginalValue
                            decResult = skmath.HasuSyori(.端数処理方法, int丸め桁, OriginalValue)
                            Do While decResult = 0
                                int丸め桁 = int丸め桁 + 1
                                If int丸め桁 > 4 Then
                                    Exit Do
                                End If
                                decResult = skmath.HasuSyori(.端数処理方法, int丸め桁, OriginalValue)
                            Loop
                            Get端数処理計算結果 = decResult
                        End With
                    Else
                        Throw New ArgumentException(String.Format("「{0}」の端数処理計算に対応していません。", 端数処理設定データ))
                    End If
                Else
                    Throw New ArgumentException(String.Format("「{0}」の端数処理計算に対応していません。", 端数処理設定データ))
                End If
        End Select

        ' Restores the sign removed at the top. The early Return statements inside the branches
        ' fire only for a zero value, where the sign does not matter.
        If マイナス数量処理 = -1 Then
            Get端数処理計算結果 = decimal.Negate(Get端数処理計算結果)
        End If
    End Function



    ''' <summary>
    ''' Brackets on the absolute value, checked from the largest down, truncating the signed value.
    ''' One million and up truncates at -4, from 100,000 at -3, from 10,000 at -2, from 10 at -1,
    ''' and below 10 at 0. Example: 234,567 falls in the 100,000 bracket and truncates at -3.
    ''' </summary>
    Private Function Get100万円以上1万円止め1万円以上有効3桁(ByVal OriginalValue As Decimal) As Decimal
        If skmath Is Nothing Then skmath = New SkStringMath

        Select Case Math.Abs(OriginalValue)
            Case Is >= 1000000
                Get100万円以上1万円止め1万円以上有効3桁 = skmath.HasuSyori("切り捨て", -4, OriginalValue)
            Case Is >= 100000
                Get100万円以上1万円止め1万円以上有効3桁 = skmath.HasuSyori("切り捨て", -3, OriginalValue)
            Case Is >= 10000
                Get100万円以上1万円止め1万円以上有効3桁 = skmath.HasuSyori("切り捨て", -2, OriginalValue)
            Case Is >= 10
                Get100万円以上1万円止め1万円以上有効3桁 = skmath.HasuSyori("切り捨て", -1, OriginalValue)
            Case Else
                Get100万円以上1万円止め1万円以上有効3桁 = skmath.HasuSyori("切り捨て", 0, OriginalValue)
        End Select
    End Function

    ''' <summary>
    ''' Same scheme one level lower: 100,000 and up truncates at -3, from 10,000 at -2, from 10 at
    ''' -1, and below 10 at 0.
    ''' </summary>
    Private Function Get10万円以上1000円止め1万円以上有効3桁(ByVal OriginalValue As Decimal) As Decimal
        Dim skmath As New SkStringMath

        Select Case Math.Abs(OriginalValue)
            Case Is >= 100000
                Get10万円以上1000円止め1万円以上有効3桁 = skmath.HasuSyori("切り捨て", -3, OriginalValue)
            Case Is >= 10000
                Get10万円以上1000円止め1万円以上有効3桁 = skmath.HasuSyori("切り捨て", -2, OriginalValue)
            Case Is >= 10
                Get10万円以上1000円止め1万円以上有効3桁 = skmath.HasuSyori("切り捨て", -1, OriginalValue)
            Case Else
                Get10万円以上1000円止め1万円以上有効3桁 = skmath.HasuSyori("切り捨て", 0, OriginalValue)
        End Select
    End Function

    ''' <summary>
    ''' Values of 100 and up truncate to an integer, anything smaller to one decimal place.
    ''' </summary>
    Private Function Get100円以上小数第１位切り捨て百円未満小数第２位切り捨て(ByVal OriginalValue As Decimal) As Decimal
        Dim skmath As New SkStringMath

        Select Case Math.Abs(OriginalValue)
            Case Is >= 100
                Get100円以上小数第１位切り捨て百円未満小数第２位切り捨て = skmath.HasuSyori("切り捨て", 0, OriginalValue)
            Case Else
                Get100円以上小数第１位切り捨て百円未満小数第２位切り捨て = skmath.HasuSyori("切り捨て", 1, OriginalValue)
        End Select
    End Function

    ''' <summary>
    ''' Three brackets: 100 and up truncates at 0 decimals, from 10 at 1, and below 10 at 2.
    ''' </summary>
    Private Function Get100円以上小数第１位切り捨て百円未満小数第２位切り捨て十円未満小数第3位切り捨て(ByVal OriginalValue As Decimal) As Decimal
        Dim skmath As New SkStringMath

        Select Case Math.Abs(OriginalValue)
            Case Is >= 100
                Get100円以上小数第１位切り捨て百円未満小数第２位切り捨て十円未満小数第3位切り捨て = skmath.HasuSyori("切り捨て", 0, OriginalValue)
            Case Is >= 10
                Get100円以上小数第１位切り捨て百円未満小数第２位切り捨て十円未満小数第3位切り捨て = skmath.HasuSyori("切り捨て", 1, OriginalValue)
            Case Else
                Get100円以上小数第１位切り捨て百円未満小数第２位切り捨て十円未満小数第3位切り捨て = skmath.HasuSyori("切り捨て", 2, OriginalValue)
        End Select

    End Function

    ''' <summary>
    ''' Rounds up with 切り上げ at -3 from one million, at -2 from 100,000 and at -1 from 10,000; values
    ''' under 10,000 are returned unchanged.
    ''' </summary>
    Private Function Get100万円以上1000円未満切り上げ(ByVal OriginalValue As Decimal) As Decimal
        Dim skmath As New SkStringMath

        Select Case Math.Abs(OriginalValue)
            Case Is >= 1000000
                Get100万円以上1000円未満切り上げ = skmath.HasuSyori("切り上げ", -3, OriginalValue)
            Case Is >= 100000
                Get100万円以上1000円未満切り上げ = skmath.HasuSyori("切り上げ", -2, OriginalValue)
            Case Is >= 10000
                Get100万円以上1000円未満切り上げ = skmath.HasuSyori("切り上げ", -1, OriginalValue)
            Case Else
                Get100万円以上1000円未満切り上げ = OriginalValue
        End Select
    End Function

    ''' <summary>
    ''' Significant-digit rounding through the sign-aware overload, with four digits from 10,000 up
    ''' and three below. Example: 123,456 has six integer digits, so it is rounded at 4 - 6 = -2.
    ''' </summary>
    Private Function Get万円以上有効４桁四捨五入万円未満有効３桁四捨五入(ByVal OriginalValue As Decimal, ByVal マイナス数量端数処理 As Boolean) As Decimal

        If Math.Abs(OriginalValue) >= 10000 Then
            Get万円以上有効４桁四捨五入万円未満有効３桁四捨五入 = Get端数処理計算結果(OriginalValue, "四捨五入", 0, 4, マイナス数量端数処理)
        Else
            Get万円以上有効４桁四捨五入万円未満有効３桁四捨五入 = Get端数処理計算結果(OriginalValue, "四捨五入", 0, 3, マイナス数量端数処理)
        End If

    End Function

    ''' <summary>
    ''' Same split as the helper above, using 切り捨て instead of 四捨五入.
    ''' </summary>
    Private Function Get万円以上有効４桁切り捨て万円未満有効３桁切り捨て(ByVal OriginalValue As Decimal, ByVal マイナス数量端数処理 As Boolean) As Decimal

        If Math.Abs(OriginalValue) >= 10000 Then
            Get万円以上有効４桁切り捨て万円未満有効３桁切り捨て = Get端数処理計算結果(OriginalValue, "切り捨て", 0, 4, マイナス数量端数処理)
        Else
            Get万円以上有効４桁切り捨て万円未満有効３桁切り捨て = Get端数処理計算結果(OriginalValue, "切り捨て", 0, 3, マイナス数量端数処理)
        End If

    End Function

    ''' <summary>
    ''' Three significant digits from 10,000 up, tens from 100, integers from 1, and two decimals
    ''' below 1. Example: 45,678 has five integer digits, so it is rounded at 3 - 5 = -2.
    ''' </summary>
    Private Function Get万円以上有効３桁四捨五入１００円以上１０円未満四捨五入(ByVal OriginalValue As Decimal, ByVal マイナス数量端数処理 As Boolean) As Decimal
        Select Case Math.Abs(OriginalValue)
            Case Is >= 10000  '1万円以上
                Get万円以上有効３桁四捨五入１００円以上１０円未満四捨五入 = Get端数処理計算結果(OriginalValue, "四捨五入", 0, 3, マイナス数量端数処理)
            Case Is >= 100  '100円以上
                Get万円以上有効３桁四捨五入１００円以上１０円未満四捨五入 = Get端数処理計算結果(OriginalValue, "四捨五入", -1, 0, マイナス数量端数処理)
            Case Is >= 1 '1円以上
                Get万円以上有効３桁四捨五入１００円以上１０円未満四捨五入 = Get端数処理計算結果(OriginalValue, "四捨五入", 0, 0, マイナス数量端数処理)
            Case Else '1円未満
                Get万円以上有効３桁四捨五入１００円以上１０円未満四捨五入 = Get端数処理計算結果(OriginalValue, "四捨五入", 2, 0, マイナス数量端数処理)
        End Select


    End Function

    ''' <summary>
    ''' One million and up truncates at -3, from 1,000 to three significant digits, from 100 at -1,
    ''' from 1 at 0, and below 1 at two decimals. Example: 56,789 has five integer digits, so it is
    ''' truncated at 3 - 5 = -2.
    ''' </summary>
    Private Function Get100万円以上1000円未満切り捨て１００0円以上有効３桁切り捨て１００円未満１円切り捨て(ByVal OriginalValue As Decimal, ByVal マイナス数量端数処理 As Boolean) As Decimal
        Select Case Math.Abs(OriginalValue)
            Case Is >= 1000000
                Get100万円以上1000円未満切り捨て１００0円以上有効３桁切り捨て１００円未満１円切り捨て = Get端数処理計算結果(OriginalValue, "切り捨て", -3, 0, マイナス数量端数処理)
            Case Is >= 1000
                Get100万円以上1000円未満切り捨て１００0円以上有効３桁切り捨て１００円未満１円切り捨て = Get端数処理計算結果(OriginalValue, "切り捨て", 0, 3, マイナス数量端数処理)
            Case Is >= 100
                Get100万円以上1000円未満切り捨て１００0円以上有効３桁切り捨て１００円未満１円切り捨て = Get端数処理計算結果(OriginalValue, "切り捨て", -1, 0, マイナス数量端数処理)
            Case Is >= 1
                Get100万円以上1000円未満切り捨て１００0円以上有効３桁切り捨て１００円未満１円切り捨て = Get端数処理計算結果(OriginalValue, "切り捨て", 0, 0, マイナス数量端数処理)
            Case Else
                Get100万円以上1000円未満切り捨て１００0円以上有効３桁切り捨て１００円未満１円切り捨て = Get端数処理計算結果(OriginalValue, "切り捨て", 2, 0, マイナス数量端数処理)
        End Select
    End Function

    ''' <summary>
    ''' Like the helper above, but the significant-digit bracket starts at 10,000, and everything
    ''' from 10 up to 9,999 truncates at -1.
    ''' </summary>
    Private Function Get100万円以上１０００円未満切り捨て１００0円以上有効３桁切り捨て１０円未満１円切り捨て(ByVal OriginalValue As Decimal, ByVal マイナス数量端数処理 As Boolean) As Decimal
        Select Case Math.Abs(OriginalValue)
            Case Is >= 1000000
                Get100万円以上１０００円未満切り捨て１００0円以上有効３桁切り捨て１０円未満１円切り捨て = Get端数処理計算結果(OriginalValue, "切り捨て", -3, 0, マイナス数量端数処理)
            Case Is >= 10000
                Get100万円以上１０００円未満切り捨て１００0円以上有効３桁切り捨て１０円未満１円切り捨て = Get端数処理計算結果(OriginalValue, "切り捨て", 0, 3, マイナス数量端数処理)
            Case Is >= 100
                Get100万円以上１０００円未満切り捨て１００0円以上有効３桁切り捨て１０円未満１円切り捨て = Get端数処理計算結果(OriginalValue, "切り捨て", -1, 0, マイナス数量端数処理)
            Case Is >= 10
                Get100万円以上１０００円未満切り捨て１００0円以上有効３桁切り捨て１０円未満１円切り捨て = Get端数処理計算結果(OriginalValue, "切り捨て", -1, 0, マイナス数量端数処理)
            Case Is >= 1
                Get100万円以上１０００円未満切り捨て１００0円以上有効３桁切り捨て１０円未満１円切り捨て = Get端数処理計算結果(OriginalValue, "切り捨て", 0, 0, マイナス数量端数処理)
            Case Else
                Get100万円以上１０００円未満切り捨て１００0円以上有効３桁切り捨て１０円未満１円切り捨て = Get端数処理計算結果(OriginalValue, "切り捨て", 2, 0, マイナス数量端数処理)
        End Select
    End Function

    ''' <summary>
    ''' One million and up truncates at -3, from 100 at -2, and below 100 to an integer.
    ''' </summary>
    Private Function Get100万円以上1000円止め100万円未満100円止め100円未満1円止め(ByVal OriginalValue As Decimal, ByVal マイナス数量端数処理 As Boolean) As Decimal
        Select Case Math.Abs(OriginalValue)
            Case Is >= 1000000
                Get100万円以上1000円止め100万円未満100円止め100円未満1円止め = Get端数処理計算結果(OriginalValue, "切り捨て", -3, 0, マイナス数量端数処理)
            Case Is >= 100
                Get100万円以上1000円止め100万円未満100円止め100円未満1円止め = Get端数処理計算結果(OriginalValue, "切り捨て", -2, 0, マイナス数量端数処理)
            Case Else
                Get100万円以上1000円止め100万円未満100円止め100円未満1円止め = Get端数処理計算結果(OriginalValue, "切り捨て", 0, 0, マイナス数量端数処理)
        End Select
    End Function

    ''' <summary>
    ''' One million and up truncates at -3, and every other value, including those under 100,
    ''' truncates at -2.
    ''' </summary>
    Private Function Get100万円以上1000円止め100万円未満100円止め100円未満切り捨て(ByVal OriginalValue As Decimal, ByVal マイナス数量端数処理 As Boolean) As Decimal
        Select Case Math.Abs(OriginalValue)
            Case Is >= 1000000
                Get100万円以上1000円止め100万円未満100円止め100円未満切り捨て = Get端数処理計算結果(OriginalValue, "切り捨て", -3, 0, マイナス数量端数処理)
            Case Is >= 100
                Get100万円以上1000円止め100万円未満100円止め100円未満切り捨て = Get端数処理計算結果(OriginalValue, "切り捨て", -2, 0, マイナス数量端数処理)
            Case Else
                Get100万円以上1000円止め100万円未満100円止め100円未満切り捨て = Get端数処理計算結果(OriginalValue, "切り捨て", -2, 0, マイナス数量端数処理)
        End Select
    End Function

    ''' <summary>
    ''' Per-unit rule: a value at or above 10^int諸雑費有効桁 is rounded up to that many significant
    ''' digits without pre-truncation, and a smaller value is rounded up to an integer. With the
    ''' default of 4, 12,345.6 has five integer digits and is rounded up at -1.
    ''' </summary>
    Private Function Get算定単位当りの処理(OriginalValue As Decimal) As Decimal
        Dim int有効桁 As Integer = int諸雑費有効桁
        If Convert.ToDouble(Math.Abs(OriginalValue)) >= 10 ^ int有効桁 Then
            Get算定単位当りの処理 = Get端数処理計算結果(OriginalValue, "切り上げ", 0, int有効桁, False)
        Else
            Get算定単位当りの処理 = skmath.HasuSyori("切り上げ", 0, OriginalValue)
        End If
    End Function

    ''' <summary>
    ''' Variant used by both rule engines. Above the threshold it rounds up to int諸雑費有効桁 significant
    ''' digits, pre-truncating unless bln位下げ is True. Below the threshold it truncates to an integer
    ''' instead of rounding up as the one-argument version does.
    ''' </summary>
    Private Function Get算定単位当りの処理(OriginalValue As Decimal, マイナス端数処理 As Boolean, bln位下げ As Boolean) As Decimal
        Dim int有効桁 As Integer = int諸雑費有効桁
        If Convert.ToDouble(Math.Abs(OriginalValue)) >= 10 ^ int有効桁 Then
            ' Example with int諸雑費有効桁 4 and bln位下げ False: 12,345.67 is first cut to five
            ' significant digits, giving 12,345, and is then rounded up at -1.
            Get算定単位当りの処理 = Get端数処理計算結果(OriginalValue, "切り上げ", 0, int有効桁, マイナス端数処理, bln位下げ)
        Else
            Get算定単位当りの処理 = skmath.HasuSyori("切り捨て", 0, OriginalValue)
        End If
    End Function

    ''' <summary>
    ''' Sets int諸雑費有効桁 for one item ID from lstRow_KeisanSettei_Meisai. Every path that finds no
    ''' setting resets it to 4, so call it before each per-unit calculation whose item may differ.
    ''' </summary>
    Public Sub Get諸雑費有効桁(ByVal strKomokuID As String)
        If lstRow_KeisanSettei_Meisai Is Nothing OrElse strKomokuID Is Nothing Then
            int諸雑費有効桁 = 4
            Exit Sub
        End If

        ' Only IDs containing 表題_単位当たり_小数端数処理 have a companion digit setting. It is found by
        ' replacing _小数端数処理 with _諸雑費有効桁 in the ID.
        If strKomokuID.Contains("表題_単位当たり_小数端数処理") Then
            Dim rw_単位当有効桁 As Row_KeisanSettei_Meisai =
                            lstRow_KeisanSettei_Meisai.Where(Function(x) x.名称_ID = strKomokuID.Replace("_小数端数処理", "_諸雑費有効桁")).FirstOrDefault
            If rw_単位当有効桁 Is Nothing Then
                int諸雑費有効桁 = 4
                Exit Sub
            End If

            ' One is added to the stored value: a stored 3 gives 4, so the threshold becomes 10^4
            ' and rounding keeps four significant digits.
            int諸雑費有効桁 = rw_単位当有効桁.Get設定値ToInteger + 1
        Else
            int諸雑費有効桁 = 4
        End If

    End Sub


    ''' <summary>
    ''' 指定の新設置値に計算設定を置換
    ''' </summary>
    ''' <param name="org計算設定Str"></param>
    ''' <param name="端数処理設定項目ID"></param>
    ''' <param name="new設定値"></param>
    ''' <returns></returns>
    Public Shared Function Replace端数処理設定値(ByVal org計算設定Str As String, ByVal 端数処理設定項目ID As String, ByVal new設定値 As String) As String
        ' Returns the input unchanged when it is empty or holds no row with the ID. Otherwise it
        ' parses the input, replaces 設定値 on the first matching row and serializes the whole header
        ' again.
        If String.IsNullOrEmpty(org計算設定Str) Then Return org計算設定Str
        Dim lds As New KeisanSettei_LoadAndSave
        Dim rowCCS_KeisanSettei_Header As New Row_KeisanSettei_Header

        ' Parsing errors are not caught here and propagate to the caller.
        lds.Keisansetei_Read_Main(org計算設定Str, rowCCS_KeisanSettei_Header)
        Dim row端数処理 = rowCCS_KeisanSettei_Header.Row_KeisanSettei_Meisai1.Where(Function(x) x.名称_ID = 端数処理設定項目ID).FirstOrDefault
        If row端数処理 Is Nothing Then Return org計算設定Str

        Dim strNew計算設定 As String = String.Empty
        row端数処理.設定値 = new設定値
        ' Keisansetei_Hozon_Main writes the serialized text into strNew計算設定, which is what gets
        ' returned.
        lds.Keisansetei_Hozon_Main(strNew計算設定, rowCCS_KeisanSettei_Header)
        Return strNew計算設定

    End Function

End Class
