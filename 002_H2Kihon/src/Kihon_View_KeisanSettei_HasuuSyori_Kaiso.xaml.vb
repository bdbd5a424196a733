' Drives a WPF user control that lists setting nodes in Select_View_端数処理設定階層 and, for the node the
' user confirms, shows one of four panels and fills SpreadGrid grids whose cell editors are chosen
' row by row from the label text in column 0. The Loaded handler takes the
' Kihon_ViewModel_KeisanSettei from DataContext, builds its tree if needed, sizes and locks the
' grids, picks an initial node and subscribes to the view model's events. Before adding each
' handler it removes it, so repeated loads keep a single subscription. Each collection-changed
' handler walks the bound rows of its grid, replaces CellType on column 1 and sometimes column 2,
' and then raises short rows to the grid's default row height. Dispose unhooks handlers from the
' view model and the tree and then clears DataContext, so it must run while DataContext still
' holds the view model.
Imports System.Windows
Imports GrapeCity.Windows.SpreadGrid

Partial Public Class Kihon_View_KeisanSettei_HasuuSyori_Kaiso
    Inherits System.Windows.Controls.UserControl
    Implements IDisposable

    ''' <summary>
    ''' Logger read from the application-wide Properties bag under "filelog". TryCast leaves it
    ''' Nothing when the entry is missing or of another type, which is why each use checks it first.
    ''' Only the 内訳レベル設定 editor handlers write to it, as warnings with event id 0.
    ''' </summary>
    Private _myFilelog As SkClasses.Common.SkLog.SKFileLog = TryCast(System.Windows.Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)
    ''' <summary>
    ''' Sets layout defaults before any data arrives: three tree columns, the 内訳階層 panel collapsed
    ''' and a fixed 280 width for Option_設定項目. Loaded may later lower the column count to 1 or 2,
    ''' and ExColumnView_Kaisou_ConfirmValue can make Grid_内訳階層設定 visible again.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Select_View_端数処理設定階層.ColumnsCount = 3
        Grid_内訳階層設定.Visibility = Visibility.Collapsed
        Option_設定項目.Width = 280
    End Sub

    ''' <summary>
    ''' Hides the hierarchy area by giving its row definition zero height and collapsing
    ''' GridSplitter2, so the splitter cannot drag the area back open. Nothing in this class
    ''' restores either of them.
    ''' </summary>
    Public Sub 端数処理設定項目階層非表示()
        GridRowDef_端数処理設定階層.Height = New GridLength(0)
        GridSplitter2.Visibility = Visibility.Collapsed
    End Sub

    ''' <summary>
    ''' Shrinks the target column and its splitter to zero width and collapses three panels. The
    ''' panel visibilities do not last: a later ExColumnView_Kaisou_ConfirmValue sets Visible on
    ''' whichever panel matches the confirmed node, while the column widths stay at zero.
    ''' </summary>
    Public Sub DispMeisaiSyubetuOnly()
        GridSplitter1.Visibility = Visibility.Collapsed
        GridColDef_Splitter1.Width = New GridLength(0)
        GridColDef_端数処理対象.Width = New GridLength(0)

        Grid_内訳階層設定.Visibility = Visibility.Collapsed
        Grid_端数処理その他設定.Visibility = Visibility.Collapsed
        Grid_基礎単価端数処理設定.Visibility = Visibility.Collapsed

    End Sub

    ''' <summary>
    ''' The setup runs in a fixed order. The level combo source is prepared first, and the tree must
    ''' exist before it is bound. The option grid is then refreshed once directly, and an initial
    ''' node is pushed through ExColumnView_Kaisou_ConfirmValue so a panel shows before the user
    ''' clicks. Loaded can fire again when the control re-enters the visual tree, so every
    ''' subscription below is preceded by a RemoveHandler.
    ''' </summary>
    Private Sub Kihon_View_KeisanSettei_HasuuSyori_Kaiso_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' FindResource throws when the key is not found in this control or its ancestors, and
        ' CType fails if the resource is not a ComboBoxCellType. A LevelComboBoxCellType resource
        ' is therefore a precondition of loading.
        Dim worklvlComboBoxCel = CType(Me.FindResource("LevelComboBoxCellType"), ComboBoxCellType)
        If worklvlComboBoxCel IsNot Nothing Then
            ' The list is filled only while ItemsSource is still Nothing, so later loads reuse the
            ' first list instead of rebuilding it on the shared resource.
            If worklvlComboBoxCel.ItemsSource Is Nothing Then
                Dim lvllist As New List(Of combo)
                ' Builds ten items: ID 0 is "設定しない", and IDs 1 to 9 are named "0" to "8", one less
                ' than the ID. For example, ID 3 is displayed as "2". Because SelectedValuePath is
                ' "ID", the stored cell value is 3, not the displayed text.
                For lvlcount = 0 To 9
                    If lvlcount = 0 Then
                        lvllist.Add(New combo With {.ID = lvlcount,
                                                    .Name = "設定しない"})
                    Else
                        lvllist.Add(New combo With {.ID = lvlcount,
                                                    .Name = (lvlcount - 1).ToString})
                    End If
                Next
                worklvlComboBoxCel.SelectedValuePath = "ID"
                worklvlComboBoxCel.ItemsSource = lvllist
            End If
        End If
        ' Without a Kihon_ViewModel_KeisanSettei in DataContext, the tree is simply unbound and no
        ' events are hooked.
        Dim vm = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)
        If vm IsNot Nothing Then
            ' Builds the tree on first use; everything below treats TreeViewModel計算設定端数処理Root as
            ' non-null.
            If vm.TreeViewModel計算設定端数処理Root Is Nothing Then
                vm.CreatTreeViewModel計算設定端数処理_明細種別更新()
            End If
            ' The column count is decided in two steps: 明細区分 "明細プロパティ" drops it to 1, and then the
            ' mode check can overwrite it with 2. For example, that 明細区分 under Mode "明細種類別端数処理"
            ' ends with 2 columns, and under any other mode it ends with 1. Every other case keeps
            ' the constructor's 3.
            If vm.TreeViewModel計算設定端数処理Root.明細区分 = "明細プロパティ" Then
                Select_View_端数処理設定階層.ColumnsCount = 1
            End If
            Select Case vm.Mode
                Case "明細種類別端数処理", "明細種類別端数処理編集"
                    Select_View_端数処理設定階層.ColumnsCount = 2
                Case Else

            End Select
            ' createSSList runs after ItemsSource is assigned, the same order
            ' Select_View_端数処理設定階層ItemsSourceRefresh uses when it rebinds the tree.
            Select_View_端数処理設定階層.ItemsSource = vm.TreeViewModel計算設定端数処理Root.Children

            Select_View_端数処理設定階層.createSSList()
            ' Remove-then-add keeps exactly one subscription across repeated Loaded events.
            ' Removing a handler that is not attached does nothing in Visual Basic.
            RemoveHandler vm.Current端数処理詳細設定CollectionChanged, AddressOf Current端数処理詳細設定CollectionChanged
            AddHandler vm.Current端数処理詳細設定CollectionChanged, AddressOf Current端数処理詳細設定CollectionChanged

            RemoveHandler vm.端数処理設定OptionCollectionChanged, AddressOf 端数処理設定OptionCollectionChanged
            AddHandler vm.端数処理設定OptionCollectionChanged, AddressOf 端数処理設定OptionCollectionChanged


            ' Overwrites 端数処理前数値 with the fixed value 123.45678 on every load, discarding whatever
            ' the view model held.
            vm.端数処理前数値 = 123.45678D
            ' Both branches assign Locked explicitly, so a reload after IsReadOnly changes brings
            ' the grids in line with it. The option, detail and 内訳レベル grids always lock and unlock
            ' together.
            If vm.IsReadOnly Then
                Me.GcSpreadGrid_端数処理Option.Locked = True
                Me.GcSpreadGrid_端数処理設定_個別詳細.Locked = True
                Me.GcSpreadGrid_内訳レベル設定.Locked = True
            Else
                Me.GcSpreadGrid_端数処理Option.Locked = False
                Me.GcSpreadGrid_端数処理設定_個別詳細.Locked = False
                Me.GcSpreadGrid_内訳レベル設定.Locked = False
            End If
            ' Search requests raised by the view model arrive here and are turned into a tree
            ' selection by _vmKeisan_端数処理設定検索表示.
            RemoveHandler vm.端数処理設定検索表示, AddressOf Me._vmKeisan_端数処理設定検索表示
            AddHandler vm.端数処理設定検索表示, AddressOf Me._vmKeisan_端数処理設定検索表示

        Else
            ' Clearing ItemsSource keeps nodes from a previous DataContext out of the tree.
            Select_View_端数処理設定階層.ItemsSource = Nothing
        End If
        ' Picks the node shown first. In "明細プロパティ項目別" the root's first child is confirmed and
        ' ConfirmValue is never subscribed, so tree clicks do not switch panels in that mode. In
        ' the two 明細種類別 modes the first grandchild is confirmed when one exists. In every other
        ' mode no node is confirmed here, and panels change only on a tree click.
        If vm IsNot Nothing Then
            Select Case vm.Mode
                Case "明細プロパティ項目別"
                    ExColumnView_Kaisou_ConfirmValue(vm.TreeViewModel計算設定端数処理Root.Children(0))
                Case "明細種類別端数処理", "明細種類別端数処理編集"
                    ' Each level is checked for Nothing and for emptiness, so a tree without a
                    ' first grandchild skips the initial confirmation and keeps the constructor's
                    ' panel state.
                    If vm.TreeViewModel計算設定端数処理Root IsNot Nothing AndAlso
                       vm.TreeViewModel計算設定端数処理Root.Children IsNot Nothing AndAlso
                       vm.TreeViewModel計算設定端数処理Root.Children.Count > 0 Then
                        Dim firstvm = vm.TreeViewModel計算設定端数処理Root.Children(0)
                        If firstvm.Children IsNot Nothing AndAlso firstvm.Children.Count > 0 Then
                            ExColumnView_Kaisou_ConfirmValue(firstvm.Children(0))
                        End If

                    End If
                    ' Remove-then-add, so that after a second load each click is still confirmed
                    ' only once.
                    RemoveHandler Select_View_端数処理設定階層.ConfirmValue, AddressOf ExColumnView_Kaisou_ConfirmValue
                    AddHandler Select_View_端数処理設定階層.ConfirmValue, AddressOf ExColumnView_Kaisou_ConfirmValue
                Case Else
                    RemoveHandler Select_View_端数処理設定階層.ConfirmValue, AddressOf ExColumnView_Kaisou_ConfirmValue
                    AddHandler Select_View_端数処理設定階層.ConfirmValue, AddressOf ExColumnView_Kaisou_ConfirmValue
            End Select


        End If
        端数処理設定OptionCollectionChanged(Nothing, Nothing)
        ' Subscribed last, after the direct call above that refreshed the option grid from current
        ' data. That handler reads the grid and DataContext itself, so its Nothing arguments are
        ' harmless.
        If vm IsNot Nothing Then
            RemoveHandler vm.基礎単価端数処理設定CollectionChanged, AddressOf 基礎単価端数処理設定CollectionChanged
            AddHandler vm.基礎単価端数処理設定CollectionChanged, AddressOf 基礎単価端数処理設定CollectionChanged
        End If
    End Sub
    ''' <summary>
    ''' Called with the node the tree confirms, and from Loaded for the initial node. It first hands
    ''' the node to the view model through Set計算設定端数処理項目, then switches panels on 設定対象項目: "その他",
    ''' "基礎単価端数処理", "内訳レベル設定", or anything else. Each branch makes exactly one of the four panels
    ''' visible. It also gives exactly one of the four rows of Grid_端数処理設定 star height and sets the
    ''' rest to zero, so the visible panel fills the area. A value that is not a
    ''' TreeViewModel_計算設定_端数処理 is ignored.
    ''' </summary>
    Private Sub ExColumnView_Kaisou_ConfirmValue(ByVal value As SkClasses.Model.Collections.TreeView_Model)
        Dim vm = TryCast(value, TreeViewModel_計算設定_端数処理)
        Dim vmMain = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)
        If vm IsNot Nothing AndAlso vmMain IsNot Nothing Then
            vmMain.Set計算設定端数処理項目(vm)
            Select Case vm.設定対象項目
                Case "その他"
                    Grid_端数処理その他設定.Visibility = Visibility.Visible
                    Grid_内訳階層設定.Visibility = Visibility.Collapsed
                    Grid_端数処理設定_個別詳細.Visibility = Visibility.Collapsed
                    Grid_基礎単価端数処理設定.Visibility = Visibility.Collapsed

                    ' Row heights change together with the visibilities because a star row keeps
                    ' its share of space even when the panel in it is collapsed.
                    Grid_端数処理設定.RowDefinitions(0).Height = New GridLength(0)
                    Grid_端数処理設定.RowDefinitions(1).Height = New GridLength(0)
                    Grid_端数処理設定.RowDefinitions(2).Height = New GridLength(1, GridUnitType.Star)
                    Grid_端数処理設定.RowDefinitions(3).Height = New GridLength(0)

                    ' AutoFitRows is queued at Loaded priority so it runs after the layout pass
                    ' that measures the newly visible panel. Called directly, it would size rows
                    ' of a grid that was collapsed a moment ago.
                    Me.Dispatcher.BeginInvoke(New Action(Sub()
                                                             Me.GcSpreadGrid_端数処理Option.AutoFitRows()
                                                         End Sub),
                                              System.Windows.Threading.DispatcherPriority.Loaded)

                Case "基礎単価端数処理"
                    Grid_端数処理その他設定.Visibility = Visibility.Collapsed
                    Grid_内訳階層設定.Visibility = Visibility.Collapsed
                    Grid_端数処理設定_個別詳細.Visibility = Visibility.Collapsed
                    Grid_基礎単価端数処理設定.Visibility = Visibility.Visible

                    Grid_端数処理設定.RowDefinitions(0).Height = New GridLength(0)
                    Grid_端数処理設定.RowDefinitions(1).Height = New GridLength(0)
                    Grid_端数処理設定.RowDefinitions(2).Height = New GridLength(0)
                    Grid_端数処理設定.RowDefinitions(3).Height = New GridLength(1, GridUnitType.Star)
                Case "内訳レベル設定"
                    Grid_端数処理その他設定.Visibility = Visibility.Collapsed
                    Grid_内訳階層設定.Visibility = Visibility.Visible
                    Grid_端数処理設定_個別詳細.Visibility = Visibility.Collapsed
                    Grid_基礎単価端数処理設定.Visibility = Visibility.Collapsed

                    Grid_端数処理設定.RowDefinitions(0).Height = New GridLength(0)
                    Grid_端数処理設定.RowDefinitions(1).Height = New GridLength(1, GridUnitType.Star)
                    Grid_端数処理設定.RowDefinitions(2).Height = New GridLength(0)
                    Grid_端数処理設定.RowDefinitions(3).Height = New GridLength(0)

                Case Else
                    Grid_端数処理その他設定.Visibility = Visibility.Collapsed
                    Grid_内訳階層設定.Visibility = Visibility.Collapsed
                    Grid_端数処理設定_個別詳細.Visibility = Visibility.Visible
                    Grid_基礎単価端数処理設定.Visibility = Visibility.Collapsed


                    Grid_端数処理設定.RowDefinitions(0).Height = New GridLength(1, GridUnitType.Star)
                    Grid_端数処理設定.RowDefinitions(1).Height = New GridLength(0)
                    Grid_端数処理設定.RowDefinitions(2).Height = New GridLength(0)
                    Grid_端数処理設定.RowDefinitions(3).Height = New GridLength(0)

                    ' Only this branch touches Button_内訳レベル切替, and nothing in this class sets it
                    ' visible again. Once a node reaches this branch, the button stays collapsed
                    ' for the life of the control.
                    Me.Button_内訳レベル切替.Visibility = Visibility.Collapsed

            End Select
        End If
    End Sub
    ''' <summary>
    ''' Handles the view model's detail-collection event, taking the view model from sender rather
    ''' than DataContext. For every bound row it chooses an editor from the current node. 明細区分
    ''' "明細種類別" selects by row label and then by 設定ID. 設定ID "資材単価単位換算" and "週休２日の補正端数処理" each set
    ''' one editor on the whole of column 1. 明細区分 "数量率端数処理" gives every row a combo plus a column-2
    ''' template. Anything else selects by exact label.
    ''' </summary>
    Private Sub Current端数処理詳細設定CollectionChanged(sender As Object, e As EventArgs)
        Dim workCellType_明細数量 As ComboBoxCellType
        Dim workCellType_Copy As ComboBoxCellType
        Dim workCellType_小数端数処理 As ComboBoxCellType
        Dim vm = TryCast(sender, Kihon_ViewModel_KeisanSettei)
        If vm IsNot Nothing Then

            If vm.Current端数処理個別詳細設定Collection IsNot Nothing Then
                If Me.GcSpreadGrid_端数処理設定_個別詳細.ItemsSource IsNot Nothing Then
                    For i = 0 To Me.GcSpreadGrid_端数処理設定_個別詳細.RowCount - 1

                        ' IsBound skips rows with no data item behind them, so only rows from the
                        ' collection get editors.
                        If Me.GcSpreadGrid_端数処理設定_個別詳細.Rows(i).IsBound =
                                            True Then
                            ' The branch tests run in order and the first match wins. A node with
                            ' 明細区分 "明細種類別" never reaches the 設定ID tests below, whatever its 設定ID.
                            If vm.Current端数処理階層TreeViewModel IsNot Nothing AndAlso
                                    vm.Current端数処理階層TreeViewModel.明細区分 = "明細種類別" Then
                                ' Value is an Object, so the comparisons below are late-bound
                                ' string comparisons. A row whose label matches none of them falls
                                ' through to the 設定ID switch.
                                Dim value As Object = Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 0).Value
                                ' Exact labels are tested before 設定ID. A row labelled exactly
                                ' "小数端数処理" therefore always gets this setup and never reaches the
                                ' prefix test in the Case Else further down.
                                If value = "小数端数処理" Then

                                    ' Passes an empty 表示区分, so the list comes from
                                    ' Get_選択リスト端数処理Parameter("", "").
                                    workCellType_小数端数処理 = Get明細種類別小数端数処理ComboBoxCell(vm, "")
                                    Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 1).CellType = workCellType_小数端数処理


                                    ' The same column-2 setup recurs in several branches and in
                                    ' Set_GcSpreadGrid_端数処理設定_個別詳細_端数処理特殊: a DataTemplateCellType
                                    ' built from the 端数処理特殊 resources, with column 2 made visible.
                                    ' As with every FindResource call here, a missing key throws.
                                    Dim workTypeDataTemplate As New DataTemplateCellType
                                    Dim workDisptateDataTemplate As DataTemplate = CType(Me.FindResource("端数処理特殊DisplayDataTemplate"), DataTemplate)
                                    Dim workEditDataTemplate As DataTemplate = CType(Me.FindResource("端数処理特殊EditDataTemplate"), DataTemplate)

                                    ' The edit template is assigned as the display element, so the
                                    ' cell shows the editable layout even when it is not in edit
                                    ' mode.
                                    workTypeDataTemplate.DisplayElementTemplate = workEditDataTemplate
                                    ' PropertyChanged pushes every change in the template to the
                                    ' bound item at once, instead of waiting for the cell edit to
                                    ' be committed.
                                    workTypeDataTemplate.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged
                                    Me.GcSpreadGrid_端数処理設定_個別詳細.Columns(2).IsVisible = True
                                    Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 2).CellType = workTypeDataTemplate

                                ElseIf value = "諸雑費有効桁" Then

                                    ' Puts a "設定しない" item with Value -99 at index 0, ahead of the
                                    ' 端数処理有効桁数Items entries. The cell stores ValueToString while
                                    ' showing 名称. Column 2 is cleared so any earlier template
                                    ' there is removed.
                                    Dim workComboBoxCellType As New ComboBoxCellType

                                    Dim workList As New 端数処理有効桁数Items
                                    Dim workItem As New 端数処理桁数Parameter
                                    workItem.名称 = "設定しない"
                                    workItem.Value = -99
                                    workList.Insert(0, workItem)
                                    workComboBoxCellType.ItemsSource = workList
                                    workComboBoxCellType.SelectedValuePath = "ValueToString"
                                    workComboBoxCellType.ContentPath = "名称"
                                    workComboBoxCellType.IsEditable = False
                                    Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 1).CellType =
                                        workComboBoxCellType
                                    Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 2).CellType = Nothing
                                ElseIf value = "単位当たり計算の後に端数処理を行う" Then
                                    Dim workCellType As New CheckBoxCellType
                                    workCellType.IsThreeState = False
                                    workCellType.Content = ""
                                    Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 1).CellType = workCellType
                                    Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 2).CellType = Nothing

                                Else
                                    ' Labels not handled above are sorted by the node's 設定ID, so
                                    ' apart from the Case Else every row of one node gets the same
                                    ' kind of editor.
                                    Select Case vm.Current端数処理階層TreeViewModel.設定ID
                                        ' Items come from a new 明細数量端数処理ItemsList and are matched
                                        ' by 名称; column 2 is left as it was.
                                        Case "明細_数量"

                                            workCellType_明細数量 = New ComboBoxCellType
                                            Dim workItemTemplate As DataTemplate = CType(Me.FindResource("端数処理ComboItemTemplate"), DataTemplate)
                                            workCellType_明細数量.SelectedValuePath = "名称"
                                            workCellType_明細数量.ItemsSource = New 明細数量端数処理ItemsList
                                            workCellType_明細数量.ItemTemplate = workItemTemplate
                                            workCellType_明細数量.IsEditable = False
                                            workCellType_明細数量.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged
                                            Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 1).CellType = workCellType_明細数量
                                        ' Uses the view model's "明細_単価" list with the _combo item
                                        ' template. This list is matched on "Name" rather than 名称,
                                        ' so its items differ in shape from the 端数処理 parameter
                                        ' lists.
                                        Case "明細_単価"
                                            workCellType_Copy = New ComboBoxCellType
                                            Dim workItemTemplate_common As DataTemplate = CType(Me.FindResource("端数処理ComboItemTemplate_combo"), DataTemplate)
                                            workCellType_Copy.SelectedValuePath = "Name"
                                            workCellType_Copy.ItemsSource = vm.Get_選択リスト("明細_単価")
                                            workCellType_Copy.ItemTemplate = workItemTemplate_common
                                            workCellType_Copy.IsEditable = False
                                            workCellType_Copy.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged
                                            Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 1).CellType = workCellType_Copy
                                        ' Gets its list from Get_選択リスト端数処理Parameter with both
                                        ' arguments empty and then adds the shared column-2
                                        ' template, so this 設定ID edits two cells per row.
                                        Case "表題_単位当たり"
                                            Dim workCellType_金額copy As ComboBoxCellType = New ComboBoxCellType
                                            Dim workItemTemplate As DataTemplate = CType(Me.FindResource("端数処理ComboItemTemplate"), DataTemplate)
                                            Dim wyearList = vm.Get_選択リスト端数処理Parameter("", "")

                                            workCellType_金額copy.SelectedValuePath = "名称"
                                            workCellType_金額copy.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged

                                            workCellType_金額copy.ItemsSource = wyearList
                                            workCellType_金額copy.ItemTemplate = workItemTemplate
                                            workCellType_金額copy.IsEditable = False
                                            Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 1).CellType = workCellType_金額copy

                                            Dim workTypeDataTemplate As New DataTemplateCellType
                                            Dim workDisptateDataTemplate As DataTemplate = CType(Me.FindResource("端数処理特殊DisplayDataTemplate"), DataTemplate)
                                            Dim workEditDataTemplate As DataTemplate = CType(Me.FindResource("端数処理特殊EditDataTemplate"), DataTemplate)

                                            workTypeDataTemplate.DisplayElementTemplate = workEditDataTemplate
                                            workTypeDataTemplate.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged
                                            Me.GcSpreadGrid_端数処理設定_個別詳細.Columns(2).IsVisible = True
                                            Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 2).CellType = workTypeDataTemplate
                                        ' Three 設定ID values share one setup: the column-2
                                        ' template, plus a column-1 combo over the view model's
                                        ' "基礎単価・損料単価 明細種類別" list, stored by ID.
                                        Case "細目_基礎単価・損料単価", "別紙明細_基礎単価・損料単価", "代価表_基礎単価・損料単価"
                                            Dim workTypeDataTemplate As New DataTemplateCellType
                                            Dim workDisptateDataTemplate As DataTemplate = CType(Me.FindResource("端数処理特殊DisplayDataTemplate"), DataTemplate)
                                            Dim workEditDataTemplate As DataTemplate = CType(Me.FindResource("端数処理特殊EditDataTemplate"), DataTemplate)

                                            workTypeDataTemplate.DisplayElementTemplate = workEditDataTemplate
                                            workTypeDataTemplate.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged

                                            Me.GcSpreadGrid_端数処理設定_個別詳細.Columns(2).IsVisible = True
                                            Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 2).CellType = workTypeDataTemplate

                                            Dim workviewmodel As New Kihon_ViewModel_明細種類別端数処理
                                            Dim workComboBoxCellType As New ComboBoxCellType
                                            Dim workItemTemplate As DataTemplate = CType(Me.FindResource("端数処理ComboItemTemplate_combo"), DataTemplate)
                                            workComboBoxCellType.SelectedValuePath = "ID"
                                            workComboBoxCellType.ItemsSource = vm.Get_選択リスト("基礎単価・損料単価 明細種類別")
                                            workComboBoxCellType.ItemTemplate = workItemTemplate
                                            workComboBoxCellType.IsEditable = False
                                            workComboBoxCellType.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged
                                            Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 1).CellType = workComboBoxCellType
                                        ' This branch tests the displayed Text with StartsWith
                                        ' instead of an exact Value match, so labels that merely
                                        ' begin with "小数端数処理" or "諸雑費有効桁" are caught. Every other
                                        ' label gets the column-2 template and the
                                        ' Get端数処理Parameter list.
                                        Case Else
                                            If Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 0).Text.StartsWith("小数端数処理") Then

                                                workCellType_小数端数処理 = Get明細種類別小数端数処理ComboBoxCell(vm, "")
                                                Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 1).CellType = workCellType_小数端数処理


                                                Dim workTypeDataTemplate As New DataTemplateCellType
                                                Dim workDisptateDataTemplate As DataTemplate = CType(Me.FindResource("端数処理特殊DisplayDataTemplate"), DataTemplate)
                                                Dim workEditDataTemplate As DataTemplate = CType(Me.FindResource("端数処理特殊EditDataTemplate"), DataTemplate)

                                                workTypeDataTemplate.DisplayElementTemplate = workEditDataTemplate
                                                workTypeDataTemplate.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged
                                                Me.GcSpreadGrid_端数処理設定_個別詳細.Columns(2).IsVisible = True
                                                Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 2).CellType = workTypeDataTemplate
                                            ElseIf Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 0).Text.StartsWith("諸雑費有効桁") Then

                                                Dim workComboBoxCellType As New ComboBoxCellType

                                                Dim workList As New 端数処理有効桁数Items
                                                Dim workItem As New 端数処理桁数Parameter
                                                workItem.名称 = "設定しない"
                                                workItem.Value = -99
                                                workList.Insert(0, workItem)
                                                workComboBoxCellType.ItemsSource = workList
                                                workComboBoxCellType.SelectedValuePath = "ValueToString"
                                                workComboBoxCellType.ContentPath = "名称"
                                                workComboBoxCellType.IsEditable = False
                                                Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 1).CellType = workComboBoxCellType
                                                Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 2).CellType = Nothing
                                            Else


                                                Dim workTypeDataTemplate As New DataTemplateCellType
                                                Dim workDisptateDataTemplate As DataTemplate = CType(Me.FindResource("端数処理特殊DisplayDataTemplate"), DataTemplate)
                                                Dim workEditDataTemplate As DataTemplate = CType(Me.FindResource("端数処理特殊EditDataTemplate"), DataTemplate)

                                                workTypeDataTemplate.DisplayElementTemplate = workEditDataTemplate
                                                workTypeDataTemplate.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged
                                                Me.GcSpreadGrid_端数処理設定_個別詳細.Columns(2).IsVisible = True
                                                Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 2).CellType = workTypeDataTemplate

                                                ' A fresh Kihon_ViewModel_明細種類別端数処理 is created for
                                                ' each row only to read its Get端数処理Parameter list;
                                                ' no state carries over between rows.
                                                Dim workviewmodel As New Kihon_ViewModel_明細種類別端数処理
                                                Dim workComboBoxCellType As New ComboBoxCellType
                                                Dim workItemTemplate As DataTemplate = CType(Me.FindResource("端数処理ComboItemTemplate"), DataTemplate)
                                                workComboBoxCellType.SelectedValuePath = "名称"
                                                workComboBoxCellType.ItemsSource = workviewmodel.Get端数処理Parameter
                                                workComboBoxCellType.ItemTemplate = workItemTemplate
                                                workComboBoxCellType.IsEditable = False
                                                workComboBoxCellType.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged
                                                Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 1).CellType = workComboBoxCellType

                                            End If

                                    End Select
                                End If

                            ElseIf vm.Current端数処理階層TreeViewModel IsNot Nothing AndAlso
                                                vm.Current端数処理階層TreeViewModel.設定ID = "資材単価単位換算" Then

                                ' Assigned to Columns(1) rather than a single cell, so every row
                                ' of the column uses this editor, bound or not. The assignment
                                ' repeats for each bound row, and the last instance stays. Column
                                ' 2 visibility is not changed here.
                                Dim workCellType_common As New ComboBoxCellType
                                Dim workItemTemplate As DataTemplate = CType(Me.FindResource("端数処理ComboItemTemplate_combo"), DataTemplate)
                                workCellType_common.SelectedValuePath = "ID"
                                workCellType_common.ItemsSource = vm.Get_選択リスト("基礎単価・損料単価 明細単価端数処理")
                                workCellType_common.ItemTemplate = workItemTemplate
                                workCellType_common.IsEditable = False
                                Me.GcSpreadGrid_端数処理設定_個別詳細.Columns(1).CellType = workCellType_common


                            ElseIf vm.Current端数処理階層TreeViewModel IsNot Nothing AndAlso
                                vm.Current端数処理階層TreeViewModel.明細区分 = "数量率端数処理" Then
                                ' Every row of such a node gets the same pair: a 名称-keyed combo
                                ' over Get端数処理Parameter in column 1 and the shared template in
                                ' column 2.
                                Dim workviewmodel As New Kihon_ViewModel_明細種類別端数処理
                                Dim workComboBoxCellType As New ComboBoxCellType
                                Dim workItemTemplate As DataTemplate = CType(Me.FindResource("端数処理ComboItemTemplate"), DataTemplate)
                                workComboBoxCellType.SelectedValuePath = "名称"
                                workComboBoxCellType.ItemsSource = workviewmodel.Get端数処理Parameter
                                workComboBoxCellType.ItemTemplate = workItemTemplate
                                workComboBoxCellType.IsEditable = False
                                workComboBoxCellType.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged
                                Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 1).CellType = workComboBoxCellType

                                Dim workTypeDataTemplate As New DataTemplateCellType
                                Dim workDisptateDataTemplate As DataTemplate = CType(Me.FindResource("端数処理特殊DisplayDataTemplate"), DataTemplate)
                                Dim workEditDataTemplate As DataTemplate = CType(Me.FindResource("端数処理特殊EditDataTemplate"), DataTemplate)

                                workTypeDataTemplate.DisplayElementTemplate = workEditDataTemplate
                                workTypeDataTemplate.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged
                                Me.GcSpreadGrid_端数処理設定_個別詳細.Columns(2).IsVisible = True
                                Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 2).CellType = workTypeDataTemplate

                            ElseIf vm.Current端数処理階層TreeViewModel IsNot Nothing AndAlso
                                vm.Current端数処理階層TreeViewModel.設定ID = "週休２日の補正端数処理" Then
                                ' Also set on the whole column. "処理しない" is inserted at index 1, so
                                ' it appears second, after the first item of 端数処理ItemsWith有効桁.
                                Dim workComboBoxCellType As ComboBoxCellType = New ComboBoxCellType
                                Dim workItemTemplate As DataTemplate = CType(Me.FindResource("端数処理ComboItemTemplate"), DataTemplate)
                                workComboBoxCellType.SelectedValuePath = "名称"
                                Dim datalist As New 端数処理ItemsWith有効桁
                                Dim workParameter As New 端数処理Parameter
                                workParameter.名称 = "処理しない"
                                workParameter.端数処理方法 = "処理しない"
                                datalist.Insert(1, workParameter)
                                workComboBoxCellType.ItemsSource = datalist
                                workComboBoxCellType.ItemTemplate = workItemTemplate
                                workComboBoxCellType.IsEditable = False
                                workComboBoxCellType.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged
                                Me.GcSpreadGrid_端数処理設定_個別詳細.Columns(1).CellType = workComboBoxCellType

                            Else

                                ' Column 2 is hidden again for each row. In this branch only
                                ' Set_GcSpreadGrid_端数処理設定_個別詳細_端数処理特殊 shows it, so its final
                                ' visibility depends on which row is processed last.
                                Me.GcSpreadGrid_端数処理設定_個別詳細.Columns(2).IsVisible = False
                                ' From here the exact label in column 0 selects the editor; labels
                                ' not listed keep their current CellType.
                                Dim str = Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 0).Value
                                Select Case str
                                    Case "小数端数処理"

                                        Dim workComboBoxCellType As New ComboBoxCellType


                                        Dim workItemTemplate As DataTemplate = CType(Me.FindResource("端数処理ComboItemTemplate"), DataTemplate)
                                        Dim pageKubun As String
                                        Dim workList As List(Of 端数処理方法Parameter)

                                        ' Select Case True takes the first of the four substrings
                                        ' found in Current端数処理詳細設定明細集計区分, so the order of the
                                        ' cases decides ties. For example, a value containing
                                        ' "標準単価表" gives "422", and one containing none of the four
                                        ' gives "". The value must not be Nothing, because
                                        ' Contains is called on it.
                                        Select Case True

                                            Case vm.Current端数処理詳細設定明細集計区分.Contains("施工ﾊﾟｯｹｰｼﾞ単価表")
                                                pageKubun = "452"
                                            Case vm.Current端数処理詳細設定明細集計区分.Contains("標準単価表")
                                                pageKubun = "422"
                                            Case vm.Current端数処理詳細設定明細集計区分.Contains("特別単価表")
                                                pageKubun = "432"
                                            Case vm.Current端数処理詳細設定明細集計区分.Contains("機械運転")
                                                pageKubun = "442"
                                            Case Else
                                                pageKubun = ""
                                        End Select


                                        ' The row's own label goes in as the first argument and
                                        ' the page code as the second, so the list can vary both
                                        ' per label and per 明細集計区分.
                                        workList = vm.Get_選択リスト端数処理Parameter(Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 0).Value, pageKubun)

                                        workComboBoxCellType.SelectedValuePath = "名称"
                                        workComboBoxCellType.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged
                                        workComboBoxCellType.ItemsSource = workList
                                        workComboBoxCellType.ItemTemplate = workItemTemplate
                                        workComboBoxCellType.IsEditable = False
                                        Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 1).CellType = workComboBoxCellType
                                    Case "端数処理()"
                                        Dim workComboBoxCellType As New ComboBoxCellType
                                        Dim workItemTemplate As DataTemplate = CType(Me.FindResource("端数処理ComboItemTemplate"), DataTemplate)

                                        workComboBoxCellType.SelectedValuePath = "名称"
                                        workComboBoxCellType.ItemsSource = New 端数処理ItemsWith有効桁
                                        workComboBoxCellType.ItemTemplate = workItemTemplate
                                        workComboBoxCellType.IsEditable = False
                                        workComboBoxCellType.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged
                                    ' For these labels the list depends on Current端数処理詳細設定項目名. One
                                    ' combo is configured in the inner Select and assigned after
                                    ' it. Both spellings, "単位当り" and "単位当たり", are accepted, as are
                                    ' both spellings of the 金額 forms.
                                    Case "端数処理", "端数処理（賃料）"

                                        Dim workComboBoxCellType As New ComboBoxCellType
                                        Dim workItemTemplate As DataTemplate = CType(Me.FindResource("端数処理ComboItemTemplate"), DataTemplate)

                                        Select Case vm.Current端数処理詳細設定項目名
                                            Case "数量"

                                                workComboBoxCellType.SelectedValuePath = "名称"
                                                workComboBoxCellType.ItemsSource = New 明細数量端数処理ItemsList
                                                workComboBoxCellType.ItemTemplate = workItemTemplate
                                                workComboBoxCellType.IsEditable = False
                                                workComboBoxCellType.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged
                                            Case "単位当り", "単位当たり"

                                                workComboBoxCellType.SelectedValuePath = "名称"
                                                Dim datalist As New 端数処理ItemsWith有効桁
                                                Dim workParameter As New 端数処理Parameter
                                                workParameter.名称 = "処理しない"
                                                workParameter.端数処理方法 = "処理しない"
                                                ' Inserts "処理しない" as the second entry, as is done
                                                ' for the 週休２日 node.
                                                datalist.Insert(1, workParameter)
                                                workComboBoxCellType.ItemsSource = datalist
                                                workComboBoxCellType.ItemTemplate = workItemTemplate
                                                workComboBoxCellType.IsEditable = False
                                                workComboBoxCellType.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged
                                            Case "単位当たり金額", "単位当り金額"
                                                workComboBoxCellType.SelectedValuePath = "名称"
                                                workComboBoxCellType.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged
                                                workComboBoxCellType.ItemsSource = New 単位当り金額小数端数処理Items

                                                workComboBoxCellType.ItemTemplate = workItemTemplate
                                                workComboBoxCellType.IsEditable = False
                                            Case "単価"
                                                workComboBoxCellType.SelectedValuePath = "名称"

                                                workComboBoxCellType.ItemsSource = New 明細単価端数処理ItemsList
                                                workComboBoxCellType.ItemTemplate = workItemTemplate
                                                workComboBoxCellType.IsEditable = False
                                                workComboBoxCellType.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged
                                            ' When 明細集計区分 contains "内訳", 金額 rows get the
                                            ' two-column special setup instead. Continue For skips
                                            ' the assignment after this Select, which would
                                            ' otherwise replace that combo with the unconfigured
                                            ' one built here.
                                            Case "金額"
                                                If vm.Current端数処理詳細設定明細集計区分.Contains("内訳") Then
                                                    Me.Set_GcSpreadGrid_端数処理設定_個別詳細_端数処理特殊(i)
                                                    Continue For
                                                Else
                                                    workComboBoxCellType.SelectedValuePath = "名称"
                                                    workComboBoxCellType.ItemsSource = New 明細金額端数処理ItemsList
                                                    workComboBoxCellType.ItemTemplate = workItemTemplate
                                                    workComboBoxCellType.IsEditable = False
                                                    workComboBoxCellType.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged
                                                End If
                                            Case "合計金額"
                                                workComboBoxCellType.SelectedValuePath = "名称"
                                                Dim workItemList = New 表題合計金額明細単価端数処理ItemsList
                                                workComboBoxCellType.ItemsSource = workItemList
                                                workComboBoxCellType.ItemTemplate = workItemTemplate
                                                workComboBoxCellType.IsEditable = False
                                                workComboBoxCellType.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged
                                            Case Else
                                                workComboBoxCellType.SelectedValuePath = "名称"
                                                workComboBoxCellType.ItemsSource = New 端数処理ItemsList
                                                workComboBoxCellType.ItemTemplate = workItemTemplate
                                                workComboBoxCellType.IsEditable = False
                                                workComboBoxCellType.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged

                                        End Select

                                        ' Assigned after the inner Select so all 項目名 cases share
                                        ' one assignment.
                                        Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 1).CellType = workComboBoxCellType
                                    ' Stores ValueToString while showing 名称, so the cell value is
                                    ' the string form of the item's Value rather than its caption.
                                    Case "丸め桁"
                                        Dim workComboBoxCellType As New ComboBoxCellType
                                        workComboBoxCellType.SelectedValuePath = "ValueToString"
                                        workComboBoxCellType.ContentPath = "名称"
                                        workComboBoxCellType.ItemsSource = New 金額端数処理桁数Items
                                        workComboBoxCellType.IsEditable = False
                                        Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 1).CellType = workComboBoxCellType

                                    ' Unlike 丸め桁, both the stored value and the shown text are 名称.
                                    Case "有効桁"
                                        Dim workComboBoxCellType As New ComboBoxCellType
                                        workComboBoxCellType.SelectedValuePath = "名称"
                                        workComboBoxCellType.ContentPath = "名称"
                                        workComboBoxCellType.ItemsSource = New 端数処理有効桁数Items
                                        workComboBoxCellType.IsEditable = False
                                        Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 1).CellType = workComboBoxCellType

                                    ' The "設定しない" entry with Value -99 is prepended only when the
                                    ' node's 明細区分 is "A"; otherwise the list is exactly
                                    ' 端数処理有効桁数Items. In the 明細種類別 branch above, the entry is
                                    ' always prepended.
                                    Case "諸雑費有効桁"
                                        Dim workComboBoxCellType As New ComboBoxCellType

                                        Dim workList As New 端数処理有効桁数Items
                                        If vm.Current端数処理階層TreeViewModel IsNot Nothing AndAlso
                                            vm.Current端数処理階層TreeViewModel.明細区分 = "A" Then
                                            Dim workItem As New 端数処理桁数Parameter
                                            workItem.名称 = "設定しない"
                                            workItem.Value = -99
                                            workList.Insert(0, workItem)
                                        End If
                                        workComboBoxCellType.ItemsSource = workList
                                        workComboBoxCellType.SelectedValuePath = "ValueToString"
                                        workComboBoxCellType.ContentPath = "名称"
                                        workComboBoxCellType.IsEditable = False
                                        Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 1).CellType = workComboBoxCellType
                                    Case "端数処理方法"
                                        Dim workComboBoxCellType As New ComboBoxCellType
                                        workComboBoxCellType.ItemsSource = New 端数処理方法Items
                                        workComboBoxCellType.SelectedValuePath = "名称"
                                        workComboBoxCellType.ContentPath = "名称"
                                        workComboBoxCellType.IsEditable = False
                                        Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 1).CellType = workComboBoxCellType

                                    ' A plain two-state checkbox; its content is left at the cell
                                    ' type's default.
                                    Case "端数処理強制"
                                        Dim workComboBoxCellType As New CheckBoxCellType
                                        workComboBoxCellType.IsThreeState = False

                                        Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 1).CellType = workComboBoxCellType

                                    ' The row's label is passed to Get_選択リスト, so each of these two
                                    ' labels gets its own list, stored by ID.
                                    Case "ユニット経費端数処理", "基礎単価・損料単価 明細単価端数処理"
                                        Dim workComboBoxCellType As New ComboBoxCellType
                                        Dim workItemTemplate As DataTemplate = CType(Me.FindResource("端数処理ComboItemTemplate_combo"), DataTemplate)

                                        workComboBoxCellType.SelectedValuePath = "ID"
                                        workComboBoxCellType.ItemsSource = vm.Get_選択リスト(Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 0).Value)
                                        workComboBoxCellType.ItemTemplate = workItemTemplate
                                        workComboBoxCellType.IsEditable = False
                                        Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 1).CellType = workComboBoxCellType

                                    ' Same editor as the option grid's 被集計率計算端数処理 row:
                                    ' 端数処理ItemsList matched by 名称.
                                    Case "被集計率計算端数処理"

                                        Dim workComboBoxCellType As New ComboBoxCellType
                                        Dim workItemTemplate As DataTemplate = CType(Me.FindResource("端数処理ComboItemTemplate"), DataTemplate)
                                        workComboBoxCellType.ItemTemplate = workItemTemplate
                                        workComboBoxCellType.SelectedValuePath = "名称"
                                        workComboBoxCellType.ItemsSource = New 端数処理ItemsList
                                        workComboBoxCellType.ItemTemplate = workItemTemplate
                                        workComboBoxCellType.IsEditable = False
                                        workComboBoxCellType.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged
                                        Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 1).CellType = workComboBoxCellType

                                    ' Two-state checkbox for this label; unlike the next case,
                                    ' column 2 is not cleared.
                                    Case "明細単価表算定単位当たり"

                                        Dim workCellType As New CheckBoxCellType
                                        workCellType.IsThreeState = False
                                        Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 1).CellType = workCellType

                                    Case "単位当たり計算の後に端数処理を行う"
                                        Dim workCellType_common As New CheckBoxCellType

                                        workCellType_common.IsThreeState = False
                                        workCellType_common.Content = ""

                                        Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 1).CellType = workCellType_common
                                        Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 2).CellType = Nothing

                                    ' The only editable combo in this control: the user may type
                                    ' text as well as pick from the "キーワード" list.
                                    Case "キーワード"

                                        Dim workCellType As New ComboBoxCellType
                                        workCellType.IsEditable = True
                                        workCellType.ItemsSource = vm.Get_選択リスト("キーワード")
                                        workCellType.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged

                                        Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 1).CellType = workCellType
                                        Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(i, 2).CellType = Nothing

                                End Select
                            End If

                        End If

                    Next

                    '行の高さ設定
                    For Each rdata As Row In Me.GcSpreadGrid_端数処理設定_個別詳細.Rows
                        ' Rows shorter than DefaultRowHeight are raised to it, and taller rows are
                        ' kept. For example, with a default of 24, a row at 18 becomes 24 and a
                        ' row at 40 stays at 40. This pass covers every row, bound or not.
                        If rdata.Height < Me.GcSpreadGrid_端数処理設定_個別詳細.DefaultRowHeight Then
                            rdata.Height = Me.GcSpreadGrid_端数処理設定_個別詳細.DefaultRowHeight
                        End If
                    Next
                End If

            End If
        End If

    End Sub
    ''' <summary>
    ''' Sets the editor pair for 金額 rows when 明細集計区分 contains "内訳": the shared column-2 template,
    ''' and a 名称-keyed column-1 combo over Get端数処理ParameterWithOut設定しない. The other branches use the
    ''' Get端数処理Parameter list instead. Column 2 is made visible as a side effect.
    ''' </summary>
    Private Sub Set_GcSpreadGrid_端数処理設定_個別詳細_端数処理特殊(ByVal intRow As Integer)
        Dim workTypeDataTemplate As New DataTemplateCellType
        Dim workDisptateDataTemplate As DataTemplate = CType(Me.FindResource("端数処理特殊DisplayDataTemplate"), DataTemplate)
        Dim workEditDataTemplate As DataTemplate = CType(Me.FindResource("端数処理特殊EditDataTemplate"), DataTemplate)

        workTypeDataTemplate.DisplayElementTemplate = workEditDataTemplate
        workTypeDataTemplate.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged
        Me.GcSpreadGrid_端数処理設定_個別詳細.Columns(2).IsVisible = True
        Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(intRow, 2).CellType = workTypeDataTemplate


        Dim workviewmodel As New Kihon_ViewModel_明細種類別端数処理
        Dim workComboBoxCellType As New ComboBoxCellType
        Dim workItemTemplate As DataTemplate = CType(Me.FindResource("端数処理ComboItemTemplate"), DataTemplate)
        workComboBoxCellType.SelectedValuePath = "名称"
        workComboBoxCellType.ItemsSource = workviewmodel.Get端数処理ParameterWithOut設定しない
        workComboBoxCellType.ItemTemplate = workItemTemplate
        workComboBoxCellType.IsEditable = False
        workComboBoxCellType.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged
        Me.GcSpreadGrid_端数処理設定_個別詳細.Cells(intRow, 1).CellType = workComboBoxCellType

    End Sub

    ''' <summary>
    ''' Sets editors for the option grid by the exact label in column 0. It ignores sender and e, so
    ''' Loaded can call it with Nothing, and it reads the view model from DataContext. Rows whose
    ''' label matches none of the tests keep their current CellType. After the loop, rows are
    ''' auto-fitted and then floored at the default height.
    ''' </summary>
    Private Sub 端数処理設定OptionCollectionChanged(sender As Object, e As EventArgs)
        Dim vm = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)

        If Me.GcSpreadGrid_端数処理Option.ItemsSource IsNot Nothing Then
            ' Read from this control's own Resources with TryCast, so a missing entry gives
            ' Nothing instead of an exception. It becomes the ContentTemplate of every checkbox
            ' built below.
            Dim contentTemplate = TryCast(Me.Resources("WrappingTextTemplate"), System.Windows.DataTemplate)
            For i = 0 To Me.GcSpreadGrid_端数処理Option.RowCount - 1
                If Me.GcSpreadGrid_端数処理Option.Rows(i).IsBound = True Then
                    Dim 項目名 = Me.GcSpreadGrid_端数処理Option.Cells(i, 0).Value
                    ' Radio groups take their items from Get_選択リスト, keyed by the label itself; the
                    ' stored value is ID and the caption is Name.
                    If 項目名 = "マイナス金額端数処理" Then
                        Dim workRadioGroupCellType As New RadioGroupCellType
                        workRadioGroupCellType.ItemsSource = vm.Get_選択リスト(Me.GcSpreadGrid_端数処理Option.Cells(i, 0).Value)
                        workRadioGroupCellType.SelectedValuePath = "ID"
                        workRadioGroupCellType.DisplayMemberPath = "Name"
                        Me.GcSpreadGrid_端数処理Option.Cells(i, 1).CellType = workRadioGroupCellType

                    ElseIf 項目名 = "諸雑費端数処理" Then
                        Dim workCellTypeRitu As New CheckBoxCellType
                        workCellTypeRitu.IsThreeState = False
                        ' The content contains a vbCrLf, so the caption shows on two lines inside
                        ' the checkbox.
                        workCellTypeRitu.Content = "諸雑費が決まった率の場合「率のみ」で計算する。" & vbCrLf &
