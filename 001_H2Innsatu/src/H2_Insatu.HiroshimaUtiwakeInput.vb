' Reacts to the end of a cell edit on the GcSS_Hiroshima00 sheet and picks its rule from the form
' type in _HirosimaUtiwakeData.帳票種類 and the edited row and column. Name cells are copied to other
' cells and to row 4 of GcSS_Hiroshima01. Detail-row edits find their 設計書明細 record through
' 設計書明細SS行Data, rerun the matching calculation on _HirosimaUtiwakeData, then check the sign of
' column 14 against column 11 and call CheckHiroshimaUtiwakeRoumu. Quantity and unit edits go
' through Update数量単位編集, and column-0 checkboxes go to HiroshimaUtiwakeMeisaiSyuturyokuCheckUpdate.
' Each matching branch returns at once, so the order of the checks decides which rule wins.
Imports H2.Innsatu.Models
Imports H2.ViewModels
Imports SkClasses
Imports System.Windows.Media
Imports clsR = H2.Innsatu.Models.clsShHyo.Row_Ryousiki
Imports r_utiN = H2.Innsatu.Models.Row_utiwake
Imports GrapeCity.Windows.SpreadGrid

Partial Public Class H2_Insatu
    Inherits System.Windows.Window

#Region "広島伝票とSSの入力イベント"

    ''' <summary>
    ''' Row and column come from e.CellPosition. Most row numbers are relative to the offset
    ''' returned by Get内訳明細開始RowOffset, so the same handler serves layouts whose detail block starts
    ''' lower or higher on the sheet.
    ''' </summary>
    Private Sub GcSS_Hiroshima00_CellEditEnded(sender As Object, e As GrapeCity.Windows.SpreadGrid.SpreadCellEditEndedEventArgs) Handles GcSS_Hiroshima00.CellEditEnded

        ' The offset is replaced by Get内訳明細開始RowOffset two lines below. The two column values are
        ' reassigned in the first Case. The Case Else branch uses the fixed columns 10 and 9
        ' instead, so these starting values are never read as they stand.
        Dim 開始行オフセット As Integer = 8
        Dim 数量開始列 As Integer = 9
        Dim 単位開始列 As Integer = 8

        開始行オフセット = _HirosimaUtiwakeData.Get内訳明細開始RowOffset
        ' The To range depends on the order of the enum members. Any form type whose value lies
        ' between 広島県_土木災害復旧工事 and 土木災害簡略版 takes this layout, so reordering the enum changes which
        ' forms match.
        Select Case _HirosimaUtiwakeData.帳票種類
            Case 広島県内訳書種類.広島県_土木災害復旧工事 To 広島県内訳書種類.土木災害簡略版
                ' The quantity and unit columns swap places on FukuyamaVersion. Below 20200706,
                ' quantity is column 9 and unit is column 8. At 20200706 or above, quantity is
                ' column 8 and unit is column 9.
                If _HirosimaUtiwakeData.FukuyamaVersion < 20200706 Then
                    数量開始列 = 9
                    単位開始列 = 8
                Else
                    数量開始列 = 8
                    単位開始列 = 9
                End If
                ' Covers the columns from WM_PAINT to 24, inclusive at both ends. Cells outside
                ' this range skip straight to the row-4, quantity, unit and checkbox checks below.
                If e.CellPosition.Column >= WM_PAINT AndAlso e.CellPosition.Column <= 24 Then
                    ' With an offset of 8 this is row 21. GcSS_Hiroshima01 takes two columns per
                    ' entry, so column 14 maps to _intCol労務入力開始列, column 15 to that column plus 2,
                    ' and column 16 to plus 4.
                    If e.CellPosition.Row = 13 + 開始行オフセット Then '工事名
                        Dim m As String = GcSS_Hiroshima00.Cells(e.CellPosition.Row, e.CellPosition.Column).Text
                        _intHiroshimaEditF = 1
                        Dim clmIdx As Integer = e.CellPosition.Column - 14
                        GcSS_Hiroshima01.Cells(4, _intCol労務入力開始列 + clmIdx * 2).Text = m
                        Exit Sub
                    ElseIf e.CellPosition.Row > 14 + 開始行オフセット Then '経費明細自動計算
                        ' This value is overwritten below by the parse of column 11, so the sign
                        ' test never uses the edited cell's own value.
                        Dim Val0 As Decimal = GcSS_Hiroshima00.Cells(e.CellPosition.Row, e.CellPosition.Column).Value
                        If Not _HirosimaUtiwakeData Is Nothing Then
                            If Not _HirosimaUtiwakeData.設計書明細SS行Data Is Nothing Then
                                ' The lookup has two steps: sheet row to detail line number, then
                                ' line number to Row_Sekisan_meisai. If either map is missing or
                                ' lacks the key, the calculation and the sign check are both
                                ' skipped.
                                If _HirosimaUtiwakeData.設計書明細SS行Data.ContainsKey(e.CellPosition.Row) Then
                                    Dim meisaiLineNo = _HirosimaUtiwakeData.設計書明細SS行Data.Item(e.CellPosition.Row)
                                    If Not _HirosimaUtiwakeData.設計書明細Data Is Nothing Then
                                        If _HirosimaUtiwakeData.設計書明細Data.ContainsKey(meisaiLineNo) Then
                                            Dim m As Row_Sekisan_meisai = _HirosimaUtiwakeData.設計書明細Data.Item(meisaiLineNo)
                                            ' The detail kind chooses the recalculation. Any other
                                            ' kind recalculates nothing but still gets the sign
                                            ' check below.
                                            Select Case m.明細種別
                                                Case "経費明細"
                                                    ' The simplified disaster form has its own expense
                                                    ' calculation and no total step. Every other form
                                                    ' runs KeihiCal first and then KeihiGassanCal, in
                                                    ' this order, for the edited column.
                                                    If _HirosimaUtiwakeData.帳票種類 = 広島県内訳書種類.土木災害簡略版 Then
                                                        _HirosimaUtiwakeData.Hiroshima_Meisai_KeihiCal_土木災害簡略版(Me.GcSS_Hiroshima00, e.CellPosition.Column, m.親ID, m.設計番号, _HirosimaUtiwakeData)
                                                    Else
                                                        _HirosimaUtiwakeData.Hiroshima_Meisai_KeihiCal(Me.GcSS_Hiroshima00, e.CellPosition.Column, m.親ID, m.設計番号, _HirosimaUtiwakeData)
                                                        _HirosimaUtiwakeData.Hiroshima_Meisai_KeihiGassanCal(Me.GcSS_Hiroshima00, e.CellPosition.Column, _HirosimaUtiwakeData)
                                                    End If
                                                ' Both build-up kinds use the same TumiageCal call,
                                                ' keyed only by the parent ID, with no design
                                                ' number.
                                                Case "経費積上"
                                                    _HirosimaUtiwakeData.Hiroshima_Meisai_TumiageCal(Me.GcSS_Hiroshima00, e.CellPosition.Column, m.親ID, _HirosimaUtiwakeData)
                                                Case "直工積上"
                                                    _HirosimaUtiwakeData.Hiroshima_Meisai_TumiageCal(Me.GcSS_Hiroshima00, e.CellPosition.Column, m.親ID, _HirosimaUtiwakeData)
                                            End Select
                                            ' The sign check always looks at column 14, whichever
                                            ' column was edited. Blank or non-numeric text there
                                            ' counts as 0.
                                            Dim cntCol = 14
                                            Dim kMei As String = m.名称
                                            Dim kingaku As Double
                                            If Double.TryParse(GcSS_Hiroshima00.Cells(e.CellPosition.Row, cntCol).Text, kingaku) = False Then kingaku = 0

                                            Dim kinGakuType = TryCast(GcSS_Hiroshima00.Cells(e.CellPosition.Row, cntCol).CellType, NumberCellType)
                                            Dim val = GcSS_Hiroshima00.Cells(e.CellPosition.Row, 11).Text
                                            If Double.TryParse(val, Val0) = False Then Val0 = 0
                                            ' Column 14 is compared with column 11 for opposite
                                            ' signs. For example, column 11 = -500 with column 14
                                            ' = 200 shows the "amount becomes positive" message
                                            ' and turns column 14 blue. Column 11 = 300 with
                                            ' column 14 = -50 shows the "amount becomes negative"
                                            ' message and turns it red. When the signs agree, or
                                            ' either value is 0 in the non-warning direction, the
                                            ' cell colour is reset.
                                            If Val0 < 0 Then
                                                If kingaku > 0 Then
                                                    System.Windows.MessageBox.Show(kMei & "の元請負人の金額がプラスになります。ご確認してください。", "確認")
                                                    GcSS_Hiroshima00.Cells(e.CellPosition.Row, cntCol).Foreground = Brushes.Blue
                                                Else
                                                    GcSS_Hiroshima00.Cells(e.CellPosition.Row, cntCol).Foreground = Nothing
                                                    ' Setting NegativeForeground on the number cell type
                                                    ' to black makes a negative amount that agrees with
                                                    ' column 11 draw in plain black.
                                                    kinGakuType.NegativeForeground = Brushes.Black
                                                End If
                                            Else
                                                If kingaku < 0 Then
                                                    System.Windows.MessageBox.Show(kMei & "の元請負人の金額がマイナスになります。ご確認してください。", "確認")
                                                    GcSS_Hiroshima00.Cells(e.CellPosition.Row, cntCol).Foreground = Brushes.Red
                                                Else
                                                    kinGakuType.NegativeForeground = Brushes.Black
                                                    GcSS_Hiroshima00.Cells(e.CellPosition.Row, cntCol).Foreground = Nothing
                                                End If
                                            End If

                                            ' Both the edited column and the amount column 14 are
                                            ' passed, since either may have changed in the
                                            ' recalculation above.
                                            CheckHiroshimaUtiwakeRoumu(e.CellPosition.Column)
                                            CheckHiroshimaUtiwakeRoumu(cntCol)

                                        End If
                                    End If
                                End If
                            End If
                        End If
                        _intHiroshimaEditF = 1
                        Exit Sub
                    End If
                End If
                ' Only column 14 of row 4 is copied, to the first input column of
                ' GcSS_Hiroshima01. Other columns in row 4 fall through to the checks below.
                If e.CellPosition.Row = 4 Then '工事名の行
                    If e.CellPosition.Column = 14 Then
                        Dim m As String = GcSS_Hiroshima00.Cells(e.CellPosition.Row, e.CellPosition.Column).Text
                        GcSS_Hiroshima01.Cells(4, _intCol労務入力開始列).Text = m
                        _intHiroshimaEditF = 1
                        Exit Sub
                    End If
                End If

                ' The row limit here is a fixed 14 and is not shifted by the offset, unlike the
                ' detail-row branch above.
                If e.CellPosition.Column = 数量開始列 Then
                    If e.CellPosition.Row > 14 Then '数量の部分
                        Dim m As String = GcSS_Hiroshima00.Cells(e.CellPosition.Row, e.CellPosition.Column).Text
                        Dim Bef As String = m
                        Dim Aft As String = Nothing
                        ' When Update数量単位編集 returns True, the cell is tinted pink and its text is
                        ' left as typed. Otherwise the tint is cleared and Aft is written back if
                        ' it differs from the typed text. VB treats a Nothing string as equal to
                        ' "", so an empty cell with Aft left Nothing is not rewritten.
                        If _HirosimaUtiwakeData.Update数量単位編集(e.CellPosition.Row, "数量", m, Aft) Then
                            Bef = m
                            Aft = m
                            GcSS_Hiroshima00.Cells(e.CellPosition.Row, e.CellPosition.Column).Background = Brushes.LightPink
                        Else
                            GcSS_Hiroshima00.Cells(e.CellPosition.Row, e.CellPosition.Column).Background = Nothing
                            If Bef <> Aft Then
                                GcSS_Hiroshima00.Cells(e.CellPosition.Row, e.CellPosition.Column).Text = Aft
                            End If
                        End If
                        _intHiroshimaEditF = 1
                        Exit Sub
                    End If
                End If
                ' Same flow as the quantity branch, but it tags the edit as "単位" and watches the
                ' unit column chosen by FukuyamaVersion.
                If e.CellPosition.Column = 単位開始列 Then
                    If e.CellPosition.Row > 14 Then '単位の部分
                        Dim m As String = GcSS_Hiroshima00.Cells(e.CellPosition.Row, e.CellPosition.Column).Text
                        Dim Bef As String = m
                        Dim Aft As String = Nothing
                        If _HirosimaUtiwakeData.Update数量単位編集(e.CellPosition.Row, "単位", m, Aft) Then
                            Bef = m
                            Aft = m
                            GcSS_Hiroshima00.Cells(e.CellPosition.Row, e.CellPosition.Column).Background = Brushes.LightPink
                        Else
                            GcSS_Hiroshima00.Cells(e.CellPosition.Row, e.CellPosition.Column).Background = Nothing
                            If Bef <> Aft Then
                                GcSS_Hiroshima00.Cells(e.CellPosition.Row, e.CellPosition.Column).Text = Aft
                            End If
                        End If
                        _intHiroshimaEditF = 1
                        Exit Sub
                    End If
                End If

                ' Only column-0 cells that hold a checkbox are handled. Other column-0 edits do
                ' nothing further.
                If e.CellPosition.Column = 0 Then
                    If TypeOf GcSS_Hiroshima00.Cells(e.CellPosition.Row, e.CellPosition.Column).CellType Is CheckBoxCellType Then
                        ' The flag is raised during HiroshimaUtiwakeMeisaiSyuturyokuCheckUpdate
                        ' and lowered afterwards. An edit-ended event that fires while it is
                        ' raised is ignored, so the update cannot run inside itself.
                        If _InputMeisaiOutputCkeckbox = False Then
                            _InputMeisaiOutputCkeckbox = True
                            Dim nextRow As Integer = e.CellPosition.Row + 1
                            ' Item is called without a ContainsKey test, so this assumes the
                            ' checkbox row is a key in 設計書明細SS行Data.
                            Dim meisaiLineNo As Integer = _HirosimaUtiwakeData.設計書明細SS行Data.Item(e.CellPosition.Row)
                            Dim nextmeisaiLineNo As Integer = _HirosimaUtiwakeData.設計書明細SS行Data.Item(e.CellPosition.Row)
                            If Not _HirosimaUtiwakeData.設計書明細Data Is Nothing Then
                                If _HirosimaUtiwakeData.設計書明細Data.ContainsKey(meisaiLineNo) Then
                                    Dim meisaiRow = _HirosimaUtiwakeData.設計書明細Data.Item(meisaiLineNo)
                                End If
                            End If
                            ' Only a value equal to False passes False. Any other value is passed
                            ' on as checked.
                            If GcSS_Hiroshima00.Cells(e.CellPosition.Row, 0).Value = False Then
                                HiroshimaUtiwakeMeisaiSyuturyokuCheckUpdate(e.CellPosition.Row, False)
                            Else
                                HiroshimaUtiwakeMeisaiSyuturyokuCheckUpdate(e.CellPosition.Row, True)
                            End If
                            _intHiroshimaEditF = 1
                            _InputMeisaiOutputCkeckbox = False
                            Exit Sub
                        End If
                    End If
                End If
            ' All other form types use a fixed layout. The name is in row 6, the main contractor's
            ' figures are in column 11, quantity is in column 10, unit is in column 9, and details
            ' start below row 11 + offset.
            Case Else

                If e.CellPosition.Column >= WM_PAINT AndAlso e.CellPosition.Column <= 24 Then
                    ' Cases are tried in order: row 6 first, then the detail rows, then rows 7 to
                    ' 9. With an offset of 8 the detail limit is row 19, so rows 7 to 9 reach
                    ' their own case.
                    Select Case e.CellPosition.Row
                        Case 6 '工事名の行
                            ' The typed name is copied to row 11 + offset in the same column and
                            ' to GcSS_Hiroshima01. For example, column 15 goes to _intCol労務入力開始列 +
                            ' 2. A blank entry clears both targets instead of leaving stale text.
                            Dim m As String = GcSS_Hiroshima00.Cells(e.CellPosition.Row, e.CellPosition.Column).Text
                            If Not String.IsNullOrWhiteSpace(m) Then
                                GcSS_Hiroshima00.Cells(11 + 開始行オフセット, e.CellPosition.Column).Text = m
                                Dim clmIdx As Integer = e.CellPosition.Column - 14
                                GcSS_Hiroshima01.Cells(4, _intCol労務入力開始列 + clmIdx * 2).Text = m
                            Else
                                GcSS_Hiroshima00.Cells(11 + 開始行オフセット, e.CellPosition.Column).Text = ""
                                Dim clmIdx As Integer = e.CellPosition.Column - 14
                                GcSS_Hiroshima01.Cells(4, _intCol労務入力開始列 + clmIdx * 2).Text = ""
                            End If
                            ' When the name was picked from a combo box, the matching company
                            ' record is looked up by that text, even when the text is blank. If a
                            ' record is found and the summary is not the simplified one, its
                            ' 建設業許可番号 goes into the row below.
                            If TypeOf GcSS_Hiroshima00.Cells(e.CellPosition.Row, e.CellPosition.Column).CellType Is ComboBoxCellType Then
                                Dim m1 As Row_下請負人情報 = _HirosimaUtiwakeData.Get下請負人会社情報(m)
                                If m1 IsNot Nothing Then
                                    If Not _HirosimaUtiwakeData.内訳鑑出力項目簡略 Then
                                        GcSS_Hiroshima00.Cells(e.CellPosition.Row + 1, e.CellPosition.Column).Value = m1.建設業許可番号
                                    End If
                                End If
                            End If
                            _intHiroshimaEditF = 1
                            Exit Sub
                        ' Same recalculation and sign check as the detail branch of the first
                        ' layout. The rows start below 11 + offset here, not 14 + offset.
                        Case Is > 11 + 開始行オフセット '経費明細自動計算
                            Dim Val0 As Decimal = GcSS_Hiroshima00.Cells(e.CellPosition.Row, e.CellPosition.Column).Value
                            If Not _HirosimaUtiwakeData Is Nothing Then
                                If Not _HirosimaUtiwakeData.設計書明細SS行Data Is Nothing Then
                                    If _HirosimaUtiwakeData.設計書明細SS行Data.ContainsKey(e.CellPosition.Row) Then
                                        Dim meisaiLineNo = _HirosimaUtiwakeData.設計書明細SS行Data.Item(e.CellPosition.Row)
                                        If Not _HirosimaUtiwakeData.設計書明細Data Is Nothing Then
                                            If _HirosimaUtiwakeData.設計書明細Data.ContainsKey(meisaiLineNo) Then
                                                Dim m As Row_Sekisan_meisai = _HirosimaUtiwakeData.設計書明細Data.Item(meisaiLineNo)
                                                Select Case m.明細種別
                                                    Case "経費明細"
                                                        If _HirosimaUtiwakeData.帳票種類 = 広島県内訳書種類.土木災害簡略版 Then
                                                            _HirosimaUtiwakeData.Hiroshima_Meisai_KeihiCal_土木災害簡略版(Me.GcSS_Hiroshima00, e.CellPosition.Column, m.親ID, m.設計番号, _HirosimaUtiwakeData)
                                                        Else
                                                            _HirosimaUtiwakeData.Hiroshima_Meisai_KeihiCal(Me.GcSS_Hiroshima00, e.CellPosition.Column, m.親ID, m.設計番号, _HirosimaUtiwakeData)
                                                            _HirosimaUtiwakeData.Hiroshima_Meisai_KeihiGassanCal(Me.GcSS_Hiroshima00, e.CellPosition.Column, _HirosimaUtiwakeData)
                                                        End If
                                                    Case "経費積上"
                                                        _HirosimaUtiwakeData.Hiroshima_Meisai_TumiageCal(Me.GcSS_Hiroshima00, e.CellPosition.Column, m.親ID, _HirosimaUtiwakeData)
                                                    Case "直工積上"
                                                        _HirosimaUtiwakeData.Hiroshima_Meisai_TumiageCal(Me.GcSS_Hiroshima00, e.CellPosition.Column, m.親ID, _HirosimaUtiwakeData)
                                                End Select
                                                Dim cntCol = 14
                                                Dim kMei As String = m.名称
                                                Dim kingaku As Double
                                                If Double.TryParse(GcSS_Hiroshima00.Cells(e.CellPosition.Row, cntCol).Text, kingaku) = False Then kingaku = 0

                                                Dim kinGakuType = TryCast(GcSS_Hiroshima00.Cells(e.CellPosition.Row, cntCol).CellType, NumberCellType)
                                                Dim val = GcSS_Hiroshima00.Cells(e.CellPosition.Row, 11).Text
                                                If Double.TryParse(val, Val0) = False Then Val0 = 0
                                                If Val0 < 0 Then
                                                    If kingaku > 0 Then
                                                        System.Windows.MessageBox.Show(kMei & "の元請負人の金額がプラスになります。ご確認してください。", "確認")
                                                        GcSS_Hiroshima00.Cells(e.CellPosition.Row, cntCol).Foreground = Brushes.Blue
                                                    Else
                                                        GcSS_Hiroshima00.Cells(e.CellPosition.Row, cntCol).Foreground = Nothing
                                                        kinGakuType.NegativeForeground = Brushes.Black
                                                    End If
                                                Else
                                                    If kingaku < 0 Then
                                                        System.Windows.MessageBox.Show(kMei & "の元請負人の金額がマイナスになります。ご確認してください。", "確認")
                                                        GcSS_Hiroshima00.Cells(e.CellPosition.Row, cntCol).Foreground = Brushes.Red
                                                    Else
                                                        kinGakuType.NegativeForeground = Brushes.Black
                                                        GcSS_Hiroshima00.Cells(e.CellPosition.Row, cntCol).Foreground = Nothing
                                                    End If
                                                End If

                                                CheckHiroshimaUtiwakeRoumu(e.CellPosition.Column)
                                                CheckHiroshimaUtiwakeRoumu(cntCol)

                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            _intHiroshimaEditF = 1
                            Exit Sub
                        ' Rows 7 to 9 in these columns need no calculation. The edit is only
                        ' marked.
                        Case 7 To 9
                            '元請負人25日現在高、工種、規格、単位、単価、数量、級、単位
                            _intHiroshimaEditF = 1
                            Exit Sub
                    End Select

                End If
                ' Column 11 of row 6 feeds the first column's targets: row 11 + offset in column
                ' 14, and the first input column of GcSS_Hiroshima01. A blank entry is not copied,
                ' yet the edit flag is still set.
                If e.CellPosition.Row = 6 Then '工事名の行
                    If e.CellPosition.Column = 11 Then
                        Dim m As String = GcSS_Hiroshima00.Cells(e.CellPosition.Row, e.CellPosition.Column).Text
                        If Not String.IsNullOrWhiteSpace(m) Then
                            GcSS_Hiroshima00.Cells(11 + 開始行オフセット, 14).Text = m
                            GcSS_Hiroshima01.Cells(4, _intCol労務入力開始列).Text = m
                        End If
                        _intHiroshimaEditF = 1
                        Exit Sub
                    End If
                End If
                If Not _HirosimaUtiwakeData.内訳鑑出力項目簡略 Then
                    ' Stores the main contractor's 建設業許可番号 in the data object when it is not
                    ' blank. Unlike the other branches, it returns without setting
                    ' _intHiroshimaEditF.
                    If e.CellPosition.Row = 7 Then
                        If e.CellPosition.Column = 11 Then
                            Dim m As String = GcSS_Hiroshima00.Cells(e.CellPosition.Row, e.CellPosition.Column).Text
                            If Not String.IsNullOrWhiteSpace(m) Then
                                _HirosimaUtiwakeData.元請負人建設業許可番号 = m
                            End If
                            Exit Sub
                        End If
                    End If
                End If
                ' Quantity edits in column 10 take the same Update数量単位編集 path as in the first
                ' layout, with the row limit shifted by the offset.
                If e.CellPosition.Column = 10 Then
                    If e.CellPosition.Row > 11 + 開始行オフセット Then '数量の部分
                        Dim m As String = GcSS_Hiroshima00.Cells(e.CellPosition.Row, e.CellPosition.Column).Text
                        Dim Bef As String = m
                        Dim Aft As String = Nothing
                        If _HirosimaUtiwakeData.Update数量単位編集(e.CellPosition.Row, "数量", m, Aft) Then
                            Bef = m
                            Aft = m
                            GcSS_Hiroshima00.Cells(e.CellPosition.Row, e.CellPosition.Column).Background = Brushes.LightPink
                        Else
                            GcSS_Hiroshima00.Cells(e.CellPosition.Row, e.CellPosition.Column).Background = Nothing
                            If Bef <> Aft Then
                                GcSS_Hiroshima00.Cells(e.CellPosition.Row, e.CellPosition.Column).Text = Aft
                            End If
                        End If
                        _intHiroshimaEditF = 1
                        Exit Sub
                    End If
                End If
                ' Unit edits in column 9 follow the same rule, tagged as "単位".
                If e.CellPosition.Column = 9 Then
                    If e.CellPosition.Row > 11 + 開始行オフセット Then '単位の部分
                        Dim m As String = GcSS_Hiroshima00.Cells(e.CellPosition.Row, e.CellPosition.Column).Text
                        Dim Bef As String = m
                        Dim Aft As String = Nothing
                        If _HirosimaUtiwakeData.Update数量単位編集(e.CellPosition.Row, "単位", m, Aft) Then
                            Bef = m
                            Aft = m
                            GcSS_Hiroshima00.Cells(e.CellPosition.Row, e.CellPosition.Column).Background = Brushes.LightPink
                        Else
                            GcSS_Hiroshima00.Cells(e.CellPosition.Row, e.CellPosition.Column).Background = Nothing
                            If Bef <> Aft Then
                                GcSS_Hiroshima00.Cells(e.CellPosition.Row, e.CellPosition.Column).Text = Aft
                            End If
                        End If
                        _intHiroshimaEditF = 1
                        Exit Sub
                    End If
                End If

                If Not _HirosimaUtiwakeData.内訳鑑出力項目簡略 Then
                    ' Row 7 in column 11 has already returned above under the same condition, so
                    ' only rows 8 and 9 reach this check.
                    If e.CellPosition.Row >= 7 AndAlso e.CellPosition.Row <= 9 Then
                        If e.CellPosition.Column = 11 Then
                            _intHiroshimaEditF = 1
                            Exit Sub
                        End If
                    End If
                End If

                ' Same checkbox handling as in the first layout. There is no Exit Sub, because
                ' nothing follows it in the method.
                If e.CellPosition.Column = 0 Then
                    If TypeOf GcSS_Hiroshima00.Cells(e.CellPosition.Row, e.CellPosition.Column).CellType Is CheckBoxCellType Then
                        If _InputMeisaiOutputCkeckbox = False Then
                            _InputMeisaiOutputCkeckbox = True
                            Dim nextRow As Integer = e.CellPosition.Row + 1
                            Dim meisaiLineNo As Integer = _HirosimaUtiwakeData.設計書明細SS行Data.Item(e.CellPosition.Row)
                            Dim nextmeisaiLineNo As Integer = _HirosimaUtiwakeData.設計書明細SS行Data.Item(e.CellPosition.Row)
                            If Not _HirosimaUtiwakeData.設計書明細Data Is Nothing Then
                                If _HirosimaUtiwakeData.設計書明細Data.ContainsKey(meisaiLineNo) Then
                                    Dim meisaiRow = _HirosimaUtiwakeData.設計書明細Data.Item(meisaiLineNo)
                                End If
                            End If
                            If GcSS_Hiroshima00.Cells(e.CellPosition.Row, 0).Value = False Then
                                HiroshimaUtiwakeMeisaiSyuturyokuCheckUpdate(e.CellPosition.Row, False)
                            Else
                                HiroshimaUtiwakeMeisaiSyuturyokuCheckUpdate(e.CellPosition.Row, True)
                            End If
                            _intHiroshimaEditF = 1
                            _InputMeisaiOutputCkeckbox = False
                        End If
                    End If
                End If
        End Select


    End Sub

#End Region


End Class
