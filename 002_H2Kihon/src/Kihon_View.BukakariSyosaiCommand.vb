' Opens a modal detail dialog where the per-work-type (工種別) 歩掛 dates are viewed and edited, then
' writes the dialog's result back into the two view models. The execute handler makes sure a 工種別歩掛
' row list is cached, rebuilding it from the selected 歩掛年度 and date when no 工種別歩掛年度 string is
' selected. It prepares BukakariNedoItemSouce, hands the rules, dates and lists to
' Kihon_View_BukakariSyosai, and shows it. On OK it updates the stored string, list and selection;
' otherwise it reconciles the item source with the stored string. The can-execute handler gates
' the command and also drives the detail button's visibility.
Option Strict On
Option Explicit On

Imports System.Windows
Imports H2Classes.Model
Imports SkClasses.Common
Imports SkClasses.Common.Constants
Imports SkClasses.Common.Util
Imports SkClasses.WPF
Imports Microsoft.Web.WebView2.Core
Imports H2Classes
Imports H2Classes.View
Imports H2Classes.ViewModel

Partial Public Class Kihon_View
    Inherits System.Windows.Window


    ''' <summary>
    ''' Later steps read Selected_歩掛年月日.歩掛年月日 and the selected 発注者 rules directly, so every path
    ''' depends on the guard below. Any exception is caught at the end and reported instead of
    ''' propagating.
    ''' </summary>
    Private Sub BukakariSyosaiOpenCommandExecute(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Try
            If Me._Kihon_ViewModel.Selected_歩掛年月日 Is Nothing Then
                MessageBox.Show(Me, "歩掛年度を選択してください。")
                Exit Sub
            End If
            Dim strSelectedBukakariNenget As String
            Dim strSelectedBukakari As String
            Dim sbMsgAll As System.Text.StringBuilder = Nothing
            ' Both strings start from the same selection. strSelectedBukakariNenget keeps the
            ' value as it was on entry, while strSelectedBukakari is replaced as the list is
            ' rebuilt or edited.
            strSelectedBukakariNenget = Me._Kihon_ViewModel.Selected_工種別歩掛年度
            strSelectedBukakari = Me._Kihon_ViewModel.Selected_工種別歩掛年度
            ' cBuf starts as the cached list, which may be Nothing or empty on first use.
            Dim cBuf As System.Collections.Generic.List(Of Row_工種別歩掛年月日) = Me._Kihon_ViewModel_歩掛年月日.ListKosyubetuBukakari
            '工種別歩掛年月のリストがセットされていないときは取得する
            If _Kihon_ViewModel_歩掛年月日.IsKousyuBetuBukakari() Then
                ' The list is fetched only when the cache is empty. The result is stored back, so
                ' later openings reuse it.
                If cBuf Is Nothing OrElse cBuf.Count = 0 Then
                    cBuf = _Kihon_ViewModel_歩掛年月日.GetBukakariNenGetuListForKosyubetuForHacyusya(24000000, Me._Kihon_ViewModel.Selected_単価適用日, 0, strSelectedBukakari, DateTime.MinValue, DateTime.MaxValue, Me._Kihon_ViewModel.Selected_歩掛年度, Me._Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール, Me._Kihon_ViewModel.Selected_単価適用日)
                    _Kihon_ViewModel_歩掛年月日.ListKosyubetuBukakari = cBuf
                    ' sbMsgAll is created lazily. Each block appends one line per row in the form
                    ' 工種=歩掛年度 / 歩掛年月日, headed by a numbered title.
                    sbMsgAll = New System.Text.StringBuilder
                    sbMsgAll.Clear()
                    sbMsgAll.AppendLine("工種別歩掛年度一覧1")
                    For Each row As Row_工種別歩掛年月日 In cBuf
                        sbMsgAll.Append(row.工種)
                        sbMsgAll.Append("=")
                        sbMsgAll.Append(row.歩掛年度)
                        sbMsgAll.Append(" / ")
                        sbMsgAll.AppendLine(CStr(row.歩掛年月日))
                    Next
                End If
            End If
            If Me._Kihon_ViewModel.Selected_歩掛年月日 IsNot Nothing Then
                ' With no 工種別歩掛年度 string selected, all work types are reset to the selected year
                ' and date. The string is then derived from the refreshed list.
                If String.IsNullOrEmpty(strSelectedBukakariNenget) Then
                    _Kihon_ViewModel_歩掛年月日.KosyuBetuAllupdate(Me._Kihon_ViewModel.Selected_歩掛年度, Me._Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日)
                    cBuf = _Kihon_ViewModel_歩掛年月日.ListKosyubetuBukakari
                    strSelectedBukakari = _Kihon_ViewModel_歩掛年月日.GetKosyubetuBukakariData(cBuf)
                    ' The builder may already exist from the fetch block above, so it is only
                    ' created here when it does not.
                    If sbMsgAll Is Nothing Then
                        sbMsgAll = New System.Text.StringBuilder
                        sbMsgAll.Clear()
                    End If
                    sbMsgAll.AppendLine("工種別歩掛年度一覧2")
                    For Each row As Row_工種別歩掛年月日 In cBuf
                        sbMsgAll.Append(row.工種)
                        sbMsgAll.Append("=")
                        sbMsgAll.Append(row.歩掛年度)
                        sbMsgAll.Append(" / ")
                        sbMsgAll.AppendLine(CStr(row.歩掛年月日))
                    Next
                End If
            End If
            ' The selection values are appended only when one of the earlier blocks produced a
            ' listing.
            If sbMsgAll IsNot Nothing Then
                sbMsgAll.AppendLine("Selected_工種別歩掛年度= " & strSelectedBukakariNenget)
                sbMsgAll.AppendLine("Selected_歩掛年度= " & Me._Kihon_ViewModel.Selected_歩掛年度)
                sbMsgAll.AppendLine("Selected_歩掛年月日= " & CStr(Me._Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日))
                sbMsgAll.AppendLine("Selected_歩掛年月日.歩掛年度= " & Me._Kihon_ViewModel.Selected_歩掛年月日.歩掛年度)
            End If
            ' From here on the builder exists on every path.
            If sbMsgAll Is Nothing Then
                sbMsgAll = New System.Text.StringBuilder
                sbMsgAll.Clear()
            End If
            sbMsgAll.AppendLine("工種別歩掛年度一覧3")
            For Each row As Row_工種別歩掛年月日 In cBuf
                sbMsgAll.Append(row.工種)
                sbMsgAll.Append("=")
                sbMsgAll.Append(row.歩掛年度)
                sbMsgAll.Append(" / ")
                sbMsgAll.AppendLine(CStr(row.歩掛年月日))
            Next

            ' This runs before BukakariNedoItemSouce is read below. It passes the current string,
            ' list, selected date, display rule and 単価適用日.
            Me._Kihon_ViewModel_歩掛年月日.SetBukakariNenGetuList(strSelectedBukakari, cBuf, Me._Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日, Me._Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール, Me._Kihon_ViewModel.Selected_単価適用日)

            Dim win As New Kihon_View_BukakariSyosai
            sbMsgAll.AppendLine("BukakariNedoItemSouce=")
            For Each row As Row_歩掛年月日 In _Kihon_ViewModel_歩掛年月日.BukakariNedoItemSouce
                sbMsgAll.Append(row.歩掛年度)
                sbMsgAll.AppendLine(CStr(row.歩掛年月日))
            Next

            sbMsgAll.AppendLine("工種別歩掛年度一覧4")
            For Each row As Row_工種別歩掛年月日 In cBuf
                sbMsgAll.Append(row.工種)
                sbMsgAll.Append("=")
                sbMsgAll.Append(row.歩掛年度)
                sbMsgAll.Append(" / ")
                sbMsgAll.AppendLine(CStr(row.歩掛年月日))
            Next

            ' The dialog receives the same 単価適用日 and 発注者 rules used to build the list, so it
            ' interprets dates the same way.
            win.ViewModel_BukakariSyosai.単価適用日 = Me._Kihon_ViewModel.Selected_単価適用日

            win.ViewModel_BukakariSyosai.歩掛年度表示ルール = Me._Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール
            win.ViewModel_BukakariSyosai.歩掛年度ルール = Me._Kihon_ViewModel.Selected_発注者マスター.歩掛年度ルール
            win.ViewModel_BukakariSyosai.歩掛年月ルール = Me._Kihon_ViewModel.Selected_発注者マスター.歩掛年月ルール

            win.ViewModel_BukakariSyosai.基準歩掛年度 = Me._Kihon_ViewModel.Selected_歩掛年度
            ' DateTime.MinValue is the fallback used when no 歩掛年月日 is selected.
            If Me._Kihon_ViewModel.Selected_歩掛年月日 Is Nothing Then
                win.ViewModel_BukakariSyosai.基準歩掛年月 = DateTime.MinValue
            Else
                win.ViewModel_BukakariSyosai.基準歩掛年月 = Me._Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日
            End If

            '工種別歩掛の詳細を表示するが、日付をキー（αデータのキー）にすることで
            '次に工種別歩掛を計算するときにキーの元データから工種別歩掛の詳細を取得できるようにする
            win.ViewModel_BukakariSyosai.SetBukakariNengetuSyosai(cBuf)
            ' The item source is handed to the view model before the window's own
            ' SetBukakariItemsource call, and the full date list follows.
            win.ViewModel_BukakariSyosai.SetItemSource(_Kihon_ViewModel_歩掛年月日.BukakariNedoItemSouce)

            win.SetBukakariItemsource()
            win.ViewModel_BukakariSyosai.SetListBukakariNendAll(_Kihon_ViewModel_歩掛年月日.lst歩掛年月日全て)
            ' Owner ties the dialog to this window, and ShowDialog blocks until it closes.
            win.Owner = Me
            win.Icon = Me.Icon
            Dim bln As Boolean? = win.ShowDialog
            ' ShowDialog returns a nullable Boolean, and only an explicit True counts as
            ' acceptance. False or Nothing takes the Else branch.
            If bln.HasValue AndAlso bln.Value Then
                cBuf = win.ViewModel_BukakariSyosai.BukakariNengetuSyosai.ToList
                strSelectedBukakari = _Kihon_ViewModel_歩掛年月日.GetKosyubetuBukakariData(cBuf, Me._Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日)
                ' The 工種別歩掛年度 control is switched on once a non-blank string exists; this branch
                ' never switches it off.
                If Me._Kihon_ViewModel.Enable工種別歩掛年度 = False _
                    AndAlso String.IsNullOrWhiteSpace(strSelectedBukakari) = False Then
                    Me._Kihon_ViewModel.Enable工種別歩掛年度 = True
                End If
                ' The string, cached list and selected 工種別歩掛年度 are updated together, and only when
                ' the string actually changed.
                If strSelectedBukakari <> _Kihon_ViewModel_歩掛年月日.KosyubetuBukakariNendo Then
                    Me._Kihon_ViewModel_歩掛年月日.KosyubetuBukakariNendo = strSelectedBukakari
                    Me._Kihon_ViewModel_歩掛年月日.ListKosyubetuBukakari = cBuf
                    Me._Kihon_ViewModel.Selected_工種別歩掛年度 = strSelectedBukakari
                End If
                Me.Validation_Info_歩掛年月日()
            Else
                ' The edited rows are read even on cancel. If they yield a different string, the
                ' item source is rebuilt from the stored KosyubetuBukakariNendo and the cached
                ' list is replaced with the dialog's rows.
                cBuf = win.ViewModel_BukakariSyosai.BukakariNengetuSyosai.ToList
                strSelectedBukakari = _Kihon_ViewModel_歩掛年月日.GetKosyubetuBukakariData(cBuf, Me._Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日)
                If strSelectedBukakari <> _Kihon_ViewModel_歩掛年月日.KosyubetuBukakariNendo Then
                    Me._Kihon_ViewModel_歩掛年月日.SetBukakariNenGetuList(_Kihon_ViewModel_歩掛年月日.KosyubetuBukakariNendo, cBuf, Me._Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日, Me._Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール, Me._Kihon_ViewModel.Selected_単価適用日)
                    Me._Kihon_ViewModel_歩掛年月日.ListKosyubetuBukakari = cBuf
                End If
            End If
        Catch ex As Exception
            ' The error is shown to the user and, when a log exists, appended to it as an error
            ' entry.
            MessageBox.Show(Me, ex.Message, "確認", MessageBoxButton.OK, MessageBoxImage.Error)
            If myFilelog IsNot Nothing Then myFilelog.Append(ex.Message, EventLogEntryType.Error, 1)
        End Try
    End Sub

    ''' <summary>
    ''' The command needs a selected 発注者, 単価適用日 and 歩掛年度, and 工種別歩掛 must be in use for this ViewModel.
    ''' </summary>
    Private Sub CanBukakariSyosaiOpenExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        ' The checks run in order, and the first missing selection disables the command.
        If Me.Select_View_ComboBox_Haccyuusya.SelectedItem Is Nothing Then
            e.CanExecute = False
        ElseIf Me.ComboBox_TankaTekiyoubi.SelectedValue Is Nothing Then
            e.CanExecute = False
        ElseIf Me.ComboBox_歩掛年度.SelectedValue Is Nothing Then
            e.CanExecute = False
        Else

            If _Kihon_ViewModel_歩掛年月日 IsNot Nothing Then
                If _Kihon_ViewModel_歩掛年月日.IsKousyuBetuBukakari() Then
                    e.CanExecute = True
                Else
                    e.CanExecute = False
                End If
            Else
                e.CanExecute = False
            End If

        End If
        ' Each time WPF re-queries the command, the detail button's visibility is synced to the
        ' result.
        Me.ChangeKosyubetuBukakari(e.CanExecute)
    End Sub

    Private Sub ChangeKosyubetuBukakari(blnEnable As Boolean)
        If blnEnable Then
            Me.Button_BukaSyosai.Visibility = Visibility.Visible
        Else
            ' Hidden keeps the button's layout space, unlike Collapsed, so the surrounding
            ' controls do not shift.
            Me.Button_BukaSyosai.Visibility = Visibility.Hidden
        End If
        If myFilelog IsNot Nothing Then
        End If
    End Sub

    ''' <summary>
    ''' The 歩掛年度 and 歩掛年月日 combo boxes are always enabled or disabled together.
    ''' </summary>
    Private Sub ChangeBukakariComboEnable(blnEnable As Boolean)
        If blnEnable Then
            Me.ComboBox_歩掛年度.IsEnabled = True
            Me.ComboBox_歩掛年月日.IsEnabled = True
        Else
            Me.ComboBox_歩掛年度.IsEnabled = False
            Me.ComboBox_歩掛年月日.IsEnabled = False
        End If
    End Sub

End Class
