Namespace DORVEVIA.Maintenance
    ''' <summary>
    ''' The system database's (&lt;project_id&gt;sys.mdb) table Lock, whose column M010 holds the
    ''' name of the job that holds the lock (Nothing = free). Used by ct_Renkei
    ''' (Maintenance_Lock_Check/Lock/Unlock) and H2_ProtectFile (Lock/Unlock).
    ''' </summary>
    Public Class DataSetSys
        Inherits System.Data.DataSet

        ''' <summary>
        ''' Set only in the constructor through its backing field, so it is the same instance the
        ''' DataSet holds in Tables.
        ''' </summary>
        Public ReadOnly Property Lock As LockDataTable

        Public Sub New()
            DataSetName = "DataSetSys"
            _Lock = New LockDataTable
            Tables.Add(_Lock)
        End Sub

        Public Class LockDataTable
            Inherits System.Data.DataTable

            Public ReadOnly Property M010Column As System.Data.DataColumn

            Public Sub New()
                TableName = "Lock"
                ' The name must equal the database column so Fill maps the SELECT result onto this
                ' column instead of adding another.
                _M010Column = Columns.Add("M010", GetType(String))
            End Sub
        End Class
    End Class
End Namespace

Namespace DORVEVIA.Maintenance.DataSetSysTableAdapters
    ''' <summary>Reads and sets the lock of table Lock through My.Settings.ctsysConnectionString.</summary>
    Public Class LockTableAdapter
        ''' <summary>Lock names of the jobs of this program.</summary>
        Public Const MaintenanceLockName As String = "Download"
        Public Const ProtectfileLockName As String = "Protectfile"

        ''' <summary>
        ''' Read from the settings when the adapter is created; each method opens its own connection
        ''' from it, so a change applies to the next call.
        ''' </summary>
        Public Property ConnectionString As String = My.Settings.ctsysConnectionString

        ''' <summary>Fills the lock rows.</summary>
        Public Function FillByMaintenanceLock(ByVal dataTable As DataSetSys.LockDataTable) As Integer
            Using cn As New System.Data.OleDb.OleDbConnection(ConnectionString),
                  da As New System.Data.OleDb.OleDbDataAdapter("SELECT M010 FROM [Lock]", cn)
                ' The table has no primary key, so Fill would append; clearing first keeps only
                ' this read's rows.
                dataTable.Clear()
                Return da.Fill(dataTable)
            End Using
        End Function

        ''' <summary>
        ''' Test-and-set in one statement: only rows with M010 NULL take the name, so 0 comes back
        ''' when any job, this one included, already holds the lock. Example: with M010 = Download,
        ''' SetLock(Protectfile) returns 0.
        ''' </summary>
        Private Function SetLock(ByVal lockName As String) As Integer
            Using cn As New System.Data.OleDb.OleDbConnection(ConnectionString),
                  cmd As New System.Data.OleDb.OleDbCommand("UPDATE [Lock] SET M010 = ? WHERE M010 IS NULL", cn)
                ' OleDb binds ? placeholders by position, not by this name.
                cmd.Parameters.AddWithValue("M010", lockName)
                cn.Open()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>
        ''' Frees only a row holding exactly this name, so one job's unlock never releases another's
        ''' lock; 0 means this name did not hold it.
        ''' </summary>
        Private Function ClearLock(ByVal lockName As String) As Integer
            Using cn As New System.Data.OleDb.OleDbConnection(ConnectionString),
                  cmd As New System.Data.OleDb.OleDbCommand("UPDATE [Lock] SET M010 = NULL WHERE M010 = ?", cn)
                cmd.Parameters.AddWithValue("M010", lockName)
                cn.Open()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Public Function UpdateQueryMaintenanceLock() As Integer
            Return SetLock(MaintenanceLockName)
        End Function
        Public Function UpdateQueryMaintenanceUnlock() As Integer
            Return ClearLock(MaintenanceLockName)
        End Function
        Public Function UpdateQueryProtectfileLock() As Integer
            Return SetLock(ProtectfileLockName)
        End Function
        Public Function UpdateQueryProtectfileUnlock() As Integer
            Return ClearLock(ProtectfileLockName)
        End Function
    End Class
End Namespace
