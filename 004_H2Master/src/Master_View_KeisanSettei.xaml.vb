' Shows a ribbon window where the user edits calculation-setting master rows from a
' ViewModel_KeisanSettei in a SpreadGrid, then saves them when the window closes. The constructor
' that takes a view model binds the grid to it. Initialized and Loaded then set icons, column
' visibility, validators and the row copy, cut and paste handlers, and ContentRendered adds a
' link-paste menu item when Program_Mode is 1. Copy keeps the selected rows in _copyItem, and
' paste adds new rows built from them. ReadOnly表示 locks and shades rows by their flags and by the
' Ctrl+F11 force-edit mode. Closing commits the edit, asks whether to save, validates the grid and
' writes through the view model, and Dispose removes the handlers that Loaded attached.
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports GrapeCity.Windows.SpreadGrid
Imports H2Classes.Model
Imports H2Classes.ViewModel

Partial Public Class Master_View_KeisanSettei
    Inherits Microsoft.Windows.Controls.Ribbon.RibbonWindow
    Implements IDisposable

    ''' <summary>
    ''' Filled from Application.Current.Properties by each constructor; TryCast leaves these Nothing
    ''' when the key is missing or holds another type.
    ''' </summary>
    Private myEventlog As SkClasses.Common.SkLog.SKEventLog
    Private myFilelog As SkClasses.Common.SkLog.SKFileLog
    Private Global_Variable As H2Classes.Model.Global_Variable
