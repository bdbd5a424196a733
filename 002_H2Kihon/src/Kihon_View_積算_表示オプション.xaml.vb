' A dialog that edits the titles and display positions of up to four estimates (積算) of a design
' document held in ViewModel_T030_設計書. On load it copies four titles into text boxes, and it
' copies a position string into combo boxes, one character per slot. It disables slots 1–3 that
' lack a T031 row, and in input-support modes 1 and 2 it locks the positions. When the user picks
' a position, check非表示 moves any clashing slot to a free value, and the Check中 flag guards against
' re-entry. OK writes the titles and the joined position string back and sets DialogResult True,
' while Cancel sets False and writes nothing.
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2Classes.WPF.Design
Imports SkClasses.Common.SkLog
Imports SkClasses.WPF.Collections
Imports System.Windows
Imports System.Windows.Media

Public Class Kihon_View_積算_表示オプション
    ''' <summary>
    ''' Both loggers are used only in the catch blocks of Window_Loaded and ButtonOK_Click, where
    ''' exceptions are recorded as warnings.
    ''' </summary>
    Private myEventlog As SKEventLog = TryCast(Application.Current.Properties("eventlog"), SKEventLog)
    Private myFilelog As SKFileLog = TryCast(Application.Current.Properties("filelog"), SKFileLog)

    Private _設計書ViewModel As ViewModel_T030_設計書
    Private _入力支援モード As Integer
    ''' <summary>
    ''' This is read only in Window_Loaded, so it must be set before the window loads. A slot whose
    ''' ID matches it stays enabled even without an existing T031 row.
    ''' </summary>
    Friend _create積算ID As Integer = 0

    Public Sub New()
        ' この呼び出しは、デザイナーで必要です。
        InitializeComponent()


        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub
    ''' <summary>
    ''' The view model is read in Window_Loaded and written in ButtonOK_Click, and 入力支援モード decides
    ''' whether the positions are locked.
    ''' </summary>
    Public Sub New(ByVal 設計書ViewModel As ViewModel_T030_設計書, ByVal 積算数 As Integer, ByVal 入力支援モード As Integer)
        ' この呼び出しは、デザイナーで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        _設計書ViewModel = 設計書ViewModel
        _入力支援モード = 入力支援モード

    End Sub

    ''' <summary>
    ''' Any exception here is swallowed, which leaves the window icon unchanged.
    ''' </summary>
    Private Sub Window_Initialized(sender As Object, e As EventArgs)
        '*** アイコンの作成 *****************************************************
        Dim rm As ResourceManager = New ResourceManager()
        Try
            Dim ImageSource As ImageSource
            'ｼｽﾃﾑｸﾗｽｵﾌﾞｼﾞｪｸﾄの作成
            Dim gv As Global_Variable = TryCast(Application.Current.Properties("variable"), Global_Variable)
            '親クラスから拡張子無しのアイコンイメージ名称を取得してアイコンイメージリソースを生成
            ImageSource = rm.CreateBitmapSource(gv.ApplicationIconImageResourceName)
            If Not ImageSource Is Nothing Then
                Icon = ImageSource
            End If
        Catch ex As Exception
        End Try

    End Sub
    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        Try
            TextBox積算タイトル0.Text = _設計書ViewModel._T030_設計書.get積算タイトル(0)
            TextBox積算タイトル1.Text = _設計書ViewModel._T030_設計書.get積算タイトル(1)
            TextBox積算タイトル2.Text = _設計書ViewModel._T030_設計書.get積算タイトル(2)
            TextBox積算タイトル3.Text = _設計書ViewModel._T030_設計書.get積算タイトル(3)


            ' All four combo boxes share one item dictionary, so they offer identical choices.
            Dim items0 As H2.Kihon.Kihon_Model.表示位置Items = New H2.Kihon.Kihon_Model.表示位置Items()
            ComboBox表示位置0.ItemsSource = items0.dic表示位置
            ComboBox表示位置1.ItemsSource = items0.dic表示位置
            ComboBox表示位置2.ItemsSource = items0.dic表示位置
            ComboBox表示位置3.ItemsSource = items0.dic表示位置

            ' Character i of the position string selects combo i; for example, "2013" gives slot 0
            ' the value "2" and slot 1 the value "0". A shorter string leaves the later combos
            ' unselected. A Nothing value throws here, so the rest of the setup is skipped and the
            ' exception is logged.
            Dim 表示 As String = _設計書ViewModel._T030_設計書.T030_A035_積算表示
            If 表示.Length >= 1 Then
                ComboBox表示位置0.SelectedValue = 表示.Substring(0, 1)
            End If
            If 表示.Length >= 2 Then
                ComboBox表示位置1.SelectedValue = 表示.Substring(1, 1)
            End If
            If 表示.Length >= 3 Then
                ComboBox表示位置2.SelectedValue = 表示.Substring(2, 1)
            End If
            If 表示.Length >= 4 Then
                ComboBox表示位置3.SelectedValue = 表示.Substring(3, 1)
            End If
            ' Slots 1–3 are disabled when no T031 row carries that 積算ID and the ID is not
            ' _create積算ID. Slot 0 is never disabled.
            If _設計書ViewModel.childViewModel_T031_設計書_積算.lstT031_設計書_積算.Where(Function(c) c.T031_L001_積算ID = 1).Count < 1 And _create積算ID <> 1 Then
                TextBox積算タイトル1.IsEnabled = False
                ComboBox表示位置1.IsEnabled = False
            End If
            If _設計書ViewModel.childViewModel_T031_設計書_積算.lstT031_設計書_積算.Where(Function(c) c.T031_L001_積算ID = 2).Count < 1 And _create積算ID <> 2 Then
                TextBox積算タイトル2.IsEnabled = False
                ComboBox表示位置2.IsEnabled = False
            End If
            If _設計書ViewModel.childViewModel_T031_設計書_積算.lstT031_設計書_積算.Where(Function(c) c.T031_L001_積算ID = 3).Count < 1 And _create積算ID <> 3 Then
                TextBox積算タイトル3.IsEnabled = False
                ComboBox表示位置3.IsEnabled = False
            End If
            Dim 積算支援モード As Integer = _入力支援モード
            ' These assignments happen without keyboard focus, so the SelectionChanged handlers do
            ' not call check非表示.
            Select Case 積算支援モード
                Case 1, 2
                    ComboBox表示位置0.IsEnabled = False
                    ComboBox表示位置1.IsEnabled = False
                    ComboBox表示位置2.IsEnabled = False
                    ComboBox表示位置3.IsEnabled = False
                    ComboBox表示位置0.SelectedValue = "0"
                    ComboBox表示位置1.SelectedValue = "1"
                    ComboBox表示位置2.SelectedValue = "2"
                    ComboBox表示位置3.SelectedValue = "3"
                Case Else

            End Select

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

        End Try


    End Sub
    Private Sub ButtonOK_Click(sender As Object, e As RoutedEventArgs) Handles ButtonOK.Click
        Try

            _設計書ViewModel.set積算タイトル(0, TextBox積算タイトル0.Text)
            _設計書ViewModel.set積算タイトル(1, TextBox積算タイトル1.Text)
            _設計書ViewModel.set積算タイトル(2, TextBox積算タイトル2.Text)
            _設計書ViewModel.set積算タイトル(3, TextBox積算タイトル3.Text)

            ' The selected values are joined in slot order into the string that Window_Loaded
            ' splits. A combo with no selection adds nothing, which shortens the string.
            _設計書ViewModel._T030_設計書.T030_A035_積算表示 = ComboBox表示位置0.SelectedValue & ComboBox表示位置1.SelectedValue & ComboBox表示位置2.SelectedValue & ComboBox表示位置3.SelectedValue

            Me.DialogResult = True
            Me.Close()
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

        End Try

    End Sub

    Private Sub Buttonキャンセル_Click(sender As Object, e As RoutedEventArgs) Handles Buttonキャンセル.Click
        Me.DialogResult = False
        Me.Close()
    End Sub

    Private Sub ComboBox表示位置0_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs) Handles ComboBox表示位置0.SelectionChanged
        ' Only a change made while this combo has keyboard focus triggers the check. Check中 stops
        ' the reassignments inside check非表示 from recursing.
        If ComboBox表示位置0.IsKeyboardFocusWithin = True And Check中 = False Then
            check非表示(ComboBox表示位置0, 0)
        End If

    End Sub

    Private Sub ComboBox表示位置1_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs) Handles ComboBox表示位置1.SelectionChanged
        If ComboBox表示位置1.IsKeyboardFocusWithin = True And Check中 = False Then
            check非表示(ComboBox表示位置1, 1)
        End If

    End Sub

    Private Sub ComboBox表示位置2_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs) Handles ComboBox表示位置2.SelectionChanged
        If ComboBox表示位置2.IsKeyboardFocusWithin = True And Check中 = False Then
            check非表示(ComboBox表示位置2, 2)
        End If

    End Sub

    Private Sub ComboBox表示位置3_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs) Handles ComboBox表示位置3.SelectionChanged
        If ComboBox表示位置3.IsKeyboardFocusWithin = True And Check中 = False Then
            check非表示(ComboBox表示位置3, 3)
        End If

    End Sub
    Private Check中 As Boolean = False

    ''' <summary>
    ''' If the values of the enabled slots join to a blank string, a message is shown and the active
    ''' slot is reset to "0". After that, any other slot holding the active slot's value is moved to
    ''' a free value, so the user's choice wins. The function always returns True.
    ''' </summary>
    Private Function check非表示(ByVal activeComboBox As Controls.ComboBox, ByVal activeComboIndex As Integer) As Boolean
        Check中 = True


        Dim allSelect As String = ""
        If ComboBox表示位置0.IsEnabled Then allSelect &= Me.ComboBox表示位置0.SelectedValue
        If ComboBox表示位置1.IsEnabled Then allSelect &= Me.ComboBox表示位置1.SelectedValue
        If ComboBox表示位置2.IsEnabled Then allSelect &= Me.ComboBox表示位置2.SelectedValue
        If ComboBox表示位置3.IsEnabled Then allSelect &= Me.ComboBox表示位置3.SelectedValue
        If Trim(allSelect) = "" Then '全ての積算を非表示にする事はできません。
            MessageBox.Show("全ての積算を非表示にする事はできません。")
            activeComboBox.SelectedValue = "0"
        End If

        ' For example, with slots "0","1","2","3", suppose the user sets slot 2 to "0". Slot 0 now
        ' clashes and receives "2", the value that slot 2 gave up.
        If activeComboIndex <> 0 AndAlso Me.ComboBox表示位置0.SelectedValue = activeComboBox.SelectedValue Then
            Me.ComboBox表示位置0.SelectedValue = Me.空いているコンボIndex
        End If
        If activeComboIndex <> 1 AndAlso Me.ComboBox表示位置1.SelectedValue = activeComboBox.SelectedValue Then
            Me.ComboBox表示位置1.SelectedValue = Me.空いているコンボIndex
        End If
        If activeComboIndex <> 2 AndAlso Me.ComboBox表示位置2.SelectedValue = activeComboBox.SelectedValue Then
            Me.ComboBox表示位置2.SelectedValue = Me.空いているコンボIndex
        End If
        If activeComboIndex <> 3 AndAlso Me.ComboBox表示位置3.SelectedValue = activeComboBox.SelectedValue Then
            Me.ComboBox表示位置3.SelectedValue = Me.空いているコンボIndex
        End If
        Check中 = False
        Return True
    End Function

    ''' <summary>
    ''' The function returns the lowest of "0" to "3" that no combo currently selects, counting
    ''' disabled combos too. The integer literals are converted to strings for the comparisons and
    ''' for ret. If all four values are taken, ret stays Nothing.
    ''' </summary>
    Private Function 空いているコンボIndex() As String
        Dim ret As String
        Dim list As New List(Of String)
        list.Add(Me.ComboBox表示位置0.SelectedValue)
        list.Add(Me.ComboBox表示位置1.SelectedValue)
        list.Add(Me.ComboBox表示位置2.SelectedValue)
        list.Add(Me.ComboBox表示位置3.SelectedValue)
        If list.Contains(0) = False Then
            ret = 0
        ElseIf list.Contains(1) = False Then
            ret = 1
        ElseIf list.Contains(2) = False Then
            ret = 2
        ElseIf list.Contains(3) = False Then
            ret = 3
        End If
        Return ret
    End Function

End Class
