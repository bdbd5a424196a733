' Hosts a selection user control inside a plain window and keeps the window's layout between
' sessions. A caller assigns Select_View_UserControl_property, which sets the window title,
' subscribes to the control's two close events and places the control in Gridroot. 画面閉じる closes
' the window with DialogResult True, while userControlから閉じる closes it without setting
' DialogResult. On Loaded, saved layout for this window is read from a ConfigData folder, and on
' Unloaded the current layout is written back through the same config list. Errors in icon
' loading, control hosting and layout loading are logged as warnings to both the event log and the
' file log and are not rethrown.
Imports System.ComponentModel
Imports System.IO
Imports SkClasses.Common.SkLog
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2Classes.WPF.Design
Imports SkClasses.WPF.Common.CommonActionSubs
Imports skClasses.WPF.Gakusyu
Imports SkProtection.SkProtection
Imports SkClasses.WPF.TextBoxDoubleClickDragCopy
Imports System.Windows
Imports H2.Kiniri
Imports System.Windows.Media


''' <summary>
'''  H2.Select名前空間のSelect_View_Dummyクラス
''' </summary>
Partial Public Class Select_View_Dummy

    Inherits Window
    ''' <summary>
    ''' This field and the two log fields come from application-wide Properties. TryCast leaves them
    ''' Nothing when an entry is missing or has another type.
    ''' </summary>
    Protected Global_Protect As SkProtection_GI = TryCast(Application.Current.Properties("protect"), SkProtection_GI)
    Private _GakusyuPath As String
    ''' <summary>
    ''' Holds the config entries read in ControlConfigLoad, so that ControlConfigSave updates and
    ''' saves that same list.
    ''' </summary>
    Dim _ConfigSource As List(Of ControlPropertyConfig)
    Dim myEventlog As SkEventLog = TryCast(Application.Current.Properties("eventlog"), SkEventLog)
    Dim myFilelog As SKFileLog = TryCast(Application.Current.Properties("filelog"), SKFileLog)

    Private _Select_View_UserControl As Select_View_UserControl

    ''' <summary>
    ''' WindowのIcon変更 WindowStyle="NONE" で使用不可
    ''' </summary>
    Private Sub Window_Initialized(sender As Object, e As EventArgs)
        ' The icon resource name comes from the shared Global_Variable. If the bitmap is Nothing
        ' the default icon stays, and any exception is only logged.
        Dim resource As New ResourceManager
        Try
            Dim iconSource As ImageSource
            Dim variable As Global_Variable = TryCast(Application.Current.Properties("variable"), Global_Variable)
            iconSource = resource.CreateBitmapSource(variable.ApplicationIconImageResourceName)
            If iconSource IsNot Nothing Then
                Me.Icon = iconSource
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    Public Property Select_View_UserControl_property As Select_View_UserControl
        Get
            Return _Select_View_UserControl
        End Get
        Set(value As Select_View_UserControl)
            Try
                Me.Title = value._WindowTitle
                _Select_View_UserControl = value
                ' Removing each handler before adding it keeps a single subscription, even when
                ' the same control is assigned again.
                RemoveHandler _Select_View_UserControl.画面閉じる, AddressOf 画面閉じる
                AddHandler _Select_View_UserControl.画面閉じる, AddressOf 画面閉じる
                RemoveHandler _Select_View_UserControl.usercontrolから閉じる, AddressOf userControlから閉じる
                AddHandler _Select_View_UserControl.usercontrolから閉じる, AddressOf userControlから閉じる
                value.HorizontalAlignment = HorizontalAlignment.Stretch
                value.VerticalAlignment = VerticalAlignment.Stretch
                ' NaN means auto size, so with Stretch alignment the control fills Gridroot
                ' instead of keeping a fixed designed size.
                value.Width = Double.NaN
                value.Height = Double.NaN
                Me.Gridroot.Children.Add(value)
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            End Try
        End Set
    End Property

    Private Sub 画面閉じる()
        RemoveHandler _Select_View_UserControl.画面閉じる, AddressOf 画面閉じる
        ' A ShowDialog caller receives True as the normal finish. The handler is detached first so
        ' that a repeated event does not reach the closed window.
        Me.DialogResult = True
        Me.Close()
    End Sub

    Private Sub Window_Closing(sender As Object, e As CancelEventArgs)
        ' Detaches the hosted control, expected at index 0, because a WPF element can have only
        ' one logical parent and may need to be placed again.
        Me.Gridroot.Children.RemoveAt(0)
    End Sub

    Private Sub userControlから閉じる()

        ' Closes without setting DialogResult, so a ShowDialog caller does not receive True.
        Me.Close()

    End Sub

    Private Sub Window_GotFocus(sender As Object, e As RoutedEventArgs)
        ' Clears Topmost once the window has focus, so it stops staying above other windows.
        Me.Topmost = False
    End Sub

    Private Sub Window_ContentRendered(sender As Object, e As EventArgs)
        ' Select_View_UserControl_property must be assigned before the first render.
        _Select_View_UserControl.Select_View_UserControl_Window_ContentRendered()
    End Sub
