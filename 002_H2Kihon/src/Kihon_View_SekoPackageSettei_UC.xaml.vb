' Shows a settings collection from a ViewModel_施工パッケージ設定 in a GcSpreadGrid, grouped by the first
' column. Rows are filtered by display mode, program category and a user-hidden list, depending on
' the Global_Variable found in the application properties. Initialized sets up grouping. Loaded
' sets the filters, subscribes to the view model's collection event, loads the data once and
' schedules row-height fitting. Each collection change gives every bound row's 設定値 cell a cell
' type and lock state from that row's template. The control also registers itself with the view
' model so the ParameterStringBuilder button can hand a row to the embedded editor.
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Threading
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Imports H2.Kihon.H2Classes.Model
Imports H2.Kihon.H2Classes.ViewModel
Imports GrapeCity.Windows.SpreadGrid

Public Class Kihon_View_SekoPackageSettei_UC
    Implements IDisposable

    ''' <summary>
    ''' Passed to Load施工パッケージ設定 only while _bln設定LoadComplete is False, so changing it after a
    ''' successful load has no effect here.
    ''' </summary>
    Private _str施工P設定 As String
    ''' <summary>
    ''' {"施工P"}　施工パッケージ設定　{""}　パラメータセンタ設定等
    ''' </summary>
    ''' <returns></returns>
    Public Property str施工P設定() As String
        Get
            Return Me._str施工P設定
        End Get
        Set(ByVal value As String)
            Me._str施工P設定 = value
        End Set
    End Property

    ''' <summary>
    ''' Only the exact text "システム" counts, checked through Isシステム設定Mode.
    ''' </summary>
    Private _設定レベル As String
    ''' <summary>
    ''' {"システム"} 個人　施工パッケージ設定　パラメータセンタ設定等　{システム}
    ''' </summary>
    ''' <returns></returns>
    Public Property 設定レベル() As String
        Get
            Return Me._設定レベル
        End Get
        Set(ByVal value As String)
            Me._設定レベル = value
        End Set
    End Property

    ''' <summary>
    ''' Returns False for Nothing and for any text other than "システム". Loaded uses it to decide
    ''' whether the 環境設定DataVersion column is shown.
    ''' </summary>
    Private Function Isシステム設定Mode() As Boolean
        If Me.設定レベル Is Nothing Then
            Return False
        ElseIf Me.設定レベル = "システム" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Both fields are read from Application.Current.Properties when the control is constructed.
    ''' TryCast leaves them Nothing if the key is missing or holds another type.
    ''' </summary>
    Private _myFilelog As SkClasses.Common.SkLog.SKFileLog = TryCast(Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)
    ''' <summary>
    ''' Loaded treats a Nothing Global_Variable like Program_Mode 1 (no display filters). The
    ''' edit-lock rules in 施工パッケージ設定CollectionChanged lock most template modes when it is Nothing.
    ''' </summary>
    Protected Global_Variable As Global_Variable = TryCast(Application.Current.Properties("variable"), Global_Variable)

    ''' <summary>
    ''' Set once the view model holds rows, so later Loaded events (the control re-entering the
    ''' visual tree) skip recreating templates and reloading. An empty load is retried on the next
    ''' Loaded.
    ''' </summary>
    Private _bln設定LoadComplete As Boolean

    ''' <summary>
    ''' The editor of a ParameterStringBuilder item: this control is the view model's ItemSettei_ViewModel (set in
    ''' Loaded), and the "..." button of such an item hands the editor the row. It sits below the grid and shows once
    ''' it has a row.
    ''' </summary>
    Public ReadOnly Property ParameterStringBuilderUC As New ParameterStringBuilderUC With {.Visibility = Visibility.Collapsed, .VerticalAlignment = VerticalAlignment.Bottom}

    ''' <summary>
    ''' The editor is added to the root Grid after InitializeComponent so it shares the grid's
    ''' layout area and aligns to the bottom. DirectCast requires Content to be a Grid.
    ''' </summary>
    Public Sub New()
        ' この呼び出しは、デザイナで必要です。
        Me.InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        DirectCast(Me.Content, Grid).Children.Add(ParameterStringBuilderUC)

    End Sub

#Region " IDisposable Support "
    Private disposedValue As Boolean
    ''' <summary>
    ''' Unsubscribes and clears DataContext only on an explicit Dispose. disposedValue makes later
    ''' calls do nothing. The view model is found through the "vm施工P" resource, which Loaded may
    ''' have replaced with the DataContext instance.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Dim mvm252 As ViewModel_施工パッケージ設定 = TryCast(Me.FindResource("vm施工P"), ViewModel_施工パッケージ設定)
                If mvm252 IsNot Nothing Then
                    RemoveHandler mvm252.施工パッケージ設定CollectionChanged, AddressOf 施工パッケージ設定CollectionChanged
                End If
                Me.DataContext = Nothing
            End If

        End If
        Me.disposedValue = True
    End Sub

    ' このコードは、破棄可能パターンを正しく実装できるように Visual Basic によって追加されました。
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Groups rows by the value in column 0 and styles the group header before any data is loaded.
    ''' </summary>
    Private Sub Kihon_View_SekoPackageSettei_UC_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized

        Dim groupDescription As New SpreadGroupDescription() With {
            .ColumnIndex = 0
        }
        Me.GcSpreadGrid_施工P設定.GroupDescriptions.Add(groupDescription)

        Me.GcSpreadGrid_施工P設定.Columns("分類１").GroupHeader.IsVisible = True

        Me.GcSpreadGrid_施工P設定.Columns(0).GroupFooter.IsVisible = False

        ' The group header cell at row 0, column 1 shows the result of GROUPINFO(1). Spanning
        ' every column turns it into one full-width colored band.
        With Me.GcSpreadGrid_施工P設定.Columns(0).GroupHeader(0, 1)
            .Formula = "GROUPINFO(1)"
            .ColumnSpan = Me.GcSpreadGrid_施工P設定.Columns.Count
            .Background = New BrushConverter().ConvertFromString("#FF4271B5")
            .Foreground = Brushes.White
            .FontWeight = FontWeights.Bold
        End With

    End Sub

    ''' <summary>
    ''' A DataContext of the right type takes precedence over the resource. Writing it back into
    ''' Resources makes every later FindResource("vm施工P") in this control reach the same instance.
    ''' </summary>
    Private Sub Kihon_View_SekoPackageSettei_UC_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        Dim mvm24 As ViewModel_施工パッケージ設定 = TryCast(Me.FindResource("vm施工P"), ViewModel_施工パッケージ設定)
        If TypeOf Me.DataContext Is ViewModel_施工パッケージ設定 Then
            mvm24 = DirectCast(Me.DataContext, ViewModel_施工パッケージ設定)
            Me.Resources("vm施工P") = mvm24
        End If
        ' Lets ParameterStringBuilderButton_Click reach ParameterStringBuilderUC through the view
        ' model. This line runs outside the Try, so a missing view model throws here.
        mvm24.ItemSettei_ViewModel = Me

        '表示区分
        Dim mFilterDes As New SpreadFilterDescription
        ' boolComplete is True with no Global_Variable or with Program_Mode 1. intProgram_Kubu
        ' falls back to 0 when Global_Variable is missing.
        Dim boolComplete As Boolean = (Global_Variable Is Nothing OrElse Global_Variable.Program_Mode = 1)
        Dim intProgram_Kubu As Integer = If(Global_Variable Is Nothing, 0, Global_Variable.Program_Kubu)

        With mFilterDes
            .ColumnName = "表示区分"
            If boolComplete Then
                ' Every branch clears FilterDescriptions before anything is added, so each Loaded
                ' rebuilds the filter list instead of stacking duplicates.
                Me.GcSpreadGrid_施工P設定.FilterDescriptions.Clear()
            Else
                ' Example: Program_Kubu 9 keeps rows whose 表示区分 is ALL, 住支だけ表示 or 表示しない.
                ' Program_Kubu 0, or any value not listed, keeps 完全のみ, 完全だけ表示 or 表示しない.
                Select Case intProgram_Kubu
                    Case 3, 9, 15, 18

                        .Conditions.Add(New IncludeListCondition({Row_SetteiBase_表示モード.ALL, Row_SetteiBase_表示モード.住支だけ表示, Row_SetteiBase_表示モード.表示しない}))
                        Me.GcSpreadGrid_施工P設定.FilterDescriptions.Clear()
                        Me.GcSpreadGrid_施工P設定.FilterDescriptions.Add(mFilterDes)
                        Exit Select
                    Case Else
                        .Conditions.Add(New IncludeListCondition({Row_SetteiBase_表示モード.完全のみ, Row_SetteiBase_表示モード.完全だけ表示, Row_SetteiBase_表示モード.表示しない}))
                        Me.GcSpreadGrid_施工P設定.FilterDescriptions.Clear()
                        Me.GcSpreadGrid_施工P設定.FilterDescriptions.Add(mFilterDes)
                End Select

            End If

        End With

        'データーバージョン

        Dim mFilterDesP As New SpreadFilterDescription
        ' Columns are looked up by name inside the Try. If one is absent, the remaining columns
        ' are skipped silently, but TextBlock_Ver説明 is still shown.
        If boolComplete Then
            Try
                Me.GcSpreadGrid_施工P設定.Columns("DataVersion").IsVisible = True
                Me.GcSpreadGrid_施工P設定.Columns("初期値DataVersion").IsVisible = True
                If Isシステム設定Mode() Then
                    Me.GcSpreadGrid_施工P設定.Columns("環境設定DataVersion").IsVisible = True
                End If
            Catch ex As Exception

            End Try
            Me.TextBlock_Ver説明.Visibility = Visibility.Visible
        Else
            With mFilterDesP
                Me.TextBlock_Ver説明.Visibility = Visibility.Collapsed
                .ColumnName = "表示プログラム区分"
                ' Outside complete mode, rows are also filtered on 表示プログラム区分 by a condition keyed
                ' with the current program category.
                .Conditions.Add(New 表示プログラム区分キーCondition(intProgram_Kubu, Nothing))
                Me.GcSpreadGrid_施工P設定.FilterDescriptions.Add(mFilterDesP)
            End With

        End If


        'ユーザー非表示設定
        Try
            If mvm24 IsNot Nothing Then
                ' The hidden-item filter is added only when the view model's list has at least one
                ' entry.
                If mvm24.非表示設定項目リスト IsNot Nothing AndAlso mvm24.非表示設定項目リスト.Count <> 0 Then

                    Dim mFilterDesP2 As New SpreadFilterDescription
                    With mFilterDesP2
                        .ColumnName = "名称_ID"
                        .Conditions.Add(New 設定項目非表示キーCondition(mvm24.非表示設定項目リスト, Nothing))
                        Me.GcSpreadGrid_施工P設定.FilterDescriptions.Add(mFilterDesP2)
                    End With
                End If
            End If

            If mvm24 IsNot Nothing Then
                ' Removing before adding keeps exactly one subscription, however many times Loaded
                ' fires. The subscription is made before loading, so a change raised by the load
                ' already reaches the handler.
                RemoveHandler mvm24.施工パッケージ設定CollectionChanged, AddressOf 施工パッケージ設定CollectionChanged
                AddHandler mvm24.施工パッケージ設定CollectionChanged, AddressOf 施工パッケージ設定CollectionChanged
            End If

            ' The template collection is created before the data load, because the collection
            ' handler looks up each row's template through Get施工パッケージ設定テンプレート.
            If Not _bln設定LoadComplete Then
                mvm24.Creat施工パッケージ設定テンプレートCollection()
                mvm24.Load施工パッケージ設定(Me._str施工P設定)
            End If
            If mvm24.施工パッケージ設定Collection.Count > 0 Then
                Me._bln設定LoadComplete = True
            End If
            ' A read-only view model locks the whole grid. Nothing in this control unlocks it
            ' again.
            If mvm24.IsReadOnly Then
                Me.GcSpreadGrid_施工P設定.Locked = True
            End If

            ' Cell (1,1) is activated only when at least two rows exist, so row index 1 is valid.
            If Me.GcSpreadGrid_施工P設定.RowCount > 1 Then
                Me.GcSpreadGrid_施工P設定.ActiveCellPosition = New CellPosition(1, 1)
            End If


            ' Deferred to Loaded priority so fitting runs after the grid has laid out its rows. A
            ' general fit comes first, then AutoFitAllRows adjusts heights from the measured text
            ' in column 1.
            Me.Dispatcher.BeginInvoke(
            New Action(Sub()
                           Me.GcSpreadGrid_施工P設定.AutoFitRows(Nothing)

                           AutoFitAllRows(Me.GcSpreadGrid_施工P設定)
                       End Sub),
            System.Windows.Threading.DispatcherPriority.Loaded)

        Catch ex As Exception
            ' Any failure while filtering, loading or locking is shown as a message box. Filters
            ' already applied stay in place.
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' After an AutoFitRows pass over every row, each row with a non-Nothing value in column 1 is
    ''' remeasured with a TextBlock using that cell's font and wrapping. Its height becomes
    ''' Round(measured + 3). Example: a measured height of 37.6 gives Round(40.6) = 41. Rows whose
    ''' column-1 value is Nothing keep the AutoFitRows height.
    ''' </summary>
    Private Sub AutoFitAllRows(ByVal GcSpread As GcSpreadGrid)

        Dim rows As List(Of Integer) = Nothing
        Const padding As Double = 4

        Dim col As Integer = 1

        Try
            'すべて行縦幅UP
            For r As Integer = 0 To (GcSpread.RowCount - 1)
                If rows Is Nothing Then
                    rows = New List(Of Integer)()
                    rows.Clear()
                End If
                rows.Add(r)
            Next
            If rows IsNot Nothing AndAlso rows.Count > 0 Then
                GcSpread.AutoFitRows(rows)
            End If
            For r As Integer = 0 To (GcSpread.RowCount - 1)

                ' Only column 1 is measured, so the first measurement always replaces
                ' DefaultRowHeight. A short single-line text can therefore give a row lower than
                ' the default.
                Dim maxHeight As Double = GcSpread.DefaultRowHeight
                Dim firstCell = True
                Dim cellHeightFlug = True
                col = 1

                If GcSpread(r, col).Value IsNot Nothing Then
                    Dim tb As New TextBlock()
                    tb.Text = GcSpread(r, col).Text
                    ' Wrapping is copied only from a multiline TextCellType or from a
                    ' GeneralCellType. Other cell types are measured with the TextBlock's default
                    ' of no wrapping.
                    If TypeOf GcSpread(r, col).InheritedCellType Is TextCellType AndAlso
                               DirectCast(GcSpread(r, col).InheritedCellType, TextCellType).Multiline Then
                        tb.TextWrapping = DirectCast(GcSpread(r, col).InheritedCellType, TextCellType).TextWrapping
                    End If
                    If TypeOf GcSpread(r, col).InheritedCellType Is GeneralCellType Then
                        tb.TextWrapping = DirectCast(GcSpread(r, col).InheritedCellType, GeneralCellType).TextWrapping
                    End If

                    ' Each font property falls back to the grid's own value when the cell's
                    ' inherited style leaves it unset.
                    tb.FontFamily = If(GcSpread(r, col).InheritedStyle.FontFamily Is Nothing, GcSpread.FontFamily, GcSpread(r, col).InheritedStyle.FontFamily)
                    tb.FontSize = If(Not GcSpread(r, col).InheritedStyle.FontSize.HasValue, GcSpread.FontSize, GcSpread(r, col).InheritedStyle.FontSize.Value)
                    tb.FontStretch = If(Not GcSpread(r, col).InheritedStyle.FontStretch.HasValue, GcSpread.FontStretch, GcSpread(r, col).InheritedStyle.FontStretch).Value
                    tb.FontStyle = If(Not GcSpread(r, col).InheritedStyle.FontStyle.HasValue, GcSpread.FontStyle, GcSpread(r, col).InheritedStyle.FontStyle).Value
                    tb.FontWeight = If(Not GcSpread(r, col).InheritedStyle.FontWeight.HasValue, GcSpread.FontWeight, GcSpread(r, col).InheritedStyle.FontWeight).Value
                    ' Width is the column width minus the 4-unit padding, with unbounded height,
                    ' so DesiredSize.Height is the full height of the wrapped text.
                    tb.Measure(New Size(GcSpread.Columns(col).Width - padding, Double.PositiveInfinity))

                    If firstCell Then
                        maxHeight = tb.DesiredSize.Height
                        firstCell = False
                    End If

                    If (tb.DesiredSize.Height > maxHeight) Then
                        maxHeight = tb.DesiredSize.Height
                    End If
                    cellHeightFlug = False
                Else

                End If

                ' cellHeightFlug turns False only after a cell was measured, so unmeasured rows
                ' are not resized.
                If Not cellHeightFlug Then
                    GcSpread.Rows(r).Height = Math.Round(maxHeight + 3)
                End If

            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Fills a combo from text pieces separated by "[item]". A piece of the form "A[item表示値]B"
    ''' stores ID A and shows B. "A[item表示値]" shows A. A piece without the marker uses its text for
    ''' both. A leading "[item]" produces an empty first entry.
    ''' </summary>
    Private Sub SetComboboxCellItem(ByVal 設定値Item As String, ByRef comboboxcell As GrapeCity.Windows.SpreadGrid.ComboBoxCellType)
        '[item]１条１項[item]１条２項[item]１条３項[item]１条４項[item]１条５項[item]２条１項[item]３条１項[item]３条２項[item]３条３項

        '[item表示値]H[item]１条１項[item表示値]２[item]１条２項
        Try
            ' A Nothing 設定値Item throws at Contains. The exception is caught, and the cell gets no
            ' items.
            Dim strArray = Split(設定値Item, "[item]")
            If 設定値Item.Contains("[item表示値]") Then
                Dim comboSource As New List(Of combo)
                Dim strDisp As String = ""
                Dim strID As String = ""
                For Each strItem As String In strArray
                    If strItem.Contains("[item表示値]") Then
                        strDisp = Split(strItem, "[item表示値]")(1)
                        strID = Split(strItem, "[item表示値]")(0)
                        If String.IsNullOrEmpty(strDisp) Then
                            strDisp = strID
                        End If
                    Else
                        strDisp = strItem
                        strID = strItem
                    End If
                    Dim mc = New combo

                    mc.ID = strID
                    mc.Name = strDisp
                    comboSource.Add(mc)

                Next
                ' The cell stores the ID while showing Name, so the saved setting value is the ID
                ' part of each piece.
                comboboxcell.SelectedValuePath = "ID"
                comboboxcell.ContentPath = "Name"

                comboboxcell.ItemsSource = comboSource


            Else
                ' Without display markers, the same strings are both stored and shown.
                strArray = Split(設定値Item, "[item]")
                comboboxcell.ItemsSource = strArray
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds per-row editors whenever the view model reports a collection change. Only bound
    ''' rows are visited. Each row's 名称_ID selects its template, whose 設定Type (compared in lower
    ''' case) picks the cell type, and whose ユーザー編集不可 picks the lock state. Rows without a template
    ''' keep their previous cell type and lock.
    ''' </summary>
    Private Sub 施工パッケージ設定CollectionChanged(sender As Object, e As EventArgs)

        Dim mvm24 As ViewModel_施工パッケージ設定 = TryCast(Me.FindResource("vm施工P"), ViewModel_施工パッケージ設定)
        If mvm24 IsNot Nothing Then

            Dim boolReadOnly As Boolean = False

            For r As Integer = 0 To (Me.GcSpreadGrid_施工P設定.RowCount - 1)
                If Me.GcSpreadGrid_施工P設定.Rows(r).IsBound Then
                    Dim row_ID As String = Me.GcSpreadGrid_施工P設定.Cells(r, "名称_ID").Text

                    Dim mTemplate = mvm24.Get施工パッケージ設定テンプレート(row_ID)
                    If mTemplate IsNot Nothing Then
                        Select Case mTemplate.設定Type.ToLower
                            Case "checkbox"

                                Dim cobCell = New GrapeCity.Windows.SpreadGrid.CheckBoxCellType()
                                ' Without "[item]", the whole 設定値Item becomes the label, shown
                                ' through the wrapping template. With it, the second piece is the
                                ' label: "[item]有効" splits into "" and "有効", giving "有効".
                                If mTemplate.設定値Item Is Nothing OrElse Not mTemplate.設定値Item.Contains("[item]") Then
                                    cobCell.IsThreeState = False
                                    cobCell.Content = mTemplate.設定値Item
                                    Dim wrapDataTemplate = TryCast(Me.TryFindResource("WrappingTextTemplate"), DataTemplate)
                                    cobCell.ContentTemplate = wrapDataTemplate
                                Else


                                    cobCell.IsThreeState = False
                                    cobCell.Content = Split(mTemplate.設定値Item, "[item]")(1)

                                End If

                                Me.GcSpreadGrid_施工P設定.Cells(r, "設定値").CellType = cobCell
                            Case "combobox"
                                Dim cobCell = New GrapeCity.Windows.SpreadGrid.ComboBoxCellType()
                                ' A non-blank string for this row in 設定項目ComboItemリスト takes
                                ' precedence over the template's 設定値Item. When the row has no
                                ' dictionary entry, the template's items are used if they contain
                                ' "[item]".
                                If mvm24.設定項目ComboItemリスト IsNot Nothing AndAlso mvm24.設定項目ComboItemリスト.ContainsKey(row_ID) Then
                                    Dim itemListData As Object = mvm24.設定項目ComboItemリスト(row_ID)
                                    '施工パッケージ設定ComboListによる施工P設定リスト作成
                                    If itemListData IsNot Nothing AndAlso TypeOf itemListData Is String AndAlso Not String.IsNullOrWhiteSpace(itemListData) Then
                                        SetComboboxCellItem(itemListData, cobCell)
                                    Else
                                        SetComboboxCellItem(mTemplate.設定値Item, cobCell)

                                    End If
                                Else
                                    If mTemplate.設定値Item IsNot Nothing Then
                                        If mTemplate.設定値Item.Contains("[item]") Then
                                            SetComboboxCellItem(mTemplate.設定値Item, cobCell)
                                        ElseIf mTemplate.設定値Item.StartsWith("アイテムリスト参照") Then
                                            If mvm24.設定項目ComboItemリスト IsNot Nothing AndAlso mvm24.設定項目ComboItemリスト.ContainsKey(row_ID) Then

                                            End If

                                        ElseIf mTemplate.設定値Item.StartsWith("テーブル参照") Then
                                            Dim mStrData As New SkStringData
                                            Dim strTable = mStrData.PrmGet(mTemplate.設定値Item, "Table")
                                            Dim intHyouji = mStrData.PrmGet(mTemplate.設定値Item, "表示区分")
                                            If strTable = "T400" Then
                                                Dim strlistData As String = mStrData.PrmGet(mTemplate.設定値Item, "リストデータ")
                                            End If
                                        End If
                                    End If

                                End If

                                Me.GcSpreadGrid_施工P設定.Cells(r, "設定値").CellType = cobCell

                            Case "editablecombobox"
                                ' An editable combo takes a plain split list with no display-value
                                ' markers. IsEditable lets users type values outside the list.
                                Dim cobCell = New GrapeCity.Windows.SpreadGrid.ComboBoxCellType()

                                If mTemplate.設定値Item IsNot Nothing Then
                                    If mTemplate.設定値Item.Contains("[item]") Then
                                        Dim strArray = Split(mTemplate.設定値Item, "[item]")
                                        cobCell.ItemsSource = strArray
                                    ElseIf mTemplate.設定値Item.StartsWith("テーブル参照") Then
                                        Dim mStrData As New SkStringData
                                        Dim strTable = mStrData.PrmGet(mTemplate.設定値Item, "Table")
                                        Dim intHyouji = mStrData.PrmGet(mTemplate.設定値Item, "表示区分")
                                        If strTable = "T400" Then
                                            Dim strlistData As String = mStrData.PrmGet(mTemplate.設定値Item, "リストデータ")
                                        End If
                                    End If
                                End If

                                cobCell.IsEditable = True
                                Me.GcSpreadGrid_施工P設定.Cells(r, "設定値").CellType = cobCell

                            Case "radiobutton"
                                Dim groupCell = New GrapeCity.Windows.SpreadGrid.RadioGroupCellType()

                                Dim itemsdata() As String

                                If mTemplate.設定値Item IsNot Nothing Then
                                    ' Each "[item]" piece becomes one radio option. A leading
                                    ' "[item]" adds an empty option first.
                                    itemsdata = Split(mTemplate.設定値Item, "[item]")
                                End If
                                groupCell.ItemsSource = itemsdata

                                Me.GcSpreadGrid_施工P設定.Cells(r, "設定値").CellType = groupCell
                            Case "number", "数値"
                                Dim numbercell = New GrapeCity.Windows.SpreadGrid.NumberCellType
                                Dim SetteiItem = mTemplate.設定値Item
                                ' 最小値, 最大値 and NULL許可 are read from 設定値Item through
                                ' SkStringData.PrmGet. A bound that does not parse as Decimal
                                ' leaves the cell type's default.
                                Dim mStrData As New SkStringData
                                Dim numitem1 As Decimal
                                Dim mMinValue = mStrData.PrmGet(SetteiItem, "最小値")
                                If Decimal.TryParse(mMinValue, numitem1) Then
                                    numbercell.MinValue = numitem1
                                End If

                                Dim mMaxValue = mStrData.PrmGet(SetteiItem, "最大値")
                                Dim numitem2 As Decimal
                                If Decimal.TryParse(mMaxValue, numitem2) Then
                                    numbercell.MaxValue = numitem2
                                End If

                                ' "あり", "する" or "true", in any letter case, let the user clear the
                                ' number to null. Any other value keeps a number required.
                                Select Case mStrData.PrmGet(SetteiItem, "NULL許可").ToLower
                                    Case "あり", "する", "true"
                                        numbercell.AllowDeleteToNull = True
                                    Case Else
                                        numbercell.AllowDeleteToNull = False
                                End Select

                                ' Spin buttons are always shown and the drop-down button is
                                ' hidden, so values are changed by typing or stepping.
                                numbercell.SpinButtonVisibility = CellButtonVisibility.ShowAlways
                                numbercell.DropDownButtonVisibility = CellButtonVisibility.NotShown

                                Me.GcSpreadGrid_施工P設定.Cells(r, "設定値").CellType = numbercell
                            Case "date"
                                Dim datecell = New GrapeCity.Windows.SpreadGrid.DateTimeCellType()
                                Me.GcSpreadGrid_施工P設定.Cells(r, "設定値").CellType = datecell
                            Case "text", "文字列"
                                Dim txtCobCell = New GrapeCity.Windows.SpreadGrid.TextCellType()
                                txtCobCell.Multiline = True
                                txtCobCell.TextWrapping = TextWrapping.Wrap
                                Dim intHankaku As Integer = 0
                                ' MaxLength is set only for a positive 最大文字数. Zero or a negative
                                ' value leaves the length unlimited here.
                                If mTemplate.最大文字数 > 0 Then
                                    intHankaku = mTemplate.最大文字数
                                End If
                                If intHankaku > 0 Then
                                    txtCobCell.MaxLength = intHankaku
                                End If

                                Me.GcSpreadGrid_施工P設定.Cells(r, "設定値").CellType = txtCobCell

                            ' Matches the lower-cased type "parameterstringbuilder". The cell
                            ' shows its value through the ParameterStringBuilderDataTemplate
                            ' resource, and DirectCast throws if that resource is missing.
                            Case "ParameterStringBuilder".ToLower
                                Dim dtCobCell = New GrapeCity.Windows.SpreadGrid.DataTemplateCellType()
                                Dim listDatatmp = DirectCast(Me.FindResource("ParameterStringBuilderDataTemplate"), DataTemplate)
                                dtCobCell.DisplayElementTemplate = listDatatmp
                                Me.GcSpreadGrid_施工P設定.Cells(r, "設定値").CellType = dtCobCell

                            Case Else
                        End Select


                        ' Every branch assigns boolReadOnly, so nothing carries over from the
                        ' previous row. Example with Program_Mode 2: ユーザー編集不可 is editable for
                        ' Program_Kubu 9 and locked for Program_Kubu 4. 完全のみ許可 locks Program_Kubu
                        ' 3, 9, 15 and 18 in every mode. 全部のみ許可 is editable only with Program_Mode
                        ' 1.
                        Select Case mTemplate.ユーザー編集不可
                            Case Row_SetteiBase_編集モード.しない
                                boolReadOnly = False
                            Case Row_SetteiBase_編集モード.全部のみ許可
                                boolReadOnly = If(Global_Variable Is Nothing OrElse Global_Variable.Program_Mode <> 1, True, False)

                            Case Row_SetteiBase_編集モード.完全のみ許可
                                If Global_Variable Is Nothing Then
                                    boolReadOnly = True
                                Else
                                    Select Case Global_Variable.Program_Kubu
                                        Case 3, 9, 15, 18
                                            boolReadOnly = True
                                        Case Else
                                            boolReadOnly = False
                                    End Select

                                End If
                            Case Row_SetteiBase_編集モード.ユーザー編集不可
                                If Global_Variable Is Nothing Then
                                    boolReadOnly = True
                                ElseIf Global_Variable.Program_Mode = 1 Then
                                    boolReadOnly = False
                                Else
                                    Select Case Global_Variable.Program_Kubu
                                        Case 3, 9, 15, 18
                                            boolReadOnly = False
                                        Case Else
                                            boolReadOnly = True
                                    End Select
                                End If
                            Case Row_SetteiBase_編集モード.常に編集不可
                                boolReadOnly = True
                            Case Else
                                boolReadOnly = False
                        End Select

                        If boolReadOnly Then
                            Me.GcSpreadGrid_施工P設定.Cells(r, "設定値").Locked = boolReadOnly
                            ' Locked cells get a light gray background as a visual cue.
                            Me.GcSpreadGrid_施工P設定.Cells(r, "設定値").Background = Brushes.LightGray
                        Else
                            Me.GcSpreadGrid_施工P設定.Cells(r, "設定値").Locked = Nothing
                            ' An editable 全部のみ許可 cell gets the ReadOnlyCellBackGroudColor resource
                            ' as its background.
                            If mTemplate.ユーザー編集不可 = Row_SetteiBase_編集モード.全部のみ許可 Then
                                Dim myBrush = TryCast(Me.FindResource("ReadOnlyCellBackGroudColor"), SolidColorBrush)
                                Me.GcSpreadGrid_施工P設定.Cells(r, "設定値").Background = myBrush
                            Else

                                ' Clearing the background removes the gray or colored fill left by
                                ' an earlier pass of this handler.
                                Me.GcSpreadGrid_施工P設定.Cells(r, "設定値").Background = Nothing
                            End If

                        End If

                    End If

                End If
            Next

            ' Row heights are refitted after the cell types change, because new editors can change
            ' the text layout.
            Me.Dispatcher.BeginInvoke(
                New Action(Sub()
                               Me.GcSpreadGrid_施工P設定.AutoFitRows(Nothing)
                           End Sub),
                System.Windows.Threading.DispatcherPriority.Normal)

        End If
    End Sub

    ''' <summary>
    ''' Selecting a data row passes its 名称 text to the view model, which updates the group
    ''' description.
    ''' </summary>
    Private Sub GcSpreadGrid_施工P設定_SelectionChanged(sender As Object, e As EventArgs) Handles GcSpreadGrid_施工P設定.SelectionChanged
        Dim myRow = Me.GcSpreadGrid_施工P設定.ActiveRow
        If myRow IsNot Nothing AndAlso myRow.RowType = RowType.Data Then
            Dim strGCellText = Me.GcSpreadGrid_施工P設定.Cells(myRow.Index, "名称").Text
            If strGCellText IsNot Nothing Then
                Dim mvm24 As ViewModel_施工パッケージ設定 = TryCast(Me.FindResource("vm施工P"), ViewModel_施工パッケージ設定)
                mvm24.施工パッケージ設定グループ説明Update(strGCellText)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the width of the named column. A missing column, or a failure during the lookup, is
    ''' swallowed.
    ''' </summary>
    Public Sub Setパラメータセンタ設定一覧列幅(ByVal 列名 As String, dblWidth As Double)
        Try
            Dim mCol = Me.GcSpreadGrid_施工P設定.Columns(列名)
            If mCol IsNot Nothing Then
                mCol.Width = dblWidth
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Finds the first row whose 名称_ID equals the item's, scrolls it to the top and activates its
    ''' 名称 cell. This is queued at SystemIdle priority so it runs after pending layout. With no
    ''' match, nothing happens.
    ''' </summary>
    Public Sub Setパラメータセンタ設定(item As Row_Settei_Base)
        Dim rowIndex As Integer
        Try
            For r As Integer = 0 To (Me.GcSpreadGrid_施工P設定.RowCount - 1)
                If Me.GcSpreadGrid_施工P設定.Cells(r, "名称_ID").Value = item.名称_ID Then
                    rowIndex = r
                    Me.Dispatcher.BeginInvoke(
                        New Action(Sub()
                                       Me.GcSpreadGrid_施工P設定.ShowRow(rowIndex, GrapeCity.Windows.SpreadGrid.VerticalPosition.Top)
                                       Me.GcSpreadGrid_施工P設定.ActiveCellPosition = New GrapeCity.Windows.SpreadGrid.CellPosition(rowIndex, "名称")
                                   End Sub),
                        DispatcherPriority.SystemIdle)
                    ' Exit For keeps rowIndex fixed before the queued action reads it.
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Uses the active cell to find the clicked row. The row's Row_Settei_Base value reaches the
    ''' editor only when its template type is ParameterStringBuilder and its 設定値 cell holds a
    ''' Row_Settei_Base.
    ''' </summary>
    Private Sub ParameterStringBuilderButton_Click(sender As Object, e As RoutedEventArgs)
        'ParameterStringBuilderUC
        Dim obj As Object = Me.GcSpreadGrid_施工P設定.ActiveElement
        If obj IsNot Nothing AndAlso TypeOf (obj) Is GrapeCity.Windows.SpreadGrid.SpreadGridCellElement Then
            Dim myElement As GrapeCity.Windows.SpreadGrid.SpreadGridCellElement =
                TryCast(obj, GrapeCity.Windows.SpreadGrid.SpreadGridCellElement)
            Dim intRowIndex As Integer = myElement.Row
            ' A negative row index means the active cell is not a data row, so the click is
            ' ignored.
            If intRowIndex < 0 Then Exit Sub

            Dim str名称_ID = Me.GcSpreadGrid_施工P設定.Cells(intRowIndex, "名称_ID").Text

            If str名称_ID IsNot Nothing Then
                Dim mvm As ViewModel_施工パッケージ設定 = TryCast(Me.FindResource("vm施工P"), ViewModel_施工パッケージ設定)
                Dim mTemplate = mvm.Get施工パッケージ設定テンプレート(str名称_ID)


                If mTemplate IsNot Nothing AndAlso mTemplate.設定Type IsNot Nothing AndAlso mTemplate.設定Type.ToLower = "ParameterStringBuilder".ToLower Then
                    If mvm.ItemSettei_ViewModel IsNot Nothing AndAlso mvm.ItemSettei_ViewModel.ParameterStringBuilderUC IsNot Nothing Then
                        Dim cell = Me.GcSpreadGrid_施工P設定.Cells(intRowIndex, "設定値")
                        If cell IsNot Nothing AndAlso cell.Value IsNot Nothing AndAlso TypeOf cell.Value Is Row_Settei_Base Then
                            Dim settei_Base As Row_Settei_Base = TryCast(cell.Value, Row_Settei_Base)

                            ' ItemSettei_ViewModel was set to this control in Loaded, so the row
                            ' goes to this control's own editor.
                            CType(mvm.ItemSettei_ViewModel.ParameterStringBuilderUC, ParameterStringBuilderUC).Set設定(settei_Base)
                        End If
                    End If

                End If

            End If

        End If
    End Sub

End Class
