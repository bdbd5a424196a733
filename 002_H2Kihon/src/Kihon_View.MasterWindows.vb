' This partial Kihon_View window code filters and selects rows in the 経費区分 and 帳票パターン combo boxes,
' stores the chosen rows in _Kihon_ViewModel, and handles ribbon buttons that open
' master-maintenance and settings dialogs. Both filter_and_Select functions detach the combo's
' SelectionChanged handler while they set filterRule and SelectedItem. They then reattach it
' through the Dispatcher at Loaded priority, so their own assignments do not re-enter the handler.
' Dialog handlers read a value from the view model, a grid cell or event args, show a modal
' window, and write the result back only when the dialog returns True. Most handlers catch
' exceptions and write the message to myEventlog and myFilelog.
Imports System.Data
Imports System.Diagnostics
Imports System.Windows
Imports System.Windows.Controls
Imports System.Collections.Generic

Imports GrapeCity.Windows.SpreadGrid

Imports H2Classes
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2Classes.View
Imports H2Classes.Controls
Imports H2Classes.WPF.Design.Windows.Controls
Imports SkClasses.Common

Imports H2.Select
Imports H2.Master
Imports SkClasses.WPF.Windows.SpreadGrid
Imports H2Classes.WPF.Design.Windows.Controls.SpreadGrid
Imports H2Classes.WPF.Design.Windows.Controls.Select.SelectViews

Partial Public Class Kihon_View
    Inherits System.Windows.Window

