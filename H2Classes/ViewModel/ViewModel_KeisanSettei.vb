Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports H2Classes.Model
Imports SkClasses.Common.SkStringMath

Namespace H2Classes.ViewModel

    ''' <summary>
    ''' The calculation-settings masters (計算設定マスタ) for the master maintenance window: the
    ''' standard ones (T130/T131 of the standard database, HyoujyunUser "0") and the user ones
    ''' (T230/T231, "Z"). GetMaster reads them, SetCollection puts them on screen; new rows (copies of
    ''' a master, optionally linked to it), renames and removals are written to the DataSets by
    ''' ApplyChanges and to the databases by UpdateDatabase.
    ''' A master's ID is its T130/T230 A008_初期値名称; it is shown (Name) under its display name when
    ''' it has one. The display name and the link source (リンク元計算設定名) are parameters of its
    ''' M900_M_予備2 text; its keyword is A043_A_予備10 of its estimate row (T131/T231, 積算No 0).
    ''' User masters are the ones the user may edit (CanUserEditable).
    ''' </summary>
    Public Class ViewModel_KeisanSettei

        Public Const Key表示名称 As String = "計算設定表示名称"
        Public Const Keyリンク元 As String = "リンク元計算設定名"
        Public Const HyoujyunUser_標準 As String = "0"
        Public Const HyoujyunUser_ユーザー As String = "Z"

        Public Property _dsHyoujyun As DataSet_Hyoujyun
        Public Property _dsUser As DataSet_User
        Public Property _dmHyoujyun As DataManager_Hyoujyun
        Public Property _dmUser As DataManager_User

        Private ReadOnly _Collection計算設定マスタ As New ObservableCollection(Of Row_KeisanSetteiMaster)
        ''' <summary>State of each master as read (name, link, keyword), to find what changed.</summary>
        Private ReadOnly _original As New Dictionary(Of Row_KeisanSetteiMaster, String())

        ''' <summary>Raised after the collection of masters has changed (a row added or removed).</summary>
        Public Event Collection計算設定マスタChangedEnd As NotifyCollectionChangedEventHandler

        ''' <summary>Uses the application's DataSets ("dataset_hyoujyun", "dataset_user") and connection strings.</summary>
        Public Sub New()
            Me.New(TryCast(AppProperty("dataset_hyoujyun"), DataSet_Hyoujyun), TryCast(AppProperty("dataset_user"), DataSet_User),
                   New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun), New DataManager_User(Global_Variable.CS_User))
        End Sub

        Public Sub New(ByVal dsHyoujyun As DataSet_Hyoujyun, ByVal dsUser As DataSet_User, ByVal dmHyoujyun As DataManager_Hyoujyun, ByVal dmUser As DataManager_User)
            _dsHyoujyun = If(dsHyoujyun, New DataSet_Hyoujyun)
            _dsUser = If(dsUser, New DataSet_User)
            _dmHyoujyun = dmHyoujyun
            _dmUser = dmUser
            AddHandler _Collection計算設定マスタ.CollectionChanged, AddressOf Collection計算設定マスタ_CollectionChanged
        End Sub

        ''' <summary>
        ''' A row not read from the databases (pasted, or inserted by the row menu) is a new master: in mode 1 it stays a
        ''' user master only when it is one already, else it is a standard one; in every other mode it is a user master.
        ''' </summary>
        Private Sub Collection計算設定マスタ_CollectionChanged(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
            If e.NewItems IsNot Nothing Then
                For Each m In e.NewItems.OfType(Of Row_KeisanSetteiMaster)()
                    If Not _original.ContainsKey(m) Then
                        m.IsNewKeisanSetteiMaster = True
                        If m.HyoujyunUser <> HyoujyunUser_ユーザー Then m.HyoujyunUser = If(Global_Variable.Program_Mode = 1, HyoujyunUser_標準, HyoujyunUser_ユーザー)
                    End If
                    m.CanUserEditable = (m.HyoujyunUser = HyoujyunUser_ユーザー)
                Next
            End If
            RaiseEvent Collection計算設定マスタChangedEnd(Me, e)
        End Sub

        Private Shared Function AppProperty(ByVal key As String) As Object
            If System.Windows.Application.Current Is Nothing Then Return Nothing
            Return System.Windows.Application.Current.Properties(key)
        End Function

        Public ReadOnly Property Collection計算設定マスタ As ObservableCollection(Of Row_KeisanSetteiMaster)
            Get
                Return _Collection計算設定マスタ
            End Get
        End Property

#Region "Read"
        ''' <summary>
        ''' Every standard then every user master, each in design-number order. A master's estimate rows
        ''' (T131/T231) are loaded with it, so that a copy or a removal takes them along.
        ''' </summary>
        Public Function GetMaster() As List(Of Row_KeisanSetteiMaster)
            Dim lst As New List(Of Row_KeisanSetteiMaster)
            Dim lstT130 As New List(Of DataSet_Hyoujyun.T130Row)
            If _dmHyoujyun.GetList_T130_AND_OVER_L000_UNDER_L000(_dsHyoujyun, lstT130, 0, 99999) Then
                For Each r In lstT130.OrderBy(Function(a) a.L000_設計書No)
                    Dim lstT131 As List(Of DataSet_Hyoujyun.T131Row) = Nothing
                    _dmHyoujyun.GetList_T131_L000(_dsHyoujyun, lstT131, r.L000_設計書No)
                    lst.Add(ToMaster(r, 積算No0(lstT131), HyoujyunUser_標準, "標準 : "))
                Next
            End If
            Dim lstT230 As New List(Of DataSet_User.T230Row)
            If _dmUser.GetList_T230_AND_OVER_L000_UNDER_L000(_dsUser, lstT230, 0, 99999) Then
                For Each r In lstT230.OrderBy(Function(a) a.L000_設計書No)
                    Dim lstT231 As List(Of DataSet_User.T231Row) = Nothing
                    _dmUser.GetList_T231_L000(_dsUser, lstT231, r.L000_設計書No)
                    lst.Add(ToMaster(r, 積算No0(lstT231), HyoujyunUser_ユーザー, "ユーザー : "))
                Next
            End If
            Return lst
        End Function

        ''' <summary>The estimate row of 積算No 0 among a master's rows, or Nothing.</summary>
        Private Shared Function 積算No0(ByVal rows As IEnumerable(Of DataRow)) As DataRow
            If rows Is Nothing Then Return Nothing
            Return rows.FirstOrDefault(Function(x) Not x.IsNull("L001_積算No") AndAlso CInt(x("L001_積算No")) = 0)
        End Function

        Private Function ToMaster(ByVal r As DataRow, ByVal sekisan As DataRow, ByVal hyoujyunUser As String, ByVal defaultNamePrefix As String) As Row_KeisanSetteiMaster
            Dim sk As New SkStringData
            Dim m As New Row_KeisanSetteiMaster
            m.Kubun = " "
            m.Type = " "
            m.HyoujyunUser = hyoujyunUser
            m.元HyoujyunUser = hyoujyunUser
            m.L000_設計書No = CInt(r("L000_設計書No"))
            m.元L000_設計書No = m.L000_設計書No
            m.ID = If(r.IsNull("A008_初期値名称"), defaultNamePrefix & m.L000_設計書No.ToString(), CStr(r("A008_初期値名称")))
            m.名称 = m.ID
            Dim m900 As String = If(r.IsNull("M900_M_予備2"), "", CStr(r("M900_M_予備2")))
            m.表示名称 = If(m900.Contains(Key表示名称 & "="), sk.PrmGet(m900, Key表示名称), "")
            m.Name = If(m.Has表示名称, m.表示名称, m.ID)
            m.リンク元計算設定名 = If(m900.Contains(Keyリンク元 & "="), sk.PrmGet(m900, Keyリンク元), "")
            If Not r.IsNull("D016_更新日") Then m.更新日 = CDate(r("D016_更新日"))
            If sekisan IsNot Nothing AndAlso Not sekisan.IsNull("A043_A_予備10") Then m.KeyWord = CStr(sekisan("A043_A_予備10"))
            Dim t030 As New Row_T030_設計書
            t030.設計書No = m.L000_設計書No
            t030.T030_A008_初期値名称 = m.ID
            If Not r.IsNull("L001_初期値設定_元設計書No") Then t030.T030_L001_初期値設定_元設計書No = CInt(r("L001_初期値設定_元設計書No"))
            m.Row_T030_設計書 = t030
            Return m
        End Function

        ''' <summary>Puts the masters on screen and remembers them as read.</summary>
        Public Sub SetCollection(ByVal lst As IEnumerable(Of Row_KeisanSetteiMaster))
            _Collection計算設定マスタ.Clear()
            _original.Clear()
            For Each m In lst
                _original(m) = Snapshot(m)
                _Collection計算設定マスタ.Add(m)
            Next
        End Sub

        Private Shared Function Snapshot(ByVal m As Row_KeisanSetteiMaster) As String()
            Return {m.Name, If(m.リンク元計算設定名, ""), If(m.KeyWord, "")}
        End Function
#End Region

        ''' <summary>
        ''' Reads the master's estimate settings (its T131/T231 row) into Row_T031_設計書_積算 once and keeps
        ''' them on the master. False when the master has no title row to read from.
        ''' </summary>
        Public Function getKeisanSetteiSyosai(ByVal rowKeisanSetteiMaster As Row_KeisanSetteiMaster) As Boolean
            If rowKeisanSetteiMaster.Row_T031_設計書_積算 IsNot Nothing Then Return True
            If rowKeisanSetteiMaster.Row_T030_設計書 Is Nothing Then Return False
            Dim row As Row_T031_設計書_積算 = Nothing
            Dim vm As New ViewModel_T031_設計書_積算_Master_標準(rowKeisanSetteiMaster.L000_設計書No) With {._dsHyoujyun = _dsHyoujyun, ._dsUser = _dsUser}
            If Not vm.SetT031_設計書_積算From計算設定マスタ(rowKeisanSetteiMaster, row) Then Return False
            rowKeisanSetteiMaster.Row_T031_設計書_積算 = row
            Return True
        End Function

#Region "Changes"
        ''' <summary>True when a master was added, removed, renamed, relinked or given another keyword.</summary>
        Public Function DataSetChangeState() As Boolean
            If _Collection計算設定マスタ.Any(Function(m) m.IsNewKeisanSetteiMaster OrElse Not _original.ContainsKey(m)) Then Return True
            If _original.Keys.Any(Function(m) Not _Collection計算設定マスタ.Contains(m)) Then Return True
            Return _original.Any(Function(kv) Not kv.Value.SequenceEqual(Snapshot(kv.Key)))
        End Function

        ''' <summary>Back to the masters as read: new rows go, removed rows come back, edits are undone.</summary>
        Public Sub RejectChanges()
            Dim keep As New List(Of Row_KeisanSetteiMaster)
            For Each kv In _original
                kv.Key.Name = kv.Value(0)
                kv.Key.リンク元計算設定名 = kv.Value(1)
                kv.Key.KeyWord = kv.Value(2)
                keep.Add(kv.Key)
            Next
            SetCollection(keep.OrderBy(Function(m) If(m.HyoujyunUser = HyoujyunUser_標準, 0, 1)).ThenBy(Function(m) m.L000_設計書No).ToList())
        End Sub

        ''' <summary>
        ''' Names a master can be linked to: masters that are not links themselves (a link always
        ''' points at a root), other than the master itself. The empty name (no link) comes first.
        ''' </summary>
        Public Function Getリンク計算設定名称リスト(ByVal mymast As Row_KeisanSetteiMaster) As List(Of String)
            Dim lst As New List(Of String) From {""}
            For Each m In _Collection計算設定マスタ
                If m Is mymast OrElse String.IsNullOrWhiteSpace(m.Name) Then Continue For
                If Not String.IsNullOrWhiteSpace(m.リンク元計算設定名) Then Continue For
                If Not lst.Contains(m.Name) Then lst.Add(m.Name)
            Next
            Return lst
        End Function

        ''' <summary>
        ''' What is wrong with the masters on screen, or "" when nothing: an empty or repeated name,
        ''' a link to a master that does not exist, to itself or to another link.
        ''' </summary>
        Public Function Check計算設定マスタ() As String
            Dim names As New HashSet(Of String)
            For Each m In _Collection計算設定マスタ
                If String.IsNullOrWhiteSpace(m.Name) Then Return "計算設定名が入力されていません。"
                If Not names.Add(m.Name) Then Return "計算設定名「" & m.Name & "」が重複しています。"
            Next
            For Each m In _Collection計算設定マスタ
                If String.IsNullOrWhiteSpace(m.リンク元計算設定名) Then Continue For
                Dim src = _Collection計算設定マスタ.FirstOrDefault(Function(k) k.Name = m.リンク元計算設定名)
                If src Is Nothing Then Return "「" & m.Name & "」のリンク元計算設定「" & m.リンク元計算設定名 & "」がありません。"
                If src Is m Then Return "「" & m.Name & "」は自分自身にリンクできません。"
                If Not String.IsNullOrWhiteSpace(src.リンク元計算設定名) Then Return "「" & m.Name & "」のリンク元「" & src.Name & "」はリンクです。"
            Next
            Return ""
        End Function

        ''' <summary>
        ''' Writes the changes into the DataSets: removed masters lose their T130/T131 (T230/T231) rows,
        ''' new masters get a copy of their source's rows under the next free design number, and the
        ''' name, link and keyword of the others are updated. False when Check計算設定マスタ finds a fault.
        ''' </summary>
        Public Function ApplyChanges() As Boolean
            If Check計算設定マスタ() <> "" Then Return False
            For Each m In _Collection計算設定マスタ
                If m.IsNewKeisanSetteiMaster OrElse Not _original.ContainsKey(m) Then
                    AddMaster(m)
                Else
                    Dim title As DataRow = TitleRows(m.HyoujyunUser).FirstOrDefault(Function(x) CInt(x("L000_設計書No")) = m.L000_設計書No)
                    If title Is Nothing Then Return False
                    If Not _original(m).SequenceEqual(Snapshot(m)) Then
                        WriteTitle(title, m, False)
                        WriteKeyWord(m)
                    End If
                End If
                _original(m) = Snapshot(m)
            Next
            ' Removed masters go after the new ones are made, so a row cut and pasted again is copied from them.
            For Each m In _original.Keys.Where(Function(k) Not _Collection計算設定マスタ.Contains(k)).ToList()
                For Each r In TitleRows(m.HyoujyunUser).Where(Function(x) CInt(x("L000_設計書No")) = m.L000_設計書No).ToList()
                    r.Delete()
                Next
                For Each r In SekisanRows(m.HyoujyunUser).Where(Function(x) CInt(x("L000_設計書No")) = m.L000_設計書No).ToList()
                    r.Delete()
                Next
                _original.Remove(m)
            Next
            Return True
        End Function

        ''' <summary>ApplyChanges, then the changed tables to the databases.</summary>
        Public Function UpdateDatabase() As Boolean
            Try
                If Not ApplyChanges() Then Return False
                Return _dmHyoujyun.T130_Update(_dsHyoujyun) AndAlso _dmHyoujyun.T131_Update(_dsHyoujyun) AndAlso
                       _dmUser.T230_Update(_dsUser) AndAlso _dmUser.T231_Update(_dsUser)
            Catch ex As Exception
                Trace.WriteLine(ex.ToString())
                Return False
            End Try
        End Function

        Private Function TitleTable(ByVal hyoujyunUser As String) As DataTable
            Return If(hyoujyunUser = HyoujyunUser_標準, CType(_dsHyoujyun.T130, DataTable), _dsUser.T230)
        End Function

        Private Function SekisanTable(ByVal hyoujyunUser As String) As DataTable
            Return If(hyoujyunUser = HyoujyunUser_標準, CType(_dsHyoujyun.T131, DataTable), _dsUser.T231)
        End Function

        Private Function TitleRows(ByVal hyoujyunUser As String) As IEnumerable(Of DataRow)
            Return TitleTable(hyoujyunUser).Rows.Cast(Of DataRow)().Where(Function(r) r.RowState <> DataRowState.Deleted AndAlso Not r.IsNull("L000_設計書No"))
        End Function

        Private Function SekisanRows(ByVal hyoujyunUser As String) As IEnumerable(Of DataRow)
            Return SekisanTable(hyoujyunUser).Rows.Cast(Of DataRow)().Where(Function(r) r.RowState <> DataRowState.Deleted AndAlso Not r.IsNull("L000_設計書No"))
        End Function

        ''' <summary>The next free design number of the standard or user masters.</summary>
        Public Function Get新規設計書No(ByVal hyoujyunUser As String) As Integer
            Dim used = TitleRows(hyoujyunUser).Select(Function(r) CInt(r("L000_設計書No"))).
                       Concat(_Collection計算設定マスタ.Where(Function(m) m.HyoujyunUser = hyoujyunUser AndAlso Not m.IsNewKeisanSetteiMaster).Select(Function(m) m.L000_設計書No))
            Return If(used.Any(), used.Max() + 1, 1)
        End Function

        Private Sub AddMaster(ByVal m As Row_KeisanSetteiMaster)
            Dim srcUser As String = If(String.IsNullOrEmpty(m.元HyoujyunUser), m.HyoujyunUser, m.元HyoujyunUser)
            Dim newNo As Integer = Get新規設計書No(m.HyoujyunUser)
            Dim srcTitle As DataRow = TitleRows(srcUser).FirstOrDefault(Function(x) CInt(x("L000_設計書No")) = m.元L000_設計書No)
            Dim t As DataTable = TitleTable(m.HyoujyunUser)
            Dim title As DataRow = t.NewRow()
            If srcTitle IsNot Nothing Then CopyValues(srcTitle, title)
            title("L000_設計書No") = newNo
            title("L001_初期値設定_元設計書No") = m.元L000_設計書No
            t.Rows.Add(title)
            For Each src In SekisanRows(srcUser).Where(Function(x) CInt(x("L000_設計書No")) = m.元L000_設計書No).ToList()
                Dim st As DataTable = SekisanTable(m.HyoujyunUser)
                Dim r As DataRow = st.NewRow()
                CopyValues(src, r)
                r("L000_設計書No") = newNo
                st.Rows.Add(r)
            Next
            m.L000_設計書No = newNo
            ' A master made from nothing (the row menu's 挿入) gets its estimate row of 積算No 0.
            If KeyWordRow(m) Is Nothing Then
                Dim r0 As DataRow = SekisanTable(m.HyoujyunUser).NewRow()
                r0("L000_設計書No") = newNo
                r0("L001_積算No") = 0
                SekisanTable(m.HyoujyunUser).Rows.Add(r0)
            End If
            m.元L000_設計書No = newNo
            m.元HyoujyunUser = m.HyoujyunUser
            m.IsNewKeisanSetteiMaster = False
            ' A copy keeps its source's keyword unless it was given one.
            Dim copied As DataRow = KeyWordRow(m)
            If m.KeyWord Is Nothing AndAlso copied IsNot Nothing AndAlso Not copied.IsNull("A043_A_予備10") Then m.KeyWord = CStr(copied("A043_A_予備10"))
            WriteTitle(title, m, True)
            WriteKeyWord(m)
        End Sub

        Private Shared Sub CopyValues(ByVal src As DataRow, ByVal dst As DataRow)
            For Each c As DataColumn In src.Table.Columns
                If dst.Table.Columns.Contains(c.ColumnName) Then dst(c.ColumnName) = src(c)
            Next
        End Sub

        ''' <summary>
        ''' The name into the master's title row (as its display name when it has one or, for a master already
        ''' stored, when it differs from its ID; else, for a new master, as its stored name), the link, and today's
        ''' date; the ID (A008) of a stored master stays, since documents name their master by it (T031 A042).
        ''' </summary>
        Private Shared Sub WriteTitle(ByVal title As DataRow, ByVal m As Row_KeisanSetteiMaster, ByVal isNew As Boolean)
            Dim sk As New SkStringData
            Dim m900 As String = If(title.IsNull("M900_M_予備2"), "", CStr(title("M900_M_予備2")))
            If m.Has表示名称 OrElse (Not isNew AndAlso m.Name <> m.ID) Then
                m900 = sk.PrmSet(m900, Key表示名称 & "=" & m.Name)
                m.表示名称 = m.Name
            Else
                title("A008_初期値名称") = m.Name
                ' A copy's title row carries its source's display name, which would hide this name.
                If m900.Contains(Key表示名称 & "=") Then m900 = sk.PrmSet(m900, Key表示名称 & "=")
            End If
            m900 = sk.PrmSet(m900, Keyリンク元 & "=" & If(m.リンク元計算設定名, ""))
            title("M900_M_予備2") = m900
            title("D016_更新日") = Date.Today
            m.更新日 = Date.Today
            If Not title.IsNull("A008_初期値名称") Then m.ID = CStr(title("A008_初期値名称"))
            m.名称 = m.ID
        End Sub

        ''' <summary>The master's estimate row of 積算No 0 in the DataSets, or Nothing.</summary>
        Private Function KeyWordRow(ByVal m As Row_KeisanSetteiMaster) As DataRow
            Return 積算No0(SekisanRows(m.HyoujyunUser).Where(Function(x) CInt(x("L000_設計書No")) = m.L000_設計書No))
        End Function

        ''' <summary>The keyword into A043_A_予備10 of the master's estimate row, where the picker (006) and part 002 read it.</summary>
        Private Sub WriteKeyWord(ByVal m As Row_KeisanSetteiMaster)
            Dim r As DataRow = KeyWordRow(m)
            If r IsNot Nothing Then r("A043_A_予備10") = If(m.KeyWord, "")
        End Sub
#End Region


        ''' <summary>Key of a master in the detail list: 標準ユーザー and 設計書No, e.g. "Z00012".</summary>
        Private Shared Function 一覧Key(ByVal m As Row_KeisanSetteiMaster) As String
            Return m.HyoujyunUser & m.L000_設計書No.ToString("00000")
        End Function

        ''' <summary>The estimate row (積算No 0) of a master in the DataSets of this view model.</summary>
        Private Function 一覧Row(ByVal m As Row_KeisanSetteiMaster) As DataRow
            If m.HyoujyunUser = HyoujyunUser_標準 Then
                Dim r As DataSet_Hyoujyun.T131Row = Nothing
                If _dmHyoujyun.GetRow_T131_L000_L001(_dsHyoujyun, r, m.L000_設計書No, 0) Then Return r
            Else
                Dim r As DataSet_User.T231Row = Nothing
                If _dmUser.GetRow_T231_L000_L001(_dsUser, r, m.L000_設計書No, 0) Then Return r
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' The detail list of every master (part 004, 詳細一覧): one entry per column of its
        ''' estimate row, keyed "&lt;一覧Key&gt; &lt;name&gt;|&lt;column&gt;", with the row's value; sgt計装 gets
        ''' the master's T031 view model under 一覧Key. False when a master has no estimate row.
        ''' </summary>
        Public Function Get全計算設定マスタ一覧データ(ByRef mylist As Dictionary(Of String, Object), ByRef sgt計装 As Dictionary(Of String, ViewModel_T031_設計書_積算_Master_標準)) As Boolean
            Try
                For Each m In _Collection計算設定マスタ
                    Dim dr As DataRow = 一覧Row(m)
                    If dr Is Nothing Then Return False
                    sgt計装(一覧Key(m)) = New ViewModel_T031_設計書_積算_Master_標準(m.L000_設計書No) With {._dsHyoujyun = _dsHyoujyun, ._dsUser = _dsUser}
                    For Each c As DataColumn In dr.Table.Columns
                        mylist(一覧Key(m) & " " & m.Name & "|" & c.ColumnName) = If(dr.IsNull(c), Nothing, dr(c))
                    Next
                Next
                Return True
            Catch ex As Exception
                Trace.WriteLine(ex.ToString())
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Writes the changed values of the detail list back to the masters' estimate rows and the
        ''' databases. Only masters the user may edit are written (agency masters too in force-edit
        ''' mode); the key columns (L000/L001) are not written.
        ''' </summary>
        Public Function Update計算設定マスタ一覧(ByVal mylist As Dictionary(Of String, Object), ByVal sgt計装 As Dictionary(Of String, ViewModel_T031_設計書_積算_Master_標準), ByVal 強制編集 As Boolean) As Boolean
            Try
                For Each m In _Collection計算設定マスタ
                    If Not sgt計装.ContainsKey(一覧Key(m)) Then Continue For
                    If Not (m.CanUserEditable OrElse (強制編集 AndAlso m.Is代理店data)) Then Continue For
                    Dim dr As DataRow = 一覧Row(m)
                    If dr Is Nothing Then Return False
                    For Each c As DataColumn In dr.Table.Columns
                        If c.ColumnName.StartsWith("L000") OrElse c.ColumnName.StartsWith("L001") Then Continue For
                        Dim key = 一覧Key(m) & " " & m.Name & "|" & c.ColumnName
                        If Not mylist.ContainsKey(key) Then Continue For
                        Dim newText As String = If(mylist(key) Is Nothing, "", mylist(key).ToString)
                        Dim oldText As String = If(dr.IsNull(c), "", dr(c).ToString)
                        If newText <> oldText Then
                            dr(c) = If(newText = "", CObj(DBNull.Value), Convert.ChangeType(newText, c.DataType))
                        End If
                    Next
                Next
                Return _dmHyoujyun.T131_Update(_dsHyoujyun) AndAlso _dmUser.T231_Update(_dsUser)
            Catch ex As Exception
                Trace.WriteLine(ex.ToString())
                Return False
            End Try
        End Function

    End Class

End Namespace
