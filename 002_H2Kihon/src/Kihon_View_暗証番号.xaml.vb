' A dialog that edits two passwords stored on a T030 design-document view model: one for data
' updates and one for data reads. The view-model constructor loads each stored value into both its
' entry box and its confirmation box. OK checks each non-empty pair for a match. On a mismatch it
' marks the pair red and stops; otherwise it writes both values back and closes. Cancel closes
' without writing anything, and exceptions raised in OK go to the event log and file log taken
' from application properties.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Imports System.Diagnostics

Imports H2Classes.Model
Imports H2Classes.ViewModel

Imports H2Classes
Public Class Kihon_View_暗証番号
    ''' <summary>
    ''' Both loggers come from Application.Current.Properties when the window is created; TryCast
    ''' yields Nothing if the key is absent or holds another type.
    ''' </summary>
    Private myEventlog As SkClasses.Common.SkLog.SKEventLog = TryCast(Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)
    Private myFilelog As SkClasses.Common.SkLog.SKFileLog = TryCast(Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)

    ''' <summary>
    ''' Only the parameterized constructor sets this, and OK writes the accepted passwords into it.
    ''' </summary>
    Private _設計書ViewModel As ViewModel_T030_設計書

    Public Sub New()

        ' この呼び出しは､ﾃﾞｻﾞｲﾝ ｻｰﾌｪｰｽ初期化に必要です｡
        InitializeComponent()

        ' InitializeComponent() ｺｰﾙの後で初期化を追加します｡

    End Sub
    Public Sub New(設計書ViewModel As ViewModel_T030_設計書)

        ' この呼び出しは､ﾃﾞｻﾞｲﾝ ｻｰﾌｪｰｽ初期化に必要です｡
        InitializeComponent()

        ' InitializeComponent() ｺｰﾙの後で初期化を追加します｡
        _設計書ViewModel = 設計書ViewModel
        ' The entry box and the confirmation box start with the same stored value, so a pair the
        ' user leaves untouched passes the match check in OK.
        PasswordBox_データ更新用.Password = _設計書ViewModel._T030_設計書.T030_A028_暗証番号_データ更新
        PasswordBox_データ更新用Re.Password = _設計書ViewModel._T030_設計書.T030_A028_暗証番号_データ更新
        PasswordBox_データ読込用.Password = _設計書ViewModel._T030_設計書.T030_A027_暗証番号_データ読込
        PasswordBox_データ読込用Re.Password = _設計書ViewModel._T030_設計書.T030_A027_暗証番号_データ読込
    End Sub

    Private Sub Window_Initialized(sender As Object, e As EventArgs)
        Dim myResourceManager As New H2Classes.WPF.Design.ResourceManager()
        Try
            Dim myGlobal_Variable As Global_Variable = TryCast(Application.Current.Properties("variable"), Global_Variable)
            Dim myImageSource As ImageSource
            ' The icon comes from a resource named in the global variables; any failure here is
            ' swallowed and the default icon stays.
            myImageSource = myResourceManager.CreateBitmapSource(myGlobal_Variable.ApplicationIconImageResourceName)
            If Not myImageSource Is Nothing Then Icon = myImageSource
        Catch ex As Exception

        End Try

    End Sub

    Private Sub Button_OK_Click(sender As Object, e As RoutedEventArgs) Handles Button_OK.Click
        Try

            ' An empty update password skips the match check. For example, "" with "1234" in the
            ' confirmation box shows no message, and "" is saved.
            If Not PasswordBox_データ更新用.Password = "" Then
                If Not PasswordBox_データ更新用.Password = PasswordBox_データ更新用Re.Password Then
                    MessageBox.Show("「データ更新用 暗証番号」が一致しません。")
                    ' Exit Sub leaves the view model unchanged and the window open so the user can
                    ' correct the pair.
                    PasswordBox_データ更新用.BorderBrush = New SolidColorBrush(Colors.Red)
                    PasswordBox_データ更新用Re.BorderBrush = New SolidColorBrush(Colors.Red)
                    Exit Sub
                Else
                    ' Restores the normal border colour in case an earlier click turned it red.
                    PasswordBox_データ更新用.BorderBrush = New BrushConverter().ConvertFromString("#FFABADB3")
                    PasswordBox_データ更新用Re.BorderBrush = New BrushConverter().ConvertFromString("#FFABADB3")
                End If
            End If

            If Not PasswordBox_データ読込用.Password = "" Then
                If Not PasswordBox_データ読込用.Password = PasswordBox_データ読込用Re.Password Then
                    MessageBox.Show("「データ読込用 暗証番号」が一致しません。")
                    PasswordBox_データ読込用.BorderBrush = New SolidColorBrush(Colors.Red)
                    PasswordBox_データ読込用Re.BorderBrush = New SolidColorBrush(Colors.Red)
                    Exit Sub
                Else
                    PasswordBox_データ読込用.BorderBrush = New BrushConverter().ConvertFromString("#FFABADB3")
                    PasswordBox_データ読込用Re.BorderBrush = New BrushConverter().ConvertFromString("#FFABADB3")
                End If
            End If

            ' This write is reached only after both checks pass, so a mismatch in either pair
            ' changes neither stored value.
            _設計書ViewModel._T030_設計書.T030_A027_暗証番号_データ読込 = PasswordBox_データ読込用.Password
            _設計書ViewModel._T030_設計書.T030_A028_暗証番号_データ更新 = PasswordBox_データ更新用.Password

            MessageBox.Show("暗証番号を設定しました。")

            Me.Close()

        Catch ex As Exception
            ' The failure is only logged; no message is shown, and the window stays open.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

    End Sub

    Private Sub Button_キャンセル_Click(sender As Object, e As RoutedEventArgs) Handles Button_キャンセル.Click
        Me.Close()

    End Sub
End Class
