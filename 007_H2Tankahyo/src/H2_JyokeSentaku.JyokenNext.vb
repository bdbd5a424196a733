' Drives the condition-selection window of a unit price table one condition row at a time:
' JyokenNext handles row intGyo_Jyoken and normally calls itself for the next row, stopping at the
' first row that needs the user. For each row it narrows the candidate list, rebuilds the header
' grid, then fills the row from inherited values, from order-document conditions held in
' H2_SP_Yobidashi.gstrPDF条件_Work, or from learned selections. On the last row it runs the final
' calculation, merges learned replacements into gdict421, applies the automatic replacements, sets
' I000 flags in gdicT040 and rebinds the grids. State lives in the form's fields and the
' H2_SP_Yobidashi globals, which later calls read back. A gintautotan of -2 after a calculation
' cancels the window, and a _resultMode of "chikan" closes it.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports H2.Kiniri
Imports H2.Kihon
Imports H2.Sekisan
Imports H2.Select
Imports H2.Tankahyo.H2_JyokeSentaku
Imports H2Classes.Model
Imports H2Classes.View
Imports H2Classes.ViewModel
Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.WPF.Calculator
Imports SkClasses.WPF.Windows.Controls

Partial Public Class H2_JyokeSentaku
    Inherits System.Windows.Window

    ''' <summary>
    ''' Handles one zero-based condition row. strHacyusya is only forwarded to the recursive calls
    ''' and to TankaKeisan; most calls use the _strHacyusya field instead. intGyo_Jyoken_Hosei is
    ''' ByRef, so the row shift collected from Jyoken_割増条件追加_挿入 survives across the whole recursive
    ''' chain and reaches the caller. The method returns nothing; its effect is the state left in
    ''' _lstJyokenMeisai, _strJyoken, the grids and the H2_SP_Yobidashi globals.
    ''' </summary>
    Private Sub JyokenNext(ByVal strHacyusya As String, ByVal intGyo_Jyoken As Integer, ByRef intGyo_Jyoken_Hosei As Integer)
        ' Progress markers appended here are put in front of the error text in the Catch block. In
        ' this method only "1_" is ever appended, when automatic PDF filling yields no value for a
        ' row.
        Dim strKeika As String = ""
        Try
            ' Set on every entry, before any early exit, so even a call for an out-of-range row
            ' leaves _int新規開始 at 1.
            _int新規開始 = 1 '20190110移動
            Dim cDic As New skClasses.Common.Dictionary
            ' Turned back on at every entry. The final-row branch switches it off after the last
            ' calculation, so each new pass starts with learned list selection and formulas
            ' enabled.
            _IsEnableItiranSentakuGakysyu = True 'True条件一覧，True計算式も使用する
            ' Rows run from 0 to _intMaxRow_Jyoken - 1. With _intMaxRow_Jyoken = 22 the last valid
            ' row is 21, and a recursive call for row 22 returns here at once, which is what ends
            ' the recursion after the final row.
            If intGyo_Jyoken > (_intMaxRow_Jyoken - 1) Then '22(GYOMAXJY)
                Exit Sub
            End If

            ' A pass that starts again from row 0 discards the offset collected by an earlier
            ' pass, so shifts from previously inserted rows are not counted twice.
            If intGyo_Jyoken = 0 Then intGyo_Jyoken_Hosei = 0 '20200818 Add

            Dim objTankahyo_View As New H2_ViewModelClass 'GYOMAXJY
            Dim lstJyokenList As New List(Of ListClass)
            Dim JyokenJID As New H2_SP_JyokenJIdo
            Dim lstJyoken As New List(Of JyokenClass)
            Dim objJyokenClass As New JyokenClass
            ' Narrowing is incremental: moving forward reuses the list already narrowed by earlier
            ' rows. Rows 0 and 1, a missing previous row (_intGyo_Jyoken_old < 0) or a backward
            ' jump instead restart from H2_SP_Yobidashi.glstsp_Keisu through
            ' JyokenClassClone_list. Example: previous row 5 and now row 6 reuses _lstJyoken;
            ' previous row 7 and now row 3 rebuilds, because the old list was narrowed by choices
            ' made in rows 3 to 6.
            If intGyo_Jyoken <= 1 Or _intGyo_Jyoken_old < 0 Or _intGyo_Jyoken_old > intGyo_Jyoken Then
                lstJyoken = objJyokenClass.JyokenClassClone_list(H2_SP_Yobidashi.glstsp_Keisu)
            Else
                lstJyoken = _lstJyoken
            End If
            条件DataGrid_リサイズ(intGyo_Jyoken) '20190207
            ' Stored before narrowing so that the next call can tell whether it moves forward or
            ' backward.
            _intGyo_Jyoken_old = intGyo_Jyoken
            ' Jyoken_Shiborikomi filters the chosen base list by the selections in _strJyoken up
            ' to this row. The result becomes the field that the next forward call reuses and that
            ' everything below reads.
            _lstJyoken = objTankahyo_View.Jyoken_Shiborikomi(intGyo_Jyoken, _strJyoken, lstJyoken, _lstJyokenMeisai, _dic設定)
            If intGyo_Jyoken > 0 Then
                ' Looks at the previous row, the one just chosen. Converting to full width lets a
                ' half-width or a full-width title match ブロック規格 alike.
                If StrConv(_lstJyokenMeisai(intGyo_Jyoken - 1).タイトル, VbStrConv.Wide, 0) = "ブロック規格" Then
                    If objTankahyo_View.歩車道境界ブロック_判定(H2_SP_Yobidashi.gstr単価表コード, "各種") Then
                        Dim JyokenList As New H2_SP_Keisan
                        ' The 単価係数 parameter comes from the previous row's 選択条件. A value such as
                        ' "1.2_abc" is cut at the first underscore to "1.2"; only a numeric result
                        ' clears J3_data on every narrowed item whose J1_data is 設置. Blank or
                        ' non-numeric values leave the list untouched.
                        Dim strKeisu As String = JyokenList.get_選択項目パラメータ("単価係数", _lstJyokenMeisai(intGyo_Jyoken - 1).選択条件)
                        If Not String.IsNullOrWhiteSpace(strKeisu) Then
                            If strKeisu.Contains("_") Then strKeisu = strKeisu.Split("_")(0)
                            If IsNumeric(strKeisu) Then
                                For Each objItem In _lstJyoken
                                    If objItem.J1_data = "設置" Then
                                        objItem.J3_data = "" ''20190301単価係数が指定されていたら設置J3_dataを初期化
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            End If
            ' An empty narrowing result only raises a message box, whose text always ends in 0;
            ' processing continues with the empty list.
            If _lstJyoken.Count = 0 Then
                MessageBox.Show("条件の絞り込みが不正です ⇒" & CStr(_lstJyoken.Count))
            End If
            ' Assigning "" before the list clears the binding first, so the grid reloads its rows
            ' even though the same list instance is assigned again. The same pair of assignments
            ' is used for the other grid rebinds below.
            If CheckBox1.IsChecked = True Then
                dgrShiborikomi.ItemsSource = ""
                dgrShiborikomi.ItemsSource = _lstJyoken
            End If
            ' Make_MeisaiKikaku builds _lstTankahyoHyodai from the current condition rows and 明細,
            ' so the header grid reflects every selection made so far, including the one just made
            ' on the previous row.
            objTankahyo_View.Make_MeisyoKikaku(_lstTankahyoHyodai, _lstJyokenMeisai, _lstTankahyoMeisai, _dic設定)
            dgrHyodai.ItemsSource = ""
            dgrHyodai.ItemsSource = _lstTankahyoHyodai
            ' Final-row branch. Everything up to its closing Exit Sub runs only once the last row
            ' index is reached, and every path through this branch ends the call.
            If intGyo_Jyoken = (_intMaxRow_Jyoken - 1) Then '20180207
                ' Clears the automatic-posting marker and the detail text before the final
                ' calculation starts.
                H2_SP_Yobidashi.gintautotan_自動計上 = 0 '20171214
                TextBlock_明細詳細.Text = ""

                '土研W_歩車道境界ブロック 単価表条件変換 ⇒ _lstJyoken,_lstJyokenMeisaiのタイトルを切り替え する
                objTankahyo_View.Check_List_選択項目値設定(_lstJyoken, _lstJyokenMeisai)
                objTankahyo_View.歩車道境界ブロック_変換(_dic設定, _lstJyoken, _lstJyokenMeisai)

                '条件自動設定機能使用フラグ
                If H2_SP_Yobidashi.gintautotan = -1 AndAlso _dic設定("条件自動設定機能使用フラグ") = 1 AndAlso _dic設定("条件自動設定") = 1 Then ' 20170112 何故か  -1 が残ってしまう
                    ' Permission rule repeated several times below: either the priority is off
                    ' (自動積算権限優先フラグ = 0), or it is on and the user holds automatic-estimation
                    ' rights (gintProJidoSekisan = 1).
                    If _dic設定("自動積算権限優先フラグ") = 0 OrElse (_dic設定("自動積算権限優先フラグ") = 1 AndAlso H2_SP_Yobidashi.gintProJidoSekisan = 1) Then
                        ' AndAlso binds tighter than OrElse, so this reads as (work text present
                        ' and not 完了) OrElse (more than one narrowed item and the first one has a
                        ' J1_name).
                        If H2_SP_Yobidashi.gstrPDF条件_Work.Length > 0 AndAlso H2_SP_Yobidashi.gstrPDF条件_Work <> "完了" OrElse (_lstJyoken.Count > 1 AndAlso (Not String.IsNullOrWhiteSpace(_lstJyoken(0).J1_name))) Then
                            ' Skipped when an earlier pass has labelled tab 1 条件無, meaning the
                            ' table has no condition rows.
                            If TabControl1.Items(1).Header <> "条件無" Then ''20190409
                                '条件設定用ボタンを押した後にもう一度「最終処理」を実施するケースを想定
                                Dim isKanryo As Boolean = True
                                ' First check: every line of the PDF work text must be covered by
                                ' some 明細 row. Each line is turned into a condition string by
                                ' get発注書_条件リスト and normalised; a 明細 row covers it when its
                                ' normalised 名称_規格 contains every space-separated token. Example:
                                ' a line with tokens "A" and "B" is covered by a row reading "A X
                                ' B" but not by a row reading "A X".
                                Dim viewModel As New ViewModel_Kensaku
                                For Each line In Strings.Split(H2_SP_Yobidashi.gstrPDF条件_Work, "[改行]")
                                    Dim work As String = viewModel.get発注書_条件リスト(H2_SP_Yobidashi.gstr条件_発注者, line,
                                                                                        "", "", H2_SP_Yobidashi.gdic設定, "")
                                    work = viewModel.GetHacyuJyoken_残った文字列_MojiSeiri(work)
                                    For Each row In _lstTankahyoMeisai
                                        Dim M900_work As String = viewModel.GetHacyuJyoken_残った文字列_MojiSeiri(row.名称_規格)
                                        ' Reset for each row; the token loop can only lower it, so
                                        ' after the row loop isKanryo is True only when a covering
                                        ' row was found. With an empty 明細 list the row loop never
                                        ' runs and the value left by the previous line stays.
                                        isKanryo = True
                                        For Each item In Strings.Split(work, " ")
                                            If Not String.IsNullOrWhiteSpace(item) Then
                                                If Not M900_work.Contains(item) Then
                                                    isKanryo = False
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                        If isKanryo = True Then
                                            Exit For
                                        End If
                                    Next
                                    ' One uncovered line is enough to stop and treat the PDF
                                    ' conditions as not yet reflected in the 明細.
                                    If isKanryo = False Then
                                        Exit For
                                    End If
                                Next
                                ' All lines are covered, so the PDF conditions are marked 完了 and
                                ' the later checks see nothing left to process.
                                If isKanryo = True Then
                                    H2_SP_Yobidashi.gstrPDF条件_Work = "完了"
                                Else
                                    '20210709***************************************************************************
                                    If H2_SP_Yobidashi.gstrPDF条件_Work = "異常" Then
                                        '何もしない。
                                    Else
                                        ' Second check when the text match failed: the table is
                                        ' recomputed and the PDF 明細 list stored in gdic設定 under
                                        ' DicPdf明細一覧 is compared with the 明細 rows by 基準構成比. A work
                                        ' text of 異常 skips this check entirely.
                                        objTankahyo_View.HensuCal("", _strHacyusya, _lstJyoken, _lstTankahyoHyodai, _lstTankahyoMeisai, _lstTankahyoShiki, _lstTankahyoHensu, _lstKisoTanka, _lstJyokenMeisai, _IsEnableItiranSentakuGakysyu, _strJyoken, _intMaxRow_Jyoken, _dicSelectedJoken, _dicHosei, _dicShiki_Hosei_Moji, _dicAtaiKijyun, _dicAtaiTiku, _dic設定, H2_SP_Yobidashi.gdic発注者別_基準単価)
                                        '20210709***************************************************************************
                                        Dim 一致if名称件数 As Integer = 0
                                        ' Entries are matched in order with a moving start index,
                                        ' 一致if名称件数. Each entry looks for the first 明細 row at or
                                        ' after that index with the same 基準構成比, and the index then
                                        ' moves past it. Example: PDF ratios 40% then 60% against
                                        ' rows with 40, 30, 60 match at rows 0 and 2 and leave the
                                        ' index at 3; ratios 60% then 40% fail, because no 40
                                        ' follows row 2.
                                        Dim dicPdf明細一覧 As New Dictionary(Of String, Object)
                                        For Each item In cDic.ValueGet(H2_SP_Yobidashi.gdic設定, "DicPdf明細一覧", dicPdf明細一覧)
                                            If TypeOf item.value Is Dictionary(Of String, Object) Then

                                                ' An entry without a numeric 基準構成比 (after removing
                                                ' %) stops the comparison and leaves isKanryo as it
                                                ' was before that entry.
                                                If item.value.containskey("基準構成比") = False OrElse
                                                            IsNumeric(skData.skReplace(item.value("基準構成比"), "%", "")) = False Then
                                                    Exit For
                                                End If
                                                ' "12.5%" becomes 12.5 here; CDec only runs after
                                                ' the IsNumeric test above.
                                                Dim 基準構成比 As Decimal = CDec(skData.skReplace(item.value("基準構成比"), "%", ""))
                                                isKanryo = False
                                                For i As Integer = 一致if名称件数 To _lstTankahyoMeisai.Count - 1
                                                    If _lstTankahyoMeisai(i).基準構成比 = 基準構成比 Then
                                                        一致if名称件数 = i + 1
                                                        ' Rows whose SPkubun starts with Z must also match
                                                        ' on コード. A code mismatch ends the row search with
                                                        ' isKanryo False, although the start index has
                                                        ' already moved past that row.
                                                        If skData.PrmGet(_lstTankahyoMeisai(i).M900, "SPkubun").StartsWith("Z") Then
                                                            If item.value.containskey("コード") = True AndAlso _lstTankahyoMeisai(i).コード = item.value("コード") Then
                                                                isKanryo = True
                                                            Else
                                                                Exit For
                                                            End If
                                                        Else
                                                            isKanryo = True
                                                        End If

                                                        Exit For
                                                    End If
                                                Next i
                                                If isKanryo = False Then
                                                    Exit For
                                                End If

                                            End If
                                        Next
                                        ' 完了 is set only when every compared entry matched. An
                                        ' empty or missing DicPdf明細一覧 leaves the False from the
                                        ' first check.
                                        If isKanryo = True Then
                                            H2_SP_Yobidashi.gstrPDF条件_Work = "完了"
                                        End If
                                    End If
                                End If

                                ' For 広島県 and 神奈川県_ARIC, only PDF lines that still map to a
                                ' condition (get発注書_条件リスト not "-") are kept. When none remain, the
                                ' work text becomes 完了.
                                Select Case H2_SP_Yobidashi.gstr条件_発注者
                                    Case "広島県", "神奈川県_ARIC"
                                        Dim cWork As String = ""
                                        For Each line In Strings.Split(H2_SP_Yobidashi.gstrPDF条件_Work, "[改行]")
                                            Dim pdf条件_発注者 As String = viewModel.get発注書_条件リスト(H2_SP_Yobidashi.gstr条件_発注者, line,
                                                                    "", "", H2_SP_Yobidashi.gdic設定, "") 'PDF条件_発注者用
                                            If pdf条件_発注者.Trim() <> "-" Then
                                                If Not String.IsNullOrWhiteSpace(cWork) Then
                                                    cWork &= "[改行]"
                                                End If
                                                cWork &= line ' ＠以外や規格があるもの
                                            End If
                                        Next
                                        If Not String.IsNullOrWhiteSpace(cWork) Then
                                            H2_SP_Yobidashi.gstrPDF条件_Work = cWork
                                        Else
                                            H2_SP_Yobidashi.gstrPDF条件_Work = "完了"
                                        End If
                                End Select
                                ' Only for EH公土研 data under the EH東京都 base price: PDF lines whose
                                ' display counterpart is a list, or zero-quantity lines, are
                                ' dropped from the work text.
                                If H2_SP_Yobidashi.gblnEH公土研 AndAlso _dic設定("適用基準単価").trim() = "EH東京都" Then
                                    If Not String.IsNullOrWhiteSpace(H2_SP_Yobidashi.gstrPDF条件_Work) Then
                                        For Each line In Strings.Split(H2_SP_Yobidashi.gstrPDF条件, "[改行]")
                                            Dim cWork As String = H2_SP_Yobidashi.gstrPDF条件_Work
                                            Dim line2 As String = ""
                                            Dim isK As Boolean = False
                                            ' isK marks a line made of one leading character and a
                                            ' number equal to zero. Example: "C0" and "C00" set
                                            ' isK; "C5" and "C" do not.
                                            If line.Length > 1 Then
                                                If IsNumeric(line.Substring(1)) Then
                                                    If CInt(line.Substring(1)) = 0 Then
                                                        isK = True
                                                    End If
                                                End If
                                            End If
                                            ' The display text is converted to half width and
                                            ' split on vbCrLf, so its first character can be
                                            ' compared with the first character of the PDF line.
                                            For Each line3 In Strings.Split(StrConv(H2_SP_Yobidashi.gstrPDF条件_表示, VbStrConv.Narrow, 0), vbCrLf)
                                                If line.Length > 1 AndAlso line3.Length > 1 Then
                                                    If line.Substring(0, 1) = line3.Substring(0, 1) Then
                                                        '一覧を含む または 打設量を含む場合、削除する。
                                                        If line3.Contains("一覧") OrElse (isK AndAlso Not line3.Contains("単価")) Then
                                                            line2 = ""
                                                            ' cWork holds the work text as it stood at the start
                                                            ' of this PDF line. The rebuild drops every copy of
                                                            ' the line and keeps the rest in order, and an empty
                                                            ' result becomes 完了.
                                                            For Each cLine In Strings.Split(cWork, "[改行]")
                                                                If line <> cLine Then
                                                                    If Not String.IsNullOrWhiteSpace(line2) Then line2 &= "[改行]"
                                                                    line2 &= cLine
                                                                End If
                                                            Next
                                                            H2_SP_Yobidashi.gstrPDF条件_Work = line2
                                                            If String.IsNullOrWhiteSpace(H2_SP_Yobidashi.gstrPDF条件_Work) Then
                                                                H2_SP_Yobidashi.gstrPDF条件_Work = "完了"
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            Next
                                        Next
                                    End If
                                End If

                                'ミスがあるので,再度ミスを含む、一覧はずす。

                                Dim cWork2 As String = ""
                                ' Third filter: a PDF line is set aside when its display
                                ' counterpart asks for 瀝青材料の材料単価 or 砕石材料単価 while the matching
                                ' condition row was answered 無 or なし. Once set, the flag is never
                                ' reset in this loop, so every later line is set aside as well.
                                Dim 瀝青材料単価F As Boolean = False
                                For Each line In Strings.Split(H2_SP_Yobidashi.gstrPDF条件_Work, "[改行]")
                                    If Not String.IsNullOrWhiteSpace(line) Then
                                        For Each line2 In Strings.Split(H2_SP_Yobidashi.gstrPDF条件_表示, vbCrLf)
                                            ' The whitespace test above guarantees that line has a
                                            ' first character. Display lines are compared after
                                            ' conversion to half width.
                                            If Not String.IsNullOrEmpty(line2) AndAlso line.Substring(0, 1) = Strings.StrConv(line2, VbStrConv.Narrow, 0).Substring(0, 1) Then
                                                If line2.Contains("瀝青材料の材料単価") Then
                                                    For Each objItem In _lstJyokenMeisai
                                                        If objItem.タイトル.Contains("瀝青材料種類") Then
                                                            If objItem.選択条件.Contains("無") OrElse objItem.選択条件.Contains("なし") Then
                                                                瀝青材料単価F = True
                                                                Exit For
                                                            End If
                                                        End If
                                                    Next
                                                End If
                                                If line2.Contains("砕石材料単価") Then
                                                    For Each objItem In _lstJyokenMeisai
                                                        If objItem.タイトル.Contains("砕石") Then
                                                            If objItem.選択条件.Contains("無") OrElse objItem.選択条件.Contains("なし") Then
                                                                瀝青材料単価F = True
                                                                Exit For
                                                            End If
                                                        End If
                                                    Next

                                                End If
                                            End If
                                            If 瀝青材料単価F Then
                                                Exit For
                                            End If
                                        Next
                                        ' cWork2 only records whether any line survives.
                                        ' gstrPDF条件_Work itself is not replaced by it, and an
                                        ' empty cWork2 turns the work text into 完了.
                                        If 瀝青材料単価F = False Then
                                            If Not String.IsNullOrWhiteSpace(cWork2) Then cWork2 &= "[改行]"
                                            cWork2 &= line ' ＠以外や規格があるもの
                                        End If

                                        '瀝青材料単価 削除

                                    End If
                                Next
                                If String.IsNullOrWhiteSpace(cWork2) Then
                                    H2_SP_Yobidashi.gstrPDF条件_Work = "完了"
                                End If
                                ' Same flags and permission rule as at the start of this block. If
                                ' PDF conditions are still outstanding, the conditions are reset
                                ' from this row, the user is sent to column 2 of the row, and the
                                ' final calculation does not run.
                                If _dic設定("条件自動設定機能使用フラグ") = 1 Then
                                    If _dic設定("自動積算権限優先フラグ") = 0 OrElse (_dic設定("自動積算権限優先フラグ") = 1 AndAlso H2_SP_Yobidashi.gintProJidoSekisan = 1) Then
                                        If _dic設定("条件自動設定") = 1 AndAlso H2_SP_Yobidashi.gstrPDF条件.Length > 0 AndAlso H2_SP_Yobidashi.gstrPDF条件_Work.Length > 0 AndAlso H2_SP_Yobidashi.gstrPDF条件_Work <> "完了" Then
                                            objTankahyo_View.条件初期化(intGyo_Jyoken, _strJyoken, _lstJyokenMeisai)
                                            objTankahyo_View.DataGridSelectCell(dgrJyoken, intGyo_Jyoken, 2, True)
                                            Exit Sub
                                        End If
                                    End If
                                End If
                            End If ''20190409
                        End If
                    End If
                End If

                ' The final calculation may use learned selections and formulas again.
                _IsEnableItiranSentakuGakysyu = True 'True条件一覧，True計算式も使用する
                Dim intStart As Integer = 0
                Dim blnMirikan As Integer = 0
                ' Compares the 101 entries of _strJyoken with _strJyoken_Old. intStart counts the
                ' leading entries that are filled and unchanged; blnMirikan turns 1 at the first
                ' blank or changed entry and never returns to 0. Example: old a, b, c and new a,
                ' b, x give intStart = 2 and blnMirikan = 1. Every Old entry is overwritten with
                ' the new value, and both arrays need at least 101 elements.
                For i = 0 To 100
                    If String.IsNullOrWhiteSpace(_strJyoken(i)) Then
                        blnMirikan = 1
                    Else
                        If _strJyoken(i) <> _strJyoken_Old(i) Then
                            blnMirikan = 1
                        End If
                    End If
                    If blnMirikan = 0 Then
                        intStart = i + 1
                    End If
                    _strJyoken_Old(i) = _strJyoken(i)
                Next
                ' Every 明細 row whose MakeKisoCode key appears among the 各種 base prices, has a
                ' non-zero 単価 and has an empty M014 gets C014 and 単価 set to -1.
                Dim dicT055Kisotanka As New Dictionary(Of String, String)
                objTankahyo_View.Set_lstKisoTanka_各種(dicT055Kisotanka)
                For Each proMeisaiObj In _lstTankahyoMeisai
                    Dim Code As String = objTankahyo_View.MakeKisoCode(proMeisaiObj)
                    If dicT055Kisotanka.ContainsKey(Code) AndAlso proMeisaiObj.単価 <> 0 And String.IsNullOrWhiteSpace(proMeisaiObj.M014) Then
                        proMeisaiObj.C014 = -1
                        proMeisaiObj.単価 = -1
                    End If
                Next


                '条件再設定
                If blnMirikan = 0 And _strJyoken(0) <> "" And _int条件再設定F = 0 Then '20170621 条件再設定Fを追加
                    _lstTankahyoShiki.Clear() '20190503
                    _lstTankahyoHensu.Clear() '20190503
                    _lstTankahyoHyodai.Clear()
                    objTankahyo_View.HensuCal("", _strHacyusya, _lstJyoken, _lstTankahyoHyodai, _lstTankahyoMeisai, _lstTankahyoShiki, _lstTankahyoHensu, _lstKisoTanka, _lstJyokenMeisai, _IsEnableItiranSentakuGakysyu, _strJyoken, _intMaxRow_Jyoken, _dicSelectedJoken, _dicHosei, _dicShiki_Hosei_Moji, _dicAtaiKijyun, _dicAtaiTiku, _dic設定, H2_SP_Yobidashi.gdic発注者別_基準単価)
                    ' Every learned entry in gdicGakusyu is written into gdict421, overwriting an
                    ' existing key or adding a new one; chikan_jikou_判定 then reads the merged
                    ' dictionary.
                    For Each itemDic In H2_SP_Yobidashi.gdicGakusyu '発注者別_基準単価
                        If H2_SP_Yobidashi.gdict421.ContainsKey(itemDic.Key) Then
                            H2_SP_Yobidashi.gdict421(itemDic.Key) = itemDic.Value '条件変換置換条件
                        Else
                            H2_SP_Yobidashi.gdict421.Add(itemDic.Key, itemDic.Value) '条件変換置換条件
                        End If
                    Next
                    ' A "chikan" verdict closes the window through Close_Jiko and leaves
                    ' _resultMode as "chikan", which the recursive callers check before they
                    ' continue.
                    If objTankahyo_View.chikan_jikou_判定(H2_SP_Yobidashi.gdict421, _resultMode) = "chikan" Then '20210709Add
                        _resultMode = "chikan" '20210709Add
                        Close_Jiko()
                        Exit Sub
                    End If '20210709Add

                    objTankahyo_View.jyokenItiranTitle(_lstJyoken, _lstJyokenMeisai, _lstKisoTanka, _lstTankahyoMeisai, _dic設定)
                    ' 最終計算 is True only while 割増_損耗費引継ぎ_準備 runs and is set back to False right
                    ' after. A gintautotan of -2 left by that call cancels the window, after
                    ' gintautotan is reset to 0.
                    cDic.ValueSet(_dic設定, "最終計算", "True")
                    割増_損耗費引継ぎ_準備("")
                    If H2_SP_Yobidashi.gintautotan = -2 Then
                        H2_SP_Yobidashi.gintautotan = 0
                        btnCancel_sub("cancel")
                        Exit Sub
                    End If
                    cDic.ValueSet(_dic設定, "最終計算", "False")
                    ' Puts the cursor on the last condition row returned by Jyoken_Saisyugyo, in
                    ' column 1.
                    objTankahyo_View.DataGridSelectCell(dgrJyoken, Jyoken_Saisyugyo(), 1, False)
                    _IsEnableItiranSentakuGakysyu = False 'True条件一覧，計算式も使用する
                    ' The string "True" is converted to Boolean on assignment. Tabs 0, 2 and 3
                    ' were disabled while rows were still pending.
                    TabControl1.Items(0).IsEnabled = "True"
                    TabControl1.Items(2).IsEnabled = "True"
                    TabControl1.Items(3).IsEnabled = "True"
                    'dag_Jyokenは編集可となっているから、制御する
                    VB6jyoken()
                    If btnOK.IsEnabled Then
                        TabControl1.SelectedIndex = 0 '表示更新 20170405
                    End If
                    Disp_dgr()
                    Exit Sub
                Else
                    ' Marks the automatic replacement as pending; it becomes 完了 only after
                    ' 指定条件による自動置換 has run further down.
                    cDic.ValueSet(_dic設定, "指定条件による自動置換", "未完了")  '20180311 指定条件による自動置換 を追加
                    If btnOK.IsEnabled Then
                        btnOK.IsEnabled = False
                    End If

                    H2_SP_Yobidashi.gintjyoukentab = 1

                    '選択条件を「表示させない」に変更③
                    objTankahyo_View.T040_編集_削除(_lstTankahyoMeisai)

                    ' The loop walks 追加Key, a separate dictionary filled from gdicGakusyu, because
                    ' entries of gdicGakusyu are rewritten or removed inside it; changing a
                    ' Dictionary while enumerating it throws an InvalidOperationException.
                    Dim 追加Key As Dictionary(Of String, String) = New Dictionary(Of String, String)
                    cDic.dicCopy(追加Key, H2_SP_Yobidashi.gdicGakusyu)
                    For Each item In 追加Key
                        ' An A010 value such as "K1置換" has a two-character prefix followed by 置換.
                        ' The prefix "K1" must equal the row's SPKubun for the entry to apply to
                        ' that row.
                        If skData.PrmGet(item.Value, "A010", vbTab).Length >= 4 AndAlso
                                                        skData.PrmGet(item.Value, "A010", vbTab).Substring(2, 2) = "置換" Then
                            For Each row In _lstTankahyoMeisai
                                If skData.PrmGet(item.Value, "A010", vbTab).Substring(0, 2) = skData.PrmGet(row.M900, "SPKubun") Then
                                    ' Acts only where the learned entry's SPKijyun_Code differs
                                    ' from the row's, with both codes compared after コード_先頭3バイト削除.
                                    If objTankahyo_View.コード_先頭3バイト削除(skData.PrmGet(skData.PrmGet(item.Value, "M900", vbTab), "SPKijyun_Code")) <> objTankahyo_View.コード_先頭3バイト削除(skData.PrmGet(row.M900, "SPKijyun_Code")) Then
                                        ' Entries whose M010 is 階層を開く or コード検索, or mentions 登録単価,
                                        ' are kept, and their A010 becomes the row's SPKubun
                                        ' followed by 置換開始. Any other entry survives only if a
                                        ' condition row before intStart with more than eight "[,]"
                                        ' fields has its field 1 contained in the entry's key;
                                        ' otherwise it is removed from gdicGakusyu.
                                        If skData.PrmGet(item.Value, "M010", vbTab) = "階層を開く" OrElse skData.PrmGet(item.Value, "M010", vbTab) = "コード検索" OrElse skData.PrmGet(item.Value, "M010", vbTab).Contains("登録単価") Then '20210709
                                            H2_SP_Yobidashi.gdicGakusyu.Item(item.Key) = skData.PrmSet(H2_SP_Yobidashi.gdicGakusyu.Item(item.Key), "A010=" & skData.PrmGet(row.M900, "SPKubun") & "置換開始", vbTab)
                                        Else
                                            Dim flg As Boolean = False
                                            For Each objItem In _lstJyokenMeisai
                                                '条件行が数値
                                                '条件行迄
                                                'キーに項目名が含まれている
                                                If IsNumeric(objItem.行) AndAlso CInt(objItem.行) < intStart Then '条件行迄のみ振る
                                                    ' Field 1 of the 選択条件 ("a[,]b[,]..." gives "b") is
                                                    ' the text looked for in the learned key. Only rows
                                                    ' already settled before intStart count.
                                                    If Strings.Split(objItem.選択条件, "[,]").Count > 8 Then
                                                        If item.Key.Contains(Strings.Split(objItem.選択条件, "[,]")(1)) Then
                                                            flg = True
                                                        End If
                                                    End If
                                                End If
                                            Next
                                            If flg = False Then
                                                H2_SP_Yobidashi.gdicGakusyu.Remove(item.Key)
                                            End If

                                        End If
                                    End If
                                End If
                            Next
                        End If
                    Next

                    ' Recalculates with the pruned learned replacements; a -2 in gintautotan
                    ' afterwards cancels the window.
                    objTankahyo_View.HensuCal("", _strHacyusya, _lstJyoken, _lstTankahyoHyodai, _lstTankahyoMeisai, _lstTankahyoShiki, _lstTankahyoHensu, _lstKisoTanka, _lstJyokenMeisai, _IsEnableItiranSentakuGakysyu, _strJyoken, _intMaxRow_Jyoken, _dicSelectedJoken, _dicHosei, _dicShiki_Hosei_Moji, _dicAtaiKijyun, _dicAtaiTiku, _dic設定, H2_SP_Yobidashi.gdic発注者別_基準単価) '20170413 Ataiコード追加
                    If H2_SP_Yobidashi.gintautotan = -2 Then
                        H2_SP_Yobidashi.gintautotan = 0
                        btnCancel_sub("cancel")
                        Exit Sub
                    End If
                    ' Same merge into gdict421 as above. Each key containing "_置換" additionally
                    ' triggers a redisplay of name, spec and unit over the 明細 rows.
                    For Each itemDic In H2_SP_Yobidashi.gdicGakusyu '発注者別_基準単価
                        If H2_SP_Yobidashi.gdict421.ContainsKey(itemDic.Key) Then
                            H2_SP_Yobidashi.gdict421(itemDic.Key) = itemDic.Value '条件変換置換条件
                        Else
                            H2_SP_Yobidashi.gdict421.Add(itemDic.Key, itemDic.Value) '条件変換置換条件
                        End If
                        If itemDic.Key.Contains("_置換") Then
                            objTankahyo_View.名称_規格_単位_再表示(H2_SP_Yobidashi.gdicGakusyu, _lstTankahyoMeisai, H2_SP_Yobidashi.gdicT040, _lstKisoTanka, _lstJyokenMeisai, _dic設定)
                        End If
                    Next
                    ' The condition grid stays disabled while the tab switches from 0 to 1 and the
                    ' 登録単価 check runs. Selecting tab 0 first makes the switch to tab 1 a real
                    ' change even when tab 1 was already selected.
                    dgrJyoken.IsEnabled = False
                    TabControl1.SelectedIndex = 0
                    TabControl1.SelectedIndex = 1
                    objTankahyo_View.登録単価_神奈川県県土整備局_一覧にない時(_lstJyokenMeisai, _lstTankahyoMeisai, _lstJyoken, TabControl1.SelectedIndex, _lstKisoTanka, _dic設定)
                    dgrJyoken.IsEnabled = True
                    ' Carries the surcharge and wear settings over; another -2 cancel check
                    ' follows.
                    objTankahyo_View.割増_損耗費引継ぎ_sub(_dicHosei, _strHacyusya, _lstJyoken, _lstTankahyoShiki, _lstTankahyoHyodai, _lstTankahyoMeisai, _lstTankahyoHensu, _lstKisoTanka, _lstJyokenMeisai, _IsEnableItiranSentakuGakysyu, _strJyoken, _intMaxRow_Jyoken, _dicSelectedJoken, _dicShiki_Hosei_Moji, _dicAtaiKijyun, _dic設定, H2_SP_Yobidashi.gdic発注者別_基準単価)   '20190409
                    If H2_SP_Yobidashi.gintautotan = -2 Then
                        H2_SP_Yobidashi.gintautotan = 0
                        btnCancel_sub("cancel")
                        Exit Sub
                    End If
                    ' Runs once per pass, since the flag is set to 1 inside. For each 区分 B row,
                    ' I000 becomes 0 on ICT tables (code ending "-ICT") for K rows, or when the
                    ' I000 stored in gdicT040 is "2"; otherwise it becomes 1. The value goes both
                    ' to the row and to the gdicT040 entry "T040_" & 行, which must exist for each
                    ' B row.
                    If _intB未完了F = 0 Then
                        For Each item In _lstTankahyoMeisai
                            If item.区分 = "B" Then
                                If H2_SP_Yobidashi.gstr単価表コード.EndsWith("-ICT") AndAlso skData.PrmGet(item.M900, "SPkubun").StartsWith("K") Then
                                    item.I000 = 0 '項目サービス単価 =0
                                    H2_SP_Yobidashi.gdicT040("T040_" & CStr(item.行).Trim) = skData.PrmSet(H2_SP_Yobidashi.gdicT040("T040_" & CStr(item.行).Trim), "I000=0", vbTab) 'データID,Ｒ,行
                                ElseIf skData.PrmGet(H2_SP_Yobidashi.gdicT040("T040_" & CStr(item.行).Trim), "I000", vbTab).Trim = "2" Then
                                    item.I000 = 0
                                    H2_SP_Yobidashi.gdicT040("T040_" & CStr(item.行).Trim) = skData.PrmSet(H2_SP_Yobidashi.gdicT040("T040_" & CStr(item.行).Trim), "I000=0", vbTab) 'データID,Ｒ,行
                                Else
                                    item.I000 = 1
                                    H2_SP_Yobidashi.gdicT040("T040_" & CStr(item.行).Trim) = skData.PrmSet(H2_SP_Yobidashi.gdicT040("T040_" & CStr(item.行).Trim), "I000=1", vbTab) 'データID,Ｒ,行
                                End If
                                _intB未完了F = 1
                            End If
                        Next
                    End If

                    '20200301 add S
                    dgrMeisai.ItemsSource = ""
                    dgrKeisanMeisai.ItemsSource = ""
                    dgrKeisanHensu.ItemsSource = ""
                    dgrTikanMeisai.ItemsSource = ""
                    dgrHyodai.ItemsSource = ""
                    ' All five grids were emptied just above and are rebound here, so each one
                    ' shows the lists as they stand after the calculations above.
                    dgrMeisai.ItemsSource = _lstTankahyoMeisai
                    dgrKeisanMeisai.ItemsSource = _lstTankahyoMeisai
                    dgrTikanMeisai.ItemsSource = _lstTankahyoMeisai
                    dgrKeisanHensu.ItemsSource = _lstTankahyoHensu
                    dgrHyodai.ItemsSource = _lstTankahyoHyodai
                    '20200301 add E

                    Dim WkdicT040 As New Dictionary(Of String, String)
                    For Each item In H2_SP_Yobidashi.gdicT040
                        WkdicT040.Add(item.Key, item.Value)
                    Next
                    VB6jyoken()

                    '子単価表処理追加
                    If _dic設定("子単価表自動詳細機能使用フラグ") = 1 Then
                        ' With the child table detail feature on, a _resultMode containing
                        ' "syousai" ends the pass here with gintGamenNo = 0. With the feature off,
                        ' _resultMode is cleared, so no such mode survives.
                        If _resultMode IsNot Nothing Then
                            If _resultMode.Contains("syousai") Then
                                H2_SP_Yobidashi.gintGamenNo = 0
                                Exit Sub
                            End If
                        End If
                    Else
                        _resultMode = ""  '子単価表処理追加'20181105
                    End If
                    '条件追加時
                    '当該単価表の施工パッケージ明細データを読込む
                    _IsEnableItiranSentakuGakysyu = False '20190111
                    ' Saved because the replacement routines below receive TabControl1 and may
                    ' switch tabs; a non-zero index is restored after they finish.
                    Dim intSelectedIndex As Integer = TabControl1.SelectedIndex
                    Dim pDic As New Dictionary(Of String, String) 'pDicのような重複する要素は作成せずに使用する 20120526
                    ' A failed read of the 施工パッケージ明細 data is only reported; pDic is still passed
                    ' to the routines below.
                    If Not JyokenJID.Yomikomi_SekoP_Meisai(pDic, _lstTankahyoMeisai, _dic設定) Then
                        MessageBox.Show("施工パッケージ明細データ読込(SekoP_MeisaiYomikomi)に失敗しました")
                    End If
                    'シートコピーにより追加されたデータの場合、明細データを更新する
                    If H2_SP_Yobidashi.gintautotan_新規 = -1 Then
                        ' For data added by a sheet copy (gintautotan_新規 = -1), 条件引継ぎによる自動置換
                        ' reports its outcome through _resultMode. "chikan" closes the window, and
                        ' "再計算" reruns 割増_損耗費引継ぎ_準備 with the usual -2 cancel check.
                        _resultMode = "" '20210812呼び出し条件が変更になるため、nullを入れる。
                        If Not JyokenJID.条件引継ぎによる自動置換(pDic, _lstTankahyoMeisai, _lstJyoken, TabControl1, dgrMeisai, _lstKisoTanka, H2_SP_Yobidashi.gdict424, _resultMode, _dic設定, _lstJyokenMeisai) Then
                            MessageBox.Show("条件引継ぎによる自動置換に失敗しました")
                        End If
                        If _resultMode = "chikan" Then
                            Close_Jiko()
                            Exit Sub
                        ElseIf _resultMode = "再計算" Then
                            割増_損耗費引継ぎ_準備("")
                            If H2_SP_Yobidashi.gintautotan = -2 Then
                                H2_SP_Yobidashi.gintautotan = 0
                                btnCancel_sub("cancel")
                                Exit Sub
                            End If
                            _resultMode = ""
                        End If
                    End If
                    ' Cleared so that the next replacement starts without a mode. intStart limits
                    ' that replacement to rows that were already settled before this pass.
                    _resultMode = "" '20201125
                    If Not JyokenJID.指定条件による自動置換(pDic, _lstTankahyoMeisai, _lstJyoken, TabControl1, dgrTikanMeisai, _lstKisoTanka, _lstJyokenMeisai, _resultMode, _dic設定, intStart) Then
                        MessageBox.Show("基準明細との比較(SekoP_MeisaiYomikomi)に失敗しました")
                    End If
                    ' Set to 完了 even when the replacement reported a failure.
                    cDic.ValueSet(_dic設定, "指定条件による自動置換", "完了")  '20180311 指定条件による自動置換 を追加
                    If H2_SP_Yobidashi.gintautotan = -2 Then
                        H2_SP_Yobidashi.gintautotan = 0
                        btnCancel_sub("cancel")
                        Exit Sub
                    End If
                    If objTankahyo_View.chikan_jikou_判定(H2_SP_Yobidashi.gdict421, _resultMode) = "chikan" Then '20210709Add
                        _resultMode = "chikan" '20210709Add
                        Close_Jiko()
                        Exit Sub
                    End If
                    ' The PDF work text counts as fully consumed once the final processing reaches
                    ' this point.
                    H2_SP_Yobidashi.gstrPDF条件_Work = ""
                    If intSelectedIndex <> 0 Then
                        TabControl1.SelectedIndex = intSelectedIndex
                    End If
                    '開始詳細な指定設定
                    For i = 0 To _lstJyokenMeisai.Count - 1
                        ' Field 5 of 選択条件 is copied into 詳細な指定 when present. Example:
                        ' "a[,]b[,]c[,]d[,]e[,]f" gives "f"; a value with five fields or fewer
                        ' leaves 詳細な指定 unchanged.
                        If _lstJyokenMeisai(i).選択条件 IsNot Nothing Then
                            If Strings.Split(_lstJyokenMeisai(i).選択条件, "[,]").Count > 5 Then
                                _lstJyokenMeisai(i).詳細な指定 = Strings.Split(_lstJyokenMeisai(i).選択条件, "[,]")(5)
                            End If
                        End If
                    Next
                    ' 条件開始行 is set when an automatic pass stopped at a row that still needs a
                    ' choice. If that row is a list row (title with 一覧) without a selection and
                    ' this pass has reached it, the marker is cleared. Every later row is then
                    ' emptied, visible ones are also collapsed, and the user is sent back to that
                    ' row.
                    If _dic設定.ContainsKey("条件開始行") AndAlso IsNumeric(_dic設定("条件開始行")) Then
                        Dim intStartGyo As Integer = _dic設定("条件開始行")
                        If intGyo_Jyoken >= intStartGyo AndAlso _lstJyokenMeisai(intStartGyo).タイトル.Contains("一覧") AndAlso String.IsNullOrWhiteSpace(_lstJyokenMeisai(intStartGyo).選択条件) Then
                            _dic設定("条件開始行") = ""
                            For i = intStartGyo + 1 To _lstJyokenMeisai.Count - 1
                                If _lstJyokenMeisai(i).CbxDisp.ToLower = "visible" Then
                                    _lstJyokenMeisai(i).CbxDisp = "Collapsed"
                                    _lstJyokenMeisai(i).選択条件 = ""
                                ElseIf Not String.IsNullOrWhiteSpace(_lstJyokenMeisai(i).タイトル) Then
                                    _lstJyokenMeisai(i).選択条件 = ""
                                End If
                            Next
                            objTankahyo_View.DataGridSelectCell(dgrJyoken, intStartGyo, 2, True)
                            Exit Sub
                        End If
                    End If

                    '最終処理を実施する
                    cDic.ValueSet(_dic設定, "最終計算", "True")
                    割増_損耗費引継ぎ_準備("")
                    '20200218 発注明細を取得するかどうかのチェックを追記
                    Dim cFlg As Boolean = False
                    ' cFlg is set by the first 明細 row that has a 明細ユーザー集計区分 but no 施工パッケージ明細金額, or
                    ' a zero one. One such row triggers a second run of 割増_損耗費引継ぎ_準備, still under
                    ' 最終計算 = True.
                    For Each row In _lstTankahyoMeisai

                        '明細ユーザー集計区分が存在し、且つ、
                        '施工パッケージ明細金額が存在しないまたは0

                        If Not String.IsNullOrWhiteSpace(skData.PrmGet(row.M900, "明細ユーザー集計区分")) Then
                            Dim 施工パッケージ明細金額 As String = skData.PrmGet(row.M900, "施工パッケージ明細金額")
                            If String.IsNullOrWhiteSpace(施工パッケージ明細金額) OrElse 施工パッケージ明細金額.Trim = "0" Then
                                cFlg = True
                                Exit For
                            End If
                        End If
                    Next
                    If cFlg Then
                        '値の再設定をするために、実行
                        割増_損耗費引継ぎ_準備("")
                    End If
                    If H2_SP_Yobidashi.gintautotan = -2 Then
                        H2_SP_Yobidashi.gintautotan = 0
                        btnCancel_sub("cancel")
                        Exit Sub
                    End If
                    cDic.ValueSet(_dic設定, "最終計算", "False")
                    VB6jyoken()

                    ' Resetting the flag right before the test makes the following block run
                    ' unconditionally, so I000 is recomputed after the final preparation.
                    _intB未完了F = 0
                    If _intB未完了F = 0 Then
                        For Each item In _lstTankahyoMeisai
                            If item.区分 = "B" Then
                                If H2_SP_Yobidashi.gstr単価表コード.EndsWith("-ICT") AndAlso skData.PrmGet(item.M900, "SPkubun").StartsWith("K") Then
                                    item.I000 = 0 '項目サービス単価 =0
                                    H2_SP_Yobidashi.gdicT040("T040_" & CStr(item.行).Trim) = skData.PrmSet(H2_SP_Yobidashi.gdicT040("T040_" & CStr(item.行).Trim), "I000=0", vbTab) 'データID,Ｒ,行
                                ElseIf skData.PrmGet(H2_SP_Yobidashi.gdicT040("T040_" & CStr(item.行).Trim), "I000", vbTab).Trim = "2" Then
                                    item.I000 = 0
                                    H2_SP_Yobidashi.gdicT040("T040_" & CStr(item.行).Trim) = skData.PrmSet(H2_SP_Yobidashi.gdicT040("T040_" & CStr(item.行).Trim), "I000=0", vbTab) 'データID,Ｒ,行
                                Else
                                    item.I000 = 1
                                    H2_SP_Yobidashi.gdicT040("T040_" & CStr(item.行).Trim) = skData.PrmSet(H2_SP_Yobidashi.gdicT040("T040_" & CStr(item.行).Trim), "I000=1", vbTab) 'データID,Ｒ,行
                                End If
                                _intB未完了F = 1
                            End If
                        Next
                    End If
                    _resultMode = ""

                    ' The message is shown, but 基準明細との比較 still runs afterwards, and a "chikan"
                    ' result still closes the window.
                    If _dic設定("発注明細による明細自動チェック及び自動置換機能使用フラグ") = 1 Then
                        ''20191219
                        MessageBox.Show("発注明細による明細自動チェック及び自動置換機能 は、現在使用できません。No21840 この機能を一旦停止　2017/12/28")
                        _resultMode = ""
                        If Not JyokenJID.基準明細との比較(pDic, H2_SP_Yobidashi.gdic土木マスター置換用リスト, _lstTankahyoMeisai, _lstJyoken, _intMeisaiGyo, TabControl1, dgrTikanMeisai, _lstKisoTanka, _resultMode, H2_SP_Yobidashi.gdicT040, _dic設定, _lstJyokenMeisai) Then
                            MessageBox.Show("基準明細との比較(SekoP_MeisaiYomikomi)に失敗しました")
                        End If
                        If _resultMode = "chikan" Then
                            Close_Jiko()
                            Exit Sub
                        End If
                    End If

                    ' Requires at least one row in dgrJyoken; the last row in column 1 becomes the
                    ' current cell.
                    Dim dgcellInfo As New DataGridCellInfo(dgrJyoken.Items(dgrJyoken.Items.Count - 1), dgrJyoken.Columns(1)) '20190207 最終行選択1=詳細な指定_時間表示
                    dgrJyoken.Focus()
                    dgrJyoken.CurrentCell = dgcellInfo
                    TabControl1.Items(0).IsEnabled = True
                    TabControl1.Items(2).IsEnabled = True
                    TabControl1.Items(3).IsEnabled = True

                    ' A blank first title means the table has no conditions. Tab 1 is then
                    ' disabled and renamed 条件無, the label that the PDF block checks on later
                    ' passes.
                    TabControl1.SelectedIndex = 1 '表示更新　20170405
                    If String.IsNullOrWhiteSpace(_lstJyokenMeisai(0).タイトル) Then
                        TabControl1.Items(1).IsEnabled = False ''20190409
                        TabControl1.Items(1).Header = "条件無" ''20190409
                        TabControl1.SelectedIndex = 0
                    End If
                    objTankahyo_View.jyokenItiranTitle(_lstJyoken, _lstJyokenMeisai, _lstKisoTanka, _lstTankahyoMeisai, _dic設定)

                    VB6jyoken()
                    If btnOK.IsEnabled = False Then
                        TabControl1.SelectedIndex = 0 '表示更新 20170405
                    End If
                    Disp_dgr()
                    _intB未完了F = 0
                    単価表明細_単位チェック(_lstTankahyoMeisai)
                    ' Tab 1 is shown, through a switch from 0 to 1 that forces the change, only
                    ' when conditions exist, the 登録単価 check passes and OK is enabled; otherwise
                    ' tab 0 is shown.
                    If TabControl1.Items(1).Header = "条件無" OrElse 単価表明細_登録単価チェック(_lstTankahyoMeisai) = False OrElse Not btnOK.IsEnabled Then
                        TabControl1.SelectedIndex = 0
                    Else
                        TabControl1.SelectedIndex = 0
                        TabControl1.SelectedIndex = 1
                    End If
                    Grid_条件check.Visibility = Visibility.Collapsed
                    If Not JyokenJID.Yomikomi_SekoP_Meisai(pDic, _lstTankahyoMeisai, _dic設定) Then
                        MessageBox.Show("施工パッケージ明細データ読込(SekoP_MeisaiYomikomi)に失敗しました")
                    End If
                    Dim strMessage As String = ""
                    ' When the comparison with the order-document 明細 fails, a warning appears only
                    ' if automatic posting applies. Its wording depends on whether the
                    ' order-document display feature is on.
                    If Not JyokenJID.発注図書明細との比較(pDic, _dic設定, strMessage, False) Then

                        Dim dic星消去_発注図書明細チェック As New Dictionary(Of String, Object)
                        ' TryCast yields Nothing when the application property is missing or of
                        ' another type. The priority dictionary is used only when it has entries;
                        ' otherwise the empty dictionary stays.
                        Global_Variable = TryCast(Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)

                        If IsNothing(Global_Variable) = False Then
                            If Global_Variable.dicパラメータセンタ_優先順.count > 0 Then
                                dic星消去_発注図書明細チェック = Global_Variable.dicパラメータセンタ_優先順
                            End If
                        End If


                        ' The setting is stored under the composite key "自動計上設定[,]条件設定チェックフラグ" and
                        ' defaults to an empty string.
                        Dim 条件設定チェックフラグ As String = cDic.valueGet2(dic星消去_発注図書明細チェック, "自動計上設定[,]条件設定チェックフラグ", "").Trim
                        Dim 自動計上_判定 As Boolean = False
                        ' Three independent conditions turn the warning on: 自動積み上げ = する, the check
                        ' flag 使用する(条件設定完了時_表示), or its _社内モード variant while gintSyanaiMode = 1.
                        If cDic.ValueGet(_dic設定, "自動積み上げ", "") = "する" Then

                            自動計上_判定 = True
                        End If
                        If 条件設定チェックフラグ = "使用する(条件設定完了時_表示)" Then

                            自動計上_判定 = True
                        End If
                        If 条件設定チェックフラグ = "使用する(条件設定完了時_表示)_社内モード" AndAlso H2_SP_Yobidashi.gintSyanaiMode = 1 Then

                            自動計上_判定 = True
                        End If
                        If 自動計上_判定 = True Then
                            ' The longer text that points to the 発注図書明細表示 button is used only when
                            ' _dic設定 has the key dic星消去_発注図書明細チェック and the display feature flag is
                            ' 使用する; PDF条件表示設定 then runs as well.
                            If _dic設定.ContainsKey("dic星消去_発注図書明細チェック") AndAlso _dic設定("発注図書の明細表示機能使用フラグ") = "使用する" Then

                                TextBlock_Pdf明細一覧_注意.Text = "システムで作成した単価表明細と、発注図書の明細が異なる可能性があります。" &
                                                            "念のため明細に相違がないか、画面上部の明細タブを選択し、「発注図書明細表示」ボタンをクリックして確認してください。"

                                TextBlock_Pdf明細一覧_明細_注意.Text = "システムで作成した単価表明細と、発注図書の明細が異なる可能性があります。" &
                                                            "念のため明細に相違がないか、「発注図書明細表示」ボタンをクリックして確認してください。"
                                PDF条件表示設定()
                            Else

                                TextBlock_Pdf明細一覧_注意.Text = "システムで作成した単価表明細と、発注図書の明細が異なる可能性があります。" &
                                                            "念のため明細に相違がないか、画面上部の明細タブを選択して確認してください。"

                                TextBlock_Pdf明細一覧_明細_注意.Text = "システムで作成した単価表明細と、発注図書の明細が異なる可能性があります。念のため明細に相違がないか確認してください。"
                            End If

                            ' In automatic stacking mode the mismatch message returned by the
                            ' comparison is stored as the failure reason, and OK is disabled.
                            If _dic設定("自動積み上げ") = "する" Then
                                H2_SP_Yobidashi.gstr失敗理由 = "発注図書明細とシステム明細不一致:" & strMessage
                                btnOK.IsEnabled = False
                            End If
                        Else
                            TextBlock_Pdf明細一覧_注意.Text = ""
                            TextBlock_Pdf明細一覧_明細_注意.Text = ""
                        End If
                    Else
                        TextBlock_Pdf明細一覧_注意.Text = ""
                        TextBlock_Pdf明細一覧_明細_注意.Text = ""
                    End If

                    ' _strJyoken is rebuilt from the final lists, so the next pass compares
                    ' against the settled conditions.
                    _strJyoken = objTankahyo_View.strJyokenKoshin(intGyo_Jyoken, _strJyoken, _intMaxRow_Jyoken, _lstJyoken, _lstJyokenMeisai)
                    If Not IsNothing(dgrJyoken) Then
                        Scroll_制御(dgrJyoken)
                    End If
                    Exit Sub
                End If
            End If


            ' When the previous row has a blank title, this row is skipped and processing moves
            ' straight to the following one. Row 0 has no previous row and never takes this path.
            If intGyo_Jyoken > 0 AndAlso _lstJyokenMeisai(intGyo_Jyoken - 1).タイトル = "" Then '空白行の次の行
                JyokenNext(strHacyusya, intGyo_Jyoken + 1, intGyo_Jyoken_Hosei)
                Exit Sub
            End If

            Dim strWork As String = ""
            ' A row flagged 補正挿入=1 in its 備考 keeps its own title. Other rows get their name from
            ' get_JyokenName over the narrowed list.
            If skData.PrmGet(_lstJyokenMeisai(intGyo_Jyoken).備考, "補正挿入") = "1" Then
                strWork = _lstJyokenMeisai(intGyo_Jyoken).タイトル
            Else
                strWork = objTankahyo_View.get_JyokenName(intGyo_Jyoken, _lstJyoken, _lstJyokenMeisai)
            End If

            ' The correction judgement is recomputed before the row is filled, so the correction
            ' columns and the list definitions reflect all earlier choices.
            Dim Hosei_hantei As String = objTankahyo_View.hosei_Hantei(_lstJyokenMeisai, _lstTankahyoMeisai, _dic設定, _strHacyusya)
            hoseiretu_Cyousei(Hosei_hantei, _dic設定)

            objTankahyo_View.判定式を評価して条件の一覧定義選択を再評価(_lstJyokenMeisai, _dic設定)
            ' A named ordinary row resets bln条件選択完了F. For rows after the first, Jyoken_割増条件追加_挿入
            ' may insert rows, and the shift is added to intGyo_Jyoken_Hosei. Example: if the
            ' insertion moves intGyo_Jyoken_Work from 4 to 6, the offset grows by 2.
            If Not String.IsNullOrWhiteSpace(strWork) And skData.PrmGet(_lstJyokenMeisai(intGyo_Jyoken).備考, "補正挿入") <> "1" Then '補正の時の条件選択は更新しない
                bln条件選択完了F = False
                If intGyo_Jyoken > 0 Then
                    '条件選択指示設定を完了していない場合、条件選択指示設定を完了済みにする。
                    Dim intGyo_Jyoken_Work As Integer = intGyo_Jyoken
                    objTankahyo_View.Jyoken_割増条件追加_挿入(intGyo_Jyoken_Work, _lstJyokenMeisai, _lstTankahyoMeisai, _lstTankahyoHyodai, _dic設定, H2_SP_Yobidashi.gstr条件_発注者)
                    intGyo_Jyoken_Hosei = intGyo_Jyoken_Work - intGyo_Jyoken + intGyo_Jyoken_Hosei
                End If
                ' Checked again because the insertion above may have placed a 補正挿入 row at this
                ' index. Only ordinary rows get the new title and lose their earlier selection.
                If skData.PrmGet(_lstJyokenMeisai(intGyo_Jyoken).備考, "補正挿入") <> "1" Then
                    _lstJyokenMeisai(intGyo_Jyoken).タイトル = strWork
                    _lstJyokenMeisai(intGyo_Jyoken).選択条件 = ""
                    _lstJyokenMeisai(intGyo_Jyoken).選択番号 = ""
                End If
            Else
                ' No name for this row, so everything from here down is cleared except a leading
                ' run of 補正挿入 rows. intRow drops to 0 at the first ordinary row and never rises
                ' again. Example: with row 5 (補正挿入), row 6 (ordinary) and row 7 (補正挿入), row 5 is
                ' kept and rows 6 and 7 are cleared.
                Dim intRow As Integer = 1
                For i = intGyo_Jyoken To _lstJyokenMeisai.Count - 1
                    If skData.PrmGet(_lstJyokenMeisai(i).備考, "補正挿入") <> "1" Then
                        intRow = 0
                    End If
                    If intRow = 0 Then
                        _strJyoken(i) = ""
                        _lstJyokenMeisai(i).タイトル = ""
                        _lstJyokenMeisai(i).選択条件 = ""
                        _lstJyokenMeisai(i).詳細な指定 = ""
                        _lstJyokenMeisai(i).備考 = ""
                        _lstJyokenMeisai(i).選択番号 = ""
                        _lstJyokenMeisai(i).CbxDisp = "Collapsed" '20170426 add
                    End If
                Next
                ' Only the first time per pass, HensuCal in 一覧確認 mode validates the lists. A False
                ' result clears the PDF work text, empties row 0's choice and every later row,
                ' rebinds the grid and sends the user to row 0.
                If bln条件選択完了F = False Then
                    If objTankahyo_View.HensuCal("一覧確認", _strHacyusya, _lstJyoken,
                        _lstTankahyoHyodai, _lstTankahyoMeisai, _lstTankahyoShiki, _lstTankahyoHensu, _lstKisoTanka, _lstJyokenMeisai, _IsEnableItiranSentakuGakysyu, _strJyoken, _intMaxRow_Jyoken, _dicSelectedJoken, _dicHosei, _dicShiki_Hosei_Moji, _dicAtaiKijyun, _dicAtaiTiku, _dic設定, H2_SP_Yobidashi.gdic発注者別_基準単価) = False Then
                        H2_SP_Yobidashi.gstrPDF条件_Work = "" '20210709
                        intGyo_Jyoken = 0
                        _lstJyokenMeisai(intGyo_Jyoken).選択条件 = ""
                        _lstJyokenMeisai(intGyo_Jyoken).詳細な指定 = ""
                        For i = 1 To _lstJyokenMeisai.Count - 1
                            Dim myJyokenMeisai As New Jyoken_Meisai
                            _lstJyokenMeisai(i).CbxDisp = "Collapsed"
                            _lstJyokenMeisai(i).タイトル = ""
                            _lstJyokenMeisai(i).選択条件 = ""
                            _lstJyokenMeisai(i).詳細な指定 = ""
                            _lstJyokenMeisai(i).選択番号 = ""
                            _lstJyokenMeisai(i).備考 = ""
                        Next
                        dgrJyoken.ItemsSource = _lstJyokenMeisai
                        objTankahyo_View.DataGridSelectCell(dgrJyoken, intGyo_Jyoken, 2, True)
                        Exit Sub
                    Else
                        bln条件選択完了F = True '20160407
                    End If
                End If

                ' Learned entries whose A010 mentions 置換 are copied into gdict421, keyed by their
                ' A011 value rather than by their own key.
                For Each item In H2_SP_Yobidashi.gdicGakusyu '発注者別_基準単価
                    If skData.PrmGet(item.Value, "A010", vbTab).Contains("置換") Then '20170721 入れ替えた
                        If H2_SP_Yobidashi.gdict421.ContainsKey(skData.PrmGet(item.Value, "A011", vbTab)) Then
                            H2_SP_Yobidashi.gdict421(skData.PrmGet(item.Value, "A011", vbTab)) = item.Value '置換 条件変換置換条件
                        Else
                            H2_SP_Yobidashi.gdict421.Add(skData.PrmGet(item.Value, "A011", vbTab), item.Value)  '置換 条件変換置換条件
                        End If
                    End If

                Next
                ' Make_MeisaiToT055 runs first on the 明細 with gdicT055 and gdicT010.
                ' JyokenMeiasi_Itiran追加 then receives the local lstJyoken chosen at the start
                ' rather than the narrowed _lstJyoken, with Syasai set to -1.
                Dim Syasai As Integer = -1
                objTankahyo_View.Make_MeisaiToT055(_lstTankahyoMeisai, H2_SP_Yobidashi.gdicT055, H2_SP_Yobidashi.gdicT010, _lstJyokenMeisai, _lstKisoTanka, _dic設定)
                objTankahyo_View.JyokenMeiasi_Itiran追加(lstJyoken, Syasai, _lstJyokenMeisai, _lstTankahyoMeisai, _lstTankahyoHyodai, _lstKisoTanka, _dic設定, H2_SP_Yobidashi.gstr条件_発注者)
                ' Same no-condition labelling as in the final branch, done here as soon as the
                ' first title turns out blank.
                If String.IsNullOrWhiteSpace(_lstJyokenMeisai(0).タイトル) Then
                    TabControl1.SelectedIndex = 0 '表示更新 20170405
                    TabControl1.Items(1).Header = "条件無"
                    CType(TabControl1.Items(1), TabItem).IsEnabled = False
                End If
                ' If the list addition produced a title for this row, that title becomes the row
                ' name; otherwise the row stays empty and the next row is processed.
                If Not String.IsNullOrWhiteSpace(_lstJyokenMeisai(intGyo_Jyoken).タイトル) Then
                    strWork = _lstJyokenMeisai(intGyo_Jyoken).タイトル
                Else
                    JyokenNext(strHacyusya, intGyo_Jyoken + 1, intGyo_Jyoken_Hosei)
                    Exit Sub
                End If
            End If
            ' While a row waits for a value, OK, 特A and tabs 0, 2 and 3 are greyed out and
            ' disabled. The Trace line records the OK state before it is switched off.
            _intB未完了F = 0
            btnOK.Background = New SolidColorBrush(Colors.LightGray) '20180727
            btnOK.BorderBrush = Nothing '20180727
            btnTokutan.Background = New SolidColorBrush(Colors.LightGray) '20180727
            btnTokutan.BorderBrush = Nothing '20180727
            Trace.WriteLine(DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & " OK3 " & btnOK.IsEnabled.ToString())
            btnOK.IsEnabled = False '20180725 追加
            btnTokutan.IsEnabled = False '特Aタブ判定項目
            TabControl1.Items(0).IsEnabled = False
            TabControl1.Items(2).IsEnabled = False
            TabControl1.Items(3).IsEnabled = False

            ' get_JyokenList returns the candidate values for this row. Its count decides the path
            ' below: none, exactly one, or several.
            lstJyokenList = objTankahyo_View.get_JyokenList(intGyo_Jyoken, _lstJyokenMeisai, _strHacyusya, _lstJyoken, _lstTankahyoShiki, _lstTankahyoHyodai, _lstTankahyoMeisai, _lstTankahyoHensu, _lstKisoTanka, _lstJyokenMeisai, _IsEnableItiranSentakuGakysyu, _strJyoken, _intMaxRow_Jyoken, _dicSelectedJoken, intGyo_Jyoken_Hosei, _dic設定)
            Dim JyokenName As String = objTankahyo_View.get_JyokenName(intGyo_Jyoken, _lstJyoken, _lstJyokenMeisai)
            ' A titled row for which get_JyokenName finds no name falls back to its title.
            If Not String.IsNullOrWhiteSpace(_lstJyokenMeisai(intGyo_Jyoken).タイトル) And String.IsNullOrWhiteSpace(JyokenName) Then
                JyokenName = _lstJyokenMeisai(intGyo_Jyoken).タイトル
            End If
            ' Set True once a value has been written to the row; this lets a row without 詳細な指定
            ' move on to the next one automatically.
            Dim 実数 As Boolean = False
            ' No candidates: the row is cleared unless its title names a correction in gstr補正区分文字列
            ' or contains の一覧. And is used here, so both sides are always evaluated.
            If lstJyokenList.Count = 0 Then
                If String.IsNullOrWhiteSpace(_lstJyokenMeisai(intGyo_Jyoken).タイトル) = True OrElse _
                                                            (H2_SP_Yobidashi.gstr補正区分文字列.Contains(_lstJyokenMeisai(intGyo_Jyoken).タイトル) = False And _
                                                            _lstJyokenMeisai(intGyo_Jyoken).タイトル.Contains("の一覧") = False) Then
                    _lstJyokenMeisai(intGyo_Jyoken).CbxDisp = "Collapsed"
                    _lstJyokenMeisai(intGyo_Jyoken).選択条件 = ""
                    _lstJyokenMeisai(intGyo_Jyoken).詳細な指定 = ""
                    _lstJyokenMeisai(intGyo_Jyoken).備考 = ""
                    _lstJyokenMeisai(intGyo_Jyoken).選択番号 = ""
                End If
                ' List rows get their candidates from KisoItiranHyoji after the 明細 data are read.
                ' DispItiran_Hantei may then change 単価一覧自動表示機能使用フラグ for this row.
                If _lstJyokenMeisai(intGyo_Jyoken).タイトル.Contains("の一覧") Then


                    Dim JyokenMeisai As New Dictionary(Of String, String)
                    If Not JyokenJID.Yomikomi_SekoP_Meisai(JyokenMeisai, _lstTankahyoMeisai, _dic設定) Then
                        MessageBox.Show("施工パッケージ明細データ読込(SekoP_MeisaiYomikomi)に失敗しました")
                    End If
                    Dim 単価一覧自動表示機能使用フラグ As String = _dic設定("単価一覧自動表示機能使用フラグ")
                    lstJyokenList = objTankahyo_View.KisoItiranHyoji("一覧確認", "", _lstJyokenMeisai(intGyo_Jyoken).タイトル, _strHacyusya, 0, _lstKisotankaItiran,
                           _lstJyoken, _lstTankahyoShiki, _lstTankahyoHyodai, _lstTankahyoMeisai, _lstTankahyoHensu, _lstKisoTanka, _lstJyokenMeisai, _IsEnableItiranSentakuGakysyu, _strJyoken, _intMaxRow_Jyoken, _dicSelectedJoken, _dicHosei, _dicShiki_Hosei_Moji, _dicAtaiKijyun, _dicAtaiTiku, _dic設定, H2_SP_Yobidashi.gdic発注者別_基準単価, intGyo_Jyoken)  '20170413 Ataiコード追加
                    Dim HyoukenPara As Integer = 0
                    Dim HyoukenValueErrMsg As String = ""
                    単価一覧自動表示機能使用フラグ = objTankahyo_View.DispItiran_Hantei(単価一覧自動表示機能使用フラグ, lstJyokenList, _
                       _lstJyokenMeisai, _lstTankahyoMeisai, intGyo_Jyoken, HyoukenPara, HyoukenValueErrMsg, _dic設定)
                    ' A displayed list (使用する) in a manual or new-entry pass (gintautotan 0 or
                    ' gintautotan_新規 below 0) without 自動積み上げ stops here for the user. Under
                    ' automatic PDF setting with PDF lines still outstanding, the conditions from
                    ' this row are reset first.
                    If 単価一覧自動表示機能使用フラグ = "使用する" Then
                        If H2_SP_Yobidashi.gintautotan = 0 OrElse H2_SP_Yobidashi.gintautotan_新規 < 0 Then

                            If _dic設定("自動積み上げ") <> "する" Then
                                If H2_SP_Yobidashi.gintautotan = -1 AndAlso _dic設定("条件自動設定機能使用フラグ") = 1 Then ' 20170112 何故か    -1 が残ってしまう
                                    If _dic設定("自動積算権限優先フラグ") = 0 OrElse (_dic設定("自動積算権限優先フラグ") = 1 AndAlso H2_SP_Yobidashi.gintProJidoSekisan = 1) Then
                                        If _dic設定("条件自動設定") = 1 AndAlso H2_SP_Yobidashi.gstrPDF条件.Length > 0 AndAlso H2_SP_Yobidashi.gstrPDF条件_Work.Length > 0 AndAlso H2_SP_Yobidashi.gstrPDF条件_Work <> "完了" Then
                                            '20200129PDF条件設定時

                                            objTankahyo_View.条件初期化(intGyo_Jyoken, _strJyoken, _lstJyokenMeisai)
                                            objTankahyo_View.DataGridSelectCell(dgrJyoken, intGyo_Jyoken, 2, True)
                                            Exit Sub
                                        End If
                                    End If
                                End If
                                objTankahyo_View.DataGridSelectCell(dgrJyoken, intGyo_Jyoken, 2, True)
                                Exit Sub
                            End If
                        End If
                    End If
                    ' When candidates exist and the list would be displayed in an existing-entry
                    ' or 自動積み上げ pass, OK is disabled and the pass stops. Otherwise the first list
                    ' entry is taken automatically: its learned replacement is deleted by code and
                    ' KisoItiranHyoji_Sub applies it.
                    If lstJyokenList.Count > 0 Then
                        If 単価一覧自動表示機能使用フラグ = "使用する" And (H2_SP_Yobidashi.gintautotan_新規 >= 0 OrElse _dic設定("自動積み上げ") = "する") Then
                            Trace.WriteLine(DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & " OK4 " & btnOK.IsEnabled.ToString())
                            btnOK.IsEnabled = False '20180725 追加
                            Exit Sub
                        Else
                            Dim JyokenItiranName As String = lstJyokenList(0).Name
                            Dim strItiranDisp As String = objTankahyo_View.JyokenItiran_Disp_Sub(JyokenItiranName)
                            ' Title prefix before the first "_": "AB_CD" gives "AB".
                            Dim titleMoji As String = Strings.Split(_lstJyokenMeisai(intGyo_Jyoken).タイトル, "_")(0)
                            objTankahyo_View.T421_dicGakusyu_削除(skData.PrmGet(strItiranDisp, "コード", vbTab), _lstTankahyoMeisai)
                            objTankahyo_View.KisoItiranHyoji_Sub("", JyokenItiranName, strItiranDisp, titleMoji, _strHacyusya, _lstJyoken, _lstTankahyoShiki, _lstTankahyoHyodai, _lstTankahyoMeisai, _lstTankahyoHensu, _lstKisoTanka, _lstJyokenMeisai, _IsEnableItiranSentakuGakysyu, _strJyoken, _intMaxRow_Jyoken, _dicSelectedJoken, _dicHosei, _dicShiki_Hosei_Moji, _dicAtaiKijyun, _dicAtaiTiku, _dic設定, H2_SP_Yobidashi.gdic発注者別_基準単価) '20170413 Ataiコード追加
                            lstJyokenList.Clear()
                        End If
                    End If
                End If
                objTankahyo_View.SentakuJyokenGakusyu(intGyo_Jyoken, JyokenName, "", _strJyoken, _intMaxRow_Jyoken, _lstJyoken, _lstJyokenMeisai, _dicSelectedJoken)
            Else
                ' Candidates exist, so any pending 条件開始行 marker is cleared and the row's combo box
                ' is made visible.
                cDic.ValueSet(_dic設定, "条件開始行", "") ''20210212　update20210709
                _lstJyokenMeisai(intGyo_Jyoken).CbxDisp = "Visible"
                Dim lstJyokenName As String = ""
                Dim Sentaku As Integer = 0
                ' A single candidate is chosen automatically unless it is numeric input, tested
                ' both on the whole name and on the first "[_]" part of the first "[,]" field.
                ' Example: "実数入力[_]m3[,]..." is not chosen automatically.
                If (lstJyokenList.Count = 1 AndAlso lstJyokenList(0).Name <> "実数入力") AndAlso (Strings.Split(Strings.Split(lstJyokenList(0).Name, "[,]")(0), "[_]")(0) <> "実数入力") Then '20210722
                    _lstJyokenMeisai(intGyo_Jyoken).選択条件 = lstJyokenList(0).Name
                    _lstJyokenMeisai(intGyo_Jyoken).選択番号 = "0"
                    ' The PDF work text is updated unless the table is a 下層路盤 table whose work
                    ' text has no 層 and no non-empty 東京都_条件対応表 is set. タイヤ損耗費 rows never update
                    ' it.
                    If objTankahyo_View.下層路盤_判定(H2_SP_Yobidashi.gstr単価表コード) = False OrElse
                        H2_SP_Yobidashi.gstrPDF条件_Work.Contains("層") OrElse
                        (TypeOf (_dic設定("東京都_条件対応表")) Is Dictionary(Of String, Object) AndAlso _dic設定("東京都_条件対応表").count <> 0) Then
                        If JyokenName.Contains("タイヤ損耗費") = False Then
                            If _dic設定("条件自動設定機能使用フラグ") = 1 AndAlso (_dic設定("自動積算権限優先フラグ") = 0 OrElse (_dic設定("自動積算権限優先フラグ") = 1 AndAlso H2_SP_Yobidashi.gintProJidoSekisan = 1)) And _dic設定("条件自動設定") = 1 Then
                                ' GetHacyuJyokenValue_処理済条件削除 returns the new work text for this
                                ' row's name. _intGyo_JyokenOld_自動積上 remembers the row, and an
                                ' empty remainder becomes 完了.
                                H2_SP_Yobidashi.gstrPDF条件_Work = JyokenJID.GetHacyuJyokenValue_処理済条件削除(H2_SP_Yobidashi.gstrPDF条件_Work, _dic設定("条件_発注者"), JyokenName, _lstJyokenMeisai)
                                _intGyo_JyokenOld_自動積上 = intGyo_Jyoken
                                If String.IsNullOrWhiteSpace(H2_SP_Yobidashi.gstrPDF条件_Work) Then
                                    H2_SP_Yobidashi.gstrPDF条件_Work = "完了"
                                End If
                            End If
                        End If
                    End If
                Else
                    ' Several candidates: the value inherited from earlier data comes from
                    ' GetHikitugiJyokenValue_Hosei for correction titles (補正区分, 賃料補正, 賃料長期補正,
                    ' 損率補正, 鉄筋工補正) and from GetHikitugiJyokenValue otherwise.
                    Dim strHikitugiJyokenValue As String = ""
                    If H2_SP_Yobidashi.gstr補正区分文字列.Contains(_lstJyokenMeisai(intGyo_Jyoken).タイトル) Or
                        _lstJyokenMeisai(intGyo_Jyoken).タイトル.Contains("賃料補正") Or
                        _lstJyokenMeisai(intGyo_Jyoken).タイトル.Contains("賃料長期補正") Or
                        _lstJyokenMeisai(intGyo_Jyoken).タイトル.Contains("損率補正") Or
                        _lstJyokenMeisai(intGyo_Jyoken).タイトル.Contains("鉄筋工補正") Then
                        strHikitugiJyokenValue = GetHikitugiJyokenValue_Hosei(lstJyokenList, _lstJyokenMeisai(intGyo_Jyoken).タイトル)
                    Else
                        strHikitugiJyokenValue = JyokenJID.GetHikitugiJyokenValue(intGyo_Jyoken, JyokenName, lstJyokenName, lstJyokenList, _dicHikitugiJoken, _strJyoken, _intMaxRow_Jyoken, _lstJyoken, _lstJyokenMeisai, False)
                    End If
                    Dim lstItiran As New List(Of ListClass)
                    Dim strHokan As String = ""

                    ' An inherited value must now be mapped onto one of the candidates, and
                    ' Sentaku becomes the index of the match.
                    If Not String.IsNullOrEmpty(strHikitugiJyokenValue) Then
                        Dim pKensaku As New ViewModel_Kensaku
                        Dim dicName As New Dictionary(Of String, Integer) '20171026
                        Dim 項目名判定 As Boolean = True '20199311
                        Dim RowNumber As Integer
                        ' 項目名判定 stays True only while field 9 of every candidate is unique among
                        ' the non-blank ones. One duplicate turns off the field-9 matching below.
                        For Each pItem In lstJyokenList '20191031
                            If Strings.Split(pItem.Name, "[,]").Count > 9 AndAlso Not String.IsNullOrWhiteSpace(Strings.Split(pItem.Name, "[,]")(9)) Then '20191031
                                If dicName.ContainsKey(Strings.Split(pItem.Name, "[,]")(9)) Then '20191031
                                    項目名判定 = False
                                    Exit For
                                Else
                                    dicName.Add(Strings.Split(pItem.Name, "[,]")(9), 1)
                                End If

                            End If
                        Next
                        RowNumber = 0
                        Dim flg As Boolean = False
                        For Each pJyoken In lstJyokenList
                            Dim JyokenValue As String
                            Dim JyokenName2 As String
                            ' Field 9 has the form "Title=x[:]Value", with exactly one "=" and one
                            ' "[:]". Example: "規格=x[:]y" gives Title "規格" and Value "y", with
                            ' colons removed and trimmed. A candidate is taken when some gdict424
                            ' entry has an A011 (less its first three bytes) equal to Title and an
                            ' A010 equal to Value.
                            If 項目名判定 = True AndAlso Strings.Split(pJyoken.Name, "[,]").Count > 9 AndAlso Strings.Split(Strings.Split(pJyoken.Name, "[,]")(9), "=").Count = 2 AndAlso Strings.Split(Strings.Split(Strings.Split(pJyoken.Name, "[,]")(9), "=")(1), "[:]").Count = 2 Then '20171026 
                                Dim Title = Strings.Split(Strings.Split(pJyoken.Name, "[,]")(9), "=")(0).Trim
                                Dim Value = skData.skReplace(Strings.Split(Strings.Split(Strings.Split(pJyoken.Name, "[,]")(9), "=")(1), "[:]")(1), ":", "").Trim
                                Dim BreakF As Boolean = False
                                For Each dicRow In H2_SP_Yobidashi.gdict424
                                    Dim dicTitle = skData.PrmGet(dicRow.Value, "A010", vbTab).Trim
                                    Dim dicValue = objTankahyo_View.コード_先頭3バイト削除(skData.PrmGet(dicRow.Value, "A011", vbTab)).Trim
                                    If Title = dicValue AndAlso Value = dicTitle Then '発注者別_基準単価
                                        strHikitugiJyokenValue = pJyoken.Name
                                        Dim autoSentaku As Boolean = pJyoken.Disp '20191122
                                        flg = True
                                        Sentaku = RowNumber
                                        BreakF = True
                                        Exit For
                                    End If
                                Next
                                If BreakF = True Then
                                    Exit For
                                End If
                            End If
                            ' Otherwise the texts are compared. Both the inherited value and the
                            ' candidate name (its part after "[_]" when present) are cut at their
                            ' first "[", stripped of "×" and passed through
                            ' GetHacyuJyokenValue_MojiSeiri. Example: "×100[,]..." and
                            ' "A[_]100[,]..." both reduce to "100".
                            JyokenValue = skData.skReplace(Split(strHikitugiJyokenValue, "[")(0), "×", "")
                            JyokenName2 = pJyoken.Name
                            If Strings.Split(pJyoken.Name, "[_]").Count > 1 Then JyokenName2 = Split(pJyoken.Name, "[_]")(1)
                            JyokenName2 = skData.skReplace(Split(JyokenName2, "[")(0), "×", "")
                            ' This test does not depend on the candidate, so a numeric-input value
                            ' matches the first candidate examined: Sentaku becomes 0, and the
                            ' value itself is kept.
                            If strHikitugiJyokenValue.IndexOf("実数入力:") > -1 Then

                                flg = True
                                Sentaku = RowNumber
                                Exit For

                            End If

                            If pKensaku.GetHacyuJyokenValue_MojiSeiri(JyokenValue) = pKensaku.GetHacyuJyokenValue_MojiSeiri(JyokenName2) Then '20200331名称_規格_単位_再表示_New　最初行取得と同じ置換
                                strHikitugiJyokenValue = pJyoken.Name
                                Dim autoSentaku As Boolean = pJyoken.Disp '20191122
                                flg = True
                                Sentaku = RowNumber

                                Exit For  '20211105
                            End If
                            RowNumber = RowNumber + 1
                        Next
                        ' No candidate matched, so the inherited value is discarded.
                        If flg = False Then
                            strHikitugiJyokenValue = ""
                        End If

                        ' 単価一覧選択F is True when field 1 of a value with more than seven "[,]"
                        ' fields equals the A011 code (less its first three bytes) of some
                        ' gdict424 entry.
                        Dim 単価一覧選択F As Boolean = False
                        If Strings.Split(strHikitugiJyokenValue, "[,]").Count > 7 Then
                            For Each dic置換Value In H2_SP_Yobidashi.gdict424
                                If objTankahyo_View.コード_先頭3バイト削除(skData.PrmGet(dic置換Value.Value, "A011", vbTab)) = Strings.Split(strHikitugiJyokenValue, "[,]")(1) Then  '9 1 2
                                    単価一覧選択F = True ''20190515
                                    Exit For
                                End If
                            Next
                        End If
                        ' With one of the two "１…開かない" settings, a value not selected from
                        ' gdict424 is written to the row, and its detail list is built from field
                        ' 2. If DispItiran_Hantei_詳細 returns 表示しない, the first detail entry
                        ' replaces field 2 when there are at least two entries and it starts with
                        ' ★/[基準] (県単価) or ●/[登録] (登録単価); the next row is processed after that.
                        If 単価一覧選択F = False AndAlso Strings.Split(strHikitugiJyokenValue, "[,]").Count > 7 Then
                            If _dic設定("単価一覧自動表示機能使用フラグ") = "１県単価及び損料は開かない" OrElse _dic設定("単価一覧自動表示機能使用フラグ") = "１登録単価及び損料は開かない" Then
                                Dim 基準単価を開く = ""
                                Dim 基準単価を開く_disp As String = ""
                                If _dic設定("単価一覧自動表示機能使用フラグ").contains("県単価") = True Then
                                    基準単価を開く = "★"
                                    基準単価を開く_disp = "[基準]"
                                ElseIf _dic設定("単価一覧自動表示機能使用フラグ").contains("登録単価") = True Then
                                    基準単価を開く = "●"
                                    基準単価を開く_disp = "[登録]" '20200228
                                Else
                                    MessageBox.Show("単価一覧自動表示機能使用フラグ　の指定に問題があります。" & _dic設定("単価一覧自動表示機能使用フラグ"))
                                End If


                                Dim work条件一覧_Disp As String = ""

                                Dim work_14項目 As String = Strings.Split(strHikitugiJyokenValue, "[,]")(2)
                                _lstJyokenMeisai(intGyo_Jyoken).選択条件 = strHikitugiJyokenValue
                                _lstJyokenMeisai(intGyo_Jyoken).選択番号 = Sentaku
                                objTankahyo_View.詳細な指定_ComboBoxList(intGyo_Jyoken, lstItiran, work_14項目, _lstJyokenMeisai(intGyo_Jyoken).選択条件, _lstJyokenMeisai(intGyo_Jyoken).タイトル, _lstTankahyoMeisai, _dic設定, _lstKisoTanka)
                                work条件一覧_Disp = objTankahyo_View.DispItiran_Hantei_詳細(work条件一覧_Disp, "", lstItiran, _lstJyokenMeisai, intGyo_Jyoken, _dic設定, _lstKisoTanka, "")

                                If work条件一覧_Disp = "表示しない" Then

                                    If lstItiran.Count > 1 Then
                                        If lstItiran(0).Disp.StartsWith(基準単価を開く) = True OrElse lstItiran(0).Disp.StartsWith(基準単価を開く_disp) Then
                                            Dim work_項目() = Split(strHikitugiJyokenValue, "[,]")
                                            work_項目(2) = lstItiran(0).Name
                                            strHikitugiJyokenValue = Join(work_項目, "[,]")
                                            _lstJyokenMeisai(intGyo_Jyoken).選択条件 = strHikitugiJyokenValue
                                            _lstJyokenMeisai(intGyo_Jyoken).選択番号 = Sentaku
                                        End If
                                    End If
                                    JyokenNext(strHacyusya, intGyo_Jyoken + 1, intGyo_Jyoken_Hosei)
                                    Exit Sub
                                End If
                            End If
                        End If

                        ' Looks up the replacement for field 1: first the gdict424 entry with that
                        ' A011 code, then the gdicT055 entry whose A001 equals that entry's A010
                        ' code. That gdicT055 value becomes strHokan, and the second "_" part of
                        ' its key becomes strDate for the detail list. Without a gdicT055 match,
                        ' strHokan is "置換情報あり".
                        If Strings.Split(strHikitugiJyokenValue, "[,]").Count > 7 AndAlso H2_SP_Yobidashi.gdict424.Count > 0 Then
                            Dim StrSerch As Boolean = False
                            Dim strDate As String = ""
                            For Each dicGakusyuRow In H2_SP_Yobidashi.gdict424 '置換元より項目コード（変換元）
                                If Strings.Split(strHikitugiJyokenValue, "[,]")(1) = objTankahyo_View.コード_先頭3バイト削除(skData.PrmGet(dicGakusyuRow.Value, "A011", vbTab)) Then '置換コード直接単価A011 削除 2 
                                    For Each dicGakusyuT055 In H2_SP_Yobidashi.gdicT055
                                        If skData.PrmGet(dicGakusyuT055.Value, "A001", vbTab) = objTankahyo_View.コード_先頭3バイト削除(skData.PrmGet(dicGakusyuRow.Value, "A010", vbTab)) Then '置換コード直接単価A011 削除 2
                                            StrSerch = True '変換元は見つかりました
                                            strHokan = dicGakusyuT055.Value
                                            ' The key must have more than two "_" parts: "a_b_c"
                                            ' gives "b" before コード_先頭3バイト削除.
                                            If Strings.Split(dicGakusyuT055.Key, "_").Count > 2 Then
                                                strDate = objTankahyo_View.コード_先頭3バイト削除(Strings.Split(dicGakusyuT055.Key, "_")(1))
                                            End If
                                            Exit For
                                        End If
                                    Next
                                    If StrSerch = False Then
                                        strHokan = "置換情報あり"
                                    Else
                                        objTankahyo_View.詳細な指定_ComboBoxList(intGyo_Jyoken, lstItiran, strDate, _lstJyokenMeisai(intGyo_Jyoken).選択条件, _lstJyokenMeisai(intGyo_Jyoken).タイトル, _lstTankahyoMeisai, _dic設定, _lstKisoTanka)
                                    End If
                                    Exit For
                                End If
                            Next
                        End If

                        ' The detail entry whose Name equals the A001 code of strHokan becomes
                        ' 詳細な指定 and field 2 of the value. Without such an entry, the row shows
                        ' "(置換情報)" and field 2 of 選択条件 gets the raw A001 value directly.
                        If Strings.Split(strHikitugiJyokenValue, "[,]").Count > 7 AndAlso Not String.IsNullOrWhiteSpace(strHokan) Then

                            Dim ff As Boolean = False
                            For Each dRow In lstItiran
                                Trace.WriteLine(dRow.Disp & "=" & dRow.Name)
                                If dRow.Name = objTankahyo_View.コード_先頭3バイト削除(skData.PrmGet(strHokan, "A001", vbTab)) Then
                                    _lstJyokenMeisai(intGyo_Jyoken).詳細な指定 = dRow.Disp
                                    Dim work_項目() = Split(strHikitugiJyokenValue, "[,]")
                                    work_項目(2) = dRow.Name
                                    strHikitugiJyokenValue = Join(work_項目, "[,]")
                                    ff = True
                                    Exit For
                                End If
                            Next
                            If ff = False Then
                                _lstJyokenMeisai(intGyo_Jyoken).詳細な指定 = "(置換情報)"
                                Dim work_項目() = Split(strHikitugiJyokenValue, "[,]")
                                work_項目(2) = skData.PrmGet(strHokan, "A001", vbTab)
                                _lstJyokenMeisai(intGyo_Jyoken).選択条件 = Join(work_項目, "[,]")
                            End If
                        End If

                        ' Gakusyu_削除 receives the value already split into its fields.
                        If Strings.Split(strHikitugiJyokenValue, "[,]").Count > 7 Then
                            objTankahyo_View.Gakusyu_削除(Strings.Split(strHikitugiJyokenValue, "[,]"), _lstTankahyoMeisai)
                        End If
                        ' titleMoji is field 0 of the value, reduced to its part after the first
                        ' "[_]" when there is one.
                        Dim titleMoji As String = Strings.Split(strHikitugiJyokenValue, "[,]")(0)
                        If Strings.Split(titleMoji, "[_]").Count > 1 Then
                            titleMoji = Strings.Split(titleMoji, "[_]")(1)
                        End If
                        ' Inherited detail settings: field 1 of each _dicHikitugiJoken key is
                        ' compared with titleMoji up to "[絞込", after a leading "×" is dropped from
                        ' keys longer than one character. The first match supplies 詳細な指定.
                        For Each item As KeyValuePair(Of String, String) In _dicHikitugiJoken
                            Dim 条件 As String = item.Key
                            If Strings.Split(条件, "[,]").Count > 1 Then
                                条件 = Strings.Split(条件, "[,]")(1)
                                If 条件.Length > 1 Then
                                    If 条件.Substring(0, 1) = "×" Then 条件 = 条件.Substring(1)
                                End If
                            End If
                            If (Strings.Split(item.Key, "[,]").Count > 1) AndAlso (Strings.Split(strHikitugiJyokenValue, "[,]").Count > 7) AndAlso (Strings.Split(titleMoji, "[絞込")(0) = 条件) Then
                                Dim work項目 As String() = Strings.Split(strHikitugiJyokenValue, "[,]")
                                _lstJyokenMeisai(intGyo_Jyoken).詳細な指定 = item.Value
                                Exit For
                            End If
                        Next
                        ' PDF data of EH公土研 normally skip the step below, while 歩車道境界ブロック tables
                        ' always take it.
                        Dim 発注図書処理フラグ As Boolean
                        発注図書処理フラグ = H2_SP_Yobidashi.gblnEH公土研
                        If objTankahyo_View.歩車道境界ブロック_判定(H2_SP_Yobidashi.gstr単価表コード, titleMoji) Then 発注図書処理フラグ = False
                        ' A complete value (more than seven fields, field 2 set, field 0 without
                        ' 不要) with no detail yet and no 置換情報 needs the user to choose the detail.
                        ' In automatic mode (gintautotan = -1), automatic mode is switched off and
                        ' the row is stored as 条件開始行 for the final-row branch. Otherwise the value
                        ' is written and the cursor goes to column 3.
                        If 発注図書処理フラグ = False AndAlso
                                                _lstJyokenMeisai(intGyo_Jyoken).詳細な指定.Contains("(置換情報)") = False AndAlso
                                            Strings.Split(strHikitugiJyokenValue, "[,]").Count > 7 AndAlso Not Strings.Split(Strings.Split(strHikitugiJyokenValue, "[,]")(0), "[,]")(0).Contains("不要") AndAlso
                                            String.IsNullOrWhiteSpace(_lstJyokenMeisai(intGyo_Jyoken).詳細な指定) AndAlso
                                             Not String.IsNullOrWhiteSpace(Strings.Split(strHikitugiJyokenValue, "[,]")(2)) Then '20200406
                            If H2_SP_Yobidashi.gintautotan = -1 Then

                                H2_SP_Yobidashi.gintautotan = 0
                                cDic.ValueSet(_dic設定, "条件開始行", intGyo_Jyoken)

                                Exit Sub
                            End If
                            _lstJyokenMeisai(intGyo_Jyoken).選択条件 = strHikitugiJyokenValue
                            _lstJyokenMeisai(intGyo_Jyoken).選択番号 = Sentaku
                            objTankahyo_View.DataGridSelectCell(dgrJyoken, intGyo_Jyoken, 3, True) '20180402
                            Exit Sub
                        End If
                    Else
                        ' Automatic posting from order-document data. It runs only when the T040_0
                        ' entry carries PDF読込f and either pdf条件自動設定 is "True" or the check flag is
                        ' 使用する(条件設定完了時_表示).
                        If H2_SP_Yobidashi.gintautotan_自動計上 = -1 Then

                            If Not String.IsNullOrWhiteSpace(skData.PrmGet(H2_SP_Yobidashi.gdicT040("T040_0"), "PDF読込f")) Then '20171005 追加
                                If cDic.ValueGet(_dic設定, "pdf条件自動設定", "") = "True" OrElse
                                    cDic.ValueGet(_dic設定, "条件設定チェックフラグ", "") = "使用する(条件設定完了時_表示)" Then
                                    ' GetHacyuJyokenValue reads this row's value from the PDF work
                                    ' text. A non-empty value is recorded in
                                    ' _dicGakusyuvalue_条件チェック under JyokenName and written to
                                    ' 自動確定.Log.
                                    strHikitugiJyokenValue = JyokenJID.GetHacyuJyokenValue(H2_SP_Yobidashi.gstr条件_発注者, H2_SP_Yobidashi.gstr単価表名, H2_SP_Yobidashi.gstrPDF条件_Work, H2_SP_Yobidashi.gstrM900_表題, _
                                                        lstJyokenList, intGyo_Jyoken, _intGyo_JyokenOld_自動積上, JyokenName, _dic設定, _lstJyokenMeisai)
                                    If Not String.IsNullOrWhiteSpace(strHikitugiJyokenValue) Then
                                        cDic.ValueSet(_dicGakusyuvalue_条件チェック, JyokenName, strHikitugiJyokenValue) '条件チェック用
                                        objTankahyo_View.条件照合ログ出力("施工P", H2_SP_Yobidashi.gstr単価表コード, H2_SP_Yobidashi.gstr単価表名, JyokenName, _
                                                H2_SP_Yobidashi.gstr自動確定ログ, "タイトル" & vbTab & "選択値", "自動確定.Log")

                                    End If
                                    _intGyo_JyokenOld_自動積上 = intGyo_Jyoken
                                    ' Numeric input keeps the row's current 選択番号 when it is
                                    ' numeric, else 0. While automatic posting is still on, an
                                    ' out-of-range amount clears the value and the row, switches
                                    ' posting off and disables OK.
                                    If Not String.IsNullOrWhiteSpace(strHikitugiJyokenValue) AndAlso strHikitugiJyokenValue.StartsWith("実数入力") Then
                                        If IsNumeric(_lstJyokenMeisai(intGyo_Jyoken).選択番号) Then
                                            Sentaku = _lstJyokenMeisai(intGyo_Jyoken).選択番号
                                        Else
                                            Sentaku = 0
                                        End If
                                        If H2_SP_Yobidashi.gintautotan_自動計上 <> 0 Then
                                            If objTankahyo_View.Check_JisuNyuryoku_RangeOver(lstJyokenList, intGyo_Jyoken, _lstJyokenMeisai, strHikitugiJyokenValue, _dic設定) Then '打設量
                                                strHikitugiJyokenValue = ""
                                                _lstJyokenMeisai(intGyo_Jyoken).選択条件 = ""
                                                H2_SP_Yobidashi.gintautotan_自動計上 = 0
                                                btnOK.IsEnabled = False
                                            End If
                                        End If
                                    End If
                                    ' 広島県 only: when the PDF text holds 【F】 and exactly one 各種単価】,
                                    ' the text after that marker, without "(円)" and passed through
                                    ' KeywordHenkanToKey, is stored in 備考 as 直接単価入力 if numeric.
                                    ' Every 【F】 line is then dropped from the work text.
                                    If _dic設定("条件_発注者") = "広島県" AndAlso
                                        Not String.IsNullOrWhiteSpace(strHikitugiJyokenValue) AndAlso
                                        strHikitugiJyokenValue.Contains("各種") AndAlso
                                        H2_SP_Yobidashi.gstrPDF条件.Contains("【F】") AndAlso
                                        Strings.Split(H2_SP_Yobidashi.gstrPDF条件, "各種単価】").Count = 2 Then
                                        Dim ListTitle As String = skData.KeywordHenkanToKey(skData.skReplace(Strings.Split(H2_SP_Yobidashi.gstrPDF条件, "各種単価】")(1), "(円)", "")).Trim
                                        If IsNumeric(ListTitle) Then
                                            _lstJyokenMeisai(intGyo_Jyoken).備考 = skData.PrmSet(_lstJyokenMeisai(intGyo_Jyoken).備考, "直接単価入力=" & ListTitle)
                                            Dim newPdf条件_Work As String = ""
                                            For Each line In Strings.Split(H2_SP_Yobidashi.gstrPDF条件_Work, "[改行]")
                                                If Not String.IsNullOrWhiteSpace(line) AndAlso Not line.Contains("【F】") Then
                                                    If Not String.IsNullOrWhiteSpace(newPdf条件_Work) Then newPdf条件_Work &= "[改行]"
                                                    newPdf条件_Work &= line
                                                End If
                                            Next
                                            H2_SP_Yobidashi.gstrPDF条件_Work = newPdf条件_Work
                                        End If
                                    End If

                                    ''20210327Ar_Add_S)瀝青材料単価割増ヒットしない

                                    If _dic設定("条件_発注者") = "広島県" AndAlso JyokenName = "損率補正" AndAlso H2_SP_Yobidashi.gstrPDF条件.Contains("損料率の率乗算") Then
                                        Dim ListTitle As String = JyokenJID.GetHacyuJyokenValue(H2_SP_Yobidashi.gstr条件_発注者, H2_SP_Yobidashi.gstr単価表名, H2_SP_Yobidashi.gstrPDF条件_Work, H2_SP_Yobidashi.gstrM900_表題, _
                                                    lstJyokenList, intGyo_Jyoken, _intGyo_JyokenOld_自動積上, "現場状況による材料損料率の率乗算_実数入力", _dic設定, _lstJyokenMeisai)
                                        If IsNumeric(ListTitle) Then
                                            If H2_SP_Yobidashi.gdic設定.ContainsKey("損率乗算") Then
                                                H2_SP_Yobidashi.gdic設定("損率乗算") = ListTitle
                                            Else
                                                H2_SP_Yobidashi.gdic設定.Add("損率乗算", ListTitle)
                                            End If
                                        End If
                                    End If

                                    JyokenNext_SyosaiGet(strHikitugiJyokenValue, intGyo_Jyoken, intGyo_Jyoken_Hosei, lstJyokenList, H2_SP_Yobidashi.gstrPDF条件_Work, _dic設定)
                                    ' Nothing usable for this row: automatic posting ends and "1_"
                                    ' is recorded for error messages. A work text of 異常 also
                                    ' clears the row and sends the user to it; otherwise the work
                                    ' text is cleared and the pass continues.
                                    If strHikitugiJyokenValue = "" Then
                                        条件DataGrid_リサイズ(intGyo_Jyoken) '20190207
                                        strKeika &= "1_"

                                        H2_SP_Yobidashi.gintautotan_自動計上 = 0
                                        If H2_SP_Yobidashi.gstrPDF条件_Work = "異常" Then '20201024
                                            H2_SP_Yobidashi.gstrPDF条件_Work = ""
                                            _lstJyokenMeisai(intGyo_Jyoken).選択条件 = ""
                                            _lstJyokenMeisai(intGyo_Jyoken).詳細な指定 = ""
                                            objTankahyo_View.DataGridSelectCell(dgrJyoken, intGyo_Jyoken, 2, True)

                                            Exit Sub

                                        End If

                                        '20200407
                                        H2_SP_Yobidashi.gstrPDF条件_Work = ""
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' Last source for a value: the learned selection for this row, used only while
                    ' stpJyoken is enabled.
                    If strHikitugiJyokenValue = "" And stpJyoken.IsEnabled Then
                        strHikitugiJyokenValue = objTankahyo_View.GetSentakuJyokenGakusyuValue(intGyo_Jyoken, JyokenName, _strJyoken, _intMaxRow_Jyoken, _lstJyoken, _lstJyokenMeisai, _dicSelectedJoken)
                    End If
                    ' Applies the value. Numeric input for correction titles goes through
                    ' ComboBoxSelectionChanged_Hosei, 施工量補正 with a numeric amount is stored as it
                    ' is, and other numeric rows also compute 基準価格. A value not among the
                    ' candidates leaves 実数 False and writes nothing; a listed value is stored with
                    ' its index.
                    If Not String.IsNullOrWhiteSpace(strHikitugiJyokenValue) Then
                        If strHikitugiJyokenValue.StartsWith("実数入力") Then
                            If _lstJyokenMeisai(intGyo_Jyoken).タイトル.Contains("賃料補正") Or
                                                                    _lstJyokenMeisai(intGyo_Jyoken).タイトル.Contains("賃料長期補正") Or
                                                                    _lstJyokenMeisai(intGyo_Jyoken).タイトル.Contains("損率補正") Or
                                                                    _lstJyokenMeisai(intGyo_Jyoken).タイトル.Contains("鉄筋工補正") Then

                                ''2014/03/05　保留
                                _lstJyokenMeisai(intGyo_Jyoken).選択条件 = strHikitugiJyokenValue
                                _lstJyokenMeisai(intGyo_Jyoken).選択番号 = 0
                                objTankahyo_View.ComboBoxSelectionChanged_Hosei(intGyo_Jyoken, strHikitugiJyokenValue, _dicHosei, _strHacyusya, _lstJyoken, _lstTankahyoShiki, _lstTankahyoHyodai, _lstTankahyoMeisai, _lstTankahyoHensu, _lstKisoTanka, _lstJyokenMeisai, _IsEnableItiranSentakuGakysyu, _strJyoken, _intMaxRow_Jyoken, _dicSelectedJoken, _dic設定, _dicShiki_Hosei_Moji, _dicAtaiKijyun)

                            ElseIf _lstJyokenMeisai(intGyo_Jyoken).タイトル.Contains("施工量補正") AndAlso IsNumeric(skData.skReplace(strHikitugiJyokenValue, "実数入力:", "")) Then
                                _lstJyokenMeisai(intGyo_Jyoken).選択条件 = strHikitugiJyokenValue
                                _lstJyokenMeisai(intGyo_Jyoken).選択番号 = CStr(Sentaku)
                            Else

                                ' The title encodes a price key and a multiplier after "実数入力_".
                                ' Example: "実数入力_A_1.5" gives JyokenMoji "A", Suuti 1.5 and
                                ' Sepalate(1) "A"; with a TankaKeisan result of 1000, work_Tanka
                                ' is 1000 × 1.5 = 1500. dicKijyunCode must contain JyokenMoji, and
                                ' an empty KisoKensaku result stops the pass with a message.
                                Dim Syokika As String = _lstJyokenMeisai(intGyo_Jyoken).タイトル
                                Dim JyokenMoji As String = Strings.Split(Strings.Split(Syokika, "実数入力_")(1), "_")(0)
                                Dim Suuti As Decimal = CDec(Strings.Split(Strings.Split(Syokika, "実数入力_")(1), "_")(1))
                                Dim dicKijyunCode As New Dictionary(Of String, String)
                                objTankahyo_View.KijyunCode(_dic設定, dicKijyunCode, _lstJyoken, _lstJyokenMeisai, _lstKisoTanka)
                                Dim Skijyun_Code = dicKijyunCode(JyokenMoji)
                                Dim lstKisoKensaku As IEnumerable(Of KisoTanka) = objTankahyo_View.KisoKensaku(Skijyun_Code, _lstKisoTanka, "", _dic設定)
                                If lstKisoKensaku.Count = 0 Then
                                    MessageBox.Show("コード" & Skijyun_Code & "が見つかりません。(JyokenNext)件数⇒" & CStr(lstKisoKensaku.Count))
                                    Exit Sub
                                End If
                                Dim Sepalate As String() = Split(Syokika, "_")
                                Dim work_Tanka As Decimal = CDec(objTankahyo_View.TankaKeisan(strHacyusya, _lstJyoken(0), Sepalate(1), H2_SP_Yobidashi.gdic発注者別_基準単価, _dic設定, _lstJyokenMeisai)) * Suuti
                                ' With several candidates and a value like "実数入力:25", 実数入力判定
                                ' receives "25" and sets the row; otherwise the value and Sentaku
                                ' are written directly.
                                If lstJyokenList.Count > 1 AndAlso Strings.Split(strHikitugiJyokenValue, ":").Count = 2 Then '20191227
                                    Dim strJyokenList = Strings.Split(strHikitugiJyokenValue, ":")(1)
                                    JyokenJID.実数入力判定(lstJyokenList, _lstJyokenMeisai, strJyokenList, intGyo_Jyoken, "", _dic設定)
                                Else
                                    _lstJyokenMeisai(intGyo_Jyoken).選択条件 = strHikitugiJyokenValue
                                    _lstJyokenMeisai(intGyo_Jyoken).選択番号 = Sentaku
                                End If
                                _lstJyokenMeisai(intGyo_Jyoken).備考 = skData.PrmSet(_lstJyokenMeisai(intGyo_Jyoken).備考, "基準価格=" & work_Tanka)
                            End If

                            実数 = True
                        ElseIf (From x In lstJyokenList Where x.Name = strHikitugiJyokenValue).FirstOrDefault Is Nothing Then
                            実数 = False
                        Else
                            ' 選択番号 is found by comparing field 0 of the value with field 0 of each
                            ' candidate. Both are reduced to their part after "[_]" when there are
                            ' exactly two parts, and both pass through MojiSeiri_Itigenka. For 東京都
                            ' outside EH公土研, a single-field value is replaced by the candidate's
                            ' display text. An empty 選択番号 afterwards raises a message.
                            If Not _lstJyokenMeisai(intGyo_Jyoken).詳細な指定.Contains("置換情報") Then
                                _lstJyokenMeisai(intGyo_Jyoken).選択条件 = strHikitugiJyokenValue
                                Dim pKijyun As New ViewModel_Kensaku
                                For i = 0 To lstJyokenList.Count - 1
                                    Dim work_条件選択 As String = Strings.Split(strHikitugiJyokenValue, "[,]")(0)
                                    If Strings.Split(work_条件選択, "[_]").Count = 2 Then
                                        work_条件選択 = Strings.Split(work_条件選択, "[_]")(1)
                                    End If
                                    pKijyun.MojiSeiri_Itigenka(work_条件選択, "")
                                    Dim work_選択行 As String = Strings.Split(lstJyokenList(i).Name, "[,]")(0)
                                    If Strings.Split(work_選択行, "[_]").Count = 2 Then
                                        work_選択行 = Strings.Split(work_選択行, "[_]")(1)
                                    End If
                                    pKijyun.MojiSeiri_Itigenka(work_選択行, "")
                                    If work_条件選択 = work_選択行 Then
                                        _lstJyokenMeisai(intGyo_Jyoken).選択番号 = i.ToString
                                        If Strings.Split(_lstJyokenMeisai(intGyo_Jyoken).選択条件, "[,]").Count = 1 AndAlso
                                                                                 H2_SP_Yobidashi.gblnEH公土研 = False AndAlso
                                                _dic設定("条件_発注者").trim() = "東京都" Then
                                            _lstJyokenMeisai(intGyo_Jyoken).選択条件 = lstJyokenList(i).Disp
                                        End If
                                        Exit For
                                    End If
                                Next
                                If _lstJyokenMeisai(intGyo_Jyoken).選択番号 = "" Then MessageBox.Show("選択番号が取得できませんでした。JyokenNext")
                            End If

                            ' Correction titles apply their factor through
                            ' ComboBoxSelectionChanged_Hosei as soon as the value is set.
                            If Not String.IsNullOrWhiteSpace(_lstJyokenMeisai(intGyo_Jyoken).タイトル) Then
                                If H2_SP_Yobidashi.gstr補正区分文字列.Contains(_lstJyokenMeisai(intGyo_Jyoken).タイトル) Or
                                 _lstJyokenMeisai(intGyo_Jyoken).タイトル.Contains("賃料補正") Or
                                 _lstJyokenMeisai(intGyo_Jyoken).タイトル.Contains("賃料長期補正") Or
                                 _lstJyokenMeisai(intGyo_Jyoken).タイトル.Contains("損率補正") Or
                                 _lstJyokenMeisai(intGyo_Jyoken).タイトル.Contains("鉄筋工補正") Then

                                    objTankahyo_View.ComboBoxSelectionChanged_Hosei(intGyo_Jyoken, strHikitugiJyokenValue, _dicHosei, _strHacyusya, _lstJyoken, _lstTankahyoShiki, _lstTankahyoHyodai, _lstTankahyoMeisai, _lstTankahyoHensu, _lstKisoTanka, _lstJyokenMeisai, _IsEnableItiranSentakuGakysyu, _strJyoken, _intMaxRow_Jyoken, _dicSelectedJoken, _dic設定, _dicShiki_Hosei_Moji, _dicAtaiKijyun)
                                End If
                            End If
                            実数 = True

                        End If
                    End If

                End If
            End If

            ' A single candidate's name, cut at the first "[,]" and then at the first "[_]", is
            ' stored in _strJyoken. "実数入力[_]m3[,]..." stores "実数入力", which the dispatch below
            ' treats as needing input.
            If lstJyokenList.Count = 1 Then
                Dim JyokenItiranName As String = Strings.Split(Strings.Split(lstJyokenList(0).Name, "[,]")(0), "[_]")(0)
                _strJyoken(intGyo_Jyoken) = JyokenItiranName
            End If
            ' Dispatch to the next step. 生ｺﾝ夜間割増 and 生ｺﾝ打設量夜間割増 rows with the 生ｺﾝ割増挿入 setting
            ' (compared in full width) and several candidates always stop for the user.
            If (_lstJyokenMeisai(intGyo_Jyoken).タイトル.Contains("生ｺﾝ夜間割増") Or _lstJyokenMeisai(intGyo_Jyoken).タイトル.Contains("生ｺﾝ打設量夜間割増")) _
                                                                                                    And
                    StrConv(CStr(_dic設定("生ｺﾝｸﾘｰﾄ割増自動設定機能使用フラグ")), VbStrConv.Wide, 0).Trim = StrConv("生ｺﾝ割増挿入", VbStrConv.Wide, 0) And
                    lstJyokenList.Count > 1 Then
                objTankahyo_View.DataGridSelectCell(dgrJyoken, intGyo_Jyoken, 2, True)
            ElseIf _lstJyokenMeisai(intGyo_Jyoken).CbxDisp = "Collapsed" Then

                ' A row without a combo box moves on. If the first PDF line and the row title both
                ' contain ブロック, compared in full width and upper case, that first line is consumed
                ' before the next row.
                Dim str1 As String = StrConv(StrConv(Split(H2_SP_Yobidashi.gstrPDF条件_Work, "[改行]")(0), VbStrConv.Wide, 0), VbStrConv.Uppercase)
                Dim str2 As String = StrConv(StrConv(_lstJyokenMeisai(intGyo_Jyoken).タイトル, VbStrConv.Wide, 0), VbStrConv.Uppercase)
                '名称_規格の文字列削除処理
                Dim 置換文字列配列 As String() = Split("ブロック" & "[,]", "[,]")
                For Each item In 置換文字列配列

                    If String.IsNullOrWhiteSpace(item) = False AndAlso
                        String.IsNullOrEmpty(str1) = False AndAlso
                        String.IsNullOrWhiteSpace(str2) = False AndAlso
                            str1.Contains(item) AndAlso
                            str2.Contains(item) Then

                        Dim WorkMoji As String = ""
                        ' Rebuilds the work text from its second line onward: "A[改行]B[改行]C"
                        ' becomes "B[改行]C".
                        For pcnt As Integer = 1 To Split(H2_SP_Yobidashi.gstrPDF条件_Work, "[改行]").Count - 1
                            If String.IsNullOrWhiteSpace(WorkMoji) = False Then WorkMoji &= "[改行]"
                            WorkMoji &= Split(H2_SP_Yobidashi.gstrPDF条件_Work, "[改行]")(pcnt)
                        Next
                        H2_SP_Yobidashi.gstrPDF条件_Work = WorkMoji
                        Exit For
                    End If
                Next
                JyokenNext(strHacyusya, intGyo_Jyoken + 1, intGyo_Jyoken_Hosei)
                ' A "chikan" or "syousai" mode set deeper in the recursion stops this call as
                ' well.
                If _resultMode IsNot Nothing AndAlso (_resultMode = "chikan" OrElse _resultMode.Contains("syousai")) Then Exit Sub
            ElseIf (lstJyokenList.Count = 0 OrElse (lstJyokenList.Count = 1 AndAlso _strJyoken(intGyo_Jyoken) <> "実数入力" AndAlso _strJyoken(intGyo_Jyoken) <> "各種")) And intGyo_Jyoken < (_intMaxRow_Jyoken - 1) Then
                JyokenNext(strHacyusya, intGyo_Jyoken + 1, intGyo_Jyoken_Hosei)
                If _resultMode IsNot Nothing AndAlso (_resultMode = "chikan" OrElse _resultMode.Contains("syousai")) Then Exit Sub
            ElseIf 実数 AndAlso String.IsNullOrWhiteSpace(_lstJyokenMeisai(intGyo_Jyoken).詳細な指定) Then
                JyokenNext(strHacyusya, intGyo_Jyoken + 1, intGyo_Jyoken_Hosei)
                If _resultMode IsNot Nothing AndAlso (_resultMode = "chikan" OrElse _resultMode.Contains("syousai")) Then Exit Sub
            Else
                ' With 夜間割増引継フラグ = 新規計上時のみ引継, night surcharge rows take the stored 夜間割増引継 value,
                ' apply it and move on. 施工量補正 rows do the same below with their own settings.
                If _lstJyokenMeisai(intGyo_Jyoken).タイトル.Contains("夜間割増") And _dic設定("夜間割増引継フラグ") = "新規計上時のみ引継" Then
                    '夜間割増引継を更新する
                    _lstJyokenMeisai(intGyo_Jyoken).選択条件 = _dic設定("夜間割増引継")
                    objTankahyo_View.ComboBoxSelectionChanged_Hosei(intGyo_Jyoken, _lstJyokenMeisai(intGyo_Jyoken).選択条件, _dicHosei, _strHacyusya, _lstJyoken, _lstTankahyoShiki, _lstTankahyoHyodai, _lstTankahyoMeisai, _lstTankahyoHensu, _lstKisoTanka, _lstJyokenMeisai, _IsEnableItiranSentakuGakysyu, _strJyoken, _intMaxRow_Jyoken, _dicSelectedJoken, _dic設定, _dicShiki_Hosei_Moji, _dicAtaiKijyun)
                    条件DataGrid_リサイズ(intGyo_Jyoken) '20190207
                    JyokenNext(strHacyusya, intGyo_Jyoken + 1, intGyo_Jyoken_Hosei)
                    If _resultMode IsNot Nothing AndAlso (_resultMode = "chikan" Or _resultMode.Contains("syousai")) Then Exit Sub
                ElseIf _lstJyokenMeisai(intGyo_Jyoken).タイトル.Contains("施工量補正") And _dic設定("施工量補正引継フラグ") = "新規計上時のみ引継" Then
                    '施工量補正引継を更新する
                    _lstJyokenMeisai(intGyo_Jyoken).選択条件 = _dic設定("施工量補正引継")
                    objTankahyo_View.ComboBoxSelectionChanged_Hosei(intGyo_Jyoken, _lstJyokenMeisai(intGyo_Jyoken).選択条件, _dicHosei, _strHacyusya, _lstJyoken, _lstTankahyoShiki, _lstTankahyoHyodai, _lstTankahyoMeisai, _lstTankahyoHensu, _lstKisoTanka, _lstJyokenMeisai, _IsEnableItiranSentakuGakysyu, _strJyoken, _intMaxRow_Jyoken, _dicSelectedJoken, _dic設定, _dicShiki_Hosei_Moji, _dicAtaiKijyun)
                    条件DataGrid_リサイズ(intGyo_Jyoken) '20190207
                    JyokenNext(strHacyusya, intGyo_Jyoken + 1, intGyo_Jyoken_Hosei)
                    If _resultMode IsNot Nothing AndAlso (_resultMode = "chikan" Or _resultMode.Contains("syousai")) Then Exit Sub
                ElseIf Not String.IsNullOrWhiteSpace(_lstJyokenMeisai(intGyo_Jyoken).詳細な指定) AndAlso Strings.Split(_lstJyokenMeisai(intGyo_Jyoken).選択条件, "[,]").Count > 2 Then '20181226

                    ' A row with a detail choice and at least three fields applies the detail
                    ' through ComboBoxSelectionChanged_詳細な指定_sub, using field 2 of 選択条件, and then
                    ' moves on.
                    ComboBox_SelectionChanged_詳細な指定_sub(intGyo_Jyoken, intGyo_Jyoken_Hosei, Strings.Split(_lstJyokenMeisai(intGyo_Jyoken).選択条件, "[,]")(2), _lstJyokenMeisai(intGyo_Jyoken).詳細な指定)
                    条件DataGrid_リサイズ(intGyo_Jyoken) '20190207
                    JyokenNext(strHacyusya, intGyo_Jyoken + 1, intGyo_Jyoken_Hosei)
                Else
                    ' A single 各種 candidate always waits for the user. Any other row with a
                    ' selection moves on, and a row without one gets the cursor in column 2.
                    If lstJyokenList.Count = 1 AndAlso lstJyokenList(0).Name.Contains("各種") Then
                    Else
                        If Not String.IsNullOrWhiteSpace(_lstJyokenMeisai(intGyo_Jyoken).選択条件) Then
                            条件DataGrid_リサイズ(intGyo_Jyoken) '20190207
                            JyokenNext(strHacyusya, intGyo_Jyoken + 1, intGyo_Jyoken_Hosei)
                            Exit Sub
                        End If
                    End If

                    objTankahyo_View.DataGridSelectCell(dgrJyoken, intGyo_Jyoken, 2, True)
                End If
            End If

            Exit Sub
        Catch ex As Exception
            ' Errors from any row are shown and logged with the stack trace. Each recursive call
            ' catches its own exceptions, so an exception never reaches the row that called it.
            MessageBox.Show("JyokenNext: " & strKeika & ex.Message)
            myEventlog.WriteEntry(ex.Message & vbCrLf & ex.StackTrace, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message & vbCrLf & ex.StackTrace, EventLogEntryType.Warning, 1)
        End Try
    End Sub

End Class
