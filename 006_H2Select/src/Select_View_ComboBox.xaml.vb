' Combo-box-like control: a text block shows the current choice, and clicking it or the drop-down
' button toggles a popup, while Select_View_Base1, an inner selection view, handles listing,
' filtering and the column view. Most properties simply forward to that inner view, so its state
' holds the filters, sizes and displayed rows. A choice confirmed inside the inner view comes back
' through its ConfirmValue event, which stores the row, updates the text, closes the popup and
' raises SelectionChanged. Assigning SelectedItem from code instead checks the row against the
' current filter through Exists_Meisai and, if no row is kept, shows fallback text built from the
' view model or the row itself.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Threading
Imports SkClasses.WPF.Windows.Controls
Imports SkClasses.WPF.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid
Imports System.Windows.Controls.Primitives

Public Class Select_View_ComboBox
    Inherits UserControl
    Implements IDisposable
    '-------------------------------------------------------------------------------
    '　プロパティ
    '-------------------------------------------------------------------------------

    Public Shared ReadOnly ViewModelProperty As DependencyProperty =
    DependencyProperty.Register("ViewModel", GetType(Select_ViewModel_Base),
    GetType(Select_View_ComboBox))

    ''' <summary>
    ''' CLR wrapper that also hands the view model to the inner view; WPF bindings and styles call
    ''' SetValue directly and skip this setter, so ViewModel_Data is only synced when the property
    ''' is assigned from code.
    ''' </summary>
    Public Property ViewModel As Select_ViewModel_Base
        Get
            Return GetValue(ViewModelProperty)
        End Get
        Set(ByVal value As Select_ViewModel_Base)
            SetValue(ViewModelProperty, value)
            Select_View_Base1.ViewModel_Data = value
        End Set
    End Property

    Private _SelectedItem As H2Classes.Model.Row_Select_Base = Nothing
    ''' <summary>
    ''' With no active filter the value goes to the inner view and whatever it holds afterwards is
    ''' read back. With a filter active the row must first pass Exists_Meisai, which may itself
    ''' clear the filter; otherwise the selection is cleared. The text block is rewritten here only
    ''' when no row ends up selected.
    ''' </summary>
    Public Property SelectedItem As H2Classes.Model.Row_Select_Base
        Get
            Return _SelectedItem
        End Get
        Set(ByVal value As H2Classes.Model.Row_Select_Base)
            If filterRule_Now = "" Then
                Select_View_Base1.SelectedItem = value
                _SelectedItem = Select_View_Base1.SelectedItem
            Else
                '絞り込
                If Exists_Meisai(value) Then
                    Select_View_Base1.SelectedItem = value
                    _SelectedItem = Select_View_Base1.SelectedItem
                Else
                    Select_View_Base1.SelectedItem = Nothing
                    _SelectedItem = Nothing
                End If
            End If


            If _SelectedItem Is Nothing Then
                ' Fallback text for a row that could not be selected: the view model's name for
                ' the same ID wins, else Name and Kikaku are joined with no separator, e.g. Name
                ' "A", Kikaku "B" and no view-model name give "AB". A Nothing value leaves the
                ' text empty.
                Dim newText As String = ""
                If value IsNot Nothing Then
                    Dim ViewModel_row = Me.ViewModel.getItemRow(value.ID)
                    Dim DispName As String = ""
                    If ViewModel_row IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(ViewModel_row.Name) Then
                        DispName = ViewModel_row.Name
                    End If
                    If String.IsNullOrWhiteSpace(DispName) Then
                        If Not String.IsNullOrWhiteSpace(value.Name) Then newText = value.Name
                        If Not String.IsNullOrWhiteSpace(value.Kikaku) Then newText = newText & value.Kikaku
                    Else
                        newText = DispName
                    End If
                End If
                'TextBlockにテキストをセット。
                TextBlock1.Text = newText
                TextBlock1_ToolTip.Text = newText
            End If

        End Set
    End Property

    ''' <summary>
    ''' Returns whatever the text block shows, which may be fallback text even while SelectedItem is
    ''' Nothing.
    ''' </summary>
    Public ReadOnly Property SelectedItem_表示文字 As String
        Get
            Return TextBlock1.Text
        End Get
    End Property

    Public Property Kaisou_FilterMode As Boolean
        Get
            Return Select_View_Base1.Kaisou_FilterMode
        End Get
        Set(ByVal value As Boolean)
            Select_View_Base1.Kaisou_FilterMode = value
        End Set
    End Property

    Public Property filterRule As String
        Get
            Return Select_View_Base1.filterRule
        End Get
        Set(ByVal value As String)
            Select_View_Base1.filterRule = value
            Dim kaisouList = Select_View_Base1.ViewModel_Data.lstKaisou
        End Set
    End Property

    ''' <summary>
    ''' SelectedItem tests this value to decide whether a filter is active, while Exists_Meisai
    ''' tests filterRule instead.
    ''' </summary>
    Public Property filterRule_Now As String
        Get
            Return Select_View_Base1.filterRule_Now
        End Get
        Set(value As String)
            Select_View_Base1.filterRule_Now = value
        End Set
    End Property

    Public ReadOnly Property DispMeisai_Count As Integer
        Get
            Return Select_View_Base1.DispMeisai_Count
        End Get
    End Property

    Public ReadOnly Property DispMeisais As List(Of H2Classes.Model.Row_Select_Base)
        Get
            Return Select_View_Base1.DispMeisais
        End Get
    End Property


    Public Property lstMeisai As List(Of H2Classes.Model.Row_Select_Base)
        Get
            Return ViewModel?.lstMeisai
        End Get
        Set(ByVal value As List(Of H2Classes.Model.Row_Select_Base))
            ' Requires ViewModel to be set; unlike the getter there is no null check here.
            ViewModel.lstMeisai = value

        End Set
    End Property

    Public Property IsDropDownOpen As Boolean
        Get
            Return pop1.IsOpen
        End Get
        Set(ByVal value As Boolean)
            ' The popup is toggled from its current state only when it differs from the
            ' assigned value, which is also stored in _IsDropDownOpen_default.
            _IsDropDownOpen_default = value
            If pop1.IsOpen <> value Then Call DropDownOpen()
        End Set
    End Property
    Private _IsDropDownOpen_default As Boolean = False

    Public ReadOnly Property IsKeyboardFocusWithin As Boolean
        Get
            Return Select_View_Base1.IsKeyboardFocusWithin
        End Get
    End Property


    Public Property Popup_Width As Integer
        Get
            Return Select_View_Base1.Width
        End Get
        Set(ByVal value As Integer)
            Select_View_Base1.Width = value
        End Set
    End Property

    Public Property Popup_Height As Integer
        Get
            Return Select_View_Base1.Height
        End Get
        Set(ByVal value As Integer)
            Select_View_Base1.Height = value
        End Set
    End Property

    ''' <summary>
    ''' When non-blank, clicking the text or the drop-down button shows this message instead of
    ''' toggling the popup.
    ''' </summary>
    Public Property Click_Message As String = ""

    Public Property ColumnViewColumnCount As Integer
        Get
            Return Select_View_Base1.ExColumnView_Kaisou.ColumnsCount
        End Get
        Set(ByVal value As Integer)
            Select_View_Base1.ExColumnView_Kaisou.ColumnsCount = value
        End Set
    End Property

    Public Property ColumnViewWidth As Double
        Get
            Return Select_View_Base1.ExColumnView_Kaisou.Width
        End Get
        Set(ByVal value As Double)
            Select_View_Base1.ExColumnView_Kaisou.Width = value
            ' With a single column, the outer grid's first column, the column view's first grid
            ' column and each ExGcSpreadGrid child all get the same width, then columns 1 and 2 of
            ' those grids are auto-fitted. The child check compares exact types, so subclasses of
            ' ExGcSpreadGrid are not resized.
            If Select_View_Base1.ExColumnView_Kaisou.ColumnsCount = 1 Then
                Dim gLength As New GridLength(value)
                Select_View_Base1.Grid1.ColumnDefinitions(0).Width = gLength
                '単一列の場合はSpreadGridの幅も設定しないとだめ
                Dim ColumnViewGrid1 As Grid = Select_View_Base1.ExColumnView_Kaisou.pGrid1
                If ColumnViewGrid1.ColumnDefinitions.Count > 0 Then
                    ColumnViewGrid1.ColumnDefinitions(0).Width = gLength
                    For index = 0 To ColumnViewGrid1.Children.Count - 1
                        If ColumnViewGrid1.Children(index).GetType Is GetType(ExGcSpreadGrid) Then
                            Dim ColumnViewGcSpreadGrid1 As ExGcSpreadGrid = ColumnViewGrid1.Children(index)
                            ColumnViewGcSpreadGrid1.Width = value
                            ColumnViewGcSpreadGrid1.AutoFitColumns(New Integer() {1, 2})
                        End If
                    Next
                End If
            End If

        End Set
    End Property

    Public Property UseColumnViewMouseLeftButtonUpEvent As Boolean
        Get
            Return Select_View_Base1.ExColumnView_Kaisou.UseSsMouseLeftButtonUpEvent
        End Get
        Set(ByVal value As Boolean)
            Select_View_Base1.ExColumnView_Kaisou.UseSsMouseLeftButtonUpEvent = value
        End Set
    End Property


    ''' <summary>
    ''' Defaults to 200.0 until set.
    ''' </summary>
    Public Shared ReadOnly MinWidthValueProperty As DependencyProperty =
    DependencyProperty.Register("MinWidthValue", GetType(Double),
    GetType(Select_View_ComboBox), New FrameworkPropertyMetadata(200.0))

    Public Property MinWidthValue As Double
        Get
            Return GetValue(MinWidthValueProperty)
        End Get
        Set(ByVal value As Double)
            SetValue(MinWidthValueProperty, value)
        End Set
    End Property

    Public Property AllowFilterEmpty As Boolean
        Get
            Return Select_View_Base1.AllowFilterEmpty
        End Get
        Set(ByVal value As Boolean)
            Select_View_Base1.AllowFilterEmpty = value
        End Set
    End Property


    ''' <summary>
    ''' Raised after ConfirmValue has stored the choice and closed the popup, also when the choice
    ''' was cleared.
    ''' </summary>
    Public Event SelectionChanged(sender As Object, e As System.EventArgs)

    Public Sub New()
        InitializeComponent()
        ' Bindings in this control's layout resolve against its own properties.
        DataContext = Me
        ' The cast to UIElement selects the routed MouseUp event of the detail grid, whose handler
        ' lives on the inner view.
        AddHandler DirectCast(Select_View_Base1.GcSpreadGrid_Meisai, UIElement).MouseUp, AddressOf Select_View_Base1.ExGcSpreadGrid1_MouseUp
        ' Choices confirmed inside the inner view arrive here.
        AddHandler Select_View_Base1.ConfirmValue, AddressOf ConfirmValue
    End Sub

    Private Sub Sentaku_ColumnView_ComboBox_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If Me.ViewModel IsNot Nothing Then
            ' The column count is taken from the view model only if one was set before Loaded.
            Select_View_Base1.ExColumnView_Kaisou.ColumnsCount = Me.ViewModel.Kaisou_ColmnsCount
        End If
        ' Keeps the inner view at least as large as this control was when it loaded.
        Select_View_Base1.MinWidth = Me.ActualWidth
        Select_View_Base1.MinHeight = Me.ActualHeight

        ' Opening and immediately closing the popup makes its content get created and loaded once
        ' before the user first opens it.
        pop1.IsOpen = True
        pop1.IsOpen = False
    End Sub

    ''' <summary>
    ''' Toggles the popup; only the opening path prepares the inner view's left-button-up handling,
    ''' and only when UseColumnViewMouseLeftButtonUpEvent is on.
    ''' </summary>
    Private Sub DropDownOpen()
        If pop1.IsOpen Then
            pop1.IsOpen = False
        Else
            pop1.IsOpen = True
            If Me.UseColumnViewMouseLeftButtonUpEvent Then
                Select_View_Base1.ReadySsMouseLeftUpEvent()
            End If
        End If
    End Sub

    Private Sub TextBlock1_MouseDown(sender As Object, e As MouseButtonEventArgs)
        If String.IsNullOrWhiteSpace(Me.Click_Message) Then
            'データリストが開いている場合は閉じる
            DropDownOpen()
        Else
            MessageBox.Show(Me.Click_Message, "", MessageBoxButton.OK, MessageBoxImage.Information)
        End If
    End Sub

    Private Sub Button_DropDown_Click(sender As Object, e As RoutedEventArgs) Handles Button_DropDown.Click
        If String.IsNullOrWhiteSpace(Me.Click_Message) Then
            'データリストが開いている場合は閉じる
            DropDownOpen()
        Else
            MessageBox.Show(Me.Click_Message, "", MessageBoxButton.OK, MessageBoxImage.Information)
        End If
    End Sub

    Public Sub getItemsSource()

        Select_View_Base1.getItemsSource()

    End Sub

    ''' <summary>
    ''' A non-row argument clears the selection, except when nothing is selected but the text block
    ''' already shows text, e.g. fallback "AB" set by SelectedItem, which is then kept. On every
    ''' path that does not throw, the popup closes and SelectionChanged is raised; exceptions are
    ''' shown in a message box.
    ''' </summary>
    Private Sub ConfirmValue(argSelectedItem As Object)
        Try
            Dim sSelectedItem As H2Classes.Model.Row_Select_Base = TryCast(argSelectedItem, H2Classes.Model.Row_Select_Base)
            If sSelectedItem Is Nothing Then
                If _SelectedItem Is Nothing And Not String.IsNullOrWhiteSpace(TextBlock1.Text) Then

                Else

                    _SelectedItem = Nothing
                    TextBlock1.Text = ""
                    TextBlock1_ToolTip.Text = ""
                End If
            Else
                _SelectedItem = sSelectedItem
                TextBlock1.Text = sSelectedItem.Name
                TextBlock1_ToolTip.Text = sSelectedItem.Name
            End If

            pop1.IsOpen = False
            RaiseEvent SelectionChanged(Me, New System.EventArgs)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "", MessageBoxButton.OK, MessageBoxImage.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Looks for the row by ID and HyoujyunUser, also matching Name for Row_KeihikubunMaster rows,
    ''' first among the displayed rows. Only when filterRule is non-empty does it fall back to the
    ''' full lstMeisai. A Nothing argument or any exception gives False.
    ''' </summary>
    Public Function Exists_Meisai(searchRow_Select_Base As H2Classes.Model.Row_Select_Base) As Boolean
        Try
            If searchRow_Select_Base Is Nothing Then Return False '検索すべきアイテムが空なら抜ける。
            Dim querySearchItem As IEnumerable(Of H2Classes.Model.Row_Select_Base)

            'DispMeisais内を検索
            If DispMeisais IsNot Nothing Then
                querySearchItem = From c In DispMeisais
                                  Where c.ID = searchRow_Select_Base.ID And
                                        c.HyoujyunUser = searchRow_Select_Base.HyoujyunUser

                If TypeOf searchRow_Select_Base Is H2Classes.Model.Row_KeihikubunMaster Then
                    querySearchItem = From d In querySearchItem
                                      Where d.Name = searchRow_Select_Base.Name
                End If
                If querySearchItem.Count > 0 Then
                    Return True
                End If
            End If

            '絞り込み中のときはlstMeisai内を検索する
            If filterRule = "" Then Return False

            querySearchItem = From c In Me.lstMeisai
                              Where c.ID = searchRow_Select_Base.ID And
                                    c.HyoujyunUser = searchRow_Select_Base.HyoujyunUser
            If TypeOf searchRow_Select_Base Is H2Classes.Model.Row_KeihikubunMaster Then
                querySearchItem = From d In querySearchItem
                                  Where d.Name = searchRow_Select_Base.Name
            End If

            ' A hit here means the row exists but is hidden by the filter; clearing filterRule_Now
            ' is what lets SelectedItem then pass the row to the inner view.
            If querySearchItem.Count > 0 Then
                filterRule_Now = ""
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Function Exists_filterRule_Now(searchItem As H2Classes.Model.Row_Select_Base) As Boolean
        Return Select_View_Base1.Exists_filterRule_Now(searchItem)
    End Function


    ''' <summary>
    ''' Tooltipの文字をセットする。
    ''' </summary>
    ''' <param name="NewText"></param>
    Public Sub SetToolTipText(NewText As String)
        TextBlock1_ToolTip.Text = NewText
    End Sub

    ''' <summary>
    ''' 階層グリッド一覧のアクティブブロックを0行目1列目にセットする
    ''' </summary>
    Public Sub ResetColumnViewActiveCell()
        ' Every ExGcSpreadGrid child of the column view grid gets active cell row 0, column 1, but
        ' only when that grid has column definitions. Any exception is ignored, leaving the cells
        ' as they were.
        Try
            Dim mGrid1 As Grid = Select_View_Base1.ExColumnView_Kaisou.pGrid1
            If 0 < mGrid1.ColumnDefinitions.Count Then
                For index = 0 To mGrid1.Children.Count - 1
                    If mGrid1.Children(index).GetType() Is GetType(ExGcSpreadGrid) Then
                        Dim mGcSpredGrid1 As ExGcSpreadGrid = mGrid1.Children(index)
                        mGcSpredGrid1.ActiveCellPosition = New GrapeCity.Windows.SpreadGrid.CellPosition(0, 1)
                    End If
                Next
            End If
        Catch ex As Exception

        End Try


    End Sub


#Region "IDisposable Support"
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' disposedValue makes repeat calls do nothing; the inner view is disposed only on the
        ' first call with disposing set.
        If Not Me.disposedValue Then
            If disposing Then
                Select_View_Base1.Dispose()
            End If

        End If
        Me.disposedValue = True
    End Sub

    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
