Namespace H2Classes.Model

    ''' <summary>
    ''' Standard masters (標準 database, T1xx tables) through System.Data.OleDb with the connection
    ''' string Global_Variable.CS_Hyoujyun. The user database (DataManager_User, T2xx) has the same
    ''' tables and methods.
    ''' Fill loads rows by the columns the name lists (dates: D000 運用開始 on or before, D001 有効終了
    ''' on or after); GetRow/GetList look in the DataSet; Update writes the changes back.
    ''' </summary>
    Public Class DataManager_Hyoujyun
        Inherits DataManager_Base

        ''' <summary>
        ''' The connection string defaults to empty. In that case SelectRows never goes to the
        ''' database, so the GetRow/GetList methods only search rows already in the DataSet.
        ''' </summary>
        Public Sub New(Optional ByVal strConnectionString As String = "")
            MyBase.New(strConnectionString)
        End Sub

#Region "Fill"
        ''' <summary>
        ''' An empty code list makes FillBy pass no WHERE text, so the whole T114 table is read.
        ''' With blnClear True (the default) the DataSet table is emptied first; with False the rows
        ''' read are added to those already there. Any exception is traced by Run and gives False.
        ''' </summary>
        Public Function T114_Fill(ByVal ds As DataSet_Hyoujyun, Optional ByVal blnClear As Boolean = True) As Boolean
            Return Run(Function() FillBy(ds.T114, New String() {}, blnClear))
        End Function

        Public Function T116_Fill(ByVal ds As DataSet_Hyoujyun, Optional ByVal blnClear As Boolean = True) As Boolean
            Return Run(Function() FillBy(ds.T116, New String() {}, blnClear))
        End Function

        ''' <summary>
        ''' The ? marks are bound by position, so the values must follow the codes in the same
        ''' order: L000, L002, L004. Col maps each code to the full column name, from the DataSet
        ''' table or else from the database schema.
        ''' </summary>
        Public Function T116_FillBy_L000_L002_L004(ByVal ds As DataSet_Hyoujyun, ByVal L000 As Integer, ByVal L002 As Integer, ByVal L004 As Integer, Optional ByVal blnClear As Boolean = True) As Boolean
            Return Run(Function() FillBy(ds.T116, New String() {"L000", "L002", "L004"}, blnClear, L000, L002, L004))
        End Function

        Public Function T116_FillBy_L000_L004(ByVal ds As DataSet_Hyoujyun, ByVal L000 As Integer, ByVal L004 As Integer, Optional ByVal blnClear As Boolean = True) As Boolean
            Return Run(Function() FillBy(ds.T116, New String() {"L000", "L004"}, blnClear, L000, L004))
        End Function

        ''' <summary>
        ''' The WHERE text is the key equality from WhereOf, then the two date bounds. The value
        ''' list follows the same order as the ? marks: L000, L004, start bound, end bound. When
        ''' both dates are the same day d, only rows whose D000..D001 period contains d are read.
        ''' </summary>
        Public Function T116_Fill_L000_L004_AND_UNDER_D000_AND_ORVER_D001(ByVal ds As DataSet_Hyoujyun, ByVal L000 As Integer, ByVal L004 As Integer, ByVal datD000以前 As Date, ByVal datD001以後 As Date) As Boolean
            Return Run(Function() FillTable(ds.T116, WhereOf(ds.T116, {"L000", "L004"}) & " AND " & "[" & Col(ds.T116, "D000") & "] <= ? AND [" & Col(ds.T116, "D001") & "] >= ?", Nothing, True, L000, L004, datD000以前, datD001以後))
        End Function

        ''' <summary>
        ''' Only L000 is keyed here, plus the same date window. Because FillTable is called with
        ''' blnClear True, earlier T122 rows are always replaced.
        ''' </summary>
        Public Function T122_Fill_L000_AND_UNDER_DOOO_AND_OVER_D001(ByVal ds As DataSet_Hyoujyun, ByVal L000 As Integer, ByVal datD000以前 As Date, ByVal datD001以後 As Date) As Boolean
            Return Run(Function() FillTable(ds.T122, WhereOf(ds.T122, {"L000"}) & " AND " & "[" & Col(ds.T122, "D000") & "] <= ? AND [" & Col(ds.T122, "D001") & "] >= ?", Nothing, True, L000, datD000以前, datD001以後))
        End Function

        ''' <summary>
        ''' This builds the same filter and values as T122_Fill_L000_AND_UNDER_DOOO_AND_OVER_D001,
        ''' so both names give the same rows.
        ''' </summary>
        Public Function T122_Fill_L000_AND_UNDER_D000_AND_ORVER_D001(ByVal ds As DataSet_Hyoujyun, ByVal L000 As Integer, ByVal datD000以前 As Date, ByVal datD001以後 As Date) As Boolean
            Return Run(Function() FillTable(ds.T122, WhereOf(ds.T122, {"L000"}) & " AND " & "[" & Col(ds.T122, "D000") & "] <= ? AND [" & Col(ds.T122, "D001") & "] >= ?", Nothing, True, L000, datD000以前, datD001以後))
        End Function

        Public Function T124_Fill(ByVal ds As DataSet_Hyoujyun, Optional ByVal blnClear As Boolean = True) As Boolean
            Return Run(Function() FillBy(ds.T124, New String() {}, blnClear))
        End Function

        Public Function T126_FillBy_L000_L004(ByVal ds As DataSet_Hyoujyun, ByVal L000 As Integer, ByVal L004 As Integer, Optional ByVal blnClear As Boolean = True) As Boolean
            Return Run(Function() FillBy(ds.T126, New String() {"L000", "L004"}, blnClear, L000, L004))
        End Function

        Public Function T130_Fill(ByVal ds As DataSet_Hyoujyun, Optional ByVal blnClear As Boolean = True) As Boolean
            Return Run(Function() FillBy(ds.T130, New String() {}, blnClear))
        End Function

        Public Function T131_Fill(ByVal ds As DataSet_Hyoujyun, Optional ByVal blnClear As Boolean = True) As Boolean
            Return Run(Function() FillBy(ds.T131, New String() {}, blnClear))
        End Function

        Public Function T146_Fill(ByVal ds As DataSet_Hyoujyun, Optional ByVal blnClear As Boolean = True) As Boolean
            Return Run(Function() FillBy(ds.T146, New String() {}, blnClear))
        End Function

        Public Function T146_Fill_L000(ByVal ds As DataSet_Hyoujyun, ByVal L000 As Integer, Optional ByVal blnClear As Boolean = True) As Boolean
            Return Run(Function() FillBy(ds.T146, New String() {"L000"}, blnClear, L000))
        End Function

        ''' <summary>
        ''' Unlike most Fill methods here, this one takes no blnClear argument and always empties
        ''' T151 first. I000 and I001 are passed as Short, matching the typed columns.
        ''' </summary>
        Public Function T151_FillBy_L000_A000_L003_I000_I001(ByVal ds As DataSet_Hyoujyun, ByVal L000 As Integer, ByVal A000 As String, ByVal L003 As Integer, ByVal I000 As Short, ByVal I001 As Short) As Boolean
            Return Run(Function() FillBy(ds.T151, New String() {"L000", "A000", "L003", "I000", "I001"}, True, L000, A000, L003, I000, I001))
        End Function

        Public Function T152_Fill_L000_A000(ByVal ds As DataSet_Hyoujyun, ByVal L000 As Integer, ByVal A000 As String) As Boolean
            Return Run(Function() FillBy(ds.T152, New String() {"L000", "A000"}, True, L000, A000))
        End Function

        Public Function T153_Fill_L000_A000(ByVal ds As DataSet_Hyoujyun, ByVal L000 As Integer, ByVal A000 As String) As Boolean
            Return Run(Function() FillBy(ds.T153, New String() {"L000", "A000"}, True, L000, A000))
        End Function

        Public Function T154_Fill_L000_A000(ByVal ds As DataSet_Hyoujyun, ByVal L000 As Integer, ByVal A000 As String) As Boolean
            Return Run(Function() FillBy(ds.T154, New String() {"L000", "A000"}, True, L000, A000))
        End Function

        Public Function T154_Fill(ByVal ds As DataSet_Hyoujyun, Optional ByVal blnClear As Boolean = True) As Boolean
            Return Run(Function() FillBy(ds.T154, New String() {}, blnClear))
        End Function

        Public Function T154_FillBy_L000(ByVal ds As DataSet_Hyoujyun, ByVal L000 As Integer, Optional ByVal blnClear As Boolean = True) As Boolean
            Return Run(Function() FillBy(ds.T154, New String() {"L000"}, blnClear, L000))
        End Function

        ''' <summary>
        ''' The A004 key is a string, bound as a ? value like the others. The order of values is
        ''' L000, A004, start bound, end bound.
        ''' </summary>
        Public Function T154_Fill_L000_A004_AND_UNDER_D000_AND_ORVER_D001(ByVal ds As DataSet_Hyoujyun, ByVal L000 As Integer, ByVal A004 As String, ByVal datD000以前 As Date, ByVal datD001以後 As Date) As Boolean
            Return Run(Function() FillTable(ds.T154, WhereOf(ds.T154, {"L000", "A004"}) & " AND " & "[" & Col(ds.T154, "D000") & "] <= ? AND [" & Col(ds.T154, "D001") & "] >= ?", Nothing, True, L000, A004, datD000以前, datD001以後))
        End Function

        Public Function T156_Fill(ByVal ds As DataSet_Hyoujyun, Optional ByVal blnClear As Boolean = True) As Boolean
            Return Run(Function() FillBy(ds.T156, New String() {}, blnClear))
        End Function

        Public Function T156_FillBy_L000_L002_L004(ByVal ds As DataSet_Hyoujyun, ByVal L000 As Integer, ByVal L002 As Integer, ByVal L004 As Integer, Optional ByVal blnClear As Boolean = True) As Boolean
            Return Run(Function() FillBy(ds.T156, New String() {"L000", "L002", "L004"}, blnClear, L000, L002, L004))
        End Function

        Public Function T156_FillBy_L000_L004(ByVal ds As DataSet_Hyoujyun, ByVal L000 As Integer, ByVal L004 As Integer, Optional ByVal blnClear As Boolean = True) As Boolean
            Return Run(Function() FillBy(ds.T156, New String() {"L000", "L004"}, blnClear, L000, L004))
        End Function

        ''' <summary>
        ''' There is no key here, only the date window. Every T180 row whose D000 is on or before
        ''' datD000以前 and whose D001 is on or after datD001以後 is read, replacing the table's rows.
        ''' </summary>
        Public Function T180_Fill_UNDER_D000_AND_ORVER_D001(ByVal ds As DataSet_Hyoujyun, ByVal datD000以前 As Date, ByVal datD001以後 As Date) As Boolean
            Return Run(Function() FillTable(ds.T180, "[" & Col(ds.T180, "D000") & "] <= ? AND [" & Col(ds.T180, "D001") & "] >= ?", Nothing, True, datD000以前, datD001以後))
        End Function

        Public Function T184_Fill_UNDER_D000_AND_ORVER_D001(ByVal ds As DataSet_Hyoujyun, ByVal datD000以前 As Date, ByVal datD001以後 As Date) As Boolean
            Return Run(Function() FillTable(ds.T184, "[" & Col(ds.T184, "D000") & "] <= ? AND [" & Col(ds.T184, "D001") & "] >= ?", Nothing, True, datD000以前, datD001以後))
        End Function

        Public Function T182_Fill_key(ByVal ds As DataSet_Hyoujyun, ByVal L000 As Integer, ByVal A000 As String, ByVal I000 As Short, ByVal A001 As String, ByVal L001 As Integer) As Boolean
            Return Run(Function() FillBy(ds.T182, New String() {"L000", "A000", "I000", "A001", "L001"}, True, L000, A000, I000, A001, L001))
        End Function

        ''' <summary>
        ''' This is the same query as T182_Fill_key. Five key columns are combined with AND, and the
        ''' table is cleared first.
        ''' </summary>
        Public Function T182_FillBy_Key(ByVal ds As DataSet_Hyoujyun, ByVal L000 As Integer, ByVal A000 As String, ByVal I000 As Short, ByVal A001 As String, ByVal L001 As Integer) As Boolean
            Return Run(Function() FillBy(ds.T182, New String() {"L000", "A000", "I000", "A001", "L001"}, True, L000, A000, I000, A001, L001))
        End Function

