Namespace H2Classes.Model

    ''' <summary>
    ''' Design document data (設計書 database, T0xx tables) through System.Data.OleDb with
    ''' the connection string Global_Variable.CS_Sekkeisyo. T000 hierarchy, T030 title, T031 estimate,
    ''' T040 details, T041/T042 detail conditions.
    ''' </summary>
    Public Class DataManager_Sekkeisyo
        Inherits DataManager_Base

        ''' <summary>
        ''' The optional connection string is handed unchanged to DataManager_Base, which alone
        ''' decides what an omitted value means.
        ''' </summary>
        Public Sub New(Optional ByVal strConnectionString As String = "")
            MyBase.New(strConnectionString)
        End Sub

#Region "Fill"
        Public Function T000_FillBy_L000(ByVal ds As DataSet_Sekkeisyo, ByVal L000 As Integer) As Boolean
            ' Key column names and key values go to FillBy in matching order, {"L000"} with L000,
            ' and Run turns the outcome into the Boolean returned; a new key must be added to both
            ' the array and the argument list.
            Return Run(Function() FillBy(ds.T000, {"L000"}, True, L000))
        End Function

        Public Function T030_FillBy_L000(ByVal ds As DataSet_Sekkeisyo, ByVal L000 As Integer) As Boolean
            Return Run(Function() FillBy(ds.T030, {"L000"}, True, L000))
        End Function

        Public Function T031_FillBy_L000(ByVal ds As DataSet_Sekkeisyo, ByVal L000 As Integer) As Boolean
            Return Run(Function() FillBy(ds.T031, {"L000"}, True, L000))
        End Function

        Public Function T040_FillBy_L000(ByVal ds As DataSet_Sekkeisyo, ByVal L000 As Integer) As Boolean
            Return Run(Function() FillBy(ds.T040, {"L000"}, True, L000))
        End Function

        Public Function T041_FillBy_L000(ByVal ds As DataSet_Sekkeisyo, ByVal L000 As Integer) As Boolean
            Return Run(Function() FillBy(ds.T041, {"L000"}, True, L000))
        End Function

        Public Function T041_FillBy_L000_L001(ByVal ds As DataSet_Sekkeisyo, ByVal L000 As Integer, ByVal L001 As Integer) As Boolean
            ' T041 is filled with the pair L000, L001 given in the same order as the column array,
            ' against the single key of T041_FillBy_L000.
            Return Run(Function() FillBy(ds.T041, {"L000", "L001"}, True, L000, L001))
        End Function

        Public Function T042_FillBy_L000(ByVal ds As DataSet_Sekkeisyo, ByVal L000 As Integer) As Boolean
            Return Run(Function() FillBy(ds.T042, {"L000"}, True, L000))
        End Function

        Public Function T042_FillBy_L000_L001_L002(ByVal ds As DataSet_Sekkeisyo, ByVal L000 As Integer, ByVal L001 As Integer, ByVal L002 As Integer) As Boolean
            Return Run(Function() FillBy(ds.T042, {"L000", "L001", "L002"}, True, L000, L001, L002))
        End Function
#End Region

        ''' <summary>Every design document title (T030).</summary>
        Public Function T030_FillBy(ByVal ds As DataSet_Sekkeisyo) As Boolean
            ' An empty column array with no values after it gives FillBy no key to pair with,
            ' unlike the keyed fills above.
            Return Run(Function() FillBy(ds.T030, New String() {}, True))
        End Function

        ''' <summary>Every hierarchy name (T090).</summary>
        Public Function T090_Fill(ByVal ds As DataSet_Sekkeisyo) As Boolean
            ' T090 is filled in the same keyless way as T030_FillBy, so no argument beyond the
            ' DataSet is needed.
            Return Run(Function() FillBy(ds.T090, New String() {}, True))
        End Function

        Public Function T090_Update(ByVal ds As DataSet_Sekkeisyo) As Boolean
            ' T090_Update writes back through UpdateTable like the other updates; whatever
            ' T090_Fill loaded into ds.T090 and was changed since is what this call is given.
            Return Run(Function() UpdateTable(ds.T090))
        End Function

#Region "GetRow / GetList (rows of the DataSet)"
        Public Function GetRow_T030_L000(ByVal ds As DataSet_Sekkeisyo, ByRef row As DataSet_Sekkeisyo.T030Row, ByVal L000 As Integer) As Boolean
            ' FirstRow receives row ByRef and its Boolean comes back unchanged, so what row holds
            ' on False is decided there.
            Return FirstRow(ds.T030, row, {"L000"}, L000)
        End Function

        Public Function GetRow_T031_L000_L001(ByVal ds As DataSet_Sekkeisyo, ByRef row As DataSet_Sekkeisyo.T031Row, ByVal L000 As Integer, ByVal L001 As Integer) As Boolean
            Return FirstRow(ds.T031, row, {"L000", "L001"}, L000, L001)
        End Function

        Public Function GetRow_T040_L000_L001_L002(ByVal ds As DataSet_Sekkeisyo, ByRef row As DataSet_Sekkeisyo.T040Row, ByVal L000 As Integer, ByVal L001 As Integer, ByVal L002 As Integer) As Boolean
            Return FirstRow(ds.T040, row, {"L000", "L001", "L002"}, L000, L001, L002)
        End Function

        ''' <summary>The T042 row of one condition item (A001) of a detail; False when there is none.</summary>
        Public Function GetRow_T042_L000_L001_L002_I000_A001(ByVal ds As DataSet_Sekkeisyo, ByRef row As DataSet_Sekkeisyo.T042Row, ByVal L000 As Integer, ByVal L001 As Integer, ByVal L002 As Integer, ByVal I000 As Short, ByVal A001 As String) As Boolean
            ' InMemory matches all five keys against ds.T042; FirstOrDefault yields Nothing when
            ' nothing matches, giving False, and with duplicates only the first in InMemory's
            ' order reaches the caller.
            row = InMemory(Of DataSet_Sekkeisyo.T042Row)(ds.T042, Matcher(ds.T042, {"L000", "L001", "L002", "I000", "A001"}, {L000, L001, L002, I000, A001})).FirstOrDefault()
            Return row IsNot Nothing
        End Function

        Public Function GetList_T031_L000_L001(ByVal ds As DataSet_Sekkeisyo, ByRef lst As List(Of DataSet_Sekkeisyo.T031Row), ByVal L000 As Integer, ByVal L001 As Integer) As Boolean
            Dim found As List(Of DataSet_Sekkeisyo.T031Row) = FoundRows(Of DataSet_Sekkeisyo.T031Row)(ds.T031, {"L000", "L001"}, L000, L001)
            ' Nothing from FoundRows returns False before lst is touched, so the caller's list
            ' keeps its old rows, while an empty result clears it.
            If found Is Nothing Then Return False
            ' The list passed in is reused rather than replaced: created only when Nothing, then
            ' cleared and refilled, so other references to it see the new rows; the result is True
            ' only when some row was added.
            If lst Is Nothing Then lst = New List(Of DataSet_Sekkeisyo.T031Row)
            lst.Clear()
            lst.AddRange(found)
            Return lst.Count > 0
        End Function

        Public Function GetList_T041_L000_L001_L002_I000_ORDERBY_L004(ByVal ds As DataSet_Sekkeisyo, ByRef lst As List(Of DataSet_Sekkeisyo.T041Row), ByVal L000 As Integer, ByVal L001 As Integer, ByVal L002 As Integer, ByVal I000 As Short) As Boolean
            ' Col supplies the name used to read L004 from each row through r(l004) inside the
            ' sort key.
            Dim l004 As String = Col(ds.T041, "L004")
            Dim found As List(Of DataSet_Sekkeisyo.T041Row) = InMemory(Of DataSet_Sekkeisyo.T041Row)(ds.T041, Matcher(ds.T041, {"L000", "L001", "L002", "I000"}, {L000, L001, L002, I000}))
            If lst Is Nothing Then lst = New List(Of DataSet_Sekkeisyo.T041Row)
            lst.Clear()
            ' A null L004 is treated as 0 and the stable OrderBy keeps InMemory's order for ties;
            ' L004 values 5, 2, Null sort as Null, 2, 5.
            lst.AddRange(found.OrderBy(Function(r) If(r.IsNull(l004), 0, CInt(r(l004)))))
            Return lst.Count > 0
        End Function

        Public Function GetList_T042_L000_L001_L002_I000_ORDERBY_A001(ByVal ds As DataSet_Sekkeisyo, ByRef lst As List(Of DataSet_Sekkeisyo.T042Row), ByVal L000 As Integer, ByVal L001 As Integer, ByVal L002 As Integer, ByVal I000 As Short) As Boolean
            Dim a001 As String = Col(ds.T042, "A001")
            Dim found As List(Of DataSet_Sekkeisyo.T042Row) = InMemory(Of DataSet_Sekkeisyo.T042Row)(ds.T042, Matcher(ds.T042, {"L000", "L001", "L002", "I000"}, {L000, L001, L002, I000}))
            If lst Is Nothing Then lst = New List(Of DataSet_Sekkeisyo.T042Row)
            lst.Clear()
            ' Null A001 sorts as an empty string, first; ordinal comparison by character code puts
            ' "10" before "9" and "Z" before "a", independent of culture.
            lst.AddRange(found.OrderBy(Function(r) If(r.IsNull(a001), "", CStr(r(a001))), StringComparer.Ordinal))
            Return lst.Count > 0
        End Function

        ''' <summary>The T042 rows of one estimate and state, in detail (L002) then item (A001) order.</summary>
        Public Function Getlst_T042_L000_L001_I000(ByVal ds As DataSet_Sekkeisyo, ByRef lst As List(Of DataSet_Sekkeisyo.T042Row), ByVal L000 As Integer, ByVal L001 As Integer, ByVal I000 As Short) As Boolean
            Dim l002 As String = Col(ds.T042, "L002")
            Dim a001 As String = Col(ds.T042, "A001")
            Dim found As List(Of DataSet_Sekkeisyo.T042Row) = InMemory(Of DataSet_Sekkeisyo.T042Row)(ds.T042, Matcher(ds.T042, {"L000", "L001", "I000"}, {L000, L001, I000}))
            ' lst is assigned a new list, not cleared, so a list the caller shares elsewhere keeps
            ' its old contents; sorting is by L002 with null as 0, then A001 ordinally, so
            ' (3,"B"), (1,"C"), (3,"A") give (1,"C"), (3,"A"), (3,"B").
            lst = found.OrderBy(Function(r) If(r.IsNull(l002), 0, CInt(r(l002)))).ThenBy(Function(r) If(r.IsNull(a001), "", CStr(r(a001))), StringComparer.Ordinal).ToList()
            Return lst.Count > 0
        End Function
#End Region

#Region "Update"
        Public Function T030_Update(ByVal ds As DataSet_Sekkeisyo) As Boolean
            ' UpdateTable runs inside Run on ds.T030, and the caller learns the outcome only from
            ' the Boolean.
            Return Run(Function() UpdateTable(ds.T030))
        End Function

        Public Function T031_Update(ByVal ds As DataSet_Sekkeisyo) As Boolean
            Return Run(Function() UpdateTable(ds.T031))
        End Function

        Public Function T040_Update(ByVal ds As DataSet_Sekkeisyo) As Boolean
            Return Run(Function() UpdateTable(ds.T040))
        End Function

        ''' <summary>Writes only 明細ID (A001), ユーザーID (A004), A015 and M900 of the changed T040 rows.</summary>
        Public Function T040_Update_A001_A004_A015_M900(ByVal ds As DataSet_Sekkeisyo) As Boolean
            ' L000, L001 and L002 are the key columns for locating each row; only A001, A004, A015
            ' and M900 are named for writing, so changes to other T040 columns are left out.
            Return Run(Function() UpdateColumns(ds.T040, {"L000", "L001", "L002"}, {"A001", "A004", "A015", "M900"}))
        End Function
#End Region

        ''' <summary>
        ''' Checks that the estimate (L000, L001) can be read, i.e. that no other program holds the
        ''' work database locked for update. Tries intRetry times, intWaitMilliseconds apart.
        ''' </summary>
        Public Function VB6MDB更新排他Check(ByVal L000 As Integer, ByVal L001 As Integer, ByVal intWaitMilliseconds As Integer, ByVal intRetry As Integer) As Boolean
            ' A local DataSet receives the T031 fill, so the caller's data is not touched and the
            ' rows read are discarded on return.
            Dim ds As New DataSet_Sekkeisyo
            ' Math.Max forces at least one attempt for intRetry of 0 or less; intRetry 4 with 250
            ' ms means up to four fills and four sleeps, about 1 s, before False.
            For i As Integer = 1 To Math.Max(1, intRetry)
                If Run(Function() FillBy(ds.T031, {"L000", "L001"}, True, L000, L001)) Then Return True
                ' A sleep follows every failed attempt, the last included, and blocks the current
                ' thread; Thread.Sleep rejects negative waits other than -1, which means wait
                ' indefinitely.
                Threading.Thread.Sleep(intWaitMilliseconds)
            Next
            Return False
        End Function

    End Class

End Namespace
