' Two loaders for a partial class. 条件追加データ取込 parses one tab-separated record, which may be a fixed
' 8-column row, a 3-column condition entry or a longer row of 9 or more columns. It stores the
' row's name-selection flag, formula, calculation flag and code as "[,]"-joined fields under a
' text/unit/representative key, and joins repeated keys with "[;]". 参照コードデータ取込 passes every T055
' entry, then every T010 entry, through 参照コードデータ取込_dicT010_dicT055. That method uses
' 参照コードデータ取込_Sub to read fields and choose a price and mark, then appends one numbered row to a
' shared string. The string is then split into dic参照コード and dic登録単価. Every method catches its
' exceptions, and the two public ones log them and return False.
Option Explicit On
Imports H2.Common
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF.DirectorySelect

Partial Public Class H2_SP_JyokenJIdo

#Region "条件追加データ取込 条件追加データを取り込む"
    Public Function 条件追加データ取込(bln表示順 As Boolean, strHacyusya As String, ByRef dic追加コンボリスト As Dictionary(Of String, String),
                                dic発注者別_追加データ置換 As Dictionary(Of String, String), strRec As String, dic設定 As Dictionary(Of String, Object),
                                ByRef dic条件 As Dictionary(Of String, Object), strCsvPlus As String) As Boolean
        Try
            Dim vm As New H2_ViewModelClass
            'データ取込
            Dim strテキスト As String = ""
            Dim strコード As String = ""
            Dim str品名 As String = ""
            Dim str単位 As String = ""
            Dim strデータ As String = ""
            Dim strデータforコンボ As String = ""
            Dim str代表 As String = ""
            Dim str名称選択フラグ As String = ""
            Dim str表示順 As String = ""
            Dim str計算式 As String = ""
            Dim str計算フラグ As String = ""
            Dim str自動設定フラグ As String = ""
            Dim str印刷フラグ As String = ""

            Dim strRecX() As String
            ' An 8-column row is read by fixed position. Every other column count takes the Else
            ' branch.
            If Split(strRec, vbTab).Count = 8 Then
                If Trim(strRec) = "" Then
                    Return True 'データなし
                End If
                strRecX = Split(strRec, vbTab)
                If strRecX(7).Trim = "D000000000000000000000" Then strRecX(7) = "D099150000011000000000"
                ' An empty fourth column ends the call with True and adds nothing to dic追加コンボリスト.
                If Trim(strRecX(3)) = "" Then Return True '名称なし
                If strRecX(0) <> "" Then 'テキスト
                    strテキスト = Trim(strRecX(0))
                End If
                If strRecX(1) <> "" Then 'コード
                    strコード = Trim(strRecX(1))
                End If
                If strRecX(2) <> "" Then '品名
                    str品名 = Trim(strRecX(2))
                End If
                If strRecX(3) <> "" Then '単位
                    str単位 = Trim(strRecX(3))
                End If
                ' When column 5 holds "基準", the representative name comes from column 4, which
                ' also becomes the name-selection flag on the next lines.
                If strRecX(5) = "基準" Then
                    str代表 = Trim(strRecX(4))
                Else
                    str代表 = Trim(strRecX(5))
                End If
                str名称選択フラグ = strRecX(4)
                str計算式 = strRecX(6)
                str計算フラグ = strRecX(7)

            Else
                If Trim(strRec) = "" Then
                    Return True 'データなし
                End If
                strRecX = Split(strRec, vbTab)
                ' The Count > 3 guard lets 3-column rows reach the condition-entry check below
                ' without an index error.
                If strRecX.Count > 3 AndAlso Trim(strRecX(3)) = "" Then
                    Return True '名称なし
                End If

                ' A 3-column row is a condition entry stored in dic条件 as column0_column1 →
                ' column2. A repeated key shows a message and returns False, so the caller can
                ' stop the import.
                If strRecX.Count = 3 Then
                    If dic条件.ContainsKey(strRecX(0) & "_" & strRecX(1)) Then
                        System.Windows.MessageBox.Show("dic条件 キーが重複しています→" & strRecX(0) & "_" & strRecX(1))
                        Return False
                    End If
                    dic条件.Add(strRecX(0) & "_" & strRecX(1), strRecX(2))
                    Return True
                End If

                If strRecX(0) <> "" Then
                    strテキスト = Trim(strRecX(0))
                End If
                ' Column 4 is used as the code when it is a positive number and bln表示順 is False;
                ' otherwise column 1 is used if it is numeric. CInt rounds, so "12.6" is stored as
                ' "13", and a non-numeric code leaves the field empty.
                If IsNumeric(strRecX(4)) AndAlso CInt(strRecX(4)) > 0 AndAlso Not bln表示順 Then
                    strコード = CInt(strRecX(4))
                ElseIf IsNumeric(strRecX(1)) Then
                    strコード = CInt(strRecX(1))
                End If
                If strRecX(2) <> "" Then
                    '品名
                    Dim str品名C As String = Trim(strRecX(2))
                End If
                If strRecX(3) <> "" Then
                    '単位
                    str単位 = Trim(strRecX(3))
                End If

                ' For this price table type, and when the call is not "追加情報保存読込", a unit of the
                ' form タイトルN is renumbered only if some line of strCsvPlus contains both "タイトル3"
                ' and "再生ｸﾗｯｼｬﾗﾝ". strRec is reused as the loop variable, which is harmless
                ' because strRecX already holds the split record.
                If strHacyusya.Trim <> "追加情報保存読込" AndAlso
                vm.歩車道境界ブロック_判定(gstr単価表コード, "各種") = True Then
                    Dim blnPDF採用 As Boolean = False
                    For Each strRec In Split(strCsvPlus, vbCrLf)
                        If strRec.Contains("タイトル3") AndAlso strRec.Contains("再生ｸﾗｯｼｬﾗﾝ") Then
                            blnPDF採用 = True
                        End If
                    Next

                    ' Only N greater than 2 is shifted, so "タイトル3" becomes "タイトル4" and "タイトル2"
                    ' stays as it is.
                    If blnPDF採用 AndAlso IsNumeric(skData.skReplace(str単位, "タイトル", "")) AndAlso CInt(skData.skReplace(str単位, "タイトル", "")) > 2 Then
                        str単位 = "タイトル" & CInt(skData.skReplace(str単位, "タイトル", "")) + 1
                    End If
                End If

                ' When the first "[_]" segment of column 6 is "基準", column 5 holds both the
                ' representative and the selection flag. For "A[絞込X][_]B", the representative is
                ' "A[絞込X]" and the flag is "A[_]B", since the flag drops everything from "[絞込"
                ' onward in the first segment.
                If Split(strRecX(6), "[_]")(0).Trim = "基準" Then
                    '↓名称選択
                    If Split(strRecX(5), "[_]").Count > 1 Then
                        '↓str代表
                        str代表 = Trim(Split(strRecX(5), "[_]")(0))
                        '↓str名称選択フラグ
                        str名称選択フラグ = Split(Trim(Split(strRecX(5), "[_]")(0)), "[絞込")(0) & "[_]" & Trim(Split(strRecX(5), "[_]")(1))
                    Else
                        str代表 = Trim(strRecX(5)) '※追加で[_]が設定されていないが入ってくる。
                        str名称選択フラグ = strRecX(5)
                    End If
                Else
                    ' In the non-基準 case, column 6 is the representative and column 5 is the flag
                    ' unchanged.
                    str代表 = Trim(strRecX(6))
                    str名称選択フラグ = strRecX(5)
                End If
                ' Every flag from this branch goes through Jacic_csv判定式_成形 before it is stored.
                str名称選択フラグ = New H2Classes.ViewModel.ViewModel_Jacic().Jacic_csv判定式_成形(str名称選択フラグ)
                str計算式 = strRecX(7)
                '追加データ置換
                If dic発注者別_追加データ置換.ContainsKey(strRecX(8)) Then
                    str計算フラグ = vm.コード_先頭3バイト削除(skData.PrmGet(dic発注者別_追加データ置換(strRecX(8)), "A001"))
                Else
                    str計算フラグ = strRecX(8)
                End If
                ' Columns 9 and 10 are optional, and their fields stay empty when absent.
                If strRecX.Count > 9 Then str自動設定フラグ = strRecX(9)
                If strRecX.Count > 10 Then str印刷フラグ = strRecX(10)
            End If


            'コード参照が出来ないパターン
            If LCase(str計算フラグ).Contains(LCase("D0T")) Then
                Return True
            End If

            '見出し単価Ｃ欄 40★埋込★ 等への対応 成形
            str計算式 = vm.CodeOkikae(gdicT041, str計算式)

            '単価表コード埋め込み
            str計算フラグ = vm.CodeOkikae(gdicT041, str計算フラグ)

            ' The key is text, unit and the part of the representative before "[_]", joined by
            ' tabs. Rows that differ only after "[_]" therefore share one key.
            strデータforコンボ = strテキスト & vbTab & str単位 & vbTab & Split(str代表, "[_]")(0)
            ' The value has nine "[,]" fields: flag, formula, calc flag, "-----", two empty
            ' fields, code, auto-set flag and print flag. A repeated key appends another
            ' nine-field group after "[;]", so groups keep the order of the calls.
            If Not dic追加コンボリスト.ContainsKey(strデータforコンボ) Then
                dic追加コンボリスト.Add(strデータforコンボ, str名称選択フラグ & "[,]" & str計算式 & "[,]" & str計算フラグ & "[,]" &
                        "-----" & "[,]" & "[,]" & "[,]" & strコード & "[,]" & str自動設定フラグ & "[,]" & str印刷フラグ)
            Else
                dic追加コンボリスト(strデータforコンボ) &= "[;]" & str名称選択フラグ & "[,]" & str計算式 & "[,]" & str計算フラグ & "[,]" &
                        "-----" & "[,]" & "[,]" & "[,]" & strコード & "[,]" & str自動設定フラグ & "[,]" & str印刷フラグ
            End If
            Return True
        Catch ex As Exception
            ' Any exception is written to both the event log and the file log and shown to the
            ' user, and the call returns False.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            System.Windows.MessageBox.Show("条件追加データ取込 に失敗しました。")
            Return False
        End Try
    End Function