#End Region

#Region "GetRow / GetList (rows of the DataSet; loaded when none is there yet)"
        ''' <summary>
        ''' FirstRow goes through FoundRows and Lookup. Rows are first compared in memory with Eq
        ''' (as strings, dates or decimals). Only when none matches are the matching rows loaded
        ''' from the database, added without clearing, and searched again. When there is no row, row
        ''' becomes Nothing and False is returned. When an exception occurs, row is left untouched.
        ''' </summary>
        Public Function GetRow_T131_L000_L001(ByVal ds As DataSet_Hyoujyun, ByRef row As DataSet_Hyoujyun.T131Row, ByVal L000 As Integer, ByVal L001 As Integer) As Boolean
            Return FirstRow(ds.T131, row, {"L000", "L001"}, L000, L001)
        End Function

        ''' <summary>Every row (each 積算No) of the design number L000.</summary>
        Public Function GetList_T131_L000(ByVal ds As DataSet_Hyoujyun, ByRef lst As List(Of DataSet_Hyoujyun.T131Row), ByVal L000 As Integer) As Boolean
            ' FoundRows returns Nothing only after an exception, which Run has traced. In that
            ' case the caller's list is left as it was.
            Dim found As List(Of DataSet_Hyoujyun.T131Row) = FoundRows(Of DataSet_Hyoujyun.T131Row)(ds.T131, {"L000"}, L000)
            If found Is Nothing Then Return False
            ' The caller's variable now points at the new list rather than having rows copied into
            ' its own list. This happens even when the list is empty, and then False is returned.
            lst = found
            Return lst.Count > 0
        End Function

        Public Function Get_T182_L000_A000_I000_A001_L001(ByVal ds As DataSet_Hyoujyun, ByRef row As DataSet_Hyoujyun.T182Row, ByVal L000 As Integer, ByVal A000 As String, ByVal I000 As Short, ByVal A001 As String, ByVal L001 As Integer) As Boolean
            Return FirstRow(ds.T182, row, {"L000", "A000", "I000", "A001", "L001"}, L000, A000, I000, A001, L001)
        End Function

        ''' <summary>Rows whose L000 lies from intL000以上 to intL000以下.</summary>
        Public Function GetList_T130_AND_OVER_L000_UNDER_L000(ByVal ds As DataSet_Hyoujyun, ByRef lst As List(Of DataSet_Hyoujyun.T130Row), ByVal intL000以上 As Integer, ByVal intL000以下 As Integer) As Boolean
            Dim found As List(Of DataSet_Hyoujyun.T130Row) = Nothing
            If Not Run(Function()
                           ' Col is resolved inside Run, so a missing L000 column becomes a traced
                           ' False rather than an exception for the caller.
                           Dim l000 As String = Col(ds.T130, "L000")
                           ' The in-memory test mirrors the SQL text, and both bounds are
                           ' inclusive. For example, 100 and 199 select L000 values 100 through
                           ' 199, and rows with an empty L000 are skipped. If any row in that
                           ' range is already in memory, the database is not queried, so other
                           ' rows in the range are not loaded.
                           found = SelectRows(Of DataSet_Hyoujyun.T130Row)(ds.T130, Function(r) Not r.IsNull(l000) AndAlso CInt(r(l000)) >= intL000以上 AndAlso CInt(r(l000)) <= intL000以下,
                                                      "[" & l000 & "] >= ? AND [" & l000 & "] <= ?", intL000以上, intL000以下)
                           Return True
                       End Function) Then Return False
            ' Unlike GetList_T131_L000, the caller's own list object is reused here: it is cleared
            ' and refilled, and created only when it is Nothing.
            If lst Is Nothing Then lst = New List(Of DataSet_Hyoujyun.T130Row)
            lst.Clear()
            lst.AddRange(found)
            Return lst.Count > 0
        End Function

        Public Function GetList_T146_L000_L004_AND_UNDER_D000_AND_ORVER_D001(ByVal ds As DataSet_Hyoujyun, ByRef lst As List(Of DataSet_Hyoujyun.T146Row), ByVal L000 As Integer, ByVal L004 As Integer, ByVal datD000以前 As Date, ByVal datD001以後 As Date) As Boolean
            Dim found As List(Of DataSet_Hyoujyun.T146Row) = Nothing
            If Not Run(Function()
                           ' Matcher resolves the column names once; the lambda it returns then
                           ' compares each row's L000 and L004 with the given values.
                           Dim m As Func(Of DataRow, Boolean) = Matcher(ds.T146, New String() {"L000", "L004"}, New Object() {L000, L004})
                           ' In memory, InPeriod counts a row with an empty D000 or D001 as inside
                           ' the period. A database load, by contrast, uses SQL comparisons, which
                           ' leave such rows out.
                           found = SelectRows(Of DataSet_Hyoujyun.T146Row)(ds.T146, Function(r) m(r) AndAlso InPeriod(r, datD000以前, datD001以後),
                                                      WhereOf(ds.T146, {"L000", "L004"}) & " AND [" & Col(ds.T146, "D000") & "] <= ? AND [" & Col(ds.T146, "D001") & "] >= ?", L000, L004, datD000以前, datD001以後)
                           Return True
                       End Function) Then Return False
            ' If Run failed, the method has already returned False, so the caller's list is
            ' changed only after a successful search.
            If lst Is Nothing Then lst = New List(Of DataSet_Hyoujyun.T146Row)
            lst.Clear()
            lst.AddRange(found)
            Return lst.Count > 0
        End Function

        Public Function GetList_T164_L000_AND_UNDER_D000_AND_ORVER_D001(ByVal ds As DataSet_Hyoujyun, ByRef lst As List(Of DataSet_Hyoujyun.T164Row), ByVal L000 As Integer, ByVal datD000以前 As Date, ByVal datD001以後 As Date) As Boolean
            Dim found As List(Of DataSet_Hyoujyun.T164Row) = Nothing
            If Not Run(Function()
                           ' This works like the T146 search but with L000 alone as the key. The
                           ' value order L000, start bound, end bound matches the ? marks.
                           Dim m As Func(Of DataRow, Boolean) = Matcher(ds.T164, New String() {"L000"}, New Object() {L000})
                           found = SelectRows(Of DataSet_Hyoujyun.T164Row)(ds.T164, Function(r) m(r) AndAlso InPeriod(r, datD000以前, datD001以後),
                                                      WhereOf(ds.T164, {"L000"}) & " AND [" & Col(ds.T164, "D000") & "] <= ? AND [" & Col(ds.T164, "D001") & "] >= ?", L000, datD000以前, datD001以後)
                           Return True
                       End Function) Then Return False
            If lst Is Nothing Then lst = New List(Of DataSet_Hyoujyun.T164Row)
            lst.Clear()
            lst.AddRange(found)
            Return lst.Count > 0
        End Function

        Public Function GetList_T166_L000_AND_L004_AND_UNDER_D000_AND_ORVER_D001(ByVal ds As DataSet_Hyoujyun, ByRef lst As List(Of DataSet_Hyoujyun.T166Row), ByVal L000 As Integer, ByVal L004 As Integer, ByVal datD000以前 As Date, ByVal datD001以後 As Date) As Boolean
            Dim found As List(Of DataSet_Hyoujyun.T166Row) = Nothing
            If Not Run(Function()
                           ' Both keys and the date window must hold in memory and in the SQL text
                           ' alike. The values are bound in the order L000, L004, start bound, end
                           ' bound.
                           Dim m As Func(Of DataRow, Boolean) = Matcher(ds.T166, New String() {"L000", "L004"}, New Object() {L000, L004})
                           found = SelectRows(Of DataSet_Hyoujyun.T166Row)(ds.T166, Function(r) m(r) AndAlso InPeriod(r, datD000以前, datD001以後),
                                                      WhereOf(ds.T166, {"L000", "L004"}) & " AND [" & Col(ds.T166, "D000") & "] <= ? AND [" & Col(ds.T166, "D001") & "] >= ?", L000, L004, datD000以前, datD001以後)
                           Return True
                       End Function) Then Return False
            If lst Is Nothing Then lst = New List(Of DataSet_Hyoujyun.T166Row)
            lst.Clear()
            lst.AddRange(found)
            Return lst.Count > 0
        End Function

