Namespace H2Classes.Model

    ''' <summary>
    ''' Other masters (その他 database: T400 list data, T430, T436) through System.Data.OleDb with
    ''' the connection string Global_Variable.CS_Sonota.
    ''' </summary>
    Public Class DataManager_Sonota
        Inherits DataManager_Base

        Public Sub New(Optional ByVal strConnectionString As String = "")
            MyBase.New(strConnectionString)
        End Sub

        Public Function T400_Fill(ByVal ds As DataSet_Sonota) As Boolean
            Return Run(Function() FillBy(ds.T400, New String() {}, True))
        End Function

        ''' <summary>Every T430 row (the items of the calculation formulas).</summary>
        Public Function T430_Fill(ByVal ds As DataSet_Sonota) As Boolean
            Return Run(Function() FillBy(ds.T430, New String() {}, True))
        End Function

        ''' <summary>T400 rows whose A000 (名称_区分) is LIKE the pattern (SQL LIKE: _ one character, % any).</summary>
        Public Function T400_FillBy_LIKE_A000(ByVal ds As DataSet_Sonota, ByVal strA000 As String) As Boolean
            Return Run(Function() FillTable(ds.T400, "[" & Col(ds.T400, "A000") & "] LIKE ?", Nothing, True, strA000))
        End Function

        ''' <summary>The T400 rows of the DataSet whose A000 (名称_区分) is the text.</summary>
        Public Function GetList_T400_A000(ByVal ds As DataSet_Sonota, ByRef lst As List(Of DataSet_Sonota.T400Row), ByVal strA000 As String) As Boolean
            Dim found As List(Of DataSet_Sonota.T400Row) = FoundRows(Of DataSet_Sonota.T400Row)(ds.T400, New String() {"A000"}, strA000)
            If found Is Nothing Then Return False
            If lst Is Nothing Then lst = New List(Of DataSet_Sonota.T400Row)
            lst.Clear()
            lst.AddRange(found)
            Return lst.Count > 0
        End Function

        ''' <summary>The T400 rows of the DataSet whose A000 (名称_区分) is LIKE the pattern (SQL LIKE rules).</summary>
        Public Function GetList_T400_Like_A000(ByVal ds As DataSet_Sonota, ByRef lst As List(Of DataSet_Sonota.T400Row), ByVal strA000 As String) As Boolean
            If lst Is Nothing Then lst = New List(Of DataSet_Sonota.T400Row)
            lst.Clear()
            Dim pattern As String = SqlLikeToVb(strA000)
            For Each r As DataSet_Sonota.T400Row In ds.T400
                If r.RowState = DataRowState.Deleted OrElse r.IsA000_名称_区分Null Then Continue For
                If r.A000_名称_区分 Like pattern Then lst.Add(r)
            Next
            Return lst.Count > 0
        End Function

        ''' <summary>SQL LIKE pattern (% any, _ one character) as a VB Like pattern.</summary>
        Public Shared Function SqlLikeToVb(ByVal sqlPattern As String) As String
            Dim sb As New Text.StringBuilder
            For Each ch As Char In If(sqlPattern, "")
                Select Case ch
                    Case "%"c : sb.Append("*")
                    Case "_"c : sb.Append("?")
                    Case "*"c, "?"c, "#"c, "["c : sb.Append("[").Append(ch).Append("]")
                    Case Else : sb.Append(ch)
                End Select
            Next
            Return sb.ToString()
        End Function

        ''' <summary>The T436 rows of the ID (L000), as Row_T436 models.</summary>
        Public Function Get_T436_L000(ByVal ds As DataSet_Sonota, ByRef lst As List(Of Row_T436), ByVal L000 As Integer) As Boolean
            Dim found As List(Of DataSet_Sonota.T436Row) = FoundRows(Of DataSet_Sonota.T436Row)(ds.T436, New String() {"L000"}, L000)
            If found Is Nothing Then Return False
            If lst Is Nothing Then lst = New List(Of Row_T436)
            lst.Clear()
            For Each r As DataSet_Sonota.T436Row In found
                lst.Add(New Row_T436(r))
            Next
            Return lst.Count > 0
        End Function

        Public Function T400_Update(ByVal ds As DataSet_Sonota) As Boolean
            Return Run(Function() UpdateTable(ds.T400))
        End Function

        Public Function T430_Update(ByVal ds As DataSet_Sonota) As Boolean
            Return Run(Function() UpdateTable(ds.T430))
        End Function

    End Class

End Namespace
