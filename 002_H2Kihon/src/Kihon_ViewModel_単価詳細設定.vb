''' <summary>
''' Keeps the two editable unit-price detail lists (基礎 and 損料) for a 積算 design document, loads them
''' from the document or through helper view models, and checks each row against a pre-edit snapshot
''' and the permitted entries of the shared _lstTankaName list. The loading methods detach the
''' CollectionChanged handler, rebuild the live collections and reattach it, and clone_clt単価詳細設定
''' then copies them into the _編集前 lists, which _clt単価詳細設定_Validation_row matches by Order to report
''' changed kinds or names. Edits reach validation through the ItemPropertyChanged handler (per
''' cell) and _clt単価詳細設定_CollectionChanged (added or removed rows). Results leave as Comments text
''' on the row plus the 単価詳細設定の変更_セル単位 and 単価詳細設定の変更_行の追加 events. The getList methods and
''' set未登録単価を未設定に search those Comments prefixes again, so the comment strings are the state that
''' links these methods. _bln手動更新 is set True by _clt単価詳細設定_CollectionChanged, and while it is
''' False, differences from the snapshot are not reported.
''' </summary>
Public Class Kihon_ViewModel_単価詳細設定
    ''' <summary>
    ''' Name entries read once from the application-wide Properties under "lst_tankaname" when the
    ''' object is built; TryCast leaves Nothing if the key is absent or holds another type. Every
    ''' permission, kind and "設定しない" lookup below queries this list.
    ''' </summary>
    Dim _lstTankaName As List(Of H2Classes.Model.Row_TankaName) = _
    TryCast(System.Windows.Application.Current.Properties("lst_tankaname"), List(Of H2Classes.Model.Row_TankaName))

    ''' <summary>
    ''' Live 基礎 rows; WithEvents lets the Handles clause below receive per-item property changes,
    ''' while CollectionChanged is wired by hand with AddHandler and RemoveHandler.
    ''' </summary>
    Public WithEvents _clt単価詳細設定_基礎 As New SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of H2Classes.Model.row_単価詳細設定)
    ''' <summary>
    ''' Pre-edit snapshot of the 基礎 rows, filled by clone_clt単価詳細設定 and matched to live rows by
    ''' Order during validation.
    ''' </summary>
    Dim _clt単価詳細設定_基礎_編集前 As New List(Of H2Classes.Model.row_単価詳細設定)
    ''' <summary>
    ''' Live 損料 rows, wired the same way as the 基礎 collection.
    ''' </summary>
    Public WithEvents _clt単価詳細設定_損料 As New SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of H2Classes.Model.row_単価詳細設定)
    ''' <summary>
    ''' Pre-edit snapshot of the 損料 rows, with the same role as the 基礎 snapshot.
    ''' </summary>
    Dim _clt単価詳細設定_損料_編集前 As New List(Of H2Classes.Model.row_単価詳細設定)

    ''' <summary>
    ''' Kind list from the "lst_tankasyurui" property; maps a TankaSyuruiNo to its name and its
    ''' TableSyurui prefix.
    ''' </summary>
    Friend _lstTankaSyurui As List(Of H2Classes.Model.Row_TankaSyurui) = _
        TryCast(System.Windows.Application.Current.Properties("lst_tankasyurui"), List(Of H2Classes.Model.Row_TankaSyurui))

    ''' <summary>
    ''' Every catch block below writes the exception message to this event log and to the file log,
    ''' both as warnings.
    ''' </summary>
    Dim myEventlog As SkClasses.Common.SkLog.SKEventLog = _