#Region "プロパティ"
    Private _linkPasteRowMenuItem As System.Windows.Controls.MenuItem
    ''' <summary>
    ''' Set by the save button and by a Yes answer in Closing, and read by Closing to decide whether
    ''' to validate and write. It is reset to False on each path that cancels the close, so the next
    ''' close attempt asks again.
    ''' </summary>
    Private _OKColse As Boolean
    ''' <summary>
    ''' Cleared at the start of each Closing and set to True only after UpdateDatabase succeeds, so
    ''' after the window closes it tells whether the data was written.
    ''' </summary>
    Public Property KeisanSetteiMasterChanged As Boolean = False
    ''' <summary>
    ''' Assigned only by the constructor that takes a view model; the parameterless constructor
    ''' leaves it Nothing.
    ''' </summary>
    Private _vm計算設定 As H2Classes.ViewModel.ViewModel_KeisanSettei
#End Region

    Sub New()

        myEventlog = TryCast(Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)
        myFilelog = TryCast(Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)
        Global_Variable = TryCast(Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)
        ' この呼び出しは、デザイナーで必須です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' Only the grid's DataContext is set to the view model. The window's own DataContext is left
    ''' unchanged.
    ''' </summary>
    Sub New(vm As H2Classes.ViewModel.ViewModel_KeisanSettei)
        myEventlog = TryCast(Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)
        myFilelog = TryCast(Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)
        Global_Variable = TryCast(Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)
        ' この呼び出しは、デザイナーで必須です。
        InitializeComponent()

        _vm計算設定 = vm
        Me.GcSpreadGrid_KeisanSetteiMaster.DataContext = vm
    End Sub

    ''' <summary>
    ''' Runs on every close, whether it comes from the save button, the title bar or
    ''' ContentRendered. The steps are: commit the edit, ask whether to save when data has changed,
    ''' then validate and write when a save was requested.
    ''' </summary>
    Private Sub Master_View_KeisanSettei_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            ' Commits the cell that is still being edited, so the change check and validation
            ' below also see the value the user last typed.
            Me.GcSpreadGrid_KeisanSetteiMaster.CommitCellEdit(True)
            Me.KeisanSetteiMasterChanged = False

            ' A window disabled by a failure in Loaded skips the prompt, and so does a close
            ' already marked as a save.
            If Me.IsEnabled = True AndAlso Me._OKColse = False Then
                If _vm計算設定.DataSetChangeState() = True Then
                    ' Yes saves and closes, No discards the changes and closes, and Cancel keeps
                    ' the window open.
                    Dim res = MessageBox.Show("保存しますか？" & vbNewLine & "「はい」⇒保存して閉じる。「いいえ」⇒保存しないで閉じる。" & vbNewLine & "「Cancel」⇒計算設定マスタ画面に戻る。", "確認", MessageBoxButton.YesNoCancel)
                    Select Case res
                        Case MessageBoxResult.Yes, MessageBoxResult.OK
                            Me._OKColse = True
                        Case MessageBoxResult.Cancel
                            e.Cancel = True
                            Return
                        Case MessageBoxResult.No
                            ' RejectChanges undoes the edits in the view model, and the window
                            ' then closes without writing anything.
                            _vm計算設定.RejectChanges()
                    End Select
                End If
            End If

            If Me._OKColse = True Then
                ' ValidateAll returns the cell errors as an array; Nothing or an empty array means
                ' every cell passed.
                Dim res = Me.GcSpreadGrid_KeisanSetteiMaster.ValidateAll()

                If (res Is Nothing) OrElse (res.Length = 0) Then
                    ' If the write fails, the close is cancelled and the flag is reset, so the
                    ' user stays in the window with their edits.
                    If _vm計算設定.UpdateDatabase() = False Then
                        MessageBox.Show("データの保存中にエラーが発生しました。")
                        e.Cancel = True
                        Me._OKColse = False
                    Else
                        Me.KeisanSetteiMasterChanged = True
                    End If
                Else
                    MessageBox.Show("計算設定マスタに不正な設定があります。" & vbCrLf & res(0).ErrorContent)
                    ' Only the first error is reported, and the active cell moves to its row and
                    ' column so the user lands on the bad value.
                    Me.GcSpreadGrid_KeisanSetteiMaster.ActiveCellPosition = New GrapeCity.Windows.SpreadGrid.CellPosition(res(0).RowIndex, res(0).ColumnIndex)
                    e.Cancel = True
                    Me._OKColse = False
                End If
                Me.DialogResult = True
            End If
        Catch ex As Exception
            ' Any exception during closing is logged to both the event log and the file log with
            ' id 4, shown to the user, and cancels the close.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 4, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 4)
            MessageBox.Show(ex.Message, "確認")
            e.Cancel = True
            Me._OKColse = False
        End Try

    End Sub


    ''' <summary>
    ''' Saving is done by closing: the flag marks this close as a save, and Closing validates and
    ''' writes. If that fails, the close is cancelled and the window stays open.
    ''' </summary>
    Private Sub RibbonButton_Save_Click(sender As Object, e As RoutedEventArgs)
        Try
            Me._OKColse = True
            Me.Close()
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 3, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 3)
        End Try
    End Sub

    ''' <summary>
    ''' Runs after the first render. A window disabled in Loaded is closed here, and in Program_Mode
    ''' 1 the link-paste item is added to the row-header context menu.
    ''' </summary>
    Private Sub Master_View_KeisanSettei_ContentRendered(sender As Object, e As EventArgs) Handles Me.ContentRendered

        Try
            If Me.IsEnabled = False Then
                Me.Close()
            End If

            If Not (Global_Variable Is Nothing) AndAlso Global_Variable.Program_Mode = 1 Then
                'リンク行貼り付け
                If Not (Me.GcSpreadGrid_KeisanSetteiMaster.ContextMenu_RowsHeader_RightButtonDown Is Nothing) Then
                    ' If an item with the link-paste name is already in the menu, the method
                    ' returns, so running again never adds a second item.
                    For Each item As Object In Me.GcSpreadGrid_KeisanSetteiMaster.ContextMenu_RowsHeader_RightButtonDown.Items
                        If TypeOf item Is MenuItem Then
                            If CType(item, MenuItem).Name = "linkpasteRowMnenuItem" Then
                                Return
                            End If
                        End If
                    Next
                End If

                If Me._linkPasteRowMenuItem Is Nothing Then
                    Me._linkPasteRowMenuItem = New MenuItem()
                End If
                ' The item starts disabled and is enabled by the copy handler, so link paste is
                ' only available once rows have been copied.
                With Me._linkPasteRowMenuItem
                    .Name = "linkpasteRowMnenuItem"
                    .Header = "リンク貼り付け"
                    .IsEnabled = False
                End With
                Me.GcSpreadGrid_KeisanSetteiMaster.ContextMenu_RowsHeader_RightButtonDown.Items.Add(Me._linkPasteRowMenuItem)
                ' Uses the same handler as the normal paste; that handler tells them apart by the
                ' sender's Name.
                AddHandler Me._linkPasteRowMenuItem.Click, AddressOf Me.GcSpreadGrid_KeisanSetteiMaster_pasteRowMenuItem_Click
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

    End Sub

    ''' <summary>
    ''' Sets the ribbon button images, then the window icon from the resource name held in
    ''' Global_Variable.
    ''' </summary>
    Private Sub Master_View_KeisanSettei_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        Dim res As New ResourceManager
        Me.RibbonButton_Save.LargeImageSource = res.CreateBitmapSource("Hozon_32px")
        Me.RibbonButton_Save.SmallImageSource = res.CreateBitmapSource("Hozon_32px")
        Me.RibbonButton_Itiran.LargeImageSource = res.CreateBitmapSource("Hensyu_32px")
        Me.RibbonButton_Itiran.SmallImageSource = res.CreateBitmapSource("Hensyu_32px")

        Dim myres = New H2Classes.WPF.Design.ResourceManager
        ' Any failure while loading the icon is ignored, and the window keeps its default icon.
        Try
            Dim ib = myres.CreateBitmapSource(Global_Variable.ApplicationIconImageResourceName)
            If ib IsNot Nothing Then
                Me.Icon = ib
            End If

        Catch ex As Exception

        End Try

        ' In Program_Mode 1 the grid stays in edit mode. In any other mode column index 6, which
        ' holds the link source name, is hidden.
        If Not (Global_Variable Is Nothing) AndAlso Global_Variable.Program_Mode = 1 Then
            Me.GcSpreadGrid_KeisanSetteiMaster.EditModePermanent = True
        Else
            CType(Me.GcSpreadGrid_KeisanSetteiMaster, GrapeCity.Windows.SpreadGrid.GcSpreadGrid).Columns(6).IsVisible = False
        End If
        ' The first two columns stay in place while the user scrolls sideways.
        Me.GcSpreadGrid_KeisanSetteiMaster.FrozenColumnCount = 2

    End Sub


    Private Sub Master_View_KeisanSettei_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Try
            ' Only Program_Mode 1 shows the KeyWord column and the ribbon group that opens the
            ' detail list; other modes also stop the user resizing that column.
            If Not (Global_Variable Is Nothing) AndAlso Global_Variable.Program_Mode = 1 Then
                Me.Column_KeyWord.IsVisible = True
                Me.Group_Itiran.Visibility = Visibility.Visible
            Else
                Me.Column_KeyWord.IsVisible = False
                Me.Column_KeyWord.CanUserResize = False
                Me.Group_Itiran.Visibility = Visibility.Collapsed
            End If

            Dim syosaitemplate = Me.Resources("SyosaiButtonCellType")
            ' Each handler is removed before it is added, so if Loaded runs more than once each
            ' menu click still runs its handler only once. Removing a handler that is not attached
            ' does nothing.
            RemoveHandler Me.GcSpreadGrid_KeisanSetteiMaster.copyRowMenuItem.Click, AddressOf Me.GcSpreadGrid_KeisanSetteiMaster_copyRowMenuItem_Click
            AddHandler Me.GcSpreadGrid_KeisanSetteiMaster.copyRowMenuItem.Click, AddressOf Me.GcSpreadGrid_KeisanSetteiMaster_copyRowMenuItem_Click
            RemoveHandler Me.GcSpreadGrid_KeisanSetteiMaster.cutRowMenuItem.Click, AddressOf Me.GcSpreadGrid_KeisanSetteiMaster_cutRowMenuItem_Click
            AddHandler Me.GcSpreadGrid_KeisanSetteiMaster.cutRowMenuItem.Click, AddressOf Me.GcSpreadGrid_KeisanSetteiMaster_cutRowMenuItem_Click

            RemoveHandler Me.GcSpreadGrid_KeisanSetteiMaster.pasteRowMenuItem.Click, AddressOf Me.GcSpreadGrid_KeisanSetteiMaster_pasteRowMenuItem_Click
            AddHandler Me.GcSpreadGrid_KeisanSetteiMaster.pasteRowMenuItem.Click, AddressOf Me.GcSpreadGrid_KeisanSetteiMaster_pasteRowMenuItem_Click

            ' The name column gets a validator for duplicate names. In Program_Mode 1 the
            ' link-source column also gets a validator for link names that do not exist.
            ' ValidateAll in Closing reports the errors they find.
            Me.GcSpreadGrid_KeisanSetteiMaster.Columns("Name").CellValidator = New Validator_計算設定名称ID(Me.GcSpreadGrid_KeisanSetteiMaster, "名称が重複しています。")
            If Not (Global_Variable Is Nothing) AndAlso Global_Variable.Program_Mode = 1 Then
                Me.GcSpreadGrid_KeisanSetteiMaster.Columns(6).CellValidator = New Validator_リンク計算設定名称存在(Me.GcSpreadGrid_KeisanSetteiMaster, "は存在しない計算設定です。")
            End If
            ' The same remove-then-add pattern keeps a single subscription to the view model's
            ' collection-change event.
            RemoveHandler _vm計算設定.Collection計算設定マスタChangedEnd, AddressOf Me.Collection計算設定マスタChangedEnd
            AddHandler _vm計算設定.Collection計算設定マスタChangedEnd, AddressOf Me.Collection計算設定マスタChangedEnd
        Catch ex As Exception
            myEventlog.WriteEntry(ex.ToString, EventLogEntryType.Warning, 2, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 2)
            ' A failed setup disables the window. ContentRendered then closes it, and Closing
            ' skips the save prompt because the window is disabled.
            Me.IsEnabled = False
        End Try
    End Sub

    ''' <summary>
    ''' Raised by the detail button in a row; the handler can set 計算設定更新 on the arguments to ask the
    ''' grid to refresh.
    ''' </summary>
    Public Event SyosaiViewIDSelected As SyosaiViewIDSelectedEventHandler

    ''' <summary>
    ''' A 詳細 button (SyosaiButtonCellType) in a row: raises SyosaiViewIDSelected with that row, the
    ''' view model and this window as owner; when the handler changed the setting, the grid shows the
    ''' new values. Other buttons of the grid (scroll bars, drop-downs) are not 詳細 buttons.
    ''' </summary>
    Private Sub GcSpreadGrid_KeisanSetteiMaster_ButtonBase_Click(sender As Object, e As RoutedEventArgs)
        Dim btn = TryCast(e.OriginalSource, Button)
        If btn Is Nothing Then Return
        Dim row = TryCast(btn.DataContext, Row_KeisanSetteiMaster)
        ' If the button's DataContext is not a row, the grid's selected row is used instead.
        If row Is Nothing Then row = TryCast(Me.GcSpreadGrid_KeisanSetteiMaster.SelectedItem, Row_KeisanSetteiMaster)
        If row Is Nothing Then Return
        Dim args As New KeisanSetteiMasterSelectedEventArgs(row, Me._vm計算設定) With {.OwnerWindow = Me}
        RaiseEvent SyosaiViewIDSelected(Me, args)
        If args.計算設定更新 Then Me.GcSpreadGrid_KeisanSetteiMaster.RefreshCellValue()
    End Sub

    ''' <summary>
    ''' Holds references to the selected rows, not copies. Paste reads their fields only when it
    ''' runs, so edits made to those rows between copy and paste show up in the pasted rows.
    ''' </summary>
    Private _copyItem As List(Of Row_KeisanSetteiMaster)
    ''' <summary>
    ''' Force-edit mode, switched by Ctrl+F11 in Program_Mode 1. When it is on, 代理店 rows are
    ''' unlocked, and the mode is also passed to Update計算設定マスタ一覧.
    ''' </summary>
    Private _Can強制編集Mode As Boolean
    ''' <summary>
    ''' Replaces the copied set with the current selection and enables both paste items. An empty
    ''' selection gives an empty set, and pasting it adds nothing.
    ''' </summary>
    Public Sub GcSpreadGrid_KeisanSetteiMaster_copyRowMenuItem_Click(sender As Object, e As RoutedEventArgs)

        If Me._copyItem Is Nothing Then
            Me._copyItem = New List(Of Row_KeisanSetteiMaster)
        End If
        Me._copyItem.Clear()
        For Each item As Row_KeisanSetteiMaster In (CType(Me.GcSpreadGrid_KeisanSetteiMaster, GrapeCity.Windows.SpreadGrid.GcSpreadGrid)).SelectedItems.Cast(Of Row_KeisanSetteiMaster)()
            Me._copyItem.Add(item)
        Next

        Me.GcSpreadGrid_KeisanSetteiMaster.pasteRowMenuItem.IsEnabled = True
        If Not (Me._linkPasteRowMenuItem Is Nothing) Then
            Me._linkPasteRowMenuItem.IsEnabled = True
        End If

    End Sub

    ''' <summary>切り取り: the selected rows are copied as コピー does, then those the user may remove (as 削除) leave the list.</summary>
    Private Sub GcSpreadGrid_KeisanSetteiMaster_cutRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Cut is copy plus removal. Rows that are not editable stay in the grid, but they remain
        ' in _copyItem, so a later paste still adds copies of them.
        Me.GcSpreadGrid_KeisanSetteiMaster_copyRowMenuItem_Click(sender, e)
        ' Only rows with CanUserEditable set to true are removed from the view model's collection;
        ' the removal then reaches the grid through its binding.
        For Each item In Me._copyItem.Where(Function(m) m.CanUserEditable).ToList()
            Me._vm計算設定.Collection計算設定マスタ.Remove(item)
        Next
    End Sub

    Public Sub GcSpreadGrid_KeisanSetteiMaster_pasteRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim linkpaste = False
            ' The link-paste menu item shares this handler, and its Name is what switches on link
            ' mode.
            If TypeOf sender Is MenuItem AndAlso CType(sender, MenuItem).Name = "linkpasteRowMnenuItem" Then
                linkpaste = True
            End If

            If Not (Me._copyItem Is Nothing) Then
                For Each item As Row_KeisanSetteiMaster In Me._copyItem

                    ' Every paste builds new rows, so pasting the same copied set twice adds two
                    ' rows for each source row.
                    Dim m = New Row_KeisanSetteiMaster
                    With m
                        .Name = item.Name
                        .HyoujyunUser = item.HyoujyunUser
                        ' The 元 fields take the same values as the current fields, and
                        ' IsNewKeisanSetteiMaster marks the row as new. Together these describe a
                        ' row that has never been saved.
                        .元HyoujyunUser = item.HyoujyunUser
                        .IsNewKeisanSetteiMaster = True

                        .L000_設計書No = item.L000_設計書No
                        .元L000_設計書No = item.L000_設計書No
                        .KeyWord = item.KeyWord
                        .更新日 = item.更新日
                        ' A link always points at the root of a chain. For example, copying row A
                        ' with no link source gives the new row a link to A. Copying row B, whose
                        ' link source is A, also gives the new row a link to A, not to B.
                        If linkpaste = True Then
                            If String.IsNullOrWhiteSpace(item.リンク元計算設定名) Then
                                .リンク元計算設定名 = item.Name
                            Else
                                .リンク元計算設定名 = item.リンク元計算設定名
                            End If
                        End If
                    End With
                    ' Adding to the collection raises Collection計算設定マスタChangedEnd, whose handler
                    ' refreshes the grid's cell values.
                    Me._vm計算設定.Collection計算設定マスタ.Add(m)
                Next
            End If
        Catch ex As Exception
            ' Errors are only written to the file log; the user sees no message.
            If Me.myFilelog Is Nothing = False Then
                Me.myFilelog.Append(ex.Message, EventLogEntryType.Error, 0)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Only column index 6, the link source, is handled. Each time an edit starts, the cell gets a
    ''' new editable combo box listing the link names the view model allows for that row.
    ''' </summary>
    Private Sub GcSpreadGrid_KeisanSetteiMaster_CellBeginEdit(sender As Object, e As SpreadCellBeginEditEventArgs) Handles GcSpreadGrid_KeisanSetteiMaster.CellBeginEdit
        Try
            Dim colindex = e.CellPosition.Column
            If colindex = 6 Then
                '計算設定名簡易編集
                '計算設定編集
                Dim cbctype As GrapeCity.Windows.SpreadGrid.ComboBoxCellType = Nothing

                If cbctype Is Nothing Then
                    cbctype = New GrapeCity.Windows.SpreadGrid.ComboBoxCellType()
                    cbctype.DropDownButtonVisibility = CType(3, GrapeCity.Windows.SpreadGrid.CellButtonVisibility)
                    cbctype.IsEditable = True
                End If

                ' The row is found by the name in column index 1 of the edited grid row. If
                ' several rows share that name, the first one in the collection is used.
                Dim nm = Me.GcSpreadGrid_KeisanSetteiMaster.Cells(e.CellPosition.Row, 1).Text
                Dim mymast As Row_KeisanSetteiMaster = Nothing
                If Not (Me._vm計算設定 Is Nothing) AndAlso Not (Me._vm計算設定.Collection計算設定マスタ Is Nothing) Then
                    mymast = Me._vm計算設定.Collection計算設定マスタ.Where(Function(k) k.Name = nm).FirstOrDefault
                End If

                ' If no row matches, the cell keeps its current cell type.
                If mymast Is Nothing = False Then
                    cbctype.ItemsSource = Me._vm計算設定.Getリンク計算設定名称リスト(mymast)
                    CType(Me.GcSpreadGrid_KeisanSetteiMaster.Cells(e.CellPosition.Row, e.CellPosition.Column), GrapeCity.Windows.SpreadGrid.Data.SpreadElement).CellType = cbctype
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Works with CellBeginEdit: the combo box cell type exists only while the link-source cell is
    ''' being edited.
    ''' </summary>
    Private Sub GcSpreadGrid_KeisanSetteiMaster_CellEditEnded(sender As Object, e As SpreadCellEditEndedEventArgs) Handles GcSpreadGrid_KeisanSetteiMaster.CellEditEnded
        Try
            Dim colindex = e.CellPosition.Column
            If colindex = 6 Then
                '計算設定名簡易編集でコンテンツが設定されているセルにSyosaiButtonCellTypeがセットされ、このビューにデータテンプレートが読み込まれるが
                'そのデータテンプレートに所属するコンボボックス内のテキストボックスがフォーカスを得てカーソルを点滅させ続ける。テンプレートをremoveしてもダメ。
                'ただテンプレートを外すことで点滅は止まる。
                CType(Me.GcSpreadGrid_KeisanSetteiMaster.Cells(e.CellPosition.Row, e.CellPosition.Column), GrapeCity.Windows.SpreadGrid.Data.SpreadElement).CellType = Nothing

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A Reset recomputes locks and shading for every row. An Add unlocks the new rows but does not
    ''' shade them. A Remove changes nothing in the grid.
    ''' </summary>
    Private Sub GcSpreadGrid_KeisanSetteiMaster_RowCollectionChanged(sender As Object, e As SpreadCollectionChangedEventArgs) Handles GcSpreadGrid_KeisanSetteiMaster.RowCollectionChanged
        Dim rowcount As Integer
        Dim rowindex As Integer = e.NewStartingIndex
        Select Case e.Action
            Case CollectionChangedAction.Reset
                Me.FindResource("ReadOnlyCellBackGroudColor")
                rowindex = 0
                rowcount = Me.GcSpreadGrid_KeisanSetteiMaster.RowCount
                If Me.GcSpreadGrid_KeisanSetteiMaster.RowCount > 0 Then
                    GcSpreadGrid_KeisanSetteiMaster_ReadOnly表示(rowindex)
                End If
            Case CollectionChangedAction.Add
                rowindex = e.NewStartingIndex
                rowcount = e.Count
                If Me.GcSpreadGrid_KeisanSetteiMaster.RowCount > 0 Then
                    ' Covers the added range: rowindex up to rowindex plus e.Count minus 1. For
                    ' example, two rows added at index 5 are unlocked at rows 5 and 6.
                    For i As Integer = rowindex To rowindex + rowcount - 1
                        If TypeOf Me.GcSpreadGrid_KeisanSetteiMaster.ItemsSource.Cast(Of Object)()(i) Is Row_KeisanSetteiMaster Then
                            Me.GcSpreadGrid_KeisanSetteiMaster.Rows(i).Locked = False 'コンボボックスが反応しないことに対する応急処置
                        End If
                    Next
                End If
            Case CollectionChangedAction.Remove
                rowcount = e.Count
                rowindex = e.OldStartingIndex
        End Select
    End Sub

    ''' <summary>
    ''' Locks and shades every row from rowindex onward in three cases, checked in this order. Rows
    ''' with HyoujyunUser "0" are locked. 代理店 rows are locked unless force-edit mode is on. All
    ''' other rows are unlocked and their backgrounds cleared.
    ''' </summary>
    Private Sub GcSpreadGrid_KeisanSetteiMaster_ReadOnly表示(rowindex As Integer)
        Dim readonlyback As SolidColorBrush = TryCast(Me.FindResource("ReadOnlyCellBackGroudColor"), SolidColorBrush)
        Dim rowcount As Integer = Me.GcSpreadGrid_KeisanSetteiMaster.RowCount
        ' The count is the whole RowCount. Callers pass 0, so one call covers every row.
        For i = rowindex To rowindex + rowcount - 1

            Dim m = TryCast(Me.GcSpreadGrid_KeisanSetteiMaster.ItemsSource.Cast(Of Object)()(i), Row_KeisanSetteiMaster)
            If m Is Nothing = False Then
                ' This case is checked first, so a HyoujyunUser "0" row stays locked even in
                ' force-edit mode. Column index 3 stays editable either way.
                If m.HyoujyunUser = "0" Then
                    Me.GcSpreadGrid_KeisanSetteiMaster.Rows(i).Locked = True
                    Me.GcSpreadGrid_KeisanSetteiMaster.Cells(i, 3).Locked = False '抽出タイトル
                    Me.GcSpreadGrid_KeisanSetteiMaster.Cells(i, 1).Background = readonlyback
                    ' In Program_Mode 1, column index 5 of a HyoujyunUser "0" row stays editable
                    ' and unshaded; other modes shade it.
                    If Not (Global_Variable Is Nothing) AndAlso Global_Variable.Program_Mode = 1 Then
                        Me.GcSpreadGrid_KeisanSetteiMaster.Cells(i, 5).Locked = False
                        Me.GcSpreadGrid_KeisanSetteiMaster.Cells(i, 5).Background = Nothing
                    Else
                        Me.GcSpreadGrid_KeisanSetteiMaster.Cells(i, 5).Locked = Nothing
                        Me.GcSpreadGrid_KeisanSetteiMaster.Cells(i, 5).Background = readonlyback
                    End If
                    Me.GcSpreadGrid_KeisanSetteiMaster.Cells(i, 6).Background = readonlyback
                    Me.GcSpreadGrid_KeisanSetteiMaster.Cells(i, 7).Background = readonlyback
                    Me.GcSpreadGrid_KeisanSetteiMaster.Cells(i, 8).Background = readonlyback
                ElseIf m.Is代理店data = True AndAlso Me._Can強制編集Mode = False Then
                    Me.GcSpreadGrid_KeisanSetteiMaster.Rows(i).Locked = True
                    Me.GcSpreadGrid_KeisanSetteiMaster.Cells(i, 3).Locked = False '抽出タイトル
                    Me.GcSpreadGrid_KeisanSetteiMaster.Cells(i, 1).Background = readonlyback
                    Me.GcSpreadGrid_KeisanSetteiMaster.Cells(i, 5).Background = readonlyback  '更新日
                    Me.GcSpreadGrid_KeisanSetteiMaster.Cells(i, 6).Background = readonlyback  'リンク元
                    Me.GcSpreadGrid_KeisanSetteiMaster.Cells(i, 7).Background = readonlyback
                    Me.GcSpreadGrid_KeisanSetteiMaster.Cells(i, 8).Background = readonlyback
                Else
                    Me.GcSpreadGrid_KeisanSetteiMaster.Rows(i).Locked = False 'コンボボックスが反応しないことに対する応急処置
                    Me.GcSpreadGrid_KeisanSetteiMaster.Cells(i, 1).Background = Nothing  '名称
                    Me.GcSpreadGrid_KeisanSetteiMaster.Cells(i, 5).Background = Nothing  '更新日
                    Me.GcSpreadGrid_KeisanSetteiMaster.Cells(i, 6).Background = Nothing  'リンク元
                    Me.GcSpreadGrid_KeisanSetteiMaster.Cells(i, 7).Background = Nothing
                    Me.GcSpreadGrid_KeisanSetteiMaster.Cells(i, 8).Background = Nothing
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' The delete item is shown only for editable rows. With no selection, or when the selection is
    ''' not a row, it keeps its previous visibility.
    ''' </summary>
    Private Sub GcSpreadGrid_KeisanSetteiMaster_SelectionChanged(sender As Object, e As EventArgs) Handles GcSpreadGrid_KeisanSetteiMaster.SelectionChanged
        If Not Me.GcSpreadGrid_KeisanSetteiMaster.SelectedItem Is Nothing Then
            Dim m = TryCast(Me.GcSpreadGrid_KeisanSetteiMaster.SelectedItem, Row_KeisanSetteiMaster)
            If Not (m Is Nothing) Then
                If m.CanUserEditable = False Then
                    Me.GcSpreadGrid_KeisanSetteiMaster.removeRowMenuItem.Visibility = Visibility.Collapsed
                Else
                    Me.GcSpreadGrid_KeisanSetteiMaster.removeRowMenuItem.Visibility = Visibility.Visible
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Refreshes on Add only, so rows added by paste show their values. Removals need no refresh
    ''' here.
    ''' </summary>
    Private Sub Collection計算設定マスタChangedEnd(sender As Object, e As NotifyCollectionChangedEventArgs)
        If e.Action = NotifyCollectionChangedAction.Add Then
            Me.GcSpreadGrid_KeisanSetteiMaster.RefreshCellValue()
        End If
    End Sub

    Private Sub Ribbon_ContextMenuOpening(sender As Object, e As ContextMenuEventArgs)

    End Sub

    Private Sub Master_View_KeisanSettei_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles Me.PreviewKeyDown
        ' Only Ctrl+F11 with Control as the sole modifier key counts; Ctrl+Shift+F11 does nothing.
        If e.Key = Key.F11 AndAlso Not (e.KeyboardDevice Is Nothing) AndAlso e.KeyboardDevice.Modifiers = ModifierKeys.Control Then
            If Global_Variable.Program_Mode = 1 Then
                ' Toggles force-edit mode, tints the background and changes the title so the mode
                ' can be seen. It then reapplies locks to every row, so rows locked as 代理店 data
                ' open or close at once.
                Me._Can強制編集Mode = Not Me._Can強制編集Mode
                If Me._Can強制編集Mode = True Then
                    Me.Grid_Master.Background = CType(New BrushConverter().ConvertFromString("#FFFFC3FF"), Brush)
                    Me.Title = "計算設定マスター保守 (強制編集モード）"
                Else
                    Me.Grid_Master.Background = Nothing
                    Me.Title = "計算設定マスター保守"
                End If
                Me.GcSpreadGrid_KeisanSetteiMaster_ReadOnly表示(0)
            End If
        End If
    End Sub

#Region "計算設定マスタ保守リスト操作"
    ''' <summary>
    ''' Loads every setting's detail data into two dictionaries and shows them in the detail list
    ''' window. If the user confirms, it writes the dictionaries back through the view model.
    ''' </summary>
    Private Sub RibbonButton_Itiran_Click(sender As Object, e As RoutedEventArgs)
        Dim mylist As New Dictionary(Of String, Object)
        Dim sgt計装 As New Dictionary(Of String, H2Classes.ViewModel.ViewModel_T031_設計書_積算_Master_標準)
        Try
            If Me._vm計算設定 Is Nothing Then Return
            If Me._vm計算設定.Get全計算設定マスタ一覧データ(mylist, sgt計装) = True Then

                Dim myitirantmp = New Master_View_KeisanSettei_SyosaiItiran()
                If Me._Can強制編集Mode = True Then
                    myitirantmp.Title = "計算設定マスタ保守　計算設定詳細一覧（強制編集モード）"
                Else
                    myitirantmp.Title = "計算設定マスタ保守　計算設定詳細一覧"
                End If
                Dim res As Boolean
                ' If ShowItiran returns False, the list window is never shown and nothing is
                ' written back.
                If myitirantmp.ShowItiran(mylist) = True Then
                    ' The owner is set only while the dialog is shown and then cleared, so the
                    ' list window does not keep a reference to this window afterwards.
                    myitirantmp.Owner = Me
                    res = myitirantmp.ShowDialog().Value
                    myitirantmp.Owner = Nothing

                Else
                    res = False
                End If

                If res = True Then
                    ' The current force-edit mode is passed along with both dictionaries, and a
                    ' message reports whether the write succeeded.
                    If Me._vm計算設定.Update計算設定マスタ一覧(mylist, sgt計装, Me._Can強制編集Mode) = True Then
                        MessageBox.Show("計算設定マスタの計算設定内容の一覧データの更新が完了しました。", "確認")
                    Else
                        MessageBox.Show("計算設定マスタの計算設定内容の一覧データの更新に失敗しました。", "確認")
                    End If
                End If
            Else
                MessageBox.Show("計算設定マスタの計算設定内容の一覧データの取得に失敗しました。", "確認")
            End If
            ' Both dictionaries are cleared once the work is done; this step is skipped if an
            ' exception occurs.
            sgt計装.Clear()
            mylist.Clear()

        Catch ex As Exception
            Me.myFilelog.Append(ex.ToString, EventLogEntryType.Error, 0)
            MessageBox.Show(ex.Message, "確認")
        End Try
    End Sub

    ''' <summary>
    ''' Signature of the SyosaiViewIDSelected event.
    ''' </summary>
    Public Delegate Sub SyosaiViewIDSelectedEventHandler(sender As Object, e As KeisanSetteiMasterSelectedEventArgs)