"チェックなしは「率+端数処理」で計算する。"
                        workCellTypeRitu.ContentTemplate = contentTemplate
                        Me.GcSpreadGrid_端数処理Option.Cells(i, 1).CellType = workCellTypeRitu

                    ElseIf 項目名 = "諸雑費端数処理計算対象" OrElse 項目名 = "諸雑費端数処理対象" Then
                        Dim workRadioGroupCellType As New RadioGroupCellType
                        workRadioGroupCellType.ItemsSource = vm.Get_選択リスト(Me.GcSpreadGrid_端数処理Option.Cells(i, 0).Value)
                        workRadioGroupCellType.SelectedValuePath = "ID"
                        workRadioGroupCellType.DisplayMemberPath = "Name"
                        Me.GcSpreadGrid_端数処理Option.Cells(i, 1).CellType = workRadioGroupCellType

                    ElseIf 項目名 = "諸雑費端数処理計上" Then
                        Dim workCellTypeKeijyou As New CheckBoxCellType
                        workCellTypeKeijyou.IsThreeState = False
                        workCellTypeKeijyou.Content = "合計金額の1円の桁が0になるように、諸雑費を1～10円で計上する。"
                        workCellTypeKeijyou.ContentTemplate = contentTemplate
                        Me.GcSpreadGrid_端数処理Option.Cells(i, 1).CellType = workCellTypeKeijyou
                    ElseIf 項目名 = "ユニット経費端数処理" OrElse 項目名 = "基礎単価・損料単価 明細単価端数処理" Then
                        Dim workComboBoxCellType As New ComboBoxCellType
                        Dim workItemTemplate As DataTemplate = CType(Me.FindResource("端数処理ComboItemTemplate_combo"), DataTemplate)

                        workComboBoxCellType.SelectedValuePath = "ID"
                        workComboBoxCellType.ItemsSource = vm.Get_選択リスト(Me.GcSpreadGrid_端数処理Option.Cells(i, 0).Value)
                        workComboBoxCellType.ItemTemplate = workItemTemplate
                        workComboBoxCellType.IsEditable = False
                        Me.GcSpreadGrid_端数処理Option.Cells(i, 1).CellType = workComboBoxCellType

                    ElseIf 項目名 = "被集計率計算端数処理" Then

                        Dim workComboBoxCellType As New ComboBoxCellType
                        Dim workItemTemplate As DataTemplate = CType(Me.FindResource("端数処理ComboItemTemplate"), DataTemplate)
                        workComboBoxCellType.ItemTemplate = workItemTemplate
                        workComboBoxCellType.SelectedValuePath = "名称"
                        workComboBoxCellType.ItemsSource = New 端数処理ItemsList
                        workComboBoxCellType.ItemTemplate = workItemTemplate
                        workComboBoxCellType.IsEditable = False
                        workComboBoxCellType.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged
                        Me.GcSpreadGrid_端数処理Option.Cells(i, 1).CellType = workComboBoxCellType

                    ElseIf 項目名 = "諸雑費数量ゼロ表題金額端数処理" Then
                        Dim workCellTypeKeijyou As New CheckBoxCellType
                        workCellTypeKeijyou.IsThreeState = False
                        workCellTypeKeijyou.Content = "諸雑費の数量が0の時は表題金額を端数処理しない。"
                        workCellTypeKeijyou.ContentTemplate = contentTemplate
                        Me.GcSpreadGrid_端数処理Option.Cells(i, 1).CellType = workCellTypeKeijyou
                    ElseIf 項目名 = "合計金額諸雑費処理" Then
                        Dim workCellTypeKeijyou As New CheckBoxCellType
                        workCellTypeKeijyou.IsThreeState = False
                        workCellTypeKeijyou.Content = "合計金額端数処理の差額を諸雑費に反映させない。"
                        workCellTypeKeijyou.ContentTemplate = contentTemplate
                        Me.GcSpreadGrid_端数処理Option.Cells(i, 1).CellType = workCellTypeKeijyou
                    ElseIf 項目名 = "算定単位当り" Then
                        Dim workCellTypeKeijyou As New CheckBoxCellType
                        workCellTypeKeijyou.IsThreeState = False
                        workCellTypeKeijyou.Content = "算定単位当りの金額が１円未満の場合は、１円で計上する。"
                        workCellTypeKeijyou.ContentTemplate = contentTemplate
                        Me.GcSpreadGrid_端数処理Option.Cells(i, 1).CellType = workCellTypeKeijyou
                    ElseIf 項目名 = "諸雑費合計額" Then
                        ' In Mode "明細" this checkbox is three-state, so the cell can hold an
                        ' undetermined value besides checked and unchecked. In other modes, or
                        ' without a view model, it is two-state.
                        Dim workCellTypeKeijyou As New CheckBoxCellType
                        With workCellTypeKeijyou
                            If vm IsNot Nothing AndAlso vm.Mode = "明細" Then
                                .IsThreeState = True
                            Else
                                .IsThreeState = False
                            End If

                            .Content = "「率＋端数処理」は諸雑費行までの合計額で端数処理をする。"
                            .ContentTemplate = contentTemplate
                        End With
                        Me.GcSpreadGrid_端数処理Option.Cells(i, 1).CellType = workCellTypeKeijyou
                    ElseIf 項目名 = "諸雑費行「率または端数処理」までの合計額" Then
                        Dim workCellTypeKeijyou As New CheckBoxCellType
                        With workCellTypeKeijyou
                            If vm IsNot Nothing AndAlso vm.Mode = "明細" Then
                                .IsThreeState = True
                            Else
                                .IsThreeState = False
                            End If

                            .Content = "「率または端数処理」は諸雑費行までの合計額で端数処理をする。"
                            .ContentTemplate = contentTemplate
                        End With
                        Me.GcSpreadGrid_端数処理Option.Cells(i, 1).CellType = workCellTypeKeijyou


                    End If
                End If

            Next
            ' AutoFitRows runs before the height floor so wrapped captions can grow their rows,
            ' and any row auto-fitted below DefaultRowHeight is then raised back.
            Me.GcSpreadGrid_端数処理Option.AutoFitRows()

            '行の高さ設定
            For Each rdata As Row In Me.GcSpreadGrid_端数処理Option.Rows
                If rdata.Height < Me.GcSpreadGrid_端数処理Option.DefaultRowHeight Then
                    rdata.Height = Me.GcSpreadGrid_端数処理Option.DefaultRowHeight
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Builds two combo types once and shares them across rows. Rows labelled "土木工事標準単価" or
    ''' "単価表明細、補正有り" get the "土木工事標準単価端数処理" list, and every other row gets the "基礎単価・損料単価 明細単価端数処理"
    ''' list. Both store ID and use the _combo template. Without a view model nothing changes, and
    ''' with no rows the loop does not run.
    ''' </summary>
    Private Sub 基礎単価端数処理設定CollectionChanged(sender As Object, e As EventArgs)
        Dim vm = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)
        If vm IsNot Nothing Then
            Dim workCellType As New ComboBoxCellType
            Dim workItemTemplate As DataTemplate = CType(Me.FindResource("端数処理ComboItemTemplate_combo"), DataTemplate)
            workCellType.SelectedValuePath = "ID"
            workCellType.ItemsSource = vm.Get_選択リスト("基礎単価・損料単価 明細単価端数処理")

            workCellType.ItemTemplate = workItemTemplate
            workCellType.IsEditable = False
            Dim workCellType_土木工事標準単価 As New ComboBoxCellType
            workCellType_土木工事標準単価.SelectedValuePath = "ID"
            workCellType_土木工事標準単価.ItemsSource = vm.Get_選択リスト("土木工事標準単価端数処理")

            workCellType_土木工事標準単価.ItemTemplate = workItemTemplate
            workCellType_土木工事標準単価.IsEditable = False

            For i = 0 To Me.GcSpreadGrid_基礎単価端数処理.RowCount - 1
                Dim title = Me.GcSpreadGrid_基礎単価端数処理.Cells(i, 0).Value
                If title = "土木工事標準単価" OrElse title = "単価表明細、補正有り" Then
                    Me.GcSpreadGrid_基礎単価端数処理.Cells(i, 1).CellType = workCellType_土木工事標準単価
                Else
                    Me.GcSpreadGrid_基礎単価端数処理.Cells(i, 1).CellType = workCellType
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Opens the 内訳レベル dialog modally with the current view model, so this handler returns only
    ''' after the dialog closes. Without a view model it does nothing.
    ''' </summary>
    Private Sub Button_UtiwakeLevelChange_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        Dim vm = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)
        If vm IsNot Nothing Then
            Dim wform As New Kihon_View_KeisanSettei_UtiwakeLevel(vm)
            wform.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' sender is expected to be the node to find. FindList searches the tree's ItemsSource by that
    ''' node's _HyoujyunUser and _ID, and the matches become the tree's _selectedNodeList.
    ''' SS_MouseDown_TOP is then handed that list, as if the user had clicked.
    ''' </summary>
    Private Sub _vmKeisan_端数処理設定検索表示(sender As Object, e As EventArgs)
        If sender IsNot Nothing Then
            Dim vm = TryCast(sender, TreeViewModel_計算設定_端数処理)
            Dim findlist As New SkClasses.Model.Collections.TreeView_Model_List
            Me.Select_View_端数処理設定階層._selectedNodeList = findlist.FindList(Me.Select_View_端数処理設定階層.ItemsSource, vm._HyoujyunUser, vm._ID)
            Select_View_端数処理設定階層.SS_MouseDown_TOP(Me.Select_View_端数処理設定階層._selectedNodeList)
        End If
    End Sub
    ''' <summary>
    ''' Rebinds the tree to the root's children and rebuilds its list, in the same order as Loaded.
    ''' It needs a view model with a built tree in DataContext.
    ''' </summary>
    Private Sub Select_View_端数処理設定階層ItemsSourceRefresh()
        Dim vm = TryCast(DataContext, Kihon_ViewModel_KeisanSettei)
        Select_View_端数処理設定階層.ItemsSource = vm.TreeViewModel計算設定端数処理Root.Children
        Select_View_端数処理設定階層.createSSList()
    End Sub
#Region "IDisposable Support"
    ''' <summary>
    ''' Makes a second Dispose call do nothing.
    ''' </summary>
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ''' <summary>
    ''' リソースの後始末をする（ただしデストラクタでは行わない）
    ''' </summary>
    ''' <param name="disposing">disposeメソッドが直接呼ばれた場合にはTrue</param>
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Handlers are removed before DataContext is cleared because the view model is reached
        ' through DataContext; clearing first would leave its events referencing this control. The
        ' tree's ConfirmValue is unhooked whether or not a view model exists.
        If Not Me.disposedValue Then
            'マネージ
            If disposing Then
                ' 他の状態を破棄します (マネージ オブジェクト)。
                Dim vm = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)
                If vm IsNot Nothing Then
                    RemoveHandler vm.Current端数処理詳細設定CollectionChanged, AddressOf Current端数処理詳細設定CollectionChanged
                    RemoveHandler vm.端数処理設定OptionCollectionChanged, AddressOf 端数処理設定OptionCollectionChanged
                    RemoveHandler vm.端数処理設定検索表示, AddressOf Me._vmKeisan_端数処理設定検索表示
                End If
                RemoveHandler Select_View_端数処理設定階層.ConfirmValue, AddressOf ExColumnView_Kaisou_ConfirmValue
                Me.DataContext = Nothing
            End If
        End If
        ' Set whether or not disposing is True, so any later call, including one with True, does
        ' nothing.
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' リソースの後始末をする
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' クリーンアップ コードは上の Dispose(disposing As Boolean) に記述します。
        Dispose(True)
        ' Part of the standard dispose pattern: tells the runtime not to run a finalizer for this
        ' instance.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "親子入れ子計算"
    Private Sub 特殊端数処理button_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        ' 条件付端数処理: the 条件式 of the setting row selected in 個別詳細 is edited in the
        ' 条件付端数処理設定 dialog (Kihon_View_特殊端数処理設定) and written back on OK.
        Dim vm = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)
        ' Without a view model or a detail collection there is no row to edit.
        If vm Is Nothing OrElse vm.Current端数処理個別詳細設定Collection Is Nothing Then Exit Sub
        ' ActiveRowIndex is used directly as an index into the collection, which relies on the
        ' grid rows being in collection order. A negative index or one past the end exits without
        ' opening the dialog.
        Dim idx As Integer = Me.GcSpreadGrid_端数処理設定_個別詳細.ActiveRowIndex
        If idx < 0 OrElse idx >= vm.Current端数処理個別詳細設定Collection.Count Then Exit Sub
        Dim row As Row_KeisanSettei_Meisai = vm.Current端数処理個別詳細設定Collection(idx)

        ' The dialog follows the view model's IsReadOnly and starts from the row's current 条件式.
        Dim dlg As New Kihon_View_特殊端数処理設定
        dlg.Is詳細設定ReadOnly = vm.IsReadOnly
        dlg.端数処理設定Value = row.条件式
        ' 条件式 is written back only when ShowDialog returns True; cancelling or closing leaves the
        ' row untouched.
        If dlg.ShowDialog() = True Then row.条件式 = dlg.端数処理設定Value
    End Sub
