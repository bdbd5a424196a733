Namespace H2Classes.Model

    ''' <summary>
    ''' Work data of a design document (作業 database, U0xx tables) through System.Data.OleDb with
    ''' the connection string Global_Variable.CS_Sagyo. U000 hierarchy, U030 title, U031 estimate,
    ''' U040 details, U041/U042 detail conditions.
    ''' </summary>
    Public Class DataManager_Sagyo
        Inherits DataManager_Base

        ''' <summary>
        ''' The connection string goes straight to DataManager_Base; when the caller gives none, the
        ''' base constructor receives the default parameter value and decides from there.
        ''' </summary>
        Public Sub New(Optional ByVal strConnectionString As String = "")
            MyBase.New(strConnectionString)
        End Sub

#Region "Fill"
        Public Function U000_FillBy_L000(ByVal ds As DataSet_Sagyo, ByVal L000 As Integer) As Boolean
            ' Each fill names its key columns in an array and passes the values after the flag in
            ' the same order, so {"L000"} pairs with L000; adding a key means extending both lists
            ' together, and the Boolean from Run is all the caller gets back.
            Return Run(Function() FillBy(ds.U000, {"L000"}, True, L000))
        End Function

        Public Function U030_FillBy_L000(ByVal ds As DataSet_Sagyo, ByVal L000 As Integer) As Boolean
            Return Run(Function() FillBy(ds.U030, {"L000"}, True, L000))
        End Function

        Public Function U031_FillBy_L000(ByVal ds As DataSet_Sagyo, ByVal L000 As Integer) As Boolean
            Return Run(Function() FillBy(ds.U031, {"L000"}, True, L000))
        End Function

        Public Function U040_FillBy_L000(ByVal ds As DataSet_Sagyo, ByVal L000 As Integer) As Boolean
            Return Run(Function() FillBy(ds.U040, {"L000"}, True, L000))
        End Function

        Public Function U041_FillBy_L000(ByVal ds As DataSet_Sagyo, ByVal L000 As Integer) As Boolean
            Return Run(Function() FillBy(ds.U041, {"L000"}, True, L000))
        End Function

        Public Function U041_FillBy_L000_L001(ByVal ds As DataSet_Sagyo, ByVal L000 As Integer, ByVal L001 As Integer) As Boolean
            ' The same U041 table is filled here with two key columns paired in order with L000
            ' and L001, against the single L000 key of U041_FillBy_L000.
            Return Run(Function() FillBy(ds.U041, {"L000", "L001"}, True, L000, L001))
        End Function

        Public Function U042_FillBy_L000(ByVal ds As DataSet_Sagyo, ByVal L000 As Integer) As Boolean
            Return Run(Function() FillBy(ds.U042, {"L000"}, True, L000))
        End Function

        Public Function U042_FillBy_L000_L001_L002(ByVal ds As DataSet_Sagyo, ByVal L000 As Integer, ByVal L001 As Integer, ByVal L002 As Integer) As Boolean
            Return Run(Function() FillBy(ds.U042, {"L000", "L001", "L002"}, True, L000, L001, L002))
        End Function
#End Region

#Region "GetRow / GetList (rows of the DataSet)"
        Public Function GetRow_U030_L000(ByVal ds As DataSet_Sagyo, ByRef row As DataSet_Sagyo.U030Row, ByVal L000 As Integer) As Boolean
            ' FirstRow receives row ByRef and its Boolean is returned unchanged, so what row holds
            ' after a False result is decided there.
            Return FirstRow(ds.U030, row, {"L000"}, L000)
        End Function

        Public Function GetRow_U031_L000_L001(ByVal ds As DataSet_Sagyo, ByRef row As DataSet_Sagyo.U031Row, ByVal L000 As Integer, ByVal L001 As Integer) As Boolean
            Return FirstRow(ds.U031, row, {"L000", "L001"}, L000, L001)
        End Function

        Public Function GetRow_U040_L000_L001_L002(ByVal ds As DataSet_Sagyo, ByRef row As DataSet_Sagyo.U040Row, ByVal L000 As Integer, ByVal L001 As Integer, ByVal L002 As Integer) As Boolean
            Return FirstRow(ds.U040, row, {"L000", "L001", "L002"}, L000, L001, L002)
        End Function

        ''' <summary>The U042 row of one condition item (A001) of a detail; False when there is none.</summary>
        Public Function GetRow_U042_L000_L001_L002_I000_A001(ByVal ds As DataSet_Sagyo, ByRef row As DataSet_Sagyo.U042Row, ByVal L000 As Integer, ByVal L001 As Integer, ByVal L002 As Integer, ByVal I000 As Short, ByVal A001 As String) As Boolean
            ' InMemory matches five key columns against ds.U042; FirstOrDefault yields Nothing
            ' when no row matches, which becomes False, and when several match only the first in
            ' InMemory's order is returned.
            row = InMemory(Of DataSet_Sagyo.U042Row)(ds.U042, Matcher(ds.U042, {"L000", "L001", "L002", "I000", "A001"}, {L000, L001, L002, I000, A001})).FirstOrDefault()
            Return row IsNot Nothing
        End Function

        Public Function GetList_U031_L000_L001(ByVal ds As DataSet_Sagyo, ByRef lst As List(Of DataSet_Sagyo.U031Row), ByVal L000 As Integer, ByVal L001 As Integer) As Boolean
            Dim found As List(Of DataSet_Sagyo.U031Row) = FoundRows(Of DataSet_Sagyo.U031Row)(ds.U031, {"L000", "L001"}, L000, L001)
            ' A Nothing result ends here with False and leaves lst exactly as the caller passed
            ' it, whereas an empty result goes on to clear lst.
            If found Is Nothing Then Return False
            ' The caller's list instance is reused: it is created only when Nothing, then cleared
            ' and refilled, so any other reference to it sees the new contents; the result is True
            ' only when at least one row was added.
            If lst Is Nothing Then lst = New List(Of DataSet_Sagyo.U031Row)
            lst.Clear()
            lst.AddRange(found)
            Return lst.Count > 0
        End Function

        Public Function GetList_U041_L000_L001_L002_I000_ORDERBY_L004(ByVal ds As DataSet_Sagyo, ByRef lst As List(Of DataSet_Sagyo.U041Row), ByVal L000 As Integer, ByVal L001 As Integer, ByVal L002 As Integer, ByVal I000 As Short) As Boolean
            ' Col gives the name used to index each row, so the sort below reads L004 through
            ' r(l004) rather than a typed property.
            Dim l004 As String = Col(ds.U041, "L004")
            Dim found As List(Of DataSet_Sagyo.U041Row) = InMemory(Of DataSet_Sagyo.U041Row)(ds.U041, Matcher(ds.U041, {"L000", "L001", "L002", "I000"}, {L000, L001, L002, I000}))
            If lst Is Nothing Then lst = New List(Of DataSet_Sagyo.U041Row)
            lst.Clear()
            ' A null L004 sorts as 0, and OrderBy is stable, so equal keys keep InMemory's order;
            ' for example, L004 values 3, Null, 1 come out as Null, 1, 3.
            lst.AddRange(found.OrderBy(Function(r) If(r.IsNull(l004), 0, CInt(r(l004)))))
            Return lst.Count > 0
        End Function

        Public Function GetList_U042_L000_L001_L002_I000_ORDERBY_A001(ByVal ds As DataSet_Sagyo, ByRef lst As List(Of DataSet_Sagyo.U042Row), ByVal L000 As Integer, ByVal L001 As Integer, ByVal L002 As Integer, ByVal I000 As Short) As Boolean
            Dim a001 As String = Col(ds.U042, "A001")
            Dim found As List(Of DataSet_Sagyo.U042Row) = InMemory(Of DataSet_Sagyo.U042Row)(ds.U042, Matcher(ds.U042, {"L000", "L001", "L002", "I000"}, {L000, L001, L002, I000}))
            If lst Is Nothing Then lst = New List(Of DataSet_Sagyo.U042Row)
            lst.Clear()
            ' A null A001 counts as an empty string and comes first, and the ordinal comparer
            ' orders by character code, so "10", "9", "A", "a" stay in that order whatever the
            ' current culture.
            lst.AddRange(found.OrderBy(Function(r) If(r.IsNull(a001), "", CStr(r(a001))), StringComparer.Ordinal))
            Return lst.Count > 0
        End Function

        ''' <summary>The U042 rows of one estimate and state, in detail (L002) then item (A001) order.</summary>
        Public Function Getlst_U042_L000_L001_I000(ByVal ds As DataSet_Sagyo, ByRef lst As List(Of DataSet_Sagyo.U042Row), ByVal L000 As Integer, ByVal L001 As Integer, ByVal I000 As Short) As Boolean
            Dim l002 As String = Col(ds.U042, "L002")
            Dim a001 As String = Col(ds.U042, "A001")
            Dim found As List(Of DataSet_Sagyo.U042Row) = InMemory(Of DataSet_Sagyo.U042Row)(ds.U042, Matcher(ds.U042, {"L000", "L001", "I000"}, {L000, L001, I000}))
            ' Here lst is replaced by a new list rather than cleared, so a list the caller holds
            ' elsewhere keeps its old rows and a Nothing lst needs no check; rows sort by L002
            ' (null as 0) then A001 ordinally, so (2,"A"), (1,"B"), (1,"A") become (1,"A"),
            ' (1,"B"), (2,"A").
            lst = found.OrderBy(Function(r) If(r.IsNull(l002), 0, CInt(r(l002)))).ThenBy(Function(r) If(r.IsNull(a001), "", CStr(r(a001))), StringComparer.Ordinal).ToList()
            Return lst.Count > 0
        End Function
#End Region

#Region "Update"
        Public Function U030_Update(ByVal ds As DataSet_Sagyo) As Boolean
            ' The U030 changes go through UpdateTable inside Run, so success or failure reaches
            ' the caller only as the Boolean.
            Return Run(Function() UpdateTable(ds.U030))
        End Function

        Public Function U031_Update(ByVal ds As DataSet_Sagyo) As Boolean
            Return Run(Function() UpdateTable(ds.U031))
        End Function

        Public Function U040_Update(ByVal ds As DataSet_Sagyo) As Boolean
            Return Run(Function() UpdateTable(ds.U040))
        End Function

        ''' <summary>Writes only 明細ID (A001), ユーザーID (A004), A015 and M900 of the changed U040 rows.</summary>
        Public Function U040_Update_A001_A004_A015_M900(ByVal ds As DataSet_Sagyo) As Boolean
            ' The first array names the key columns L000 to L002 that identify each row and the
            ' second the four columns to write; a change to any other column of a U040 row is not
            ' in that list.
            Return Run(Function() UpdateColumns(ds.U040, {"L000", "L001", "L002"}, {"A001", "A004", "A015", "M900"}))
        End Function
