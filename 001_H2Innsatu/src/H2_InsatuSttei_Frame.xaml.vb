' Hosts UserControl11 in a resizable dialog for detailed print-setting maintenance and keeps the
' window and grid layout between sessions. One of three constructors stores the caller's
' dictionaries, paths and row lists and fixes the mode string. The Loaded handler then hands all
' of them to UserControl11, starts it with Kaishi, and applies the saved layout through
' SSConfigSettei. The OK button writes edits back through UserControl11 according to the mode, and
' either button sets _intClose so Closing skips the discard prompt. Layout settings are read in
' the constructor, written on every completed close, and stored per window name and mode in a
' folder resolved by GakusyuPathSet.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports GrapeCity.Windows.SpreadGrid
Imports SkClasses


Public Class H2_InsatuSttei_Frame
    Inherits Window
    Implements IDisposable


    Private H2_Insatu_ViewModel1 As New H2_Insatu_ViewModel
    Public Property _recTemplateProperty As New TemplateProperty

#Region " 変数定義 "

    '詳細設定初期起動時に必要な変数
    Public Property _dic帳票パターン As New Dictionary(Of String, Object)
    Public Property _dic帳票定義 As New Dictionary(Of String, Object)
    Public Property _dicコード付替 As New Dictionary(Of String, Object)
    Public Property _dic設定値 As New Dictionary(Of String, Object)
    Public Property _dic定数 As New Dictionary(Of String, Object)
    Public Property _dic基本項目 As New Dictionary(Of String, String)
    Public Property _dic追加項目 As New Dictionary(Of String, String)
    Public Property _strPaternID As String
    Public Property _lstU000_U040_Kijyun As New List(Of H2Classes.Model.Row_U000_U040)
    Public Property _lstU000_U040_Taisyo As New List(Of H2Classes.Model.Row_U000_U040)
    ''' <summary>
    ''' Only the first constructor sets a real template path, the third sets it to an empty string,
    ''' and the second leaves both paths unset.
    ''' </summary>
    Private _strTemplateExcelFileWorkPath As String
    Private _strWorkExcelFileFullPath As String



    ''' <summary>
    ''' Stays 0 while no button has closed the dialog; Button_OK_Click and Button_Cancel_Click set
    ''' it to 1 so Closing saves without asking, and Closing puts it back to 0.
    ''' </summary>
    Private _intClose As Integer = 0
    ''' <summary>
    ''' Decides what OK does and whether the grid layout is loaded and saved; it is passed with the
    ''' window name to every settings call.
    ''' </summary>
    Private _strMode As String = ""

    ''' <summary>
    ''' Nothing if the application property is missing or of another type, in which case
    ''' GakusyuPathSet fails and logs.
    ''' </summary>
    Dim Global_Protect As SkProtection.SkProtection.SkProtection_GI = TryCast(Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)

    ''' <summary>
    ''' Folder for learned layout settings; empty when resolving it failed.
    ''' </summary>
    Private _GakusyuPath As String
    ''' <summary>
    ''' Default layout taken from the window and, after SSConfigSettei, also from the three grids;
    ''' _ConfigSource holds the layout read back from the previous save.
    ''' </summary>
    Private _defultConfigSource As List(Of skClasses.WPF.Gakusyu.ControlPropertyConfig)
    Private _ConfigSource As List(Of skClasses.WPF.Gakusyu.ControlPropertyConfig)

    'イベントログ設定
    Dim myEventlog As SkClasses.Common.SkLog.SKEventLog = TryCast(Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)

    'ファイルログ設定
    Dim myFilelog As SkClasses.Common.SkLog.SKFileLog = TryCast(Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)

#End Region

    ''' <summary>
    ''' Sets the mode to 保守, so OK later sends _dic帳票定義 and _dic設定値 to Set_HozenData.
    ''' </summary>
    Sub New(ByVal dic帳票定義 As Dictionary(Of String, Object), ByVal dic設定値 As Dictionary(Of String, Object), ByVal dic定数 As Dictionary(Of String, Object), ByVal dic基本項目 As Dictionary(Of String, String), ByVal dic追加項目 As Dictionary(Of String, String), ByVal strTemplateExcelFileWorkPath As String, _
                   ByVal strWorkExcelFileFullPath As String, ByVal strパターンID As String, ByVal lstU000_U040_Kijyun As List(Of H2Classes.Model.Row_U000_U040), ByVal lstU000_U040_Taisyo As List(Of H2Classes.Model.Row_U000_U040))

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        _dic帳票定義 = dic帳票定義
        _dic設定値 = dic設定値
        _dic定数 = dic定数
        _dic基本項目 = dic基本項目
        _dic追加項目 = dic追加項目
        _strTemplateExcelFileWorkPath = strTemplateExcelFileWorkPath
        _strWorkExcelFileFullPath = strWorkExcelFileFullPath
        _strMode = "保守"
        _strPaternID = strパターンID
        _lstU000_U040_Kijyun = lstU000_U040_Kijyun
        _lstU000_U040_Taisyo = lstU000_U040_Taisyo

        'テンプレート名取得し後ろに足して表示
        If dic帳票定義.ContainsKey("テンプレート名") Then
            Dim テンプレート名 As String = CType(dic帳票定義("テンプレート名"), String)
            Me.Title = "詳細設定 - " & テンプレート名
        End If

        '学習した設定を取得する
        ControlConfigLoad()

    End Sub

    ''' <summary>
    ''' Takes the mode from the caller; OK accepts it when it contains 保守共通, passing _dic帳票パターン to
    ''' Set_HozenData_Kyotu, or when it equals 保守.
    ''' </summary>
    Sub New(ByVal dic帳票パターン As Dictionary(Of String, Object), ByVal strMode As String, ByVal dicコード付替 As Dictionary(Of String, Object), ByVal dic定数 As Dictionary(Of String, Object))

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        _dic帳票パターン = dic帳票パターン
        _dicコード付替 = dicコード付替
        _dic定数 = dic定数
        _strMode = strMode


        '学習した設定を取得する
        ControlConfigLoad()

    End Sub

    ''' <summary>
    ''' Sets mode 基本情報, which makes SSConfigSettei and ControlConfigSave do nothing and makes OK
    ''' show the invalid-mode message instead of closing.
    ''' </summary>
    Sub New(ByRef dic帳票定義 As Dictionary(Of String, Object), ByRef dic設定値 As Dictionary(Of String, Object), ByVal strWorkExcelFileFullPath As String)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        _dic設定値 = dic設定値
        _dic帳票定義 = dic帳票定義
        _strTemplateExcelFileWorkPath = ""
        _strWorkExcelFileFullPath = strWorkExcelFileFullPath
        _strMode = "基本情報"

        '学習した設定を取得する
        ControlConfigLoad()

    End Sub

    Private Sub H2_InsatuSttei_Frame_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        ' Both buttons stay disabled while the prompt is open and are re-enabled whichever way it
        ' ends.
        Button_OK.IsEnabled = False
        Button_Cancel.IsEnabled = False

        ' A close not started by the buttons, such as the title-bar close, asks before discarding
        ' edits; answering Cancel sets e.Cancel and keeps the window open.
        If _intClose = 0 Then
            If MessageBox.Show("編集した内容は破棄されます。" & vbCrLf & vbCrLf & "よろしいですか？", "確認", MessageBoxButton.OKCancel) = MessageBoxResult.OK Then

                ' The layout is saved even when edits are discarded.
                ControlConfigSave()

                Me.DialogResult = False
            Else
                e.Cancel = True
            End If
        Else
            ' Button-started close: DialogResult is already set, so only the layout is saved and
            ' the flag goes back to 0.
            ControlConfigSave()
            _intClose = 0
        End If


        Button_OK.IsEnabled = True
        Button_Cancel.IsEnabled = True


    End Sub

    Private Sub Window1_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded

        ' Every stored value must reach UserControl11 before Kaishi runs, and SSConfigSettei comes
        ' after Kaishi so the default grid layout it captures is the one Kaishi produced.
        UserControl11._dic設定値 = _dic設定値
        UserControl11._dic帳票定義 = _dic帳票定義
        UserControl11._dic帳票パターン = _dic帳票パターン
        UserControl11._dicコード付替 = _dicコード付替
        UserControl11._dic定数 = _dic定数
        UserControl11._dic基本項目 = _dic基本項目
        UserControl11._dic追加項目 = _dic追加項目
        UserControl11._strWorkExcelFileFullPath = _strWorkExcelFileFullPath
        UserControl11._strTemplateExcelFileWorkPath = _strTemplateExcelFileWorkPath
        UserControl11._strPaternID = _strPaternID
        UserControl11._lstU000_U040_Kijyun = _lstU000_U040_Kijyun
        UserControl11._lstU000_U040_Taisyo = _lstU000_U040_Taisyo


        UserControl11.Kaishi(_strMode)

        SSConfigSettei()

        Window1_FittingUC()
        Me.Cursor = Cursors.Arrow

    End Sub


    ''' <summary>
    ''' Leaves a 30-unit horizontal and 100-unit vertical margin, so an 800 by 600 window gives a
    ''' 770 by 500 control; the guards skip resizing when the result would be zero or negative, such
    ''' as while ActualWidth is still 0.
    ''' </summary>
    Private Sub Window1_FittingUC()

        If Me.ActualHeight <= 100 Then Exit Sub
        If Me.ActualWidth <= 30 Then Exit Sub

        UserControl11.Width = Me.ActualWidth - 30
        UserControl11.Height = Me.ActualHeight - 100

    End Sub

    Private Sub Window1_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged

        Window1_FittingUC()

    End Sub


    Private Sub Button_OK_Click(sender As Object, e As RoutedEventArgs)

        Dim vm As New H2_Insatu_ViewModelSettei
        ' Uses Contains, so any mode string that includes 保守共通 takes this branch, and it is tested
        ' before the exact 保守 comparison.
        If _strMode.Contains("保守共通") Then
            UserControl11.Set_HozenData_Kyotu(_dic帳票パターン)
        ElseIf _strMode = "保守" Then
            Dim strReturn As String = UserControl11.Set_HozenData(_dic帳票定義, _dic設定値)
            ' A non-empty return from Set_HozenData leaves the dialog open with no DialogResult.
            If strReturn <> "" Then Exit Sub
        Else
            MessageBox.Show("保守モードが不正です⇒" & _strMode)
            Exit Sub
        End If

        ' Set before DialogResult, because assigning DialogResult closes the window and raises
        ' Closing, which reads this flag.
        _intClose = 1
        Me.DialogResult = True

    End Sub

    Private Sub Button_Cancel_Click(sender As Object, e As RoutedEventArgs)

        _intClose = 1
        Me.DialogResult = False

    End Sub

    ''' <summary>
    ''' Builds the path as the OEM folder for Global_Protect.ProKubu plus ConfigData and H2.Insatu;
    ''' any failure, including a missing protection object, is logged and leaves the path empty.
    ''' </summary>
    Private Sub GakusyuPathSet()

        Dim protect As Object = Application.Current.Properties("protect")
        Dim System_Name2_ As Object = Application.Current.Properties("variable")

        Try

            Dim ViewModel_Path As New H2Classes.ViewModel.ViewModel_Path()
            'OEM対応
            _GakusyuPath = IO.Path.Combine(ViewModel_Path.getOEM_Registry_Name_Folder(Global_Protect.ProKubu), "ConfigData", "H2.Insatu")

        Catch ex As Exception
            myEventlog.WriteEntry(ex.ToString(), EventLogEntryType.Warning, 268, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 268)
            _GakusyuPath = ""

        End Try

    End Sub

    ''' <summary>
    ''' Uses the window Name, or the class name when Name is empty, together with _strMode. When no
    ''' defaults exist yet, the current window properties are registered as the defaults. It then
    ''' reads the last saved settings into _ConfigSource and applies them to the window; errors are
    ''' logged and ignored, leaving the XAML layout.
    ''' </summary>
    Private Sub ControlConfigLoad()

        Try

            GakusyuPathSet()

            Dim configManager As New skClasses.WPF.Gakusyu.ControlConfigManager

            Dim moji As String

            If String.IsNullOrEmpty(Me.Name) Then
                'レジストリのcontrolNamesに保存する値。xamlにNameの設定を忘れない
                moji = Me.GetType().Name
            Else
                moji = Me.Name
            End If

            'デフォルトの値を取得する
            Dim defaultConfig As IEnumerable(Of skClasses.WPF.Gakusyu.ControlPropertyConfig) = configManager.GetDefaultConfig(moji, _strMode, _GakusyuPath, "")

            If defaultConfig.Count = 0 Then
                configManager.ConfigAdd(moji, _strMode, Me)  'デフォルト値が無ければ登録する
                defaultConfig = configManager.configsorce

            End If
            _defultConfigSource = defaultConfig.ToList()

            configManager.Load(moji, _strMode, _GakusyuPath, "")  '過去保存した値を再現する
            _ConfigSource = configManager.configsorce

            configManager.WindowPropertySet(moji, _strMode, Me)   'Windowにプロパティーをセット


        Catch ex As Exception
            'エラーは無視する
            myEventlog.WriteEntry(ex.ToString(), EventLogEntryType.Warning, 2, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 2)
        End Try

    End Sub

    Private Sub SSConfigSettei()

        If _strMode <> "基本情報" Then
            Dim configManager As New skClasses.WPF.Gakusyu.ControlConfigManager

            Try

                Dim moji As String
                If String.IsNullOrEmpty(Me.Name) Then
                    'レジストリのcontrolNamesに保存する値。xamlにNameの設定を忘れない
                    moji = Me.GetType().Name
                Else
                    moji = Me.Name
                End If

                configManager.configsorce = Nothing
                ' Starts from the stored defaults so the three grids are merged into that list
                ' rather than into the saved settings.
                configManager.configsorce = _defultConfigSource
                configManager.ConfigUpdate(moji, _strMode, UserControl11.Name, UserControl11.GcSSFiledKomokuH, True)
                configManager.ConfigUpdate(moji, _strMode, UserControl11.Name, UserControl11.GcSSFiledKomoku, True)
                configManager.ConfigUpdate(moji, _strMode, UserControl11.Name, UserControl11.GcSSNiniKomoku, True)

                ' Keeps the defaults now including the grids as Kaishi laid them out, then
                ' switches back to the saved settings so those, not the defaults, are applied
                ' below.
                _defultConfigSource = configManager.configsorce
                configManager.configsorce = _ConfigSource

                configManager.WindowPropertySet(moji, _strMode, Me)   'Windowにプロパティーをセット

                'ウィンドウのプロパティーをすべてセットする
                configManager.AllControlPropertySet(Me, _strMode)
            Catch ex As Exception
                'エラーは無視する
                myEventlog.WriteEntry(ex.ToString(), EventLogEntryType.Warning, 4, Nothing, Nothing, Nothing)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 4)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Builds the settings afresh on each save from the window, the three grids and the three
    ''' splitters of UserControl11, under the same name and mode that ControlConfigLoad reads.
    ''' Skipped in 基本情報 mode; errors are logged and ignored.
    ''' </summary>
    Private Sub ControlConfigSave()

        If _strMode <> "基本情報" Then

            Try

                Dim moji As String
                If String.IsNullOrEmpty(Me.Name) Then
                    'レジストリのcontrolNamesに保存する値。xamlにNameの設定を忘れない
                    moji = Me.GetType().Name
                Else
                    moji = Me.Name
                End If

                ' Tries again to resolve the folder when it was left empty during construction.
                If String.IsNullOrEmpty(_GakusyuPath) Then
                    GakusyuPathSet()
                End If

                Dim configManager As New skClasses.WPF.Gakusyu.ControlConfigManager
                configManager.Initialize(moji, _strMode, _GakusyuPath)  'クラスの初期値を設定

                configManager.ConfigUpdate(moji, _strMode, Me)
                configManager.ConfigAdd(moji, _strMode, UserControl11.Name, UserControl11.GcSSFiledKomokuH, True)
                configManager.ConfigAdd(moji, _strMode, UserControl11.Name, UserControl11.GcSSFiledKomoku, True)
                configManager.ConfigAdd(moji, _strMode, UserControl11.Name, UserControl11.GcSSNiniKomoku, True)


                configManager.ConfigAdd(moji, _strMode, UserControl11.Name, UserControl11.GridSplitter1, True)
                configManager.ConfigAdd(moji, _strMode, UserControl11.Name, UserControl11.GridSplitter2, True)
                configManager.ConfigAdd(moji, _strMode, UserControl11.Name, UserControl11.GridSplitter3, True)

                configManager.Save(moji, _strMode, _GakusyuPath)

            Catch ex As Exception
                'エラーは無視する
                myEventlog.WriteEntry(ex.ToString(), EventLogEntryType.Warning, 3, Nothing, Nothing, Nothing)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 3)

            End Try
        End If

    End Sub


    'contextMenuのクリックイベント
    Private Sub GcSpreadGridHyojiHabaMenu_Click(sender As Object, e As RoutedEventArgs)

        Dim moji As String
        If String.IsNullOrEmpty(Me.Name) Then
            'レジストリのcontrolNamesに保存する値。xamlにNameの設定を忘れない
            moji = Me.GetType().Name
        Else
            moji = Me.Name
        End If

        ' The clicked MenuItem sits in the ContextMenu's logical tree, so the walk climbs logical
        ' parents to the menu, then climbs the visual tree from its PlacementTarget to the owning
        ' GcSpreadGrid; if either walk finds nothing, the click does nothing.
        Dim dep As DependencyObject = CType(e.OriginalSource, DependencyObject)
        While dep IsNot Nothing AndAlso Not TypeOf dep Is ContextMenu
            dep = LogicalTreeHelper.GetParent(dep)
        End While
        If dep IsNot Nothing Then
            Dim parent As UIElement = CType(dep, ContextMenu).PlacementTarget
            While parent IsNot Nothing AndAlso Not TypeOf parent Is GcSpreadGrid
                parent = CType(VisualTreeHelper.GetParent(parent), UIElement)
            End While
            If parent IsNot Nothing AndAlso TypeOf parent Is GcSpreadGrid Then
                Dim com As GcSpreadGrid = CType(parent, GcSpreadGrid)

                Dim hyoujiHabaKanri As New skClasses.WPF.Gakusyu.DataGridHyojiHabaKanri

                ' Joins the window key and the control name: a window key of H2_InsatuSttei_Frame
                ' gives H2_InsatuSttei_Frame_[UserControl]_ followed by UserControl11.Name.
                hyoujiHabaKanri.SpreadGridHyojiHabaSettei(moji & "_[UserControl]_" & UserControl11.Name, _strMode, com, _defultConfigSource)

            End If
        End If

    End Sub


    ''' <summary>
    ''' Puts one 表示幅 item on the header grid GcSSFiledKomokuH; the other two grids get a right-click
    ''' handler that borrows that menu when a header area is clicked.
    ''' </summary>
    Private Sub ContextMenu表示幅Add()

        Dim menu As New ContextMenu
        Dim itemTest As New MenuItem With {.Header = "表示幅"}
        AddHandler itemTest.Click, AddressOf GcSpreadGridHyojiHabaMenu_Click

        menu.Items.Add(itemTest)

        UserControl11.GcSSFiledKomokuH.ContextMenu = menu

        '通常の値は宣言時に最初に登録せれる動きをヘッダーのcontextMenuにセットする
        AddHandler UserControl11.GcSSFiledKomoku.MouseRightButtonDown, AddressOf UserControl11_MouseRightButtonDown
        AddHandler UserControl11.GcSSNiniKomoku.MouseRightButtonDown, AddressOf UserControl11_MouseRightButtonDown


    End Sub

    Private Sub UserControl11_MouseRightButtonDown(sender As Object, e As MouseButtonEventArgs)

        If TypeOf e.Source Is GcSpreadGrid Then
            Dim spd As GcSpreadGrid = TryCast(e.Source, GcSpreadGrid)
            Dim hit As HitTestInfo = spd.HitTest(e.GetPosition(spd))


            If TypeOf hit Is CellHitTestInfo Then
                Dim areaRows As SpreadArea = (TryCast(hit, CellHitTestInfo)).Area

                ' A right-click on the cell area or on no area changes nothing; any other area
                ' copies the header grid's menu onto the clicked grid, where it stays for later
                ' right-clicks too.
                If areaRows = SpreadArea.None OrElse areaRows = SpreadArea.Cells Then


                Else

                    spd.ContextMenu = UserControl11.GcSSFiledKomokuH.ContextMenu

                End If

            End If

        End If


    End Sub

#Region "Dispose"

    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only records that disposal has run; later calls find the flag already set.
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region
End Class
