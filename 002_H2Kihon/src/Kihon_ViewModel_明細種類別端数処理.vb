''' <summary>
''' Builds, parses and evaluates rounding formulas written as nested iif conditions on ABS(数値), and
''' holds the rows a WPF settings screen edits. The constructor fills the lookup tables in a set
''' order: threshold prefixes with their labels, rounding-function codes with their labels, one row
''' per threshold plus a final 条件以外 row, and alias names with their formulas. Reading 特殊端数処理関数 folds
''' the rows' 設定値 into one formula, and Get条件別端数処理一覧From特殊端数処理関数 splits a formula back into those
''' rows. A 設定値 change on an item of 条件別端数処理Collection raises PropertyChanged for 特殊端数処理関数, except
''' while the split runs with the suppress flag set. GetDicParaFrom特殊端数処理関数 parses a formula into a
''' condition-to-function map, which GetParaFrom特殊端数処理関数 and Get端数処理For処理数値 use.
''' </summary>
Public Class Kihon_ViewModel_明細種類別端数処理
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' 2023/06/04 以下のものを作成する。
    ''' ・端数処理が設定されたDictionary（ViewModelクラスのフィールド）
    ''' ・端数処理Parameter
    ''' ・端数処理設定に関するプロパティ
    ''' ・端数処理設定画面、端数処理を行うクラスに渡す際に、既存のDictionaryを格納するListに変換する処理

    Protected WithEvents _colHasu As SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of H2Classes.Model.Row_KeisanSettei_Meisai)

    ''' <summary>
    ''' 条件別端数処理コレクション-------------------
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property 条件別端数処理Collection As SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of H2Classes.Model.Row_KeisanSettei_Meisai)
        Get
            ' The collection is created on first read from _lstHasu, which the constructor has
            ' already filled. Assigning it to the WithEvents field is what lets
            ' _colHasu_ItemPropertyChanged receive item changes.
            If _colHasu Is Nothing Then
                _colHasu = New SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of H2Classes.Model.Row_KeisanSettei_Meisai)(_lstHasu)
            End If
            Return _colHasu
        End Get
    End Property

    ''' <summary>
    ''' Rows are kept in a fixed order: thresholds 1000000 down to 1, then 条件以外. Each 設定値 is a
    ''' function code that is a key of _dic端数関数, 処理しない, or blank. Both the formula builder and the
    ''' splitter walk the rows in this order.
    ''' </summary>
    Private _lstHasu As List(Of H2Classes.Model.Row_KeisanSettei_Meisai)
    'デフォルト条件を保持するDictionary（key：条件式、Value：桁）
    Protected _dic条件式 As Dictionary(Of String, Integer)
    ''' <summary>
    ''' Maps each threshold prefix to its screen label, e.g. "iif(ABS(数値) &gt;= 10000, " to 1万円以上.
    ''' It also maps 条件以外 to itself, which _dic条件式 does not contain.
    ''' </summary>
    Protected _dic条件式表示 As Dictionary(Of String, String)
    ''' <summary>
    ''' Maps a function code to its label, e.g. "切り捨て(数値, -3)" to 千円未満切り捨て. The 設定しない and 処理しない
    ''' entries map to themselves.
    ''' </summary>
    Protected _dic端数関数 As Dictionary(Of String, String)
    ''' <summary>
    ''' Maps an alias name to the formula it stands for.
    ''' </summary>
    Protected _dicエイリアス As Dictionary(Of String, String)
    ''' <summary>
    ''' Maps a Row_T400 L003_行 value, as text, to its A010_リストデータ. It stays Nothing until a
    ''' non-empty row list is supplied.
    ''' </summary>
    Protected _dicエイリアスFor明細種類別単位当たり端数処理 As Dictionary(Of String, String)

    Public Function Get特殊端数処理関数(
        ByVal bln100万円以上10000円止 As Boolean,
        ByVal bln10万以上1000円止め As Boolean,
        ByVal bln1万円以上100円止め As Boolean,
        ByVal bln10円以上10円止め As Boolean,
        ByVal bln1円以上1円止め As Boolean,
        ByVal bln1円未満切捨てしない As Boolean,
        ByVal 端数処理 As String) As String
        Dim strResult As String = ""
        Dim dec値 As Integer
        Dim int端数桁 As Integer

        Dim int数 As Integer = 0
        Dim str括弧 As String = ""

        Try
            ' A blank 端数処理 returns "" whatever the flags are, because no function name can be
            ' written into the formula.
            If String.IsNullOrWhiteSpace(端数処理) Then
                Return ""
            End If

            '100万円以上
            If bln100万円以上10000円止 Then
                dec値 = 1000000
                int端数桁 = -4
                ' Each enabled threshold opens one iif. Its true branch rounds at digit int端数桁,
                ' and its false branch is whatever follows in the chain. str括弧 collects one ")"
                ' per opened iif so the chain can be closed at the end.
                strResult = strResult &
                    String.Format("iif(ABS(数値) >= {0}, {2}(数値, {1}), ",
                        dec値, int端数桁, 端数処理)
                int数 += 1
                str括弧 = str括弧 & ")"
            End If

            ' 10万円以上
            If bln10万以上1000円止め Then
                dec値 = 100000
                int端数桁 = -3
                strResult = strResult &
                    String.Format("iif(ABS(数値) >= {0}, {2}(数値, {1}), ",
                        dec値, int端数桁, 端数処理)
                int数 += 1
                str括弧 = str括弧 & ")"
            End If

            ' 1万円以上
            If bln1万円以上100円止め Then
                dec値 = 10000
                int端数桁 = -2
                int数 += 1
                strResult = strResult &
                    String.Format("iif(ABS(数値) >= {0}, {2}(数値, {1}), ",
                        dec値, int端数桁, 端数処理)
                str括弧 = str括弧 & ")"
            End If

            '1000円以上:無し

            ' 100円以上:無し

            ' 10円以上
            If bln10円以上10円止め Then
                dec値 = 10
                int端数桁 = -1
                int数 += 1
                strResult = strResult &
                    String.Format("iif(ABS(数値) >= {0}, {2}(数値, {1}), ",
                        dec値, int端数桁, 端数処理)
                str括弧 = str括弧 & ")"
            End If

            ' 1円以上
            If bln1円以上1円止め Then
                dec値 = 1
                int端数桁 = 0
                int数 += 1
                strResult = strResult &
                    String.Format("iif(ABS(数値) >= {0}, {2}(数値, {1}), ",
                        dec値, int端数桁, 端数処理)
                str括弧 = str括弧 & ")"
            End If

            ' This is the innermost false branch. It is either the value unchanged or the value
            ' rounded at digit 0.
            If bln1円未満切捨てしない Then
                strResult = strResult & "数値"
            Else
                strResult = strResult & String.Format("{1}(数値, {0})", 0, 端数処理)
            End If

            ' Example with only the 10万 and 1万 flags set, 端数処理 切り捨て and bln1円未満切捨てしない False: the
            ' result is "iif(ABS(数値) >= 100000, 切り捨て(数値, -3), iif(ABS(数値) >= 10000, 切り捨て(数値, -2),
            ' 切り捨て(数値, 0)))".
            strResult = strResult.TrimEnd & str括弧

        Catch ex As Exception
            ' Any exception yields an empty formula rather than a partial one.
            strResult = ""
        End Try
        Return strResult

    End Function

    Public ReadOnly Property 特殊端数処理関数 As String
        Get
            ' The formula is rebuilt from the current rows on every read, so it is never cached.
            Return Get特殊端数処理関数(_lstHasu)
        End Get
    End Property

    Protected Overridable Function Get特殊端数処理関数(ByVal lst端数処理 As List(Of H2Classes.Model.Row_KeisanSettei_Meisai)) As String
        ' A null or empty list gives Nothing, not "".
        If lst端数処理 Is Nothing OrElse lst端数処理.Count = 0 Then
            Return Nothing
        End If

        Dim strResult As String = ""
        Dim str括弧 As String = ""

        Try
            For Each dr In lst端数処理
                Dim str名称 As String = dr.名称
                ' The 条件以外 row becomes the innermost else branch. Because it comes last in
                ' _lstHasu, it closes the chain.
                If str名称 = "条件以外" Then
                    ' A blank 条件以外 adds 数値 only after at least one condition has been written. If
                    ' every row is blank, the formula is "".
                    If String.IsNullOrWhiteSpace(dr.設定値) Then
                        If Not String.IsNullOrWhiteSpace(strResult) Then
                            strResult = strResult & "数値"
                        End If
                    ElseIf dr.設定値 = "処理しない" Then
                        strResult = strResult & "数値"
                    Else
                        strResult = strResult & dr.設定値
                    End If
                ElseIf Not String.IsNullOrWhiteSpace(dr.設定値) Then
                    ' 処理しない under a condition writes 数値 as that condition's true branch, which
                    ' leaves the value unchanged.
                    If dr.設定値 = "処理しない" Then
                        strResult = strResult & dr.条件式
                        strResult = strResult & "数値, "
                        str括弧 = str括弧 & ")"
                    Else
                        strResult = strResult & dr.条件式
                        strResult = strResult & dr.設定値 & ", "
                        str括弧 = str括弧 & ")"
                    End If
                End If
            Next

            ' Example: 10万円以上 set to "切り捨て(数値, -3)" and 条件以外 blank gives "iif(ABS(数値) >= 100000,
            ' 切り捨て(数値, -3), 数値)".
            strResult = strResult.TrimEnd & str括弧
            Return strResult

        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Works like the list version, but the keys are screen labels. The nesting follows the order
    ''' in which the dictionary enumerates its entries.
    ''' </summary>
    Public Function Get特殊端数処理関数(ByVal dic端数処理 As Dictionary(Of String, String)) As String
        Dim strResult As String = ""
        Dim str括弧 As String = ""
        Dim str条件式 As String

        For Each kvp In dic端数処理
            ' Turns the label back into its iif prefix, or 条件以外 into itself.
            str条件式 = Get条件式From条件式表示(kvp.Key)
            If str条件式 = "条件以外" Then
                If String.IsNullOrWhiteSpace(kvp.Value) Then
                    If Not String.IsNullOrWhiteSpace(strResult) Then
                        strResult = strResult & "数値"
                    End If
                ElseIf kvp.Value = "処理しない" Then
                    strResult = strResult & "数値"
                Else
                    strResult = strResult & kvp.Value
                End If
            ElseIf Not String.IsNullOrWhiteSpace(kvp.Value) Then
                strResult = strResult & str条件式
                strResult = strResult & " " & If(kvp.Value = "処理しない", "数値", kvp.Value) & ", "
                str括弧 = str括弧 & ")"
            End If
        Next

        strResult = strResult.TrimEnd & str括弧
        Return strResult

    End Function

    Protected Overridable Function Get条件式From条件式表示(ByVal str条件式表示 As String) As String
        ' This is a reverse lookup by value. When no value matches, FirstOrDefault returns a
        ' default pair whose Key is Nothing.
        Return _dic条件式表示.Where(Function(kvp) kvp.Value = str条件式表示).FirstOrDefault().Key
    End Function

    Public Function Get説明文() As String
        ' Help text explaining the per-condition settings, with a worked example.
        Return "条件毎に、端数処理を設定してください。" & vbCrLf &
            "端数処理対象の数値の大きさに関係なく、一律の端数処理を設定したい場合は、「条件以外」行だけ端数処理を設定してください。" & vbCrLf &
            vbCrLf &
            "設定例）" & vbCrLf &
            "「10 万円以上 1,000 円止め、1 万円以上 100 円止め、10 円以上 10 円止め、1 円以上 1 円止め、円未満 切捨てしない」の場合" & vbCrLf &
            "　「100万円以上」を「設定しない」（空白）、「10万円以上」を「千円未満切り捨て」、「1万円以上」を「百円未満切り捨て」、「1000円以上」を「設定しない」（空白）、「100円以上」を「設定しない」（空白）、「10円以上」を「十円未満切り捨て」、「1円以上」を「小数第１位切り捨て」、「条件以外」は設定しない（空白）" & vbCrLf &
            "にそれぞれ設定してください。" & vbCrLf &
            "「円止め」の場合" & vbCrLf &
            "　「条件以外」を「小数第１位切り捨て」、他は「設定しない」（空白）" & vbCrLf &
            "に設定してください。"
    End Function

    Public Function Get説明文ReadOnly関数() As String
        ' The same help text for the read-only view of a system-defined function.
        Return "システムで設定している固有の関数の為、編集はできません。" & vbCrLf &
            "条件毎に、端数処理が設定されます。" & vbCrLf &
            vbCrLf &
            "設定例）" & vbCrLf &
            "「10 万円以上 1,000 円止め、1 万円以上 100 円止め、10 円以上 10 円止め、1 円以上 1 円止め、円未満 切捨てしない」の場合" & vbCrLf &
            "　「100万円以上」を「設定しない」（空白）、「10万円以上」を「千円未満切り捨て」、「1万円以上」を「百円未満切り捨て」、「1000円以上」を「設定しない」（空白）、「100円以上」を「設定しない」（空白）、「10円以上」を「十円未満切り捨て」、「1円以上」を「小数第１位切り捨て」、「条件以外」は設定しない（空白）" & vbCrLf &
            "にそれぞれ設定されます。" & vbCrLf &
            "「有効４桁四捨五入」の場合" & vbCrLf &
            "　「条件以外」を「有効４桁四捨五入」、他は「設定しない」（空白）" & vbCrLf &
            "に設定されます。"
    End Function

    ''' <summary>
    ''' Reverses the flag-based Get特殊端数処理関数, filling the flags and the rounding name from a formula.
    ''' It returns False only when an exception occurs.
    ''' </summary>
    Public Function GetParaFrom特殊端数処理関数(
        ByRef bln100万円以上10000円止 As Boolean,
        ByRef bln10万以上1000円止め As Boolean,
        ByRef bln1万円以上100円止め As Boolean,
        ByRef bln10円以上10円止め As Boolean,
        ByRef bln1円以上1円止め As Boolean,
        ByRef bln1円未満切捨てしない As Boolean,
        ByRef 端数処理 As String,
        ByVal 特殊端数処理関数 As String) As Boolean

        Dim dicKansu As Dictionary(Of String, String) = Nothing

        Try
            ' A blank formula clears every flag but leaves 端数処理 as the caller passed it.
            If String.IsNullOrWhiteSpace(特殊端数処理関数) Then
                bln100万円以上10000円止 = False
                bln10万以上1000円止め = False
                bln1万円以上100円止め = False
                bln10円以上10円止め = False
                bln1円以上1円止め = False
                bln1円未満切捨てしない = False
            ElseIf 特殊端数処理関数.Contains("iif") AndAlso GetDicParaFrom特殊端数処理関数(特殊端数処理関数, dicKansu) Then
                ' Threshold flags are only ever set True here, so a flag the caller passed in as
                ' True stays True even when its condition is absent.
                For Each kvp In dicKansu
                    Dim strKey As String = kvp.Key
                    ' Both the signed prefix and the ABS(数値) prefix are compared for each
                    ' threshold.
                    If strKey = String.Format("iif(数値 >= {0}, ", 1000000) OrElse strKey = String.Format("iif(ABS(数値) >= {0}, ", 1000000) Then
                        bln100万円以上10000円止 = True
                    ElseIf strKey = String.Format("iif(数値 >= {0}, ", 100000) OrElse strKey = String.Format("iif(ABS(数値) >= {0}, ", 100000) Then
                        bln10万以上1000円止め = True
                    ElseIf strKey = String.Format("iif(数値 >= {0}, ", 10000) OrElse strKey = String.Format("iif(ABS(数値) >= {0}, ", 10000) Then
                        bln1万円以上100円止め = True
                    ElseIf strKey = String.Format("iif(数値 >= {0}, ", 10) OrElse strKey = String.Format("iif(ABS(数値) >= {0}, ", 10) Then
                        bln10円以上10円止め = True
                    ElseIf strKey = String.Format("iif(数値 >= {0}, ", 1) OrElse strKey = String.Format("iif(ABS(数値) >= {0}, ", 1) Then
                        bln1円以上1円止め = True
                    ElseIf strKey = "条件以外" Then
                        ' A trailing 数値 means no rounding happens below 1 yen.
                        If kvp.Value = "数値" Then
                            bln1円未満切捨てしない = True
                        Else
                            bln1円未満切捨てしない = False
                        End If
                    End If

                    ' 端数処理 is filled only while it is blank. The words are checked in the order
                    ' 切り捨て, 切り上げ, 四捨五入, 五捨五入, so the first value that contains one of them decides
                    ' the name.
                    If String.IsNullOrWhiteSpace(端数処理) Then
                        Select Case True
                            Case kvp.Value.Contains("切り捨て")
                                端数処理 = "切り捨て"
                            Case kvp.Value.Contains("切り上げ")
                                端数処理 = "切り上げ"
                            Case kvp.Value.Contains("四捨五入")
                                端数処理 = "四捨五入"
                            Case kvp.Value.Contains("五捨五入")
                                端数処理 = "五捨五入"
                        End Select
                    End If
                Next
            End If
        Catch ex As Exception
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' 引数に指定された端数処理を行う関数を取得する
    ''' </summary>
    ''' <param name="strHasu"></param>
    ''' <returns></returns>
    Public Function Get端数処理fromエイリアス関数(strHasu As String)
        Dim strResult As String = ""
        ' Returns the label for a function code, or "" when the code is not a key.
        If _dic端数関数.ContainsKey(strHasu) Then
            strResult = _dic端数関数(strHasu)
        End If
        Return strResult
    End Function

    ''' <summary>
    ''' 特殊端数処理関数及び数値から、データ処理対象に設定されている端数処理を行う関数を取得する
    ''' エイリアス関数
    ''' </summary>
    ''' <param name="特殊端数処理関数"></param>
    ''' <param name="decValue"></param>
    ''' <returns></returns>
    Public Function Get端数処理For処理数値(ByVal 特殊端数処理関数 As String, ByVal decValue As Decimal) As String

        ' 特記仕様書より
        ' 条件式を上から判定していき、「処理数値」が最初に当てはまった条件式にデータ処理対象の端数処理を適用するものとする。
        ' データ処理対象の端数処理は、 端数処理関数より適用する。

        Dim dicHasu As New Dictionary(Of String, String)
        Dim strKey As String = ""
        Dim strData対象処理Key As String = ""
        Dim strData対象処理 As String = ""
        ' dicHasu comes back in threshold order, largest first, with 条件以外 last. The first
        ' condition the value meets therefore wins.
        If GetDicParaFrom特殊端数処理関数(特殊端数処理関数, dicHasu) Then
            For Each de In dicHasu
                strKey = de.Key
                ' 条件以外 catches a value that met none of the earlier conditions.
                If strKey = "条件以外" Then
                    strData対象処理Key = de.Value
                    Exit For
                End If
                ' Keys that are not threshold prefixes are skipped.
                If _dic条件式.ContainsKey(strKey) Then
                    'ABS(数値)の値を比較対象としていることに留意すること
                    If strKey.Contains("ABS(数値)") Then
                        '比較対象が、ABS(処理数値)である場合
                        If System.Math.Abs(decValue) < _dic条件式(strKey) Then
                            '処理数値の絶対値が比較対象より小さい時
                            Continue For
                        Else
                            '処理数値の絶対値が比較対象以上である場合
                            strData対象処理Key = de.Value
                            Exit For
                        End If
                    End If
                    ' Only keys without ABS(数値) reach this line. They are compared with the signed
                    ' value.
                    If decValue >= _dic条件式(strKey) Then
                        strData対象処理Key = de.Value
                        Exit For
                    End If
                End If
            Next
        End If
        ' Example: for "iif(ABS(数値) >= 100000, 切り捨て(数値, -3), 切り捨て(数値, 0))" and -250000, the first
        ' key matches and the result is 千円未満切り捨て. For 5, the value falls to 条件以外 and the result is
        ' 小数第１位切り捨て. A trailing 数値 is not a key of _dic端数関数, so it returns "".
        If Not String.IsNullOrWhiteSpace(strData対象処理Key) AndAlso
        _dic端数関数.ContainsKey(strData対象処理Key) Then
            strData対象処理 = _dic端数関数(strData対象処理Key)
        End If

        Return strData対象処理

    End Function

    Public Function Get端数処理関数一覧() As Dictionary(Of String, String)
        ' Returns the field itself, so a caller that edits the dictionary changes this instance's
        ' table.
        Return _dic端数関数
    End Function

    ''' <summary>
    ''' 画面項目「条件別端数処理一覧」に値を設定するためのもの
    ''' </summary>
    ''' <param name="特殊端数処理関数"></param>
    ''' <returns></returns>
    Public Function Get条件別端数処理一覧From特殊端数処理関数(特殊端数処理関数 As String) As Boolean

        Dim str計算式 As String = ""
        Dim str設定値 As String = ""
        Dim str関数py As String = ""
        Dim str1円未満切捨てしない As String = ""
        Dim str条件式 As String = ""

        Try
            If String.IsNullOrWhiteSpace(特殊端数処理関数) Then
                str計算式 = ""
            End If

            ' Suppresses the per-row change events while rows are assigned, so that exactly one
            ' notification is raised when the split finishes.
            _bln_colHasu_ItemPropertyChanged_Off = True

            ' Working copy of the formula. It is shortened each time a row's condition and
            ' function are consumed.
            str計算式 = String.Copy(特殊端数処理関数)

            'iif(数値 >= 1000000, 四捨五入(数値, -5 *1円未満切捨てしない, iif(数値 >= 100000, 四捨五入(数値, -4 *1円未満切捨てしない, 設定値

            For Each dr条件 In _lstHasu

                str条件式 = dr条件.条件式

                If dr条件.名称 = "条件以外" Then
                    ' If nothing is left of the formula, the 条件以外 row keeps its previous 設定値.
                    If Not String.IsNullOrWhiteSpace(str計算式) Then
                        ' A leftover 数値 shows as blank, unless the whole formula is just 数値. That
                        ' case shows as 処理しない, so rebuilding gives 数値 again.
                        If str計算式 = "数値" Then
                            If 特殊端数処理関数 = "数値" Then
                                dr条件.設定値 = "処理しない"
                            Else
                                dr条件.設定値 = ""
                            End If
                        Else
                            dr条件.設定値 = str計算式
                        End If
                    End If
                Else
                    ' The prefix must sit at the start of what remains. Because rows are visited
                    ' largest first, conditions are consumed only in descending order.
                    If str計算式.StartsWith(str条件式) Then
                        str設定値 = str計算式.Substring(str条件式.Length)
                        ' If the function is not recognised, the text is not consumed. Later
                        ' threshold rows then fail to match, and 条件以外 receives the rest of the
                        ' text.
                        If Not Get端数処理式(str設定値, str関数py) Then
                            dr条件.設定値 = ""
                        Else
                            ' Removes the function code, drops the one ")" that closes this iif
                            ' from the end, then removes the separating comma. Example: "切り捨て(数値,
                            ' -3), 数値)" leaves 数値.
                            str1円未満切捨てしない = str設定値.Substring(str関数py.Length)
                            str1円未満切捨てしない = str1円未満切捨てしない.Substring(0, str1円未満切捨てしない.Length - 1)
                            str計算式 = str1円未満切捨てしない.Trim.TrimStart(","c).TrimStart()
                            If str関数py = "数値" Then
                                dr条件.設定値 = "処理しない"
                            Else
                                dr条件.設定値 = str関数py
                            End If
                        End If
                    Else
                        dr条件.設定値 = ""
                    End If
                End If
            Next

            _bln_colHasu_ItemPropertyChanged_Off = False
            OnPropertyChanged("特殊端数処理関数")

        Catch ex As Exception
            ' On failure the method returns False without raising the notification. Finally still
            ' clears the suppress flag.
            Return False
        Finally
            _bln_colHasu_ItemPropertyChanged_Off = False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' エイリアス関数の名称を引数として、計算式のパラメータを取得する
    ''' </summary>
    ''' <returns></returns>
    Public Function GetDicParaFrom特殊端数処理関数(ByVal 特殊端数処理関数 As String, ByRef dicKansu As Dictionary(Of String, String)) As Boolean

        ' A null formula returns False before dicKansu is touched.
        If 特殊端数処理関数 Is Nothing Then
            Return False
        End If
        Dim strSetumei As String = 特殊端数処理関数.Trim()
        Dim str計算式 As String
        Dim str関数py As String = ""
        Dim str1円未満切捨てしない As String = ""
        Dim strkey As String = ""
        Try

            ' The ByRef dictionary is reused and emptied when given, or created when Nothing.
            If dicKansu Is Nothing Then
                dicKansu = New Dictionary(Of String, String)
            Else
                dicKansu.Clear()
            End If

            ' One pass over the prefixes, largest first. Example: "iif(ABS(数値) >= 100000, 切り捨て(数値,
            ' -3), 数値)" gives {"iif(ABS(数値) >= 100000, ": "切り捨て(数値, -3)", 条件以外: 数値}.
            For Each item In _dic条件式
                strkey = String.Copy(item.Key)
                If Not strSetumei.StartsWith(strkey) Then Continue For
                str計算式 = strSetumei.Substring(strkey.Length).TrimStart()
                'str計算式 → [ 数値, 0, ]または[ 設定しない ,]このイメージで取出し
                If Get端数処理式(str計算式, str関数py) Then
                    '端数処理があった場合
                    str1円未満切捨てしない = str計算式.Substring(str関数py.Length)
                    ' Removes the last character, which is the ")" that closes this iif level.
                    str1円未満切捨てしない = str1円未満切捨てしない.Substring(0, str1円未満切捨てしない.Length - 1)
                    strSetumei = str1円未満切捨てしない.Trim.TrimStart(","c).TrimStart()
                    If str関数py = "数値" Then
                        dicKansu.Add(strkey, "処理しない")
                    Else
                        dicKansu.Add(strkey, str関数py)
                    End If
                Else
                    ' An unrecognised function leaves strSetumei unchanged, so that text ends up
                    ' as the 条件以外 value.
                    str関数py = ""
                End If
            Next

            ' Whatever remains after every matched condition becomes the 条件以外 entry, e.g. 数値 or
            ' 切り捨て(数値, 0).
            If Not String.IsNullOrWhiteSpace(strSetumei) Then
                dicKansu.Add("条件以外", strSetumei)
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function


    Overridable Function Get端数処理Parameter() As List(Of H2.Kihon.端数処理Parameter)
        Dim ret As New List(Of H2.Kihon.端数処理Parameter)
        Dim al端数処理Parameter As H2.Kihon.端数処理Parameter
        Dim strA As String
        Try
            ' Adds every function label, including 設定しない, 処理しない and the ※ labels.
            For Each de In _dic端数関数
                strA = de.Value
                al端数処理Parameter = New H2.Kihon.端数処理Parameter
                al端数処理Parameter.名称 = strA
                ret.Add(al端数処理Parameter)
            Next
            For Each de In _dicエイリアス
                strA = de.Key
                ' Skips aliases named 有効… or ending in 五捨五入. Of the aliases Creatエイリアス関数 builds
                ' here, that leaves only the two added when IsEH is False.
                If strA.StartsWith("有効") OrElse strA.EndsWith("五捨五入") Then
                    Continue For
                End If
                al端数処理Parameter = New H2.Kihon.端数処理Parameter
                al端数処理Parameter.名称 = strA
                ret.Add(al端数処理Parameter)
            Next
            ' 計算式 is always the last choice in the list.
            Dim al計算式 As New H2.Kihon.端数処理Parameter
            al計算式.名称 = "計算式"
            ret.Add(al計算式)
        Catch ex As Exception
            ' Any exception yields an empty list instead of a partial one.
            Return New List(Of H2.Kihon.端数処理Parameter)
        End Try
        Return ret
    End Function

    Overridable Function Get端数処理ParameterWithOut設定しない() As List(Of H2.Kihon.端数処理Parameter)
        Dim ret As New List(Of H2.Kihon.端数処理Parameter)
        Dim al端数処理Parameter As H2.Kihon.端数処理Parameter
        Dim str名称 As String
        Try
            For Each de In _dic端数関数
                ' Same list as Get端数処理Parameter, without the 設定しない choice.
                If de.Key = "設定しない" OrElse de.Value = "設定しない" Then
                    Continue For
                End If
                str名称 = de.Value
                al端数処理Parameter = New H2.Kihon.端数処理Parameter
                al端数処理Parameter.名称 = str名称
                ret.Add(al端数処理Parameter)
            Next
            For Each de In _dicエイリアス
                str名称 = de.Key
                If str名称.StartsWith("有効") OrElse str名称.EndsWith("五捨五入") Then
                    Continue For
                End If
                al端数処理Parameter = New H2.Kihon.端数処理Parameter
                al端数処理Parameter.名称 = str名称
                ret.Add(al端数処理Parameter)
            Next
            Dim al計算式 As New H2.Kihon.端数処理Parameter
            al計算式.名称 = "計算式"
            ret.Add(al計算式)
        Catch ex As Exception
            Return New List(Of H2.Kihon.端数処理Parameter)
        End Try
        Return ret
    End Function


    ''' <summary>
    ''' Finds the first key of _dic端数関数, in insertion order, that starts the text, and returns that
    ''' key's exact text. The caller uses its length to step past it.
    ''' </summary>
    Private Function Get端数処理式(ByVal str関数式 As String, ByRef 端数処理式 As String) As Boolean

        Try
            For Each item In _dic端数関数
                If str関数式.StartsWith(item.Key) Then
                    端数処理式 = String.Copy(item.Key)
                    Return True
                End If
            Next
            ' Recognises the 数値, that 処理しない writes as a condition's branch.
            If str関数式.StartsWith("数値,") Then
                端数処理式 = "数値"
                Return True
            End If
        Catch ex As Exception
        End Try

        Return False

    End Function
    Public Function Get条件式表示() As Dictionary(Of String, String)
        Return _dic条件式表示
    End Function

    Protected Overridable Sub Creatエイリアス関数()
        _dicエイリアス = New Dictionary(Of String, String)
        Dim str数式 As String
        Dim strEi As String

        With _dicエイリアス
            ' The two special formulas are added only when IsEH returns False.
            If Not IsEH() Then

                '  iif(数値 >= 100000, 切り捨て(数値, -3) *1円未満切捨てしない, iif(数値 >= 10000, 切り捨て(数値, -2) *1円未満切捨てしない, iif(数値 >= 10, 切り捨て(数値, -1) *1円未満切捨てしない, iif(数値 >= 1, 切り捨て(数値, 0) *1円未満切捨てしない

                .Add("特殊：小田原②（ｂ）", "iif(ABS(数値) >= 100000, 切り捨て(数値, -3), iif(ABS(数値) >= 10000, 切り捨て(数値, -2), iif(ABS(数値) >= 10, 切り捨て(数値, -1), iif(ABS(数値) >= 1, 切り捨て(数値, 0), 数値))))")
                .Add("特殊：小田原③（ａ）", "iif(ABS(数値) >= 1000000, 切り捨て(数値, -4), iif(ABS(数値) >= 100000, 切り捨て(数値, -3), iif(ABS(数値) >= 10000, 切り捨て(数値, -2), iif(ABS(数値) >= 10, 切り捨て(数値, -1), iif(ABS(数値) >= 1, 切り捨て(数値, 0), 切り捨て(数値, 0))))))")
            End If

            For i = 1 To 4
                For Each str名称 In {"切り捨て", "切り上げ", "四捨五入"}
                    ' For example, i = 3 with 四捨五入 gives "有効桁(数値, 3, '四捨五入')" under the name
                    ' 有効３桁四捨五入.
                    str数式 = String.Format("有効桁(数値, {1}, '{0}')", str名称, i) '＿共通関数処理.cs　有効桁を確認のこと
                    Select Case i
                        Case 1
                            strEi = "有効１桁" & str名称
                        Case 2
                            strEi = "有効２桁" & str名称
                        Case 3
                            strEi = "有効３桁" & str名称
                        Case 4
                            strEi = "有効４桁" & str名称
                        Case Else
                            Continue For
                    End Select
                    _dicエイリアス.Add(strEi, str数式)
                Next
            Next
            ' i = 5 has no name, and Case Else skips it. The entries cover -5 to 4.
            For i = -5 To 5
                For Each str名称 In {"五捨五入"}
                    str数式 = String.Format("{0}(数値, {1})", str名称, i) '＿共通関数処理.cs　五捨五入を確認のこと
                    Select Case i
                        Case -5
                            strEi = "十万円未満" & str名称
                        Case -4
                            strEi = "一万円未満" & str名称
                        Case -3
                            strEi = "千円未満" & str名称
                        Case -2
                            strEi = "百円未満" & str名称
                        Case -1
                            strEi = "十円未満" & str名称
                        Case 0
                            strEi = "小数第１位" & str名称
                        Case 1
                            strEi = "小数第２位" & str名称
                        Case 2
                            strEi = "小数第３位" & str名称
                        Case 3
                            strEi = "小数第４位" & str名称
                        Case 4
                            strEi = "小数第５位" & str名称
                        Case Else
                            Continue For
                    End Select
                    _dicエイリアス.Add(strEi, str数式)
                    ' Each digit also gets a ※ variant whose formula carries the '位下げ処理' argument.
                    str数式 = String.Format("{0}(数値, {1}, '位下げ処理')", str名称, i)
                    _dicエイリアス.Add("※" & strEi, str数式)
                Next
            Next
        End With

    End Sub

    '辞書から指定された計算式に対するエイリアス関数を取得する
    Public Function Getエイリアス関数From計算式(ByVal str計算式 As String) As String
        Dim strResult As String = ""
        If _dicエイリアス Is Nothing Then
            Return strResult
        End If
        ' Exact string match on the formula. The first alias found is returned, or "" when there
        ' is none.
        For Each kvp In _dicエイリアス
            If kvp.Value = str計算式 Then
                strResult = kvp.Key
                Exit For
            End If
        Next
        Return strResult
    End Function

    'T400の明細種類毎の単位の端数処理取得に対応する中計 20221221
    Protected Overridable Sub Creatエイリアス関数For明細種類別単位当たり端数処理(lstT400 As List(Of H2Classes.Model.Row_T400))
        ' With no rows the dictionary stays Nothing, and the next lookup tries to build it again.
        If lstT400 IsNot Nothing AndAlso lstT400.Count > 0 Then
            _dicエイリアスFor明細種類別単位当たり端数処理 = New Dictionary(Of String, String)
            _dicエイリアスFor明細種類別単位当たり端数処理.Clear()
            For Each dr In lstT400
                ' A repeated L003_行 value makes Dictionary.Add throw.
                _dicエイリアスFor明細種類別単位当たり端数処理.Add(dr.L003_行.ToString, dr.A010_リストデータ)
            Next
        End If
    End Sub

    Public Function Getエイリアス関数From計算式For明細種類別単位当たり端数処理(ByVal str計算式 As String, lstT400 As List(Of H2Classes.Model.Row_T400)) As String
        ' Built lazily from the supplied rows on the first call that finds it missing.
        If _dicエイリアスFor明細種類別単位当たり端数処理 Is Nothing Then
            Creatエイリアス関数For明細種類別単位当たり端数処理(lstT400)
        End If
        Dim strResult As String = ""
        If _dicエイリアスFor明細種類別単位当たり端数処理 Is Nothing Then
            Return strResult
        End If
        For Each kvp In _dicエイリアスFor明細種類別単位当たり端数処理
            If kvp.Value = str計算式 Then
                strResult = kvp.Key
                Exit For
            End If
        Next
        Return strResult
    End Function

    Public Function Getエイリアス関数計算式(ByVal str関数名 As String) As String
        Dim strResult As String = ""
        If _dicエイリアス Is Nothing Then
            Return strResult
        End If
        ' Blank or unknown names give "".
        If String.IsNullOrWhiteSpace(str関数名) Then
            Return strResult
        End If
        If _dicエイリアス.ContainsKey(str関数名) Then
            strResult = _dicエイリアス(str関数名)
        Else
            strResult = ""
        End If
        Return strResult
    End Function

    Protected Overridable Sub Creat条件別端数処理一覧()

        ' New rows are appended to any rows already present.
        If _lstHasu Is Nothing Then
            _lstHasu = New List(Of H2Classes.Model.Row_KeisanSettei_Meisai)
        End If

        Try
            Dim strD As String
            Dim str桁数 As String
            Dim dr As H2Classes.Model.Row_KeisanSettei_Meisai
            ' Descending thresholds fix the row order that the builders and the splitter depend
            ' on.
            Dim aryInt As Integer() = New Integer() {1000000, 100000, 10000, 1000, 100, 10, 1}

            For Each int数 As Integer In aryInt

                strD = String.Format("iif(ABS(数値) >= {0}, ", int数)

                Select Case int数
                    Case 1000000
                        str桁数 = "100万円以上"
                    Case 100000
                        str桁数 = "10万円以上"
                    Case 10000
                        str桁数 = "1万円以上"
                    Case 1000
                        str桁数 = "1000円以上"
                    Case 100
                        str桁数 = "100円以上"
                    Case 10
                        str桁数 = "10円以上"
                    Case 1
                        str桁数 = "1円以上"

                    Case Else
                        str桁数 = ""
                End Select

                dr = New H2Classes.Model.Row_KeisanSettei_Meisai
                dr.名称_表示用 = str桁数
                dr.名称 = str桁数
                dr.条件式 = strD
                dr.名称_ID = CStr(int数)
                _lstHasu.Add(dr)

            Next

            dr = New H2Classes.Model.Row_KeisanSettei_Meisai
            dr.名称_表示用 = "条件以外"
            dr.名称 = "条件以外"
            ' 条件以外 is matched by 名称, not by 条件式, so 設定値 here is never used as a prefix.
            dr.条件式 = "設定値"
            dr.名称_ID = "条件以外"
            _lstHasu.Add(dr)

        Catch ex As Exception
            ' Any failure leaves the list empty rather than partly built.
            _lstHasu.Clear()
        End Try

    End Sub


    Protected Overridable Sub Creat条件式()

        _dic条件式 = New Dictionary(Of String, Integer)
        _dic条件式表示 = New Dictionary(Of String, String)

        Dim strD As String
        Dim str桁数 As String
        Dim aryInt As Integer() = New Integer() {1000000, 100000, 10000, 1000, 100, 10, 1}

        For Each dint As Integer In aryInt

            ' The trailing ", " keeps short prefixes from matching longer numbers. For example,
            ' "iif(ABS(数値) >= 1, " is not a prefix of "iif(ABS(数値) >= 10, ".
            strD = String.Format("iif(ABS(数値) >= {0}, ", dint)
            _dic条件式.Add(strD, dint)

            Select Case dint
                Case 1000000
                    str桁数 = "100万円以上"
                Case 100000
                    str桁数 = "10万円以上"
                Case 10000
                    str桁数 = "1万円以上"
                Case 1000
                    str桁数 = "1000円以上"
                Case 100
                    str桁数 = "100円以上"
                Case 10
                    str桁数 = "10円以上"
                Case 1
                    str桁数 = "1円以上"

                Case Else
                    str桁数 = ""
            End Select

            _dic条件式表示.Add(strD, str桁数)

        Next
        _dic条件式表示.Add("条件以外", "条件以外")

    End Sub


    Protected Overridable Sub Creat端数関数()

        _dic端数関数 = New Dictionary(Of String, String)

        ' These identity entries let 設定しない and 処理しない pass lookups in both directions.
        _dic端数関数.Add("設定しない", "設定しない")
        _dic端数関数.Add("処理しない", "処理しない")

        Dim strValueCode As String
        Dim strKey As String

        Dim i As Integer = -5
        Dim aryNaiyo As String()

        ' Digits run from -5 to 4; Case Else skips 5. Example: -3 with 切り捨て gives "切り捨て(数値, -3)"
        ' with the label 千円未満切り捨て.
        Do While i <= 5
            aryNaiyo = New String() {"切り捨て", "切り上げ", "四捨五入", "五捨五入"}
            For Each strValueNaiyo As String In aryNaiyo
                strValueCode = String.Format("{0}(数値, {1})", strValueNaiyo, i)
                Select Case i
                    Case -5
                        strKey = "十万円未満" + strValueNaiyo
                    Case -4
                        strKey = "一万円未満" + strValueNaiyo
                    Case -3
                        strKey = "千円未満" + strValueNaiyo
                    Case -2
                        strKey = "百円未満" + strValueNaiyo
                    Case -1
                        strKey = "十円未満" + strValueNaiyo
                    Case 0
                        strKey = "小数第１位" + strValueNaiyo
                    Case 1
                        strKey = "小数第２位" + strValueNaiyo
                    Case 2
                        strKey = "小数第３位" + strValueNaiyo
                    Case 3
                        strKey = "小数第４位" + strValueNaiyo
                    Case 4
                        strKey = "小数第５位" + strValueNaiyo
                    Case Else
                        Continue For
                End Select
                _dic端数関数.Add(strValueCode, strKey)
            Next

            i += 1
        Loop

        Dim k As Integer = -5
        Dim aryNaiyo位下げ As String()
        Dim str名称位下げ As String
        Do While k <= 5
            aryNaiyo位下げ = New String() {"切り捨て", "切り上げ", "四捨五入", "五捨五入"}
            For Each str名称位下げ In aryNaiyo位下げ
                ' The ※ entries use the three-argument form, so none of their codes starts with a
                ' two-argument code.
                strValueCode = String.Format("{0}(数値, {1}, '位下げ処理')", str名称位下げ, k)
                Select Case k
                    Case -5
                        strKey = "十万円未満" + str名称位下げ
                    Case -4
                        strKey = "一万円未満" + str名称位下げ
                    Case -3
                        strKey = "千円未満" + str名称位下げ
                    Case -2
                        strKey = "百円未満" + str名称位下げ
                    Case -1
                        strKey = "十円未満" + str名称位下げ
                    Case 0
                        strKey = "小数第１位" + str名称位下げ
                    Case 1
                        strKey = "小数第２位" + str名称位下げ
                    Case 2
                        strKey = "小数第３位" + str名称位下げ
                    Case 3
                        strKey = "小数第４位" + str名称位下げ
                    Case 4
                        strKey = "小数第５位" + str名称位下げ
                    Case Else
                        Continue For
                End Select
                _dic端数関数.Add(strValueCode, "※" + strKey)
            Next

            k += 1
        Loop

        Dim j As Integer = 1
        ' After this loop the table holds 94 entries: 2 fixed, 40 plain, 40 ※ and 12 有効 entries.
        Do While j <= 4
            Dim arystr As String() = New String() {"切り捨て", "切り上げ", "四捨五入"}
            For Each str名称 As String In arystr
                strValueCode = String.Format("有効桁(数値, {1}, '{0}')", str名称, j)
                Select Case j
                    Case 1
                        strKey = "有効１桁" + str名称
                    Case 2
                        strKey = "有効２桁" + str名称
                    Case 3
                        strKey = "有効３桁" + str名称
                    Case 4
                        strKey = "有効４桁" + str名称
                    Case Else
                        Continue For
                End Select
                _dic端数関数.Add(strValueCode, strKey)
            Next

            j += 1
        Loop

    End Sub

    ''' <summary>
    ''' 初期化
    ''' </summary>
    Public Sub New()
        ' The tables must exist before the rows and aliases are used. Creat条件別端数処理一覧 fills
        ' _lstHasu before 条件別端数処理Collection wraps it.
        Creat条件式()
        Creat端数関数()
        Creat条件別端数処理一覧()
        Creatエイリアス関数()
    End Sub

    Private _bln_colHasu_ItemPropertyChanged_Off As Boolean
    Private Sub _colHasu_ItemPropertyChanged(ByVal sender As Object, ByVal args As SkClasses.WPF.Collections.ItemPropertyChangedEventArgs) Handles _colHasu.ItemPropertyChanged
        ' Skips the event while Get条件別端数処理一覧From特殊端数処理関数 is writing rows.
        If _bln_colHasu_ItemPropertyChanged_Off Then
            Return
        End If

        ' Only 設定値 changes affect the formula. Other row properties raise nothing.
        Select Case args.PropertyName
            Case NameOf(H2Classes.Model.Row_KeisanSettei_Meisai.設定値)
                OnPropertyChanged(NameOf(特殊端数処理関数))
            Case Else
        End Select
    End Sub

#Region "INotifyPropertyChanged"

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Sub OnPropertyChanged(ByVal ChangedPropertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(ChangedPropertyName))
    End Sub

#End Region

    Private Function IsEH() As Boolean

        ' Reads the shared object stored under "variable" in the application properties. If it is
        ' absent or not a Global_Variable, the result is False.
        Dim ci As H2Classes.Model.Global_Variable = TryCast(System.Windows.Application.Current.Properties.Item("variable"), H2Classes.Model.Global_Variable)

        If ci IsNot Nothing Then
            Select Case ci.Program_Kubu
                Case 3, 9, 15, 18
                    Return True
                Case Else
            End Select
        End If

        Return False

    End Function ' IsEH

End Class
