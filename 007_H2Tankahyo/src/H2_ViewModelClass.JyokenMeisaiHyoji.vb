Option Explicit On

Imports System.Math
Imports SkClasses.Common.SkStringMath
Imports System.Collections.Generic
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.Remoting
Imports System.Windows
Imports System.Windows.Controls
Imports GrapeCity.Windows.SpreadGrid
Imports H2.Kiniri
Imports H2.sk
Imports SkClasses
Imports SkClasses.WPF
Imports H2Classes.Model.SkModelClass
Imports System.Windows.Input
Imports SkClasses.WPF.Windows
Imports SkClasses.WPF.Gakusyu
Imports SkClasses.WPF.Controls

Partial Public Class H2_ViewModelClass

#Region "詳細な指定PDF明細用"


    ''' <summary>
    ''' strMode must be "詳細な指定_データ" or "選択条件". Each matched path returns from inside the loop, so
    ''' only the first matching gdicT040 entry produces a result.
    ''' </summary>
    Public Function 条件明細表示_Model(strMode As String, str選択条件 As String, str詳細データ As String, strタイトル As String, dic設定 As Dictionary(Of String, Object), lstKisoTanka As List(Of KisoTanka), lstJyokenMeisai As List(Of Jyoken_Meisai)) As String

        Try
            Dim mMod_Common As New H2_ViewModelClass
            Dim strRtn As String = ""


            If strMode = "詳細な指定_データ" Then
                strRtn = str詳細データ
            ElseIf strMode = "選択条件" Then
                strRtn = str選択条件
            Else
                MessageBox.Show($"モードが正しくありません。➡{strMode}")
            End If
            Dim sm As New SkStringData
            Dim dicHoshi As New Dictionary(Of String, String)
            星消去(dic設定, dicHoshi)
            For Each item In H2_SP_Yobidashi.gdicT040
                ' Each other record is a tab-separated field list read with PrmGet by field code.
                If item.Key = "T040_0" Then Continue For
                Dim str券名 = sm.PrmGet(item.Value, "A001", vbTab)
                ' Entries whose A001 value is flagged true in gdicGakusyu for _コード指定, _階層表示 or
                ' _全登録単価表示 are left out; a missing key counts as not flagged.
                If Not ((H2_SP_Yobidashi.gdicGakusyu.ContainsKey(str券名 & "_コード指定") AndAlso H2_SP_Yobidashi.gdicGakusyu(str券名 & "_コード指定")) Or (H2_SP_Yobidashi.gdicGakusyu.ContainsKey(str券名 & "_階層表示") AndAlso H2_SP_Yobidashi.gdicGakusyu(str券名 & "_階層表示")) Or (H2_SP_Yobidashi.gdicGakusyu.ContainsKey(str券名 & "_全登録単価表示") AndAlso H2_SP_Yobidashi.gdicGakusyu(str券名 & "_全登録単価表示"))) Then
                    Dim strCode = sm.PrmGet(item.Value, "M900", vbTab)
                    Dim str参考 As String = ""


                    Dim KisoTankas = KisoKensaku(str券名, H2_SP_Yobidashi.glstKisotanka, str参考, dic設定)
                    Dim strNo As String = ""
                    ' strNo is set only when KisoKensaku returns exactly one row; zero or several
                    ' rows leave it empty.
                    If KisoTankas.Count = 1 Then
                        strNo = KisoTankas.First.dicNo
                    End If

                    Dim strコード名前 As String = sm.PrmGet(item.Value, "A006", vbTab)
                    ' These four values are read from the M900 field, which is itself a parameter
                    ' string parsed without the tab separator argument.
                    Dim strSPcode = sm.PrmGet(strCode, "SPkubun")
                    Dim strCode5 = sm.PrmGet(strCode, "SPKijyun_Code")
                    Dim str選択コン基準コード = sm.PrmGet(strCode, "SPKijyun_DCode")
                    Dim strspTanka = sm.PrmGet(strCode, "spTanka")

                    Dim str名称 As String = get_T040_A011_名称(item.Value, lstKisoTanka, dic設定, "")
                    Dim str規格 As String = get_T040_A012_規格(item.Value, lstKisoTanka, dic設定, lstJyokenMeisai, "")

                    Dim str単価 = sm.PrmGet(item.Value, "C011", vbTab)
                    If IsNumeric(str単価) Then
                        Dim n単価 = CDec(str単価)

                        ' Numeric prices get thousands separators and up to three decimals, e.g.
                        ' 1234.5 becomes "1,234.5" and -1 stays "-1".
                        str単価 = Format(CDec(str単価), "#,##0.###")
                        ' In selection mode, a zero direct-input price under a title containing
                        ' "一覧", with a condition that trims to "計上しない", ends the whole call with
                        ' that word.
                        If strMode = "選択条件" AndAlso n単価 = 0 AndAlso strspTanka = "直接単価入力" AndAlso (Not String.IsNullOrEmpty(strタイトル)) AndAlso (Not String.IsNullOrEmpty(str選択条件)) AndAlso strタイトル.Contains("一覧") AndAlso str選択条件.Trim = "計上しない" Then
                            Return "計上しない"
                        End If
                    End If
                    If Not String.IsNullOrWhiteSpace(strspTanka) Then
                        If strspTanka = "直接単価入力" Then strspTanka = "直接単価入力"
                        ' With a price kind present, the price becomes e.g. "直接単価入力:0". That text
                        ' is no longer numeric, so the -1 checks below only fire when strspTanka
                        ' is blank.
                        str単価 = strspTanka & ":" & str単価
                    End If

                    Dim bln一致 As Boolean = False

                    If strMode = "詳細な指定_データ" Then
                        If H2_SP_Yobidashi.gblnbtnOK_Enabled Then '計上するデータを選択した時
                            ' The second "[,]" element of str選択条件 is mapped through gdicT041 by
                            ' CodeOkikae. It is compared with strCode5 or the criterion code, both
                            ' stripped by コード_先頭3バイト削除. A string with fewer than two elements
                            ' throws and ends in the Catch.
                            Dim str選択要素 = Split(str選択条件, "[,]")(1)
                            str選択要素 = mMod_Common.CodeOkikae(H2_SP_Yobidashi.gdicT041, Split(str選択条件, "[,]")(1))
                            If Not String.IsNullOrWhiteSpace(str選択コン基準コード) AndAlso (str選択要素 = コード_先頭3バイト削除(strCode5) OrElse コード_先頭3バイト削除(str選択要素) = コード_先頭3バイト削除(str選択コン基準コード)) Then
                                bln一致 = True

                            End If
                        End If
                    Else '階層の時
                        If H2_SP_Yobidashi.gblnbtnOK_Enabled Then
                            ' Matches when the part of strタイトル before its first underscore equals
                            ' the SP category; titles of three characters or fewer never match.
                            If strタイトル.Length > 3 Then
                                If strSPcode = Split(strタイトル, "_")(0) Then bln一致 = True
                            End If
                        End If

                    End If

                    ' In this mode pairing, detail matches are dropped again when the combo-list
                    ' extension is fully enabled and any condition title contains both the SP
                    ' category and "一覧".
                    If bln一致 AndAlso H2_SP_Yobidashi.gblnEH公土研 AndAlso H2_SP_Yobidashi.gintMode_EH東京土木 = 0 Then
                        If strMode = "詳細な指定_データ" Then

                            If H2_SP_Yobidashi.gdic設定("材料の条件コンボリスト追加機能使用フラグ") = "全て使用する" Then
                                For Each item1 In lstJyokenMeisai
                                    If item1.タイトル.Contains(strSPcode) AndAlso item1.タイトル.Contains("一覧") Then
                                        bln一致 = False
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    End If

                    If bln一致 Then '選択条件の検索
                        Dim str県コード = get_一覧県コード(sm.PrmGet(item.Value, "A004", vbTab), strコード名前, H2_SP_Yobidashi.gdic設定)
                        Dim str中止 As String = ""
                        Dim str更に名称を取得 As String = ""
                        Dim strRtn名称 As String = str更に名称を取得
                        Dim strSep As String = ""
                        ' strSep joins name and spec here and splits them apart later: a line
                        ' break plus four spaces, or a colon.
                        If dic設定("条件リスト改行").trim = "使用する" Then
                            strSep = vbCrLf & "    "
                        Else
                            strSep = ":"
                        End If

                        ' The marked layout applies when the star-list feature is on and the price
                        ' is not direct input; otherwise the two-space layout below is used.
                        If H2_SP_Yobidashi.gdic設定("選択リストに★を表示機能使用フラグ").ToString.StartsWith("表示する") AndAlso Not str単価.Contains("直接単価入力") Then

                            If strMode = "選択条件" Then
                                JyokenItiran_Disp_AddList_hoshi(H2_SP_Yobidashi.gdic設定, mMod_Common.MakeKisoCode(item.Value), strCode5, str選択コン基準コード, "A011=" & str名称, strNo, str県コード, "", strRtn名称, strタイトル, dicHoshi)
                            Else
                                Dim ret As New List(Of ListClass)
                                ' The list is built for the stripped strCode5 and re-marked for
                                ' the title. Its first entry whose Name starts with this A001
                                ' value and whose Disp has no leading full-width space supplies
                                ' the text.
                                ret = 詳細な指定_ComboBoxList_sub(ret, dic設定, コード_先頭3バイト削除(strCode5), 0, str選択条件, lstKisoTanka)
                                ret = 発注図者の要件によるリスト星変更(ret, dic設定, strタイトル, str選択条件)
                                For Each item1 In ret
                                    If Split(item1.Name, "_")(0) = str券名 AndAlso Not item1.Disp.StartsWith("　") Then '　はトリムされてない
                                        strRtn名称 = item1.Disp
                                        Exit For
                                    End If
                                Next
                                ' Fallbacks in order: the sixth "[,]" element of str選択条件, unless
                                ' it names an estimate, direct-input or hierarchy item; then
                                ' elements 3 and 4 of the gdic参照コード entry joined by strSep.
                                If String.IsNullOrWhiteSpace(strRtn名称) AndAlso Split(str選択条件, "[,]").Count > 5 AndAlso Not Split(str選択条件, "[,]")(5).Contains("見積単価") AndAlso Not Split(str選択条件, "[,]")(5).Contains("直接単価入力") AndAlso Not Split(str選択条件, "[,]")(5).Contains("階層表示") Then
                                    strRtn名称 = Split(str選択条件, "[,]")(5)
                                End If
                                If String.IsNullOrWhiteSpace(strRtn名称) AndAlso H2_SP_Yobidashi.gdic参照コード.ContainsKey(str券名) AndAlso Split(H2_SP_Yobidashi.gdic参照コード(str券名), "[,]").Count > 3 Then
                                    strRtn名称 = Split(H2_SP_Yobidashi.gdic参照コード(str券名), "[,]")(3) & strSep & Split(H2_SP_Yobidashi.gdic参照コード(str券名), "[,]")(4)
                                End If

                                ' The text is split on strSep. The first part loses its leading
                                ' marker character and str県コード, and a two-part text yields the
                                ' spec up to its last "[". Example with a colon:
                                ' "★【X】名A:規格B[1,000]" and code "【X】" give 名称 "名A" and 規格 "規格B".
                                If Not String.IsNullOrWhiteSpace(Split(strRtn名称, strSep)(0)) Then
                                    str名称 = Split(strRtn名称, strSep)(0)
                                    If Not String.IsNullOrWhiteSpace(str名称) Then
                                        str名称 = str名称.Substring(1)

                                        str名称 = sm.skReplace(str名称, str県コード, "")
                                    End If
                                    If Split(strRtn名称, strSep).Count = 2 Then
                                        str規格 = Split(strRtn名称, strSep)(1)
                                        If str規格.LastIndexOf("[") > -1 Then
                                            str規格 = str規格.Substring(0, str規格.LastIndexOf("["))
                                        End If
                                    Else
                                        str規格 = ""
                                    End If
                                End If
                            End If

                            ' In non-H2 mode with a code and a hierarchy-display condition, a
                            ' leading ★ survives only if some DicPdf明細一覧 row holds that code
                            ' without its 【】 brackets. Otherwise the ★ becomes a full-width space.
                            If strRtn名称.Length > 1 AndAlso (strRtn名称.Substring(0, 1) = "★" Or strRtn名称.Substring(0, 1) = "●") Then
                                str中止 = strRtn名称.Substring(0, 1)
                                If Not H2_SP_Yobidashi.gblnH2Mode AndAlso Not String.IsNullOrWhiteSpace(str県コード) AndAlso str中止 = "★" AndAlso Split(str選択条件, "[,]").Count > 5 AndAlso Split(str選択条件, "[,]")(5).Contains("階層表示") Then
                                    Dim dicPdf明細一覧 As Dictionary(Of String, Object)
                                    Dim dic明細 As Dictionary(Of String, Object)
                                    Dim str代表コード = sm.skReplace(sm.skReplace(str県コード, "【", ""), "】", "")
                                    Dim b選択 = False
                                    If dic設定.ContainsKey("DicPdf明細一覧") AndAlso TypeOf dic設定("DicPdf明細一覧") Is Dictionary(Of String, Object) Then
                                        dicPdf明細一覧 = dic設定("DicPdf明細一覧")
                                        For Each itemm In dicPdf明細一覧
                                            If TypeOf dic設定("DicPdf明細一覧") Is Dictionary(Of String, Object) Then
                                                dic明細 = itemm.Value
                                                If dic明細.ContainsKey("コード") AndAlso Not String.IsNullOrWhiteSpace(dic明細("コード")) AndAlso dic明細("コード") = str代表コード Then
                                                    b選択 = True
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    End If
                                    If b選択 = False Then
                                        str中止 = "　"
                                    End If
                                End If
                            Else
                                If CStr(dic設定("単価一覧コンボリスト表示機能使用フラグ")).Trim = "0" Then '週刊誌５月号なのかわからない
                                    If strRtn名称.Length > 4 AndAlso strRtn名称.Substring(0, 4) = "[基準]" Then
                                        str中止 = "単価の選択　"
                                    Else
                                        str中止 = "単価の選択　"
                                    End If

                                Else '単価選択も通常にする
                                    str中止 = "　"
                                End If
                            End If
                            ' A price of -1 shows as "[見積単価]", others as e.g. "[1,234.5]". With
                            ' estimates hidden by setting, the marker is blanked when strRtn names
                            ' direct input (for -1) or the price names an estimate.
                            If IsNumeric(str単価) AndAlso CDec(str単価) = -1 Then
                                If dic設定("単価一覧に見積単価の表示フラグ") = "表示しない" AndAlso strRtn IsNot Nothing AndAlso strRtn.Contains("直接単価入力") Then
                                    str中止 = "　"
                                End If
                                str更に名称を取得 = str中止 & str県コード & str名称 & strSep & str規格 & "[見積単価]"
                            Else
                                If dic設定("単価一覧に見積単価の表示フラグ") = "表示しない" AndAlso Not str単価 Is Nothing AndAlso str単価.Contains("見積単価") Then
                                    str中止 = "　"
                                End If
                                str更に名称を取得 = str中止 & str県コード & str名称 & strSep & str規格 & "[" & str単価 & "]"
                            End If
                        Else
                            ' Codes registered in gdicGakusyu for _置換 or _直接単価入力 always show the
                            ' bracketed price text; others show "[見積単価]" for -1.
                            If (H2_SP_Yobidashi.gdicGakusyu.ContainsKey(コード_先頭3バイト削除(strCode5) & "_置換") Or H2_SP_Yobidashi.gdicGakusyu.ContainsKey(コード_先頭3バイト削除(strCode5) & "_直接単価入力")) Then
                                str更に名称を取得 = "  " & str名称 & strSep & str規格 & "[" & str単価 & "]" '2022/02/06 定型の対応
                            Else
                                If IsNumeric(str単価) AndAlso CDec(str単価) = -1 Then
                                    str更に名称を取得 = "  " & str名称 & strSep & str規格 & "[見積単価]"

                                Else
                                    str更に名称を取得 = "  " & str名称 & strSep & str規格 & "[" & str単価 & "]"

                                End If
                            End If
                        End If
                        ' The text is wrapped in a one-item KisoTanka list with the bracket-free
                        ' code. 名称 is read back from the same object after Pdf明細一覧チェック, so any
                        ' change it makes is kept.
                        Dim lstT As New List(Of KisoTanka)
                        Dim KtMeisai As New KisoTanka
                        KtMeisai.A001 = str券名
                        KtMeisai.コード = sm.skReplace(sm.skReplace(str県コード, "【", ""), "】", "")
                        KtMeisai.名称 = str更に名称を取得
                        lstT.Add(KtMeisai)

                        Pdf明細一覧チェック(dic設定, lstT, lstKisoTanka)
                        str更に名称を取得 = KtMeisai.名称
                        ' Direct-input results drop "_入力単価" and every ★ and are prefixed with "各種"
                        ' and two spaces; other matched results return as built.
                        If Not String.IsNullOrWhiteSpace(strspTanka) Or (strRtn IsNot Nothing AndAlso strRtn.Contains("直接単価入力")) Then
                            If str更に名称を取得.Contains("直接単価入力") Or str更に名称を取得.Contains("直接単価入力") Then
                                str更に名称を取得 = sm.skReplace(str更に名称を取得, "_入力単価", "")
                                Return "各種" & "  " & sm.skReplace(str更に名称を取得, "★", "") '★を消したため更に名称は直接単価入力とだけ
                            Else
                                Return str更に名称を取得
                            End If
                        Else
                            Return str更に名称を取得
                        End If

                    End If
                End If

            Next
            If strMode = "詳細な指定_データ" Then
                Return str詳細データ
            ElseIf strMode = "選択条件" Then
                Return str選択条件
            Else
                MessageBox.Show($"モードが正しくありません。➡{strMode}")
            End If
            Return ""
        Catch ex As Exception
            ' The error goes to both the event log and the file log before the message box, and
            ' the caller receives an empty string.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            MessageBox.Show(ex.Message, "条件明細表示_Model に失敗しました。")
            Return ""
        End Try
    End Function
#End Region

End Class
