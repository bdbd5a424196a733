' Code-behind for a WPF view that shows rounding (端数処理) settings in GrapeCity SpreadGrid grids
' beside a sample 明細 grid. On Loaded it subscribes to four view-model events, and then it formats
' the option grid once. Three handlers rebuild the cell types of bound rows (combo boxes, check
' boxes, number-and-button cells), keyed by the text in column 0 or by the sample row's kind.
' CurrentHasuSyoriMeisaiChanged highlights the cells in the sample grid that belong to the chosen
' setting target. It keeps the highlighted range in _activeCellRange_明細詳細 so that the next call
' can reset those backgrounds first. Dispose detaches the same four handlers before it clears
' DataContext.
Imports System.Windows
Imports System.Windows.Media

Partial Public Class Kihon_View_KeisanSettei_HasuuSyori_SuuryouTannkaKinngaku
    Implements IDisposable

    Private _activeCell_明細詳細 As GrapeCity.Windows.SpreadGrid.CellPosition
    ''' <summary>
    ''' Range last painted in GcSpreadGrid_MeisaiSyosai by CurrentHasuSyoriMeisaiChanged. It is
    ''' Nothing until the first highlight, and it is read at the start of the next call to reset
    ''' those cells' backgrounds.
    ''' </summary>
    Private _activeCellRange_明細詳細 As GrapeCity.Windows.SpreadGrid.CellRange
    Dim _端数処理設定セル区分 As String = ""
    Dim _端数処理設定Cellposition As GrapeCity.Windows.SpreadGrid.CellPosition
    ''' <summary>
    ''' Handlers are attached only if DataContext already holds a Kihon_ViewModel_KeisanSettei when
    ''' Loaded fires. The final call passes Nothing for both arguments, which works because that
    ''' handler reads DataContext and ignores its parameters.
    ''' </summary>
    Private Sub Kihon_View_KeisanSettei_HasuuSyori_SuuryouTannkaKinngaku_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        Dim VM As Kihon_ViewModel_KeisanSettei = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)
        If VM IsNot Nothing Then

            ' RemoveHandler of a delegate that is not attached does nothing, so each Remove/Add
            ' pair leaves exactly one subscription even when Loaded fires again after the view is
            ' re-added to the tree.
            RemoveHandler VM.CurrentHasuSyoriMeisaiChanged, AddressOf CurrentHasuSyoriMeisaiChanged
            AddHandler VM.CurrentHasuSyoriMeisaiChanged, AddressOf CurrentHasuSyoriMeisaiChanged

            RemoveHandler VM.Current端数処理詳細設定CollectionChanged, AddressOf Current端数処理詳細設定CollectionChanged
            AddHandler VM.Current端数処理詳細設定CollectionChanged, AddressOf Current端数処理詳細設定CollectionChanged

            RemoveHandler VM.端数処理設定OptionCollectionChanged, AddressOf 端数処理設定OptionCollectionChanged
            AddHandler VM.端数処理設定OptionCollectionChanged, AddressOf 端数処理設定OptionCollectionChanged

            RemoveHandler VM.Current端数処理明細サンプルCollectionChanged, AddressOf Current端数処理明細サンプルCollectionChanged
            AddHandler VM.Current端数処理明細サンプルCollectionChanged, AddressOf Current端数処理明細サンプルCollectionChanged
        End If

        端数処理設定OptionCollectionChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Unlike Loaded, this handler takes the view model from sender, so a raise with any other
    ''' sender changes nothing. It also waits until the sample grid has an ItemsSource.
    ''' </summary>
    Private Sub Current端数処理明細サンプルCollectionChanged(sender As Object, e As EventArgs)

        Dim VM As Kihon_ViewModel_KeisanSettei = TryCast(sender, Kihon_ViewModel_KeisanSettei)
        If VM IsNot Nothing Then
            If VM.Current明細サンプル IsNot Nothing Then
                If GcSpreadGrid_MeisaiSyosai.ItemsSource IsNot Nothing Then

                    Dim ROW As Row_CyokoMeisai = VM.Current明細サンプル
                    ' FindResource throws if the key is missing, so the IsNot Nothing checks below
                    ' only cover a resource of another type.
                    Dim NumberAndButtonCellType As GrapeCity.Windows.SpreadGrid.DataTemplateCellType = TryCast(Me.FindResource("NumberAndButtonCellType"), GrapeCity.Windows.SpreadGrid.DataTemplateCellType)
                    ' Example: 明細区分 "A" or "C" returns the 数量 column to its default cell type,
                    ' while "B" gives it the number-and-button cell.
                    Select Case ROW.明細区分
                        Case "A", "C"

                            If NumberAndButtonCellType IsNot Nothing Then
                                Me.明細明細数量.CellType = Nothing
                            End If
                        Case Else
                            If NumberAndButtonCellType IsNot Nothing Then
                                Me.明細明細数量.CellType = NumberAndButtonCellType
                            End If
                    End Select

                    For i = 0 To Me.GcSpreadGrid_MeisaiSyosai.RowCount - 1
                    Next

                    ' Column 2 is taken by position, so this depends on the header grid's column
                    ' order. A 明細区分名称 containing "内訳" gets the button cell there; any other name
                    ' resets it, even when the resource lookup failed.
                    If GcSpreadGrid_MeisaiSyosai_Header.ItemsSource IsNot Nothing Then
                        If ROW.明細区分名称.Contains("内訳") Then
                            If NumberAndButtonCellType IsNot Nothing Then
                                GcSpreadGrid_MeisaiSyosai_Header.Columns(2).CellType = NumberAndButtonCellType
                            End If
                        Else
                            GcSpreadGrid_MeisaiSyosai_Header.Columns(2).CellType = Nothing
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' For every bound row of the 個別詳細 grid, reads the item name from column 0 and puts a new cell
    ''' type in column 1. Unbound rows and names matching no case keep the cell type they had, and
    ''' each call replaces earlier instances.
    ''' </summary>
    Private Sub Current端数処理詳細設定CollectionChanged(sender As Object, e As EventArgs)

        Dim VM As Kihon_ViewModel_KeisanSettei = TryCast(sender, Kihon_ViewModel_KeisanSettei)
        If VM IsNot Nothing Then
            If VM.Current端数処理個別詳細設定Collection IsNot Nothing Then
                If GcSpreadGrid_端数処理設定_個別詳細.ItemsSource IsNot Nothing Then
                    For i = 0 To Me.GcSpreadGrid_端数処理設定_個別詳細.RowCount - 1
                        If GcSpreadGrid_端数処理設定_個別詳細.Rows(i).IsBound Then
                            Select Case GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 0).Value
                                Case "端数処理"

                                    Dim CellType As New GrapeCity.Windows.SpreadGrid.ComboBoxCellType



                                    ' FindResource walks up the element tree and throws if the
                                    ' template key is not found.
                                    Dim ComboItemTemplate As System.Windows.DataTemplate = Me.FindResource("端数処理ComboItemTemplate")


                                    ' The list depends on the view model's current item name, not
                                    ' on this row. "数量" gives 明細数量端数処理ItemsList, both spellings of
                                    ' 単位当たり金額 give 端数処理ItemsWith有効桁, and anything else gives
                                    ' 端数処理ItemsList. The PropertyChanged trigger writes a choice
                                    ' back as soon as it changes.
                                    Select Case VM.Current端数処理詳細設定項目名

                                        Case "数量"
                                            CellType.SelectedValuePath = "名称"
                                            CellType.ItemsSource = New 明細数量端数処理ItemsList
                                            CellType.ItemTemplate = ComboItemTemplate
                                            CellType.IsEditable = False
                                            CellType.UpdateSourceTrigger = GrapeCity.Windows.SpreadGrid.SpreadUpdateSourceTrigger.PropertyChanged
                                        Case "単位当たり金額", "単位当り金額"

                                            CellType.SelectedValuePath = "名称"
                                            CellType.ItemsSource = New 端数処理ItemsWith有効桁
                                            CellType.ItemTemplate = ComboItemTemplate
                                            CellType.IsEditable = False
                                            CellType.UpdateSourceTrigger = GrapeCity.Windows.SpreadGrid.SpreadUpdateSourceTrigger.PropertyChanged
                                        Case Else
                                            CellType.SelectedValuePath = "名称"
                                            CellType.ItemsSource = New 端数処理ItemsList
                                            CellType.ItemTemplate = ComboItemTemplate
                                            CellType.IsEditable = False
                                            CellType.UpdateSourceTrigger = GrapeCity.Windows.SpreadGrid.SpreadUpdateSourceTrigger.PropertyChanged
                                    End Select

                                    GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 1).CellType = CellType

                                ' The cell stores the item's ValueToString text while showing 名称,
                                ' so the bound value is not the displayed label.
                                Case "丸め桁"
                                    Dim CellType As New GrapeCity.Windows.SpreadGrid.ComboBoxCellType

                                    CellType.SelectedValuePath = "ValueToString"
                                    CellType.ContentPath = "名称"


                                    CellType.ItemsSource = New 金額端数処理桁数Items
                                    CellType.IsEditable = False
                                    Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 1).CellType = CellType


                                ' 有効桁 stores 名称, while 諸雑費有効桁 below stores ValueToString from the
                                ' same item list, so the two rows hold their values in different
                                ' forms.
                                Case "有効桁"
                                    Dim CellType As New GrapeCity.Windows.SpreadGrid.ComboBoxCellType

                                    CellType.SelectedValuePath = "名称"
                                    CellType.ContentPath = "名称"

                                    CellType.ItemsSource = New 端数処理有効桁数Items
                                    CellType.IsEditable = False
                                    Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 1).CellType = CellType

                                Case "諸雑費有効桁"
                                    Dim CellType As New GrapeCity.Windows.SpreadGrid.ComboBoxCellType

                                    CellType.ItemsSource = New 端数処理有効桁数Items
                                    CellType.SelectedValuePath = "ValueToString"
                                    CellType.ContentPath = "名称"

                                    CellType.IsEditable = False
                                    Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 1).CellType = CellType

                                Case "端数処理方法"

                                    Dim CellType As New GrapeCity.Windows.SpreadGrid.ComboBoxCellType

                                    CellType.ItemsSource = New 端数処理方法Items
                                    CellType.SelectedValuePath = "名称"
                                    CellType.ContentPath = "名称"


                                    CellType.IsEditable = False
                                    Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 1).CellType = CellType

                                ' Two-state check box: the cell is only ever checked or unchecked.
                                Case "端数処理強制"

                                    Dim CellType As New GrapeCity.Windows.SpreadGrid.CheckBoxCellType

                                    CellType.IsThreeState = False

                                    Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 1).CellType = CellType
                            End Select
                        End If
                    Next
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Picks the 分類１ of the row that matches e.項目名 and asks the view model to show that sample. It
    ''' then resets the previous highlight and paints either the header's 単位当たり金額 cell or a cell or
    ''' column of the detail grid. Names outside the four listed targets leave everything unchanged.
    ''' </summary>
    Private Sub CurrentHasuSyoriMeisaiChanged(sender As Object, e As CurrentHasuSyoriMeisaiChangedEventArgs)
        Dim FindRowIndex As Integer
        Dim TaisyouーMeisai分類１ As String = ""

        Select Case e.項目名
            ' An enum's ToString("F") yields the member name, so e.項目名 must equal the name text
            ' exactly, for example "明細_単価".
            Case 端数処理設定対象.明細_単価.ToString("F")
                '--------------------------------------------------

                If e.row_KeisanSettei_Meisai Is Nothing = False Then
                    TaisyouーMeisai分類１ = e.row_KeisanSettei_Meisai.分類１
                Else
                    Exit Sub
                End If

                '--------------------------------------------------
            Case 端数処理設定対象.明細_数量.ToString("F"), 端数処理設定対象.明細_金額.ToString("F"), 端数処理設定対象.表題_単位当り金額.ToString("F")

                If e.row_KeisanSettei_HasuSyori Is Nothing = False Then
                    TaisyouーMeisai分類１ = e.row_KeisanSettei_HasuSyori.分類１
                Else
                    Exit Sub
                End If

                '--------------------------------------------------
            Case Else
                Exit Sub

        End Select

        '---------------------------------------------------------

        Dim VM As Kihon_ViewModel_KeisanSettei = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)
        ' This call sits before the Try, so an exception thrown here is not shown by the
        ' MessageBox in the Catch below.
        VM.計算設定サンプル明細表示Change(TaisyouーMeisai分類１)
        'Me.GcSpreadGrid_Meisai_階層の選択変更によってサンプル明細表示にて更新される。　 
        '---------------------------------------------------------
        Try

            '明細詳細Grid初期化-------------------------------------------------
            FindRowIndex = 0

            ' Bounds are checked because the grid may have shrunk since the range was stored.
            ' Example: a stored range of rows 0–9 against a grid that now has 6 rows resets only
            ' rows 0–5.
            If Me._activeCellRange_明細詳細 Is Nothing Then
            Else

                For RowIndex = 0 To _activeCellRange_明細詳細.RowCount - 1
                    If GcSpreadGrid_MeisaiSyosai.RowCount - 1 < _activeCellRange_明細詳細.Row + RowIndex Then
                        Exit For
                    End If

                    For colIndex = 0 To _activeCellRange_明細詳細.ColumnCount - 1
                        If GcSpreadGrid_MeisaiSyosai.ColumnCount - 1 < _activeCellRange_明細詳細.Column + colIndex Then
                            Exit For
                        End If
                        GcSpreadGrid_MeisaiSyosai.Cells(_activeCellRange_明細詳細.Row + RowIndex, _activeCellRange_明細詳細.Column + colIndex).Background = Nothing
                    Next
                Next
            End If
            '-------------------------------------------------------------------
            If e.項目名 = 端数処理設定対象.表題_単位当り金額.ToString("F") Then

                ' Here FindRowIndex holds a column index. The detail-grid range field keeps the
                ' range just reset, so the next call only resets those cells again.
                FindRowIndex = Me.GcSpreadGrid_MeisaiSyosai_Header.Columns("単位当たり金額").Index
                If GcSpreadGrid_MeisaiSyosai_Header.RowCount > 0 Then
                    ' The active position is set first so that ActiveCell refers to cell (0,
                    ' 単位当たり金額), the same cell the next line addresses by column name.
                    Me.GcSpreadGrid_MeisaiSyosai_Header.ActiveCellPosition = New GrapeCity.Windows.SpreadGrid.CellPosition(0, FindRowIndex)
                    Me.GcSpreadGrid_MeisaiSyosai_Header.ActiveCell.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#2CFF4500"))
                    Me.GcSpreadGrid_MeisaiSyosai_Header.Cells(0, "単位当たり金額").Background = New SolidColorBrush(ColorConverter.ConvertFromString("#2CFF4500"))
                End If
            Else

                ' For detail-grid targets, the header highlight from an earlier 表題 selection is
                ' removed first.
                If GcSpreadGrid_MeisaiSyosai_Header.RowCount > 0 Then
                    Me.GcSpreadGrid_MeisaiSyosai_Header.Cells(0, "単位当たり金額").Background = Nothing
                End If

                ' Every "明細" is removed, so "明細_数量" becomes "_数量". The detail grid needs columns
                ' named "_数量", "_単価" and "_金額"; if the column is absent, nothing is highlighted
                ' and the field keeps its old range.
                Dim Str As String = e.項目名.Replace("明細", "")
                If GcSpreadGrid_MeisaiSyosai.Columns(Str) IsNot Nothing Then
                    FindRowIndex = GcSpreadGrid_MeisaiSyosai.Columns(Str).Index
                    'アクティブセル位置設定　
                    If e.項目名 = 端数処理設定対象.明細_数量.ToString("F") Then

                        '数量は分類２に対応する行にする
                        Dim TargetRowIndex As Integer = -1
                        ' If no row's 名称 equals 分類２, TargetRowIndex stays -1 and nothing new is
                        ' highlighted. Without a "名称" column every name is "", so only an empty
                        ' 分類２ matches. e.row_KeisanSettei_HasuSyori is not Nothing here, because
                        ' the 数量 case exits earlier when it is.
                        For RowIndex As Integer = 0 To Me.GcSpreadGrid_MeisaiSyosai.RowCount - 1
                            Dim 名称 As String
                            If Me.GcSpreadGrid_MeisaiSyosai.Columns("名称") Is Nothing Then
                                名称 = ""
                            Else
                                名称 = Me.GcSpreadGrid_MeisaiSyosai.Cells(RowIndex, "名称").Text
                            End If

                            If 名称 = e.row_KeisanSettei_HasuSyori.分類２ Then
                                TargetRowIndex = RowIndex
                                Exit For
                            End If
                        Next
                        ' Returning here leaves _activeCellRange_明細詳細 pointing at the range that
                        ' was already reset above.
                        If TargetRowIndex < 0 Then
                            Return
                        End If
                        '上記順番を変変えてはいけない。
                        _activeCellRange_明細詳細 = New GrapeCity.Windows.SpreadGrid.CellRange(TargetRowIndex, FindRowIndex, 1, 1)

                    Else
                        '単価　所要量は同欄合計とする
                        _activeCellRange_明細詳細 = New GrapeCity.Windows.SpreadGrid.CellRange(0, FindRowIndex, Me.GcSpreadGrid_MeisaiSyosai.RowCount, 1)
                    End If
                    Me.GcSpreadGrid_MeisaiSyosai.Select(_activeCellRange_明細詳細, CType(1, GrapeCity.Windows.SpreadGrid.SelectionType))       '初期化
                    '-------------------------------------------------------------------
                    '明細詳細Grid 新規アクティブセル強調-------------------------------------------------
                    Me.GcSpreadGrid_MeisaiSyosai.SelectionBackground = New SolidColorBrush(ColorConverter.ConvertFromString("#2CFF4500"))
                    ' No bounds checks are needed here because the range was just built from the
                    ' grid's current counts or from a row that was found.
                    For RowIndex = 0 To _activeCellRange_明細詳細.RowCount - 1
                        For colIndex = 0 To _activeCellRange_明細詳細.ColumnCount - 1
                            Me.GcSpreadGrid_MeisaiSyosai.Cells(_activeCellRange_明細詳細.Row + RowIndex, _activeCellRange_明細詳細.Column + colIndex).Background = New SolidColorBrush(ColorConverter.ConvertFromString("#2CFF4500"))
                        Next
                    Next

                    '-------------------------------------------------------------------
                End If
            End If
        Catch ex As Exception
            ' Any exception during reset or painting is shown and swallowed, so the highlight may
            ' be only partly applied.
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the view model from DataContext, so it can run from Loaded with Nothing arguments. It
    ''' formats only when the option grid has an ItemsSource, and only rows whose column-0 text
    ''' matches a case.
    ''' </summary>
    Private Sub 端数処理設定OptionCollectionChanged(sender As Object, e As EventArgs)
        Dim VM As Kihon_ViewModel_KeisanSettei = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)
        If Me.GcSpreadGrid_端数処理Option.ItemsSource IsNot Nothing Then

            ' The Resources indexer looks only in this control's own dictionary and returns
            ' Nothing for a missing key, so the check boxes may get no ContentTemplate.
            Dim DataTemplate As System.Windows.DataTemplate = TryCast(Me.Resources("WrappingTextTemplate"), System.Windows.DataTemplate)
            For i = 0 To Me.GcSpreadGrid_端数処理Option.RowCount - 1

                If GcSpreadGrid_端数処理Option.Rows(i).IsBound Then
                    Select Case Me.GcSpreadGrid_端数処理Option.Cells(i, 0).Value
                        Case "マイナス金額端数処理"

                            Dim CellType_CheckBox As New GrapeCity.Windows.SpreadGrid.CheckBoxCellType
                            CellType_CheckBox.IsThreeState = False
                            CellType_CheckBox.Content = "金額がマイナスになる場合の端数処理をマイナス計算する"
                            CellType_CheckBox.ContentTemplate = DataTemplate
                            Me.GcSpreadGrid_端数処理Option.Cells(i, 1).CellType = CellType_CheckBox

                        Case "諸雑費端数処理"


                            Dim CellType_CheckBox As New GrapeCity.Windows.SpreadGrid.CheckBoxCellType
                            CellType_CheckBox.IsThreeState = False
                            CellType_CheckBox.Content = "諸雑費が決まった率の場合「率のみ」で計算する。"
                            ' FalseContent replaces Content while the box is unchecked, so this
                            ' row's text changes with its state.
                            CellType_CheckBox.FalseContent = "チェックなしは「率+端数処理」で計算する。"
                            CellType_CheckBox.ContentTemplate = DataTemplate
                            Me.GcSpreadGrid_端数処理Option.Cells(i, 1).CellType = CellType_CheckBox

                        Case "諸雑費端数処理計上"

                            Dim CellType_CheckBox As New GrapeCity.Windows.SpreadGrid.CheckBoxCellType
                            CellType_CheckBox.IsThreeState = False
                            CellType_CheckBox.Content = "合計金額の1円の桁が0になるように、諸雑費を1～10円で計上する。"
                            CellType_CheckBox.ContentTemplate = DataTemplate
                            Me.GcSpreadGrid_端数処理Option.Cells(i, 1).CellType = CellType_CheckBox

                        Case "ユニット経費端数処理", "基礎単価・損料単価 明細単価端数処理"

                            Dim CellType_combo As New GrapeCity.Windows.SpreadGrid.ComboBoxCellType
                            CellType_combo.SelectedValuePath = "ID"
                            CellType_combo.ContentPath = "Name"
                            ' Both rows fetch their list from the view model, keyed by the row's
                            ' column-0 text. The cell stores the item's ID and shows its Name.
                            CellType_combo.ItemsSource = VM.Get_選択リスト(CStr(GcSpreadGrid_端数処理Option.Cells(i, 0).Value))
                            CellType_combo.IsEditable = False
                            Me.GcSpreadGrid_端数処理Option.Cells(i, 1).CellType = CellType_combo

                        Case "被集計率計算端数処理"
                            Dim CellType_combo As New GrapeCity.Windows.SpreadGrid.ComboBoxCellType

                            ' Same template and list as the 個別詳細 grid's default 端数処理 combo: the
                            ' cell stores 名称, and a choice writes back on PropertyChanged.
                            Dim ComboItemTemplate As System.Windows.DataTemplate = Me.FindResource("端数処理ComboItemTemplate")
                            CellType_combo.ItemTemplate = ComboItemTemplate

                            CellType_combo.SelectedValuePath = "名称"
                            CellType_combo.ItemsSource = New 端数処理ItemsList
                            CellType_combo.ItemTemplate = ComboItemTemplate
                            CellType_combo.IsEditable = False
                            CellType_combo.UpdateSourceTrigger = GrapeCity.Windows.SpreadGrid.SpreadUpdateSourceTrigger.PropertyChanged
                            Me.GcSpreadGrid_端数処理Option.Cells(i, 1).CellType = CellType_combo

                        Case "諸雑費数量ゼロ表題金額端数処理"
                            Dim CellType_CheckBox As New GrapeCity.Windows.SpreadGrid.CheckBoxCellType
                            CellType_CheckBox.IsThreeState = False
                            CellType_CheckBox.Content = "諸雑費の数量が0の時は表題金額を端数処理しない。"
                            CellType_CheckBox.ContentTemplate = DataTemplate
                            Me.GcSpreadGrid_端数処理Option.Cells(i, 1).CellType = CellType_CheckBox

                        Case "合計金額諸雑費処理"
                            Dim CellType_CheckBox As New GrapeCity.Windows.SpreadGrid.CheckBoxCellType
                            CellType_CheckBox.IsThreeState = False
                            CellType_CheckBox.Content = "合計金額端数処理の差額を諸雑費に反映させない。"
                            CellType_CheckBox.ContentTemplate = DataTemplate
                            Me.GcSpreadGrid_端数処理Option.Cells(i, 1).CellType = CellType_CheckBox


                    End Select
                End If
            Next
            ' Runs after every cell type is assigned, so that row heights fit the wrapped
            ' check-box texts.
            GcSpreadGrid_端数処理Option.AutoFitRows(Nothing)

        End If

    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub


    Private Sub SSコンボ設定()

    End Sub
    ''' <summary>
    ''' Paints one cell with the same highlight colour used elsewhere. Unlike the clearing method
    ''' below it checks nothing, so the position must lie inside SS.
    ''' </summary>
    Private Sub 端数処理設定セル強調(SS As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, cellposition As GrapeCity.Windows.SpreadGrid.CellPosition)
        SS.Cells(cellposition.Row, cellposition.Column).Background = New SolidColorBrush(ColorConverter.ConvertFromString("#2CFF4500"))
    End Sub
    ''' <summary>
    ''' Returns without change for a Nothing grid, an Empty position or an out-of-range position.
    ''' Example: Row 5 in a grid with 5 rows exits at the RowCount test.
    ''' </summary>
    Private Sub 端数処理設定セル強調クリア(SS As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, cellposition As GrapeCity.Windows.SpreadGrid.CellPosition)
        If SS Is Nothing Then Exit Sub
        If cellposition = GrapeCity.Windows.SpreadGrid.CellPosition.Empty Then Exit Sub
        If SS.RowCount <= cellposition.Row Then Exit Sub
        If SS.ColumnCount <= cellposition.Column Then Exit Sub

        SS.Cells(cellposition.Row, cellposition.Column).Background = Nothing
    End Sub

    Private Sub Button_端数処理設定OK_Click(sender As Object, e As RoutedEventArgs)
    End Sub

    ''' <summary>
    ''' The row comes from the grid's SelectedItem, not from e.CellPosition, and only the column
    ''' whose header is "設定値" is handled. The paths chosen here ("Value", "Key") differ from the
    ''' ones set in Current端数処理詳細設定CollectionChanged.
    ''' </summary>
    Private Sub GcSpreadGrid_端数処理設定_個別詳細_CellBeginEdit(sender As Object, e As GrapeCity.Windows.SpreadGrid.SpreadCellBeginEditEventArgs)
        Dim VM As Kihon_ViewModel_KeisanSettei = DirectCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)
        Dim CellType As New GrapeCity.Windows.SpreadGrid.ComboBoxCellType


        CellType.ItemsSource = Nothing

        Dim ROW As H2Classes.Model.Row_KeisanSettei_Meisai = TryCast(GcSpreadGrid_端数処理設定_個別詳細.SelectedItem, H2Classes.Model.Row_KeisanSettei_Meisai)
        Dim strValue As String = Me.GcSpreadGrid_端数処理設定_個別詳細.Columns(e.CellPosition.Column).Header

        If strValue = "設定値" Then

            Select Case ROW.端数処理項目名
                Case "丸め桁"
                    CellType.ItemsSource = New 金額端数処理桁数Items
                    CellType.ContentPath = "名称"
                    CellType.SelectedValuePath = "Value"

                Case "端数処理"
                    CellType.ItemsSource = New 端数処理Items
                    CellType.ContentPath = "Key"
                    CellType.SelectedValuePath = "Key"

                Case "端数処理方法"
                    CellType.ItemsSource = New 端数処理方法Items
                    CellType.ContentPath = "名称"
                    CellType.SelectedValuePath = "Value"

                Case "有効桁"
                    CellType.ItemsSource = New 端数処理有効桁数Items
                    CellType.ContentPath = "名称"
                    CellType.SelectedValuePath = "Value"

                Case "諸雑費有効桁"
                    CellType.ItemsSource = New 端数処理有効桁数Items
                    CellType.ContentPath = "名称"
                    CellType.SelectedValuePath = "Value"

            End Select
            If CellType.ItemsSource Is Nothing Then
            End If

        End If
    End Sub


    ''' <summary>
    ''' Opens the 内訳レベル dialog modally with the current view model and returns when it closes.
    ''' Nothing happens if DataContext is not a Kihon_ViewModel_KeisanSettei.
    ''' </summary>
    Private Sub Button_UtiwakeLevelChange_Click(sender As Object, e As RoutedEventArgs)
        Dim VM As Kihon_ViewModel_KeisanSettei = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)
        If VM IsNot Nothing Then

            Dim DialogWindow As New Kihon_View_KeisanSettei_UtiwakeLevel(VM)
            DialogWindow.ShowDialog()

        End If

    End Sub

    ''' <summary>
    ''' The 設定 button of the NumberAndButtonCellType cells (数量 of a non-内訳 row, 単位当たり金額 of
    ''' a 内訳 heading): opens the same 内訳レベル dialog as Button_UtiwakeLevelChange.
    ''' </summary>
    Private Sub 設定Button_Click(sender As Object, e As RoutedEventArgs)
        Button_UtiwakeLevelChange_Click(sender, e)
    End Sub

#Region "IDisposable Support"
    ''' <summary>
    ''' Set after the first Dispose call so that later calls skip the cleanup.
    ''' </summary>
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only the disposing path does work. The four handlers are removed through DataContext, so
        ' they must be removed before DataContext is cleared; in the other order TryCast would
        ' yield Nothing and the handlers would stay attached.
        If Not Me.disposedValue Then
            If disposing Then
                ' ユーザーが定義した Dispose 状態の解放 (マネージ オブジェクト) を実行します。
                Dim DataContext As Kihon_ViewModel_KeisanSettei = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)
                If DataContext IsNot Nothing Then
                    RemoveHandler DataContext.CurrentHasuSyoriMeisaiChanged, AddressOf CurrentHasuSyoriMeisaiChanged
                    RemoveHandler DataContext.Current端数処理詳細設定CollectionChanged, AddressOf Current端数処理詳細設定CollectionChanged
                    RemoveHandler DataContext.端数処理設定OptionCollectionChanged, AddressOf 端数処理設定OptionCollectionChanged
                    RemoveHandler DataContext.Current端数処理明細サンプルCollectionChanged, AddressOf Current端数処理明細サンプルCollectionChanged

                End If
                ' Clearing DataContext breaks the bindings to the view model after its events have
                ' been detached.
                Me.DataContext = Nothing

            End If

            ' ユーザーが定義した Dispose 状態の解放 (アンマネージ オブジェクト) を実行します。
            ' 大きなフィールドを null に設定します。
        End If
        Me.disposedValue = True
    End Sub


    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