#End Region

        ''' <summary>Adds the template row (L000, A000 パターン, I000, A001 テンプレート, L001) to the DataSet.</summary>
        Public Function AddNew_T182_L000_A000_A001_I000_L001(ByVal ds As DataSet_Hyoujyun, ByVal L000 As Integer, ByVal A000 As String, ByVal I000 As Short, ByVal A001 As String, ByVal L001 As Integer) As Boolean
            Return Run(Function()
                           ' NewT182Row creates a row that is not yet in the table. It is attached
                           ' only at the end of the loop.
                           Dim row As DataSet_Hyoujyun.T182Row = ds.T182.NewT182Row()
                           ' The codes and values arrays are paired by index, so both must stay in
                           ' the same order.
                           Dim codes As String() = {"L000", "A000", "I000", "A001", "L001"}
                           Dim values As Object() = {L000, A000, I000, A001, L001}
                           For i As Integer = 0 To codes.Length - 1
                               Dim c As Integer = FindColumn(ds.T182, codes(i))
                               ' When the DataSet table has no column for the code, Col takes the
                               ' name from the database schema, which DbColumns reads once per
                               ' connection string and table. A column of that name is then added,
                               ' typed by the value. Columns.Count is read before Add, so it is
                               ' the new column's index. If neither the DataSet nor the database
                               ' has the column, Col throws, and Run returns False.
                               If c < 0 Then
                                   c = ds.T182.Columns.Count
                                   ds.T182.Columns.Add(Col(ds.T182, codes(i)), values(i).GetType())
                               End If
                               row(c) = values(i)
                           Next
                           ' The row lives only in the DataSet until T182_Update writes it to the
                           ' database.
                           ds.T182.AddT182Row(row)
                           Return True
                       End Function)
        End Function

        ''' <summary>Copies the template rows of design number FromL000 to ToL000 (new rows in the DataSet).</summary>
        Public Function Copy_T182_L000(ByVal ds As DataSet_Hyoujyun, ByVal FromL000 As Integer, ByVal ToL000 As Integer) As Boolean
            Return Run(Function()
                           Dim l000 As String = Col(ds.T182, "L000")
                           ' Lookup loads the rows of FromL000 from the database when none is in
                           ' memory. It returns a separate list, so adding new rows to T182 inside
                           ' the loop does not disturb the enumeration.
                           For Each src As DataSet_Hyoujyun.T182Row In Lookup(Of DataSet_Hyoujyun.T182Row)(ds.T182, New String() {"L000"}, FromL000)
                               Dim row As DataSet_Hyoujyun.T182Row = ds.T182.NewT182Row()
                               ' The whole ItemArray is copied, and then only L000 is replaced.
                               ' Every other column of the copy is the same as the source's.
                               row.ItemArray = src.ItemArray
                               row(l000) = ToL000
                               ds.T182.AddT182Row(row)
                           Next
                           Return True
                       End Function)
        End Function

        ''' <summary>Deletes the rows of the ID from the database and from the DataSet.</summary>
        Public Function Delete_T130_L000(ByVal ds As DataSet_Hyoujyun, ByVal L000 As Integer) As Boolean
            ' DeleteRows deletes in the database first, then takes the matching rows out of the
            ' DataSet with Rows.Remove. Removed rows are not marked Deleted, so a later
            ' T130_Update sends no DELETE for them. If the database step throws, the DataSet is
            ' left as it was and False is returned.
            Return Run(Function() DeleteRows(ds.T130, Matcher(ds.T130, New String() {"L000"}, New Object() {L000}), WhereOf(ds.T130, New String() {"L000"}), L000))
        End Function

        ''' <summary>Deletes the rows of the ID from the database and from the DataSet.</summary>
        Public Function Delete_T131_L000(ByVal ds As DataSet_Hyoujyun, ByVal L000 As Integer) As Boolean
            ' This works the same way for T131: the rows of the design number disappear from the
            ' database at once, without waiting for T131_Update.
            Return Run(Function() DeleteRows(ds.T131, Matcher(ds.T131, New String() {"L000"}, New Object() {L000}), WhereOf(ds.T131, New String() {"L000"}), L000))
        End Function