#End Region

#Region "内訳レベル設定 Private Function"

    ''' <summary>
    ''' Builds the 名称-keyed combo for 小数端数処理 rows from Get_選択リスト端数処理Parameter, with an empty first
    ''' argument and 表示区分 as the second; both callers pass "". The Catch only rethrows, so any
    ''' failure reaches the caller with its stack trace intact. A missing template key also reaches
    ''' the caller, because FindResource runs before the Try.
    ''' </summary>
    Private Function Get明細種類別小数端数処理ComboBoxCell(ByVal viewmodelKeisanSettei As Kihon_ViewModel_KeisanSettei,
                                                        ByVal 表示区分 As String) As ComboBoxCellType
        Dim workComboBoxCellType As New ComboBoxCellType

        Dim workItemTemplate As DataTemplate =
            CType(Me.FindResource("端数処理ComboItemTemplate"), DataTemplate)
        Try
            Dim workList As List(Of 端数処理方法Parameter) = viewmodelKeisanSettei.Get_選択リスト端数処理Parameter("", 表示区分)
            workComboBoxCellType.SelectedValuePath = "名称"
            workComboBoxCellType.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged
            workComboBoxCellType.ItemsSource = workList
            workComboBoxCellType.ItemTemplate = workItemTemplate
            workComboBoxCellType.IsEditable = False

        Catch ex As Exception
            Throw
        End Try

        Return workComboBoxCellType
    End Function
