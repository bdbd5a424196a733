' Drives a WPF dialog for editing the "other" (その他) data of a design document. On load, the view
' model fills a single row object, `_rowSonota`. The three grids take that row as their
' DataContext, and bindings made in code tie each control to one of its properties by name. Three
' combo boxes are filled from reference-data collections looked up by category name, and
' `ComboBox_A020` gets a context menu for adding and removing entries. Saving writes the row back
' through `PutRow_Sonota` and closes with `DialogResult` True. A failed load disables the window,
' which then closes itself once its content has rendered.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports H2.Kihon.Kihon_Model
Imports H2Classes.Model
Imports SkClasses.Common.SkLog

Public Class Kihon_View_Sonota
    ''' <summary>
    ''' One view model instance per window holds the dataset, the edited row and the reference
    ''' collections that every handler below reads or changes.
    ''' </summary>
    ReadOnly _Kihon_ViewModel_Sonota As Kihon_ViewModel_Sonota = New H2.Kihon.Kihon_ViewModel_Sonota
    ''' <summary>
    ''' Both logs are looked up by key in `Application.Current.Properties`; `TryCast` yields Nothing
    ''' if an entry is absent or of another type.
    ''' </summary>
    ReadOnly myEventlog As SKEventLog = TryCast(System.Windows.Application.Current.Properties("eventlog"), SKEventLog)
    ReadOnly myFilelog As SKFileLog = TryCast(System.Windows.Application.Current.Properties("filelog"), SKFileLog)
    Private _intSekkeisyoID As Integer
    Private _intSekisanID As Integer
    ReadOnly Global_Variable As Global_Variable = TryCast(System.Windows.Application.Current.Properties("variable"), Global_Variable)

    Public Sub New()
        Try
            InitializeComponent()
        Catch ex As Exception
            ' Errors are logged the same way throughout: the message goes to the event log and the
            ' file log as a Warning with event ID 1.
            myEventlog.WriteEntry(ex.Message,
                                  EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message,
                             EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' 参照データのコンボ項目追加（参照データ追加していらないけど）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub menuSonota_MenuItem_Add_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' WPF does not allow `Items.Add` while `ItemsSource` is set, so the branch depends on
            ' whether the lookup in the Loaded handler succeeded and bound a collection.
            If ComboBox_A020.ItemsSource IsNot Nothing Then
                ' Filled from the lookup: the item goes into the bound collection, as the delete takes it from there.
                _Kihon_ViewModel_Sonota._Collection_Sonota_SanshoData_A020.Add(New row_Sonota_SanshoData With {.A010 = ComboBox_A020.Text})
                ' `A010` is the property named as `DisplayMemberPath` for this combo, so the typed
                ' text appears as the new entry's label.
                MsgBox("追加しました")
            ElseIf ComboBox_A020.Items.Add(ComboBox_A020.Text) <> -1 Then
                MsgBox("追加しました")
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' 参照データのコンボ項目削除（参照データ削除していらないけど）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub menuSonota_MenuItem_Del_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' `SelectedIndex` is -1 when nothing is selected; `RemoveAt` then throws, and the
            ' exception is discarded by the empty Catch.
            Dim myIndex As Integer = ComboBox_A020.SelectedIndex
            ' Removal always targets the bound collection, so an entry added to `Items` in the
            ' unbound case is not removed here.
            _Kihon_ViewModel_Sonota._Collection_Sonota_SanshoData_A020.RemoveAt(myIndex)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' 参照データのコンボ項目編集（参照データ編集していらないけど）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub menuSonota_MenuItem_Edit_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' The reference-data editor opens modally; this window waits until it closes.
            Dim win As Kihon_View_Sonota_SanshoData = New Kihon_View_Sonota_SanshoData With
            {.Title = "参照データ編集"}
            Dim ret As Boolean? = win.ShowDialog()
            If ret = True Then
            End If
            win.Close()

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message,
                                  EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message,
                             EventLogEntryType.Warning, 1)
        End Try
    End Sub

    Private Sub ComboBox_A020_Loaded(sender As Object, e As RoutedEventArgs) Handles ComboBox_A020.Loaded
        Try
            ' Making the combo editable lets the user type free text, which the add handler reads
            ' from `ComboBox_A020.Text`.
            ComboBox_A020.IsEditable = True
            ' The context menu comes from this window's resources under the key "menuSonota",
            ' attached once the combo has loaded.
            ComboBox_A020.ContextMenu = CType(Resources("menuSonota"), ContextMenu)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' 「保存し終了」ボタンクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Button1_Click(sender As Object, e As RoutedEventArgs) Handles Button_OK.Click
        Try
            ' Saves the edited row against the first U030 row; the Loaded handler has already
            ' ensured that table has at least one row.
            If _Kihon_ViewModel_Sonota.PutRow_Sonota(_Kihon_ViewModel_Sonota._dsSagyo.U030(0), _Kihon_ViewModel_Sonota._rowSonota) = True Then
                ' 変更を親ウィンドウに適用する
                DialogResult = True
                ' `DialogResult` True tells the caller that the changes were stored.
                Close()
            Else
                ' On a False return the window stays open, so the user can correct the data and
                ' try again.
                MessageBox.Show("その他データを保存できませんでした。",
                   "確認",
                   MessageBoxButton.OK, MessageBoxImage.Error)
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message,
                        EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message,
            EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' 「キャンセル」ボタンクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Button2_Click(sender As Object, e As RoutedEventArgs) Handles Button_Cancel.Click
        Try
            ' Answering No leaves the window open; Yes closes it without setting `DialogResult`,
            ' so the caller gets no True result.
            If MessageBox.Show("破棄終了しますか。",
                          "確認",
                          MessageBoxButton.YesNo, MessageBoxImage.Exclamation) = MessageBoxResult.Yes Then

                Me.Close()
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message,
                        EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message,
            EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' コンテントが表示された直後に発生
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Kihon_View_Sonota_ContentRendered(sender As Object, e As EventArgs) Handles Me.ContentRendered
        Try
            ' The Loaded handler sets `IsEnabled` to False when loading fails; ContentRendered
            ' fires after Loaded, so the broken window closes as soon as it is shown.
            If Me.IsEnabled = False Then
                Me.Close()
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message,
                        EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message,
            EventLogEntryType.Warning, 1)
        End Try
    End Sub

    Private Sub Kihon_View_Sonota_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Try
            ' Focus starts on the save button.
            Me.Button_OK.Focus()

            ' Without a U030 (design-document title) row there is nothing to edit or save against,
            ' so loading is abandoned.
            If _Kihon_ViewModel_Sonota._dsSagyo.U030.Count > 0 Then
                ' `GetRow_Sonota` fills `_rowSonota`; the same object then serves as DataContext
                ' for all three grids, and the save handler writes it back.
                If _Kihon_ViewModel_Sonota.GetRow_Sonota(_Kihon_ViewModel_Sonota._rowSonota) = True Then
                    Me.Grid1.DataContext = _Kihon_ViewModel_Sonota._rowSonota
                    Me.Grid2.DataContext = _Kihon_ViewModel_Sonota._rowSonota
                    Me.Grid3.DataContext = _Kihon_ViewModel_Sonota._rowSonota

                    Dim dtsource_sekkeisyo As New DataSet_Sekkeisyo.T030DataTable

                    ' The bindings below give only a property path and no source, so each resolves
                    ' against the DataContext the control inherits, here `_rowSonota`.
                    Dim mybind As New System.Windows.Data.Binding("JigyoNameTitle")
                    mybind.Mode = BindingMode.TwoWay
                    ' `PropertyChanged` pushes each keystroke to the row at once, instead of
                    ' waiting for focus to leave the control.
                    mybind.UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged

                    Me.TextBlock_A015.SetBinding(TextBlock.TextProperty, mybind)

                    ' The collection is filled with the reference entries of the category "事業名".
                    ' Only on success does it become `ItemsSource`; otherwise the combo stays
                    ' unbound, and the add handler falls back to `Items.Add`.
                    If _Kihon_ViewModel_Sonota.GetCollection_SanshouData(_Kihon_ViewModel_Sonota._Collection_Sonota_SanshoData_A020, "事業名") = True Then
                        Me.ComboBox_A020.ItemsSource = _Kihon_ViewModel_Sonota._Collection_Sonota_SanshoData_A020
                        Me.ComboBox_A020.DisplayMemberPath = "A010"
                    End If

                    ' Same lookup for the category "事業者名", bound to `ComboBox_A026`.
                    If _Kihon_ViewModel_Sonota.GetCollection_SanshouData(_Kihon_ViewModel_Sonota._Collection_Sonota_SanshoData_A026, "事業者名") = True Then
                        Me.ComboBox_A026.ItemsSource = _Kihon_ViewModel_Sonota._Collection_Sonota_SanshoData_A026
                        Me.ComboBox_A026.DisplayMemberPath = "A010"
                    End If
                    ' Same lookup for the category "代理人", bound to `ComboBox_A033`.
                    If _Kihon_ViewModel_Sonota.GetCollection_SanshouData(_Kihon_ViewModel_Sonota._Collection_Sonota_SanshoData_A033, "代理人") = True Then
                        Me.ComboBox_A033.ItemsSource = _Kihon_ViewModel_Sonota._Collection_Sonota_SanshoData_A033
                        Me.ComboBox_A033.DisplayMemberPath = "A010"
                    End If

                    Dim mybind1 As New System.Windows.Data.Binding("RosenName")
                    mybind1.Mode = BindingMode.TwoWay
                    mybind1.UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged
                    Me.TextBox_A032.SetBinding(TextBox.TextProperty, mybind1)

                    Dim mybind2 As New System.Windows.Data.Binding("Year")
                    ' The date pickers are bound through their `Text` property, so the row
                    ' property exchanges a string, shown in the long date format set here.
                    Me.DatePicker_D010.SelectedDateFormat = DatePickerFormat.Long
                    mybind2.Mode = BindingMode.TwoWay
                    ' No `UpdateSourceTrigger` is given, so this binding updates the source at the
                    ' `Text` property's default timing.
                    Me.DatePicker_D010.SetBinding(DatePicker.TextProperty, mybind2)

                    Dim mybind3 As New System.Windows.Data.Binding("KikouDate")
                    Me.DatePicker_D011.SelectedDateFormat = DatePickerFormat.Long
                    mybind3.Mode = BindingMode.TwoWay
                    Me.DatePicker_D011.SetBinding(DatePicker.TextProperty, mybind3)


                    Dim _Collection_Sonota_SanshoData_A020 As New ObservableCollection(Of row_Sonota_SanshoData)

                    Dim mybind5 As New System.Windows.Data.Binding("SekkeishoNo")
                    mybind5.Mode = BindingMode.TwoWay
                    mybind5.UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged
                    Me.TextBox_A030.SetBinding(TextBox.TextProperty, mybind5)


                    Dim mybind31 As New System.Windows.Data.Binding("DeliveryTime")
                    Me.DatePicker_U900_DeliveryTime.SelectedDateFormat = DatePickerFormat.Long
                    mybind31.Mode = BindingMode.TwoWay
                    Me.DatePicker_U900_DeliveryTime.SetBinding(DatePicker.TextProperty, mybind31)

                    Dim mybind32 As New System.Windows.Data.Binding("ShiharaiJoken")
                    mybind32.Mode = BindingMode.TwoWay
                    mybind32.UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged
                    Me.TextBox_U900_ShiharaiJoken.SetBinding(TextBox.TextProperty, mybind32)

                    Dim mybind33 As New System.Windows.Data.Binding("Ukewatashi")
                    mybind33.Mode = BindingMode.TwoWay
                    mybind33.UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged
                    Me.TextBox_U900_Ukewatashi.SetBinding(TextBox.TextProperty, mybind33)

                    Dim mybind34 As New System.Windows.Data.Binding("MYukoKigen")
                    mybind34.Mode = BindingMode.TwoWay
                    mybind34.UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged
                    Me.TextBox_U900_MYukoKigen.SetBinding(TextBox.TextProperty, mybind34)

                    Dim mybind35 As New System.Windows.Data.Binding("Tanto")
                    mybind35.Mode = BindingMode.TwoWay
                    mybind35.UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged
                    Me.TextBox_U900_Tanto.SetBinding(TextBox.TextProperty, mybind35)

                    Dim mybind36 As New System.Windows.Data.Binding("HyoshiBikou")
                    mybind36.Mode = BindingMode.TwoWay
                    mybind36.UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged
                    Me.TextBox_M010.SetBinding(TextBox.TextProperty, mybind36)

                    Dim mybind41 As New System.Windows.Data.Binding("Sekkeibi")
                    mybind41.Mode = BindingMode.TwoWay
                    mybind41.UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged
                    ' `DatePicker_D014` keeps the default `SelectedDateFormat`, unlike the other
                    ' date pickers, which are set to `Long`.
                    Me.DatePicker_D014.SetBinding(DatePicker.TextProperty, mybind41)

                    Dim mybind42 As New System.Windows.Data.Binding("SekkeishaName")
                    mybind42.Mode = BindingMode.TwoWay
                    mybind42.UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged
                    Me.TextBox_A029.SetBinding(TextBox.TextProperty, mybind42)

                    Dim mybind43 As New System.Windows.Data.Binding("Bikou")
                    mybind43.Mode = BindingMode.TwoWay
                    mybind43.UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged
                    Me.TextBox_M011.SetBinding(TextBox.TextProperty, mybind43)

                Else
                    ' Thrown into the Catch below, so a failed row fetch ends the same way as
                    ' missing title data.
                    Throw New System.ApplicationException("その他データを正しく取得できませんでした。 処理を中断します。")

                End If
            Else
                ' Also handled by the Catch below.
                Throw New System.ApplicationException("設計書表題データがありません。 処理を中断します。")

            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message,
                        EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message,
            EventLogEntryType.Warning, 1)
            ' Disabling the window is the signal the ContentRendered handler checks before closing
            ' it.
            Me.IsEnabled = False
        End Try
    End Sub

    Private Sub Chk_Grid_Checked(sender As Object, e As RoutedEventArgs) Handles Chk_Grid.Checked
        If Chk_Grid.IsChecked = True Then
            ' Checking the box collapses `GcSpreadGrid1`, which frees its layout space as well as
            ' hiding it.
            GcSpreadGrid1.Visibility = Visibility.Collapsed
        Else
            GcSpreadGrid1.Visibility = Visibility.Visible
        End If
    End Sub

End Class