TryCast(System.Windows.Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)
    Dim myFilelog As SkClasses.Common.SkLog.SKFileLog = _
        TryCast(System.Windows.Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)
    ''' <summary>
    ''' While False, Validation_row leaves a changed kind or name unreported, so loads done before
    ''' any collection change produce no "changed" messages.
    ''' </summary>
    Friend _bln手動更新 As Boolean

    ''' <summary>
    ''' In this file it is only handed on to the helper view model in ルールによる単価詳細設定の更新.
    ''' </summary>
    Friend Property selected単価適用日 As Integer

    ''' <summary>
    ''' Rebuilds both live collections from the document's two setting dictionaries, numbering rows
    ''' 1, 2, 3 in dictionary order with a separate counter per collection. CollectionChanged is
    ''' detached for the rebuild so Clear and Add neither mark the data as hand-edited nor start row
    ''' validation, and it is reattached on both the success and the failure path. Returns False if
    ''' anything throws.
    ''' </summary>
    Friend Function get_clt単価詳細設定_From設計書_積算(ByVal T031_積算インスタンス As H2Classes.Model.Row_T031_設計書_積算) As Boolean
        Try
            RemoveHandler _clt単価詳細設定_基礎.CollectionChanged, AddressOf _clt単価詳細設定_CollectionChanged
            RemoveHandler _clt単価詳細設定_損料.CollectionChanged, AddressOf _clt単価詳細設定_CollectionChanged
            _clt単価詳細設定_基礎.Clear()
            _clt単価詳細設定_損料.Clear()

            Dim intOrder As Integer = 1

            For Each kvp In T031_積算インスタンス.T031_単価詳細設定_基礎01_20
                ' A "設定しない" value whose snapshot row at the same Order was earlier flagged as not
                ' set up, without permission or not purchased reuses that snapshot row object, so
                ' its earlier Comments survive the reload. Example: for intOrder 3 the snapshot
                ' must hold a row with Order 3 carrying one of those prefixes and at least 3 rows,
                ' and element index 2 is added.
                If kvp.Value.Contains("設定しない") Then
                    If _clt単価詳細設定_基礎_編集前 IsNot Nothing Then
                        If _clt単価詳細設定_基礎_編集前.Where(Function(c) c.Order = intOrder AndAlso c.Comments IsNot Nothing AndAlso
                                                                           (c.Comments.StartsWith("システム設定されていない単価") Or
                                                                          c.Comments.StartsWith("権限の無い単価") Or
                                                                          c.Comments.StartsWith("未購入工種の単価です"))).Count > 0 AndAlso
                            _clt単価詳細設定_基礎_編集前.Count >= intOrder Then
                            ' Indexes by position intOrder - 1, which relies on snapshot positions
                            ' matching their Order values.
                            _clt単価詳細設定_基礎.Add(_clt単価詳細設定_基礎_編集前(intOrder - 1))
                        Else
                            ' Every other case, including an absent snapshot, is parsed from the
                            ' "table:name" text.
                            set_clt単価詳細設定_row(_clt単価詳細設定_基礎, kvp.Key, intOrder, kvp.Value, "設計書")
                        End If
                    Else
                        set_clt単価詳細設定_row(_clt単価詳細設定_基礎, kvp.Key, intOrder, kvp.Value, "設計書")
                    End If
                Else
                    set_clt単価詳細設定_row(_clt単価詳細設定_基礎, kvp.Key, intOrder, kvp.Value, "設計書")
                End If
                intOrder += 1
            Next

            ' The 損料 block repeats the same rule with its own counter restarting at 1 and its own
            ' snapshot.
            intOrder = 1
            For Each kvp In T031_積算インスタンス.T031_単価詳細設定_損料01_10
                If kvp.Value.Contains("設定しない") Then
                    If _clt単価詳細設定_損料_編集前 IsNot Nothing Then
                        If _clt単価詳細設定_損料_編集前.Where(Function(c) c.Order = intOrder AndAlso c.Comments IsNot Nothing AndAlso
                                                                             (c.Comments.StartsWith("システム設定されていない単価") Or
                                                                          c.Comments.StartsWith("権限の無い単価") Or
                                                                          c.Comments.StartsWith("未購入工種の単価です"))).Count > 0 AndAlso
                            _clt単価詳細設定_損料_編集前.Count >= intOrder Then
                            _clt単価詳細設定_損料.Add(_clt単価詳細設定_損料_編集前(intOrder - 1))
                        Else
                            set_clt単価詳細設定_row(_clt単価詳細設定_損料, kvp.Key, intOrder, kvp.Value, "設計書")
                        End If
                    Else
                        set_clt単価詳細設定_row(_clt単価詳細設定_損料, kvp.Key, intOrder, kvp.Value, "設計書")
                    End If
                Else
                    set_clt単価詳細設定_row(_clt単価詳細設定_損料, kvp.Key, intOrder, kvp.Value, "設計書")
                End If

                intOrder += 1
            Next

            ' Reattached only after both collections are complete, so the rebuild itself is never
            ' seen as a user change.
            AddHandler _clt単価詳細設定_基礎.CollectionChanged, AddressOf _clt単価詳細設定_CollectionChanged
            AddHandler _clt単価詳細設定_損料.CollectionChanged, AddressOf _clt単価詳細設定_CollectionChanged
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, SkClasses.Common.SkLog.EventLogID.EventID.Message)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, SkClasses.Common.SkLog.EventLogID.EventID.Message)
            AddHandler _clt単価詳細設定_基礎.CollectionChanged, AddressOf _clt単価詳細設定_CollectionChanged
            AddHandler _clt単価詳細設定_損料.CollectionChanged, AddressOf _clt単価詳細設定_CollectionChanged
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Hands the live collections to a separate H2Classes.ViewModel.Kihon_ViewModel_単価詳細設定
    ''' instance; its fields are set to the same collection objects, so whatever it adds or changes
    ''' lands in this object's collections. When it reports a change the snapshot is retaken, so
    ''' later validation compares against the master-derived rows. Returns True even when nothing
    ''' changed and False only on an exception.
    ''' </summary>
    Public Function get_clt単価詳細設定_From発注者マスター(ByVal selected発注者マスター As H2Classes.Model.row_HaccyuusyaMaster) As Boolean

        Try
            RemoveHandler _clt単価詳細設定_基礎.CollectionChanged, AddressOf _clt単価詳細設定_CollectionChanged
            RemoveHandler _clt単価詳細設定_損料.CollectionChanged, AddressOf _clt単価詳細設定_CollectionChanged

            Dim blnChange As Boolean
            Dim tempvm As New H2Classes.ViewModel.Kihon_ViewModel_単価詳細設定
            With tempvm

                ._clt単価詳細設定_基礎 = Me._clt単価詳細設定_基礎
                ._clt単価詳細設定_損料 = Me._clt単価詳細設定_損料
            End With
            ' CollectionChanged is detached around this call, so the helper's edits are not
            ' counted as hand edits.
            blnChange = tempvm.get_clt単価詳細設定_From発注者マスター(selected発注者マスター)

            If blnChange Then
                clone_clt単価詳細設定()
            End If

            AddHandler _clt単価詳細設定_基礎.CollectionChanged, AddressOf _clt単価詳細設定_CollectionChanged
            AddHandler _clt単価詳細設定_損料.CollectionChanged, AddressOf _clt単価詳細設定_CollectionChanged
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, SkClasses.Common.SkLog.EventLogID.EventID.Message)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, SkClasses.Common.SkLog.EventLogID.EventID.Message)
            AddHandler _clt単価詳細設定_基礎.CollectionChanged, AddressOf _clt単価詳細設定_CollectionChanged
            AddHandler _clt単価詳細設定_損料.CollectionChanged, AddressOf _clt単価詳細設定_CollectionChanged
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Parses one "table:name" setting and appends the resulting row to clt単価詳細設定. The colon must
    ''' appear after position 0; a value without one, or starting with one, adds nothing. Only mode
    ''' "設計書" fills the fields, and any other mode appends a row carrying just its Order. intOrder
    ''' is read, never written.
    ''' </summary>
    Private Function set_clt単価詳細設定_row(ByRef clt単価詳細設定 As System.Collections.ObjectModel.ObservableCollection(Of H2Classes.Model.row_単価詳細設定), ByVal i As Integer, ByRef intOrder As Integer, ByVal strSettei As String, ByVal mode As String) As Boolean
        Try
            If Not String.IsNullOrEmpty(strSettei) Then
                If strSettei.IndexOf(":") > 0 Then
                    Dim add_clt単価詳細設定_row = New H2Classes.Model.row_単価詳細設定
                    add_clt単価詳細設定_row.Order = intOrder

                    Select Case mode
                        Case "設計書"

                            ' Example: "基礎_201904_ab13:設定しない" gives TankaKijyunTable
                            ' "基礎_201904_ab13" and TankaName "設定しない"; only the first colon splits,
                            ' so any later colon stays in the name.
                            add_clt単価詳細設定_row.TankaKijyunTable = strSettei.Substring(0, strSettei.IndexOf(":"))
                            add_clt単価詳細設定_row.TankaName = strSettei.Substring(strSettei.IndexOf(":") + 1)

                            ' An unset name is flagged at once and reported as a cell event on the
                            ' TankaKijyunTable column at 0-based row intOrder - 1; the SS key
                            ' comes from the table prefix and stays "" for any other prefix.
                            If add_clt単価詳細設定_row.TankaName = "設定しない" Then


                                add_clt単価詳細設定_row.Comments = "単価名が設定されていません"
                                Dim KISO_RYOKU As String = ""
                                If add_clt単価詳細設定_row.TankaKijyunTable.StartsWith("基礎") Then
                                    KISO_RYOKU = "基礎"
                                ElseIf add_clt単価詳細設定_row.TankaKijyunTable.StartsWith("損料") Then
                                    KISO_RYOKU = "損料"
                                End If


                                RaiseEvent 単価詳細設定の変更_セル単位(KISO_RYOKU, intOrder - 1, "TankaKijyunTable", add_clt単価詳細設定_row.Comments)
                            End If

                            ' Needs at least three "_" parts. Continuing the example, part 1
                            ' "201904" gives TekiyouNengetu 201904 (0 when not numeric), and part
                            ' 2 "ab13" gives Chiku "13" by dropping its first two characters; a
                            ' part 2 of two characters or fewer leaves Chiku unset.
                            Dim splited = add_clt単価詳細設定_row.TankaKijyunTable.Split("_")
                            If splited.Count > 2 Then
                                Dim myNengetu As Integer
                                If Integer.TryParse(splited(1), myNengetu) Then
                                    add_clt単価詳細設定_row.TekiyouNengetu = myNengetu
                                Else
                                    add_clt単価詳細設定_row.TekiyouNengetu = 0
                                End If
                                If splited(2).Length > 2 Then

                                    add_clt単価詳細設定_row.Chiku = splited(2).Substring(2)
                                End If

                            End If

                            ' The kind number comes from the first name entry with the same table;
                            ' failing that, ViewModel_Tanka derives it from _lstTankaSyurui, and 2
                            ' is used when that also fails.
                            Dim DataTable_名称 = (From x In _lstTankaName Where x.TankaKijyunTable = add_clt単価詳細設定_row.TankaKijyunTable).FirstOrDefault
                            If DataTable_名称 Is Nothing Then
                                Dim myViewModel = New H2Classes.ViewModel.ViewModel_Tanka
                                Dim r = New H2Classes.Model.Row_TankaSyurui
                                If myViewModel.GetRow_TankaSyurui_From_TankaTable(r, _lstTankaSyurui, add_clt単価詳細設定_row.TankaKijyunTable) Then
                                    add_clt単価詳細設定_row.TankaSyuruiNo = r.TankaSyuruiNo
                                Else
                                    add_clt単価詳細設定_row.TankaSyuruiNo = 2
                                End If
                            Else
                                add_clt単価詳細設定_row.TankaSyuruiNo = DataTable_名称.TankaSyuruiNo
                            End If

                        Case Else

                    End Select
                    clt単価詳細設定.Add(add_clt単価詳細設定_row)
                End If

            Else
                ' An empty setting adds nothing, except that intOrder -1 adds one blank
                ' placeholder row with Order 1 and TankaSyuruiNo 0; the callers in this file
                ' always pass 1 or more.
                If intOrder = -1 Then
                    Dim R = New H2Classes.Model.row_単価詳細設定
                    R.Order = 1
                    R.TankaSyuruiNo = 0
                    R.TankaKijyunTable = ""
                    R.TankaName = ""
                    R.Saiyou = ""
                    R.TekiyouNengetu = ""
                    R.Chiku = ""
                    clt単価詳細設定.Add(R)
                End If
            End If


            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, SkClasses.Common.SkLog.EventLogID.EventID.Message)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, SkClasses.Common.SkLog.EventLogID.EventID.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Retakes both snapshots by clearing each _編集前 list, writing the matching live collection to a
    ''' string with SkXmlSerializer and reading that string back into the list. It has to run after
    ''' a load, because every later "changed" message is measured against what it stores.
    ''' </summary>
    Friend Function clone_clt単価詳細設定() As Boolean

        Try
            _clt単価詳細設定_基礎_編集前.Clear()
            _clt単価詳細設定_損料_編集前.Clear()
            Dim xs As New SkClasses.Common.Xml.SkXmlSerializer("", "", "")

            Dim str As String = ""
            xs.Write(Of H2Classes.Model.row_単価詳細設定)(str, _clt単価詳細設定_基礎.ToList)
            xs.Read(Of H2Classes.Model.row_単価詳細設定)(str, _clt単価詳細設定_基礎_編集前)

            xs.Write(Of H2Classes.Model.row_単価詳細設定)(str, _clt単価詳細設定_損料.ToList)
            xs.Read(Of H2Classes.Model.row_単価詳細設定)(str, _clt単価詳細設定_損料_編集前)


        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, SkClasses.Common.SkLog.EventLogID.EventID.Message)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, SkClasses.Common.SkLog.EventLogID.EventID.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Moves a row inside the named collection, then renumbers and revalidates every row of it. If
    ''' CollectionChanged is attached, the Move notification only sets _bln手動更新 there. An SS other
    ''' than "基礎" or "損料" changes nothing and returns False.
    ''' </summary>
    Friend Function Move_clt単価詳細設定(ByVal str変更されたSS As String, oldIndex As Integer, newIndex As Integer) As Boolean

        Select Case str変更されたSS
            Case "基礎"
                _clt単価詳細設定_基礎.Move(oldIndex, newIndex)
                OrderChange_clt単価詳細設定(_clt単価詳細設定_基礎, str変更されたSS)
            Case "損料"
                _clt単価詳細設定_損料.Move(oldIndex, newIndex)
                OrderChange_clt単価詳細設定(_clt単価詳細設定_損料, str変更されたSS)
            Case Else
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Rewrites Order as 1..n in current order so it equals position + 1, then reruns both checks
    ''' on each row, which resends the cell events for every row. Example: moving the row at index 4
    ''' to index 1 gives it Order 2, and the rows formerly at indexes 1 to 3 get 3 to 5.
    ''' </summary>
    Private Function OrderChange_clt単価詳細設定(ByVal clt単価詳細設定 As System.Collections.Generic.IEnumerable(Of H2Classes.Model.row_単価詳細設定), ByVal str変更されたSS As String) As Boolean

        Dim intOrder As Integer = 1
        For Each r As H2Classes.Model.row_単価詳細設定 In clt単価詳細設定
            r.Order = intOrder
            _clt単価詳細設定_Validation_row(r, "TankaSyuruiNo", str変更されたSS)
            _clt単価詳細設定_Validation_row(r, "TankaKijyunTable", str変更されたSS)
            intOrder += 1
        Next
    End Function

    ''' <summary>
    ''' Validates both properties of every row in both collections. The non-short-circuit And keeps
    ''' running every check, and raising every event, after the first failure. The result is True
    ''' only if every check returned True, and True for two empty collections; a row whose kind or
    ''' name differs from the snapshot counts as failing, since any non-empty message does.
    ''' </summary>
    Friend Function _clt単価詳細設定_Validation_ALL() As Boolean
        Dim row As H2Classes.Model.row_単価詳細設定

        _clt単価詳細設定_Validation_ALL = True
        For Each row In _clt単価詳細設定_基礎
            _clt単価詳細設定_Validation_ALL = _clt単価詳細設定_Validation_row(row, "TankaSyuruiNo", "基礎") And _clt単価詳細設定_Validation_ALL
            _clt単価詳細設定_Validation_ALL = _clt単価詳細設定_Validation_row(row, "TankaKijyunTable", "基礎") And _clt単価詳細設定_Validation_ALL
        Next
        For Each row In _clt単価詳細設定_損料
            _clt単価詳細設定_Validation_ALL = _clt単価詳細設定_Validation_row(row, "TankaSyuruiNo", "損料") And _clt単価詳細設定_Validation_ALL
            _clt単価詳細設定_Validation_ALL = _clt単価詳細設定_Validation_row(row, "TankaKijyunTable", "損料") And _clt単価詳細設定_Validation_ALL
        Next

    End Function


    ''' <summary>
    ''' Checks a row's table against _lstTankaName and the user's permissions. On a problem it
    ''' writes the reason into Comments, empties TankaKijyunTable and returns False; these Comments
    ''' prefixes are the ones the getList methods and set未登録単価を未設定に later search for. An exception
    ''' is logged and the row then passes.
    ''' </summary>
    Private Function 権限_Validation(ByVal row As H2Classes.Model.row_単価詳細設定, ByVal 基礎or損料 As String) As Boolean
        Try
            ' A deferred query: it is re-run each time Count or First is read, against the row's
            ' TankaKijyunTable at that moment.
            Dim r単価 = (From x In _lstTankaName Where x.TankaKijyunTable = row.TankaKijyunTable Select x)
            ' For a "#" table that already carries a comment, "設定しない" entries do not count as a
            ' match.
            If row.TankaKijyunTable.Contains("#") And row.Comments <> "" Then
                r単価 = r単価.Where(Function(a) a.TankaName <> "設定しない")
            End If
            ' Entered when the table is unknown to the list or marked "_lstTankaNameに無い", is not
            ' empty, and the row is not already flagged as having no name.
            If (r単価.Count < 1 Or row.Comments = "_lstTankaNameに無い") And
                row.TankaKijyunTable <> "" And
                row.Comments <> "単価名が設定されていません" Then   '単価名が設定されていません


                Dim COUNTCOUNT As Integer
                Select Case 基礎or損料
                    Case "基礎"
                        COUNTCOUNT = 20
                    Case "損料"
                        COUNTCOUNT = 14
                    Case Else
                        Return True
                End Select
                Dim bln = False
                ' Only tables of exactly 20 (基礎) or 14 (損料) characters ending in "_標準" get a
                ' per-line permission check; any other shape counts as permitted here. The slice
                ' drops the first three characters and the trailing "_標準": for 基礎 it takes 14
                ' characters from index 3, for 損料 8, and the underscores are removed before
                ' ViewModel_Tanka is asked.
                If row.TankaKijyunTable.Length = COUNTCOUNT AndAlso row.TankaKijyunTable.EndsWith("_標準") Then
                    Dim sgyou基準 = row.TankaKijyunTable.Substring(3, COUNTCOUNT - 6)
                    sgyou基準 = sgyou基準.Replace("_", "")
                    Dim chk = New H2Classes.ViewModel.ViewModel_Tanka

                    Select Case 基礎or損料
                        Case "基礎"
                            bln = chk.get権限_基礎(sgyou基準, "", False)
                        Case "損料"
                            bln = chk.get権限_損料(sgyou基準, "", False)
                        Case Else
                            Return True

                    End Select
                Else
                    bln = True
                End If
                ' Even when permitted, the row's Saiyou must equal TableName_単価区分_文字 of some
                ' permitted entry, or the row is treated as not purchased.
                If bln AndAlso (From x In _lstTankaName Where x.TableName_単価区分_文字 = row.Saiyou And x.権限).Count < 1 Then
                    'Tanka 名称に無い場合。経済性のGロール工種など
                    bln = False
                End If
                ' The TankaName is appended so getList未購入単価 can show which entry was affected.
                If bln = False Then
                    row.Comments = ("未購入工種の単価です。 未設定で問題ありません。：" & row.TankaName)
                    row.TankaKijyunTable = ""
                    Return False
                End If
                ' Permitted but unknown: with more than one name entry of the row's kind the user
                ' is asked to choose; with one or none it is reported as not set up in the system.
                If (From x In _lstTankaName Where x.TankaSyuruiNo = row.TankaSyuruiNo).Count > 1 Then
                    row.Comments = ("任意で設定してください")
                Else
                    row.Comments = ("システム設定されていない単価：" & row.TankaName)

                End If
                row.TankaKijyunTable = ""
                Return False
            End If

            ' A known table whose first entry lacks 権限 is reported with that entry's name, and
            ' getList権限無単価 later strips the prefix to return just that name.
            If r単価.Count > 0 Then
                If Not r単価.First.権限 Then
                    row.Comments = ("権限の無い単価：" & r単価.First.TankaName)
                    row.TankaKijyunTable = ""
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, SkClasses.Common.SkLog.EventLogID.EventID.Message)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, SkClasses.Common.SkLog.EventLogID.EventID.Message)
        End Try
        ' Also reached after a logged exception, so a failing lookup lets the row pass.
        Return True
    End Function

    ''' <summary>
    ''' Per-cell notice: SS key, 0-based row index (Order - 1), column name and message; an empty
    ''' message is raised as well when a check passes.
    ''' </summary>
    Friend Event 単価詳細設定の変更_セル単位(変更されたSS As String, 変更された行 As Integer, 変更されたカラム名 As String, ByVal Message As String)
    ''' <summary>
    ''' Row notice: SS key, message ("" in every raise here) and True for an added row, False for a
    ''' removed one.
    ''' </summary>
    Friend Event 単価詳細設定の変更_行の追加(変更されたSS As String, ByVal Message As String, 追加or削除 As Boolean)

    ''' <summary>
    ''' Revalidates a row when its kind or table changes; other properties are ignored. The SS key
    ''' comes from the row's table prefix, so a row whose table was emptied, for example by
    ''' 権限_Validation, exits here and the clearing does not start another round. Comments is cleared
    ''' first because the checks read it: a stale message would be reported again or change
    ''' 権限_Validation's "#" and no-name tests.
    ''' </summary>
    Private Sub _clt単価詳細設定_ItemPropertyChanged(sender As System.Object, args As SkClasses.WPF.Collections.ItemPropertyChangedEventArgs) Handles _clt単価詳細設定_基礎.ItemPropertyChanged, _clt単価詳細設定_損料.ItemPropertyChanged
        Try

            Select Case args.PropertyName
                Case "TankaSyuruiNo", "TankaKijyunTable"
                    Dim r = DirectCast(args.Item, H2Classes.Model.row_単価詳細設定)
                    If r IsNot Nothing Then
                        Dim KISO_RYOKU As String
                        If r.TankaKijyunTable.StartsWith("基礎") Then
                            KISO_RYOKU = "基礎"
                        ElseIf r.TankaKijyunTable.StartsWith("損料") Then
                            KISO_RYOKU = "損料"
                        Else
                            Exit Sub
                        End If
                        r.Comments = ""
                        _clt単価詳細設定_Validation_row(r, args.PropertyName, KISO_RYOKU)
                    End If
            End Select
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, SkClasses.Common.SkLog.EventLogID.EventID.Message)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, SkClasses.Common.SkLog.EventLogID.EventID.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Compares one property of a row with the snapshot row of the same Order, writes the result
    ''' into Comments, raises 単価詳細設定の変更_セル単位 and returns True only when the message is empty. An
    ''' unknown SS returns True without checks; an exception is logged and the function returns
    ''' False, the Boolean default.
    ''' </summary>
    Private Function _clt単価詳細設定_Validation_row(ByVal activeRow_単価詳細設定 As H2Classes.Model.row_単価詳細設定, ByVal 変更されたプロパティ名 As String, ByVal 変更されたSS As String) As Boolean
        Try
            Dim Message As String = ""
            Dim cltOLD As IEnumerable(Of H2Classes.Model.row_単価詳細設定)
            Dim cltNEW As IEnumerable(Of H2Classes.Model.row_単価詳細設定)
            Select Case 変更されたSS
                Case "基礎"
                    cltNEW = _clt単価詳細設定_基礎
                    cltOLD = _clt単価詳細設定_基礎_編集前
                Case "損料"
                    cltNEW = _clt単価詳細設定_損料
                    cltOLD = _clt単価詳細設定_損料_編集前
                Case Else
                    Return True
            End Select
            ' Order 0 marks a row not numbered yet; it is taken as the last row, e.g. the 5th of 5
            ' rows gets Order 5.
            If activeRow_単価詳細設定.Order = 0 Then
                activeRow_単価詳細設定.Order = cltNEW.Count
            End If

            Dim row As H2Classes.Model.row_単価詳細設定 = _
                cltOLD.Where(Function(c) c.Order = activeRow_単価詳細設定.Order).FirstOrDefault

            Select Case 変更されたプロパティ名
                Case "TankaSyuruiNo"

                    ' -1 means no kind chosen, and this check comes before any snapshot
                    ' comparison.
                    If activeRow_単価詳細設定.TankaSyuruiNo = -1 Then
                        Message = "単価の種類が設定されていません"
                        activeRow_単価詳細設定.Comments = Message
                        RaiseEvent 単価詳細設定の変更_セル単位(変更されたSS, activeRow_単価詳細設定.Order - 1, 変更されたプロパティ名, Message)
                        Exit Select
                    End If

                    ' With an empty snapshot there is nothing to compare, so the existing comment
                    ' is sent again unchanged.
                    If cltOLD.Count < 1 Then
                        Message = activeRow_単価詳細設定.Comments
                        RaiseEvent 単価詳細設定の変更_セル単位(変更されたSS, activeRow_単価詳細設定.Order - 1, 変更されたプロパティ名, Message)
                        Exit Select
                    End If
                    If row IsNot Nothing Then
                        ' An unchanged kind, or no hand edit yet, leaves Message empty, so the
                        ' event clears the cell and the row passes. The event uses the snapshot
                        ' row's index, which equals the live row's since both share the Order.
                        If row.TankaSyuruiNo = activeRow_単価詳細設定.TankaSyuruiNo Or _bln手動更新 = False Then

                        Else
                            Message = "単価の種類が変更されています"

                            Dim R As H2Classes.Model.Row_TankaSyurui = _lstTankaSyurui.Where(
                                Function(c) c.TankaSyuruiNo = row.TankaSyuruiNo).FirstOrDefault
                            If R IsNot Nothing Then
                                Message &= vbCrLf & " 変更前は「" & R.TankaSyuruiName & "」です"
                            End If
                            ' Comments gets a single-line text, while the event receives the
                            ' version with the line break.
                            activeRow_単価詳細設定.Comments = Message.Replace(vbCrLf, "")
                        End If
                        RaiseEvent 単価詳細設定の変更_セル単位(変更されたSS, row.Order - 1, 変更されたプロパティ名, Message)
                    Else
                        ' No snapshot row at this Order means the row was added after the snapshot
                        ' was taken.
                        Message = "新しく追加された行です"
                        activeRow_単価詳細設定.Comments = Message
                        RaiseEvent 単価詳細設定の変更_セル単位(変更されたSS, activeRow_単価詳細設定.Order - 1, 変更されたプロパティ名, Message)
                    End If
                Case "TankaKijyunTable"
                    ' The permission check runs first and can empty the table; its failure message
                    ' is passed on as written.
                    If 権限_Validation(activeRow_単価詳細設定, 変更されたSS) Then
                        ' A "#" table keeps its comment, or gets "単価名が設定されていません" when it has none,
                        ' and counts as failing since the message is non-empty.
                        If activeRow_単価詳細設定.TankaKijyunTable.Contains("#") Then
                            If activeRow_単価詳細設定.Comments = "" Then
                                Message = "単価名が設定されていません"
                            Else
                                Message = activeRow_単価詳細設定.Comments
                            End If
                            activeRow_単価詳細設定.Comments = Message
                            RaiseEvent 単価詳細設定の変更_セル単位(変更されたSS, activeRow_単価詳細設定.Order - 1, 変更されたプロパティ名, Message)
                        Else
                            If cltOLD.Count < 1 Then
                                Message = activeRow_単価詳細設定.Comments
                                activeRow_単価詳細設定.Comments = Message
                                RaiseEvent 単価詳細設定の変更_セル単位(変更されたSS, activeRow_単価詳細設定.Order - 1, 変更されたプロパティ名, Message)

                            ElseIf row IsNot Nothing Then

                                ' Same table as the snapshot: the current comment decides the
                                ' result, so a row with an empty comment passes.
                                If row.TankaKijyunTable = activeRow_単価詳細設定.TankaKijyunTable Then
                                    Message = activeRow_単価詳細設定.Comments
                                Else

                                    Dim add_Message = "", BeforeTankaName As String = ""

                                    ' With no earlier name, or before any hand edit, the change is
                                    ' accepted without a message; otherwise the message names the
                                    ' earlier TankaName.
                                    If (String.IsNullOrEmpty(row.TankaName) Or _bln手動更新 = False) Then
                                        add_Message = "設定しない"
                                        Message = ""
                                    Else
                                        BeforeTankaName = row.TankaName
                                        add_Message = row.TankaName
                                        Message = "単価名が変更されています" & vbCrLf & " 変更前は「" & BeforeTankaName & "」です"
                                    End If

                                    activeRow_単価詳細設定.Comments = Message.Replace(vbCrLf, "")
                                End If

                                RaiseEvent 単価詳細設定の変更_セル単位(変更されたSS, row.Order - 1, 変更されたプロパティ名, Message)
                            Else
                                Message = "新しく追加された行です"
                                activeRow_単価詳細設定.Comments = Message
                                RaiseEvent 単価詳細設定の変更_セル単位(変更されたSS, activeRow_単価詳細設定.Order - 1, 変更されたプロパティ名, Message)
                            End If
                        End If

                    Else
                        Message = activeRow_単価詳細設定.Comments
                        RaiseEvent 単価詳細設定の変更_セル単位(変更されたSS, activeRow_単価詳細設定.Order - 1, 変更されたプロパティ名, Message)
                    End If
            End Select

            If Message = "" Then Return True
            Return False
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, SkClasses.Common.SkLog.EventLogID.EventID.Message)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, SkClasses.Common.SkLog.EventLogID.EventID.Message)
        End Try
    End Function
    ''' <summary>
    ''' Reacts to rows added to or removed from either live collection. It first marks the data as
    ''' hand-edited, then picks the SS key from the TableSyurui of the first row's kind (prefix T11
    ''' or T21 gives 基礎, T12 gives 損料) and switches to that live collection; an empty sender, an
    ''' unknown kind or any other prefix ends it. Move, Replace and Reset only set the flag.
    ''' </summary>
    Friend Sub _clt単価詳細設定_CollectionChanged(ByVal sender As Object, ByVal e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
        Try

            _bln手動更新 = True
            Dim items = TryCast(sender, IEnumerable(Of H2Classes.Model.row_単価詳細設定))
            If items.Count < 1 Then Exit Sub
            Dim KISO_RYOKU As String = ""
            Dim r As H2Classes.Model.Row_TankaSyurui = _lstTankaSyurui _
                .Where(Function(c) c.TankaSyuruiNo = items.First.TankaSyuruiNo) _
                .FirstOrDefault
            If r IsNot Nothing Then

                If r.TableSyurui.StartsWith("T11") Or r.TableSyurui.StartsWith("T21") Then
                    KISO_RYOKU = "基礎"
                    items = _clt単価詳細設定_基礎
                ElseIf r.TableSyurui.StartsWith("T12") Or r.TableSyurui.StartsWith("T21") Then
                    KISO_RYOKU = "損料"
                    items = _clt単価詳細設定_損料
                Else
                    Exit Sub
                End If
            Else
                Exit Sub
            End If

            Select Case e.Action

                Case Specialized.NotifyCollectionChangedAction.Add
                    ' The new row is taken to be the last one, i.e. appended at the end.
                    Dim r2 As H2Classes.Model.row_単価詳細設定 = items.Last

                    ' Item handlers are detached so that setting Order and filling the table here
                    ' do not start per-cell validation.
                    RemoveHandler _clt単価詳細設定_基礎.ItemPropertyChanged, AddressOf _clt単価詳細設定_ItemPropertyChanged
                    RemoveHandler _clt単価詳細設定_損料.ItemPropertyChanged, AddressOf _clt単価詳細設定_ItemPropertyChanged
                    ' The "設定しない" entry of the new row's kind supplies defaults; without one the
                    ' row is only numbered.
                    Dim row単価 = (From x In _lstTankaName Where x.TankaSyuruiNo = r2.TankaSyuruiNo And x.TankaName = "設定しない").FirstOrDefault


                    If row単価 IsNot Nothing Then
                        ' Queued on the current thread's dispatcher at Loaded priority, so it runs
                        ' after this handler has returned; it detaches the item handlers again
                        ' because the ones reattached below are active by then.
                        System.Windows.Threading.Dispatcher.CurrentDispatcher.BeginInvoke(New Action( _
                                    Sub()
                                        RemoveHandler _clt単価詳細設定_基礎.ItemPropertyChanged, AddressOf _clt単価詳細設定_ItemPropertyChanged
                                        RemoveHandler _clt単価詳細設定_損料.ItemPropertyChanged, AddressOf _clt単価詳細設定_ItemPropertyChanged
                                        'システム設定されていない単価は_lstTankaNameに無い単価でCommentsで返している
                                        If String.IsNullOrEmpty(r2.TankaKijyunTable) Then
                                            r2.TankaKijyunTable = row単価.TankaKijyunTable
                                            r2.TankaName = row単価.TankaName
                                        End If

                                        _clt単価詳細設定_Validation_row(r2, "TankaSyuruiNo", KISO_RYOKU)
                                        _clt単価詳細設定_Validation_row(r2, "TankaKijyunTable", KISO_RYOKU)
                                        ' items.Count is read when the queued action runs, so it
                                        ' counts any rows added in between.
                                        r2.Order = items.Count
                                        AddHandler _clt単価詳細設定_基礎.ItemPropertyChanged, AddressOf _clt単価詳細設定_ItemPropertyChanged
                                        AddHandler _clt単価詳細設定_損料.ItemPropertyChanged, AddressOf _clt単価詳細設定_ItemPropertyChanged
                                    End Sub), System.Windows.Threading.DispatcherPriority.Loaded, New Object() {})
                    End If
                    ' Numbered at once, e.g. adding a 4th row gives Order 4, so the row is
                    ' numbered before the queued action runs.
                    r2.Order = items.Count
                    AddHandler _clt単価詳細設定_基礎.ItemPropertyChanged, AddressOf _clt単価詳細設定_ItemPropertyChanged
                    AddHandler _clt単価詳細設定_損料.ItemPropertyChanged, AddressOf _clt単価詳細設定_ItemPropertyChanged
                    RaiseEvent 単価詳細設定の変更_行の追加(KISO_RYOKU, "", True)

                Case Specialized.NotifyCollectionChangedAction.Remove
                    ' Renumbers the remaining rows so Order again equals position + 1, and
                    ' revalidates them.
                    OrderChange_clt単価詳細設定(items, KISO_RYOKU)
                    RaiseEvent 単価詳細設定の変更_行の追加(KISO_RYOKU, "", False)
                Case Else
            End Select

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, SkClasses.Common.SkLog.EventLogID.EventID.Message)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, SkClasses.Common.SkLog.EventLogID.EventID.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Applies rule-based settings through a separate H2Classes.ViewModel instance that shares this
    ''' object's 基礎 collection and selected単価適用日; the caller's ByRef collections are passed straight
    ''' through. All four handlers are detached during the call, so its edits are neither
    ''' revalidated row by row nor counted as hand edits, and they are reattached afterwards on both
    ''' paths. The helper's own result is ignored: True unless an exception was thrown here.
    ''' </summary>
    Public Function ルールによる単価詳細設定の更新(blnUpdate As Boolean,
                                             ByRef clt単価詳細設定_基礎 As System.Collections.ObjectModel.ObservableCollection(Of H2Classes.Model.row_単価詳細設定),
                                             ByRef clt単価詳細設定_損料 As System.Collections.ObjectModel.ObservableCollection(Of H2Classes.Model.row_単価詳細設定),
                                             ByVal selected単価適用日 As Integer,
                                             ByVal selected単価適用日_名称 As String,
                                             ByVal Selected_歩掛年月日 As H2Classes.Model.Row_歩掛年月日,
                                             ByVal コンボで選択された単価地区ID As String, ByVal 発注者マスターの基準優先順 As Integer) As Boolean

        Try

            RemoveHandler _clt単価詳細設定_基礎.ItemPropertyChanged, AddressOf _clt単価詳細設定_ItemPropertyChanged
            RemoveHandler _clt単価詳細設定_損料.ItemPropertyChanged, AddressOf _clt単価詳細設定_ItemPropertyChanged
            RemoveHandler _clt単価詳細設定_基礎.CollectionChanged, AddressOf _clt単価詳細設定_CollectionChanged
            RemoveHandler _clt単価詳細設定_損料.CollectionChanged, AddressOf _clt単価詳細設定_CollectionChanged
            Dim tempvm As New H2Classes.ViewModel.Kihon_ViewModel_単価詳細設定
            tempvm._clt単価詳細設定_基礎 = Me._clt単価詳細設定_基礎
            tempvm.selected単価適用日 = Me.selected単価適用日

            tempvm.ルールによる単価詳細設定の更新(blnUpdate,
                                             clt単価詳細設定_基礎,
                                                   clt単価詳細設定_損料,
                                                   selected単価適用日,
                                                   selected単価適用日_名称,
                                                   Selected_歩掛年月日,
                                                   コンボで選択された単価地区ID, 発注者マスターの基準優先順)
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, SkClasses.Common.SkLog.EventLogID.EventID.Message)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, SkClasses.Common.SkLog.EventLogID.EventID.Message)
            AddHandler _clt単価詳細設定_基礎.ItemPropertyChanged, AddressOf _clt単価詳細設定_ItemPropertyChanged
            AddHandler _clt単価詳細設定_損料.ItemPropertyChanged, AddressOf _clt単価詳細設定_ItemPropertyChanged
            AddHandler _clt単価詳細設定_基礎.CollectionChanged, AddressOf _clt単価詳細設定_CollectionChanged
            AddHandler _clt単価詳細設定_損料.CollectionChanged, AddressOf _clt単価詳細設定_CollectionChanged
            Return False
        End Try
        AddHandler _clt単価詳細設定_基礎.ItemPropertyChanged, AddressOf _clt単価詳細設定_ItemPropertyChanged
        AddHandler _clt単価詳細設定_損料.ItemPropertyChanged, AddressOf _clt単価詳細設定_ItemPropertyChanged
        AddHandler _clt単価詳細設定_基礎.CollectionChanged, AddressOf _clt単価詳細設定_CollectionChanged
        AddHandler _clt単価詳細設定_損料.CollectionChanged, AddressOf _clt単価詳細設定_CollectionChanged
        Return True
    End Function

    ''' <summary>
    ''' Collects Comments of rows flagged as not set up in the system or marked "_lstTankaNameに無い",
    ''' 基礎 rows first and then 損料 rows, each in collection order; the texts are returned whole.
    ''' </summary>
    Friend Function getListシステム設定されていない単価() As List(Of String)
        Dim result As New List(Of String)
        Dim clt単価詳細設定_基礎 = (From c In Me._clt単価詳細設定_基礎 Where (c.Comments IsNot Nothing AndAlso (c.Comments.StartsWith("システム設定されていない単価") Or c.Comments = "_lstTankaNameに無い"))).ToList
        Dim clt単価詳細設定_損料 = (From c In Me._clt単価詳細設定_損料 Where (c.Comments IsNot Nothing AndAlso (c.Comments.StartsWith("システム設定されていない単価") Or c.Comments = "_lstTankaNameに無い"))).ToList
        For Each R In clt単価詳細設定_基礎
            result.Add(R.Comments)
        Next
        For Each R In clt単価詳細設定_損料
            result.Add(R.Comments)
        Next

        Return result
    End Function
    ''' <summary>
    ''' Same scan for rows without permission; the "権限の無い単価：" prefix is removed, leaving the name
    ''' written by 権限_Validation.
    ''' </summary>
    Friend Function getList権限無単価() As List(Of String)
        Dim result As New List(Of String)
        Dim clt単価詳細設定_基礎 = (From c In Me._clt単価詳細設定_基礎 Where (c.Comments IsNot Nothing AndAlso (c.Comments.StartsWith("権限の無い単価")))).ToList
        Dim clt単価詳細設定_損料 = (From c In Me._clt単価詳細設定_損料 Where (c.Comments IsNot Nothing AndAlso (c.Comments.StartsWith("権限の無い単価")))).ToList
        For Each R In clt単価詳細設定_基礎
            result.Add(R.Comments.Replace("権限の無い単価：", ""))
        Next
        For Each R In clt単価詳細設定_損料
            result.Add(R.Comments.Replace("権限の無い単価：", ""))
        Next

        Return result
    End Function
    ''' <summary>
    ''' Same scan for not-purchased rows, returning each whole comment.
    ''' </summary>
    Friend Function getList未購入単価() As List(Of String)
        Dim result As New List(Of String)
        Dim clt単価詳細設定_基礎 = (From c In Me._clt単価詳細設定_基礎 Where (c.Comments IsNot Nothing AndAlso (c.Comments.StartsWith("未購入工種の単価です")))).ToList
        Dim clt単価詳細設定_損料 = (From c In Me._clt単価詳細設定_損料 Where (c.Comments IsNot Nothing AndAlso (c.Comments.StartsWith("未購入工種の単価です")))).ToList
        For Each R In clt単価詳細設定_基礎
            result.Add(R.Comments)
        Next
        For Each R In clt単価詳細設定_損料
            result.Add(R.Comments)
        Next

        Return result
    End Function


    ''' <summary>
    ''' Points every row flagged by one of the three prefixes at its kind's "設定しない" entry; rows
    ''' whose kind has no such entry keep their table. If a row reports the new table, the item
    ''' handler clears and rewrites its Comments, so both lists are built with ToList first and that
    ''' does not alter what is being walked. Returns False only on an exception.
    ''' </summary>
    Friend Function set未登録単価を未設定に() As Boolean
        Try
            Dim clt単価詳細設定_基礎 = (From c In Me._clt単価詳細設定_基礎 Where
                               (c.Comments IsNot Nothing AndAlso (c.Comments.StartsWith("システム設定されていない単価") Or
                                                                  c.Comments.StartsWith("権限の無い単価") Or
                                                                  c.Comments.StartsWith("未購入工種の単価です")))).ToList
            Dim clt単価詳細設定_損料 = (From c In Me._clt単価詳細設定_損料 Where
                               (c.Comments IsNot Nothing AndAlso (c.Comments.StartsWith("システム設定されていない単価") Or
                                                                  c.Comments.StartsWith("権限の無い単価") Or
                                                                  c.Comments.StartsWith("未購入工種の単価です")))).ToList
            For Each r In clt単価詳細設定_基礎
                Dim intTankaKijunType = r.TankaSyuruiNo
                Dim row単価 = (From x In _lstTankaName Where (x.TankaSyuruiNo = intTankaKijunType And x.TankaName = "設定しない")).FirstOrDefault
                If row単価 IsNot Nothing Then
                    r.TankaKijyunTable = row単価.TankaKijyunTable
                End If

            Next
            For Each r In clt単価詳細設定_損料
                Dim intTankaKijunType = r.TankaSyuruiNo
                Dim row単価 = (From x In _lstTankaName Where (x.TankaSyuruiNo = intTankaKijunType And x.TankaName = "設定しない")).FirstOrDefault
                If row単価 IsNot Nothing Then
                    r.TankaKijyunTable = row単価.TankaKijyunTable
                End If
            Next
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, SkClasses.Common.SkLog.EventLogID.EventID.Message)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, SkClasses.Common.SkLog.EventLogID.EventID.Message)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Writes a comparison report between the current 基礎 rows and the stored unit-price patterns
    ''' (T231 rows, named through T230) and appends it in UTF-8 to "GY単価詳細設定チェック.txt", a relative
    ''' path resolved against the current directory. T230 and T231 are filled from the user database
    ''' only when empty. Returns False without writing when no 単価適用日 or 単価地区 is selected, or on an
    ''' exception, and True otherwise; bln単価パターン有り only changes the "採用" line.
    ''' </summary>
    Public Function 単価パターンとの一致チェック(ByVal _Kihon_ViewModel As Kihon_ViewModel, ByVal bln単価パターン有り As Boolean) As Boolean
        Try


            Dim dataset_user As H2Classes.Model.DataSet_User = System.Windows.Application.Current.Properties("dataset_user")
            Dim variable As H2Classes.Model.Global_Variable = TryCast(System.Windows.Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)

            Dim myTaisyouDB As New H2Classes.Model.DataManager_User(variable.CS_User)
            If dataset_user.T230.Count < 1 Then
                myTaisyouDB.T230_Fill(dataset_user)
            End If
            If dataset_user.T231.Count < 1 Then
                myTaisyouDB.T231_Fill(dataset_user)
            End If


            If _Kihon_ViewModel.Selected_単価適用日 = 0 Or
        String.IsNullOrWhiteSpace(_Kihon_ViewModel.Selected_単価地区.Name) Or
        String.IsNullOrWhiteSpace(_Kihon_ViewModel.Selected_単価地区.ID) Then
                Return False
            End If
            Dim str As String = vbCrLf & "------------------------------------------------------" & vbCrLf
            str &= "採用："
            If bln単価パターン有り Then
                str &= "単価パターン"
            Else
                str &= "GYルール"
            End If
            str &= vbCrLf & "GY上の選択:" & _Kihon_ViewModel.Selected_発注者マスター.Name & vbTab &
                _Kihon_ViewModel.Selected_単価適用日 & vbTab &
                _Kihon_ViewModel.Selected_単価地区.Name & vbTab &
                _Kihon_ViewModel.Selected_単価地区.ID
            str &= vbCrLf & vbCrLf
            Dim int一致件数 As Integer = 0
            Dim str単価パターン As String = ""
            Dim str旧ルール内 As String = ""
            Dim toroku As Integer
            Dim int一致数 As Integer = 0
            ' For each pattern row the inner loop tries the master's priority position first and
            ' then each lower one (toroku 0, -1, -2, ...), leaving at the first accepted match; a
            ' 基準優先順 of 0 or less skips the row entirely.
            For Each r In dataset_user.T231
                Dim work_基準優先順 As Integer = _Kihon_ViewModel.Selected_発注者マスター.基準優先順
                toroku = 0
                Do While work_基準優先順 > 0
                    work_基準優先順 = _Kihon_ViewModel.Selected_発注者マスター.基準優先順 + toroku
                    ' Only positions 1 to 17 are read at this step.
                    Select Case _Kihon_ViewModel.Selected_発注者マスター.基準優先順 + toroku
                        Case 1
                            str単価パターン = r.M100_基礎単価01位
                        Case 2
                            str単価パターン = r.M101_基礎単価02位
                        Case 3
                            str単価パターン = r.M102_基礎単価03位
                        Case 4
                            str単価パターン = r.M103_基礎単価04位
                        Case 5
                            str単価パターン = r.M104_基礎単価05位
                        Case 6
                            str単価パターン = r.M105_基礎単価06位
                        Case 7
                            str単価パターン = r.M106_基礎単価07位
                        Case 8
                            str単価パターン = r.M107_基礎単価08位
                        Case 9
                            str単価パターン = r.M108_基礎単価09位
                        Case 10
                            str単価パターン = r.M109_基礎単価10位
                        Case 11
                            str単価パターン = r.M110_基礎単価11位
                        Case 12
                            str単価パターン = r.M111_基礎単価12位
                        Case 13
                            str単価パターン = r.M112_基礎単価13位
                        Case 14
                            str単価パターン = r.M113_基礎単価14位
                        Case 15
                            str単価パターン = r.M114_基礎単価15位
                        Case 16
                            str単価パターン = r.M115_基礎単価16位
                        Case 17
                            str単価パターン = r.M116_基礎単価17位
                    End Select

                    ' The current table always comes from position 基準優先順, whatever toroku is.
                    str旧ルール内 = _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_基礎(_Kihon_ViewModel.Selected_発注者マスター.基準優先順 - 1).TankaKijyunTable

                    Dim bln即ヒット As Boolean
                    Dim str_単価地区 As String = ""
                    Dim str_基準 As String = ""
                    ' A pattern longer than 17 characters is split by fixed slices: 6 characters
                    ' from index 3 as 基準 and 5 from index 12 as 地区; for an 18-character value
                    ' these are indexes 3–8 and 12–16.
                    If str単価パターン.Length > 17 Then
                        str_基準 = str単価パターン.Substring(3, 6)
                        str_単価地区 = str単価パターン.Substring(12, 5)
                        bln即ヒット = True
                    Else
                        bln即ヒット = False
                    End If

                    ' A match needs equal 基準 slices and a 地区 slice equal to the selected 単価地区 ID.
                    If bln即ヒット AndAlso
                        str旧ルール内.Length > 3 AndAlso
                        str_基準 = str旧ルール内.Substring(3, 6) And
                        str_単価地区 = _Kihon_ViewModel.Selected_単価地区.ID Then
                        str &= "単価パターンID：" & r.L000_設計書No & vbCrLf
                        ' The pattern counts only if T230 holds its 設計書No with "代理店=data" in
                        ' M900_M_予備2; otherwise the loop ends without counting, though the ID line
                        ' is already in the report.
                        Dim row_T230 = (From x In dataset_user.T230
                                        Where Not x.IsM900_M_予備2Null() AndAlso
                                    x.M900_M_予備2.Contains("代理店=data") AndAlso
                                    x.L000_設計書No = r.L000_設計書No).FirstOrDefault
                        If row_T230 Is Nothing Then
                            Exit Do
                        End If
                        int一致件数 += 1
                        str &= "単価パターン名：" & row_T230.A008_初期値名称 & vbCrLf
                        str &= "単価パターンの基準:" & str単価パターン & vbCrLf
                        Dim work_str As String = ""
                        For Each r詳細設定 In _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_基礎
                            Dim work_Order As Integer
                            ' When a lower position matched, rows from 基準優先順 - 1 onward are
                            ' compared with the column shifted by toroku; e.g. 基準優先順 3 and toroku
                            ' -1 compare the row with Order 5 against position 4.
                            If toroku <> 0 And r詳細設定.Order >= _Kihon_ViewModel.Selected_発注者マスター.基準優先順 - 1 Then
                                work_Order = r詳細設定.Order + toroku
                            Else
                                work_Order = r詳細設定.Order
                            End If
                            Select Case work_Order
                                Case 1
                                    work_str = r.M100_基礎単価01位
                                Case 2
                                    work_str = r.M101_基礎単価02位
                                Case 3
                                    work_str = r.M102_基礎単価03位
                                Case 4
                                    work_str = r.M103_基礎単価04位
                                Case 5
                                    work_str = r.M104_基礎単価05位
                                Case 6
                                    work_str = r.M105_基礎単価06位
                                Case 7
                                    work_str = r.M106_基礎単価07位
                                Case 8
                                    work_str = r.M107_基礎単価08位
                                Case 9
                                    work_str = r.M108_基礎単価09位
                                Case 10
                                    work_str = r.M109_基礎単価10位
                                Case 11
                                    work_str = r.M110_基礎単価11位
                                Case 12
                                    work_str = r.M111_基礎単価12位
                                Case 13
                                    work_str = r.M112_基礎単価13位
                                Case 14
                                    work_str = r.M113_基礎単価14位
                                Case 15
                                    work_str = r.M114_基礎単価15位
                                Case 16
                                    work_str = r.M115_基礎単価16位
                                Case 17
                                    work_str = r.M116_基礎単価17位
                                Case 18
                                    work_str = r.M117_基礎単価18位
                                Case 19
                                    work_str = r.M118_基礎単価19位
                                Case 20
                                    work_str = r.M119_基礎単価20位
                            End Select
                            Dim str_一致 As String
                            ' ○ when the pattern column starts with the current table; int一致数
                            ' counts the rows marked ×.
                            If work_str.StartsWith(r詳細設定.TankaKijyunTable) Then
                                str_一致 = "○"
                            Else
                                str_一致 = "×"
                                int一致数 += 1
                            End If
                            str &= (r詳細設定.Order.ToString.PadRight(2) & vbTab & r詳細設定.TankaKijyunTable & vbTab & work_str) & vbTab & str_一致 & vbCrLf
                        Next

                        str &= "GY歩掛年月日:" & _Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日.ToString & vbCrLf
                        Dim str旧ルールの歩掛年月日 As String = ""
                        If r.IsD000_対象年月日Null Then
                            str旧ルールの歩掛年月日 = ""
                        Else
                            str旧ルールの歩掛年月日 = r.D000_対象年月日.ToString
                        End If
                        str &= "旧単価パターン歩掛年月日:" & str旧ルールの歩掛年月日 & vbCrLf
                        ' The dates are compared by their ToString text, and a null 対象年月日 compares
                        ' as "".
                        If _Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日.ToString = str旧ルールの歩掛年月日 Then
                            str &= "　歩掛年月日一致 ○" & vbCrLf
                        Else
                            str &= "　歩掛年月日一致 ×" & vbCrLf
                        End If

                        str &= "一致件数:" & int一致件数 & vbCrLf
                        Exit Do
                    End If
                    toroku -= 1
                Loop
            Next
            str &= "一致件数合計:" & int一致件数 & vbCrLf

            ' AppendAllText creates the file when absent and otherwise adds to its end.
            System.IO.File.AppendAllText("GY単価詳細設定チェック.txt", str, System.Text.Encoding.UTF8)
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, SkClasses.Common.SkLog.EventLogID.EventID.Message)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, SkClasses.Common.SkLog.EventLogID.EventID.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' True when a permitted name entry has TableName_地区コード equal to the argument; a list that is
    ''' Nothing or empty, and any exception, give False.
    ''' </summary>
    Public Function HasTankaName地区コード(ByVal str地区コード As String) As Boolean
        Try
            If _lstTankaName Is Nothing Then Return False
            If _lstTankaName.Count = 0 Then Return False
            If (From x In _lstTankaName Where x.TableName_地区コード = str地区コード AndAlso
                x.権限).Count > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