#End Region

#Region "内訳レベル設定 Event"

    ''' <summary>
    ''' Acts only when the active column is 1. It hooks the combo editor's SelectionChanged to
    ''' commit at once and its Unloaded to unhook both handlers. Removing each handler first keeps
    ''' one subscription if the same editor element is shown again. Errors are logged as warnings,
    ''' not rethrown.
    ''' </summary>
    Private Sub GcSpreadGrid_内訳レベル設定_EditElementShowing(sender As Object, e As EditElementShowingEventArgs) Handles GcSpreadGrid_内訳レベル設定.EditElementShowing
        Try
            Dim publicCurrentColumnIndex = Me.GcSpreadGrid_内訳レベル設定.ActiveColumnIndex

            If publicCurrentColumnIndex <> 1 Then Exit Sub

            Dim combo = TryCast(e.EditElement, Editors.ComboBoxEditElement)
            If combo IsNot Nothing Then
                RemoveHandler combo.SelectionChanged, AddressOf GcSpreadGrid_内訳レベル設定ComboBox_SelectionChanged
                AddHandler combo.SelectionChanged, AddressOf GcSpreadGrid_内訳レベル設定ComboBox_SelectionChanged
                RemoveHandler combo.Unloaded, AddressOf GcSpreadGrid_内訳レベル設定ComboBox_Unloaded
                AddHandler combo.Unloaded, AddressOf GcSpreadGrid_内訳レベル設定ComboBox_Unloaded
            End If
        Catch ex As Exception
            If _myFilelog IsNot Nothing Then
                _myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 0)
            End If
        End Try
    End Sub

    Private Sub GcSpreadGrid_内訳レベル設定ComboBox_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        Try

            ' Committing on selection writes the chosen level to the cell immediately, without
            ' waiting for the user to leave the cell.
            Me.GcSpreadGrid_内訳レベル設定.CommitCellEdit(False)
        Catch ex As Exception
            If _myFilelog IsNot Nothing Then
                _myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 0)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Detaches both handlers when the editor leaves the visual tree, so a reused or discarded
    ''' editor no longer commits edits on this grid.
    ''' </summary>
    Private Sub GcSpreadGrid_内訳レベル設定ComboBox_Unloaded(sender As Object, e As System.Windows.RoutedEventArgs)
        Try
            Dim combo = TryCast(sender, Editors.ComboBoxEditElement)
            If combo IsNot Nothing Then
                RemoveHandler combo.SelectionChanged, AddressOf GcSpreadGrid_内訳レベル設定ComboBox_SelectionChanged
                RemoveHandler combo.Unloaded, AddressOf GcSpreadGrid_内訳レベル設定ComboBox_Unloaded
            End If
        Catch ex As Exception
            If _myFilelog IsNot Nothing Then
                _myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 0)
            End If
        End Try

    End Sub
#End Region

End Class
