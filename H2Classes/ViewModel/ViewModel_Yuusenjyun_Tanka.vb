Imports H2Classes.Model

Namespace H2Classes.ViewModel

    ''' <summary>
    ''' Priority tables of unit prices (単価の優先順) of the estimates of an open design document.
    ''' An estimate's T031 row names its price tables by rank (基礎単価 M100-M119 "01位".."20位",
    ''' 損料単価 M150-M159), each as "基準テーブル:単価名". For every ranked table:
    '''  - dic単価名: key 積算Index &amp; vbCr &amp; rank("00") gives the index of the table's Row_TankaName in
    '''    the list of unit-price names (Application.Current.Properties("lst_tankaname"));
    '''  - dic優先順: the same key gives the number of the DataSet holding the table's prices
    '''    (Properties(prefix &amp; number)); a table used by several ranks or estimates is loaded once.
    ''' A price is then looked up rank by rank (Get_*_Tanka): the first ranked table that has the code wins.
    ''' </summary>
    Public MustInherit Class ViewModel_Yuusenjyun_Tanka

        ''' <summary>First rank column of the T031 row (M100 / M150) and the number of ranks (20 / 10).</summary>
        Protected MustOverride ReadOnly Property RankColumnFirst As Integer
        Protected MustOverride ReadOnly Property RankCount As Integer
        ''' <summary>Application property name of the loaded price DataSets (followed by the number).</summary>
        Public MustOverride ReadOnly Property DataSetPropertyPrefix As String
        ''' <summary>A new DataSet filled with the rows of the price table (in its only table).</summary>
        Protected MustOverride Function LoadTable(ByVal rowTankaName As Row_TankaName) As DataSet

        ''' <summary>The list of unit-price names; by default the application's "lst_tankaname".</summary>
        Public Property lstTankaName As List(Of Row_TankaName)
        ''' <summary>Where loaded DataSets are kept; by default the application's properties.</summary>
        Public Property StoreDataSet As Action(Of String, DataSet)
        Public Property FindDataSet As Func(Of String, DataSet)
        ''' <summary>Loads a price table; by default LoadTable (database).</summary>
        Public Property TableLoader As Func(Of Row_TankaName, DataSet)

        Protected Sub New()
            TableLoader = AddressOf LoadTable
            StoreDataSet = Sub(k, ds) System.Windows.Application.Current.Properties(k) = ds
            FindDataSet = Function(k) TryCast(System.Windows.Application.Current.Properties(k), DataSet)
        End Sub

        Private Function TankaNames() As List(Of Row_TankaName)
            If lstTankaName Is Nothing Then lstTankaName = TankaNamesOfApplication()
            Return lstTankaName
        End Function

        ' Kept apart (not inlined) so that the WPF application is only touched when no list was given.
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
        Protected Shared Function TankaNamesOfApplication() As List(Of Row_TankaName)
            Return TryCast(System.Windows.Application.Current.Properties("lst_tankaname"), List(Of Row_TankaName))
        End Function

        ''' <summary>Key of an estimate's rank in the priority tables.</summary>
        Public Shared Function Key(ByVal 積算Index As Integer, ByVal rank As Integer) As String
            Return 積算Index.ToString() & vbCr & rank.ToString("00")
        End Function

        ''' <summary>The ranked table texts ("基準テーブル:単価名") of the T031 row, rank 1 first ("" when not set).</summary>
        Public Function Get順位設定(ByVal rowT031 As DataRow) As List(Of String)
            Dim lst As New List(Of String)
            For i As Integer = 0 To RankCount - 1
                Dim code As String = "M" & (RankColumnFirst + i).ToString("000")
                Dim col As DataColumn = rowT031.Table.Columns.Cast(Of DataColumn)().FirstOrDefault(Function(c) c.ColumnName.StartsWith(code & "_"))
                If col Is Nothing OrElse rowT031.IsNull(col) Then lst.Add("") Else lst.Add(CStr(rowT031(col)))
            Next
            Return lst
        End Function

        ''' <summary>
        ''' Adds the estimate's ranked tables to the priority tables (see the class). A table text
        ''' that is empty, "設定しない" or not in the list of unit-price names is left out.
        ''' intDataSetCount is the number of DataSets loaded so far (shared by all calls).
        ''' </summary>
        Public Function Add_DataSet_Yuusenjyun_Tanka(ByVal 積算Index As Integer, ByVal lst順位設定 As List(Of String), ByVal dic優先順 As Dictionary(Of String, Integer), ByVal dic単価名 As Dictionary(Of String, Integer), ByRef intDataSetCount As Integer) As Boolean
            Dim names As List(Of Row_TankaName) = TankaNames()
            If names Is Nothing OrElse dic優先順 Is Nothing OrElse dic単価名 Is Nothing Then Return False
            For rank As Integer = 1 To lst順位設定.Count
                Dim spec As String = lst順位設定(rank - 1)
                If String.IsNullOrWhiteSpace(spec) OrElse spec.Contains("設定しない") Then Continue For
                Dim idx As Integer = names.FindIndex(Function(n) n.TankaKijyunTable & ":" & n.TankaName = spec)
                If idx < 0 Then Continue For
                Dim k As String = Key(積算Index, rank)
                dic単価名(k) = idx
                ' A table already loaded for another rank or estimate keeps its DataSet number.
                Dim loadedNo As Integer = -1
                For Each kv In dic単価名
                    If kv.Value = idx AndAlso kv.Key <> k AndAlso dic優先順.ContainsKey(kv.Key) Then
                        loadedNo = dic優先順(kv.Key)
                        Exit For
                    End If
                Next
                If loadedNo < 0 Then
                    Dim ds As DataSet = TableLoader.Invoke(names(idx))
                    If ds Is Nothing Then Return False
                    loadedNo = intDataSetCount
                    StoreDataSet.Invoke(DataSetPropertyPrefix & loadedNo.ToString(), ds)
                    intDataSetCount += 1
                End If
                dic優先順(k) = loadedNo
            Next
            Return True
        End Function

        ''' <summary>
        ''' Looks the unit-price code up rank by rank in the estimate's priority table. Found: the rank,
        ''' the DataSet number and the row index, and True.
        ''' </summary>
        Public Function Find_Yuusenjyun_Tanka(ByVal dic優先順 As Dictionary(Of String, Integer), ByVal 積算Index As Integer, ByVal strCode As String,
                                              ByRef intRank As Integer, ByRef intDataSetNo As Integer, ByRef intDataIndex As Integer) As Boolean
            If dic優先順 Is Nothing Then Return False
            For rank As Integer = 1 To RankCount
                Dim k As String = Key(積算Index, rank)
                If Not dic優先順.ContainsKey(k) Then Continue For
                Dim ds As DataSet = FindDataSet.Invoke(DataSetPropertyPrefix & dic優先順(k).ToString())
                If ds Is Nothing OrElse ds.Tables.Count = 0 Then Continue For
                Dim t As DataTable = ds.Tables(0)
                Dim col As DataColumn = t.Columns.Cast(Of DataColumn)().FirstOrDefault(Function(c) c.ColumnName.StartsWith("A000_"))
                If col Is Nothing Then Continue For
                For i As Integer = 0 To t.Rows.Count - 1
                    If Not t.Rows(i).IsNull(col) AndAlso CStr(t.Rows(i)(col)) = strCode Then
                        intRank = rank
                        intDataSetNo = dic優先順(k)
                        intDataIndex = i
                        Return True
                    End If
                Next
            Next
            Return False
        End Function

        ''' <summary>Rows of a table of the standard or user masters database, by table name (SELECT * FROM [table]).</summary>
        Protected Shared Function FillFromDatabase(ByVal target As DataTable, ByVal strConnectionString As String, ByVal strTableName As String) As Boolean
            Using cn As New System.Data.OleDb.OleDbConnection(strConnectionString)
                Using da As New System.Data.OleDb.OleDbDataAdapter("SELECT * FROM [" & strTableName & "]", cn)
                    da.Fill(target)
                End Using
            End Using
            Return True
        End Function

    End Class

End Namespace
