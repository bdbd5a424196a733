' A dialog for editing a detail row's calculation settings. Each constructor builds a ViewModel
' from the design-document, estimate and detail IDs, sets it as Grid_Root's DataContext and fills
' the two selectable lists from it. On Loaded, the ViewModel's stored selections are pushed into
' the lists and selection-change handlers are attached. On an accepted close, the selections are
' copied back and saved through the ViewModel. Callers read DataPropertyString and the
' recalculation properties after the dialog closes.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports H2Classes.Model
Public Class Kihon_View_KeisanSettei_SubWindow
    Public Sub New()
        ' この呼び出しは、デザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Dim ViewModel As Kihon_ViewModel_KeisainSettei_SubWindow = New Kihon_ViewModel_KeisainSettei_SubWindow(0, 0, 0)
        ' The DataContext must be set before ListBoxItemSoureceSet runs, because that method reads
        ' the ViewModel back from Grid_Root.
        Me.Grid_Root.DataContext = ViewModel

        Me.ListBoxItemSoureceSet()
        Me.Title = "計算設定"
    End Sub
    Public Sub New(ByVal SekkeisyoNo As Integer, SekisanNo As Integer, ByVal MeisaiID As Integer)
        ' この呼び出しは、デザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Dim ViewModel As Kihon_ViewModel_KeisainSettei_SubWindow = New Kihon_ViewModel_KeisainSettei_SubWindow(SekkeisyoNo, SekisanNo, MeisaiID)
        Me.Grid_Root.DataContext = ViewModel

        Me.ListBoxItemSoureceSet()
        Me.Title = "計算設定"
    End Sub
    Public Sub New(ByVal SekkeisyoNo As Integer, SekisanNo As Integer, ByVal MeisaiID As Integer, KenbetuSiyoKubun As String)
        ' この呼び出しは、デザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Dim ViewModel As Kihon_ViewModel_KeisainSettei_SubWindow = New Kihon_ViewModel_KeisainSettei_SubWindow(SekkeisyoNo, SekisanNo, MeisaiID)
        Me.Grid_Root.DataContext = ViewModel

        ' Passes the kubun so the labor-surcharge items are fetched for it, while the other two
        ' constructors use the empty default.
        Me.ListBoxItemSoureceSet(KenbetuSiyoKubun)
        Me.Title = "計算設定"
    End Sub

    ''' <summary>
    ''' Filled from the ViewModel only after a successful save on an accepted close; otherwise it
    ''' keeps whatever value it had before.
    ''' </summary>
    Public Property DataPropertyString As String

    Private Sub Kihon_View_KeisanSettei_SubWindow_Activated(sender As Object, e As EventArgs) Handles Me.Activated

    End Sub

    Private Sub Kihon_View_KeisanSettei_SubWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Dim ViewModel As Kihon_ViewModel_KeisainSettei_SubWindow = TryCast(Me.Grid_Root.DataContext, Kihon_ViewModel_KeisainSettei_SubWindow)

        ' A False or unset DialogResult, as from Cancel or the title-bar close, lets the window
        ' close without copying or saving anything.
        If Not Me.DialogResult.GetValueOrDefault() Then
            Return
        End If

        ViewModel.Selected労務一括補正 = Me.ExListBox_労務費補正.ListBoxSelectedValue
        ViewModel.Selected明細ユーザー集計区分 = Me.ExListBox_処分費補正.ListBoxSelectedValue

        ' Every close passes through here, but the list selections are saved only when
        ' DialogResult is True. The lists are not bound, so their values are copied
        ' into the ViewModel first.
        If ViewModel.Save明細行計算設定() Then
            Me.DataPropertyString = ViewModel.DataPropertyString
        Else
            ' Cancelling the close keeps the dialog open after a failed save, so the user can
            ' change the selection or cancel.
            MessageBox.Show("設定を保存できません。")
            e.Cancel = True
        End If
    End Sub

    Private Sub Kihon_View_KeisanSettei_SubWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Dim ViewModel As Kihon_ViewModel_KeisainSettei_SubWindow = TryCast(Me.Grid_Root.DataContext, Kihon_ViewModel_KeisainSettei_SubWindow)

        ' Selections are restored before the handlers are attached, so restoring them does not
        ' fire the auto-close handler.
        Me.ExListBox_労務費補正.ListBoxSelectedValue = ViewModel.Selected労務一括補正
        Me.ExListBox_処分費補正.ListBoxSelectedValue = ViewModel.Selected明細ユーザー集計区分
        ' Removing before adding leaves exactly one subscription per list even if Loaded runs more
        ' than once, so a single selection change closes the window only once.
        RemoveHandler Me.ExListBox_処分費補正.ListBoxSelectedItemChanged, AddressOf ExListBox_ListBoxSelectedItemChanged
        AddHandler Me.ExListBox_処分費補正.ListBoxSelectedItemChanged, AddressOf ExListBox_ListBoxSelectedItemChanged
        RemoveHandler Me.ExListBox_処分費補正2.ListBoxSelectedItemChanged, AddressOf ExListBox_ListBoxSelectedItemChanged
        AddHandler Me.ExListBox_処分費補正2.ListBoxSelectedItemChanged, AddressOf ExListBox_ListBoxSelectedItemChanged
        RemoveHandler Me.ExListBox_労務費補正.ListBoxSelectedItemChanged, AddressOf ExListBox_ListBoxSelectedItemChanged
        AddHandler Me.ExListBox_労務費補正.ListBoxSelectedItemChanged, AddressOf ExListBox_ListBoxSelectedItemChanged
        RemoveHandler Me.ExListBox_労務費補正2.ListBoxSelectedItemChanged, AddressOf ExListBox_ListBoxSelectedItemChanged
        AddHandler Me.ExListBox_労務費補正2.ListBoxSelectedItemChanged, AddressOf ExListBox_ListBoxSelectedItemChanged

        Me.Topmost = False
    End Sub

    ''' <summary>
    ''' All four lists report here. When CheckBox_AutoClose is not checked, a selection accepts and
    ''' closes the dialog, which runs the save in Closing. When it is checked, a selection does
    ''' nothing further.
    ''' </summary>
    Private Sub ExListBox_ListBoxSelectedItemChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not Me.CheckBox_AutoClose.IsChecked.GetValueOrDefault() Then
            Me.DialogResult = True
            Me.Close()
        Else

        End If
    End Sub

    Private Sub ListBoxItemSoureceSet(Optional ByVal Hacyusya As String = "")
        ' 労務費一括割増の設定
        Dim ViewModel As Kihon_ViewModel_KeisainSettei_SubWindow = TryCast(Me.Grid_Root.DataContext, Kihon_ViewModel_KeisainSettei_SubWindow)

        ' Keys are the stored values and Values are the display text, matching the
        ' DisplayMemberPath and SelectedValuePath set below.
        Dim ListBoxItems As Dictionary(Of String, String) = ViewModel.Get労務費一括割増Items(Hacyusya)
        ViewModel.労務費一括割増ItemSource = ListBoxItems

        With Me.ExListBox_労務費補正
            .DisplayMemberPath = "Value"
            .SelectedValuePath = "Key"
            .ListBoxItemSource = ListBoxItems
            .ListBoxTitle = "労務費一括割増"
        End With

        Dim PrgKubun As Integer = 0
        ' Program_Kubu from the application-wide Global_Variable chooses the user-aggregation
        ' items; if it does not parse as an integer, 0 is used.
        If Not Integer.TryParse(CStr(CType(Application.Current.Properties("variable"), Global_Variable).Program_Kubu), PrgKubun) Then
            PrgKubun = 0
        End If

        Dim ListBoxItems1 As List(Of String) = ViewModel.Get明細ユーザー集計区分Items(PrgKubun)
        ViewModel.明細ユーザー集計区分ItemSource = ListBoxItems1

        With Me.ExListBox_処分費補正
            .ListBoxItemSource = ListBoxItems1
            .ListBoxTitle = "明細ﾕｰｻﾞｰ集計区分"
            ' The second assignment overwrites the first, so the title shown is 処分費他.
            .ListBoxTitle = "処分費他"
        End With
    End Sub

    Public ReadOnly Property ViewModel_KeisainSettei_SubWindow As Kihon_ViewModel_KeisainSettei_SubWindow
        Get
            Return TryCast(Me.Grid_Root.DataContext, Kihon_ViewModel_KeisainSettei_SubWindow)
        End Get
    End Property

    Public ReadOnly Property 再計算 As Boolean
        Get
            Return ViewModel_KeisainSettei_SubWindow.Is単価表再計算
        End Get
    End Property

    Public ReadOnly Property 設計書再計算 As Boolean
        Get
            Return ViewModel_KeisainSettei_SubWindow.Is設計書再計算
        End Get
    End Property

    ''' <summary>
    ''' Design recalculation takes precedence over unit-price-table recalculation. Both True gives
    ''' 2, only the table gives 1, and neither gives 0.
    ''' </summary>
    Public ReadOnly Property 再計算範囲 As Integer
        Get
            If ViewModel_KeisainSettei_SubWindow.Is設計書再計算 Then
                Return 2
            ElseIf ViewModel_KeisainSettei_SubWindow.Is単価表再計算 Then
                Return 1
            Else
                Return 0
            End If
        End Get
    End Property

    Private Sub Button_Syosai_Click(sender As Object, e As RoutedEventArgs)
        Dim ViewModel As Kihon_ViewModel_KeisainSettei_SubWindow = TryCast(Me.Grid_Root.DataContext, Kihon_ViewModel_KeisainSettei_SubWindow)
        Dim KeisankSetteiWindow As Kihon_View_KeisanSettei
        ' If the detail window cannot be built, its message is shown and the current list
        ' selections are left uncopied.
        Try
            KeisankSetteiWindow = New Kihon_View_KeisanSettei(ViewModel.設計書ID, ViewModel.積算No, ViewModel.階層ID)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Exit Sub
        End Try
        ' The selections are copied before the detail window opens, as Closing does, so the
        ' ViewModel holds the current list choices while the detail settings are being edited.
        ViewModel.Selected労務一括補正 = Me.ExListBox_労務費補正.ListBoxSelectedValue
        ViewModel.Selected明細ユーザー集計区分 = Me.ExListBox_処分費補正.ListBoxSelectedValue
        KeisankSetteiWindow.ShowDialog()
    End Sub

    Private Sub Button_OK_Click(sender As Object, e As RoutedEventArgs) Handles Button_OK.Click
        ' True makes Closing copy and save the selections, and a failed save cancels this close.
        Me.DialogResult = True
        Me.Close()
    End Sub

    Private Sub Button_Cancel_Click(sender As Object, e As RoutedEventArgs) Handles Button_Cancel.Click
        ' False makes Closing return before any copy or save.
        Me.DialogResult = False
        Me.Close()
    End Sub
End Class
