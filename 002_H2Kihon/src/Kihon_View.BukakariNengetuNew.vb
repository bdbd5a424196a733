' Decides whether the button that jumps to the newest 歩掛年月日 is shown, and handles that button and
' the history combo box. Every path reads the selections held in _Kihon_ViewModel and the date
' list in _Kihon_ViewModel_歩掛年月日. Before it answers, the visibility check may also update the 工種別
' year state of _Kihon_ViewModel_歩掛年月日. Both event handlers end in
' ComboBox_歩掛年月日_filter_and_Select, which applies the chosen date to the date combo box.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Imports H2Classes.Model
Imports H2Classes.ViewModel

Partial Public Class Kihon_View
    Inherits System.Windows.Window
    Implements System.IDisposable, IComponentConnector

    ''' <summary>
    ''' Returns Visible only when all of these hold: the date list is non-empty, the pattern update
    ''' returns False, and a listed date lies more than five days after the set one while 年度内最新 is
    ''' False. Every other path returns Collapsed.
    ''' </summary>
    Private Function 歩掛年月日_Newボタンを出すか否か(設定された歩掛年月日 As Row_歩掛年月日) As Visibility
        If _Kihon_ViewModel_歩掛年月日.lst歩掛年月日全て.Count > 0 Then
            Dim vm = New H2Classes.ViewModel.Kihon_ViewModel_単価詳細設定()
            Dim lst未 As ObservableCollection(Of row_単価詳細設定) = New SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of row_単価詳細設定)()
            Dim lst済 As ObservableCollection(Of row_単価詳細設定) = New SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of row_単価詳細設定)()
            ' The lists are new and empty and serve only to make this call. A True result hides
            ' the button at once.
            If vm.単価パターンによる単価詳細設定の更新(lst未, lst済, _Kihon_ViewModel.Selected_発注者マスター.KeyWord, _Kihon_ViewModel.Selected_単価適用日, _Kihon_ViewModel.Selected_単価地区.ID, "", Nothing, Nothing) Then
                Return Visibility.Collapsed
            End If

            Dim maths = New SkStringMath()
            ' Takes the first row, in list order, whose date compares at or after the set date.
            ' The set row itself qualifies, so the five-day test below decides the outcome.
            Dim 最新の歩掛年月日 = _Kihon_ViewModel_歩掛年月日.lst歩掛年月日全て.Where(Function(z As Row_歩掛年月日) maths.CompareString(z.歩掛年月日, 設定された歩掛年月日.歩掛年月日) >= 0).FirstOrDefault()
            Dim 取得した歩掛年月日 As New Row_歩掛年月日()
            Dim 取得した工種別歩掛年度 As String = Nothing
            Dim 工事別選択歩掛年度 As String
            If String.IsNullOrWhiteSpace(_Kihon_ViewModel.Selected_工種別歩掛年度) Then
                工事別選択歩掛年度 = Nothing
            Else
                工事別選択歩掛年度 = String.Copy(_Kihon_ViewModel.Selected_工種別歩掛年度)
            End If
            If _Kihon_ViewModel_歩掛年月日.ルールによる歩掛年月日の取得(取得した歩掛年月日, _Kihon_ViewModel.Selected_発注者マスター.歩掛年度, _Kihon_ViewModel.Selected_発注者マスター.歩掛年度ルール, _Kihon_ViewModel.Selected_発注者マスター.歩掛年月ルール, _Kihon_ViewModel.Selected_単価適用日, _Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール, False, _Kihon_ViewModel.Selected_発注者マスター.ID, 取得した工種別歩掛年度, _Kihon_ViewModel.Selected_発注者マスター.KeyWord) Then
                ' When the rule date matches the set date, the button hides only if the 工種別 years
                ' agree, meaning both are blank or both are equal. Any other case syncs the year
                ' state and falls through to the gap test.
                If 取得した歩掛年月日.歩掛年月日 = 設定された歩掛年月日.歩掛年月日 Then
                    If String.IsNullOrWhiteSpace(取得した工種別歩掛年度) Then
                        If String.IsNullOrWhiteSpace(工事別選択歩掛年度) Then
                            Return Visibility.Collapsed
                        End If
                    ElseIf String.IsNullOrWhiteSpace(工事別選択歩掛年度) Then
                        ' A rule year exists but none is selected, so all 工種別 data for the set
                        ' year and date is refreshed, but only while the date combo is disabled.
                        If Not _Kihon_ViewModel_歩掛年月日.IsBukakariComboEnable() Then
                            Call _Kihon_ViewModel_歩掛年月日.KosyuBetuAllupdate(設定された歩掛年月日.歩掛年度, 設定された歩掛年月日.歩掛年月日)
                        End If
                    Else
                        If 取得した工種別歩掛年度 = 工事別選択歩掛年度 Then
                            Return Visibility.Collapsed
                        End If
                        _Kihon_ViewModel_歩掛年月日.KosyubetuBukakariNendo = 工事別選択歩掛年度
                    End If
                Else
                    ' The rule date differs, so the selected 工種別 year is stored and the date list
                    ' is rebuilt for it.
                    _Kihon_ViewModel_歩掛年月日.KosyubetuBukakariNendo = 工事別選択歩掛年度
                    _Kihon_ViewModel_歩掛年月日.SetBukakariNenGetuList(工事別選択歩掛年度, _Kihon_ViewModel_歩掛年月日.ListKosyubetuBukakari, 設定された歩掛年月日.歩掛年月日, _Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール, _Kihon_ViewModel.Selected_単価適用日)
                End If
            End If
            If 最新の歩掛年月日 IsNot Nothing Then
                ' Example: a set date of 4/1 and a found date of 4/10 give 4/6 < 4/10, so the
                ' result is Visible. A found date of 4/5 keeps the button hidden.
                If 設定された歩掛年月日.歩掛年月日.AddDays(5) < 最新の歩掛年月日.歩掛年月日 AndAlso 設定された歩掛年月日.年度内最新 = False Then
                    Return Visibility.Visible
                End If
            End If
        End If
        Return Visibility.Collapsed
    End Function

    Private Sub Button_歩掛年月日_New_Click(sender As Object, e As RoutedEventArgs) Handles Button_歩掛年月日_New.Click
        Try
            ' No is the default button, so pressing Enter changes nothing.
            If MessageBox.Show("年度内の最新の歩掛データを設定します。" & vbCrLf & vbCrLf & "よろしいですか？", "確認", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.Yes Then
                Dim s As New SkStringMath()
                If Me._Kihon_ViewModel.Selected_歩掛年月日 IsNot Nothing Then
                    Dim lst As IEnumerable(Of Row_歩掛年月日) = From x In Me._Kihon_ViewModel_歩掛年月日.lst歩掛年月日全て Select x
                    ' Rows marked 全て keep only dates at or after the rule-derived date. Other rows
                    ' keep only the same 歩掛年度. The first remaining row in list order is then
                    ' applied.
                    If Me._Kihon_ViewModel.Selected_歩掛年月日.表示区分.Contains("全て") Then
                        lst = From x In lst Where s.CompareString(x.歩掛年月日, Me._Kihon_ViewModel_歩掛年月日.GetBukakariNengetuByBukakariRule(Me._Kihon_ViewModel.Selected_単価適用日, Me._Kihon_ViewModel.Selected_発注者マスター)) >= 0
                    Else
                        lst = From x In lst Where x.歩掛年度 = Me._Kihon_ViewModel.Selected_歩掛年月日.歩掛年度
                    End If
                    If lst.Count > 0 Then
                        Dim dt As Date = lst.First().歩掛年月日
                        Call Me.ComboBox_歩掛年月日_filter_and_Select(dt, False)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure is written as a warning to both the event log and the file log and is
            ' not rethrown.
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    Private Sub ComboBox_歩掛年月日_履歴_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Dim row = CType(Me.ComboBox_歩掛年度_履歴.SelectedItem, Row_歩掛年月日)
        ' A cleared selection is ignored.
        If row IsNot Nothing Then
            Dim flagCheck As Boolean = False
            ' If the history date can no longer be selected, the user is told and the history
            ' selection is cleared.
            If Me.ComboBox_歩掛年月日_filter_and_Select(row.歩掛年月日, flagCheck) = False Then
                MessageBox.Show("歩掛年月日" & row.歩掛年月日 & " のデータが消えている。")
                Me.ComboBox_歩掛年度_履歴.SelectedItem = Nothing
            End If
        End If
    End Sub

End Class
