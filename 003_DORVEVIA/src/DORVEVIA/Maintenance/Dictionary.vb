' Converts dictionary trees to and from text, copies and compares them, reads typed values with
' fallbacks, and orders code lists. There are two text forms. dicserialize with intKaiso 0 writes
' indented JSON with each vbCrLf swapped for the "[J改行]" marker. Other intKaiso values write a
' bracket format whose separators carry the nesting depth; dicserialize_sub builds it and
' dicserializeReverce reads it back, handing any text that starts with "{" to JsonDeserialize
' instead. JsonDeserialize_sub turns nested JSON objects into Dictionary(Of String, Object)
' values, so dicCopy, DicCompare and valueGet2 can recurse through them, and DicCompare and
' DicReverse parse their string input through dicserializeReverce. The skData field is the only
' instance state.
Imports Newtonsoft.Json
Namespace DORVEVIA.Maintenance
''' <summary>
''' Apart from skData, these helpers keep no state. Inside this class, Dictionary(Of ...) means the
''' generic collection, while New DORVEVIA.Maintenance.Dictionary creates this class.
''' </summary>
Public Class Dictionary
        ''' <summary>
        ''' Used by JsonDeserialize, dicserialize and dicserializeReverce for their marker
        ''' substitutions. JsonDeserialize_sub and DicReverse create a separate Dictionary instance,
        ''' which carries its own copy of this field.
        ''' </summary>
        Dim skData As New SkClasses.Common.SkStringMath.SkStringData

    ''' <summary>
    ''' Json形式の文字列をDictionary(Of String, Object)に変換します。
    ''' </summary>
    ''' <param name="str文字列"></param>
    ''' <returns></returns>
    Public Function JsonDeserialize(ByVal str文字列 As String) As Dictionary(Of String, Object)
        Try
            ' Turns each "[J改行]" marker written by dicserialize back into vbCrLf before parsing,
            ' so a literal "[J改行]" typed inside a value also becomes a line break.
            str文字列 = skData.skReplace(str文字列, "[J改行]", vbCrLf)
            ' When the value type is Object, Newtonsoft returns nested JSON objects as its own
            ' token objects rather than dictionaries, so the result goes through
            ' JsonDeserialize_sub before it is returned.
            Return JsonDeserialize_sub(JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(str文字列))
        Catch ex As Exception
            ' Invalid JSON and failures in the nested conversion both surface here as one
            ' exception, with the original kept as InnerException.
            Throw New Exception("Json文字列のディクショナリ変換エラー　JsonDicDeserialize", ex)
        End Try
    End Function

    ''' <summary>
    ''' Json形式でシリアライズされた場合にオブジェクトがDictionary(Of String, Object)のまま変換されない箇所があるのでその対応
    ''' </summary>
    ''' <param name="dic_元"></param>
    ''' <returns></returns>
    Private Function JsonDeserialize_sub(ByVal dic_元 As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Try
            ' The loop works on a deep copy made by dicCopy, so values can be replaced while dic_元
            ' is being enumerated. Entries that need no conversion keep their copied value.
            Dim fc As New DORVEVIA.Maintenance.Dictionary
            Dim dic_作業 As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
            fc.dicCopy(dic_作業, dic_元)

            Dim str As String
            For Each kvp In dic_元
                str = ""
                ' Nothing, and any value whose ToString throws, is treated as empty text and left
                ' unchanged.
                If IsNothing(kvp.Value) Then
                    str = ""
                Else
                    Try
                        str = kvp.Value.ToString
                    Catch exa As Exception
                        str = ""
                    End Try
                End If
                ' Detection is by text. A JSON object token prints as its JSON, but a plain string
                ' that begins with "{" is also parsed, and if it is not valid JSON the whole call
                ' fails through the outer Catch. Arrays print starting with "[" and stay as
                ' deserialized.
                If str.TrimStart.StartsWith("{") Then
                    Dim dic_丙 As Dictionary(Of String, Object) =
                        JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(
                            str)
                    ' dic_丙 is converted recursively, and the result is passed through once more.
                    ' On that second pass the values are already dictionaries, whose ToString is a
                    ' type name rather than "{", so it only copies. For {"a":{"b":{"c":1}}}, the
                    ' value of "a" becomes a dictionary whose "b" is again a dictionary holding c.
                    Dim dic_丁 As Dictionary(Of String, Object) = JsonDeserialize_sub(dic_丙)
                    dic_作業.Item(kvp.Key) = JsonDeserialize_sub(dic_丁)
                End If
            Next
            Return dic_作業
        Catch ex As Exception
            Throw New Exception("Json文字列のディクショナリ変換エラー　JsonDeserialize_sub", ex)
        End Try
    End Function

    ''' <summary>
    ''' Follows a key path through nested dictionaries and returns the value found as text, or ""
    ''' with the reason in strMes. The path is split on "[,]" when that text occurs and on ","
    ''' otherwise. Each level examines only the first key: a dictionary value sends the rest of the
    ''' keyword to a recursive call, and any other value is returned. Example: "x,y", where x holds
    ''' a dictionary with y=5, recurses with "y" and returns "5". strMes is not touched on success.
    ''' </summary>
    Public Function valueGet2(dic親 As Dictionary(Of String, Object), strKeyWord As String, ByRef strMes As String) As String
        Try
            Dim strArray() As String
            Dim strR区切 As String = ""
            If Not String.IsNullOrWhiteSpace(strKeyWord) AndAlso strKeyWord.Contains("[,]") Then
                strArray = Split(strKeyWord, "[,]")
                strR区切 = "[,]"
            Else
                strArray = Split(strKeyWord, ",")
                strR区切 = ","
            End If
            For i As Integer = 0 To strArray.Count - 1
                ' Keys are trimmed, so "x , y" finds "x" and "y". A blank key ends the call with
                ' the blank-key message; this includes the empty piece left by a trailing
                ' separator and a Nothing keyword.
                Dim strKey As String = strArray(i).Trim
                If String.IsNullOrWhiteSpace(strKey) Then
                    strMes = "キーワードに空白は認められません。"
                    Return ""
                End If
                If dic親.ContainsKey(strKey) = False Then
                    strMes = "設定が不正です。キーに対する値がありません。➡ " & strKey
                    Return ""
                End If
                If TypeOf (dic親(strKey)) Is Dictionary(Of String, Object) Then
                    Dim strR子 As String = ""
                    If strKeyWord.IndexOf(strR区切) + strR区切.Length > strKeyWord.Length Then
                        strMes = "最後の「,」以降に文字列がありません。"
                        Return ""
                    End If
                    ' The remainder is cut from the full keyword at the first separator and
                    ' re-split by the recursive call. With "," and no separator left, IndexOf
                    ' gives -1 and the remainder is the whole keyword, so the same key is looked
                    ' up again inside the child dictionary.
                    strR子 = strKeyWord.Substring(strKeyWord.IndexOf(strR区切) + strR区切.Length)
                    valueGet2 = valueGet2(dic親(strKey), strR子, strMes)
                    Exit Function
                Else
                    ' A stored Nothing returns "" without setting strMes, so callers cannot tell
                    ' it apart from an empty string value.
                    If dic親(strKey) Is Nothing Then
                        valueGet2 = ""
                        Exit Function
                    End If
                    valueGet2 = dic親(strKey).ToString
                    Exit Function
                End If
            Next
            strMes = "正常に値を返せませんでした。"
            Return ""
        Catch ex As Exception
            ' Any exception, such as one from a Nothing dic親, is reported only through strMes,
            ' with a "" result.
            strMes = ex.Message
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Replaces all content of DicDest with the entries of dicOrg. DicDest must already exist
    ''' because it is cleared, not created, and a Nothing dicOrg leaves it empty.
    ''' </summary>
    Public Function dicCopy(ByRef DicDest As Dictionary(Of Integer, String), ByVal dicOrg As Dictionary(Of Integer, String)) As Boolean
        Try
            Dim kvp As KeyValuePair(Of Integer, String)

            DicDest.Clear()

            If Not dicOrg Is Nothing Then
                For Each kvp In dicOrg
                    DicDest.Add(kvp.Key, kvp.Value)
                Next
            End If
            Return True
        Catch ex As Exception
            Throw New Exception("ディクショナリ複写エラー", ex)
        End Try
    End Function
    ''' <summary>
    ''' Nested Dictionary(Of String, Object) values are copied by recursion, so the copy's inner
    ''' dictionaries can change without touching dicOrg. Any other value, including lists and
    ''' Newtonsoft tokens, is shared by reference. With a Nothing DicDest the clear is skipped, but
    ''' the first Add fails with the wrapped copy error.
    ''' </summary>
    Public Function dicCopy(ByRef DicDest As Dictionary(Of String, Object), ByVal dicOrg As Dictionary(Of String, Object)) As Boolean
        Try
            Dim kvp As KeyValuePair(Of String, Object)

            If Not IsNothing(DicDest) Then
                DicDest.Clear()
            End If

            If Not dicOrg Is Nothing Then
                For Each kvp In dicOrg
                    If TypeOf kvp.Value Is Dictionary(Of String, Object) Then
                        Dim dic_セット As New Dictionary(Of String, Object)
                        dicCopy(dic_セット, kvp.Value)
                        DicDest.Add(kvp.Key, dic_セット)
                    Else
                        DicDest.Add(kvp.Key, kvp.Value)
                    End If
                Next
            End If
            Return True
        Catch ex As Exception
            Throw New Exception("ディクショナリ複写エラー", ex)
        End Try
    End Function

    ''' <summary>
    ''' Same clear-then-copy contract as the Integer overload, with String keys.
    ''' </summary>
    Public Function dicCopy(ByRef DicDest As Dictionary(Of String, String), ByVal dicOrg As Dictionary(Of String, String)) As Boolean
        Try
            Dim kvp As KeyValuePair(Of String, String)

            DicDest.Clear()

            If Not dicOrg Is Nothing Then
                For Each kvp In dicOrg
                    DicDest.Add(kvp.Key, kvp.Value)
                Next
            End If
            Return True
        Catch ex As Exception
            Throw New Exception("ディクショナリ複写エラー", ex)
        End Try
    End Function
    ''' <summary>
    ''' Same clear-then-copy contract, with Decimal keys.
    ''' </summary>
    Public Function dicCopy(ByRef DicDest As Dictionary(Of Decimal, String), ByVal dicOrg As Dictionary(Of Decimal, String)) As Boolean
        Try
            Dim kvp As KeyValuePair(Of Decimal, String)

            DicDest.Clear()

            If Not dicOrg Is Nothing Then
                For Each kvp In dicOrg
                    DicDest.Add(kvp.Key, kvp.Value)
                Next
            End If
            Return True
        Catch ex As Exception
            Throw New Exception("ディクショナリ複写エラー", ex)
        End Try
    End Function
    ''' <summary>
    ''' シリアライズした文字列を比較
    ''' </summary>
    ''' <param name="strシリアライズ文字列1"></param>
    ''' <param name="strシリアライズ文字列2"></param>
    ''' <returns></returns>
    Public Function DicCompare(ByVal strシリアライズ文字列1 As String, ByVal strシリアライズ文字列2 As String) As Boolean
        Try
            If strシリアライズ文字列1.Trim <> strシリアライズ文字列1.Trim Then
                Return True
            End If

            Dim dic1 As New Dictionary(Of String, Object)
            ' Both strings go through the three-argument dicserializeReverce, so either may be
            ' bracket text or JSON. That form returns False instead of throwing and its result is
            ' ignored here, so text that fails to parse is compared as an empty or partly filled
            ' dictionary.
            dicserializeReverce(0, dic1, strシリアライズ文字列1)

            Dim dic2 As New Dictionary(Of String, Object)
            dicserializeReverce(0, dic2, strシリアライズ文字列2)

            Return DicCompare(dic1, dic2)

        Catch ex As Exception
            Throw New Exception("シリアライズした文字列によるディクショナリ比較エラー", ex)
        End Try

    End Function
    ''' <summary>
    ''' Compares for deep equality regardless of key order. Equal counts plus every dic1 key being
    ''' found in dic2 means the key sets match. Nested dictionaries recurse; values accepted by
    ''' IsDate compare as dates; anything else compares as trimmed text, with Nothing read as "". So
    ''' 1 matches "1", and "a " matches "a".
    ''' </summary>
    Public Function DicCompare(ByVal dic1 As Dictionary(Of String, Object), ByVal dic2 As Dictionary(Of String, Object)) As Boolean
        Try
            If dic1.Count <> dic2.Count Then
                Return False
            End If

            For Each kvp In dic1
                If dic2.ContainsKey(kvp.Key) = False Then
                    Return False
                End If
                If TypeOf kvp.Value Is Dictionary(Of String, Object) Then
                    Dim dic1k As New Dictionary(Of String, Object)
                    Dim dic2k As New Dictionary(Of String, Object)
                    ' dic2's value is assigned to a Dictionary variable without a type test. When
                    ' dic1 holds a dictionary and dic2 holds something else, the call ends with
                    ' the wrapped comparison exception rather than a False result.
                    dic1k = kvp.Value
                    dic2k = dic2(kvp.Key)

                    If dic1k.Count <> dic2k.Count Then
                        Return False
                    End If

                    If DicCompare(dic1k, dic2k) = False Then
                        Return False
                    End If
                Else
                    ' IsDate also accepts strings that parse as dates, so two texts for the same
                    ' moment compare equal. dic2's value must then convert with CDate; if it
                    ' cannot, the wrapped exception is thrown.
                    If IsDate(kvp.Value) Then
                        If CDate(kvp.Value) <> CDate(dic2(kvp.Key)) Then
                            Return False
                        End If
                    Else
                        Dim str1 As String = ""
                        Dim str2 As String = ""
                        If Not kvp.Value Is Nothing Then
                            str1 = kvp.Value.ToString
                        End If
                        If Not dic2(kvp.Key) Is Nothing Then
                            str2 = dic2(kvp.Key).ToString
                        End If
                        If Trim(str1) <> Trim(str2) Then Return False
                    End If
                End If
            Next
            Return True
        Catch ex As Exception
            Throw New Exception("ディクショナリ比較エラー", ex)
        End Try
    End Function

    ''' <summary>
    ''' Treats a missing key and a key whose value is Nothing, empty or whitespace as the same, and
    ''' compares other values after trimming. Each one-way pass walks only its base dictionary, so
    ''' both directions are needed. {"a":""} equals {}, but {"a":"x"} does not, because the pass
    ''' from the first dictionary finds "a" non-blank and absent from the other.
    ''' </summary>
    Public Shared Function DicCompareNoKeyIsSpace(dic1 As Dictionary(Of String, String),
                                                  dic2 As Dictionary(Of String, String)) As Boolean

        ' [1] → [2] 方向チェック
        If Not DicCompareNoKeyIsSpaceOneWay(dic1, dic2) Then
            Return False
        End If
        ' [2] → [1] 方向チェック（逆向き）
        If Not DicCompareNoKeyIsSpaceOneWay(dic2, dic1) Then
            Return False
        End If

        Return True
    End Function

    Private Shared Function DicCompareNoKeyIsSpaceOneWay(
        baseDic As Dictionary(Of String, String),
        targetDic As Dictionary(Of String, String)
    ) As Boolean

        ' A blank base value only requires that the target's value, if the key exists, is blank
        ' too. A non-blank base value requires the key to be present with the same trimmed text.
        For Each key In baseDic.Keys
            Dim v1 = baseDic(key)
            Dim hasKey = targetDic.ContainsKey(key)

            ' 一方が空（nullや空文字）
            If String.IsNullOrWhiteSpace(v1) Then
                If hasKey Then
                    Dim v2 = targetDic(key)
                    If Not String.IsNullOrWhiteSpace(v2) Then
                        Return False ' v1は空だけどv2はある → NG
                    End If
                End If
                Continue For
            End If

            ' ここまで来たらv1は空でない → targetDicにキーがなければNG
            If Not hasKey Then
                Return False
            End If

            Dim v2val = targetDic(key)
            If Trim(v1) <> Trim(v2val) Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Guards updates by type. An existing key accepts only an objValue whose runtime type name
    ''' equals the stored value's, which here is always Decimal, so an Integer 5 raises the mismatch
    ''' ArgumentException inside the wrapper. A new key is added without that check, with objValue
    ''' converted to Decimal on the way in. A Nothing objValue fails at GetType for an existing key.
    ''' </summary>
    Public Sub ValueSet(ByRef dic As Dictionary(Of String, Decimal), ByVal strKey As String, ByVal objValue As Object)
        Try
            If dic.ContainsKey(strKey) = True Then
                If dic(strKey).GetType.Name = objValue.GetType.Name Then
                    dic(strKey) = objValue
                Else
                    Throw New ArgumentException(String.Format("キー:{0}のセットしたい値（型：{1}）と元の値（型：{2}）との型が一致していません", strKey, objValue.GetType.Name, dic(strKey).GetType.Name))
                End If
            Else
                dic.Add(strKey, objValue)
            End If
        Catch ex As Exception
            Throw New Exception("ディクショナリ値セットエラー", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same guard for Integer values: an existing key accepts only an Int32, so a Long or a numeric
    ''' string is rejected. A new key takes anything convertible to Integer.
    ''' </summary>
    Public Sub ValueSet(ByRef dic As Dictionary(Of String, Integer), ByVal strKey As String, ByVal objValue As Object)
        Try
            If dic.ContainsKey(strKey) = True Then
                If dic(strKey).GetType.Name = objValue.GetType.Name Then
                    dic(strKey) = objValue
                Else
                    Throw New ArgumentException(String.Format("キー:{0}のセットしたい値（型：{1}）と元の値（型：{2}）との型が一致していません", strKey, objValue.GetType.Name, dic(strKey).GetType.Name))
                End If
            Else
                dic.Add(strKey, objValue)
            End If
        Catch ex As Exception
            Throw New Exception("ディクショナリ値セットエラー", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same guard for strings. An existing key whose stored value is Nothing fails at GetType and
    ''' surfaces as the wrapped set error.
    ''' </summary>
    Public Sub ValueSet(ByRef dic As Dictionary(Of String, String), ByVal strKey As String, ByVal objValue As Object)
        Try
            If dic.ContainsKey(strKey) = True Then
                If dic(strKey).GetType.Name = objValue.GetType.Name Then
                    dic(strKey) = objValue
                Else
                    Throw New ArgumentException(String.Format("キー:{0}のセットしたい値（型：{1}）と元の値（型：{2}）との型が一致していません", strKey, objValue.GetType.Name, dic(strKey).GetType.Name))
                End If
            Else
                dic.Add(strKey, objValue)
            End If
        Catch ex As Exception
            Throw New Exception("ディクショナリ値セットエラー", ex)
        End Try
    End Sub
    ''' <summary>
    ''' No type guard: any value, including Nothing, replaces an existing entry or is added as a new
    ''' one. The dictionary itself is never replaced; only its content changes.
    ''' </summary>
    Public Sub ValueSet(ByRef dic As Dictionary(Of String, Object), ByVal strKey As String, ByVal objValue As Object)
        Try
            If dic.ContainsKey(strKey) = True Then
                If dic(strKey) Is Nothing Then
                    dic(strKey) = objValue
                Else
                    dic(strKey) = objValue
                End If
            Else
                dic.Add(strKey, objValue)
            End If
        Catch ex As Exception
            Throw New Exception("ディクショナリ値セットエラー", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Scripting.DictionaryをDictionary(Of String, Object)に変換します
    ''' Scripting.Dictionaryを使用する場合は、Option Strict を Off にして下さい
    ''' </summary>
    ''' <param name="sdic"></param>
    ''' <returns></returns>
    Public Function ConvertFromScriptingDictionary(sdic As Scripting.Dictionary) As Dictionary(Of String, Object)
        ' Each key is stored under its ToString text. Two Scripting.Dictionary keys with the same
        ' text, such as the number 1 and the string "1", collide, Add throws, and the Catch
        ' rethrows with the original stack.
        Dim gdic As New Dictionary(Of String, Object)
        Try
            For Each key In sdic.Keys()
                gdic.Add(key.ToString, sdic(key))
            Next
        Catch ex As Exception
            Throw
        End Try
        Return gdic
    End Function
    ''' <summary>
    ''' Dictionary(Of String, Object) Scripting.Dictionary に変換します
    ''' Scripting.Dictionaryを使用する場合は、Option Strict を Off にして下さい
    ''' </summary>
    ''' <param name="gdic"></param>
    ''' <returns></returns>
    Public Function ConvertToScriptingDictionary(gdic As Dictionary(Of String, Object)) As Scripting.Dictionary
        ' Entries are added in gdic's enumeration order, and values are placed as they are, not
        ' copied.
        Dim sdic As New Scripting.Dictionary
        Try
            For Each kvp As KeyValuePair(Of String, Object) In gdic
                sdic.Add(kvp.Key, kvp.Value)
            Next
        Catch ex As Exception
            Throw
        End Try
        Return sdic
    End Function
    ''' <summary>
    ''' Dictionary(Of String, Object) OrderedDictionary に変換します
    ''' OrderedDictionaryを使用する場合は、Option Strict を Off にして下さい
    ''' </summary>
    ''' <param name="gdic"></param>
    ''' <returns></returns>
    Public Function Convert_To_OrderedDictionary_From_GenericDictionary(gdic As Dictionary(Of String, Object)) As Specialized.OrderedDictionary
        ' OrderedDictionary keeps the sequence of these Add calls, so its order is gdic's
        ' enumeration order at the time of the call, and items can also be read by index.
        Dim odic As New Specialized.OrderedDictionary
        Try
            For Each kvp As KeyValuePair(Of String, Object) In gdic
                odic.Add(kvp.Key, kvp.Value)
            Next
        Catch ex As Exception
            Throw
        End Try
        Return odic
    End Function
    ''' <summary>
    ''' OrderedDictionary に Dictionary(Of String, Object)　に変換します
    ''' OrderedDictionaryを使用する場合は、Option Strict を Off にして下さい
    ''' </summary>
    ''' <param name="gdic"></param>
    ''' <returns></returns>
    Public Function Convert_To_GenericDictionary_From_OrderedDictionary(gdic As Specialized.OrderedDictionary) As Dictionary(Of String, Object)
        Dim dic As New Dictionary(Of String, Object)
        Try

            ' The enumerator yields DictionaryEntry values read through an Object variable, which
            ' makes Key and Value late-bound. Non-string keys are converted to text as they are
            ' added, so keys with equal text make Add throw.
            Dim ido As IDictionaryEnumerator = gdic.GetEnumerator

            While ido.MoveNext
                Dim str As Object = ido.Current

                dic.Add(str.Key, str.Value)

            End While
        Catch ex As Exception
            Throw
        End Try
        Return dic
    End Function
    ''' <summary>
    ''' Returns the stored value, or DefaultValue when the key is missing or the stored value is
    ''' Nothing. The test is Is Nothing, so a stored 0 or "" is returned as it is.
    ''' </summary>
    Public Function ValueGet(ByVal dic As Dictionary(Of String, Object), ByVal strKey As String, ByVal DefaultValue As Object) As Object
        ValueGet = DefaultValue
        Try
            If dic.ContainsKey(strKey) = True Then
                ValueGet = dic(strKey)
                If ValueGet Is Nothing Then
                    ValueGet = DefaultValue
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' A boxed Decimal is never Nothing, so DefaultValue comes back only for a missing key, and a
    ''' stored 0 is returned as 0.
    ''' </summary>
    Public Function ValueGet(ByVal dic As Dictionary(Of String, Decimal), ByVal strKey As String, ByVal DefaultValue As Object) As Object
        ValueGet = DefaultValue
        Try
            If dic.ContainsKey(strKey) = True Then
                ValueGet = dic(strKey)
                If ValueGet Is Nothing Then
                    ValueGet = DefaultValue
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' A stored Nothing gives DefaultValue; a stored "" is returned unchanged.
    ''' </summary>
    Public Function ValueGet(ByVal dic As Dictionary(Of String, String), ByVal strKey As String, ByVal DefaultValue As Object) As Object
        ValueGet = DefaultValue
        Try
            If dic.ContainsKey(strKey) = True Then
                ValueGet = dic(strKey)
                If ValueGet Is Nothing Then
                    ValueGet = DefaultValue
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' As with Decimal, only a missing key yields DefaultValue.
    ''' </summary>
    Public Function ValueGet(ByVal dic As Dictionary(Of String, Integer), ByVal strKey As String, ByVal DefaultValue As Object) As Object
        ValueGet = DefaultValue
        Try
            If dic.ContainsKey(strKey) = True Then
                ValueGet = dic(strKey)
                If ValueGet Is Nothing Then
                    ValueGet = DefaultValue
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reads a value in the type named by typValue.Name. String, Int32, Int64 and DateTime go
    ''' through the ValueGetSub overload for the typed local, which returns the stored value only
    ''' when its runtime type already fits and returns the default otherwise. Decimal, Single,
    ''' Double and Boolean instead convert with CDec, CSng, CDbl or CBool, ignore DefaultValue, and
    ''' give 0 or False for a missing key. Other types get the raw value or DefaultValue.
    ''' </summary>
    Public Function ValueGet(ByVal dic As Dictionary(Of String, Object), ByVal strKey As String, ByVal typValue As Type, ByVal DefaultValue As Object) As Object
        Dim Ret As Object = DefaultValue
        Dim strRet As String = ""
        Try
            Select Case typValue.Name
                Case GetType(System.String).Name
                    ' The = comparison with Nothing is true for any value equal to its type's
                    ' default, so Nothing and "" both become "" here, and in the date branch the
                    ' minimum DateTime is replaced by the branch's literal.
                    If DefaultValue = Nothing Then
                        DefaultValue = ""
                    End If
                    ValueGetSub(dic, strKey, strRet, DefaultValue)
                    Return strRet

                Case GetType(System.Int32).Name
                    Dim intRet As Integer

                    If DefaultValue = Nothing Then
                        DefaultValue = 0
                    End If
                    ValueGetSub(dic, strKey, intRet, DefaultValue)
                    ' Bracket-format values are strings and JSON integers arrive as Int64, so both
                    ' give the default here. A stored "12" returns 0 from this branch but 12 from
                    ' the Decimal branch.
                    Return intRet

                Case GetType(System.Int64).Name
                    Dim lngRet As Long
                    If DefaultValue = Nothing Then
                        DefaultValue = 0
                    End If
                    ValueGetSub(dic, strKey, lngRet, DefaultValue)
                    Return lngRet

                Case GetType(System.DateTime).Name
                    Dim lngRet As DateTime
                    If DefaultValue = Nothing Then
                        DefaultValue = #1/1/1900#
                    End If
                    ValueGetSub(dic, strKey, lngRet, DefaultValue)
                    Return lngRet

                Case GetType(System.Decimal).Name
                    If dic.ContainsKey(strKey) = True Then
                        Ret = dic(strKey)
                        ' Ret = Nothing is a value comparison, so a stored 0 or "" returns 0
                        ' before CDec is reached. A non-numeric string makes CDec throw, and the
                        ' Catch rethrows it.
                        If Ret = Nothing Then
                            Return 0
                        Else
                            Return CDec(Ret)
                        End If
                    Else
                        Return 0
                    End If

                Case GetType(System.Single).Name
                    If dic.ContainsKey(strKey) = True Then
                        Ret = dic(strKey)
                        If Ret = Nothing Then
                            Return 0
                        Else
                            Return CSng(Ret)
                        End If
                    Else
                        Return 0
                    End If

                Case GetType(System.Double).Name
                    If dic.ContainsKey(strKey) = True Then
                        Ret = dic(strKey)
                        If Ret = Nothing Then
                            Return 0
                        Else
                            Return CDbl(Ret)
                        End If
                    Else
                        Return 0
                    End If

                Case GetType(System.Boolean).Name
                    If dic.ContainsKey(strKey) = True Then
                        Ret = dic(strKey)
                        ' CBool accepts "True"/"False" text and numbers, with 0 as False. A stored
                        ' "" or False passes the Nothing test and returns False directly.
                        If Ret = Nothing Then
                            Return False
                        Else
                            Return CBool(Ret)
                        End If
                    Else
                        Return False
                    End If

                Case Else
                    ' This branch returns a stored Nothing as Nothing, not DefaultValue.
                    If dic.ContainsKey(strKey) Then
                        Ret = dic(strKey)
                    End If
                    Return Ret

            End Select
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Sets Ret to DefaultValue first and overwrites it only when the key holds a boxed Int32. A
    ''' stored Long, Decimal or numeric string leaves the default.
    ''' </summary>
    Public Sub ValueGetSub(dic As Dictionary(Of String, Object), ByVal strKey As String, ByRef Ret As Int32,
                    Optional ByVal DefaultValue As Int32 = 0)
        Ret = DefaultValue
        Try
            If dic.ContainsKey(strKey) AndAlso TypeOf dic(strKey) Is Int32 Then
                Ret = dic(strKey)
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Accepts Int32 as well as Int64, because Int32 widens to Long without loss.
    ''' </summary>
    Public Sub ValueGetSub(dic As Dictionary(Of String, Object), ByVal strKey As String, ByRef Ret As Int64,
                    Optional ByVal DefaultValue As Int64 = 0)
        Ret = DefaultValue
        Try
            If dic.ContainsKey(strKey) AndAlso (TypeOf dic(strKey) Is Int64 OrElse TypeOf dic(strKey) Is Int32) Then
                Ret = dic(strKey)
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Only a stored DateTime is taken, so a date stored as text, as the bracket format stores it,
    ''' gives DefaultValue. Newtonsoft parses ISO-style date strings into DateTime by default, so
    ''' dates read from JSON usually qualify.
    ''' </summary>
    Public Sub ValueGetSub(dic As Dictionary(Of String, Object), ByVal strkey As String, ByRef Ret As DateTime,
                    Optional ByVal DefaultValue As DateTime = #1/1/1900#)
        Ret = DefaultValue
        Try
            If dic.ContainsKey(strkey) AndAlso TypeOf dic(strkey) Is DateTime Then
                Ret = dic(strkey)
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Only a stored String is returned. Numbers or dates under the key give DefaultValue rather
    ''' than their text.
    ''' </summary>
    Public Sub ValueGetSub(dic As Dictionary(Of String, Object), ByVal strkey As String, ByRef Ret As String,
                    Optional ByVal DefaultValue As String = "")
        Ret = DefaultValue
        Try
            If dic.ContainsKey(strkey) AndAlso TypeOf dic(strkey) Is String Then
                Ret = dic(strkey).ToString
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub


    ''' <summary>
    ''' Collects each missing key from a ";"-separated list into NotExistKeys, each followed by ";".
    ''' Empty pieces are skipped, but pieces are not trimmed, so "a; b" looks for " b". Example:
    ''' "a;b;c" against a dictionary holding only "b" returns False with "a;c;".
    ''' </summary>
    Public Function KeysExistCheck(dic As Dictionary(Of String, Object), ByVal Keys As String, ByRef NotExistKeys As String) As Boolean

        Dim ret As Boolean = True
        Try
            NotExistKeys = ""
            For Each strkey As String In Keys.Split(";")
                If strkey.Length > 0 Then
                    If dic.ContainsKey(strkey) = False Then
                        NotExistKeys = NotExistKeys & strkey & ";"
                        ret = False
                    End If
                End If
            Next
            Return ret

        Catch ex As Exception
            Throw New Exception("Dictionaryキー検索エラー", ex)
        End Try
    End Function


    ''' <summary>
    ''' Each public field and property of Type needs a key with its exact name, and the member's
    ''' text form must contain the stored value's runtime type name followed by a space. Methods,
    ''' events and extra keys are ignored. A stored Nothing fails at GetType and surfaces as the
    ''' wrapped exception.
    ''' </summary>
    Public Function ArgumentCheck(dic As Dictionary(Of String, Object), ByVal Type As System.Type) As Boolean

        Try

            Dim members() As System.Reflection.MemberInfo = Type.GetMembers()
            For i As Integer = 0 To members.Length - 1
                Select Case members(i).MemberType
                    Case System.Reflection.MemberTypes.Field, System.Reflection.MemberTypes.Property
                        If dic.ContainsKey(members(i).Name) = True Then
                            If Not members(i).ToString.Contains(dic(members(i).Name).GetType.Name & " ") Then
                                Return False
                            End If
                        Else
                            Return False
                        End If
                End Select
            Next i
            Return True

        Catch ex As Exception
            Throw New Exception("引数Dictionaryキー検索エラー、データ型エラー", ex)
        End Try
    End Function
    ''' <summary>
    ''' コードの並び換え
    ''' </summary>
    ''' <param name="strKey">並び換えるコード</param>
    ''' <param name="dicItiranW">新規マスター一覧</param>
    ''' <param name="dicItiran">旧マスター一覧</param>
    ''' <returns></returns>
    Public Function CodeSort(strKey As String, ByRef dicItiranW As Dictionary(Of Decimal, String),
                             dicItiran As Dictionary(Of Decimal, String)
                             ) As Boolean
        ' Rebuilds dicItiranW as dicItiran reordered by code. strKey lists "_"-separated
        ' fragments, each optionally followed by a bracketed digit count, as in "A[3]_B". For each
        ' fragment, the matching records are added in ascending sort-key order, and a record
        ' already placed by an earlier fragment is skipped. Records matching no fragment come
        ' last. The result order is the order in which entries were added to dicItiranW.
        Try
            Dim skf As New SkClasses.Common.SkStringMath.SkStringData
            Dim skm As New SkClasses.Common.SkStringMath.SkStringMath

            Dim dicScode As New SortedDictionary(Of String, Integer)
            Dim dicScodeW As New SortedDictionary(Of String, Integer)
            Dim dicItiranK As New Dictionary(Of Decimal, String)

            Dim maxLenth As Integer = 0
            Dim intK1桁数 As Integer = -1

            dicItiranW.Clear()

            ' dicItiranK starts as a copy of every record and loses each record any fragment
            ' matches, leaving the records for the final pass.
            dicCopy(dicItiranK, dicItiran)

            strKey = skf.skReplace(strKey, "　", "")

            Dim strKeys() As String = Microsoft.VisualBasic.Split(strKey, "_")

            For Each strK1 As String In strKeys
                If Not String.IsNullOrWhiteSpace(strK1) Then

                    intK1桁数 = -1
                    ' StrConv Narrow lets full-width brackets and digits count, so "A[3]" yields
                    ' 3. Without a single "[...]" part or a numeric count, the value stays -1,
                    ' which means no padding in CodeNoNukidashi.
                    If Split(StrConv(strK1, VbStrConv.Narrow), "[").Count = 2 Then
                        Dim str桁数 As String = Split(StrConv(strK1, VbStrConv.Narrow), "[")(1)
                        If Split(str桁数, "]").Count = 2 Then
                            If IsNumeric(Split(str桁数, "]")(0)) = True Then
                                intK1桁数 = Split(str桁数, "]")(0)
                            End If
                        End If

                    End If
                    '対象となるコードとそのレコード更新番号を抽出し、コード長が最も長いコードの長さを求める
                    dicScode.Clear()
                    dicScodeW.Clear()
                    For Each kvp1 As KeyValuePair(Of Decimal, String) In dicItiran
                        Dim strコード長 As String = skf.skReplace(skf.PrmGet(kvp1.Value, "コード"), "　", "")
                        strコード長 = skf.skReplace(strコード長, " ", "")
                        ' Matching is a substring test on the fragment text before "[", so
                        ' fragment "A" also takes a code such as "BA2".
                        If Not strコード長 Is Nothing AndAlso strコード長.Contains(Split(strK1.Trim, "[")(0)) Then
                            dicItiranK.Remove(kvp1.Key)
                            strコード長 = CodeNoNukidashi(strコード長, kvp1.Key, intK1桁数)
                            ' maxLenth is not reset between fragments, so the padding width only
                            ' grows, and the leftover pass uses the widest code seen.
                            If maxLenth < strコード長.Length Then
                                maxLenth = strコード長.Length
                            End If
                            dicScode.Add(strコード長, CInt(kvp1.Key))
                        End If
                    Next
                    '桁合わせする
                    For Each kvp1 As KeyValuePair(Of String, Integer) In dicScode
                        Dim strコード As String = ""
                        If kvp1.Key.LastIndexOf("_") > -1 Then
                            strコード = kvp1.Key.Substring(0, kvp1.Key.LastIndexOf("_"))
                        Else
                            strコード = kvp1.Key
                        End If
                        ' Cuts off the record-number suffix, pads or truncates the code part with
                        ' spaces to maxLenth, and appends "_" and the record number again. With
                        ' maxLenth 6, the code part "AB" becomes "AB" followed by four spaces,
                        ' then "_" and StrSuti("D5", record).
                        dicScodeW.Add((strコード & Space(maxLenth)).Substring(0, maxLenth) & "_" & skm.StrSuti("D5", kvp1.Value), kvp1.Value)
                    Next
                    For Each kvp1 As KeyValuePair(Of String, Integer) In dicScodeW
                        ' Keeps the first placement of a record that matched more than one
                        ' fragment.
                        If dicItiranW.ContainsKey(CDec(kvp1.Value)) = False Then
                            dicItiranW.Add(CDec(kvp1.Value), dicItiran(CDec(kvp1.Value)))
                        End If
                    Next
                End If
            Next

            'コードが空欄の場合はそのまま追加
            dicScode.Clear()
            intK1桁数 = -1
            ' The leftover pass uses a digit count only when strKey is a single fragment with no
            ' "_".
            If StrConv(strKey, VbStrConv.Narrow).IndexOf("_") = -1 AndAlso
                                Split(StrConv(strKey, VbStrConv.Narrow), "[").Count = 2 Then
                Dim str桁数 As String = Split(StrConv(strKey, VbStrConv.Narrow), "[")(1)
                If Split(str桁数, "]").Count = 2 Then
                    If IsNumeric(Split(str桁数, "]")(0)) = True Then
                        intK1桁数 = Split(str桁数, "]")(0)
                    End If
                End If
            End If
            '対象となるコードとそのレコード更新番号を抽出し、コード長が最も長いコードの長さを求める
            For Each kvp1 As KeyValuePair(Of Decimal, String) In dicItiranK
                Dim strコード As String = skf.skReplace(skf.PrmGet(kvp1.Value, "コード"), "　", "")
                strコード = skf.skReplace(strコード, " ", "")
                ' A record with no code still gets a key from its record number, so it sorts among
                ' the leftovers.
                If strコード Is Nothing Then
                    strコード = ""
                End If
                strコード = CodeNoNukidashi(strコード, kvp1.Key, intK1桁数)
                If maxLenth < strコード.Length Then
                    maxLenth = strコード.Length
                End If
                dicScode.Add(strコード, CInt(kvp1.Key))
            Next
            '桁合わせする
            For Each kvp1 As KeyValuePair(Of String, Integer) In dicScode
                Dim strコード As String = ""

                If kvp1.Key.LastIndexOf("_") > -1 Then
                    strコード = kvp1.Key.Substring(0, kvp1.Key.LastIndexOf("_"))
                Else
                    strコード = kvp1.Key
                End If
                dicScodeW.Add((strコード & Space(maxLenth)).Substring(0, maxLenth) & "_" & skm.StrSuti("D5", kvp1.Value), kvp1.Value)
            Next
            ' dicScodeW still holds the last fragment's keys, but those records are already in
            ' dicItiranW and are skipped, so only leftovers are appended here.
            For Each kvp1 As KeyValuePair(Of String, Integer) In dicScodeW
                If dicItiranW.ContainsKey(CDec(kvp1.Value)) = False Then
                    dicItiranW.Add(CDec(kvp1.Value), dicItiran(CDec(kvp1.Value)))
                End If
            Next

            Return True
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' コード（引数strCode)の数字（カラー、サイズ、見切り品種区分、プレート区分）を取り出し（引数strCode.取出し）、
    ''' 取出したコード末尾の数字を12桁になるまで手前に０を補ったコードを返します。
    ''' 数字を取り出した後の文字列と上で作成した数字を取り出した文字列とを_（アンダースコア）で結合し、末尾にレコード更新番号を連結し返します。
    ''' </summary>
    ''' <param name="strCode">コード</param>
    ''' <param name="intRecKey">更新番号</param>
    ''' <param name="int桁数">最大カラーサイズコード長</param>
    ''' <returns></returns>
    Public Function CodeNoNukidashi(strCode As String, intRecKey As Integer, int桁数 As Integer) As String
        ' Builds a sort key: each digit run becomes its own "_"-separated part formatted by
        ' StrSuti with "D12", other characters are copied, and StrSuti("D5", intRecKey) closes the
        ' key. Tracing "A12B" with int桁数 -1: at "B", the run "12" is flushed, giving "A_" +
        ' StrSuti("D12","12") + "_B". Then "_" and the record part follow. CodeSort removes that
        ' record part at the final "_".
        Try
            Dim skm As New SkClasses.Common.SkStringMath.SkStringMath
            Dim strNew As String = ""
            Dim strNo As String = ""
            For i As Integer = 0 To strCode.Length - 1
                If IsNumeric(strCode.Substring(i, 1)) = True Then
                    strNo = strNo & strCode.Substring(i, 1)
                Else
                    '数字部分が途切れた際、数字部分をコード配列に追加
                    If strNo.Length > 0 Then
                        If Not String.IsNullOrWhiteSpace(strNew) Then
                            strNew = strNew & "_"
                        End If
                        If int桁数 > 0 Then         '桁数に満たない場合、不足桁数を加算
                            ' Appends zeros on the right from the run length up to int桁数: run "5"
                            ' with int桁数 3 loops j = 1 to 3 and becomes "5000". A run longer than
                            ' int桁数 gets none.
                            For j As Integer = strNo.Length To int桁数
                                strNo = strNo & "0"
                            Next
                        End If
                        strNew = strNew & skm.StrSuti("D12", strNo) & "_"

                        strNo = ""
                    End If
                    strNew = strNew & strCode.Substring(i, 1)
                End If
            Next
            'コード末尾が数字なら数字部分をコード配列に追加
            If Not String.IsNullOrWhiteSpace(strNo) AndAlso
                            IsNumeric(strNo) = True Then
                ' A code ending in digits flushes its last run here. A code ending in another
                ' character only gets the "_" before the record number.
                If Not String.IsNullOrWhiteSpace(strNew) Then
                    strNew = strNew & "_"
                End If

                If int桁数 > 0 Then     '桁数に満たない場合、不足桁数を加算
                    For j As Integer = strNo.Length To int桁数
                        strNo = strNo & "0"
                    Next
                End If

                strNew = strNew & skm.StrSuti("D12", strNo) & "_"
            Else
                If Not String.IsNullOrWhiteSpace(strNew) Then
                    strNew = strNew & "_"
                End If
            End If
            ' An empty code yields the record-number part alone.
            strNew = strNew & skm.StrSuti("D5", intRecKey)

            Return strNew

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Parses strPrm and merges the nested dictionary found under the top-level key equal to the
    ''' trimmed strKey into dic, overwriting existing keys and adding new ones. A Nothing dic is
    ''' replaced by a new one. Parse failures are absorbed by the three-argument
    ''' dicserializeReverce, so they do not by themselves make this return False.
    ''' </summary>
    Public Function DicReverse(strKey As String, strPrm As String, ByRef dic As Dictionary(Of String, Object)) As Boolean
        Try
            Dim fc As New DORVEVIA.Maintenance.Dictionary
            Dim dic逆 As New Dictionary(Of String, Object)
            Dim dic1 As Dictionary(Of String, Object)

            If IsNothing(dic) Then
                dic = New Dictionary(Of String, Object)
            End If

            fc.dicserializeReverce(0, dic逆, strPrm)

            For Each kvp In dic逆
                dic1 = New Dictionary(Of String, Object)
                If TypeOf kvp.Value Is Dictionary(Of String, Object) Then
                    dic1 = dic逆(kvp.Key)
                    If kvp.Key = Trim(strKey) Then
                        For Each kvp18 In dic1
                            If dic.ContainsKey(kvp18.Key) Then
                                dic(kvp18.Key) = kvp18.Value
                            Else
                                dic.Add(kvp18.Key, kvp18.Value)
                            End If
                        Next
                    End If
                End If
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' intKaiso 0 writes indented JSON with each vbCrLf replaced by "[J改行]", which JsonDeserialize
    ''' undoes. Any other value writes bracket text whose top level number is intKaiso + 1, with -1
    ''' mapped to level 1. Text written with -1 is read back by dicserializeReverce with intKaiso 0,
    ''' using the same separators. Failures return False.
    ''' </summary>
    Public Function dicserialize(intKaiso As Integer, dic As Dictionary(Of String, Object), ByRef strPrm As String, strDelimita1 As String, strDelimita2 As String, strDicKeyword As String) As Boolean
        Try
            If intKaiso = 0 Then
                strPrm = JsonConvert.SerializeObject(dic, Formatting.Indented)
                strPrm = skData.skReplace(strPrm, vbCrLf, "[J改行]")
            Else
                If intKaiso = -1 Then
                    intKaiso = 0
                End If
                strPrm = ""
                If Not dicserialize_sub(intKaiso, dic, strPrm, strDelimita1, strDelimita2, strDicKeyword) Then
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Each pair is written as "[" &amp; strDelimita2 &amp; level &amp; "]", the key, "[" &amp;
    ''' strDelimita1 &amp; level &amp; "]" and the value. Nested dictionaries write the keyword
    ''' marker and recurse one level deeper. With the defaults and intKaiso -1,
    ''' {"a":"x","b":{"c":"y"}} becomes "[区分1]a[,1]x[区分1]b[,1][Dic][区分2]c[,2]y". Nothing is escaped,
    ''' so keys and values must not contain their level's separators.
    ''' </summary>
    Public Function dicserialize_sub(intKaiso As Integer, dic As Dictionary(Of String, Object), ByRef strPrmAll As String, strDelimita1 As String, strDelimita2 As String, strDicKeyword As String) As Boolean
        Try
            If dic Is Nothing Then
                Return True
            End If
            Dim strDelimita As String
            intKaiso = intKaiso + 1

            strDelimita = "[" & strDelimita1 & Trim(CStr(intKaiso)) & "]"
            Dim strPrm As String = ""
            For Each kvp276 As KeyValuePair(Of String, Object) In dic
                strPrm = "[" & strDelimita2 & Trim(CStr(intKaiso)) & "]"
                If TypeOf kvp276.Value Is String Then
                    strPrm = strPrm & kvp276.Key & strDelimita & kvp276.Value
                ElseIf TypeOf kvp276.Value Is DateTime Then
                    ' Dates are written with ToString in the current culture and are read back as
                    ' strings.
                    strPrm = strPrm & kvp276.Key & strDelimita & kvp276.Value.ToString
                ElseIf IsNumeric(kvp276.Value) Then
                    strPrm = strPrm & kvp276.Key & strDelimita & CStr(kvp276.Value)
                Else
                    ' Anything that is not a string, date or number is treated as a nested
                    ' dictionary. Nothing or an empty dictionary writes a bare marker, and a value
                    ' that cannot convert to Dictionary(Of String, Object) makes the call return
                    ' False.
                    strPrm = strPrm & kvp276.Key & strDelimita & "[" & strDicKeyword & "]"
                    If Not dicserialize_sub(intKaiso, kvp276.Value, strPrm, strDelimita1, strDelimita2, strDicKeyword) Then
                        Return False
                    End If
                End If
                strPrmAll = strPrmAll & strPrm
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Uses the separators "," and "区分" and the keyword "Dic"; intKaiso still chooses between JSON
    ''' and bracket text.
    ''' </summary>
    Public Function dicserialize(intKaiso As Integer, dic As Dictionary(Of String, Object), ByRef strPrm As String) As Boolean
        Try
            strPrm = ""
            Return dicserialize(intKaiso, dic, strPrm, ",", "区分", "Dic")
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' シリアライズしたディクショナリーを復元します
    ''' </summary>
    ''' <param name="intKaiso"></param>
    ''' <param name="dic"></param>
    ''' <param name="strPrm"></param>
    ''' <param name="strDelimita1"></param>
    ''' <param name="strDelimita2"></param>
    ''' <param name="strDicKeyword"></param>
    ''' <returns></returns>
    Public Function dicserializeReverce(intKaiso As Integer, ByRef dic As Dictionary(Of String, Object), strPrm As String, strDelimita1 As String, strDelimita2 As String, strDicKeyword As String) As Boolean
        ' Text starting with "{" is JSON; it replaces dic entirely and is allowed only at intKaiso
        ' 0. Otherwise entries are added to the existing dic, which keeps its current entries. All
        ' plain values come back as strings, so numbers need the converting branches of ValueGet.
        Try
            '20211203 JSON形式変換対応
            If strPrm.TrimStart.StartsWith("{") Then
                If intKaiso <> 0 Then
                    Throw New ApplicationException("intKaiso=0 以外でJosn形式でシリアライズされた文字列をDictinaryに戻せません。 intKaiso=" & intKaiso)
                End If
                dic = JsonDeserialize(strPrm)
                Return True
            End If

            intKaiso = intKaiso + 1

            ' The piece before the first separator is empty and has no key/value separator, so it
            ' is skipped. A nested block stays inside its parent's piece because its separators
            ' carry a higher level number.
            For Each str As String In Split(strPrm, "[" & strDelimita2 & Trim(CStr(intKaiso)) & "]")
                Dim strSep = "[" & strDelimita1 & Trim(CStr(intKaiso)) & "]"
                If str.Contains(strSep) = True Then
                    ' A value is nested only when it starts with the keyword marker and has text
                    ' after it. A bare marker falls to the plain branch.
                    If Split(str, strSep)(1).Length > ("[" & strDicKeyword & "]").Length AndAlso
                         Split(str, strSep)(1).Substring(0, ("[" & strDicKeyword & "]").Length) = "[" & strDicKeyword & "]" Then
                        Dim dic1 As New Dictionary(Of String, Object)
                        dicserializeReverce(intKaiso, dic1, Split(str, strSep)(1).Substring(("[" & strDicKeyword & "]").Length), strDelimita1, strDelimita2, strDicKeyword)
                        ' Nested entries use Add, so a repeated key throws. Plain entries below
                        ' keep the first value seen for a key.
                        dic.Add(Split(str, strSep)(0), dic1)
                    Else
                        If Not dic.ContainsKey(Split(str, strSep)(0)) Then
                            dic.Add(Split(str, strSep)(0), skData.skReplace(Split(str, strSep)(1), "[" & strDicKeyword & "]", ""))
                        End If
                    End If
                End If
            Next
            Return True
        Catch ex As Exception
            Throw New Exception("dicserializeReverce　シリアライズした文字列Dictionaryに戻せませんでした。", ex)
        End Try
    End Function

    ''' <summary>
    ''' Leaves out the "[J改行]" substitution, so the output keeps its line breaks. JsonDeserialize
    ''' and dicserializeReverce read either form.
    ''' </summary>
    Public Function JsonSerialize(dic As Dictionary(Of String, Object)) As String
        Try
            Return JsonConvert.SerializeObject(dic, Formatting.Indented)
        Catch ex As Exception
            Throw New Exception("JsonSerialize シリアライズに失敗しました。", ex)
        End Try
    End Function

    ''' <summary>
    ''' Swallows every exception and returns False. DicCompare and DicReverse call this form, so
    ''' malformed input there leaves an empty or partly filled dictionary instead of raising an
    ''' error.
    ''' </summary>
    Public Function dicserializeReverce(intKaiso As Integer, ByRef dic As Dictionary(Of String, Object), strPrm As String) As Boolean
        Try
            dicserializeReverce(intKaiso, dic, strPrm, ",", "区分", "Dic")
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
End Namespace