#End Region

        ''' <summary>
        ''' Checks that the estimate (L000, L001) can be read, i.e. that no other program holds the
        ''' work database locked for update. Tries intRetry times, intWaitMilliseconds apart.
        ''' </summary>
        Public Function VB6MDB更新排他Check(ByVal L000 As Integer, ByVal L001 As Integer, ByVal intWaitMilliseconds As Integer, ByVal intRetry As Integer) As Boolean
            ' A fresh DataSet keeps the caller's data untouched; what the fill reads stays in this
            ' local set and is dropped on return.
            Dim ds As New DataSet_Sagyo
            ' Math.Max guarantees one attempt even when intRetry is 0 or negative; with intRetry 3
            ' and 500 ms the call makes up to three fills and three sleeps, about 1.5 s, before
            ' returning False.
            For i As Integer = 1 To Math.Max(1, intRetry)
                If Run(Function() FillBy(ds.U031, {"L000", "L001"}, True, L000, L001)) Then Return True
                ' The sleep also follows the last failed attempt and blocks the calling thread;
                ' Thread.Sleep throws ArgumentOutOfRangeException for negative values other than
                ' -1, which waits indefinitely.
                Threading.Thread.Sleep(intWaitMilliseconds)
            Next
            Return False
        End Function

    End Class

End Namespace
