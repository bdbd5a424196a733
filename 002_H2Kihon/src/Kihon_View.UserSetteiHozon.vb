' Manages the window's two unit-price detail grids, the basic one ("Kiso") and the equipment-cost
' one ("Sonryou"), and saves the current screen as a new or overwritten user setting. The grid
' handlers keep the quantity column locked until a price type is chosen. They raise manual-update
' flags on the view models when rows are added or moved, and they forward moves to the view
' model's collection under the key "基礎" or "損料". The save handler checks the required selections,
' makes sure the user-setting hierarchy row exists in T246, and writes a new or reused
' row_HaccyuusyaMaster through Master_View_Haccyuusya before rebuilding the combo list. Exceptions
' are written to the event log and the file log and are not rethrown.
Imports System.Windows
Imports System.Windows.Controls
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Data
Imports H2.Master
Imports H2.Select
Imports H2Classes.Model
Imports SkClasses.Common.SkLog
Imports SkClasses.WPF.Windows.SpreadGrid


''' <summary>
''' Kihon_View.xaml の相互作用ロジック
''' </summary>
Partial Public Class Kihon_View
    Inherits System.Windows.Window

#Region "同じコード"

    ''' <summary>
    ''' Supplies the user connection string (CS_User) that the save handler passes to
    ''' DataManager_User when it has to reload T246.
    ''' </summary>
    Private Global_Variable As H2Classes.Model.Global_Variable


#End Region

    ''' <summary>
    ''' Chooses the name by looking for a substring of _GcSpreadGrid.Name. "Kiso" is tested first,
    ''' so a name containing both words gets the Kiso result. No match, or an exception, gives an
    ''' empty string.
    ''' </summary>
    Private Function Get_newTankaSyuruiName() As String
        Try

            If Me._GcSpreadGrid.Name.IndexOf("Kiso") >= 0 Then
                Return "ﾕｰｻﾞｰ単価"


            ElseIf Me._GcSpreadGrid.Name.IndexOf("Sonryou") >= 0 Then
                Return "ﾕｰｻﾞｰ機械損料"


            Else
                Return ""
            End If

        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Works by the same substring test as Get_newTankaSyuruiName. Kiso, no match and an exception
    ''' all return 0, so a caller cannot tell them apart; only Sonryou returns 2.
    ''' </summary>
    Private Function Get_Display() As Integer
        Try

            If Me._GcSpreadGrid.Name.IndexOf("Kiso") >= 0 Then
                Return 0

            ElseIf Me._GcSpreadGrid.Name.IndexOf("Sonryou") >= 0 Then
                Return 2

            Else
                Return 0
            End If

        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Shared by both grids. The lock state of column 3 is recomputed every time the cell is
    ''' entered, so choosing a price type later unlocks it on the next entry. Only a Nothing
    ''' TankaSyuruiNo locks it; a non-Nothing value such as an empty string leaves it editable.
    ''' </summary>
    Private Sub GcSpreadGrid1_CellEnter(sender As Object, e As SpreadCellEnterEventArgs) Handles ExGcSpreadGrid_TankaSyusaiSettei_Kiso.CellEnter, ExGcSpreadGrid_TankaSyusaiSettei_Sonryou.CellEnter
        Dim gsg As GcSpreadGrid = DirectCast(sender, GcSpreadGrid)
        If e.Column = 3 Then
            '単価名称コンボボックスが空白の場合、数量欄をロック
            If gsg.Cells(e.Row, "TankaSyuruiNo").Value Is Nothing Then
                DirectCast(gsg.Cells(e.Row, e.Column), SpreadElement).Locked = True
            Else
                DirectCast(gsg.Cells(e.Row, e.Column), SpreadElement).Locked = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reacts only to Add and Move; every other action is ignored. On Add, both manual-update flags
    ''' are set only when a T030 instance exists. On Move, only the T031 flag depends on that
    ''' instance. The view-model flag is always set on Move, and the backing collection is reordered
    ''' from OldStartingIndex to NewStartingIndex so it keeps the grid's order.
    ''' </summary>
    Private Sub ExGcSpreadGrid_TankaSyusaiSettei_Kiso_RowCollectionChanged(sender As Object, e As SpreadCollectionChangedEventArgs)
        Try
            Select Case e.Action
                Case CollectionChangedAction.Add

                    If Me._Kihon_ViewModel.T030_設計書インスタンス IsNot Nothing Then
                        Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_M900_単価詳細設定_手動更新 = True
                        Me._Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._bln手動更新 = True
                    End If

                Case CollectionChangedAction.Move
                    If Me._Kihon_ViewModel.T030_設計書インスタンス IsNot Nothing Then
                        Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_M900_単価詳細設定_手動更新 = True
                    End If
                    Me._Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._bln手動更新 = True
                    Me._Kihon_ViewModel._Kihon_ViewModel_単価詳細設定.Move_clt単価詳細設定("基礎", e.OldStartingIndex, e.NewStartingIndex)

            End Select
        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the Kiso handler but reorders the "損料" collection, so moving a row in one grid never
    ''' touches the other grid's data.
    ''' </summary>
    Private Sub ExGcSpreadGrid_TankaSyusaiSettei_Sonryou_RowCollectionChanged(sender As Object, e As SpreadCollectionChangedEventArgs)
        Try
            Select Case e.Action
                Case CollectionChangedAction.Add

                    If Me._Kihon_ViewModel.T030_設計書インスタンス IsNot Nothing Then
                        Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_M900_単価詳細設定_手動更新 = True
                        Me._Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._bln手動更新 = True
                    End If

                Case CollectionChangedAction.Move
                    If Me._Kihon_ViewModel.T030_設計書インスタンス IsNot Nothing Then
                        Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_M900_単価詳細設定_手動更新 = True
                    End If
                    Me._Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._bln手動更新 = True
                    Me._Kihon_ViewModel._Kihon_ViewModel_単価詳細設定.Move_clt単価詳細設定("損料", e.OldStartingIndex, e.NewStartingIndex)

            End Select
        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
        End Try
    End Sub


    ''' <summary>
    ''' Inserts a blank row directly below insertRowIndex. For example, with Count 5 and
    ''' insertRowIndex 2, the new row copies row 2's TankaSyuruiNo and is appended at index 5, then
    ''' moved to index 3. The copy is skipped for the last index (4 here) and for negative indexes.
    ''' Add must run before Move so that Count - 1 points at the new row. Afterwards the grid is
    ''' rebound and every row is revalidated.
    ''' </summary>
    Private Sub ExGcSpreadGrid_TankaSyusaiSettei_Kiso_insertedRowItem(insertRowIndex As Integer)
        Try
            Dim tmp As New row_単価詳細設定
            If 0 <= insertRowIndex AndAlso insertRowIndex < Me._Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_基礎.Count - 1 Then
                tmp.TankaSyuruiNo = Me._Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_基礎(insertRowIndex).TankaSyuruiNo
            End If
            Me._Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_基礎.Add(tmp)
            Me._Kihon_ViewModel._Kihon_ViewModel_単価詳細設定.Move_clt単価詳細設定("基礎", Me._Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_基礎.Count - 1, insertRowIndex + 1)
            Me.ExGcSpreadGrid_TankaSyusaiSettei_SetItemsSource()
            Me._Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_Validation_ALL()
        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
        End Try
    End Sub


    '名称セルを変更してTabキーを押下された際、コミットする。
    Private Sub ExGcSpreadGrid_TankaSyusaiSettei_Kiso_CellEditEnded(sender As Object, e As SpreadCellEditEndedEventArgs)
        ' Commits only when the edited row is the grid's last row; edits in other rows are left to
        ' the grid's normal commit.
        If Me.ExGcSpreadGrid_TankaSyusaiSettei_Kiso.ActiveRowIndex = Me.ExGcSpreadGrid_TankaSyusaiSettei_Kiso.Rows.Count - 1 Then
            ExGcSpreadGrid_TankaSyusaiSettei_Kiso.CommitRowEdit(True)
        End If

    End Sub


    Private Sub RibbonButton_設定保存_Click(sender As Object, e As RoutedEventArgs)

        Try
            Dim parent_カウントNo As String
            Dim 発注者マスター As H2Classes.Model.row_HaccyuusyaMaster

            'メッセージ保存
            Dim mes As String = ""
            ' Collects every missing selection into one message, one label per line, so the user
            ' sees all the gaps at once before the save stops.
            If Me._Kihon_ViewModel.Selected_計算設定 Is Nothing Then
                mes = mes & Me.TextBlock_計算設定.Text & vbCrLf
            End If
            If Me._Kihon_ViewModel.Selected_歩掛年月日 Is Nothing Then
                mes = mes & Me.TextBlock_歩掛年度.Text & vbCrLf
            End If

            If Not String.IsNullOrEmpty(mes) Then
                MessageBox.Show(mes & vbCrLf & "が選択されていないため、保存できません。", "確認", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Exit Sub
            End If

            'ユーザー設定 階層が未設定の場合、作成する
            Dim dataset_user As DataSet_User = CType(Application.Current.Properties("dataset_user"), DataSet_User)
            ' Reloads T246 when it is empty or has no rows for 設計書No 2, which is the only document
            ' number the hierarchy lookup below uses.
            If dataset_user IsNot Nothing Then
                If dataset_user.T246.Count < 1 OrElse dataset_user.T246.Where(Function(a) a.L000_設計書No = 2).Count < 1 Then
                    Dim dm_user As New DataManager_User(Me.Global_Variable.CS_User)
                    dm_user.T246_Fill(dataset_user)
                End If
            End If

            ' The "ユーザー設定" hierarchy row under 設計書No 2 is the parent of every saved user setting.
            ' Its カウントNo becomes the Kaisou_ParentID for new records and is used in the overwrite
            ' test.
            Dim t246row = (From c In dataset_user.T246 Where c.L000_設計書No = 2 AndAlso c.M010_階層名 = "ユーザー設定" Select c).FirstOrDefault
            If t246row Is Nothing Then
                MessageBox.Show("ユーザー設定階層が作成されていないため、保存できません。", "エラー", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Exit Sub
            End If
            parent_カウントNo = CType(t246row.L001_カウントNo, String)

            '保存名称確認
            Dim ret As Boolean = True
            ' Overwrite is offered only when the selected master is a "Z" user record sitting
            ' directly under this parent. ret = False means overwrite the selected record; ret =
            ' True means create a new one.
            If Me._Kihon_ViewModel.Selected_発注者マスター IsNot Nothing AndAlso Me._Kihon_ViewModel.Selected_発注者マスター.HyoujyunUser = "Z" AndAlso Me._Kihon_ViewModel.Selected_発注者マスター.Kaisou_ParentID = parent_カウントNo Then
                If MessageBox.Show("「" & Me._Kihon_ViewModel.Selected_発注者マスター.Name & "」" & vbCrLf & "のユーザー設定を上書きしますか？" & vbCrLf & vbCrLf & "はい　：上書きします。" & vbCrLf & "いいえ：新規保存します。", "確認", MessageBoxButton.YesNo) = MessageBoxResult.Yes Then
                    ret = False
                Else
                    ret = True
                End If
            Else
                ret = True
            End If


            ' Built from the combo's own list, so a newly created master joins the same collection
            ' that UpdateDatabase saves and that the list is rebuilt from.
            Dim vm_haccyuusya As New H2.Master.Master_View_Haccyuusya(Select_View_ComboBox_Haccyuusya.lstMeisai)
            If ret Then
                'ューー設定名の指定
                Dim exit_Loop As Boolean = True
                Dim 設定名 As String = ""
                ' Repeats until a name that is not empty and not already used is given. An empty
                ' result, including Cancel, exits without saving. A duplicate keeps the typed name
                ' as the next default, and the name check is an exact match against the combo
                ' list.
                Do While exit_Loop
                    If 設定名 = "" Then
                        設定名 = "ユーザー設定"
                    End If
                    設定名 = InputBox("新規に保存するユーザー設定の名前を入力してください。", "ユーザー設定名の指定", 設定名)

                    If 設定名 = "" Then
                        '中断を選択された場合、処理続行しない
                        Exit Sub
                    ElseIf Select_View_ComboBox_Haccyuusya.lstMeisai.Where(Function(a) a.Name = 設定名).Count > 0 Then
                        MessageBox.Show("「" & 設定名 & "」は既に登録されています。" & vbCrLf & "他の名前を入力してください。")

                    Else
                        exit_Loop = False
                    End If


                Loop

                Dim max_設計書No As Integer = 0
                ' User-setting IDs are above 20000000. The highest existing one plus 1 is used;
                ' for example 20000005 gives 20000006, and with no such rows the ID is 20000001.
                Dim userRow = (From c As DataSet_User.T230Row In DirectCast(dataset_user.T230, DataSet_User.T230DataTable) Where c.L000_設計書No > 20000000 Order By c.L000_設計書No Descending Select c).FirstOrDefault

                If userRow Is Nothing Then
                    max_設計書No = 20000001
                Else
                    max_設計書No = userRow.L000_設計書No + 1
                End If

                '新規に 発注者マスター を作成し、追加する。
                発注者マスター = New H2Classes.Model.row_HaccyuusyaMaster
                発注者マスター.HyoujyunUser = "Z"
                発注者マスター.Kaisou_HyoujyunUser = "Z"

                発注者マスター.ID = CStr(max_設計書No)
                発注者マスター.Name = 設定名
                発注者マスター.Kaisou_ParentID = parent_カウントNo

                ' Kaisou_Order is the highest L003_行 of the T246 rows whose カウントNo equals the
                ' parent ID, plus 1, or 0 when there are none.
                Dim selectedT246Row = (From c As DataSet_User.T246Row In DirectCast(dataset_user.T246, DataSet_User.T246DataTable) Where c.L001_カウントNo = 発注者マスター.Kaisou_ParentID Order By c.L003_行 Descending Select c).FirstOrDefault
                If selectedT246Row Is Nothing Then
                    発注者マスター.Kaisou_Order = 0
                Else
                    発注者マスター.Kaisou_Order = selectedT246Row.L003_行 + 1
                End If
                ' Kaisou_ID is the largest カウントNo among the 設計書No 2 rows plus 1; for example, 17
                ' gives "18".
                Dim maxCount = (From c As DataSet_User.T246Row In DirectCast(dataset_user.T246, DataSet_User.T246DataTable) Where c.L000_設計書No = 2 Select c.L001_カウントNo).Max()
                発注者マスター.Kaisou_ID = CType(maxCount + 1, String)


                vm_haccyuusya._ViewModel_Haccyuusya._clt発注者マスター.Add(発注者マスター)

            Else
                発注者マスター = Me._Kihon_ViewModel.Selected_発注者マスター


            End If
            '保存
            Dim 更新対象_発注者マスター = (From x In vm_haccyuusya._ViewModel_Haccyuusya._clt発注者マスター Where x.ID = 発注者マスター.ID).FirstOrDefault
            UpdateNew発注者(更新対象_発注者マスター, vm_haccyuusya)

            ' On failure the combo list and the current selection are left exactly as they were.
            If vm_haccyuusya._ViewModel_Haccyuusya.UpdateDatabase() = False Then
                MessageBox.Show("発注者の保存に失敗しました。")
                Exit Sub
            End If

            '再表示
            '選択リストの表示を更新する
            Me.Select_View_ComboBox_Haccyuusya.lstMeisai.Clear()
            For Each row1 In (From c In vm_haccyuusya._ViewModel_Haccyuusya._clt発注者マスター Where c.Kaisou_ParentID = "1")
                Me.Select_View_ComboBox_Haccyuusya.lstMeisai.Add(row1)
            Next
            For Each row1 In (From c In vm_haccyuusya._ViewModel_Haccyuusya._clt発注者マスター Where c.Kaisou_ParentID <> "1" Order By c.HyoujyunUser Descending, c.Kaisou_Order Descending)
                Me.Select_View_ComboBox_Haccyuusya.lstMeisai.Add(row1)
            Next

            ' Selects the saved record in both the combo and the view model so the screen matches
            ' what was just written.
            Me.Select_View_ComboBox_Haccyuusya.SelectedItem = 更新対象_発注者マスター
            Me._Kihon_ViewModel.Selected_発注者マスター = 更新対象_発注者マスター

            ' Clears Saiyou on every row of the basic grid only; the equipment-cost rows keep
            ' their values.
            For Each r In Me._Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_基礎
                r.Saiyou = ""

            Next

            発注者の選択チェック()

        Catch ex As Exception
            ' Logs the failure with a Warning type and event ID 1; the save stops wherever the
            ' exception occurred.
            Me.myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
        End Try
    End Sub

End Class
