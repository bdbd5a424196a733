' Dialog that adds a new estimate slot to a design document held by the given ViewModel_T030_設計書.
' On load it takes the first free estimate ID from 1 to 3 and restores the saved input-support
' mode: 0 for new/other, 1 for change, 2 for progress. The radio handlers then keep the copy
' options, the source-estimate combo and the position labels in step. On OK it writes the title
' and mode back into the document. It closes with DialogResult True, and the Friend fields keep
' the source ID, the created ID and the two copy flags.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports H2Classes.Model
Imports H2Classes.ViewModel

Public Class Kihon_View_積算_変更出来高設計書_編集
    ''' <summary>
    ''' TryCast leaves these loggers Nothing if the application property is missing or is of another
    ''' type.
    ''' </summary>
    Private myEventlog As SkClasses.Common.SkLog.SKEventLog = TryCast(Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)
    Private myFilelog As SkClasses.Common.SkLog.SKFileLog = TryCast(Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)
    Private _設計書ViewModel As ViewModel_T030_設計書

    ''' <summary>
    ''' Set only on OK, from the combo's selected value; an empty selection gives 0 through
    ''' CInt(Nothing).
    ''' </summary>
    Friend _source積算ID As Integer
    ''' <summary>
    ''' Stays 0 when IDs 1 to 3 are all in use, which is how Window_Loaded detects that there is no
    ''' free slot.
    ''' </summary>
    Friend _create積算ID As Integer = 0

    ''' <summary>
    ''' Holds the mode last applied by change入力モード and is passed on to the display-options window.
    ''' </summary>
    Private _入力支援モード As Integer
    Friend bln元設計の内容を複写する As Boolean
    Friend bln元設計の数量複写 As Boolean

    Public Sub New()
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
    End Sub

    Public Sub New(設計書ViewModel As ViewModel_T030_設計書)
        Me.New()
        _設計書ViewModel = 設計書ViewModel
    End Sub

    Private Sub Window_Initialized(sender As Object, e As EventArgs)
        Try
            Dim g As Global_Variable = TryCast(Application.Current.Properties("variable"), Global_Variable)
            ' Recoloring is skipped for program kinds 17 and 19 and when the per-kind color
            ' setting is off.
            If g IsNot Nothing AndAlso g.Program_Kubu <> 17 AndAlso g.Program_Kubu <> 19 Then
                If g.Isプログラム区分別色設定有り = True Then
                    Dim myBrush As SolidColorBrush
                    myBrush = CType(TryFindResource("MainBackground"), SolidColorBrush)
                    If myBrush IsNot Nothing Then
                        ' Changes the shared resource brush in place, so every element bound to
                        ' MainBackground takes the configured color.
                        myBrush.Color = CType(System.Windows.Media.ColorConverter.ConvertFromString(g.BackgroundColor_WindowBase), Color)
                    End If
                    myBrush = CType(TryFindResource("LabelForegroundSolidBorderBrush"), SolidColorBrush)
                    If myBrush IsNot Nothing Then
                        myBrush.Color = CType(System.Windows.Media.ColorConverter.ConvertFromString(g.ForegroundColor_Label), Color)
                    End If
                    myBrush = CType(TryFindResource("LabelBackgroundSolidBorderBrush"), SolidColorBrush)
                    If myBrush IsNot Nothing Then
                        myBrush.Color = CType(System.Windows.Media.ColorConverter.ConvertFromString(g.BackgroundColor_Label), Color)
                    End If
                End If
            End If

            Dim myResourceManager As New H2Classes.WPF.Design.ResourceManager
            ' Any failure while loading the icon is swallowed here, so the window keeps its
            ' default icon and initialization goes on.
            Try
                Dim myImage = myResourceManager.CreateBitmapSource(g.ApplicationIconImageResourceName)
                If myImage IsNot Nothing Then
                    Me.Icon = myImage
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
            myEventlog.WriteEntry(ex.StackTrace, System.Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.StackTrace, System.Diagnostics.EventLogEntryType.Warning, 1)
        End Try
    End Sub

    'ウインドウが開かれた時
    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)

        Try
            '追加する積算IDを決める
            For int番号 = 1 To 3
                ' Takes the lowest ID from 1 to 3 that no existing estimate uses; for example,
                ' existing IDs {0,1,3} give 2.
                If _設計書ViewModel.childViewModel_T031_設計書_積算.lstT031_設計書_積算.Where(Function(c) c.T031_L001_積算ID = int番号).Count <= 0 Then
                    Me._create積算ID = int番号
                    Exit For
                End If
            Next

            If Me._create積算ID = 0 Then
                MessageBox.Show("追加する積算の空きがありません。 処理を中止します。")
                Me.DialogResult = False
                Me.Close()
            Else
                Me.TextBox_追加する積算.Text = Me._設計書ViewModel._T030_設計書.get積算タイトル(Me._create積算ID)
                Update_TextBlock_表示位置(Me.TextBlock_表示位置_追加積算, Me._create積算ID)
            End If

            ' A first added estimate (ID 1) always starts in change mode; otherwise the mode
            ' stored on the document is restored.
            If Me._create積算ID = 1 Then
                change入力モード(1)
            Else
                change入力モード(Me._設計書ViewModel._T030_設計書.T030_I012_入力支援モード)
            End If

            set元設計ComboBox()
            ' Preselects source value 0, which also fires SelectionChanged and fills the source
            ' position label.
            Me.ComboBox_元設計の積算.SelectedValue = 0

        Catch ex As Exception
            myEventlog.WriteEntry(ex.StackTrace, System.Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.StackTrace, System.Diagnostics.EventLogEntryType.Warning, 1)
        End Try

    End Sub

    Private Function set元設計ComboBox() As Boolean
        Try
            '元設計の積算
            Dim d As New Dictionary(Of Integer, String)
            ' Maps every existing estimate ID to its title for the source combo. A duplicate ID
            ' makes Dictionary.Add throw, so ItemsSource is not replaced and the function returns
            ' False.
            For Each r In _設計書ViewModel.childViewModel_T031_設計書_積算.lstT031_設計書_積算.Select(Function(c) c)
                d.Add(r.T031_L001_積算ID, _設計書ViewModel._T030_設計書.get積算タイトル(r.T031_L001_積算ID))
            Next
            ' ComboBoxに配列を設定
            Me.ComboBox_元設計の積算.ItemsSource = d

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)

            Return False
        End Try
    End Function

    ''' <summary>  入力支援モードの実現       </summary>
    ''' <param name="int入力モード"></param>
    ''' <remarks></remarks>
    Private Sub change入力モード(ByVal int入力モード As Integer)

        ' The mode is stored before validation, so an out-of-range value is kept even though it is
        ' reported.
        Me._入力支援モード = int入力モード

        Select Case int入力モード
            Case 0  '新規
                Me.RadioButton_新規_その他.IsChecked = True
                Me.StackPanel_元設計の内容を複写.Visibility = Visibility.Visible
                Me.Border_変更.Background = Nothing
                ' Setting these radios raises their Handles-wired Checked events, which show the
                ' source selector and set the copy flags. Progress mode copies content but not
                ' quantities; the other two copy both.
                Me.RadioButton_複写する.IsChecked = True
                Me.RadioButton_数量複写する.IsChecked = True
            Case 1  '変更
                Me.RadioButton_変更.IsChecked = True
                Me.Border_新規_その他.Background = Nothing
                Me.StackPanel_元設計の内容を複写.Visibility = Visibility.Collapsed
                Me.RadioButton_複写する.IsChecked = True
                Me.RadioButton_数量複写する.IsChecked = True
            Case 2  '出来高
                Me.RadioButton_出来高.IsChecked = True
                Me.Border_新規_その他.Background = Nothing
                Me.Border_変更.Background = Nothing
                Me.StackPanel_元設計の内容を複写.Visibility = Visibility.Collapsed
                Me.RadioButton_複写する.IsChecked = True
                Me.RadioButton_数量複写しない.IsChecked = True
            Case Else
                MessageBox.Show("設計書入力モードの値に問題があります。 ")
        End Select
    End Sub

    Private Sub RadioButton_新規_その他_Checked(sender As Object, e As RoutedEventArgs)
        change入力モード(0)
    End Sub

    Private Sub RadioButton_変更_Checked(sender As Object, e As RoutedEventArgs)
        change入力モード(1)
    End Sub

    Private Sub RadioButton_出来高_Checked(sender As Object, e As RoutedEventArgs)
        change入力モード(2)
    End Sub


    Private Sub ComboBox_元設計の積算_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' CInt of an empty selection gives 0, which shows the position of estimate 0.
        Update_TextBlock_表示位置(Me.TextBlock_表示位置_元設計, CInt(Me.ComboBox_元設計の積算.SelectedValue))
    End Sub

    Private Function Update_TextBlock_表示位置(textBlock As TextBlock, selectID As Integer) As Boolean
        ' IDs above 3 have no character in the display string, so the label is cleared.
        If selectID > 3 Then
            textBlock.Text = ""
            Exit Function
        End If

        '画面表示位置は積算1..積算4で表示順(左から)0,1,2,3を示す。
        '画面表示順を積算表示(定型帳票)のインデックスにマッピングする。
        Dim strResult As String = _設計書ViewModel._T030_設計書.T030_A035_積算表示
        If strResult.Length >= 4 Then
            ' The display string holds one character per display slot; selectID 2 reads its third
            ' character. The character is then looked up in 表示位置Items to get the label text, and
            ' an unknown key leaves the label blank.
            Dim strSplit As String = strResult.Substring(selectID, 1)

            Dim aaa As New H2.Kihon.Kihon_Model.表示位置Items

            If aaa.dic表示位置.ContainsKey(strSplit) = True Then
                textBlock.Text = aaa.dic表示位置(strSplit)
            Else
                textBlock.Text = ""
            End If
        Else
            textBlock.Text = ""
        End If

    End Function

    Private Sub Button表示オプション_Click(sender As Object, e As RoutedEventArgs) Handles Button表示オプション.Click
        ' The second argument is the next ID after the highest existing one; for example, IDs
        ' {0,1} give 2, and an empty list gives 0+1 = 1 through DefaultIfEmpty.
        Dim wnd As New Kihon_View_積算_表示オプション(Me._設計書ViewModel, _
                _設計書ViewModel.childViewModel_T031_設計書_積算.lstT031_設計書_積算.Select(Function(a) a.T031_L001_積算ID).DefaultIfEmpty(0).Max + 1, Me._入力支援モード) With {._create積算ID = Me._create積算ID}
        wnd.ShowDialog()

        If wnd.DialogResult = True Then
            ' The options window can change titles, so the combo is rebuilt. The earlier selection
            ' is restored by value, and both position labels are refreshed afterwards.
            Dim selectedValue As Integer = CInt(Me.ComboBox_元設計の積算.SelectedValue)
            set元設計ComboBox()
            Me.ComboBox_元設計の積算.SelectedValue = selectedValue
            Me.TextBox_追加する積算.Text = Me._設計書ViewModel._T030_設計書.get積算タイトル(Me._create積算ID)
            Update_TextBlock_表示位置(Me.TextBlock_表示位置_元設計, selectedValue)
            Update_TextBlock_表示位置(Me.TextBlock_表示位置_追加積算, Me._create積算ID)
        End If

    End Sub

    Private Sub Button_OK_Click(sender As Object, e As RoutedEventArgs) Handles Button_OK.Click
        Try
            ' A blank title leaves the dialog open so the user can correct it.
            If Trim(Me.TextBox_追加する積算.Text) = "" Then
                MessageBox.Show("設計書名が入力されていません。")
                Exit Sub
            End If
            Me._source積算ID = CInt(Me.ComboBox_元設計の積算.SelectedValue)
            ' The title is written to the ViewModel before the mode, and both are kept even if a
            ' later step throws.
            Me._設計書ViewModel.set積算タイトル(Me._create積算ID, Trim(Me.TextBox_追加する積算.Text))

            ' The first checked radio wins; if none is checked, the mode falls back to 0, the same
            ' as new/other.
            Select Case True
                Case RadioButton_変更.IsChecked = True
                    Me._設計書ViewModel._T030_設計書.T030_I012_入力支援モード = 1
                Case RadioButton_出来高.IsChecked = True
                    Me._設計書ViewModel._T030_設計書.T030_I012_入力支援モード = 2
                Case RadioButton_新規_その他.IsChecked = True
                    Me._設計書ViewModel._T030_設計書.T030_I012_入力支援モード = 0
                Case Else
                    Me._設計書ViewModel._T030_設計書.T030_I012_入力支援モード = 0
            End Select

            ' Setting DialogResult on a window opened with ShowDialog also ends the dialog; the
            ' explicit Close follows it.
            Me.DialogResult = True
            Me.Close()
        Catch ex As Exception
            ' On failure only the message is logged, and the dialog stays open with any title
            ' already written.
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
        End Try
    End Sub

    Private Sub Button_キャンセル_Click(sender As Object, e As RoutedEventArgs) Handles Button_キャンセル.Click
        Me.DialogResult = False
        Me.Close()
    End Sub

    Private Sub RadioButton_複写する_Checked(sender As Object, e As RoutedEventArgs) Handles RadioButton_複写する.Checked
        Me.Label_元設計の指定.Visibility = Visibility.Visible
        Me.ComboBox_元設計の積算.Visibility = Visibility.Visible
        Me.bln元設計の内容を複写する = True
    End Sub

    Private Sub RadioButton_複写しない_Checked(sender As Object, e As RoutedEventArgs) Handles RadioButton_複写しない.Checked
        ' Hiding the source selector does not reset its selection, so OK still records the last
        ' selected source ID.
        Me.Label_元設計の指定.Visibility = Visibility.Collapsed
        Me.ComboBox_元設計の積算.Visibility = Visibility.Collapsed
        Me.bln元設計の内容を複写する = False
    End Sub

    Private Sub RadioButton_数量複写する_Checked(sender As Object, e As RoutedEventArgs) Handles RadioButton_数量複写する.Checked
        ' This flag is read together with bln元設計の内容を複写する; it is set even while content copying is
        ' off.
        Me.bln元設計の数量複写 = True
    End Sub

    Private Sub RadioButton_数量複写しない_Checked(sender As Object, e As RoutedEventArgs) Handles RadioButton_数量複写しない.Checked
        Me.bln元設計の数量複写 = False
    End Sub

End Class