#Region "Update"
        ''' <summary>
        ''' UpdateTable sends only the Added, Modified and Deleted rows and raises
        ''' Update_ProgressChanged as each one is written. When there are no changes it reports 100
        ''' at once. An exception during the write is traced, and False is returned.
        ''' </summary>
        Public Function T130_Update(ByVal ds As DataSet_Hyoujyun) As Boolean
            Return Run(Function() UpdateTable(ds.T130))
        End Function

        Public Function T131_Update(ByVal ds As DataSet_Hyoujyun) As Boolean
            Return Run(Function() UpdateTable(ds.T131))
        End Function

        Public Function T146_Update(ByVal ds As DataSet_Hyoujyun) As Boolean
            Return Run(Function() UpdateTable(ds.T146))
        End Function

        Public Function T154_Update(ByVal ds As DataSet_Hyoujyun) As Boolean
            Return Run(Function() UpdateTable(ds.T154))
        End Function

        Public Function T156_Update(ByVal ds As DataSet_Hyoujyun) As Boolean
            Return Run(Function() UpdateTable(ds.T156))
        End Function

        Public Function T180_Update(ByVal ds As DataSet_Hyoujyun) As Boolean
            Return Run(Function() UpdateTable(ds.T180))
        End Function

        ''' <summary>
        ''' This is what writes rows added by AddNew_T182_L000_A000_A001_I000_L001 and
        ''' Copy_T182_L000 to the database.
        ''' </summary>
        Public Function T182_Update(ByVal ds As DataSet_Hyoujyun) As Boolean
            Return Run(Function() UpdateTable(ds.T182))
        End Function

#End Region


        ''' <summary>
        ''' The T116 rows of (L000, L004) read in connected mode (a data reader, no DataSet) into
        ''' structures, in parent / line order.
        ''' </summary>
        Public Function T116_接続型_Structure_L000_L004(ByVal L000 As Integer, ByVal L004 As Integer, ByRef lst As List(Of KensakuTaisyoMeisai_Model_Structure)) As Boolean
            ' A ByRef parameter cannot be captured in a lambda, so the list is copied into the
            ' local result. Since both refer to the same object, rows are appended to the caller's
            ' list without clearing what is already in it.
            If lst Is Nothing Then lst = New List(Of KensakuTaisyoMeisai_Model_Structure)
            Dim result As List(Of KensakuTaisyoMeisai_Model_Structure) = lst
            Return Run(Function()
                           ' A new, empty DataSet_Hyoujyun supplies the T116 schema only, so that
                           ' WhereOf and Col can resolve column names. No rows are loaded into it.
                           Dim t As DataTable = (New DataSet_Hyoujyun()).T116
                           ' The rows are ordered by L002 and then L003, which gives the
                           ' parent-then-line order the structures are returned in.
                           Dim sql As String = "SELECT * FROM [T116] WHERE " & WhereOf(t, "L000", "L004") & " ORDER BY [" & Col(t, "L002") & "], [" & Col(t, "L003") & "]"
                           Using cn As System.Data.OleDb.OleDbConnection = NewConnection()
                               cn.Open()
                               Using cmd As System.Data.OleDb.OleDbCommand = NewCommand(sql, cn, New Object() {L000, L004})
                                   Using rd As System.Data.OleDb.OleDbDataReader = cmd.ExecuteReader()
                                       Dim names As New List(Of String)
                                       For i As Integer = 0 To rd.FieldCount - 1
                                           names.Add(rd.GetName(i))
                                       Next
                                       ' get_ finds a field whose name is the code or begins with
                                       ' the code and "_". Unlike FindColumn, it does not accept
                                       ' the table name in front. A missing field and a DBNull
                                       ' value both give Nothing.
                                       Dim get_ = Function(code As String) As Object
                                                      Dim n As String = names.FirstOrDefault(Function(x) x = code OrElse x.StartsWith(code & "_"))
                                                      If n Is Nothing OrElse rd.IsDBNull(rd.GetOrdinal(n)) Then Return Nothing
                                                      Return rd(n)
                                                  End Function
                                       Do While rd.Read()
                                           Dim s As New KensakuTaisyoMeisai_Model_Structure
                                           ' A missing or null numeric field becomes 0, and a
                                           ' missing or null text field becomes "", so each
                                           ' structure is always filled.
                                           s.L000 = CInt(If(get_("L000"), 0))
                                           s.L001 = CInt(If(get_("L001"), 0))
                                           s.L002 = CInt(If(get_("L002"), 0))
                                           s.L003 = CInt(If(get_("L003"), 0))
                                           s.L004 = CInt(If(get_("L004"), 0))
                                           s.A006 = CStr(If(get_("A006"), ""))
                                           s.A007 = CStr(If(get_("A007"), ""))
                                           s.A008 = CStr(If(get_("A008"), ""))
                                           s.A010 = CStr(If(get_("A010"), ""))
                                           s.M010 = CStr(If(get_("M010"), ""))
                                           s.M900 = CStr(If(get_("M900"), ""))
                                           result.Add(s)
                                       Loop
                                   End Using
                               End Using
                           End Using
                           ' If an exception is raised partway through, Run returns False, but the
                           ' rows already added stay in the caller's list.
                           Return True
                       End Function)
        End Function

    End Class

End Namespace
