' Typed DataSet DataSet_Sys: the tables, columns and members the program uses (plain form of a
' Visual Studio typed DataSet). Filled and saved through DataManager_* (System.Data.OleDb).
Namespace H2Classes.Model

    <Global.System.Serializable(), Global.System.ComponentModel.DesignerCategoryAttribute("code")>
    Partial Public Class DataSet_Sys
        Inherits Global.System.Data.DataSet

        ''' <summary>
        ''' Cached reference to the S000 table, so callers get it typed without a lookup by name;
        ''' InitVars must refresh it whenever Tables is rebuilt, or the property returns a table the
        ''' DataSet no longer holds.
        ''' </summary>
        Private tableS000 As S000DataTable

        ''' <summary>
        ''' BeginInit and EndInit wrap the schema build so the table and its columns are added as
        ''' one initialisation step.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        Public ReadOnly Property S000() As S000DataTable
            Get
                Return Me.tableS000
            End Get
        End Property

        ''' <summary>
        ''' The base clone copies the schema into a new instance; InitVars then looks the S000 table
        ''' up again by name, so the S000 property on the copy points at the copy's own table and
        ''' not at one left over from its construction.
        ''' </summary>
        Public Overrides Function Clone() As Global.System.Data.DataSet
            Dim cln As DataSet_Sys = CType(MyBase.Clone(), DataSet_Sys)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' Hook the DataSet base calls when it builds a derived DataSet; it creates the same schema
        ''' as the public constructor.
        ''' </summary>
        Protected Overrides Sub InitializeDerivedDataSet()
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Looking a table up by name in Tables yields Nothing when no such table is present, hence
        ''' the guard before the column fields are rebound.
        ''' </summary>
        Friend Sub InitVars()
            Me.tableS000 = CType(MyBase.Tables("S000"), S000DataTable)
            If Me.tableS000 IsNot Nothing Then Me.tableS000.InitVars()
        End Sub

        Private Sub InitClass()
            Me.DataSetName = "DataSet_Sys"
            ' With constraint checking off, rows are loaded and edited without constraint
            ' validation.
            Me.EnforceConstraints = False
            Me.tableS000 = New S000DataTable()
            MyBase.Tables.Add(Me.tableS000)
        End Sub

        ''' <summary>
        ''' Signature shared by all four typed row events of S000DataTable.
        ''' </summary>
        Public Delegate Sub S000RowChangeEventHandler(ByVal sender As Object, ByVal e As S000RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class S000DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of S000Row)

            ''' <summary>
            ''' Column fields are bound at construction by InitClass and rebound by name in InitVars
            ''' after cloning or deserialising; the row properties read through them.
            ''' </summary>
            Private columnA000_リンクテーブル名 As Global.System.Data.DataColumn
            Private columnA011_ファイル_MDB As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "S000"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            ''' <summary>
            ''' Deserialisation path: the base restores the columns from the stream, so only the
            ''' fields need binding, not InitClass; a column missing from the stream leaves its
            ''' field Nothing.
            ''' </summary>
            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property A000_リンクテーブル名Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA000_リンクテーブル名
                End Get
            End Property

            Public ReadOnly Property A011_ファイル_MDBColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA011_ファイル_MDB
                End Get
            End Property

            ''' <summary>
            ''' Counts every entry in Rows, including rows marked Deleted that stay until
            ''' AcceptChanges.
            ''' </summary>
            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            ''' <summary>
            ''' An index outside 0 to Count - 1 throws from the Rows collection.
            ''' </summary>
            Default Public ReadOnly Property Item(ByVal index As Integer) As S000Row
                Get
                    Return CType(Me.Rows(index), S000Row)
                End Get
            End Property

            ''' <summary>
            ''' The cast is applied lazily per row while enumerating; deleted rows are yielded too,
            ''' and reading their fields throws.
            ''' </summary>
            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of S000Row) Implements Global.System.Collections.Generic.IEnumerable(Of S000Row).GetEnumerator
                Return Me.Rows.Cast(Of S000Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event S000RowChanging As S000RowChangeEventHandler
            Public Event S000RowChanged As S000RowChangeEventHandler
            Public Event S000RowDeleting As S000RowChangeEventHandler
            Public Event S000RowDeleted As S000RowChangeEventHandler

            ''' <summary>
            ''' The row must come from NewS000Row on this table; a row already added to another
            ''' table is rejected by the Rows collection.
            ''' </summary>
            Public Overloads Sub AddS000Row(ByVal row As S000Row)
                Me.Rows.Add(row)
            End Sub

            ''' <summary>
            ''' NewRow goes through NewRowFromBuilder, so the result is always an S000Row, detached
            ''' until AddS000Row; its columns start as DBNull.
            ''' </summary>
            Public Function NewS000Row() As S000Row
                Return CType(Me.NewRow(), S000Row)
            End Function

            ''' <summary>
            ''' Rows.Remove deletes and accepts at once, so the row leaves no pending delete for a
            ''' later save to see.
            ''' </summary>
            Public Sub RemoveS000Row(ByVal row As S000Row)
                Me.Rows.Remove(row)
            End Sub

            ''' <summary>
            ''' As with the DataSet, the column fields are re-read by name so they point at the
            ''' clone's own columns.
            ''' </summary>
            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As S000DataTable = CType(MyBase.Clone(), S000DataTable)
                cln.InitVars()
                Return cln
            End Function

            ''' <summary>
            ''' Used by the base when it needs a new empty table of this type, for example in Clone,
            ''' so copies stay S000DataTable.
            ''' </summary>
            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New S000DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnA000_リンクテーブル名 = MyBase.Columns("A000_リンクテーブル名")
                Me.columnA011_ファイル_MDB = MyBase.Columns("A011_ファイル_MDB")
            End Sub

            ''' <summary>
            ''' Both columns are String with no default value, so unset fields hold DBNull.
            ''' </summary>
            Private Sub InitClass()
                Me.columnA000_リンクテーブル名 = New Global.System.Data.DataColumn("A000_リンクテーブル名", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA000_リンクテーブル名)
                Me.columnA011_ファイル_MDB = New Global.System.Data.DataColumn("A011_ファイル_MDB", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA011_ファイル_MDB)
            End Sub

            ''' <summary>
            ''' Makes every row this table creates an S000Row, which the casts in Item, the
            ''' enumerator and the event overrides depend on.
            ''' </summary>
            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New S000Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(S000Row)
            End Function

            ''' <summary>
            ''' The base raises the untyped event first; typed handlers then receive the same row
            ''' and action cast to S000Row.
            ''' </summary>
            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent S000RowChanged(Me, New S000RowChangeEvent(CType(e.Row, S000Row), e.Action))
            End Sub

            ''' <summary>
            ''' Raised before the change is committed, so a handler that throws here stops the
            ''' change.
            ''' </summary>
            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent S000RowChanging(Me, New S000RowChangeEvent(CType(e.Row, S000Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent S000RowDeleted(Me, New S000RowChangeEvent(CType(e.Row, S000Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent S000RowDeleting(Me, New S000RowChangeEvent(CType(e.Row, S000Row), e.Action))
            End Sub

        End Class

        Partial Public Class S000Row
            Inherits Global.System.Data.DataRow

            Private tableS000 As S000DataTable

            ''' <summary>
            ''' Table is the creating table, built through NewRowFromBuilder, so the cast to
            ''' S000DataTable holds for rows made there.
            ''' </summary>
            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableS000 = CType(Me.Table, S000DataTable)
            End Sub

            ''' <summary>
            ''' Reading a DBNull field fails the String cast and is rethrown as
            ''' StrongTypingException naming table and column; call IsA000_リンクテーブル名Null first.
            ''' Example: a fresh NewS000Row with no value set throws here.
            ''' </summary>
            Public Property A000_リンクテーブル名() As String
                Get
                    Try
                        Return CType(Me(Me.tableS000.A000_リンクテーブル名Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'S000' にある列 'A000_リンクテーブル名' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableS000.A000_リンクテーブル名Column) = value
                End Set
            End Property

            ''' <summary>
            ''' Same DBNull rule as A000_リンクテーブル名: check IsA011_ファイル_MDBNull before reading.
            ''' </summary>
            Public Property A011_ファイル_MDB() As String
                Get
                    Try
                        Return CType(Me(Me.tableS000.A011_ファイル_MDBColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'S000' にある列 'A011_ファイル_MDB' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableS000.A011_ファイル_MDBColumn) = value
                End Set
            End Property

            ''' <summary>
            ''' Returns True for the unset and DBNull cases where the typed getter would throw.
            ''' </summary>
            Public Function IsA000_リンクテーブル名Null() As Boolean
                Return Me.IsNull(Me.tableS000.A000_リンクテーブル名Column)
            End Function

            ''' <summary>
            ''' DBNull and not an empty string is the value the Is...Null checks detect.
            ''' </summary>
            Public Sub SetA000_リンクテーブル名Null()
                Me(Me.tableS000.A000_リンクテーブル名Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA011_ファイル_MDBNull() As Boolean
                Return Me.IsNull(Me.tableS000.A011_ファイル_MDBColumn)
            End Function

            Public Sub SetA011_ファイル_MDBNull()
                Me(Me.tableS000.A011_ファイル_MDBColumn) = Global.System.Convert.DBNull
            End Sub

        End Class

        ''' <summary>
        ''' Carries the typed row and the DataRowAction to handlers of the four S000 events; both
        ''' are fixed at construction.
        ''' </summary>
        Public Class S000RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As S000Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As S000Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As S000Row
                Get
                    Return Me.eventRow
                End Get
            End Property
            Public ReadOnly Property Action() As Global.System.Data.DataRowAction
                Get
                    Return Me.eventAction
                End Get
            End Property
        End Class

    End Class

End Namespace