#Region "Gakusyu"

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        Try
            ControlConfigLoad()
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    Protected Sub ControlConfigLoad()
        Dim vmp As New ViewModel_Path()
        ' Gives a path such as <OEM folder>\ConfigData\H2.Select.Select_View_Dummy, where ProKubu
        ' selects the OEM folder.
        _GakusyuPath = Path.Combine(vmp.getOEM_Registry_Name_Folder(Global_Protect.ProKubu), "ConfigData", "H2.Select." + Me.GetType().Name)
        Dim manager As New ControlConfigManager
        Dim sorcename As String
        ' Uses the XAML Name as the config key when it is present, otherwise the type name.
        ' ControlConfigSave derives the key the same way.
        If String.IsNullOrEmpty(Me.Name) Then
            sorcename = Me.GetType().Name
        Else
            sorcename = Me.Name
        End If
        Dim winKey As String = ""
        manager.Load(sorcename, winKey, _GakusyuPath, "")
        _ConfigSource = manager.configsorce
        ' With no saved entries, the height becomes 95% of the screen containing the window
        ' rectangle; for example, a 1080-pixel screen gives 1026. Otherwise the saved properties
        ' are applied.
        If manager.configsorce.Count < 1 Then
            Dim currentScreen = Forms.Screen.FromRectangle(New System.Drawing.Rectangle(CType(Left, Integer), CType(Top, Integer), CType(Width, Integer), CType(Height, Integer)))
            Height = currentScreen.Bounds.Height * 0.95
        Else
            manager.WindowPropertySet(sorcename, winKey, Me)
        End If
    End Sub

    Private Sub ControlConfigSave()
        Dim sorcename As String
        If String.IsNullOrEmpty(Me.Name) Then
            sorcename = Me.GetType().Name
        Else
            sorcename = Me.Name
        End If
        Dim winKey As String = ""
        Dim manager As New ControlConfigManager
        ' Reuses the list from ControlConfigLoad, so the current window state replaces the loaded
        ' entries before saving.
        manager.configsorce = _ConfigSource
        manager.ConfigUpdate(sorcename, winKey, Me)
        ' Rebuilds the path when loading never reached its assignment, for example when it threw
        ' earlier.
        If _GakusyuPath Is Nothing Then
            Dim vmp As New ViewModel_Path()
            _GakusyuPath = Path.Combine(vmp.getOEM_Registry_Name_Folder(Global_Protect.ProKubu), "ConfigData", "H2.Select." + Me.GetType().Name)
        End If
        If _GakusyuPath IsNot Nothing Then
            manager.SaveAfterLoad(sorcename, winKey, _GakusyuPath)
        End If
    End Sub
    Private Sub Window_Unloaded(sender As Object, e As RoutedEventArgs)
        ControlConfigSave()
    End Sub

#End Region

End Class