#Region "Log"
#End Region

    ''' <summary>
    ''' When not blank, ComboBox_帳票パターン_filter_and_Select selects the pattern whose Name equals this
    ''' value and clears the filter, overriding both the caller's filter and its instance.
    ''' </summary>
    Private _strTyohyoByYomikomi As String


    ''' <summary>
    ''' Returns True only when a real row is selected and stored in Selected_経費区分. ByRef
    ''' DropDownOpen is set to False once an open of the drop-down has been scheduled, which tells
    ''' the caller its request was used. On an exception, the value reached so far is returned.
    ''' </summary>
    Private Function ComboBox_経費区分_filter_and_Select(ByVal フィルタ条件 As String, ByVal selectInstance As Row_KeihikubunMaster, ByRef DropDownOpen As Boolean) As Boolean

        Dim ret_Select As Boolean = False

        Try

            ' In the IH layout outside new/edit mode, an item that is already shown is kept as is.
            ' The function returns True before any filter, selection or handler change.
            If IsLayout_IH() And Not _表示モード_新規or変更 And Not String.IsNullOrWhiteSpace(Me.Select_View_ComboBox_経費区分.SelectedItem_表示文字) Then Return True

            ' Detached so that the SelectedItem assignments below do not fire the handler; it is
            ' reattached at the end.
            RemoveHandler Select_View_ComboBox_経費区分.SelectionChanged, AddressOf Select_View_ComboBox_経費区分_SelectionChanged

            If _Kihon_ViewModel.Selected_発注者マスター IsNot Nothing Then

                ' Only the "広島市上水_201506以降" rule changes the filter, and the result depends on
                ' Selected_単価適用日. For example, 201412 is below 201506 and gives "広島市上水", while
                ' 201506 or 201703 keeps the rule name itself. Any other rule leaves the caller's
                ' filter unchanged.
                Select Case _Kihon_ViewModel.Selected_発注者マスター.経費区分_絞込キーワード_ルール
                    Case "広島市上水_201506以降"
                        If _Kihon_ViewModel.Selected_単価適用日 < 201506 Then
                            フィルタ条件 = "広島市上水"
                        Else
                            フィルタ条件 = "広島市上水_201506以降"

                        End If
                End Select


            End If

            ' Set before DispMeisai_Count and DispMeisais are read below, so they are read under
            ' the new filter.
            Select_View_ComboBox_経費区分.filterRule = フィルタ条件

            ' A row missing ID or HyoujyunUser counts as no real selection and goes through the
            ' filter logic. A complete row is selected directly, whatever the filter is.
            If selectInstance Is Nothing OrElse String.IsNullOrEmpty(selectInstance.ID) OrElse String.IsNullOrEmpty(selectInstance.HyoujyunUser) Then

                ' With no filter, the incomplete instance, which may be Nothing, is assigned as
                ' is. If requested and the combo is visible, the drop-down is then opened so the
                ' user can choose.
                If フィルタ条件 = "" Then
                    Select_View_ComboBox_経費区分.SelectedItem = selectInstance

                    If DropDownOpen = True And Select_View_ComboBox_経費区分.Visibility = Visibility.Visible Then

                        ' Opening is queued at Loaded priority so it runs after the current
                        ' selection work. The popup message border is shown together with the
                        ' list.
                        Me.Dispatcher.BeginInvoke(New Action(
                        Sub()
                            Select_View_ComboBox_経費区分.IsDropDownOpen = True
                            Border_PopupMessage.Visibility = Visibility.Visible

                        End Sub), System.Windows.Threading.DispatcherPriority.Loaded)


                        DropDownOpen = False

                    End If

                Else

                    Select_View_ComboBox_経費区分.SelectedItem = Nothing

                    ' Under a filter, zero matches leaves nothing selected and exactly one match
                    ' is selected automatically. Two or more matches open the drop-down, but only
                    ' in new/edit mode.
                    Select Case Select_View_ComboBox_経費区分.DispMeisai_Count

                        Case 0
                        Case 1
                            Select_View_ComboBox_経費区分.SelectedItem = Select_View_ComboBox_経費区分.DispMeisais.First
                        Case Else

                            If _表示モード_新規or変更 Then

                                If DropDownOpen = True And Select_View_ComboBox_経費区分.Visibility = Visibility.Visible Then

                                    Me.Dispatcher.BeginInvoke(New Action(
                                    Sub()
                                        Select_View_ComboBox_経費区分.IsDropDownOpen = True
                                        Border_PopupMessage.Visibility = Visibility.Visible

                                    End Sub), System.Windows.Threading.DispatcherPriority.Loaded)


                                    DropDownOpen = False

                                End If

                            End If

                    End Select

                End If

            Else

                Select_View_ComboBox_経費区分.SelectedItem = selectInstance

            End If

            ' With no selection, an empty Row_KeihikubunMaster is stored instead of Nothing, and
            ' the function returns False.
            If Select_View_ComboBox_経費区分.SelectedItem Is Nothing Then

                _Kihon_ViewModel.Selected_経費区分 = New H2Classes.Model.Row_KeihikubunMaster

            Else

                _Kihon_ViewModel.Selected_経費区分 = DirectCast(Select_View_ComboBox_経費区分.SelectedItem, H2Classes.Model.Row_KeihikubunMaster)
                ret_Select = True

            End If

            ' Only in new/edit mode is the selected or empty 経費区分 copied into the active T031
            ' record, so viewing an existing design leaves the record untouched.
            If _表示モード_新規or変更 Then

                _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.SetT031_設計書_積算From経費区分マスタ(_Kihon_ViewModel.Selected_経費区分, _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算)

            End If

            ' Reattaching is queued at Loaded priority so the handler sees only later changes.
            ' Removing it first keeps it from being attached twice.
            Me.Dispatcher.BeginInvoke(New Action(
            Sub()

                RemoveHandler Select_View_ComboBox_経費区分.SelectionChanged, AddressOf Select_View_ComboBox_経費区分_SelectionChanged
                AddHandler Select_View_ComboBox_経費区分.SelectionChanged, AddressOf Select_View_ComboBox_経費区分_SelectionChanged

            End Sub), System.Windows.Threading.DispatcherPriority.Loaded)

        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)

        End Try

        Return ret_Select

    End Function

    ''' <summary>
    ''' Works like the 経費区分 version for 帳票パターン and always calls Update帳票画面 after selecting. It
    ''' returns False at once, with the handler untouched, when lstMeisai is Nothing. selectInstance
    ''' must not be Nothing, because its ID is read before any check.
    ''' </summary>
    Private Function ComboBox_帳票パターン_filter_and_Select(ByVal フィルタ条件 As String, ByVal selectInstance As Row_CyouhyouPatternMaster, ByRef DropDownOpen As Boolean) As Boolean

        Dim ret_Select As Boolean = False

        Try


            If Select_View_ComboBox_CyouhyouPattern.lstMeisai Is Nothing Then

                Return False

            End If

            ' An instance with an empty ID is replaced by the list item whose ID is "標準0000003",
            ' if such an item exists.
            If String.IsNullOrEmpty(selectInstance.ID) Then

                Dim ie = (From m In Select_View_ComboBox_CyouhyouPattern.lstMeisai Where m.ID = "標準0000003")

                If ie.Count > 0 Then


                    selectInstance = DirectCast(ie.First, Row_CyouhyouPatternMaster)

                End If

            End If

            RemoveHandler Select_View_ComboBox_CyouhyouPattern.SelectionChanged, AddressOf Select_View_ComboBox_CyouhyouPattern_SelectionChanged

            ' The override runs only when the list holds more than one pattern. The first item
            ' whose Name matches wins.
            If Not String.IsNullOrWhiteSpace(_strTyohyoByYomikomi) AndAlso _
                Me.Select_View_ComboBox_CyouhyouPattern.lstMeisai IsNot Nothing AndAlso _
                Me.Select_View_ComboBox_CyouhyouPattern.lstMeisai.Count > 1 Then

                For Each itm In Me.Select_View_ComboBox_CyouhyouPattern.lstMeisai

                    If itm.Name = _strTyohyoByYomikomi Then

                        If Not myFilelog Is Nothing Then

                            myFilelog.Append("自動読込による帳票パターン指定確定：読込指定=" & _strTyohyoByYomikomi & " / 帳票パターン=" & itm.ID & "[/]" & itm.Name & "[/]" & itm.KeyWord, System.Diagnostics.EventLogEntryType.Error, 0)

                        End If

                        フィルタ条件 = ""
                        selectInstance = DirectCast(itm, Row_CyouhyouPatternMaster)

                        Exit For

                    End If

                Next

            End If

            Select_View_ComboBox_CyouhyouPattern.filterRule = フィルタ条件

            ' With an empty filter, the instance is selected directly. Under a filter, a single
            ' visible match takes priority; otherwise selectInstance is assigned even when the
            ' filter hides it.
            If フィルタ条件 = "" Then

                Select_View_ComboBox_CyouhyouPattern.SelectedItem = selectInstance

            Else

                If Select_View_ComboBox_CyouhyouPattern.DispMeisai_Count = 1 Then

                    Select_View_ComboBox_CyouhyouPattern.SelectedItem = Select_View_ComboBox_CyouhyouPattern.DispMeisais.First

                Else

                    Select_View_ComboBox_CyouhyouPattern.SelectedItem = selectInstance


                End If

            End If


            ' With no selection, an empty Row_CyouhyouPatternMaster is stored instead of Nothing,
            ' and the function returns False.
            If Select_View_ComboBox_CyouhyouPattern.SelectedItem Is Nothing Then
                Select_View_ComboBox_CyouhyouPattern.SelectedItem = Nothing
                _Kihon_ViewModel.Selected_帳票パターン = New H2Classes.Model.Row_CyouhyouPatternMaster
            Else
                _Kihon_ViewModel.Selected_帳票パターン = DirectCast(Select_View_ComboBox_CyouhyouPattern.SelectedItem, H2Classes.Model.Row_CyouhyouPatternMaster)
                ret_Select = True
            End If


            ' When timing logs are on, Update帳票画面 is bracketed by start and end entries. Each
            ' entry has the time to the second followed by the current millisecond.
            If bln速度チェックログ書出し Then
                myFilelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & "  Update帳票画面 開始 ", System.Diagnostics.EventLogEntryType.Warning, 1)

            End If

            ' Runs on every pass that reaches here, including when nothing is selected.
            Update帳票画面()

            If bln速度チェックログ書出し Then
                myFilelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & "  Update帳票画面 完了 ", System.Diagnostics.EventLogEntryType.Warning, 1)

            End If

            Me.Dispatcher.BeginInvoke(New Action(
            Sub()

                RemoveHandler Select_View_ComboBox_CyouhyouPattern.SelectionChanged, AddressOf Select_View_ComboBox_CyouhyouPattern_SelectionChanged
                AddHandler Select_View_ComboBox_CyouhyouPattern.SelectionChanged, AddressOf Select_View_ComboBox_CyouhyouPattern_SelectionChanged

            End Sub), System.Windows.Threading.DispatcherPriority.Loaded)


        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)

        End Try

        Return ret_Select

    End Function

    ''' <summary>
    ''' Stops itself first, so each Start gives one tick. If the 総括情報 tab is active and no 発注者 is
    ''' chosen, it opens that drop-down to prompt the user.
    ''' </summary>
    Private Sub Wizard_Next_Timer_Tick(sender As Object, e As EventArgs)

        Try

            Wizard_Next_Timer.Stop()

            If DirectCast(TabControl_Kihon.SelectedItem, TabItem).Name = TabItem_SoukatuJyouhou.Name Then
                If Select_View_ComboBox_Haccyuusya.SelectedItem Is Nothing Then
                    Select_View_ComboBox_Haccyuusya.IsDropDownOpen = True
                End If
            End If

        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
        End Try

    End Sub

    ''' <summary>
    ''' Both grids are bound to the same _clt設定内容 collection, and only when GetList_設定内容 succeeds;
    ''' otherwise they keep their previous source.
    ''' </summary>
    Private Function 設定内容更新() As Boolean

        If _Kihon_ViewModel.GetList_設定内容 Then

            GCSpreadGrid_設定内容表示.ItemsSource = _Kihon_ViewModel._clt設定内容
            GCSpreadGrid_設定内容表示2.ItemsSource = _Kihon_ViewModel._clt設定内容

        End If

    End Function

    Private Sub RibbonButton1_0_Click(sender As Object, e As RoutedEventArgs)

        Me.Close()

    End Sub

    Private Sub RibbonButton1_3_Click(sender As Object, e As RoutedEventArgs)



    End Sub

    Private Sub RibbonButton1_4_Click(sender As Object, e As RoutedEventArgs)

        Try

            ' Makes the 基礎 grid the target held in _GcSpreadGrid.
            _GcSpreadGrid = ExGcSpreadGrid_TankaSyusaiSettei_Kiso

        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)

        End Try

    End Sub

    Private Sub RibbonButton2_1_Click(sender As Object, e As RoutedEventArgs)


    End Sub

    ''' <summary>
    ''' Raised by the 発注者 master view. It edits the 施工パッケージ設定 cell of the grid's active row in a
    ''' dialog and writes the cell back only on OK. A source that is not a GcSpreadGrid is ignored.
    ''' </summary>
    Private Sub ShowSekoPackageSettei(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)

        Dim sd As New SkClasses.Common.SkStringMath.SkStringData
        Dim wnd As H2.Kihon.Kihon_View_SekoPackageSettei

        Try

            If TypeOf e.Source Is GcSpreadGrid Then

                Dim grid As GcSpreadGrid = DirectCast(e.Source, GcSpreadGrid)

                Dim CyouhyouPrm As String =
                    CStr(grid.Cells(grid.ActiveRowIndex, "施工パッケージ設定").Value)

                wnd = New H2.Kihon.Kihon_View_SekoPackageSettei(CyouhyouPrm)

                If wnd.ShowDialog() = True Then

                    CyouhyouPrm = wnd.施工パッケージ設定

                    grid.Cells(grid.ActiveRowIndex, "施工パッケージ設定").Value = CyouhyouPrm

                End If

            End If

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message)

            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
        Finally
            wnd = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' The result goes back through e: NewValue on OK, Cancel otherwise, so the raising view
    ''' decides what to apply. A sender that is a grid, Nothing or an empty string opens the same
    ''' dialog with e.CurrentValue; any other sender leaves e as it was.
    ''' </summary>
    Private Sub ShowParameterCenterSettei(ByVal sender As Object, ByVal e As H2.Master.ParameterCenterSetteiEventArgs)

        Dim sd As New SkClasses.Common.SkStringMath.SkStringData
        Dim wnd As H2.Kihon.Kihon_View_パラメータセンタ設定

        Try

            If TypeOf sender Is GcSpreadGrid Then

                Dim CyouhyouPrm As String = e.CurrentValue

                wnd = New H2.Kihon.Kihon_View_パラメータセンタ設定(CyouhyouPrm, "発注者")

                If wnd.ShowDialog() = True Then
                    e.NewValue = wnd.パラメータセンタ設定値
                Else
                    e.Cancel = True
                End If

            ElseIf String.IsNullOrEmpty(CStr(sender)) Then

                Dim CyouhyouPrm As String = e.CurrentValue

                wnd = New H2.Kihon.Kihon_View_パラメータセンタ設定(CyouhyouPrm, "発注者")

                If wnd.ShowDialog() = True Then
                    e.NewValue = wnd.パラメータセンタ設定値
                Else
                    e.Cancel = True
                End If

            End If

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message)

            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
        Finally
            wnd = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Copies the combo's rows into a list with duplicate IDs removed, keeping the first row for
    ''' each ID, and opens the maintenance view with that list. The grid edit events are wired to
    ''' the two dialog handlers above.
    ''' </summary>
    Private Sub RibbonButton_発注者マスター保守_Click(sender As Object, e As RoutedEventArgs)

        Try

            Dim _lst発注者マスター As New List(Of Row_HaccyuusyaMaster)

            For Each itm In Select_View_ComboBox_Haccyuusya.lstMeisai

                Dim itm1 = itm

                If _lst発注者マスター.Where(Function(m) m.ID = itm1.ID).FirstOrDefault Is Nothing Then

                    _lst発注者マスター.Add(DirectCast(itm1, Row_HaccyuusyaMaster))

                End If

            Next

            Dim v_発注者マスター As New Master_View_Haccyuusya(_lst発注者マスター)

            AddHandler v_発注者マスター.ShowSekoPackageSettei, AddressOf ShowSekoPackageSettei
            AddHandler v_発注者マスター.ShowParameterCenterSettei, AddressOf ShowParameterCenterSettei

            v_発注者マスター.ShowDialog()
            If v_発注者マスター.DialogResult = True Then

                ' Only on OK is the combo's list cleared and refilled in place from the dialog's
                ' _clt発注者マスター; a cancel leaves it unchanged.
                Me.Select_View_ComboBox_Haccyuusya.lstMeisai.Clear()

                For Each itm In v_発注者マスター._ViewModel_Haccyuusya._clt発注者マスター

                    Me.Select_View_ComboBox_Haccyuusya.lstMeisai.Add(itm)

                Next

            End If

        Catch ex As Exception

            MessageBox.Show(Me, ex.ToString)

            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)

        End Try

    End Sub

    Private Sub RibbonButton1_1_Click(sender As Object, e As RoutedEventArgs)

        Try

            ' Opens the calculation settings for the current 設計書No and closes the window after
            ' ShowDialog returns.
            Dim keisanSetteiWindow = New Kihon_View_KeisanSettei(_Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.設計書No)
            Dim 計算設定変更 As Boolean = keisanSetteiWindow.ShowDialog().GetValueOrDefault
            keisanSetteiWindow.Close()

        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)

        End Try

    End Sub

    ''' <summary>
    ''' The 施工P設定 value is one key inside the T031_M900 parameter string. PrmGet reads it, and on OK
    ''' PrmSet writes "施工P設定=" plus the new value back into the same string, which is then stored
    ''' again. Errors here are shown to the user but not logged.
    ''' </summary>
    Private Sub RibbonButton_施工P設定_Click(sender As Object, e As RoutedEventArgs)

        Dim PrmString As String = _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_M900_施工パッケージ設定
        Dim CyouhyouPrm As String
        Dim sd As New SkClasses.Common.SkStringMath.SkStringData
        Dim wnd As H2.Kihon.Kihon_View_SekoPackageSettei

        Try

            CyouhyouPrm = sd.PrmGet(PrmString, "施工P設定")

            wnd = New H2.Kihon.Kihon_View_SekoPackageSettei(CyouhyouPrm)

            If wnd.ShowDialog() = True Then

                CyouhyouPrm = wnd.施工パッケージ設定

                PrmString = sd.PrmSet(PrmString, "施工P設定=" & CyouhyouPrm)

                _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_M900_施工パッケージ設定 = PrmString

            End If

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message)

        Finally
            wnd = Nothing
        End Try

    End Sub

    Private Sub RibbonButton_計算設定_Click(sender As Object, e As RoutedEventArgs)
        Dim keisanSetteiWindow As Kihon_View_KeisanSettei = Nothing
        Try
            ' When there is more than one design, meaning the multi-design list is not empty or
            ' the cost grid has more than one row, the multi-design tab is shown and refreshed
            ' before the dialog opens.
            If _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.lstT031_複数設計書_明細.Count > 0 Or Me.Kihon_View_工事費1.ExGcSpreadGrid1.Rows.Count > 1 Then
                複数工事Tab表示()
                Me.Kihon_View_工事費1.Update_複数設計書()
            End If

            keisanSetteiWindow = New Kihon_View_KeisanSettei(_Kihon_ViewModel.T030_設計書インスタンス, _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算)

            ' When an existing design was loaded and the dialog has no name, a name is filled in
            ' from the loaded master. For example, ID "-K01", or a customized ID "K01", gives
            ' "ユーザーカスタマイズ（ベース：K01）"; an uncustomized "K01" gives just "K01".
            If _表示モード_新規or変更 = False AndAlso _LoadedSekkeisyoSelectedKeisanSetteiMaster IsNot Nothing AndAlso String.IsNullOrEmpty(keisanSetteiWindow.ViewModel_KeisanSettei.計算設定名称) Then
                If _LoadedSekkeisyoSelectedKeisanSetteiMaster.カスタマイズされている OrElse _LoadedSekkeisyoSelectedKeisanSetteiMaster.ID.StartsWith("-") Then
                    keisanSetteiWindow.ViewModel_KeisanSettei.計算設定名称 = "ユーザーカスタマイズ（ベース：" + _LoadedSekkeisyoSelectedKeisanSetteiMaster.ID.TrimStart("-"c) + "）"
                Else
                    keisanSetteiWindow.ViewModel_KeisanSettei.計算設定名称 = _LoadedSekkeisyoSelectedKeisanSetteiMaster.ID
                End If
                _Kihon_ViewModel.Selected_計算設定 = _LoadedSekkeisyoSelectedKeisanSetteiMaster
            End If

            keisanSetteiWindow.ShowDialog()
            ' On OK, the customization is taken from the active record's master. The loaded master
            ' is flagged as customized when the record's master ID differs from it, and the 計算設定
            ' validation info is refreshed.
            If keisanSetteiWindow.DialogResult.GetValueOrDefault Then
                Me._Kihon_ViewModel.set計算設定カスタマイズ(Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.get計算設定マスター())

                If Me._LoadedSekkeisyoSelectedKeisanSetteiMaster.ID <> Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_A042_計算設定マスター_ID Then
                    Me._LoadedSekkeisyoSelectedKeisanSetteiMaster.カスタマイズされている = True   '計算設定が変更された時点でカスタマイズされたことにする
                End If


                Validation_Info_計算設定()
            End If

        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)

        Finally
            ' The window is disposed, then memory is collected, finalizers are awaited and memory
            ' is collected again, so objects released by finalizers are reclaimed too.
            If keisanSetteiWindow IsNot Nothing Then
                keisanSetteiWindow.Dispose()
                keisanSetteiWindow = Nothing
            End If
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
        End Try

    End Sub

    Private Sub RibbonButton2_4_Click(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub RibbonButton2_5_Click(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub RibbonButton2_7_Click(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub RibbonButton2_8_Click(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub RibbonButton_計算設定マスター_Click(sender As Object, e As RoutedEventArgs)

        ' The master list is loaded into a new view model before the maintenance view is built
        ' around it.
        Dim vme As New ViewModel_KeisanSettei
        vme.SetCollection(vme.GetMaster())
        Dim viewKeisanMaster As New Master_View_KeisanSettei(vme)

        AddHandler viewKeisanMaster.SyosaiViewIDSelected, AddressOf viewKeisanMaster_SyosaiViewIDSelected

        Try

            If TypeOf Me Is Window Then
                ' Setting Owner keeps the dialog above this window.
                viewKeisanMaster.Owner = CType(Me, Window)
            End If
            viewKeisanMaster.ShowDialog()
            ' Only when the master changed are the combo's items reloaded and the previously
            ' selected object assigned again.
            If viewKeisanMaster.KeisanSetteiMasterChanged Then
                Dim oldSelect = Me.Select_View_ComboBox_KeisanSettei.SelectedItem
                Me.Select_View_ComboBox_KeisanSettei.getItemsSource()
                Me.Select_View_ComboBox_KeisanSettei.SelectedItem = oldSelect
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        Finally
            ' The SyosaiViewIDSelected handler is removed and the owner link cleared before
            ' Dispose and Close, so the disposed view holds no reference back to this window.
            If viewKeisanMaster IsNot Nothing Then
                RemoveHandler viewKeisanMaster.SyosaiViewIDSelected, AddressOf viewKeisanMaster_SyosaiViewIDSelected
                viewKeisanMaster.Owner = Nothing
                viewKeisanMaster.Dispose()
                viewKeisanMaster.Close()
                viewKeisanMaster = Nothing
            End If
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
        End Try

    End Sub

End Class
