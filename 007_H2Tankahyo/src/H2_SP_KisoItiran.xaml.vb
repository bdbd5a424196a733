' Shows a list of KisoTanka rows in a DataGrid and returns the picked row's dicNo or 名称 through
' LastValue when the user confirms with OK or a double-click. Each confirm also stamps the current
' time under the list name plus A001 in the shared dictionary H2_SP_Yobidashi.gdicSelecteditiran.
' itiran_Disp rebuilds the grid whenever the estimate and learning checkboxes change, and the
' learning reset also calls it. The estimate view choice is kept in the shared flag
' gintMitumjoriHyoji for later windows. Window and grid layout settings are loaded in Loaded,
' offered through a "表示幅" context menu, and saved in Closing.
Imports System.ComponentModel  'CancelEventArgs,PropertyChangedEventArgs
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media

Imports SkClasses.View
Imports skClasses.WPF.Gakusyu

Public Class H2_SP_KisoItiran
    Implements IDisposable

    ''' <summary>
    ''' VB backs this auto-property with the field _strItiranMei, which prefixes every key the
    ''' window adds to or removes from gdicSelecteditiran.
    ''' </summary>
    Public Property strItiranMei As String
    ''' <summary>
    ''' Holds the same list object the caller passed in, so the first-row removal in itiran_Disp and
    ''' the 並替項目 reset both change the caller's list.
    ''' </summary>
    Dim _lstKisoTanka As List(Of KisoTanka)
    ''' <summary>
    ''' TryCast yields Nothing when the "protect" entry is absent or of another type, yet
    ''' Window_Initialized and ControlConfigLoad read members from it directly.
    ''' </summary>
    Dim Global_Protect As SkProtection.SkProtection.SkProtection_GI = TryCast(Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)
    Dim skData As New SkClasses.Common.SkStringMath.SkStringData
    ''' <summary>
    ''' Set only by btn_OK and read back by callers through LastValue.
    ''' </summary>
    Private _last_val As String
    ''' <summary>
    ''' Opens with an empty list, so Title and the explanation label come from PrmGet over the fixed
    ''' message string.
    ''' </summary>
    Public Sub New()
        Dim lstKisoTanka As New List(Of KisoTanka)
        Initialize(lstKisoTanka, "デバッグモード")
    End Sub
    Public Sub New(lstKisoTanka As List(Of KisoTanka), strMessage As String)

        Initialize(lstKisoTanka, strMessage)

    End Sub
    ''' <summary>
    ''' Unless ProKihon is 1, the three action buttons get a grey background. Topmost copies the
    ''' shared flag, and Window_GotFocus clears it again on the first focus.
    ''' </summary>
    Private Sub Window_Initialized(sender As Object, e As EventArgs)
        If Not Global_Protect.ProKihon = 1 Then
            '未登録ボタンをグレー表示。
            Me.btnOk.Background = (New BrushConverter()).ConvertFromString("#FFDDDDDD")
            Me.btnCancel.Background = (New BrushConverter()).ConvertFromString("#FFDDDDDD")
            Me.btnGakusyuShokika.Background = (New BrushConverter()).ConvertFromString("#FFDDDDDD")

        End If

        If H2_SP_Yobidashi.gblnTopMost Then
            Me.Topmost = True
        Else
            Me.Topmost = False
        End If

    End Sub
    ''' <summary>
    ''' InitializeComponent has to run first, because the title, label, checkbox and grid used below
    ''' are created by it.
    ''' </summary>
    Private Sub Initialize(lstKisoTanka As List(Of KisoTanka), strMessage As String)

        InitializeComponent()


        Title = skData.PrmGet(strMessage, "Title")
        lblSetumei.Content = skData.PrmGet(strMessage, "setumei")
        _lstKisoTanka = lstKisoTanka
        '一覧に表示する材料が全て見積単価の場合は、全品見積単価で表示する。
        If H2_SP_Yobidashi.gintMitumjoriHyoji = 0 Then
            If _lstKisoTanka.Where(Function(A) A.比較単価 > -1).Count = 0 Then
                '見積り単価のみの場合は完了単価便は表示しない。
                MessageBox.Show("一覧に表示する材料が全て見積単価です。見積もり単価表示にチェックをつけて表示します。")
                H2_SP_Yobidashi.gintMitumjoriHyoji = 1
            End If
        End If
        ' The checkbox must reflect the flag before the first itiran_Disp, because that method
        ' filters on the checkbox and not on the flag.
        Me.cbxMitumori.IsChecked = H2_SP_Yobidashi.gintMitumjoriHyoji = 1
        Me.itiran_Disp()

    End Sub
    ''' <summary>
    ''' Runs from Initialize, both checkbox clicks and the learning reset, and rebuilds the grid's
    ''' source list from _lstKisoTanka each time.
    ''' </summary>
    Private Sub itiran_Disp()

        Dim lstKisoTanka2 As New List(Of KisoTanka)

        Dim lstKisoTanka3 As IEnumerable(Of KisoTanka)
        Dim oViewModel As New H2_ViewModelClass
        Dim bln1st As Boolean = False
        ' When the list has exactly four rows and the first is a "各種" row with 比較単価 0, that row
        ' leaves the list itself. Later calls then see three rows and remove nothing more.
        If _lstKisoTanka.Count = 4 AndAlso _lstKisoTanka(0).名称.Contains("各種") AndAlso _lstKisoTanka(0).比較単価 = 0 Then
            _lstKisoTanka.RemoveAt(0)
        End If
        ' bln1st becomes True when the checkbox is off and some "[基準]" row has 比較単価 -1. Filtering
        ' would hide that row, so the full list is shown instead.
        For Each oKisoTanka In _lstKisoTanka
            If oKisoTanka.名称.Contains("[基準]") Then
                If Me.cbxMitumori.IsChecked = False AndAlso oKisoTanka.比較単価 = -1 Then
                    bln1st = True
                End If
            End If
        Next
        Dim bln2nd As Boolean = False
        Dim oSelectedKisoTanka As KisoTanka = Nothing
        For Each oKisoTanka In _lstKisoTanka
            ' Every match overwrites the row to select, so the last matching row ends up selected.
            If oKisoTanka.名称.Contains("[基準]") Or oKisoTanka.名称.Contains("★") Or oKisoTanka.名称.Contains(vbTab) Then
                oSelectedKisoTanka = oKisoTanka
                bln2nd = True
            End If
        Next
        ' Whichever branch runs stores the shown view in the shared flag: 0 means filtered to 比較単価
        ' above -1, and 1 means all rows.
        If Me.cbxMitumori.IsChecked = False AndAlso bln1st = False Then
            lstKisoTanka3 = _lstKisoTanka.Where(Function(A) A.比較単価 > -1).OrderByDescending(Function(A) A.並替項目).ThenBy(Function(A) A.行)
            '1度でも比較項目を更新している場合は、完了単価表にチェックを入れる
            H2_SP_Yobidashi.gintMitumjoriHyoji = 0
        Else
            lstKisoTanka3 = _lstKisoTanka.Select(Function(A) A)
            H2_SP_Yobidashi.gintMitumjoriHyoji = 1
        End If

        ' A later OrderBy discards any earlier ordering, so this step alone decides the final
        ' order. Unchecked sorts by 行; checked sorts by 並替項目 descending, then by 行.
        If cbxGakusyu.IsChecked = False Then
            lstKisoTanka3 = lstKisoTanka3.OrderBy(Function(A) A.行)
        Else
            lstKisoTanka3 = lstKisoTanka3.OrderByDescending(Function(A) A.並替項目).ThenBy(Function(A) A.行)
        End If

        lstKisoTanka2 = lstKisoTanka3.ToList

        ' Clears the old binding before the freshly built list is bound.
        Me.dgrKisoItiran.ItemsSource = ""
        Me.dgrKisoItiran.ItemsSource = lstKisoTanka2
        ' The row chosen above may have been filtered out of the list just bound.
        If oSelectedKisoTanka IsNot Nothing Then
            dgrKisoItiran.SelectedItem = oSelectedKisoTanka
        End If

    End Sub

    ''' <summary>
    ''' The menu is built before ControlConfigLoad, which fills _defultConfigSource for that menu's
    ''' handler.
    ''' </summary>
    Private Sub H2_SP_KisoItiran_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Dim oContextMenu = New ContextMenu()
        Dim hyoji As New MenuItem
        hyoji.Header = "表示幅"
        AddHandler hyoji.Click, New RoutedEventHandler(AddressOf DataGridHyojiHabaMenu_Click)
        oContextMenu.Items.Add(hyoji)
        dgrKisoItiran.ContextMenu = oContextMenu
        ControlConfigLoad()
    End Sub
    ''' <summary>
    ''' VB's = treats Nothing as equal to String.Empty, so this returns "0" until btn_OK has stored
    ''' a value, including after Cancel.
    ''' </summary>
    Public Property LastValue() As String
        Get
            If _last_val = String.Empty Then
                Return "0"
            End If
            Return _last_val
        End Get
        Set(value As String)
            _last_val = value
        End Set
    End Property
    Private Sub btnOk_Click(sender As Object, e As RoutedEventArgs)

        ' btn_OK indexes Items by SelectedIndex, so -1 must be caught here first.
        If dgrKisoItiran.SelectedIndex = -1 Then
            MessageBox.Show("行が選択されていません。選択してから、OKボタンをクリックしてください。")
        Else
            btn_OK()
        End If

    End Sub
    ''' <summary>
    ''' Reads the row's members late-bound from Items. A non-blank A001 stores the current time
    ''' under _strItiranMei &amp; "_" &amp; A001, overwriting an earlier time for the same key; a
    ''' blank A001 records nothing.
    ''' </summary>
    Private Sub btn_OK()
        If Not String.IsNullOrWhiteSpace(dgrKisoItiran.Items(dgrKisoItiran.SelectedIndex).A001) Then
            If H2_SP_Yobidashi.gdicSelecteditiran.ContainsKey(_strItiranMei & "_" & dgrKisoItiran.Items(dgrKisoItiran.SelectedIndex).A001) Then
                H2_SP_Yobidashi.gdicSelecteditiran(_strItiranMei & "_" & dgrKisoItiran.Items(dgrKisoItiran.SelectedIndex).A001) = Format(Date.Now, "yyyy/MM/dd hh:mm")
            Else
                H2_SP_Yobidashi.gdicSelecteditiran.Add(_strItiranMei & "_" & dgrKisoItiran.Items(dgrKisoItiran.SelectedIndex).A001, Format(Date.Now, "yyyy/MM/dd hh:mm"))
            End If
        End If
        ' The returned value prefers dicNo and falls back to 名称 when dicNo is Nothing or blank.
        If IsNothing(dgrKisoItiran.Items(dgrKisoItiran.SelectedIndex).dicNo) OrElse String.IsNullOrWhiteSpace(dgrKisoItiran.Items(dgrKisoItiran.SelectedIndex).dicNo) Then
            _last_val = dgrKisoItiran.Items(dgrKisoItiran.SelectedIndex).名称
        Else
            _last_val = dgrKisoItiran.Items(dgrKisoItiran.SelectedIndex).dicNo
        End If
        Me.Close()
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    Private Sub dgrKisoItiran_DoubleClick(sender As Object, e As EventArgs)
        If dgrKisoItiran.SelectedIndex = -1 Then
            MessageBox.Show("行が選択されていません。選択してから、OKボタンをクリックしてください。")
        Else
            btn_OK()
        End If
    End Sub
    ''' <summary>
    ''' Only left-button double-clicks count. The walk up the visual tree stops at the first
    ''' DataGridCell or DataGrid, so headers, scrollbars and empty grid space reach the DataGrid and
    ''' are ignored.
    ''' </summary>
    Private Sub dgrKisoItiran_MouseDoubleClick(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        'ダブルクリック時の処理
        If e.LeftButton = System.Windows.Input.MouseButtonState.Released Then
            Exit Sub
        End If
        Dim oDependencyObject As DependencyObject = CType(CType(e, System.Windows.Input.MouseButtonEventArgs).OriginalSource, DependencyObject)

        While oDependencyObject IsNot Nothing AndAlso Not (TypeOf oDependencyObject Is DataGridCell) AndAlso Not (TypeOf oDependencyObject Is DataGrid)
            oDependencyObject = System.Windows.Media.VisualTreeHelper.GetParent(oDependencyObject)
        End While

        If oDependencyObject IsNot Nothing AndAlso TypeOf oDependencyObject Is DataGridCell Then
            '// ダブルクリックしたセルに対する処理
            If dgrKisoItiran.SelectedIndex = -1 Then
                MessageBox.Show("行が選択されていません。選択してから、OKボタンをクリックしてください。")
            Else
                btn_OK()
            End If
        End If
    End Sub

    Private Sub cbxMitumori_Click(sender As Object, e As RoutedEventArgs)
        itiran_Disp()
    End Sub

    Private Sub cbxGakusyu_Click(sender As Object, e As RoutedEventArgs)
        itiran_Disp()
    End Sub

    ''' <summary>
    ''' Copies the entries first, because removing from a Dictionary while enumerating it throws
    ''' InvalidOperationException.
    ''' </summary>
    Private Sub btnGakusyuShokika_Click(sender As Object, e As RoutedEventArgs)

        Dim dicTmp As New Dictionary(Of String, String)
        For Each kv As KeyValuePair(Of String, String) In H2_SP_Yobidashi.gdicSelecteditiran
            dicTmp.Add(kv.Key, kv.Value)
        Next

        For Each kv As KeyValuePair(Of String, String) In dicTmp
            ' Keys are matched by prefix, so any key that starts with this list name and "_" is
            ' removed.
            If Mid(kv.Key, 1, Len(_strItiranMei) + 1) = _strItiranMei & "_" Then
                H2_SP_Yobidashi.gdicSelecteditiran.Remove(kv.Key)
            End If
        Next
        ' An empty 並替項目 on every row makes the learning sort keys equal, so the learning order
        ' falls back to 行.
        For i As Integer = 0 To _lstKisoTanka.Count - 1
            _lstKisoTanka(i).並替項目 = ""
        Next
        itiran_Disp()
    End Sub

    ''' <summary>
    ''' Writes the window's and grid's current settings to the per-window file in
    ''' _GakusyuSaveDirectoryPath.
    ''' </summary>
    Private Sub ControlConfigSave()

        Try
            ' A load that failed or stopped early leaves this False, so a broken load never writes
            ' over the saved settings.
            If _ControlConfigLoadComplete = False Then
                Return
            End If
            Dim strTemplateFileName As String
            ' The window's Name is used when set, otherwise the class name. ControlConfigLoad and
            ' DataGridHyojiHabaMenu_Click choose the same way, so all three work on one file.
            If String.IsNullOrEmpty(Me.Name) Then
                '現在の設定を保存（ClassNameで保存）
                strTemplateFileName = Me.GetType.Name
            Else
                'アタッチドプロパティ（WindowDefault.Name="")が設定されていない場合でもインスタンスを複数生成する場合に対応する
                '現在の設定を保存（インスタンスのNameで保存）
                strTemplateFileName = Me.Name
            End If

            Dim strCurrentConfigName As String = ""
            Dim oControlConfigManager As New ControlConfigManager
            oControlConfigManager.Initialize(strTemplateFileName, strCurrentConfigName, _GakusyuSaveDirectoryPath)
            oControlConfigManager.ConfigAdd(strTemplateFileName, strCurrentConfigName, Me) '画面ごとに個別のファイルに保存する
            oControlConfigManager.ConfigAdd(strTemplateFileName, strCurrentConfigName, dgrKisoItiran) '画面ごとに個別のファイルに保存する
            oControlConfigManager.Save(strTemplateFileName, strCurrentConfigName, _GakusyuSaveDirectoryPath)
        Catch ex As Exception
            App_Properties.myEventlog.WriteEntry(ex.ToString(), EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            App_Properties.myFileLog.Append(ex.ToString(), EventLogEntryType.Warning, 1)
        End Try

    End Sub
    Private _GakusyuSaveDirectoryPath As String 'Gakusyu設定ファイルの保存先のフォルダパス
    Dim App_Properties As GI_App
    Private _defultConfigSource As ControlPropertyConfig() '元のコントロールの状態PropertyConfig()で保持
    Private _ControlConfigLoadComplete As Boolean
    ''' <summary>
    ''' Starts GI_App at most once for logging. If that startup throws, it returns with the complete
    ''' flag False, which also disables saving.
    ''' </summary>
    Private Sub ControlConfigLoad()
        _ControlConfigLoadComplete = False
        'MainV21からの移し変え2019/12/27
        Try
            If Not App_Properties Is Nothing Then
                '既に起動済みの場合は２度と処理しなくて良いように制御
                If Not App_Properties.IsStartupComplete Then
                    App_Properties.Application_Startup(Nothing, Nothing)
                End If
            Else
                App_Properties = New GI_App
                App_Properties.Application_Startup(Nothing, Nothing)
            End If
        Catch ex As Exception
            Exit Sub
        End Try
        Try
            Dim strCurrentConfigName As String = ""
            Dim oViewModel_Path As New H2Classes.ViewModel.ViewModel_Path()
            ' Settings live under the OEM folder for ProKubu, in ConfigData\H2Tankahyo.
            _GakusyuSaveDirectoryPath = System.IO.Path.Combine(oViewModel_Path.getOEM_Registry_Name_Folder(Global_Protect.ProKubu), "ConfigData", "H2Tankahyo")
            Dim strTemplateFileName As String
            Dim oControlConfigManager As New ControlConfigManager
            If String.IsNullOrEmpty(Me.Name) Then
                'アタッチドプロパティ（WindowDefault.Name="")が設定されていない場合は現在の設定をClassNameで保存
                strTemplateFileName = Me.GetType.Name
            Else
                'アタッチドプロパティ（WindowDefault.Name="")が設定されていない場合でもインスタンスを複数生成する場合に対応する
                '現在の設定を保存（インスタンスのNameで保存）
                strTemplateFileName = Me.Name
            End If
            'デフォルト設定は最初（AttachPropertyコンストラクタ）で読み込んでいる
            'デフォルト設定は実行終了時に上書き保存ではなく個別に保存機能あり(WpfPropertysavePattern)
            Dim enumConfigSource As IEnumerable(Of ControlPropertyConfig) = oControlConfigManager.GetDefaultConfig(strTemplateFileName, strCurrentConfigName, _GakusyuSaveDirectoryPath, "")
            ' Without stored defaults, defaults are taken from the window's and grid's current
            ' properties. This happens before Load applies saved settings, so they reflect the
            ' unloaded state.
            If enumConfigSource.Count = 0 Then
                '上記処理でデフォルト設定が取得できなかった場合は次の処理で読み込み
                enumConfigSource = oControlConfigManager.GetEnumControlPropertyConfig(strTemplateFileName, strCurrentConfigName, Me)
                enumConfigSource = enumConfigSource.Union(oControlConfigManager.GetEnumControlPropertyConfig(strTemplateFileName, strCurrentConfigName, dgrKisoItiran))
            End If
            ' Kept as the baseline that the column-width menu receives.
            _defultConfigSource = enumConfigSource.ToArray
            '設定を読み込んでプロパティを設定する（コンストラクタでのデフォルト読込による値は上書き）
            oControlConfigManager.Load(strTemplateFileName, strCurrentConfigName, _GakusyuSaveDirectoryPath, "")
            oControlConfigManager.WindowPropertySet(strTemplateFileName, strCurrentConfigName, Me)

            ' Saved control values are applied only when the window's first logical child is a
            ' Grid.
            If Not LogicalTreeHelper.GetChildren(Me) Is Nothing AndAlso TypeOf LogicalTreeHelper.GetChildren(Me)(0) Is Grid Then
                'このWindow下に最初から表示されている最初がGridの場合はコントロールの状態を読み込む
                'Windowの最初のGridへ適用しコントロールの状態（コントロールの入力状態ではなく値）を読み込み設定する
                oControlConfigManager.PropertySet(strTemplateFileName, strCurrentConfigName, DirectCast(LogicalTreeHelper.GetChildren(Me)(0), Grid))
            End If
            _ControlConfigLoadComplete = True
        Catch ex As Exception
            App_Properties.myEventlog.WriteEntry(ex.ToString(), EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            App_Properties.myFileLog.Append(ex.ToString(), EventLogEntryType.Warning, 1)
            Exit Sub
        End Try

    End Sub
    ''' <summary>
    ''' Walks logical parents from the clicked menu item up to its ContextMenu. It then walks visual
    ''' parents from PlacementTarget up to a DataGrid, which here is dgrKisoItiran itself.
    ''' </summary>
    Private Sub DataGridHyojiHabaMenu_Click(sender As Object, e As RoutedEventArgs)
        Dim strTemplateFileName As String
        If String.IsNullOrEmpty(Me.Name) Then
            '設定内容はClassNameでそれも存在しない場合には最小公倍数のデフォルト設定が選択される
            strTemplateFileName = Me.GetType.Name
        Else
            'アタッチドプロパティ（WindowDefault.Name="")が設定されていない場合でもインスタンスを複数生成する場合に対応する
            '設定内容はインスタンスのName
            strTemplateFileName = Me.Name
        End If

        Dim strCurrentConfigName As String = ""
        'メニューがクリックされた事を知らせてくれる、sender, e を利用して
        'DataGridを取得する
        Dim oDependencyObject As DependencyObject = CType(e.OriginalSource, DependencyObject)
        While oDependencyObject IsNot Nothing AndAlso Not TypeOf oDependencyObject Is ContextMenu
            oDependencyObject = LogicalTreeHelper.GetParent(oDependencyObject)
        End While
        If oDependencyObject IsNot Nothing Then
            Dim element As UIElement = CType(oDependencyObject, ContextMenu).PlacementTarget

            While element IsNot Nothing AndAlso Not TypeOf element Is DataGrid
                element = VisualTreeHelper.GetParent(element)
            End While
            If element IsNot Nothing AndAlso TypeOf element Is DataGrid Then
                'クリックされたコントロールがデータグリッドの場合
                Dim xDtgr = DirectCast(element, DataGrid)
                'クリックされたデータグリッドへ処理して設定する
                Dim classDataGridHyojiHabaKanri As New DataGridHyojiHabaKanri
                ' Receives the same file name and the load-time defaults, so the width settings
                ' match the file ControlConfigSave writes.
                classDataGridHyojiHabaKanri.DataGridHyojiHabaSettei(strTemplateFileName, strCurrentConfigName, xDtgr, _defultConfigSource)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saving here covers every exit path, whether OK, Cancel or closing the window.
    ''' </summary>
    Private Sub H2_SP_KisoItiran_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ControlConfigSave()
    End Sub

    ''' <summary>
    ''' Topmost from Window_Initialized lasts only until the window first gets focus.
    ''' </summary>
    Private Sub Window_GotFocus(sender As Object, e As RoutedEventArgs)
        Topmost = False
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' No resources are released here; the method only marks the instance as disposed.
        If Not Me.disposedValue Then
            If disposing Then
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
