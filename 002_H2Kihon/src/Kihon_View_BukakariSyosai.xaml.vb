' Code-behind for a dialog in which each row of sgBukakari gets a 歩掛年度 from one combo column and a
' 歩掛年月日 from a second combo, whose items depend on that row's year. The view model is fetched as
' the resource "vmBukakariSyosai" on each use rather than held. An edit in 歩掛Column runs through
' three handlers: CellBeginEdit stores the row in _blncelledit, CellValueChanged rebuilds that
' row's 歩掛年月Column3 combo and picks a date, and CellEditEnded clears the marker. OK closes the
' window only after CheckUpdate passes, and Closing then sets DialogResult.
Imports GrapeCity.Windows.SpreadGrid
Imports SkClasses.WPF.Windows.SpreadGrid
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports H2Classes.Model

''' <summary>
''' Kihon_View_BukakariSyosai.xaml の相互作用ロジック
''' </summary>
Partial Public Class Kihon_View_BukakariSyosai


    ''' <summary>
    ''' Caches the view model on first read; if FindResource throws, for example because the key is
    ''' absent, the property returns Nothing instead of propagating the exception.
    ''' </summary>
    Public ReadOnly Property ViewModel_BukakariSyosai As Kihon_ViewModel_BukakariSyosai
        Get
            Try
                If _vmBukakariSyosai Is Nothing Then
                    _vmBukakariSyosai = CType(FindResource("vmBukakariSyosai"), Kihon_ViewModel_BukakariSyosai)
                End If
                Return _vmBukakariSyosai
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    Private _vmBukakariSyosai As Kihon_ViewModel_BukakariSyosai = Nothing
    ''' <summary>
    ''' OKボタンがクリックされたかどうかを表す論理値。
    ''' デフォルトでは、クリックされていないことを表す false に設定されています。
    ''' </summary>
    ''' <remarks></remarks>
    Private _OkClose As Boolean = False
    ''' <summary>
    ''' Cancelボタンがクリックされたかどうかを表す論理値。
    ''' デフォルトでは、クリックされていないことを表す false に設定されています。
    ''' </summary>
    ''' <remarks></remarks>
    Private _CancelClose As Boolean = False

    ''' <summary>
    ''' _defaluWidth is the window width without the two 歩掛年月 columns, and _defaltOfsetWidth is that
    ''' width minus the three fixed columns, e.g. 800 - (200 + 150 + 250) = 200, so the base can be
    ''' rebuilt later from resized columns.
    ''' </summary>
    Private _defaluWidth As Double
    Private _defaltOfsetWidth As Double
    ''' <summary>
    ''' 編集開始時の行
    ''' </summary>
    Private _blncelledit As Integer = -1
    ''' <summary>
    ''' _blncelledit holds the row whose combo edit began, or -1 when no such edit is open.
    ''' </summary>
    Public Sub New()
        ' この呼び出しは、Windows フォーム ジェネレーターで必要です。
        Me.InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Dim vmBukakari As Kihon_ViewModel_BukakariSyosai = CType(Me.FindResource("vmBukakariSyosai"), Kihon_ViewModel_BukakariSyosai)
        ' Both 歩掛年月 columns start visible only when the view model says so; otherwise they can
        ' still be toggled later with Ctrl.
        Me.歩掛年月Column.IsVisible = vmBukakari.歩掛年月ColumnVisible
        Me.歩掛年月Column3.IsVisible = vmBukakari.歩掛年月ColumnVisible
        '列幅計算用オフセット幅を計算
        _defaluWidth = Me.Width   '元のウィンドウ幅
        ' Taken before the window is widened, so the offset never includes the 歩掛年月 column widths.
        _defaltOfsetWidth = _defaluWidth - 工種Column.Width - 歩掛Column.Width - 備考Column.Width - 0
        If vmBukakari.歩掛年月ColumnVisible Then
            歩掛年月Column.Locked = False
            ' When the columns are shown from the start, the window grows by exactly their two
            ' widths and 歩掛年月Column is unlocked.
            Me.Width = _defaluWidth + 歩掛年月Column.Width + 歩掛年月Column3.Width
        End If

    End Sub

    Private Sub OKButton_Click(sender As Object, e As RoutedEventArgs) Handles OKButton.Click
        ' _OkClose is set before Close so the Closing handler can tell an OK close from any other
        ' close.
        If CheckUpdate() Then
            _OkClose = True
            Me.Close()
        End If
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        _CancelClose = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' DialogResult becomes True only on the OK path; Cancel or the title-bar close leave it unset.
    ''' </summary>
    Private Sub Kihon_View_BukakariSyosai_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        If Not _CancelClose Then
            If _OkClose Then
                Me.DialogResult = True  'OKボタンが押された場合。
            End If
        End If
    End Sub
    ''' <summary>
    ''' 歩掛コンボボックスのItemsSourceを設定します。
    ''' </summary>
    Public Sub SetBukakariItemsource()

        ' Both FindResource calls sit outside the Try, so a missing resource key reaches the
        ' caller, while errors during the assignments below are swallowed.
        Dim vm As Kihon_ViewModel_BukakariSyosai = CType(Me.FindResource("vmBukakariSyosai"), Kihon_ViewModel_BukakariSyosai)

        'Comboboxのアイテムソースを変更します。
        Dim cellTypeGuest As ComboBoxCellType = CType(Me.FindResource("BukakariCellType"), ComboBoxCellType)

        Try
            If cellTypeGuest Is Nothing Then
                Exit Sub

            End If
            If vm Is Nothing Then
                Exit Sub

            End If

            ' The shared BukakariCellType is applied to the whole 歩掛Column, and 歩掛年度 serves as
            ' both the stored value and the shown text.
            cellTypeGuest.ItemsSource = vm.CurrentBukakariList
            cellTypeGuest.SelectedValuePath = "歩掛年度"
            cellTypeGuest.ContentPath = "歩掛年度"
            ' PropertyChanged pushes the chosen item to the source as soon as the selection
            ' changes rather than when the cell is left.
            cellTypeGuest.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged
            歩掛Column.CellType = cellTypeGuest

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' 任意の行の歩掛年度セルの歩掛年月を設定します。
    ''' </summary>
    ''' <param name="RowIndex">行番号</param>
    ''' <param name="str歩掛年度">歩掛年月 </param>
    ''' <remarks></remarks>
    Private Sub SetBukakariNendoItemSource(RowIndex As Integer, str歩掛年度 As String)
        ' Builds a per-cell combo for 歩掛年月Column3 whose items come from
        ' vm.GetBukakariVersionListForBukakariNendo, storing 歩掛年月日 and showing DispLabel; unlike
        ' SetBukakariItemsource, errors are rethrown.
        Dim bukakariNengetucombo As ComboBoxCellType
        Dim vm As Kihon_ViewModel_BukakariSyosai = CType(Me.FindResource("vmBukakariSyosai"), Kihon_ViewModel_BukakariSyosai)
        Dim intColumnIndex = 歩掛年月Column3.Index
        Try
            If vm Is Nothing Then
                Exit Sub
            End If
            ' Only rows in the range 0 to RowCount - 1 are handled; anything else returns
            ' silently.
            If RowIndex < 0 OrElse sgBukakari.RowCount <= RowIndex Then
                Exit Sub
            End If
            ' A new ComboBoxCellType is created on either branch, so the cell never shares an
            ' instance and any earlier combo is replaced.
            If sgBukakari.Cells(RowIndex, intColumnIndex).CellType IsNot Nothing AndAlso TypeOf sgBukakari.Cells(RowIndex, intColumnIndex).CellType Is ComboBoxCellType Then 'Gridの歩掛年度のセルタイプをComboboxに変える
                bukakariNengetucombo = New ComboBoxCellType
            Else
                bukakariNengetucombo = New ComboBoxCellType
            End If
            Dim bukakariNengetuList As List(Of Row_歩掛年月日) = vm.GetBukakariVersionListForBukakariNendo(str歩掛年度)
            bukakariNengetucombo.ItemsSource = bukakariNengetuList
            bukakariNengetucombo.SelectedValuePath = "歩掛年月日"
            bukakariNengetucombo.ContentPath = "DispLabel"
            bukakariNengetucombo.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged
            sgBukakari.Cells(RowIndex, intColumnIndex).CellType = bukakariNengetucombo
            ' Forces the grid to lay out the new cell type at once.
            sgBukakari.UpdateLayout()

        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when there is nothing to check; otherwise the first row with a blank 歩掛年度 or a
    ''' 歩掛年月日 of DateTime.MinValue is made current, a message is shown and False keeps the dialog
    ''' open.
    ''' </summary>
    Private Function CheckUpdate() As Boolean
        Dim vm As Kihon_ViewModel_BukakariSyosai = CType(Me.FindResource("vmBukakariSyosai"), Kihon_ViewModel_BukakariSyosai)
        If vm Is Nothing OrElse vm.BukakariNengetuSyosai Is Nothing OrElse vm.BukakariNengetuSyosai.Count = 0 Then
            Return True
        End If
        '未選択がないかチェック
        For Each Kosyu In vm.BukakariNengetuSyosai
            If String.IsNullOrWhiteSpace(Kosyu.歩掛年度) OrElse Kosyu.歩掛年月日 = DateTime.MinValue Then
                MessageBox.Show(Me, "歩掛が設定されていない箇所があります。", "確認")
                vm.CurrentBukakariKosyu = Kosyu
                vm.RefreshProperty("CurrentBukakariKosyu")
                Return False
            End If
        Next
        Return True
    End Function

    Private Sub sgBukakari_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles sgBukakari.CellValueChanged

        Dim vm As Kihon_ViewModel_BukakariSyosai = CType(Me.FindResource("vmBukakariSyosai"), Kihon_ViewModel_BukakariSyosai)
        Dim bukakariKosyu As Row_工種別歩掛年月日 'REV　20141212 歩掛変更時の歩掛年月の反映方法を変更
        Select Case sgBukakari.Columns(e.Column).Name
            Case 歩掛Column.Name
                ' Runs only for the row stored by CellBeginEdit, so value changes arriving while
                ' _blncelledit is -1 or points at another row are ignored.
                If _blncelledit = e.Row Then
                    ' Assumes the grid row index matches the index into vm.BukakariNengetuSyosai.
                    bukakariKosyu = vm.BukakariNengetuSyosai(e.Row)
                    Dim strNewNendo As String = CStr(e.NewValue) '変更後の年度
                    ' The date combo is rebuilt for the new year before the view model's current
                    ' list is read.
                    Call SetBukakariNendoItemSource(e.Row, strNewNendo)
                    Dim curBukakariNendoList As List(Of Row_歩掛年月日) = vm.GetListCurrentBukakariNengetu
                    Dim targetBukakari As Row_歩掛年月日 = Nothing
                    If curBukakariNendoList IsNot Nothing AndAlso curBukakariNendoList.Count > 0 Then
                        ' The choice order is the entry dated vm.基準歩掛年月, but only when the old
                        ' value was not blank, the new year equals vm.基準歩掛年度 and 基準歩掛年月 is set;
                        ' then the first entry flagged 年度内最新; then the first entry of all.
                        If (Not String.IsNullOrWhiteSpace(CStr(e.OldValue))) AndAlso strNewNendo = vm.基準歩掛年度 _
                           AndAlso vm.基準歩掛年月 <> DateTime.MinValue Then
                            targetBukakari = (From bkr In curBukakariNendoList Where bkr.歩掛年月日 = vm.基準歩掛年月).FirstOrDefault '歩掛年度が前と変わってない、かつ、基準年月が設定されている場合はその値をセット
                        End If
                        If targetBukakari Is Nothing Then targetBukakari = (From bkr In curBukakariNendoList Where bkr.年度内最新).FirstOrDefault '年度内最新をセット
                        If targetBukakari Is Nothing Then targetBukakari = (From bkr In curBukakariNendoList).FirstOrDefault '何もなければ先頭
                    Else
                        ' Used when the current list is Nothing or empty; it takes the first entry
                        ' in CurrentBukakariList with the new year.
                        targetBukakari = (From bkr In vm.CurrentBukakariList Where bkr.歩掛年度 = e.NewValue).FirstOrDefault '通常ここは通らない
                    End If
                    If targetBukakari IsNot Nothing Then
                        '新しい歩掛の中に、以前の歩掛年月の値があれば取ってくる
                        If targetBukakari.歩掛年月日 >= bukakariKosyu.歩掛開始年月 AndAlso targetBukakari.歩掛年月日 <= bukakariKosyu.歩掛終了年月 Then
                            bukakariKosyu.歩掛年月日 = targetBukakari.歩掛年月日
                        Else
                            '新しい歩掛を検索してなければ、居れば取ってくる
                            Dim firstData As Row_歩掛年月日 = (From bkr In vm.CurrentBukakariList Where bkr.歩掛年度 = e.NewValue AndAlso bkr.歩掛年月日 >= bukakariKosyu.歩掛開始年月 AndAlso bkr.歩掛年月日 <= bukakariKosyu.歩掛終了年月).FirstOrDefault
                            If firstData IsNot Nothing Then
                                bukakariKosyu.歩掛年月日 = firstData.歩掛年月日
                            Else '者なければ取得した年月の先頭を返す
                                ' If no entry for the year falls within the range, the
                                ' out-of-range target date is stored anyway.
                                bukakariKosyu.歩掛年月日 = targetBukakari.歩掛年月日
                            End If
                        End If
                        ' Raises the change so the 歩掛年月 cells show the new date.
                        bukakariKosyu.RefreshProperty("歩掛年月日")
                    End If

                End If
            ' Date picks are copied to the row whether or not _blncelledit is set; values that do
            ' not parse as dates are ignored.
            Case 歩掛年月Column3.Name '追加　20141007　歩掛年月と歩掛のコンボボックス同期
                bukakariKosyu = vm.BukakariNengetuSyosai(e.Row)
                If IsDate(e.NewValue) Then
                    Dim dat As Date = CDate(e.NewValue)
                    bukakariKosyu.歩掛年月日 = dat
                    bukakariKosyu.RefreshProperty("歩掛年月日")
                End If
        End Select
    End Sub

    Private Sub sgBukakari_CellBeginEdit(sender As Object, e As SpreadCellBeginEditEventArgs) Handles sgBukakari.CellBeginEdit
        Dim vm As Kihon_ViewModel_BukakariSyosai = CType(Me.FindResource("vmBukakariSyosai"), Kihon_ViewModel_BukakariSyosai)
        Select Case sgBukakari.Columns(e.CellPosition.Column).Name
            Case 歩掛年月Column3.Name
                ' The combo for the date cell is built lazily from the row's year text when it is
                ' missing or has no items, so rows left blank at load still get one.
                Dim bukakariNengeto As String = sgBukakari.Cells(e.CellPosition.Row, 歩掛Column.Index).Text
                Dim bukakariKosyu As DateTime
                If TypeOf sgBukakari.Cells(e.CellPosition.Row, e.CellPosition.Column).Value Is DateTime Then
                    bukakariKosyu = CDate(sgBukakari.Cells(e.CellPosition.Row, e.CellPosition.Column).Value)
                End If
                Dim cellType As ComboBoxCellType = TryCast(sgBukakari.Cells(e.CellPosition.Row, e.CellPosition.Column).CellType, ComboBoxCellType)
                If cellType Is Nothing OrElse cellType.ItemsSource Is Nothing Then
                    SetBukakariNendoItemSource(e.CellPosition.Row, bukakariNengeto)
                End If

        End Select

#Region "コンボボックス、DateTime以外の時編集モードに"
        ' An edit started with ShowEditor leaves before the marker is touched.
        Select Case e.BeginEditAction
            Case SpreadBeginEditAction.ShowEditor
                Exit Sub
            Case Else
        End Select
        If TypeOf sgBukakari.Cells(e.CellPosition.Row, e.CellPosition.Column).CellType Is ComboBoxCellType Then
            Exit Sub
        End If
        ' The row is marked only when the cell itself has no ComboBoxCellType but its column does,
        ' which is how 歩掛Column is set up by SetBukakariItemsource.
        If TypeOf sgBukakari.Columns(e.CellPosition.Column).CellType Is ComboBoxCellType Then
            _blncelledit = e.CellPosition.Row
            Exit Sub
        End If
        Dim columnheader As String = sgBukakari.Columns(e.CellPosition.Column).Header
#End Region

    End Sub

    Private Sub sgBukakari_CellEditEnded(sender As Object, e As SpreadCellEditEndedEventArgs) Handles sgBukakari.CellEditEnded
        ' The marker is cleared only for the same row, so an edit ending elsewhere does not reset
        ' it.
        If e.CellPosition.Row = _blncelledit Then
            _blncelledit = -1
        End If

    End Sub

    Private Sub Kihon_View_BukakariSyosai_PreviewKeyUp(sender As Object, e As KeyEventArgs) Handles Me.PreviewKeyUp
        Try
            Dim vm As Kihon_ViewModel_BukakariSyosai = CType(Me.FindResource("vmBukakariSyosai"), Kihon_ViewModel_BukakariSyosai)
            ' Requires Control as the only modifier and toggles 歩掛年月Column alone, leaving
            ' 歩掛年月Column3, Locked and the window width unchanged; a Nothing view model ends up in
            ' the message box.
            If e.Key = Key.F12 AndAlso e.KeyboardDevice.Modifiers = ModifierKeys.Control AndAlso Not vm.歩掛年月ColumnVisible Then
                Me.歩掛年月Column.IsVisible = Not Me.歩掛年月Column.IsVisible

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub Grid_Button_MouseUp(sender As Object, e As MouseButtonEventArgs) Handles grid_Button.MouseUp
        Try
            Dim vm As Kihon_ViewModel_BukakariSyosai = CType(Me.FindResource("vmBukakariSyosai"), Kihon_ViewModel_BukakariSyosai)
            If vm.歩掛年月ColumnVisible Then
                Exit Sub
            End If
            ' A bitmask test, so Ctrl combined with other modifiers also toggles.
            If (Keyboard.Modifiers And ModifierKeys.Control) = ModifierKeys.Control Then
                Me.歩掛年月Column.IsVisible = Not Me.歩掛年月Column.IsVisible
                ' Locked follows IsVisible, so the shown column is editable and the hidden one
                ' is locked again.
                Me.歩掛年月Column.Locked = Not Me.歩掛年月Column.IsVisible
                Me.歩掛年月Column3.IsVisible = Me.歩掛年月Column.IsVisible
                ''Window幅を自動調整
                If Me.歩掛年月Column.IsVisible Then
                    ' The base width is rebuilt from the current column widths, so any column
                    ' resizing by the user is included; e.g. 200 + 200 + 150 + 250 = 800.
                    _defaluWidth = _defaltOfsetWidth + 工種Column.Width + 歩掛Column.Width + 備考Column.Width
                    ' The window only grows, and only when narrower than the base plus both date
                    ' columns, e.g. 800 + 120 + 100 = 1020.
                    If Me.ActualWidth < _defaluWidth + 歩掛年月Column.Width + 歩掛年月Column3.Width Then
                        Me.Width = _defaluWidth + 歩掛年月Column.Width + 歩掛年月Column3.Width
                    End If
                Else
                    _defaluWidth = _defaltOfsetWidth + 工種Column.Width + 歩掛Column.Width + 備考Column.Width
                    ' On hiding, the window only shrinks back to the base and never grows.
                    If Me.ActualWidth > _defaluWidth Then
                        Me.Width = _defaluWidth
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' 歩掛年月セルのコンボを初期化
    ''' </summary>
    Private Sub InitializeBukakariNengetuCombobox()
        ' Rows with a blank year get no date combo here; CellBeginEdit builds theirs on demand.
        If Me.sgBukakari.ItemsSource IsNot Nothing Then
            Dim bukakariNengeto As String
            For i As Integer = 0 To sgBukakari.RowCount - 1
                bukakariNengeto = sgBukakari.Cells(i, 歩掛Column.Index).Text
                If Not String.IsNullOrWhiteSpace(bukakariNengeto) Then
                    Call SetBukakariNendoItemSource(i, bukakariNengeto)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Runs on Loaded so the grid rows exist before the per-row date combos are built.
    ''' </summary>
    Private Sub Kihon_View_BukakariSyosai_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Call InitializeBukakariNengetuCombobox()
    End Sub

End Class
