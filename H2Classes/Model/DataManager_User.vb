Namespace H2Classes.Model

    ''' <summary>
    ''' User masters (ユーザー database, T2xx tables) through System.Data.OleDb with the connection
    ''' string Global_Variable.CS_User: the same tables and methods as DataManager_Hyoujyun (T1xx).
    ''' Fill loads rows by the columns the name lists (dates: D000 運用開始 on or before, D001 有効終了
    ''' on or after); GetRow/GetList look in the DataSet; Update writes the changes back.
    ''' </summary>
    Public Class DataManager_User
        Inherits DataManager_Base

        Public Sub New(Optional ByVal strConnectionString As String = "")
            MyBase.New(strConnectionString)
        End Sub

#Region "Fill"
        ''' <summary>
        ''' Each Fill method wraps one FillBy or FillTable call in a lambda and returns whatever Run
        ''' returns for it, so the caller learns the outcome only through the Boolean. An empty
        ''' column array, as here, passes no key columns and no key values.
        ''' </summary>
        Public Function T214_Fill(ByVal ds As DataSet_User, Optional ByVal blnClear As Boolean = True) As Boolean
            Return Run(Function() FillBy(ds.T214, New String() {}, blnClear))
        End Function

        Public Function T216_Fill(ByVal ds As DataSet_User, Optional ByVal blnClear As Boolean = True) As Boolean
            Return Run(Function() FillBy(ds.T216, New String() {}, blnClear))
        End Function

        ''' <summary>
        ''' Column codes and the values after blnClear pair up by position: L000 with L000, L002
        ''' with L002, L004 with L004. Reordering one list without the other would send a value to
        ''' the wrong column.
        ''' </summary>
        Public Function T216_FillBy_L000_L002_L004(ByVal ds As DataSet_User, ByVal L000 As Integer, ByVal L002 As Integer, ByVal L004 As Integer, Optional ByVal blnClear As Boolean = True) As Boolean
            Return Run(Function() FillBy(ds.T216, New String() {"L000", "L002", "L004"}, blnClear, L000, L002, L004))
        End Function

        Public Function T216_FillBy_L000_L004(ByVal ds As DataSet_User, ByVal L000 As Integer, ByVal L004 As Integer, Optional ByVal blnClear As Boolean = True) As Boolean
            Return Run(Function() FillBy(ds.T216, New String() {"L000", "L004"}, blnClear, L000, L004))
        End Function

        ''' <summary>
        ''' The WHERE text is WhereOf's key condition plus two date conditions. OleDb binds ?
        ''' markers by position, so the value order L000, L004, datD000以前, datD001以後 must match the
        ''' marker order. With both dates set to one day D, a row passes only when D000 &lt;= D and
        ''' D001 &gt;= D, so its D000..D001 span covers D.
        ''' </summary>
        Public Function T216_Fill_L000_L004_AND_UNDER_D000_AND_ORVER_D001(ByVal ds As DataSet_User, ByVal L000 As Integer, ByVal L004 As Integer, ByVal datD000以前 As Date, ByVal datD001以後 As Date) As Boolean
            Return Run(Function() FillTable(ds.T216, WhereOf(ds.T216, {"L000", "L004"}) & " AND " & "[" & Col(ds.T216, "D000") & "] <= ? AND [" & Col(ds.T216, "D001") & "] >= ?", Nothing, True, L000, L004, datD000以前, datD001以後))
        End Function

        ''' <summary>
        ''' Builds the same query with the same arguments as
        ''' T222_Fill_L000_AND_UNDER_D000_AND_ORVER_D001 below: one L000 key, then the two date
        ''' bounds, in that order.
        ''' </summary>
        Public Function T222_Fill_L000_AND_UNDER_DOOO_AND_OVER_D001(ByVal ds As DataSet_User, ByVal L000 As Integer, ByVal datD000以前 As Date, ByVal datD001以後 As Date) As Boolean
            Return Run(Function() FillTable(ds.T222, WhereOf(ds.T222, {"L000"}) & " AND " & "[" & Col(ds.T222, "D000") & "] <= ? AND [" & Col(ds.T222, "D001") & "] >= ?", Nothing, True, L000, datD000以前, datD001以後))
        End Function

        Public Function T222_Fill_L000_AND_UNDER_D000_AND_ORVER_D001(ByVal ds As DataSet_User, ByVal L000 As Integer, ByVal datD000以前 As Date, ByVal datD001以後 As Date) As Boolean
            Return Run(Function() FillTable(ds.T222, WhereOf(ds.T222, {"L000"}) & " AND " & "[" & Col(ds.T222, "D000") & "] <= ? AND [" & Col(ds.T222, "D001") & "] >= ?", Nothing, True, L000, datD000以前, datD001以後))
        End Function

        Public Function T224_Fill(ByVal ds As DataSet_User, Optional ByVal blnClear As Boolean = True) As Boolean
            Return Run(Function() FillBy(ds.T224, New String() {}, blnClear))
        End Function

        Public Function T226_FillBy_L000_L004(ByVal ds As DataSet_User, ByVal L000 As Integer, ByVal L004 As Integer, Optional ByVal blnClear As Boolean = True) As Boolean
            Return Run(Function() FillBy(ds.T226, New String() {"L000", "L004"}, blnClear, L000, L004))
        End Function

        Public Function T230_Fill(ByVal ds As DataSet_User, Optional ByVal blnClear As Boolean = True) As Boolean
            Return Run(Function() FillBy(ds.T230, New String() {}, blnClear))
        End Function

        Public Function T231_Fill(ByVal ds As DataSet_User, Optional ByVal blnClear As Boolean = True) As Boolean
            Return Run(Function() FillBy(ds.T231, New String() {}, blnClear))
        End Function

        Public Function T246_Fill(ByVal ds As DataSet_User, Optional ByVal blnClear As Boolean = True) As Boolean
            Return Run(Function() FillBy(ds.T246, New String() {}, blnClear))
        End Function

        ''' <summary>
        ''' Same as T246_Fill, but with L000 as the only key column and its value as the single
        ''' value after blnClear.
        ''' </summary>
        Public Function T246_Fill_L000(ByVal ds As DataSet_User, ByVal L000 As Integer, Optional ByVal blnClear As Boolean = True) As Boolean
            Return Run(Function() FillBy(ds.T246, New String() {"L000"}, blnClear, L000))
        End Function

        ''' <summary>
        ''' There is no blnClear parameter, so True is always passed. The five values follow the
        ''' order of the five codes, mixing Integer, String and Short.
        ''' </summary>
        Public Function T251_FillBy_L000_A000_L003_I000_I001(ByVal ds As DataSet_User, ByVal L000 As Integer, ByVal A000 As String, ByVal L003 As Integer, ByVal I000 As Short, ByVal I001 As Short) As Boolean
            Return Run(Function() FillBy(ds.T251, New String() {"L000", "A000", "L003", "I000", "I001"}, True, L000, A000, L003, I000, I001))
        End Function

        Public Function T252_Fill_L000_A000(ByVal ds As DataSet_User, ByVal L000 As Integer, ByVal A000 As String) As Boolean
            Return Run(Function() FillBy(ds.T252, New String() {"L000", "A000"}, True, L000, A000))
        End Function

        Public Function T253_Fill_L000_A000(ByVal ds As DataSet_User, ByVal L000 As Integer, ByVal A000 As String) As Boolean
            Return Run(Function() FillBy(ds.T253, New String() {"L000", "A000"}, True, L000, A000))
        End Function

        Public Function T254_Fill_L000_A000(ByVal ds As DataSet_User, ByVal L000 As Integer, ByVal A000 As String) As Boolean
            Return Run(Function() FillBy(ds.T254, New String() {"L000", "A000"}, True, L000, A000))
        End Function

        Public Function T254_Fill(ByVal ds As DataSet_User, Optional ByVal blnClear As Boolean = True) As Boolean
            Return Run(Function() FillBy(ds.T254, New String() {}, blnClear))
        End Function

        Public Function T254_FillBy_L000(ByVal ds As DataSet_User, ByVal L000 As Integer, Optional ByVal blnClear As Boolean = True) As Boolean
            Return Run(Function() FillBy(ds.T254, New String() {"L000"}, blnClear, L000))
        End Function

        ''' <summary>
        ''' The key condition is on L000 and the text A004, followed by the two date bounds. The
        ''' four values are passed in that order to line up with the ? markers.
        ''' </summary>
        Public Function T254_Fill_L000_A004_AND_UNDER_D000_AND_ORVER_D001(ByVal ds As DataSet_User, ByVal L000 As Integer, ByVal A004 As String, ByVal datD000以前 As Date, ByVal datD001以後 As Date) As Boolean
            Return Run(Function() FillTable(ds.T254, WhereOf(ds.T254, {"L000", "A004"}) & " AND " & "[" & Col(ds.T254, "D000") & "] <= ? AND [" & Col(ds.T254, "D001") & "] >= ?", Nothing, True, L000, A004, datD000以前, datD001以後))
        End Function

        Public Function T256_Fill(ByVal ds As DataSet_User, Optional ByVal blnClear As Boolean = True) As Boolean
            Return Run(Function() FillBy(ds.T256, New String() {}, blnClear))
        End Function

        Public Function T256_FillBy_L000_L002_L004(ByVal ds As DataSet_User, ByVal L000 As Integer, ByVal L002 As Integer, ByVal L004 As Integer, Optional ByVal blnClear As Boolean = True) As Boolean
            Return Run(Function() FillBy(ds.T256, New String() {"L000", "L002", "L004"}, blnClear, L000, L002, L004))
        End Function

        Public Function T256_FillBy_L000_L004(ByVal ds As DataSet_User, ByVal L000 As Integer, ByVal L004 As Integer, Optional ByVal blnClear As Boolean = True) As Boolean
            Return Run(Function() FillBy(ds.T256, New String() {"L000", "L004"}, blnClear, L000, L004))
        End Function

        ''' <summary>
        ''' There are no key columns, only the two date conditions. The values are datD000以前 for
        ''' D000 &lt;= ? and datD001以後 for D001 &gt;= ?, in marker order.
        ''' </summary>
        Public Function T280_Fill_UNDER_D000_AND_ORVER_D001(ByVal ds As DataSet_User, ByVal datD000以前 As Date, ByVal datD001以後 As Date) As Boolean
            Return Run(Function() FillTable(ds.T280, "[" & Col(ds.T280, "D000") & "] <= ? AND [" & Col(ds.T280, "D001") & "] >= ?", Nothing, True, datD000以前, datD001以後))
        End Function

        Public Function T284_Fill_UNDER_D000_AND_ORVER_D001(ByVal ds As DataSet_User, ByVal datD000以前 As Date, ByVal datD001以後 As Date) As Boolean
            Return Run(Function() FillTable(ds.T284, "[" & Col(ds.T284, "D000") & "] <= ? AND [" & Col(ds.T284, "D001") & "] >= ?", Nothing, True, datD000以前, datD001以後))
        End Function

        ''' <summary>
        ''' Makes the same FillBy call, with the same codes and values, as T282_FillBy_Key below.
        ''' </summary>
        Public Function T282_Fill_key(ByVal ds As DataSet_User, ByVal L000 As Integer, ByVal A000 As String, ByVal I000 As Short, ByVal A001 As String, ByVal L001 As Integer) As Boolean
            Return Run(Function() FillBy(ds.T282, New String() {"L000", "A000", "I000", "A001", "L001"}, True, L000, A000, I000, A001, L001))
        End Function

        Public Function T282_FillBy_Key(ByVal ds As DataSet_User, ByVal L000 As Integer, ByVal A000 As String, ByVal I000 As Short, ByVal A001 As String, ByVal L001 As Integer) As Boolean
            Return Run(Function() FillBy(ds.T282, New String() {"L000", "A000", "I000", "A001", "L001"}, True, L000, A000, I000, A001, L001))
        End Function

#End Region

#Region "GetRow / GetList (rows of the DataSet; loaded when none is there yet)"
        ''' <summary>
        ''' FirstRow receives the ByRef row and the two key values in code order. What row holds
        ''' when nothing matches is decided by FirstRow.
        ''' </summary>
        Public Function GetRow_T231_L000_L001(ByVal ds As DataSet_User, ByRef row As DataSet_User.T231Row, ByVal L000 As Integer, ByVal L001 As Integer) As Boolean
            Return FirstRow(ds.T231, row, {"L000", "L001"}, L000, L001)
        End Function

        ''' <summary>Every row (each 積算No) of the design number L000.</summary>
        Public Function GetList_T231_L000(ByVal ds As DataSet_User, ByRef lst As List(Of DataSet_User.T231Row), ByVal L000 As Integer) As Boolean
            Dim found As List(Of DataSet_User.T231Row) = FoundRows(Of DataSet_User.T231Row)(ds.T231, {"L000"}, L000)
            If found Is Nothing Then Return False
            ' Unlike the other GetList methods, the caller's variable is pointed at the list
            ' FoundRows returned instead of being cleared and refilled. Any list the caller passed
            ' in is left untouched and no longer referenced.
            lst = found
            ' Returns True only when at least one row matched. An empty result returns False, with
            ' lst set to that empty list.
            Return lst.Count > 0
        End Function

        Public Function Get_T282_L000_A000_I000_A001_L001(ByVal ds As DataSet_User, ByRef row As DataSet_User.T282Row, ByVal L000 As Integer, ByVal A000 As String, ByVal I000 As Short, ByVal A001 As String, ByVal L001 As Integer) As Boolean
            Return FirstRow(ds.T282, row, {"L000", "A000", "I000", "A001", "L001"}, L000, A000, I000, A001, L001)
        End Function

        ''' <summary>Rows whose L000 lies from intL000以上 to intL000以下.</summary>
        Public Function GetList_T230_AND_OVER_L000_UNDER_L000(ByVal ds As DataSet_User, ByRef lst As List(Of DataSet_User.T230Row), ByVal intL000以上 As Integer, ByVal intL000以下 As Integer) As Boolean
            Dim found As List(Of DataSet_User.T230Row) = Nothing
            ' Run executes the lambda, which stores the rows in the captured found variable. A
            ' False from Run ends the method before lst is touched, so lst keeps its earlier
            ' contents on failure.
            If Not Run(Function()
                           ' The column name is resolved once, so the predicate and the SQL text
                           ' refer to the same column.
                           Dim l000 As String = Col(ds.T230, "L000")
                           ' The predicate and the SQL text state one filter twice, both bounds
                           ' inclusive, and must be kept in step. For example, bounds 100 and 199
                           ' admit L000 100 and 199 but not 200. A row with null L000 never passes
                           ' the predicate, and if intL000以上 exceeds intL000以下 no row can pass.
                           found = SelectRows(Of DataSet_User.T230Row)(ds.T230, Function(r) Not r.IsNull(l000) AndAlso CInt(r(l000)) >= intL000以上 AndAlso CInt(r(l000)) <= intL000以下,
                                                      "[" & l000 & "] >= ? AND [" & l000 & "] <= ?", intL000以上, intL000以下)
                           Return True
                       End Function) Then Return False
            ' lst is created when Nothing, then cleared and refilled. A caller's existing list
            ' object is therefore reused and its old rows discarded.
            If lst Is Nothing Then lst = New List(Of DataSet_User.T230Row)
            lst.Clear()
            lst.AddRange(found)
            Return lst.Count > 0
        End Function

        Public Function GetList_T246_L000_L004_AND_UNDER_D000_AND_ORVER_D001(ByVal ds As DataSet_User, ByRef lst As List(Of DataSet_User.T246Row), ByVal L000 As Integer, ByVal L004 As Integer, ByVal datD000以前 As Date, ByVal datD001以後 As Date) As Boolean
            Dim found As List(Of DataSet_User.T246Row) = Nothing
            If Not Run(Function()
                           ' The key matcher is built once before the row predicate, so each row
                           ' test reuses it instead of rebuilding it.
                           Dim m As Func(Of DataRow, Boolean) = Matcher(ds.T246, New String() {"L000", "L004"}, New Object() {L000, L004})
                           ' A row is kept when it matches L000 and L004 and InPeriod accepts it
                           ' for the two dates. The SQL form states the key match plus D000 <=
                           ' first date and D001 >= second date, with the four values in marker
                           ' order.
                           found = SelectRows(Of DataSet_User.T246Row)(ds.T246, Function(r) m(r) AndAlso InPeriod(r, datD000以前, datD001以後),
                                                      WhereOf(ds.T246, {"L000", "L004"}) & " AND [" & Col(ds.T246, "D000") & "] <= ? AND [" & Col(ds.T246, "D001") & "] >= ?", L000, L004, datD000以前, datD001以後)
                           Return True
                       End Function) Then Return False
            If lst Is Nothing Then lst = New List(Of DataSet_User.T246Row)
            lst.Clear()
            lst.AddRange(found)
            Return lst.Count > 0
        End Function

        Public Function GetList_T264_L000_AND_UNDER_D000_AND_ORVER_D001(ByVal ds As DataSet_User, ByRef lst As List(Of DataSet_User.T264Row), ByVal L000 As Integer, ByVal datD000以前 As Date, ByVal datD001以後 As Date) As Boolean
            Dim found As List(Of DataSet_User.T264Row) = Nothing
            If Not Run(Function()
                           ' Only L000 is matched here. Otherwise the flow, failure handling and
                           ' list refill are those of the T246 method above.
                           Dim m As Func(Of DataRow, Boolean) = Matcher(ds.T264, New String() {"L000"}, New Object() {L000})
                           found = SelectRows(Of DataSet_User.T264Row)(ds.T264, Function(r) m(r) AndAlso InPeriod(r, datD000以前, datD001以後),
                                                      WhereOf(ds.T264, {"L000"}) & " AND [" & Col(ds.T264, "D000") & "] <= ? AND [" & Col(ds.T264, "D001") & "] >= ?", L000, datD000以前, datD001以後)
                           Return True
                       End Function) Then Return False
            If lst Is Nothing Then lst = New List(Of DataSet_User.T264Row)
            lst.Clear()
            lst.AddRange(found)
            Return lst.Count > 0
        End Function

        Public Function GetList_T266_L000_AND_L004_AND_UNDER_D000_AND_ORVER_D001(ByVal ds As DataSet_User, ByRef lst As List(Of DataSet_User.T266Row), ByVal L000 As Integer, ByVal L004 As Integer, ByVal datD000以前 As Date, ByVal datD001以後 As Date) As Boolean
            Dim found As List(Of DataSet_User.T266Row) = Nothing
            If Not Run(Function()
                           ' Same pattern as the T246 method: an L000 and L004 key match plus the
                           ' period test, in a predicate form and a SQL form that must stay alike.
                           Dim m As Func(Of DataRow, Boolean) = Matcher(ds.T266, New String() {"L000", "L004"}, New Object() {L000, L004})
                           found = SelectRows(Of DataSet_User.T266Row)(ds.T266, Function(r) m(r) AndAlso InPeriod(r, datD000以前, datD001以後),
                                                      WhereOf(ds.T266, {"L000", "L004"}) & " AND [" & Col(ds.T266, "D000") & "] <= ? AND [" & Col(ds.T266, "D001") & "] >= ?", L000, L004, datD000以前, datD001以後)
                           Return True
                       End Function) Then Return False
            If lst Is Nothing Then lst = New List(Of DataSet_User.T266Row)
            lst.Clear()
            lst.AddRange(found)
            Return lst.Count > 0
        End Function

#End Region

        ''' <summary>Adds the template row (L000, A000 パターン, I000, A001 テンプレート, L001) to the DataSet.</summary>
        Public Function AddNew_T282_L000_A000_A001_I000_L001(ByVal ds As DataSet_User, ByVal L000 As Integer, ByVal A000 As String, ByVal I000 As Short, ByVal A001 As String, ByVal L001 As Integer) As Boolean
            ' The five codes and five values pair up by index. Each value is written into the new
            ' row before AddT282Row attaches the row to the table.
            Return Run(Function()
                           Dim row As DataSet_User.T282Row = ds.T282.NewT282Row()
                           Dim codes As String() = {"L000", "A000", "I000", "A001", "L001"}
                           Dim values As Object() = {L000, A000, I000, A001, L001}
                           For i As Integer = 0 To codes.Length - 1
                               Dim c As Integer = FindColumn(ds.T282, codes(i))
                               ' When FindColumn gives a negative result, a column is added. Its
                               ' index is the column count taken just before the add, because
                               ' Columns.Add appends at the end.
                               If c < 0 Then
                                   c = ds.T282.Columns.Count
                                   ' The new column's type is the runtime type of the value: I000
                                   ' makes an Int16 column, L000 and L001 Int32, and A000 and A001
                                   ' String.
                                   ds.T282.Columns.Add(Col(ds.T282, codes(i)), values(i).GetType())
                               End If
                               row(c) = values(i)
                           Next
                           ds.T282.AddT282Row(row)
                           Return True
                       End Function)
        End Function

        ''' <summary>Copies the template rows of design number FromL000 to ToL000 (new rows in the DataSet).</summary>
        Public Function Copy_T282_L000(ByVal ds As DataSet_User, ByVal FromL000 As Integer, ByVal ToL000 As Integer) As Boolean
            Return Run(Function()
                           Dim l000 As String = Col(ds.T282, "L000")
                           ' Each row found with L000 = FromL000 is copied whole through
                           ' ItemArray, and then only L000 is overwritten, so every other column
                           ' equals the source. If FromL000 equals ToL000, the copies duplicate
                           ' their sources. The rows are added only to the DataSet here.
                           For Each src As DataSet_User.T282Row In Lookup(Of DataSet_User.T282Row)(ds.T282, New String() {"L000"}, FromL000)
                               Dim row As DataSet_User.T282Row = ds.T282.NewT282Row()
                               row.ItemArray = src.ItemArray
                               row(l000) = ToL000
                               ds.T282.AddT282Row(row)
                           Next
                           Return True
                       End Function)
        End Function

        ''' <summary>Deletes the rows of the ID from the database and from the DataSet.</summary>
        Public Function Delete_T230_L000(ByVal ds As DataSet_User, ByVal L000 As Integer) As Boolean
            ' DeleteRows gets the same L000 condition twice: as a matcher over rows in the
            ' DataSet, and as WHERE text with its value.
            Return Run(Function() DeleteRows(ds.T230, Matcher(ds.T230, New String() {"L000"}, New Object() {L000}), WhereOf(ds.T230, New String() {"L000"}), L000))
        End Function

        ''' <summary>Deletes the rows of the ID from the database and from the DataSet.</summary>
        Public Function Delete_T231_L000(ByVal ds As DataSet_User, ByVal L000 As Integer) As Boolean
            Return Run(Function() DeleteRows(ds.T231, Matcher(ds.T231, New String() {"L000"}, New Object() {L000}), WhereOf(ds.T231, New String() {"L000"}), L000))
        End Function

#Region "Update"
        ''' <summary>
        ''' Each Update method covers exactly one table, so changes made to several tables need one
        ''' call per table.
        ''' </summary>
        Public Function T230_Update(ByVal ds As DataSet_User) As Boolean
            Return Run(Function() UpdateTable(ds.T230))
        End Function

        Public Function T231_Update(ByVal ds As DataSet_User) As Boolean
            Return Run(Function() UpdateTable(ds.T231))
        End Function

        Public Function T246_Update(ByVal ds As DataSet_User) As Boolean
            Return Run(Function() UpdateTable(ds.T246))
        End Function

        Public Function T254_Update(ByVal ds As DataSet_User) As Boolean
            Return Run(Function() UpdateTable(ds.T254))
        End Function

        Public Function T256_Update(ByVal ds As DataSet_User) As Boolean
            Return Run(Function() UpdateTable(ds.T256))
        End Function

        Public Function T280_Update(ByVal ds As DataSet_User) As Boolean
            Return Run(Function() UpdateTable(ds.T280))
        End Function

        Public Function T282_Update(ByVal ds As DataSet_User) As Boolean
            Return Run(Function() UpdateTable(ds.T282))
        End Function

#End Region

        ''' <summary>Adds a new T246 row to the DataSet.</summary>
        Public Function AddRow_T246(ByVal ds As DataSet_User, ByVal row As DataSet_User.T246Row) As Boolean
            ' AddT246Row adds the caller's row as it is. A row created by another table, or one
            ' already added, makes the add throw, and the returned value in that case is whatever
            ' Run gives.
            Return Run(Function()
                           ds.T246.AddT246Row(row)
                           Return True
                       End Function)
        End Function

        ''' <summary>名称 (and 規格 on a second line) of the 経費区分 with the standard ID (A004) valid on the date.</summary>
        Public Function GetT264_経費名(ByVal ds As DataSet_User, ByVal ID As String, ByVal dat歩掛年月日 As Date) As String
            Dim lst As New List(Of DataSet_User.T264Row)
            ' L000 0 and the same date for both bounds select T264 rows with L000 0 whose period
            ' covers dat歩掛年月日. No such rows, or a failed lookup, gives an empty string.
            If Not GetList_T264_L000_AND_UNDER_D000_AND_ORVER_D001(ds, lst, 0, dat歩掛年月日, dat歩掛年月日) Then Return ""
            ' The first row whose A004 is not null and equals ID is used; later matches are
            ' ignored.
            Dim r As DataSet_User.T264Row = lst.FirstOrDefault(Function(a) Not a.IsA004_経費区分標準IDNull AndAlso a.A004_経費区分標準ID = ID)
            If r Is Nothing Then Return ""
            Dim str As String = ""
            If Not r.IsA011_名称Null Then str = r.A011_名称
            ' 規格 is appended after a line break even when 名称 is null, so the result can begin with
            ' vbCrLf. For 名称 X and 規格 Y the result is X, CR LF, Y; with both null it is an empty
            ' string.
            If Not r.IsA012_規格Null Then str &= vbCrLf & r.A012_規格
            Return str
        End Function

    End Class

End Namespace
