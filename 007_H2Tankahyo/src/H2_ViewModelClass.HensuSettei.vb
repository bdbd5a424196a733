' Handles the variable items embedded in selection conditions and builds the condition rows shown
' for list selection. Jyoken_選択項目_変数設定 cuts a "[変数_name value]" fragment out of a condition,
' splits the value on ":" and asks the user for each entry through a calculator dialog opened by
' Jyoken_選択項目_変数設定_DispCalc, then stores the joined result in dicGakusyu under "変数_" plus the
' name. For 締固め密度 with a 国 entry, Get選択項目_変数初期値 can supply a default, and a numeric first entry is
' kept without a dialog. Jyoken_set refills lstJyokenMeisai from gdict423, narrows lstJyoken row
' by row, re-derives selection numbers and pads blank rows up to intMaxRow. In 再計算 mode it raises
' an exception when conditions are missing or do not match.
Option Strict Off
Imports SkClasses.Common.SkStringMath
Partial Public Class H2_ViewModelClass



#Region "Ｖ１6.04以降選択項目変数を新規追加"
    ''' <summary>
    ''' Returns True once the dictionary has been updated. Any exception returns False and leaves
    ''' dicGakusyu unchanged, for example a fragment with no closing "]", where Substring(0, -1)
    ''' throws.
    ''' </summary>
    Public Function Jyoken_選択項目_変数設定(ByVal strタイトル As String, ByVal str選択条件 As String, ByRef dicGakusyu As Dictionary(Of String, String)) As Boolean
        Try
            '選択項目 [変数_(変数名) (変数値)]
            Dim strHensu As String = str選択条件.Substring((str選択条件.IndexOf("[変数_") + "[変数_".Length)).TrimStart
            strHensu = strHensu.Substring(0, strHensu.IndexOf("]"))
            ' Full-width spaces become half-width and doubled spaces are merged, so that the split
            ' on " " below separates the name from the value.
            strHensu = skData.skReplace(strHensu, "　", " ")
            strHensu = skData.skReplace(strHensu, "  ", " ")
            ' Inserts the missing space when the name runs straight into 国, so that "締固め密度国_..."
            ' still splits into the name and the value.
            strHensu = skData.skReplace(strHensu, "締固め密度国", "締固め密度 国")
            strHensu = skData.skReplace(strHensu, "厚み補正国", "厚み補正 国")

            ' The name is the token before the first space.
            Dim strHensuKu As String = Split(strHensu, " ")(0)
            Dim sign_strHensuKu As String = strHensuKu

            Dim strHensuti As String = ""
            ' Only the second token is taken as the value. With no space the value stays empty.
            If Split(strHensu, " ").Count > 1 Then
                strHensuti = Split(strHensu, " ")(1)
            End If

            Dim strSeiban As String = ""
            Dim pdtmp() As String
            Dim pdRecTmp As String
            Dim pdRec() As String

            Dim intIndex As Integer = 0
            Dim strPrevKu As String = ""
            Dim strPrevti As String = ""
            Dim strKeisanti As String = ""
            ' Entries are separated by ":". For example, "国_2.35:都_" gives {"国_2.35", "都_"}.
            pdtmp = Split(strHensuti, ":")
            ' This special branch runs only for the exact name 締固め密度, text containing 国, and
            ' exactly two entries. Anything else goes through the general loop below.
            If strHensuKu = "締固め密度" AndAlso strHensu.Contains("国") AndAlso pdtmp.Length = 2 Then
                '締固め密度 指定のとき
                '         国   都  下水 官庁
                'トンネル  x   x   x   d   x
                For Each pdRecTmp In pdtmp
                    ' "国_2.35" splits into {"国", "2.35"}, and "都_" into {"都", ""}. An entry with
                    ' no "_" has no label, so it is labelled by position: the first is 国 and the
                    ' second is 都.
                    pdRec = Split(pdRecTmp, "_")
                    If pdRec.Length > 1 Then
                        '空白でない
                        strPrevti = pdRec(1)
                        sign_strHensuKu = strHensuKu & "_" & pdRec(0)
                        strPrevKu = pdRec(0)
                    Else
                        '空白
                        strPrevti = ""
                        If intIndex = 0 Then
                            strPrevKu = "国"
                        Else
                            strPrevKu = "都"
                        End If
                    End If
                    ' An empty 国 entry is seeded with the table-specific default. When one is
                    ' found, the entry is rewritten as "国_" plus the default, so the numeric check
                    ' below can keep it without a dialog.
                    If strPrevKu = "国" AndAlso String.IsNullOrWhiteSpace(strPrevti) Then
                        '学習補正_変数の値が無いときは初期値を取得する
                        strPrevti = Get選択項目_変数初期値(H2_SP_Yobidashi.gstr単価表コード, strHensuKu, str選択条件)
                        If Not String.IsNullOrWhiteSpace(strPrevti) Then
                            pdRecTmp = strPrevKu & "_" & strPrevti
                        End If
                    End If
                    ' Adds a ":" separator before every entry except the first one written.
                    If Not String.IsNullOrWhiteSpace(strSeiban) Then
                        strSeiban = strSeiban & ":"
                    End If

                    ' Applies only to the first entry and only before any calculator value exists.
                    ' If its value parses as Decimal, the entry text is appended unchanged and the
                    ' dialog is skipped; for example "国_2.35" stays "国_2.35".
                    If String.IsNullOrWhiteSpace(strKeisanti) AndAlso intIndex = 0 AndAlso Not String.IsNullOrWhiteSpace(strPrevti) Then
                        '１つめが　数字の時はそのまま
                        Dim s As String = strPrevti
                        Dim i As New Decimal
                        If Decimal.TryParse(s, i) Then
                            strSeiban = strSeiban & pdRecTmp
                            intIndex = intIndex + 1
                            Continue For
                        End If
                    End If
                    ' Once a value has come from the calculator, later entries reuse it under
                    ' their own label instead of prompting again. For example, the 都 entry becomes
                    ' "都_" plus that value.
                    If Not String.IsNullOrWhiteSpace(strKeisanti) Then
                        strSeiban = strSeiban & strPrevKu & "_" & strKeisanti
                    Else
                        ' Passes the bare value, so DispCalc finds no "_" and titles the dialog
                        ' with the plain name. If the user cancels, pdRecTmp keeps its starting
                        ' value.
                        pdRecTmp = strPrevti
                        Jyoken_選択項目_変数設定_DispCalc(strタイトル, str選択条件, strHensuKu, strPrevti, pdRecTmp)
                        If Split(pdRecTmp, "_").Length > 1 Then
                            '国都空白の場合の対応
                            strSeiban = strSeiban & pdRecTmp
                        Else
                            ' The result becomes the shared value for later entries. If the user
                            ' cancelled on an empty value it stays empty, so the next entry opens
                            ' its own dialog. Trace for "国_2.35:都_": 国 is kept as it is, then 都
                            ' opens a dialog starting at 0, and entering 2.3 gives "国_2.35:都_2.3".
                            strKeisanti = pdRecTmp
                            strSeiban = strSeiban & strPrevKu & "_" & strKeisanti
                        End If
                    End If
                    intIndex = intIndex + 1

                Next
            Else
                ' In the general case each ":" entry gets its own dialog. An entry with "_" keeps
                ' its label and takes the new value. An entry without "_" is replaced by the
                ' value, and a cancel leaves it as it was.
                For Each yokenDetail As String In pdtmp
                    pdRecTmp = yokenDetail
                    Jyoken_選択項目_変数設定_DispCalc(strタイトル, str選択条件, strHensuKu, strHensuti, pdRecTmp)
                    If Not String.IsNullOrWhiteSpace(strSeiban) Then
                        strSeiban = strSeiban & ":"
                    End If
                    strSeiban = strSeiban & pdRecTmp
                Next
            End If

            ' Adds the key or overwrites it, so a second call for the same name keeps only the
            ' latest result.
            If Not dicGakusyu.ContainsKey("変数_" & strHensuKu) Then
                dicGakusyu.Add("変数_" & strHensuKu, strSeiban)
            Else
                dicGakusyu("変数_" & strHensuKu) = strSeiban
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Chooses the unit and range from the variable name, opens a modal calculator, and writes the
    ''' entered value back into strRec only when the dialog is confirmed. Returns False if anything
    ''' throws.
    ''' </summary>
    Private Function Jyoken_選択項目_変数設定_DispCalc(ByVal strタイトル As String, ByVal str選択条件 As String, ByVal str変数名 As String, ByVal str変数値 As String, ByRef strRec As String) As Boolean
        Try
            Dim workValue As String = ""
            Dim workMinValue As String = ""
            Dim workMaxValue As String = ""

            Dim flgCalc As Boolean = True
            ' flgCalc is always True, so each test is simply whether the name contains the text.
            ' 締固め密度 is checked first, then 厚み, then 瀝青材補正. Any other name gets an empty unit and
            ' an empty range.
            If flgCalc = str変数名.Contains("締固め密度") Then
                workValue = "t/m3"
                workMaxValue = "10.0"
                workMinValue = "0.1"
                ' For 各種 conditions the range comes from the condition text. For example,
                ' "各種(1.90以上2.00t/m3未満) [..." is cut before 未満 to "(1.90以上2.00t/m3". When 数値取り出し
                ' succeeds with exactly two strings, they replace the default range of 0.1 to
                ' 10.0.
                If str選択条件.Contains("各種") Then
                    '最小値・最大値の値が設定されていればそれを表示する
                    Dim viewmodel As New H2Classes.ViewModel.ViewModel_Kensaku
                    Dim strData() As String = {}
                    Dim iData1 As Decimal = 0
                    Dim iData2 As Decimal = 0
                    '各種の後方部分を表示する
                    Dim okapa As String = str選択条件.Substring(str選択条件.IndexOf("各種") + "各種".Length)
                    If str選択条件.Contains("未満") Then
                        '以下を表示しないように未満で抜く
                        okapa = okapa.Substring(0, okapa.IndexOf("未満"))
                    ElseIf str選択条件.Contains("[") Then
                        '数値に対して　空白で区切らない場合は ()[ を目安にする
                        okapa = okapa.Substring(0, okapa.IndexOf("["))
                    End If
                    okapa = viewmodel.MojiSeiri_Itigenka_単位削除(okapa)
                    If viewmodel.数値取り出し(okapa, strData) AndAlso strData.Length = 2 Then
                        If Decimal.TryParse(strData(0), iData1) AndAlso Decimal.TryParse(strData(1), iData2) Then
                            ' Orders the two numbers so that the smaller one is the minimum. If
                            ' either fails to parse, they are used in the order found.
                            If iData1 > iData2 Then
                                workMinValue = strData(1)
                                workMaxValue = strData(0)
                            Else
                                workMinValue = strData(0)
                                workMaxValue = strData(1)
                            End If
                        Else
                            workMinValue = strData(0)
                            workMaxValue = strData(1)
                        End If

                    End If
                End If
            ElseIf flgCalc = str変数名.Contains("厚み") Then
                workValue = "mm"
                workMaxValue = "400"
                workMinValue = " 10"
            ElseIf flgCalc = str変数名.Contains("瀝青材補正") Then
                workValue = "倍"
                workMaxValue = "3"
                workMinValue = "0.1"
            End If

            Dim strHenkanHensuti As String = ""
            Dim strHenkanHensuKuromi As String = ""
            Dim strSeiban As String = ""
            ' "都_2.3" gives the starting value "2.3", the title part name + "_都" and the label
            ' "都". Without "_", the starting value comes from str変数値 and the title uses the name
            ' alone.
            If Split(strRec, "_").Count > 1 Then
                strHenkanHensuti = Split(strRec, "_")(1)       '変換変数の値：strRec
                strHenkanHensuKuromi = str変数名 & "_" & Split(strRec, "_")(0)       '変換変数のくくり(連番)：strRec
                strSeiban = Split(strRec, "_")(0)       '変換変数のくくり：strRec
            Else
                strHenkanHensuti = str変数値                   '追加した変換変数の値：str変数値
                strHenkanHensuKuromi = str変数名               '追加した変換変数のくくり：str変数名
            End If

            Dim wkVal As String = strHenkanHensuti
            ' An empty or non-numeric starting value opens the calculator at 0, so the CType
            ' conversion to Decimal below does not throw on it.
            If Not IsNumeric(wkVal) Then
                wkVal = "0"
            End If

            ' Builds a semicolon-separated key=value list for the calculator. It holds the
            ' description, unit, min and max, the comparison signs ≧ and <, the out-of-range
            ' messages, and 2 decimal places.
            Dim workTitle As String = "説明=" & strタイトル & "_" & strHenkanHensuKuromi & "を指定します。;単位=" & workValue & ";最小値=" & workMinValue & ";最大値=" & workMaxValue & ";最小値条件=≧;最大値条件=<;最小値条件メッセージ=最小値[" & workMinValue & "]より小さい値です。;最大値条件メッセージ=最大値[" & workMaxValue & "]より大きい値です。;小数点桁数=2"
            Dim wkValue As Decimal = CType(wkVal, Decimal)

            Dim wkc As New SkClasses.WPF.Calculator.CalculatorWindow(wkValue, workTitle)
            wkc.ShowDialog()
            ' Only a True DialogResult writes back. A labelled entry keeps its label, as "都_" plus
            ' LastValue.
            If wkc.DialogResult Then
                If Split(strRec, "_").Count > 1 Then
                    strRec = strSeiban & "_" & wkc.LastValue                              '返還値を設定
                Else
                    strRec = wkc.LastValue                              '返還値を設定
                End If
            End If
            ' The window is disposed only after LastValue has been read.
            wkc.Dispose()
            wkc = Nothing

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns a default 締固め密度 value only for the listed table codes and the exact condition text
    ''' before "[変数". In every other case, including a swallowed exception, it returns an empty
    ''' string. Example: code "B3K00010-410240-00" with "各種(1.90以上2.00t/m3未満) [変数_..." is trimmed to
    ''' "各種(1.90以上2.00t/m3未満)" and gives "1.94".
    ''' </summary>
    Private Function Get選択項目_変数初期値(ByVal strTankahyoCode As String, ByVal strHensuMei As String, ByVal strJoken As String) As String
        Dim strDefault As String = String.Empty
        Try
            Dim strJyoken_Selected_Hensu As String
            If strJoken.Contains("[変数") Then
                strJyoken_Selected_Hensu = strJoken.Substring(0, strJoken.IndexOf("[変数")).Trim
            Else
                strJyoken_Selected_Hensu = strJoken.Trim
            End If
            Select Case strHensuMei
                Case "締固め密度"
                    Select Case strTankahyoCode
                        Case "B3K00010-410040-00"
                            If strJyoken_Selected_Hensu = "各種(As)" Then
                                strDefault = "2.35"
                            End If
                        Case "B3K00010-410240-00", "B3K00010-410250-00"
                            If strJyoken_Selected_Hensu = "各種(1.90以上2.00t/m3未満)" Then
                                strDefault = "1.94"
                            ElseIf strJyoken_Selected_Hensu = "各種(2.30以上2.40t/m3未満)" Then
                                strDefault = "2.35"
                            End If
                        Case "B3K00010-410260-00"
                            If strJyoken_Selected_Hensu = "各種(1.90以上2.00t/m3未満)" Then
                                strDefault = "1.94"
                            ElseIf strJyoken_Selected_Hensu = "各種(2.30以上2.40t/m3未満)" Then
                                strDefault = "2.35"
                            End If
                        Case "B3K00010-410241-00", "B3K00010-410251-00", "B3K00010-410261-00"
                            If strJyoken_Selected_Hensu = "各種(2.10以上2.20t/m3未満)" Then
                                strDefault = "2.15"
                            ElseIf strJyoken_Selected_Hensu = "各種(2.20以上2.30t/m3未満)" Then
                                strDefault = "2.20"
                            End If
                        Case "B3K00010-410510-00"
                            If strJyoken_Selected_Hensu = "各種(2.00t/m3以上2.10t/m3未満)" Then
                                strDefault = "2.00"
                            End If
                        Case "B3K00010-410660-00"
                            If strJyoken_Selected_Hensu = "各種(2.00以上2.10t/m3未満)" Then
                                strDefault = "2.05"
                            End If
                    End Select
            End Select

        Catch ex As Exception
        End Try
        Return strDefault
    End Function
