' Refreshes the unit-price detail settings of each estimate row in the open design document from
' that row's named unit-price pattern, and saves design documents. For each row, the first
' function passes the row's ID to 積算Change, has a new unit-price detail view model refill the
' shared basic and rental collections by pattern name, copies them back into the row as
' dictionaries, and records the change. It then saves the dataset once and logs the changed rows.
' The second function applies edited collections to the active estimate, saves the dataset, runs a
' multiple-document check and saves environment settings. Both log any exception to the event and
' file logs and return False.
Imports System.Collections.ObjectModel
Imports System.Windows

Imports H2.Master

Imports H2Classes.Model
Imports H2Classes.ViewModel

Imports SkClasses.Common.SkLog

Partial Public Class Kihon_ViewModel
    Implements IDisposable

#Region " Fields "
#End Region

#Region " Design M030,T030 "
#End Region

#Region " ViewModel_M041_単価詳細設定 "
#End Region

#Region " M041_単価詳細設定 "

    Public Function 単価パターンによる単価詳細設定の更新と保存() As Boolean
        Try
            Dim lst設計書No = New List(Of Integer)
            Dim lst積算ID = New List(Of Integer)
            Dim lst単価パターン名 = New List(Of String)
            Dim lst単価パターン更新日 = New List(Of Date)

            For Each item In T030_設計書インスタンス.childViewModel_T031_設計書_積算.lstT031_設計書_積算
                T030_設計書インスタンス.childViewModel_T031_設計書_積算.積算Change(item.T031_L001_積算ID)
                '単価詳細コレクション作成
                Dim _Kihon_ViewModel_単価詳細設定 = New H2Classes.ViewModel.Kihon_ViewModel_単価詳細設定
                ' Handlers come off first so that filling the collections does not fire the change
                ' handler. They go back on once the update returns, whatever its result.
                RemoveHandler Me._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_基礎.CollectionChanged, AddressOf Me._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_CollectionChanged
                RemoveHandler Me._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_損料.CollectionChanged, AddressOf Me._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_CollectionChanged
                Dim updateDate As Date
                Dim 歩掛年月日 As Date
                Dim updated As Boolean
                ' Try/Finally puts the handlers back even when the update throws, so the shared
                ' collections never stay detached.
                Try
                    ' The new instance does the work, but it fills the collections owned by Me's
                    ' view model, which are shared across all rows of the loop. The date and
                    ' year-date used below are read from updateDate and 歩掛年月日 after this call.
                    updated = _Kihon_ViewModel_単価詳細設定.単価パターン名による単価詳細設定の更新(Me._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_基礎,
                                                                                     Me._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_損料,
                                                                                     item.T031_A015_単価パターン名称,
                                                                                     updateDate, 歩掛年月日)
                Finally
                    AddHandler Me._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_基礎.CollectionChanged, AddressOf Me._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_CollectionChanged
                    AddHandler Me._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_損料.CollectionChanged, AddressOf Me._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_CollectionChanged
                End Try
                ' Rows whose update returns False keep their old settings and are not recorded or
                ' logged.
                If updated Then
                    item.T031_D000_歩掛年月日 = 歩掛年月日

                    Dim dic単価詳細設定_基礎 = clt単価詳細設定_To_Dic単価詳細設定(Me._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_基礎)
                    ' The row's old dictionary is emptied before the property is given the newly
                    ' built one.
                    item.T031_単価詳細設定_基礎01_20.Clear()
                    item.T031_単価詳細設定_基礎01_20() = dic単価詳細設定_基礎
                    Dim dic単価詳細設定_損料 = clt単価詳細設定_To_Dic単価詳細設定(Me._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_損料)
                    item.T031_単価詳細設定_損料01_10.Clear()
                    item.T031_単価詳細設定_損料01_10() = dic単価詳細設定_損料

                    item.T031_M900_単価パターン_更新日 = updateDate
                    ' The four lists are parallel, so index idx in the log loop names the same row
                    ' in each. The document number is the same for every entry.
                    lst設計書No.Add(Me.T030_設計書インスタンス._T030_設計書.設計書No)
                    lst積算ID.Add(item.T031_L001_積算ID)
                    lst単価パターン名.Add(item.T031_A015_単価パターン名称)
                    lst単価パターン更新日.Add(updateDate)
                End If
            Next
            ' When no row changed, nothing is saved and the function still returns True.
            If lst設計書No.Count > 0 Then
                ' A single save covers every changed row. If it fails, no log lines are written,
                ' yet True is still returned.
                If T030_設計書インスタンス.childViewModel_T031_設計書_積算.save_DataSet Then
                    For idx As Integer = 0 To lst設計書No.Count - 1
                        myFilelog.Append(
                            String.Format("単価パターンの最新を反映しました。L000={0},L001={1},単価パターン名={2},単価パターン更新日={3}",
                                          Me.T030_設計書インスタンス._T030_設計書.設計書No,
                                          lst積算ID(idx),
                                          lst単価パターン名(idx),
                                          lst単価パターン更新日(idx).ToShortDateString),
                            EventLogEntryType.Information, 0)
                    Next
                End If
            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
        Return False
    End Function


#End Region

    Friend Function save設計書(ByVal clt単価詳細設定_基礎 As ObservableCollection(Of row_単価詳細設定),
                                    ByVal clt単価詳細設定_損料 As ObservableCollection(Of row_単価詳細設定),
                                    ByVal lst歩掛年度_履歴 As List(Of Row_歩掛年月日),
                                    ByVal _表示モード_新規or変更 As Boolean, 入力支援モード As Integer) As Boolean
        Try
            ' If applying the edits fails, nothing is saved.
            If Me.Update_active_設計書_積算(clt単価詳細設定_基礎, clt単価詳細設定_損料, lst歩掛年度_履歴, _表示モード_新規or変更, 入力支援モード) Then
                If Me.T030_設計書インスタンス.childViewModel_T031_設計書_積算.save_DataSet() Then
                    ' The check runs only after a successful dataset save, and its result does not
                    ' affect the return value.
                    T030_設計書インスタンス.childViewModel_T031_設計書_積算.複数設計書チェック()
                    If Me._ViewModel_環境設定.save_Database() Then
                        Return True
                    Else
                        ' The dataset is already saved at this point. Only a message is shown, and
                        ' control falls through to Return False.
                        MessageBox.Show("環境設定の保存に失敗しました。")
                    End If
                Else
                    Return False
                End If

            Else
                Return False
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
        Return False
    End Function


End Class
