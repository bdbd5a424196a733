' Handles events and output for the Hiroshima sheets of the print window. Delete in the main grid
' turns blank numeric cells into 0. Changing tabs chooses which of three zoom-slider groups is
' visible. Company name, address and works values are written into the cover-sheet grid, or a
' second template grid, at template coordinates. Edits on the cover sheet flow back to the
' settings grid's "項目値" column, the view model and the main grid, and set _intHiroshimaHyoshiEditF
' to 1. _HirosimaUtiwakeData.出力会社名代表者名 is shared state: it is stored by the first company-name
' output and then reused in place of freshly composed text.
Imports System.Runtime.InteropServices
Imports GrapeCity.Windows
Imports GrapeCity.Windows.SpreadGrid
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media
Imports H2.Innsatu.H2_NaiwakeInsatu_Main

Partial Public Class H2_Insatu
    Inherits Window
#Region "広島県内訳書"
    ''' <summary>
    ''' Uses the grid's active row rather than the row under the sender, so it depends on the click
    ''' having already made that row active, as the PreviewMouseLeftButtonDown handler below does
    ''' for column-0 checkbox cells.
    ''' </summary>
    Private Sub GcSS_Hiroshima00_MeisaiOutPut_CheckBox_Unchecked(sender As Object, e As RoutedEventArgs)
        Dim Row As Integer = GcSS_Hiroshima00.ActiveRowIndex
        Dim intActiveColumnIdx As Integer = GcSS_Hiroshima00.ActiveColumnIndex
        HiroshimaUtiwakeMeisaiSyuturyokuCheckUpdate(Row, False)
    End Sub
    ''' <summary>
    ''' Reacts only to a real Delete key; keys that the IME has processed carry a non-None
    ''' ImeProcessedKey and are ignored.
    ''' </summary>
    Private Sub GcSS_Hiroshima00_PreviewKeyUp(sender As Object, e As KeyEventArgs) Handles GcSS_Hiroshima00.PreviewKeyUp
        If e.Key = Key.Delete And e.ImeProcessedKey = Key.None Then
            ' 広島
            If 13 <= GcSS_Hiroshima00.ActiveCellPosition.Column And GcSS_Hiroshima00.ActiveCellPosition.Column < 23 Then
                ' Detail rows are those after row index 11 and before the last row. With RowCount
                ' 30, that is indexes 12 to 28 in columns 13 to 22.
                If 11 < GcSS_Hiroshima00.ActiveCellPosition.Row And GcSS_Hiroshima00.ActiveCellPosition.Row < GcSS_Hiroshima00.RowCount - 1 Then
                    ' Locked cells and cells that still show text are left alone; only a cleared,
                    ' editable cell is changed.
                    If (GcSS_Hiroshima00.ActiveCell.Locked = True) Then
                    ElseIf String.IsNullOrWhiteSpace(GcSS_Hiroshima00.ActiveCell.Text) = False Then
                    Else
                        ' Writing 0 inside a begin/commit pair makes a deleted amount become zero
                        ' rather than empty, and pushes it through the normal commit path.
                        GcSS_Hiroshima00.BeginEdit()
                        GcSS_Hiroshima00.ActiveCell.Value = 0
                        GcSS_Hiroshima00.CommitCellEdit(True)
                    End If
                ElseIf GcSS_Hiroshima00.ActiveCellPosition.Row = 6 Then
                    If (GcSS_Hiroshima00.ActiveCell.Locked = True) Then
                    ElseIf String.IsNullOrWhiteSpace(GcSS_Hiroshima00.ActiveCell.Text) = False Then
                    Else
                        GcSS_Hiroshima00.BeginEdit()
                        GcSS_Hiroshima00.CommitCellEdit(True)
                    End If
                End If

            End If
            ' Columns 9 and 10 of detail rows get the same commit of an emptied cell, but no 0 is
            ' written.
            If GcSS_Hiroshima00.ActiveCellPosition.Column = 10 OrElse GcSS_Hiroshima00.ActiveCellPosition.Column = 9 Then
                If 11 < GcSS_Hiroshima00.ActiveCellPosition.Row And GcSS_Hiroshima00.ActiveCellPosition.Row < GcSS_Hiroshima00.RowCount - 1 Then
                    If (GcSS_Hiroshima00.ActiveCell.Locked = True) Then
                    ElseIf String.IsNullOrWhiteSpace(GcSS_Hiroshima00.ActiveCell.Text) = True Then
                        GcSS_Hiroshima00.BeginEdit()
                        GcSS_Hiroshima00.CommitCellEdit(True)
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' The header text selects exactly one visible slider group: cover headers show the _Hyoshi
    ''' group, pledge headers the _Seiyaku group, and any other tab the plain group.
    ''' </summary>
    Private Sub TabControl_Hiroshima_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles TabControl_Hiroshima.SelectionChanged
        Dim Ti = TryCast(TabControl_Hiroshima.SelectedItem, TabItem)
        If Ti IsNot Nothing Then
            Dim visibleSetting1 As Visibility
            Dim visibleSetting2 As Visibility
            Dim visibleSetting3 As Visibility

            Select Case Ti.Header
                Case "様式１（表紙）", "表紙"
                    visibleSetting1 = Visibility.Collapsed
                    visibleSetting2 = Visibility.Visible
                    visibleSetting3 = Visibility.Collapsed
                Case "様式４（誓約書）", "誓約書"
                    visibleSetting1 = Visibility.Collapsed
                    visibleSetting2 = Visibility.Collapsed
                    visibleSetting3 = Visibility.Visible
                Case Else
                    visibleSetting1 = Visibility.Visible
                    visibleSetting2 = Visibility.Collapsed
                    visibleSetting3 = Visibility.Collapsed
            End Select

            ' スライダー関連の要素に対して設定を適用
            If ScaleSlider_Hiroshima IsNot Nothing Then
                ScaleSlider_Hiroshima.Visibility = visibleSetting1
                Button_ScaleSlider_Minus_Hiroshima.Visibility = visibleSetting1
                Button_ScaleSlider_Plus_Hiroshima.Visibility = visibleSetting1
                TextBox_Slider_Hiroshima.Visibility = visibleSetting1
            End If
            If ScaleSlider_Hiroshima_Hyoshi IsNot Nothing Then
                ScaleSlider_Hiroshima_Hyoshi.Visibility = visibleSetting2
                Button_ScaleSlider_Minus_Hiroshima_Hyoshi.Visibility = visibleSetting2
                Button_ScaleSlider_Plus_Hiroshima_Hyoshi.Visibility = visibleSetting2
                TextBox_Slider_Hiroshima_Hyoshi.Visibility = visibleSetting2
            End If
            If ScaleSlider_Hiroshima_Seiyaku IsNot Nothing Then
                ScaleSlider_Hiroshima_Seiyaku.Visibility = visibleSetting3
                Button_ScaleSlider_Minus_Hiroshima_Seiyaku.Visibility = visibleSetting3
                Button_ScaleSlider_Plus_Hiroshima_Seiyaku.Visibility = visibleSetting3
                TextBox_Slider_Hiroshima_Seiyaku.Visibility = visibleSetting3
            End If
        End If
    End Sub

    ''' <summary>
    ''' 表紙の内訳書の指定の座標に出力
    ''' </summary>
    ''' <param name="bln氏名出力"></param>
    ''' <param name="dic定数"></param>
    Private Sub GcSS_Hiroshima_Hyoshi_社名出力(bln氏名出力 As Boolean, dic定数 As Dictionary(Of String, Object), recTemplate As TemplateProperty)
        Try
            '出力会社名の座標を取得する
            Dim 出力座標 = _HirosimaUtiwakeData.Get表紙出力項目座標(recTemplate)
            ' Without coordinates from the template, or without a "出力会社名" entry, the method
            ' returns quietly and writes nothing.
            If 出力座標 Is Nothing Then Exit Sub
            If 出力座標.ContainsKey("出力会社名") = False Then Exit Sub


            Dim X座標 As Integer
            Dim Y座標 As Integer
            X座標 = CInt(出力座標("出力会社名").X)
            Y座標 = CInt(出力座標("出力会社名").Y)

            ' Template coordinates are 1-based, with X as the column and Y as the row. X=3, Y=5
            ' maps to cell (row 4, column 2). Out-of-range values throw, and the Catch below only
            ' logs a warning.
            If X座標 < 1 OrElse X座標 > GcSS_Hiroshima_Hyoshi.ColumnCount Then
                Throw New ArgumentException("会社名の座標が出力範囲外です。")
            End If
            If Y座標 < 1 OrElse Y座標 > GcSS_Hiroshima_Hyoshi.RowCount Then
                Throw New ArgumentException("会社名の座標が出力範囲外です。")
            End If
            Dim 出力会社名 As String
            Dim 出力氏名 As String
            Dim 出力会社及氏名 As String

            If dic定数.ContainsKey("出力会社名") AndAlso
      String.IsNullOrWhiteSpace(dic定数("出力会社名")) = False Then
                出力会社名 = dic定数("出力会社名")
            Else
                出力会社名 = ""
            End If
            ' 出力氏名
            出力氏名 = ""
            ' A non-blank name is appended only when bln氏名出力 is True, with two spaces between.
            ' Company "A" and name "B" give "A  B". Otherwise the company name stands alone.
            If dic定数.ContainsKey("出力氏名") AndAlso
      String.IsNullOrWhiteSpace(dic定数("出力氏名")) = False Then
                If bln氏名出力 = True Then
                    出力氏名 = dic定数("出力氏名")
                    出力会社及氏名 = 出力会社名 & "  " & 出力氏名
                Else
                    出力会社及氏名 = 出力会社名
                End If
            Else
                出力会社及氏名 = 出力会社名
            End If
            ' Once 出力会社名代表者名 holds text it wins over the composed value. Later changes to dic定数 or
            ' bln氏名出力 therefore do not reach the cell while it stays set. The first call stores
            ' the composed text there.
            If _HirosimaUtiwakeData IsNot Nothing AndAlso Not String.IsNullOrEmpty(_HirosimaUtiwakeData.出力会社名代表者名) Then
                出力会社及氏名 = _HirosimaUtiwakeData.出力会社名代表者名
            Else
                _HirosimaUtiwakeData.出力会社名代表者名 = 出力会社及氏名
            End If
            ' A blank cell compares as an empty string. The trimmed value is written only when it
            ' differs from what the cell already shows.
            Dim s表示 As String = CStr(GcSS_Hiroshima_Hyoshi.Cells(Y座標 - 1, X座標 - 1).Value)
            If String.IsNullOrWhiteSpace(s表示) Then
                s表示 = ""
            End If
            '値が異なる場合のみ更新する
            If s表示 <> 出力会社及氏名.Trim Then
                GcSS_Hiroshima_Hyoshi.Cells(Y座標 - 1, X座標 - 1).Value = 出力会社及氏名.Trim
            End If

        Catch ex As Exception
            myFilelog.Append("[GcSS_Hiroshima_Hyoshi_社名出力] " & ex.Message, EventLogEntryType.Warning, 1)
        End Try

    End Sub
    ''' <summary>
    ''' Builds a 1-based "column:row" key from the edited cell; column index 2 and row index 4 give
    ''' "3:5". It matches a settings row whose "座標" equals the key or starts with key followed by a
    ''' comma, and only the first match is processed.
    ''' </summary>
    Private Sub GcSS_Hiroshima_Hyoshi_CellEditEnded(sender As Object, e As SpreadCellEditEndedEventArgs) Handles GcSS_Hiroshima_Hyoshi.CellEditEnded
        Try
            Dim s表示 As String = GcSS_Hiroshima_Hyoshi.Item(e.CellPosition).Value
            Dim s座標 As String = String.Format("{0}:{1}", e.CellPosition.Column + 1, e.CellPosition.Row + 1)
            '表紙入力項目モジュラスの項目名、項目値を取得
            Dim s項目名 As String
            For n項目 As Integer = 0 To _H2_InsatuSttei_UC1_Hiroshima.GcSSNiniKomoku.RowCount - 1
                If _H2_InsatuSttei_UC1_Hiroshima.GcSSNiniKomoku(n項目, "座標").Value <> "" Then
                    If CStr(_H2_InsatuSttei_UC1_Hiroshima.GcSSNiniKomoku(n項目, "座標").Text) = s座標 _
                OrElse _H2_InsatuSttei_UC1_Hiroshima.GcSSNiniKomoku(n項目, "座標").Text.StartsWith(s座標 & ",") Then
                        s項目名 = _H2_InsatuSttei_UC1_Hiroshima.GcSSNiniKomoku(n項目, "項目名").Value
                        ' For the three listed form types, the edit goes into the settings grid's
                        ' value and the view model's image data. For the five named items it also
                        ' goes into the main grid. Other form types treat the company name
                        ' separately.
                        Select Case _HirosimaUtiwakeData.帳票種類
                            Case 広島県内訳書種類.内訳書, 広島県内訳書種類.見積内訳書, 広島県内訳書種類.R01内訳書
                                If _H2_InsatuSttei_UC1_Hiroshima.GcSSNiniKomoku(n項目, "項目値").Value <> s表示 Then
                                    _H2_InsatuSttei_UC1_Hiroshima.GcSSNiniKomoku(n項目, "項目値").Value = s表示
                                    _H2_Insatu_ViewModel1.Image01_Setdata(s表示, s項目名, _dic設定値)
                                    Select Case s項目名
                                        Case "出力会社名", "工事名1", "工事場所1", "出力氏名", "出力住所"
                                            GcSS_Hiroshima00_KomokuValueKoshin(s項目名, s表示)
                                        Case ""
                                        Case Else
                                    End Select
                                    ' The edit flag is raised only when the stored value actually
                                    ' changed.
                                    _intHiroshimaHyoshiEditF = 1
                                End If
                                Exit For
                            Case Else
                                ' For other form types, the company name is kept only in 出力会社名代表者名
                                ' and not in the settings grid. It is then copied to the pledge
                                ' grid through template index 1, whether or not the value changed.
                                If s項目名 = "出力会社名" Then
                                    If (_HirosimaUtiwakeData.出力会社名代表者名 <> s表示) Then
                                        _HirosimaUtiwakeData.出力会社名代表者名 = s表示
                                        _intHiroshimaHyoshiEditF = 1
                                    End If

                                    '様式1の入替
                                    If _lstTemplateProperty IsNot Nothing AndAlso _lstTemplateProperty.Count > 1 Then
                                        GcSS_Hiroshima_Sonota_出力(s項目名, _dic定数, _lstTemplateProperty(1), GcSS_Hiroshima_Seiyaku)
                                    End If
                                Else
                                    If _H2_InsatuSttei_UC1_Hiroshima.GcSSNiniKomoku(n項目, "項目値").Value <> s表示 Then
                                        _H2_InsatuSttei_UC1_Hiroshima.GcSSNiniKomoku(n項目, "項目値").Value = s表示
                                        _H2_Insatu_ViewModel1.Image01_Setdata(s表示, s項目名, _dic設定値)
                                        Select Case s項目名
                                            Case "出力会社名", "工事名1", "工事場所1"
                                                GcSS_Hiroshima00_KomokuValueKoshin(s項目名, s表示)
                                                If _lstTemplateProperty IsNot Nothing AndAlso _lstTemplateProperty.Count > 1 Then
                                                    ' Changed company, works name and works place values
                                                    ' are also re-output to the pledge grid, when a
                                                    ' second template exists.
                                                    GcSS_Hiroshima_Sonota_出力(s項目名, _dic定数, _lstTemplateProperty(1), GcSS_Hiroshima_Seiyaku)
                                                End If
                                            Case ""
                                            Case Else
                                        End Select
                                        _intHiroshimaHyoshiEditF = 1
                                    End If
                                End If

                                Exit For
                        End Select
                    End If
                End If
            Next

        Catch ex As Exception
            myFilelog.Append("[GcSS_Hiroshima_Hyoshi_CellEditEnded] " & ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Adds or clears an input-prompt watermark on each cover-sheet field placed by the template.
    ''' For example, key "出力住所" gives the prompt "住所を入力してください。". Unlike the company-name output,
    ''' coordinates out of range are skipped rather than thrown.
    ''' </summary>
    Private Sub HirosimaUtiwake_表紙入力項目WaterMarkSet(bln氏名出力 As Boolean, recTemplate As TemplateProperty, WatermarkVisible As Boolean)
        Dim 出力座標 = _HirosimaUtiwakeData.Get表紙出力項目座標(recTemplate)

        For Each Item In 出力座標
            Dim X座標 As Integer = CInt(Item.Value.X)
            Dim Y座標 As Integer = CInt(Item.Value.Y)
            If X座標 < 1 OrElse X座標 > GcSS_Hiroshima_Hyoshi.ColumnCount Then
                Continue For
            End If
            If Y座標 < 1 OrElse Y座標 > GcSS_Hiroshima_Hyoshi.RowCount Then
                Continue For
            End If
            Dim s項目名 As String
            Select Case Item.Key
                Case "出力会社名"
                    ' The company-name prompt includes the representative wording only when names
                    ' are output.
                    If bln氏名出力 = True Then
                        s項目名 = "商号又は名称(及び代表者名)"
                    Else
                        s項目名 = "商号又は名称"
                    End If
                Case "出力住所"
                    s項目名 = "住所"
                Case "出力氏名"
                    s項目名 = "出力氏名"
                Case "工事名1"
                    ' Works name and works place labels come from Get項目名表示値, so the prompt follows
                    ' the display name defined there.
                    s項目名 = _HirosimaUtiwakeData.Get項目名表示値("工事名")
                Case "工事場所1"
                    s項目名 = _HirosimaUtiwakeData.Get項目名表示値("工事場所")
                Case Else
                    s項目名 = Item.Key
            End Select
            'Cell書式設定で入力のガイドするを実装
            Dim cellType = GcSS_Hiroshima_Hyoshi.Cells(Y座標 - 1, X座標 - 1).CellType
            ' Only text cells support the watermark; cells of other types are left without a
            ' prompt.
            If TypeOf cellType Is TextCellType Then
                Dim cellTypeText = DirectCast(cellType, TextCellType)
                ' When watermarks are off, the text and brush are cleared. UpdateProperties then
                ' applies either change to the cell.
                If WatermarkVisible Then
                    cellTypeText.WatermarkNull = s項目名 & "を入力してください。"
                    cellTypeText.WatermarkNullForeground = Brushes.Gray
                Else
                    cellTypeText.WatermarkNull = ""
                    cellTypeText.WatermarkNullForeground = Nothing
                End If
                cellTypeText.UpdateProperties()
            End If
        Next
    End Sub
    ''' <summary>
    ''' 誓約書、様式１の情報出力
    ''' </summary>
    ''' <param name="出力項目名"></param>
    ''' <param name="dic定数"></param>
    Private Sub GcSS_Hiroshima_Sonota_出力(出力項目名 As String, dic定数 As Dictionary(Of String, Object), recTemplate As TemplateProperty, GcSS_Hiroshima_Sonota As GrapeCity.Windows.SpreadGrid.GcSpreadGrid)
        ' Writes one item into a given grid at coordinates from the given template. X and Y start
        ' at 0 and are set only when the template has the key.
        Dim X座標, Y座標 As Integer
        Dim s表示 As String
        Dim s項目名 As String = 出力項目名
        Try
            'ページの出力座標を取得する
            Dim 出力座標 = _HirosimaUtiwakeData.Get表紙出力項目座標(recTemplate)

            Select Case 出力項目名
                Case "出力会社名"
                    ' The company name always comes from the stored 出力会社名代表者名 and never from
                    ' dic定数. The method exits here, so the general path below does not run for it.
                    If _HirosimaUtiwakeData IsNot Nothing AndAlso Not String.IsNullOrEmpty(_HirosimaUtiwakeData.出力会社名代表者名) Then
                        s表示 = _HirosimaUtiwakeData.出力会社名代表者名
                        If 出力座標 IsNot Nothing AndAlso 出力座標.ContainsKey(s項目名) Then
                            X座標 = CInt(出力座標(s項目名).X)
                            Y座標 = CInt(出力座標(s項目名).Y)
                        End If
                        '座標に出力
                        If _HirosimaUtiwakeData IsNot Nothing AndAlso Not String.IsNullOrEmpty(_HirosimaUtiwakeData.出力会社名代表者名) Then
                            s表示 = _HirosimaUtiwakeData.出力会社名代表者名
                            If Not (GcSS_Hiroshima_Sonota.Cells(Y座標 - 1, X座標 - 1).Value = s表示) Then
                                GcSS_Hiroshima_Sonota.Cells(Y座標 - 1, X座標 - 1).Value = s表示
                            End If
                        End If

                    End If
                    Exit Sub
                ' Display names are mapped to template keys: "住所", "工事名" and "工事場所" become "出力住所",
                ' "工事名1" and "工事場所1". Names already in key form, such as "工事名1" from the
                ' cover-edit handler, pass through unchanged.
                Case "住所"
                    s項目名 = "出力住所"
                Case "工事名"
                    s項目名 = "工事名1"
                Case "工事場所"
                    s項目名 = "工事場所1"
            End Select
            ' When the template has no coordinates for the key, nothing is written.
            If 出力座標 IsNot Nothing AndAlso 出力座標.ContainsKey(s項目名) Then
                X座標 = CInt(出力座標(s項目名).X)
                Y座標 = CInt(出力座標(s項目名).Y)

            Else
                Return
            End If

            ' A missing or blank value in dic定数 leaves the cell as it is rather than clearing it.
            If dic定数.ContainsKey(s項目名) AndAlso
String.IsNullOrWhiteSpace(dic定数(s項目名)) = False Then
                s表示 = dic定数(s項目名)
                s表示 = s表示.Trim
                '座標に出力
                If Not (GcSS_Hiroshima_Sonota.Cells(Y座標 - 1, X座標 - 1).Value = s表示) Then
                    GcSS_Hiroshima_Sonota.Cells(Y座標 - 1, X座標 - 1).Value = s表示
                End If
            End If


        Catch ex As Exception
            myFilelog.Append("[GcSS_Hiroshima_Sonota_出力] " & ex.Message, EventLogEntryType.Warning, 1)
        End Try

    End Sub


#End Region

    ''' <summary>
    ''' Removes the always-on-top setting whenever the window gets focus.
    ''' </summary>
    Private Sub H2_Insatu_GotFocus(sender As Object, e As RoutedEventArgs)
        '独立ウィンドウから他に操作が移ると、onTopを解除して最背面へ
        Topmost = False
    End Sub

    ''' <summary>
    ''' Marking the request handled stops an enclosing scroll viewer from scrolling a tree item into
    ''' view.
    ''' </summary>
    Private Sub TreeViewItem_RequestBringIntoView(sender As Object, e As RequestBringIntoViewEventArgs)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Shows rows whose name contains the name filter and whose code contains the code filter. 明細種別
    ''' must also be a substring of "直工積上 経費積上" or contain "ルート". Because of the substring test,
    ''' "経費積上" passes, and so does an empty string.
    ''' </summary>
    Private Sub TextBox_絞込_TextChanged(sender As Object, e As TextChangedEventArgs)
        '変更行のモデルを更新する。

        If GcSS_00 IsNot Nothing AndAlso _lstZenhyoList IsNot Nothing Then
            If _lstZenhyoList.Where(Function(c) c.名称_規格.Contains(TextBox_絞込名称_規格.Text.Trim()) And
            c.コード.Contains(TextBox_絞込コード.Text.Trim()) And
            ("直工積上 経費積上".Contains(c.明細種別) Or c.明細種別.Contains("ルート"))) Is Nothing OrElse
            _lstZenhyoList.Where(Function(c) c.名称_規格.Contains(TextBox_絞込名称_規格.Text.Trim()) And
            c.コード.Contains(TextBox_絞込コード.Text.Trim()) And
            ("直工積上 経費積上".Contains(c.明細種別) Or c.明細種別.Contains("ルート"))).Count = 0 Then
                ' When nothing matches, an empty list is bound, so the grid clears.
                Dim lstZenhyoList_ItemsSource As New List(Of ZenhyoList)
                GcSS_00.ItemsSource = lstZenhyoList_ItemsSource
            Else
                ' The bound source is the deferred query itself, so it is evaluated again each
                ' time the grid enumerates it.
                GcSS_00.ItemsSource = _lstZenhyoList.Where(Function(c) c.名称_規格.Contains(TextBox_絞込名称_規格.Text.Trim()) And
            c.コード.Contains(TextBox_絞込コード.Text.Trim()) And
            ("直工積上 経費積上".Contains(c.明細種別) Or c.明細種別.Contains("ルート")))
            End If

        End If
    End Sub

    Private Sub CheckBox_絞込_Click(sender As Object, e As RoutedEventArgs)
        絞込()
    End Sub

    ''' <summary>
    ''' Each eligible record gets 出力 set from the checkbox when it matches the name and code
    ''' filters, and False otherwise. Records hidden by the filter are therefore unchecked.
    ''' </summary>
    Private Sub 絞込()
        For Each tmpRec In _lstZenhyoList.Where(Function(c) "直工積上 経費積上".Contains(c.明細種別) Or c.明細種別.Contains("ルート"))
            If tmpRec.名称_規格.Contains(TextBox_絞込名称_規格.Text.Trim()) And
           tmpRec.コード.Contains(TextBox_絞込コード.Text.Trim()) And
           ("直工積上 経費積上".Contains(tmpRec.明細種別) Or tmpRec.明細種別.Contains("ルート")) Then
                tmpRec.出力 = CheckBox_絞込.IsChecked
            Else
                tmpRec.出力 = False
            End If

            Dim 出力 As Boolean = tmpRec.出力
            ' The tree-order row ID is the first comma-separated field of レコードID; "12,3" gives 12.
            Dim DataRowID As Integer = CInt(Split(tmpRec.レコードID, ",")(0)) 'データレコードに属するcol=0=treeview順を取得

            'チェックボックス状態をモデルに反映
            Dim viewModel As New H2_Insatu_ViewModel
            ' A new view model is created for every record only to call Treeview_Check_Update on
            ' the shared _lstTreeView_Model.
            viewModel.Treeview_Check_Update(_lstTreeView_Model, DataRowID, 出力)
        Next

    End Sub

    ''' <summary>
    ''' Works together with the button-up handler. On press over a column-0 checkbox cell outside
    ''' the header and top-left areas, that row's checkbox becomes active and enters edit. On
    ''' release it is committed, so one click covers both steps.
    ''' </summary>
    Private Sub GcSS_Hiroshima00_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
        Dim spd As GcSpreadGrid = TryCast(e.Source, GcSpreadGrid)
        Dim hit As HitTestInfo = spd.HitTest(e.GetPosition(spd))
        If TypeOf hit Is CellHitTestInfo Then
            Dim cellHit As CellHitTestInfo = TryCast(hit, CellHitTestInfo)
            Select Case cellHit.Area
                Case SpreadArea.TopLeft, SpreadArea.ColumnHeader
                    ' do nothing
                Case Else
                    If cellHit.ColumnIndex = 0 Then
                        ' The cell type is read through SpreadElement so that only checkbox cells
                        ' start an edit; other column-0 cells behave normally.
                        If TypeOf DirectCast(spd.Cells(cellHit.RowIndex, cellHit.ColumnIndex), GrapeCity.Windows.SpreadGrid.Data.SpreadElement).CellType Is CheckBoxCellType Then
                            spd.ActiveCellPosition = New CellPosition(cellHit.RowIndex, 0)
                            spd.BeginEdit()
                        End If
                    End If
            End Select
        End If
    End Sub

    Private Sub GcSS_Hiroshima00_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        Dim spd As GcSpreadGrid = TryCast(e.Source, GcSpreadGrid)
        Dim hit As HitTestInfo = spd.HitTest(e.GetPosition(spd))
        If TypeOf hit Is CellHitTestInfo Then
            Dim cellHit As CellHitTestInfo = TryCast(hit, CellHitTestInfo)
            Select Case cellHit.Area
                Case SpreadArea.TopLeft, SpreadArea.ColumnHeader
                    ' do nothing
                Case Else
                    If cellHit.ColumnIndex = 0 Then
                        If TypeOf DirectCast(spd.Cells(cellHit.RowIndex, cellHit.ColumnIndex), GrapeCity.Windows.SpreadGrid.Data.SpreadElement).CellType Is CheckBoxCellType Then
                            ' The commit on release finishes the edit begun on press. The uncheck
                            ' handler above then reads the active row.
                            spd.CommitCellEdit(True)
                        End If
                    End If
            End Select
        End If
    End Sub
End Class