#End Region

#Region "参照コードデータ取込"
    ''' <summary>
    ''' dic参照コード and dic登録単価 are only added to or overwritten, never cleared, so calling this again
    ''' merges into earlier contents.
    ''' </summary>
    Public Function 参照コードデータ取込(ByRef dic参照コード As Dictionary(Of String, String),
                                         dicT055 As Dictionary(Of String, String),
                                         dicT010 As Dictionary(Of String, String),
                                         dicT040 As Dictionary(Of String, String),
                                         dic設定 As Dictionary(Of String, Object),
                                          ByRef dic登録単価 As Dictionary(Of String, String)) As Boolean
        Try
            Dim strData As String = ""
            Dim intCnt As Integer = 0
            ' T055 entries whose key contains the given B0K code are dropped through the empty
            ' Then branch. This happens only when 歩掛年月 falls in the 2017-04-01 to 2018-03-31
            ' window and gstr単価表コード appears in the listed string.
            For Each kvp In dicT055
                '2018/3/7開始の現場で使われる↓内訳コードのみ使用NG
                If dic設定.ContainsKey("歩掛年月") AndAlso IsDate(dic設定("歩掛年月")) AndAlso
                    CDate(dic設定("歩掛年月")) >= CDate("2017/04/01") AndAlso
                    CDate(dic設定("歩掛年月")) <= CDate("2018/03/31") AndAlso
                    "B3K00004-240010-00 B3K00011-422510-00 B3K00011-422520-00 B3K00004-CD240010-00 B3K00011-CD422510-00 B3K00011-CD422520-00 B3K00011-CDW422510-00 B3K00011-CDW422520-00".Contains(gstr単価表コード) AndAlso kvp.Key.Contains("T055_B0KB0K00000-CB000000-01") Then
                Else
                    参照コードデータ取込_dicT010_dicT055(dicT040, kvp.Key, kvp.Value, strData, intCnt, dic設定)
                End If
            Next
            ' T010 rows are appended after all T055 rows, so their sequence numbers continue after
            ' the T055 count.
            For Each kvp In dicT010
                参照コードデータ取込_dicT010_dicT055(dicT040, kvp.Key, kvp.Value, strData, intCnt, dic設定)
            Next

            ' The "pdf参照単価" parameter inside the M900 of dicT040("T040_0") is split on "|". The
            ' "コード" attribute of each record is collected as a set, and blank codes and duplicates
            ' are ignored. A missing "T040_0" key raises an exception, and the call returns False.
            Dim 品名寄名称選択 As New Dictionary(Of String, Object)
            Dim strM900 = skData.PrmGet(dicT040("T040_0"), "M900", vbTab)
            Dim PRM = skData.PrmGet(strM900, "pdf参照単価")
            Dim PRM属性 = skData.ParameterCenter属性名配列(PRM)
            Dim dic品名寄名称選択レコード = New Dictionary(Of String, String)
            For Each strRECx In Split(PRM, "|")
                Dim コード = skData.ParameterCenter値取出(strRECx, PRM属性, "コード")
                If Not String.IsNullOrWhiteSpace(コード) AndAlso
                        Not dic品名寄名称選択レコード.ContainsKey(コード) Then dic品名寄名称選択レコード.Add(コード, "")
            Next

            ' Empty segments can appear when a helper call failed after adding its "[;]"
            ' separator, and both loops skip them.
            Dim arr = Split(strData, "[;]")
            If gblnH2Mode Then
                For Each strRec In arr
                    If strRec <> "" Then
                        ' In H2 mode, the part of field 0 before "_" is mapped through kisotikan
                        ' and コード_先頭3バイト削除. The mapped value replaces that part everywhere in the
                        ' row and in the key. The first row for a key wins.
                        If gblnH2Mode Then
                            Dim strコード = Split(strRec, "[,]")(0)
                            Dim brfkisoコード = Split(Split(strRec, "[,]")(0), "_")(0)
                            Dim afkisoコード = brfkisoコード
                            If String.IsNullOrWhiteSpace(strコード) Then Continue For
                            Dim vm As New H2_ViewModelClass
                            afkisoコード = vm.コード_先頭3バイト削除(vm.kisotikan(brfkisoコード))
                            strRec = skData.skReplace(strRec, brfkisoコード, afkisoコード)
                            strコード = skData.skReplace(strコード, brfkisoコード, afkisoコード)
                            If Not dic参照コード.ContainsKey(strコード) Then
                                dic参照コード.Add(strコード, strRec)
                            End If
                        End If
                        ' A row whose field 9 is "登録単価" overwrites any earlier row for its key.
                        ' Its dic登録単価 mode is "参照単価" when field 7, the prefecture code, is in the
                        ' pdf set, and "" otherwise.
                        If Split(strRec, "[,]").Count > 9 AndAlso Split(strRec, "[,]")(9) = "登録単価" Then
                            dic参照コード(Split(strRec, "[,]")(0)) = strRec
                            Dim mode = ""
                            If dic品名寄名称選択レコード.ContainsKey(Split(strRec, "[,]")(7)) Then
                                mode = "参照単価"
                            End If
                            If Not dic登録単価.ContainsKey(Split(strRec, "[,]")(0)) Then
                                dic登録単価.Add(Split(strRec, "[,]")(0), mode)
                            Else
                                dic登録単価(Split(strRec, "[,]")(0)) = mode
                            End If
                        End If
                    End If
                Next
            Else
                ' Outside H2 mode, the raw field 0 is the key, and the first row wins unless a
                ' 登録単価 row replaces it.
                For Each strRec In arr
                    If strRec <> "" Then
                        If Not dic参照コード.ContainsKey(Split(strRec, "[,]")(0)) Then
                            dic参照コード.Add(Split(strRec, "[,]")(0), strRec)
                        End If
                        If Split(strRec, "[,]").Count > 9 AndAlso Split(strRec, "[,]")(9) = "登録単価" Then
                            dic参照コード(Split(strRec, "[,]")(0)) = strRec
                            Dim mode = ""
                            If dic品名寄名称選択レコード.ContainsKey(Split(strRec, "[,]")(7)) Then
                                mode = "参照単価"
                            End If
                            If Not dic登録単価.ContainsKey(Split(strRec, "[,]")(0)) Then
                                dic登録単価.Add(Split(strRec, "[,]")(0), mode)
                            Else
                                dic登録単価(Split(strRec, "[,]")(0)) = mode
                            End If
                        End If
                    End If
                Next

            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds one row of 11 "[,]" fields and appends it to strData, adding "[;]" before every row
    ''' except the first. intCnt numbers the rows across both dictionaries.
    ''' </summary>
    Function 参照コードデータ取込_dicT010_dicT055(dicT040 As Dictionary(Of String, String),
                                                  strRec_Key As String, strRec_Value As String,
                            ByRef strData As String, ByRef intCnt As Integer, dic設定 As Dictionary(Of String, Object)) As Boolean
        Try
            If strData <> "" Then strData &= "[;]"
            Dim strコード As String = skData.PrmGet(strRec_Value, "A001", vbTab)
            Dim str品名 As String = ""
            Dim str名称 As String = ""
            Dim str規格 As String = ""
            Dim str単位 As String = ""
            Dim str県フラグ As String = ""
            Dim str県コード As String = ""
            Dim dec単価 As Decimal = Nothing
            Dim str単価 As String = ""
            Dim strM900 As String = ""
            Dim decC011 As Decimal = Nothing

            参照コードデータ取込_Sub(strRec_Key, strRec_Value, str品名, str名称, str規格, str単位, str県フラグ, str県コード, dec単価, str単価, strM900, decC011, dic設定)

            Dim str枝番 As String = ""
            ' For a key such as "T055_20103_X", the middle segment "20103" contains "_2" and is
            ' longer than 4 characters. This gives branch number "03" and adds "_詳細列" to field 0.
            If strRec_Key.Substring(0, 4) = "T055" And strRec_Key.Contains("_2") AndAlso Split(strRec_Key, "_")(1).Length > 4 Then
                str枝番 = Split(strRec_Key, "_")(1).Substring(3)
                str品名 &= "_詳細列"
            End If


            Dim 行番号 As String = ""
            ' Only three-part T055 keys get a row number, taken from the middle segment.
            If strRec_Key.Substring(0, 4) = "T055" And Split(strRec_Key, "_").Count = 3 Then
                行番号 = Split(strRec_Key, "_")(1)
            End If

            Dim 登録単価 As String = ""
            ' A T010 key whose sixth character is "6", as in "T010_6…", is marked 登録単価. The Sub
            ' uses the same test to give it the ● mark.
            If strRec_Key.Length > 6 AndAlso (strRec_Key.Substring(0, 4) = "T010" And strRec_Key.Substring(5, 1) = "6") Then
                登録単価 = "登録単価"
            End If

            intCnt += 1
            ' Field layout: 0 name, 1 count, 2 code, 3 mark plus name, 4 spec, 5 unit, 6 price
            ' text, 7 prefecture code, 8 branch, 9 登録単価, 10 row number.
            strData &= str品名 & "[,]" & intCnt & "[,]" & strコード &
                    "[,]" & str県フラグ & str名称 & "[,]" & str規格 & "[,]" & str単位 & "[,]" & str単価 & "[,]" & str県コード & "[,]" & str枝番 & "[,]" & 登録単価 & "[,]" & 行番号

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    Private Function 参照コードデータ取込_Sub(strRec_Key As String, strRec_Value As String,
                              ByRef strコード As String, ByRef str名称 As String, ByRef str規格 As String, ByRef str単位 As String,
                              ByRef str県フラグ As String, ByRef str県コード As String, ByRef dec単価 As Decimal,
                              ByRef str単価 As String, ByRef strM900 As String, ByRef decC011 As Decimal, dic設定 As Dictionary(Of String, Object)) As Boolean
        Try
            strコード = skData.PrmGet(strRec_Value, "A001", vbTab)
            str名称 = skData.PrmGet(strRec_Value, "A011", vbTab)
            str規格 = skData.PrmGet(strRec_Value, "A012", vbTab)
            str単位 = skData.PrmGet(strRec_Value, "A014", vbTab)
            str県コード = skData.PrmGet(strRec_Value, "A004", vbTab)
            dec単価 = 0
            ' The price is C014 when it is numeric and nonzero; otherwise it is C011 when numeric,
            ' and otherwise 0. For example, C014 "0" and C011 "1234.5" give "  [1,234.5]".
            If IsNumeric(skData.PrmGet(strRec_Value, "C014", vbTab)) AndAlso CDec(skData.PrmGet(strRec_Value, "C014", vbTab)) <> 0 Then
                If IsNumeric(skData.PrmGet(strRec_Value, "C014", vbTab)) Then
                    dec単価 = CDec(skData.PrmGet(strRec_Value, "C014", vbTab))
                End If
            Else
                If IsNumeric(skData.PrmGet(strRec_Value, "C011", vbTab)) Then
                    dec単価 = CDec(skData.PrmGet(strRec_Value, "C011", vbTab))
                End If
            End If
            str単価 = "  [" & Format(dec単価, "#,###.##") & "]"
            strM900 = skData.PrmGet(strRec_Value, "M900", vbTab)
            decC011 = 0
            If IsNumeric(skData.PrmGet(strRec_Value, "C011", vbTab)) Then
                decC011 = CDec(skData.PrmGet(strRec_Value, "C011", vbTab))
            Else
                decC011 = 0
            End If
            ''採用単価のフラグ
            If (skData.PrmGet(strM900, "採用単価名").Contains("土木") Or
                    skData.PrmGet(strM900, "条件自動設定").Contains("標準")) And decC011 <> -1 Then
                str県フラグ = "★"
                ''dic設定("適用基準単価")があり一致する場合も★
            ElseIf dic設定("適用基準単価") IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(dic設定("適用基準単価")) AndAlso
                    StrConv(str規格, vbWide).Contains(StrConv("(" & dic設定("適用基準単価") & ")", vbWide)) Then
                str県フラグ = "★"
                ''参照コードの一つ目は●
            ElseIf strRec_Key.Length > 6 AndAlso (strRec_Key.Substring(0, 4) = "T010" And strRec_Key.Substring(5, 1) = "6") Then
                str県フラグ = "●"
            Else
                ' A full-width space keeps the mark column the same width as ★ and ●.
                str県フラグ = "　"
            End If
            ' A C011 of -1 replaces the formatted price with the estimate label. The same value
            ' also blocks the first ★ branch.
            If decC011 = -1 Then
                str単価 = "  [見積単価]"
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

End Class