#End Region

#Region "IDisposable Support"
    ''' <summary>
    ''' Makes a second Dispose call do nothing.
    ''' </summary>
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Removes the menu handlers and the view-model subscription that Loaded attached and
        ' clears the data contexts. This stops the view model's event from keeping this window
        ' reachable.
        If Not Me.disposedValue Then
            If disposing Then
                RemoveHandler Me.GcSpreadGrid_KeisanSetteiMaster.copyRowMenuItem.Click, AddressOf Me.GcSpreadGrid_KeisanSetteiMaster_copyRowMenuItem_Click
                RemoveHandler Me.GcSpreadGrid_KeisanSetteiMaster.cutRowMenuItem.Click, AddressOf Me.GcSpreadGrid_KeisanSetteiMaster_cutRowMenuItem_Click
                RemoveHandler Me.GcSpreadGrid_KeisanSetteiMaster.pasteRowMenuItem.Click, AddressOf Me.GcSpreadGrid_KeisanSetteiMaster_pasteRowMenuItem_Click
                If Not (Me._vm計算設定 Is Nothing) Then
                    RemoveHandler Me._vm計算設定.Collection計算設定マスタChangedEnd, AddressOf Me.Collection計算設定マスタChangedEnd
                End If
                Me.GcSpreadGrid_KeisanSetteiMaster.DataContext = Nothing
                Me.DataContext = Nothing
            End If

        End If
        ' Set even when disposing is False, so no later call does the cleanup.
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
