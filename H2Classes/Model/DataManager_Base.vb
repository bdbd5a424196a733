Imports System.Data.OleDb

Namespace H2Classes.Model

    ''' <summary>
    ''' Common ground of the DataManager_* classes: each reaches one Access database through
    ''' System.Data.OleDb with the connection string it was made with (Global_Variable.CS_*).
    ''' Fill methods load rows into a typed DataSet table (values as OleDb parameters); GetRow/GetList
    ''' look up the rows already in the DataSet (and load them from the database when none is there
    ''' yet); Update methods write the DataSet's changes back and report progress.
    ''' </summary>
    Public MustInherit Class DataManager_Base

        Public _strConnectionString As String

        ''' <summary>Progress of an update, in percent (0-100).</summary>
        Public Event Update_ProgressChanged(ByVal 進捗 As Integer)

        Protected Sub New(ByVal strConnectionString As String)
            _strConnectionString = strConnectionString
        End Sub

        Protected Sub OnUpdate_ProgressChanged(ByVal 進捗 As Integer)
            RaiseEvent Update_ProgressChanged(進捗)
        End Sub

        Protected Function NewConnection() As OleDbConnection
            Return New OleDbConnection(_strConnectionString)
        End Function

        Protected Shared Function NewCommand(ByVal sql As String, ByVal cn As OleDbConnection, ByVal values As Object()) As OleDbCommand
            Dim cmd As New OleDbCommand(sql, cn)
            If values IsNot Nothing Then
                For i As Integer = 0 To values.Length - 1
                    Dim v As Object = values(i)
                    If v Is Nothing Then v = DBNull.Value
                    cmd.Parameters.Add(New OleDbParameter("p" & i.ToString(), v))
                Next
            End If
            Return cmd
        End Function

        ''' <summary>
        ''' SELECT * FROM [table] [WHERE where] [ORDER BY orderBy] into the table. The where text uses ?
        ''' for each value. With blnClear the table is emptied first (as a table adapter's Fill does).
        ''' </summary>
        Protected Function FillTable(ByVal table As DataTable, ByVal where As String, ByVal orderBy As String, ByVal blnClear As Boolean, ByVal ParamArray values As Object()) As Boolean
            Dim sql As String = "SELECT * FROM [" & table.TableName & "]"
            If Not String.IsNullOrEmpty(where) Then sql &= " WHERE " & where
            If Not String.IsNullOrEmpty(orderBy) Then sql &= " ORDER BY " & orderBy
            Using cn As OleDbConnection = NewConnection()
                Using da As New OleDbDataAdapter(NewCommand(sql, cn, values))
                    Dim enforce As Boolean = False
                    If table.DataSet IsNot Nothing Then
                        enforce = table.DataSet.EnforceConstraints
                        table.DataSet.EnforceConstraints = False
                    End If
                    Try
                        If blnClear Then table.Clear()
                        da.Fill(table)
                    Finally
                        If table.DataSet IsNot Nothing Then table.DataSet.EnforceConstraints = enforce
                    End Try
                End Using
            End Using
            Return True
        End Function

        ''' <summary>Runs a statement (DELETE/UPDATE/INSERT) with ? values; gives the rows it touched.</summary>
        Protected Function ExecuteSql(ByVal sql As String, ByVal ParamArray values As Object()) As Integer
            Using cn As OleDbConnection = NewConnection()
                cn.Open()
                Using cmd As OleDbCommand = NewCommand(sql, cn, values)
                    Return cmd.ExecuteNonQuery()
                End Using
            End Using
        End Function

        ''' <summary>Reads one value (SELECT ...) with ? values.</summary>
        Protected Function ScalarSql(ByVal sql As String, ByVal ParamArray values As Object()) As Object
            Using cn As OleDbConnection = NewConnection()
                cn.Open()
                Using cmd As OleDbCommand = NewCommand(sql, cn, values)
                    Return cmd.ExecuteScalar()
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Rows of the table (not deleted) that match, in table order. When none matches and a
        ''' where text is given, the matching rows are loaded from the database first.
        ''' </summary>
        Protected Function SelectRows(Of TRow As DataRow)(ByVal table As DataTable, ByVal match As Func(Of TRow, Boolean), ByVal where As String, ByVal ParamArray values As Object()) As List(Of TRow)
            Dim lst As List(Of TRow) = InMemory(Of TRow)(table, match)
            If lst.Count = 0 AndAlso where IsNot Nothing AndAlso Not String.IsNullOrEmpty(_strConnectionString) Then
                FillTable(table, where, Nothing, False, values)
                lst = InMemory(Of TRow)(table, match)
            End If
            Return lst
        End Function

        Protected Shared Function InMemory(Of TRow As DataRow)(ByVal table As DataTable, ByVal match As Func(Of TRow, Boolean)) As List(Of TRow)
            Dim lst As New List(Of TRow)
            For Each r As DataRow In table.Rows
                If r.RowState = DataRowState.Deleted OrElse r.RowState = DataRowState.Detached Then Continue For
                If match(CType(r, TRow)) Then lst.Add(CType(r, TRow))
            Next
            Return lst
        End Function

        ''' <summary>Value of a column, or Nothing when the row holds DBNull (for comparisons).</summary>
        Protected Shared Function V(ByVal row As DataRow, ByVal column As String) As Object
            If Not row.Table.Columns.Contains(column) OrElse row.IsNull(column) Then Return Nothing
            Return row(column)
        End Function

        Protected Shared Function Eq(ByVal row As DataRow, ByVal column As String, ByVal value As Object) As Boolean
            Dim x As Object = V(row, column)
            If x Is Nothing OrElse value Is Nothing Then Return x Is Nothing AndAlso value Is Nothing
            If TypeOf x Is String OrElse TypeOf value Is String Then Return CStr(x) = CStr(value)
            If TypeOf x Is Date OrElse TypeOf value Is Date Then Return CDate(x) = CDate(value)
            Return CDec(x) = CDec(value)
        End Function

        ''' <summary>Between: D000 (start) on or before the date and D001 (end) on or after it.</summary>
        Protected Shared Function InPeriod(ByVal row As DataRow, ByVal dat開始以前 As Date, ByVal dat終了以後 As Date) As Boolean
            Dim i0 As Integer = FindColumn(row.Table, "D000")
            Dim i1 As Integer = FindColumn(row.Table, "D001")
            Dim d0 As Object = If(i0 < 0, Nothing, V(row, row.Table.Columns(i0).ColumnName))
            Dim d1 As Object = If(i1 < 0, Nothing, V(row, row.Table.Columns(i1).ColumnName))
            If d0 IsNot Nothing AndAlso CDate(d0) > dat開始以前 Then Return False
            If d1 IsNot Nothing AndAlso CDate(d1) < dat終了以後 Then Return False
            Return True
        End Function

        ''' <summary>Index of the first column whose name is the code (L000, A001...) or starts with it
        ''' (also with the table name in front, as T182_L000_...); -1 when there is none.</summary>
        Protected Shared Function FindColumn(ByVal table As DataTable, ByVal code As String) As Integer
            For i As Integer = 0 To table.Columns.Count - 1
                If NameMatches(table.Columns(i).ColumnName, table.TableName, code) Then Return i
            Next
            Return -1
        End Function

        Private Shared Function NameMatches(ByVal name As String, ByVal tableName As String, ByVal code As String) As Boolean
            Return name = code OrElse name.StartsWith(code & "_") OrElse name.StartsWith(tableName & "_" & code & "_")
        End Function

        Private Shared ReadOnly _dbColumns As New Dictionary(Of String, List(Of String))

        ''' <summary>Column names of the database table (read once per connection string and table).</summary>
        Protected Function DbColumns(ByVal tableName As String) As List(Of String)
            Dim key As String = _strConnectionString & "|" & tableName
            SyncLock _dbColumns
                If _dbColumns.ContainsKey(key) Then Return _dbColumns(key)
            End SyncLock
            Dim lst As New List(Of String)
            Using cn As OleDbConnection = NewConnection()
                Using da As New OleDbDataAdapter("SELECT * FROM [" & tableName & "] WHERE 1 = 0", cn)
                    Dim dt As New DataTable
                    da.FillSchema(dt, SchemaType.Source)
                    For Each c As DataColumn In dt.Columns
                        lst.Add(c.ColumnName)
                    Next
                End Using
            End Using
            SyncLock _dbColumns
                _dbColumns(key) = lst
            End SyncLock
            Return lst
        End Function

        ''' <summary>Full name of the column for a code: from the DataSet table, else from the database table.</summary>
        Protected Function Col(ByVal table As DataTable, ByVal code As String) As String
            Dim i As Integer = FindColumn(table, code)
            If i >= 0 Then Return table.Columns(i).ColumnName
            For Each n As String In DbColumns(table.TableName)
                If NameMatches(n, table.TableName, code) Then Return n
            Next
            Throw New ArgumentException("テーブル " & table.TableName & " に列 " & code & " がありません。")
        End Function

        ''' <summary>[column] = ? AND ... for the given codes.</summary>
        Protected Function WhereOf(ByVal table As DataTable, ByVal ParamArray codes As String()) As String
            Dim parts As New List(Of String)
            For Each c As String In codes
                parts.Add("[" & Col(table, c) & "] = ?")
            Next
            Return String.Join(" AND ", parts)
        End Function

        ''' <summary>
        ''' Writes the table's added, changed and deleted rows back (commands built by an
        ''' OleDbCommandBuilder over the database table) and accepts them. Progress goes out as
        ''' Update_ProgressChanged.
        ''' </summary>
        Protected Function UpdateTable(ByVal table As DataTable) As Boolean
            Dim changes As DataRow() = table.Select("", "", DataViewRowState.Added Or DataViewRowState.ModifiedCurrent Or DataViewRowState.Deleted)
            If changes.Length = 0 Then
                OnUpdate_ProgressChanged(100)
                Return True
            End If
            Using cn As OleDbConnection = NewConnection()
                Using da As New OleDbDataAdapter("SELECT * FROM [" & table.TableName & "]", cn)
                    Using cb As New OleDbCommandBuilder(da)
                        cb.QuotePrefix = "["
                        cb.QuoteSuffix = "]"
                        Dim done As Integer = 0
                        AddHandler da.RowUpdated, Sub(s, e)
                                                      done += 1
                                                      OnUpdate_ProgressChanged(CInt(done * 100 / changes.Length))
                                                  End Sub
                        da.Update(changes)
                    End Using
                End Using
            End Using
            Return True
        End Function

        ''' <summary>
        ''' Writes only the given columns of the changed rows (UPDATE ... SET cols WHERE keys), then
        ''' accepts those rows.
        ''' </summary>
        Protected Function UpdateColumns(ByVal table As DataTable, ByVal keyCodes As String(), ByVal setCodes As String()) As Boolean
            Dim changes As DataRow() = table.Select("", "", DataViewRowState.ModifiedCurrent)
            If changes.Length = 0 Then
                OnUpdate_ProgressChanged(100)
                Return True
            End If
            Dim setCols As String() = setCodes.Select(Function(c) Col(table, c)).ToArray()
            Dim keyCols As String() = keyCodes.Select(Function(c) Col(table, c)).ToArray()
            Dim sql As String = "UPDATE [" & table.TableName & "] SET " & String.Join(", ", setCols.Select(Function(c) "[" & c & "] = ?")) &
                                " WHERE " & String.Join(" AND ", keyCols.Select(Function(c) "[" & c & "] = ?"))
            Using cn As OleDbConnection = NewConnection()
                cn.Open()
                Using tr As OleDbTransaction = cn.BeginTransaction()
                    Dim n As Integer = 0
                    For Each r As DataRow In changes
                        Dim values As New List(Of Object)
                        For Each c As String In setCols
                            values.Add(r(c))
                        Next
                        For Each c As String In keyCols
                            values.Add(r(c, DataRowVersion.Original))
                        Next
                        Using cmd As OleDbCommand = NewCommand(sql, cn, values.ToArray())
                            cmd.Transaction = tr
                            cmd.ExecuteNonQuery()
                        End Using
                        n += 1
                        OnUpdate_ProgressChanged(CInt(n * 100 / changes.Length))
                    Next
                    tr.Commit()
                End Using
            End Using
            For Each r As DataRow In changes
                r.AcceptChanges()
            Next
            Return True
        End Function

        ''' <summary>A test that the row's columns (by code: L000, A001...) hold the values.</summary>
        Protected Function Matcher(ByVal table As DataTable, ByVal codes As String(), ByVal values As Object()) As Func(Of DataRow, Boolean)
            Dim cols As String() = codes.Select(Function(c) Col(table, c)).ToArray()
            Return Function(r As DataRow)
                       For i As Integer = 0 To cols.Length - 1
                           If Not Eq(r, cols(i), values(i)) Then Return False
                       Next
                       Return True
                   End Function
        End Function

        ''' <summary>Rows whose columns (by code) hold the values; loaded from the database when none is in memory.</summary>
        Protected Function Lookup(Of TRow As DataRow)(ByVal table As DataTable, ByVal codes As String(), ByVal ParamArray values As Object()) As List(Of TRow)
            Dim m As Func(Of DataRow, Boolean) = Matcher(table, codes, values)
            Return SelectRows(Of TRow)(table, Function(r As TRow) m(r), WhereOf(table, codes), values)
        End Function

        ''' <summary>The rows Lookup gives; Nothing on an error (Run logs it).</summary>
        Protected Function FoundRows(Of TRow As DataRow)(ByVal table As DataTable, ByVal codes As String(), ByVal ParamArray values As Object()) As List(Of TRow)
            Dim lst As List(Of TRow) = Nothing
            If Not Run(Function()
                           lst = Lookup(Of TRow)(table, codes, values)
                           Return True
                       End Function) Then Return Nothing
            Return lst
        End Function

        ''' <summary>The first row Lookup gives (row unchanged on an error); False when there is none.</summary>
        Protected Function FirstRow(Of TRow As DataRow)(ByVal table As DataTable, ByRef row As TRow, ByVal codes As String(), ByVal ParamArray values As Object()) As Boolean
            Dim lst As List(Of TRow) = FoundRows(Of TRow)(table, codes, values)
            If lst Is Nothing Then Return False
            row = lst.FirstOrDefault()
            Return row IsNot Nothing
        End Function

        ''' <summary>FillTable with [col] = ? conditions for the codes.</summary>
        Protected Function FillBy(ByVal table As DataTable, ByVal codes As String(), ByVal blnClear As Boolean, ByVal ParamArray values As Object()) As Boolean
            Return FillTable(table, If(codes.Length = 0, Nothing, WhereOf(table, codes)), Nothing, blnClear, values)
        End Function

        ''' <summary>Runs the work; an exception is traced and gives False (the callers test the result).</summary>
        Protected Shared Function Run(ByVal work As Func(Of Boolean)) As Boolean
            Try
                Return work()
            Catch ex As Exception
                Trace.WriteLine(ex.ToString())
                Return False
            End Try
        End Function

        ''' <summary>DELETE FROM [table] WHERE where, and the same rows out of the DataSet table.</summary>
        Protected Function DeleteRows(ByVal table As DataTable, ByVal match As Func(Of DataRow, Boolean), ByVal where As String, ByVal ParamArray values As Object()) As Boolean
            ExecuteSql("DELETE FROM [" & table.TableName & "] WHERE " & where, values)
            For Each r As DataRow In InMemory(Of DataRow)(table, match)
                table.Rows.Remove(r)
            Next
            Return True
        End Function

    End Class

End Namespace