#End Region

    ''' <summary>
    ''' 条件の設定（一覧選択用）
    ''' </summary>
    ''' <param name="lstJyokenMeisai">条件名称（以降　現在は内部的な条件）</param>
    ''' <param name="intMaxRow_Jyoken">選択条件数の最大項目数</param>
    ''' <param name="intMaxRow">単価表の最大項目数</param>
    ''' <param name="strJyoken">畝選択番号</param>
    ''' <param name="lstJyoken">（条件選択）条件表示の内容</param>
    ''' <param name="lstTankahyoMeisai">単価表の行内容</param>
    Public Sub Jyoken_set(ByRef lstJyokenMeisai As List(Of Jyoken_Meisai), ByVal intMaxRow_Jyoken As Integer, ByVal intMaxRow As Integer,
                          ByRef strJyoken() As String, ByRef lstJyoken As List(Of H2Classes.Model.JyokenClass), ByVal lstTankahyoMeisai As List(Of Tankahyou_Meisai),
                          ByVal lstTankahyoHyodai As List(Of Tankahyou_Hyodai), ByVal lstKisoTanka As List(Of KisoTanka),
                          ByVal dic設定 As Dictionary(Of String, Object), ByVal str条件_発注者 As String)
        ' strJyoken must hold at least intMaxRow + 1 elements, because the padding loop below
        ' writes up to index intMaxRow.
        Try
            Dim sMath As New SkStringData
            Dim ii As Integer = 0

            '内部的に持っている条件名称を表示する
            lstJyokenMeisai.Clear()
            ' Creates one row per gdict423 entry, stopping at intMaxRow_Jyoken rows. Each entry's
            ' value is tab-separated, and its A012 field gives the selected condition; when A012
            ' is empty the row is collapsed.
            For Each pd As KeyValuePair(Of String, String) In gdict423
                If ii >= intMaxRow_Jyoken Then
                    Exit For
                End If
                strJyoken(ii) = sMath.PrmGet(pd.Value, "A012", vbTab)
                Dim visible As String
                If strJyoken(ii) <> "" Then
                    visible = "Visible"
                Else
                    visible = "Collapsed"
                End If
                Dim strTitle As String = sMath.PrmGet(pd.Value, "A011", vbTab)
                Dim strType As String = sMath.PrmGet(pd.Value, "I010", vbTab)

                ' Sets "東京都限定条件追加対応" to "未対応" only when the key is missing or blank, so an
                ' existing non-blank value is never overwritten.
                If Hantei_TokyoJyokenTuika(ii, gstr単価表コード, dic設定) AndAlso
                    Not CheckTokyoJyokenTuikaTitle(ii, gstr単価表コード, strTitle, dic設定) Then
                    '先頭の１行だけ　エラーメッセージを変更
                    If dic設定.ContainsKey("東京都限定条件追加対応") AndAlso
                        String.IsNullOrWhiteSpace(dic設定("東京都限定条件追加対応")) Then
                        dic設定("東京都限定条件追加対応") = "未対応"
                    ElseIf Not dic設定.ContainsKey("東京都限定条件追加対応") Then
                        dic設定.Add("東京都限定条件追加対応", "未対応")
                    End If
                End If

                Dim check_selected_string As String = sMath.PrmGet(pd.Value, "A012", vbTab)
                ' A012 is split on the literal "[,]". Its sixth field (index 5) becomes the 工法R1
                ' selection, unless gblnEH公土研 is set with mode 0 and the flag is not "全て使用する".
                Dim check_selected_string_Array() As String = Split(check_selected_string, "[,]")
                Dim strSelectedValue_工法R1 As String = ""
                If check_selected_string_Array.Count > 5 Then
                    If Not (gblnEH公土研 AndAlso gintMode_EH東京土木 = 0 AndAlso Not (gdic設定("材料の条件コンボリスト追加機能使用フラグ") = "全て使用する")) Then
                        strSelectedValue_工法R1 = check_selected_string_Array(5)
                    End If
                End If

                lstJyokenMeisai.Add(New Jyoken_Meisai(ii, strTitle, sMath.PrmGet(pd.Value, "A012", vbTab), "", strSelectedValue_工法R1, "", visible, sMath.PrmGet(pd.Value, "A013", vbTab), strType))

                ' lstJyoken is cloned from glstsp_Keisu only on the first row. Each row then
                ' narrows it further, so later rows see the list already narrowed by earlier rows.
                ' lst is built before narrowing.
                If ii = 0 Then
                    Dim objJyoken As New H2Classes.Model.JyokenClass
                    lstJyoken = objJyoken.JyokenClassClone_list(glstsp_Keisu)
                End If
                Dim lst As New List(Of ListClass)
                lst = get_JyokenList_sub(ii, lstJyoken, lst, lstJyokenMeisai)
                '条件の設定を変数を利用しない条件コンボリスト追加にあわせる
                lstJyoken = Jyoken_Shiborikomi(ii, strJyoken, lstJyoken, lstJyokenMeisai, dic設定)

                '入力した条件が[条件コンボリスト追加]の条件にある場合その変わりの選択が実行されるため　再度選択番号の計算を行う
                If Check_Combolist_RobanSekokubun(gstr単価表コード, ii, lstJyokenMeisai) Then
                    ' Compares the first "[_]" part of the first "[,]" field of the current and
                    ' the original A012 text. If they differ, the original is restored and its
                    ' index in lst becomes 選択番号; when nothing matches, the number is left
                    ' unchanged.
                    If Split(Split(lstJyokenMeisai(ii).選択条件, "[,]")(0), "[_]")(0) <> Split(Split(check_selected_string, "[,]")(0), "[_]")(0) Then
                        lstJyokenMeisai(ii).選択条件 = check_selected_string
                        For i As Integer = 0 To lst.Count - 1
                            If lst(i).Disp = Split(Split(check_selected_string, "[,]")(0), "[_]")(0) Then
                                lstJyokenMeisai(ii).選択番号 = i.ToString
                                Exit For
                            End If
                        Next
                    End If
                End If

                ' The title is replaced by the derived name only when one of the two contains 東京地区
                ' and both are equal once "(東京地区)" is removed.
                Dim strTitle_Sebango As String = get_JyokenName(ii, lstJyoken, lstJyokenMeisai)
                If strTitle_Sebango.Contains("東京地区") OrElse strTitle.Contains("東京地区") Then
                    If sMath.skReplace(strTitle_Sebango, "(東京地区)", "") = sMath.skReplace(strTitle, "(東京地区)", "") Then
                        lstJyokenMeisai(ii).タイトル = strTitle_Sebango
                    End If
                End If
                ii = ii + 1
                ' Only shows a message. The loop carries on.
                If ii > intMaxRow + 1 Then
                    'メッセージ表示
                    System.Windows.MessageBox.Show("VB6 から送られてきた　条件数が不正 ⇒" & CStr(ii))
                End If
            Next

            ' Rem2 of the first lstJyoken item holds a comma list of 1-based numbers. For example,
            ' "2,1,0" sets row 0 to 1 and row 1 to 0, while zero or non-numeric entries leave the
            ' row unchanged.
            If Not IsNothing(lstJyoken) AndAlso lstJyoken.Count > 0 Then
                Dim strSelect_Pref() As String = Split(sMath.PrmGet(lstJyoken(0).Rem2, "条件選択番号"), ",")
                For i = 0 To lstJyokenMeisai.Count - 1
                    If strSelect_Pref.Count > i Then
                        If IsNumeric(strSelect_Pref(i)) Then
                            If CType(strSelect_Pref(i), Integer) > 0 Then
                                lstJyokenMeisai(i).選択番号 = CType(strSelect_Pref(i), Integer) - 1
                            End If
                        End If
                    End If
                Next
            End If

            ' Re-evaluation and title setting are skipped in 再計算 mode.
            If gstrMode <> "再計算" Then    '再計算のときは更新されない
                '20221207 追加
                ' 閲覧してみる
                ' 歩掛りの適用範囲　大
                ' コンクリート現場打擁壁工　 タイトル　
                ' 　　＊生コンクリートの判定の条件式は 変数_生コンクリートの種類 = 製品品目_印刷_参照 になっている
                '　　 　　　　　　　　　　　呼び出し時は　変数_生コンクリートの種類 = 製品品目_印刷_参照(生コンクリート) のはず。
                '　　　　　　　　　　　　　　　　　　⇒セット済み（生コンクリート製品を検索するため．．．）　
                '  ★判定式を捉えて　選択条件　呼び出し時の値によって　
                '　＊生コンクリートの判定　生コン製品品目を歩掛り指定項目の　工費算出単位選択項目
                '　　ですでに選択済み（製品品目_印刷_参照(生コンクリート)) 
                '                                                        (2023.2.6)これではここを検索すればよいだけ．．．
                Call Me.判定式を評価して条件の一覧定義選択を再評価(lstJyokenMeisai, dic設定)
                jyokenItiranTitle(lstJyoken, lstJyokenMeisai, lstKisoTanka, lstTankahyoMeisai, dic設定)  '条件タイトル設定
            End If
            Dim intRow As Integer = 0
            ' Surcharge conditions are added after the title step and before the blank padding.
            Call Jyoken_割増条件追加(intRow, lstJyokenMeisai, lstTankahyoMeisai, lstTankahyoHyodai, dic設定, str条件_発注者)

            'lstJyokenMeisai の不足分追加
            For intRowNo As Integer = ii To intMaxRow
                strJyoken(intRowNo) = ""
                Dim visible As String = "Collapsed"
                lstJyokenMeisai.Add(New Jyoken_Meisai(intRowNo, "", "", "", "", "", visible, "", ""))    '最後の空白行（未使用）追加
            Next

            ' In 再計算 mode, an empty list or a failed value check throws ArgumentException, which
            ' the Catch logs and rethrows. In other modes this is not treated as an error.
            If lstJyoken.Count > 0 Then
                If Check_List_選択項目値設定(lstJyoken, lstJyokenMeisai) = False Then
                    If gstrMode = "再計算" Then
                        Dim info As String
                        info = "条件数=" & lstJyoken.Count
                        Throw New System.ArgumentException("施工ﾊﾟｯｹｰｼﾞ単価表は再作成が必要です。", info)
                    End If
                End If
            Else
                If gstrMode = "再計算" Then
                    Dim info As String
                    info = "条件数=0"
                    Throw New System.ArgumentException("施工ﾊﾟｯｹｰｼﾞ単価表は再作成が必要です。", info)
                End If
            End If

        Catch ex As Exception
            ' Every failure is logged to both the event log and the file log as a Warning. In 再計算
            ' mode it is rethrown to the caller; otherwise a message box is shown and the rows
            ' built so far remain.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing) 'Event Log   [Error or Warnning]
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)      'File Log
            If gstrMode = "再計算" Then

                Throw
            Else
                System.Windows.MessageBox.Show("Jyoken_setに失敗しました")

            End If
        End Try
    End Sub


End Class
