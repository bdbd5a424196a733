' Typed DataSet DataSet_Gakusyu: the tables, columns and members the program uses (plain form of a
' Visual Studio typed DataSet). Filled and saved through DataManager_* (System.Data.OleDb).
Namespace H2Classes.Model

    <Global.System.Serializable(), Global.System.ComponentModel.DesignerCategoryAttribute("code")>
    Partial Public Class DataSet_Gakusyu
        Inherits Global.System.Data.DataSet

        ''' <summary>
        ''' These fields back the T304 and T330 properties. InitClass creates the tables, and
        ''' InitVars re-reads them from Tables by name.
        ''' </summary>
        Private tableT304 As T304DataTable
        Private tableT330 As T330DataTable

        ''' <summary>
        ''' Tables and columns are built between BeginInit and EndInit, so the DataSet is in its
        ''' initializing state while InitClass runs.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Returns the cached field rather than looking in Tables, so it is only as current as the
        ''' last InitClass or InitVars. After a copy that lacks a table named T304, it returns
        ''' Nothing.
        ''' </summary>
        Public ReadOnly Property T304() As T304DataTable
            Get
                Return Me.tableT304
            End Get
        End Property

        ''' <summary>
        ''' Uses the same caching as T304, for the table named T330.
        ''' </summary>
        Public ReadOnly Property T330() As T330DataTable
            Get
                Return Me.tableT330
            End Get
        End Property

        ''' <summary>
        ''' The base Clone builds a new DataSet_Gakusyu carrying this schema. InitVars then re-reads
        ''' the fields from the copy's own Tables, so the copy's T304 and T330 properties return its
        ''' own tables.
        ''' </summary>
        Public Overrides Function Clone() As Global.System.Data.DataSet
            Dim cln As DataSet_Gakusyu = CType(MyBase.Clone(), DataSet_Gakusyu)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' Runs the same three steps as the constructor when System.Data asks the derived DataSet
        ''' to build its tables.
        ''' </summary>
        Protected Overrides Sub InitializeDerivedDataSet()
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Friend, so Clone can call it. A table missing from Tables leaves its field Nothing and
        ''' is skipped; otherwise that table also re-reads its own column fields.
        ''' </summary>
        Friend Sub InitVars()
            Me.tableT304 = CType(MyBase.Tables("T304"), T304DataTable)
            If Me.tableT304 IsNot Nothing Then Me.tableT304.InitVars()
            Me.tableT330 = CType(MyBase.Tables("T330"), T330DataTable)
            If Me.tableT330 IsNot Nothing Then Me.tableT330.InitVars()
        End Sub

        Private Sub InitClass()
            Me.DataSetName = "DataSet_Gakusyu"
            ' With EnforceConstraints False, System.Data enforces no unique or foreign-key
            ' constraints here. None are defined anyway: no primary keys and no relations are
            ' created.
            Me.EnforceConstraints = False
            ' Tables are added in the order T304, then T330. Their names come from each table's
            ' constructor and are the names InitVars looks up.
            Me.tableT304 = New T304DataTable()
            MyBase.Tables.Add(Me.tableT304)
            Me.tableT330 = New T330DataTable()
            MyBase.Tables.Add(Me.tableT330)
        End Sub

        ''' <summary>
        ''' Signature shared by the four typed T304 row events.
        ''' </summary>
        Public Delegate Sub T304RowChangeEventHandler(ByVal sender As Object, ByVal e As T304RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T304DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T304Row)

            ''' <summary>
            ''' Cached column objects. InitClass sets them for a new table and InitVars for a copied
            ''' or deserialized one, and the typed row properties read and write through them.
            ''' </summary>
            Private columnB000_制御 As Global.System.Data.DataColumn
            Private columnI010_Key As Global.System.Data.DataColumn
            Private columnL000_年度 As Global.System.Data.DataColumn
            Private columnL001_No As Global.System.Data.DataColumn
            Private columnL010_Col As Global.System.Data.DataColumn
            Private columnL011_Row As Global.System.Data.DataColumn
            Private columnI000_区分 As Global.System.Data.DataColumn
            Private columnL002_階層ID As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                ' TableName is set before InitClass, so the table is already named T304 when its
                ' columns are added and when the DataSet adds it.
                Me.TableName = "T304"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            ''' <summary>
            ''' The columns come back from the serialized data, so only InitVars runs to bind the
            ''' fields by name. Calling InitClass here would try to add column names that already
            ''' exist, which DataColumnCollection rejects.
            ''' </summary>
            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            ''' <summary>
            ''' The column properties expose the cached DataColumn objects. Each is Nothing if
            ''' InitVars ran on a table without that column name.
            ''' </summary>
            Public ReadOnly Property B000_制御Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnB000_制御
                End Get
            End Property

            Public ReadOnly Property I010_KeyColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI010_Key
                End Get
            End Property

            Public ReadOnly Property L000_年度Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL000_年度
                End Get
            End Property

            Public ReadOnly Property L001_NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL001_No
                End Get
            End Property

            Public ReadOnly Property L010_ColColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL010_Col
                End Get
            End Property

            Public ReadOnly Property L011_RowColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL011_Row
                End Get
            End Property

            Public ReadOnly Property I000_区分Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI000_区分
                End Get
            End Property

            Public ReadOnly Property L002_階層IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL002_階層ID
                End Get
            End Property

            ''' <summary>
            ''' Rows.Count includes rows marked Deleted that have not yet been accepted, so it can
            ''' exceed the number of rows whose values can be read.
            ''' </summary>
            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            ''' <summary>
            ''' The index goes straight to Rows, which rejects negatives and values at or past
            ''' Count. The cast succeeds because NewRowFromBuilder makes every row of this table a
            ''' T304Row.
            ''' </summary>
            Default Public ReadOnly Property Item(ByVal index As Integer) As T304Row
                Get
                    Return CType(Me.Rows(index), T304Row)
                End Get
            End Property

            ''' <summary>
            ''' Makes For Each over the table yield T304Row. Deleted rows are included, and reading
            ''' their values through the typed properties throws.
            ''' </summary>
            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T304Row) Implements Global.System.Collections.Generic.IEnumerable(Of T304Row).GetEnumerator
                Return Me.Rows.Cast(Of T304Row)().GetEnumerator()
            End Function

            ''' <summary>
            ''' The non-generic enumerator forwards to the typed one, so both visit the same rows.
            ''' </summary>
            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            ''' <summary>
            ''' Raised from the OnRow overrides after the base handlers, carrying the row cast to
            ''' T304Row and the DataRowAction.
            ''' </summary>
            Public Event T304RowChanging As T304RowChangeEventHandler
            Public Event T304RowChanged As T304RowChangeEventHandler
            Public Event T304RowDeleting As T304RowChangeEventHandler
            Public Event T304RowDeleted As T304RowChangeEventHandler

            ''' <summary>
            ''' Rows.Add takes a detached row made by this table. The row becomes part of the table
            ''' with state Added.
            ''' </summary>
            Public Overloads Sub AddT304Row(ByVal row As T304Row)
                Me.Rows.Add(row)
            End Sub

            ''' <summary>
            ''' NewRow calls NewRowFromBuilder, which is why the cast holds. The row stays detached
            ''' until AddT304Row, and each column starts as DBNull because no default values are
            ''' set.
            ''' </summary>
            Public Function NewT304Row() As T304Row
                Return CType(Me.NewRow(), T304Row)
            End Function

            ''' <summary>
            ''' Rows.Remove takes the row out of the table at once instead of marking it Deleted, so
            ''' no deleted row remains in the table to record the removal.
            ''' </summary>
            Public Sub RemoveT304Row(ByVal row As T304Row)
                Me.Rows.Remove(row)
            End Sub

            ''' <summary>
            ''' As with the DataSet, the base copy needs InitVars so the column fields point at the
            ''' copy's own columns instead of staying Nothing.
            ''' </summary>
            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T304DataTable = CType(MyBase.Clone(), T304DataTable)
                cln.InitVars()
                Return cln
            End Function

            ''' <summary>
            ''' Gives System.Data a new T304DataTable whenever it copies this table, so copies keep
            ''' the typed class.
            ''' </summary>
            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T304DataTable()
            End Function

            ''' <summary>
            ''' Looks up columns by exact name. A name missing from Columns yields Nothing for that
            ''' field.
            ''' </summary>
            Friend Sub InitVars()
                Me.columnB000_制御 = MyBase.Columns("B000_制御")
                Me.columnI010_Key = MyBase.Columns("I010_Key")
                Me.columnL000_年度 = MyBase.Columns("L000_年度")
                Me.columnL001_No = MyBase.Columns("L001_No")
                Me.columnL010_Col = MyBase.Columns("L010_Col")
                Me.columnL011_Row = MyBase.Columns("L011_Row")
                Me.columnI000_区分 = MyBase.Columns("I000_区分")
                Me.columnL002_階層ID = MyBase.Columns("L002_階層ID")
            End Sub

            ''' <summary>
            ''' Each column is created with its .NET type and added in this order, which is also the
            ''' ItemArray order: B000_制御 Byte, I010_Key Int16, L000_年度 Int32, L001_No Int32,
            ''' L010_Col Int32, L011_Row Int32, I000_区分 Int16, L002_階層ID Int32. The names must stay
            ''' equal to the strings in InitVars.
            ''' </summary>
            Private Sub InitClass()
                Me.columnB000_制御 = New Global.System.Data.DataColumn("B000_制御", GetType(Global.System.Byte), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnB000_制御)
                Me.columnI010_Key = New Global.System.Data.DataColumn("I010_Key", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI010_Key)
                Me.columnL000_年度 = New Global.System.Data.DataColumn("L000_年度", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL000_年度)
                Me.columnL001_No = New Global.System.Data.DataColumn("L001_No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL001_No)
                Me.columnL010_Col = New Global.System.Data.DataColumn("L010_Col", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL010_Col)
                Me.columnL011_Row = New Global.System.Data.DataColumn("L011_Row", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL011_Row)
                Me.columnI000_区分 = New Global.System.Data.DataColumn("I000_区分", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI000_区分)
                Me.columnL002_階層ID = New Global.System.Data.DataColumn("L002_階層ID", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL002_階層ID)
            End Sub

            ''' <summary>
            ''' Every row this table creates is built here as a T304Row, which is why the casts in
            ''' NewT304Row, Item, GetEnumerator and the event overrides succeed.
            ''' </summary>
            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T304Row(builder)
            End Function

            ''' <summary>
            ''' Tells System.Data which row class this table uses.
            ''' </summary>
            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T304Row)
            End Function

            ''' <summary>
            ''' The base handlers run first, then the typed event; the other three overrides follow
            ''' the same order.
            ''' </summary>
            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T304RowChanged(Me, New T304RowChangeEvent(CType(e.Row, T304Row), e.Action))
            End Sub

            ''' <summary>
            ''' RowChanging is raised before the change is applied, so handlers see the row as it
            ''' was before the new value is committed.
            ''' </summary>
            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T304RowChanging(Me, New T304RowChangeEvent(CType(e.Row, T304Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T304RowDeleted(Me, New T304RowChangeEvent(CType(e.Row, T304Row), e.Action))
            End Sub

            ''' <summary>
            ''' Deleting is raised before a row is marked Deleted and Deleted afterwards, so only a
            ''' Deleting handler can still read the row's values.
            ''' </summary>
            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T304RowDeleting(Me, New T304RowChangeEvent(CType(e.Row, T304Row), e.Action))
            End Sub

        End Class

        Partial Public Class T304Row
            Inherits Global.System.Data.DataRow

            ''' <summary>
            ''' The owning table, cached once so each property reaches its column object without
            ''' casting Me.Table on every access.
            ''' </summary>
            Private tableT304 As T304DataTable

            ''' <summary>
            ''' Friend, so rows are built only inside this assembly, in practice through the table's
            ''' NewRowFromBuilder.
            ''' </summary>
            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT304 = CType(Me.Table, T304DataTable)
            End Sub

            ''' <summary>
            ''' The getter casts the stored value to Byte. A DBNull value fails the cast and is
            ''' rethrown as StrongTypingException, whose message names the column as DBNull, so call
            ''' IsB000_制御Null first.
            ''' </summary>
            Public Property B000_制御() As Byte
                Get
                    Try
                        Return CType(Me(Me.tableT304.B000_制御Column), Byte)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T304' にある列 'B000_制御' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Byte)
                    ' The setter stores the Byte as given. The parameter type alone keeps the
                    ' value within 0 to 255.
                    Me(Me.tableT304.B000_制御Column) = value
                End Set
            End Property

            ''' <summary>
            ''' An Int16 column, read and written as Short in the range -32768 to 32767. The same
            ''' DBNull rule as B000_制御 applies.
            ''' </summary>
            Public Property I010_Key() As Short
                Get
                    Try
                        Return CType(Me(Me.tableT304.I010_KeyColumn), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T304' にある列 'I010_Key' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableT304.I010_KeyColumn) = value
                End Set
            End Property

            Public Property L000_年度() As Integer
                Get
                    ' Only InvalidCastException is turned into StrongTypingException. Other
                    ' failures, such as reading a Deleted row, pass through unchanged.
                    Try
                        Return CType(Me(Me.tableT304.L000_年度Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T304' にある列 'L000_年度' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT304.L000_年度Column) = value
                End Set
            End Property

            Public Property L001_No() As Integer
                Get
                    ' The message text is fixed per property and names table T304 and the column,
                    ' which identifies the null column in a stack trace.
                    Try
                        Return CType(Me(Me.tableT304.L001_NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T304' にある列 'L001_No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT304.L001_NoColumn) = value
                End Set
            End Property

            ''' <summary>
            ''' L010_Col and L011_Row are two separate Int32 columns that can each be null on its
            ''' own. Check both Null methods before reading the pair.
            ''' </summary>
            Public Property L010_Col() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT304.L010_ColColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T304' にある列 'L010_Col' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT304.L010_ColColumn) = value
                End Set
            End Property

            Public Property L011_Row() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT304.L011_RowColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T304' にある列 'L011_Row' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    ' Assigning to a detached row only fills that row. It joins the table once it
                    ' is passed to AddT304Row.
                    Me(Me.tableT304.L011_RowColumn) = value
                End Set
            End Property

            ''' <summary>
            ''' Another Short property. A caller holding an Integer must convert it, and values
            ''' outside -32768 to 32767 fail that conversion with OverflowException.
            ''' </summary>
            Public Property I000_区分() As Short
                Get
                    Try
                        Return CType(Me(Me.tableT304.I000_区分Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T304' にある列 'I000_区分' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableT304.I000_区分Column) = value
                End Set
            End Property

            ''' <summary>
            ''' L002_階層ID is the last column created, so it is the last element of ItemArray.
            ''' </summary>
            Public Property L002_階層ID() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT304.L002_階層IDColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T304' にある列 'L002_階層ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT304.L002_階層IDColumn) = value
                End Set
            End Property

            ''' <summary>
            ''' Returns True when the stored value is DBNull. A row fresh from NewT304Row gives True
            ''' for every column until each is set.
            ''' </summary>
            Public Function IsB000_制御Null() As Boolean
                Return Me.IsNull(Me.tableT304.B000_制御Column)
            End Function

            ''' <summary>
            ''' Writes DBNull.Value, after which IsB000_制御Null returns True and the getter throws.
            ''' This is the only way to clear the column, since the property setter accepts only a
            ''' Byte.
            ''' </summary>
            Public Sub SetB000_制御Null()
                Me(Me.tableT304.B000_制御Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI010_KeyNull() As Boolean
                Return Me.IsNull(Me.tableT304.I010_KeyColumn)
            End Function

            Public Sub SetI010_KeyNull()
                Me(Me.tableT304.I010_KeyColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL000_年度Null() As Boolean
                Return Me.IsNull(Me.tableT304.L000_年度Column)
            End Function

            Public Sub SetL000_年度Null()
                Me(Me.tableT304.L000_年度Column) = Global.System.Convert.DBNull
            End Sub

            ''' <summary>
            ''' Should be checked before L001_No is read, as with every Int32 property here, since
            ''' none of these columns has a non-null default.
            ''' </summary>
            Public Function IsL001_NoNull() As Boolean
                Return Me.IsNull(Me.tableT304.L001_NoColumn)
            End Function

            Public Sub SetL001_NoNull()
                Me(Me.tableT304.L001_NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL010_ColNull() As Boolean
                Return Me.IsNull(Me.tableT304.L010_ColColumn)
            End Function

            Public Sub SetL010_ColNull()
                Me(Me.tableT304.L010_ColColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL011_RowNull() As Boolean
                Return Me.IsNull(Me.tableT304.L011_RowColumn)
            End Function

            Public Sub SetL011_RowNull()
                Me(Me.tableT304.L011_RowColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI000_区分Null() As Boolean
                Return Me.IsNull(Me.tableT304.I000_区分Column)
            End Function

            Public Sub SetI000_区分Null()
                Me(Me.tableT304.I000_区分Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL002_階層IDNull() As Boolean
                Return Me.IsNull(Me.tableT304.L002_階層IDColumn)
            End Function

            ''' <summary>
            ''' On a row already in the table, writing DBNull counts as a change, so an Unchanged
            ''' row becomes Modified, just as with a property assignment.
            ''' </summary>
            Public Sub SetL002_階層IDNull()
                Me(Me.tableT304.L002_階層IDColumn) = Global.System.Convert.DBNull
            End Sub

        End Class

        ''' <summary>
        ''' Immutable event data: the row and action are fixed in the constructor and can only be
        ''' read afterwards.
        ''' </summary>
        Public Class T304RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T304Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T304Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T304Row
                Get
                    Return Me.eventRow
                End Get
            End Property
            ''' <summary>
            ''' The DataRowAction tells handlers what happened to the row, such as Add, Change or
            ''' Delete.
            ''' </summary>
            Public ReadOnly Property Action() As Global.System.Data.DataRowAction
                Get
                    Return Me.eventAction
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Counterpart of T304RowChangeEventHandler for the four T330 events.
        ''' </summary>
        Public Delegate Sub T330RowChangeEventHandler(ByVal sender As Object, ByVal e As T330RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T330DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T330Row)

            ''' <summary>
            ''' Cached column objects for T330, set in InitClass or InitVars exactly as for T304.
            ''' </summary>
            Private columnB000_制御 As Global.System.Data.DataColumn
            Private columnM900_M_予備1 As Global.System.Data.DataColumn
            Private columnS005_キー名 As Global.System.Data.DataColumn
            Private columnI000_Index As Global.System.Data.DataColumn
            Private columnA000_Form As Global.System.Data.DataColumn
            Private columnA001_KeyName As Global.System.Data.DataColumn
            Private columnL000_領域区分 As Global.System.Data.DataColumn
            Private columnM010_値 As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                ' The table is named T330 before its columns are added. This is the name the
                ' DataSet's InitVars looks up.
                Me.TableName = "T330"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            ''' <summary>
            ''' As for T304, deserialization restores the columns, so only InitVars runs to rebind
            ''' the fields.
            ''' </summary>
            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property B000_制御Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnB000_制御
                End Get
            End Property

            Public ReadOnly Property M900_M_予備1Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM900_M_予備1
                End Get
            End Property

            Public ReadOnly Property S005_キー名Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnS005_キー名
                End Get
            End Property

            Public ReadOnly Property I000_IndexColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI000_Index
                End Get
            End Property

            Public ReadOnly Property A000_FormColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA000_Form
                End Get
            End Property

            Public ReadOnly Property A001_KeyNameColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA001_KeyName
                End Get
            End Property

            Public ReadOnly Property L000_領域区分Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL000_領域区分
                End Get
            End Property

            Public ReadOnly Property M010_値Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM010_値
                End Get
            End Property

            ''' <summary>
            ''' Includes rows marked Deleted that are not yet accepted, as in T304DataTable.
            ''' </summary>
            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As T330Row
                Get
                    Return CType(Me.Rows(index), T330Row)
                End Get
            End Property

            ''' <summary>
            ''' For Each yields T330Row, including deleted rows, whose typed values cannot be read.
            ''' </summary>
            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T330Row) Implements Global.System.Collections.Generic.IEnumerable(Of T330Row).GetEnumerator
                Return Me.Rows.Cast(Of T330Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T330RowChanging As T330RowChangeEventHandler
            Public Event T330RowChanged As T330RowChangeEventHandler
            Public Event T330RowDeleting As T330RowChangeEventHandler
            Public Event T330RowDeleted As T330RowChangeEventHandler

            Public Overloads Sub AddT330Row(ByVal row As T330Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT330Row() As T330Row
                Return CType(Me.NewRow(), T330Row)
            End Function

            ''' <summary>
            ''' Removes the row outright, with no Deleted state left behind, as RemoveT304Row does.
            ''' </summary>
            Public Sub RemoveT330Row(ByVal row As T330Row)
                Me.Rows.Remove(row)
            End Sub

            ''' <summary>
            ''' InitVars re-points the column fields at the copy's own columns.
            ''' </summary>
            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T330DataTable = CType(MyBase.Clone(), T330DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T330DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnB000_制御 = MyBase.Columns("B000_制御")
                Me.columnM900_M_予備1 = MyBase.Columns("M900_M_予備1")
                Me.columnS005_キー名 = MyBase.Columns("S005_キー名")
                Me.columnI000_Index = MyBase.Columns("I000_Index")
                Me.columnA000_Form = MyBase.Columns("A000_Form")
                Me.columnA001_KeyName = MyBase.Columns("A001_KeyName")
                Me.columnL000_領域区分 = MyBase.Columns("L000_領域区分")
                Me.columnM010_値 = MyBase.Columns("M010_値")
            End Sub

            ''' <summary>
            ''' Column order and types, which are also the ItemArray order: B000_制御 Byte, M900_M_予備1
            ''' String, S005_キー名 Single, I000_Index Int16, A000_Form String, A001_KeyName String,
            ''' L000_領域区分 Int32, M010_値 String.
            ''' </summary>
            Private Sub InitClass()
                Me.columnB000_制御 = New Global.System.Data.DataColumn("B000_制御", GetType(Global.System.Byte), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnB000_制御)
                Me.columnM900_M_予備1 = New Global.System.Data.DataColumn("M900_M_予備1", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM900_M_予備1)
                Me.columnS005_キー名 = New Global.System.Data.DataColumn("S005_キー名", GetType(Global.System.Single), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnS005_キー名)
                Me.columnI000_Index = New Global.System.Data.DataColumn("I000_Index", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI000_Index)
                Me.columnA000_Form = New Global.System.Data.DataColumn("A000_Form", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA000_Form)
                Me.columnA001_KeyName = New Global.System.Data.DataColumn("A001_KeyName", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA001_KeyName)
                Me.columnL000_領域区分 = New Global.System.Data.DataColumn("L000_領域区分", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL000_領域区分)
                Me.columnM010_値 = New Global.System.Data.DataColumn("M010_値", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM010_値)
            End Sub

            ''' <summary>
            ''' Every T330 row is built as T330Row, which is why the casts in Item, GetEnumerator
            ''' and the events succeed.
            ''' </summary>
            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T330Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T330Row)
            End Function

            ''' <summary>
            ''' Base handlers run before the typed T330 event, the same order as in T304DataTable.
            ''' </summary>
            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T330RowChanged(Me, New T330RowChangeEvent(CType(e.Row, T330Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T330RowChanging(Me, New T330RowChangeEvent(CType(e.Row, T330Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T330RowDeleted(Me, New T330RowChangeEvent(CType(e.Row, T330Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T330RowDeleting(Me, New T330RowChangeEvent(CType(e.Row, T330Row), e.Action))
            End Sub

        End Class

        Partial Public Class T330Row
            Inherits Global.System.Data.DataRow

            ''' <summary>
            ''' The owning table, cached at construction for column access.
            ''' </summary>
            Private tableT330 As T330DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT330 = CType(Me.Table, T330DataTable)
            End Sub

            Public Property B000_制御() As Byte
                Get
                    Try
                        ' Casts the stored value to Byte. DBNull is rethrown as
                        ' StrongTypingException naming table T330.
                        Return CType(Me(Me.tableT330.B000_制御Column), Byte)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T330' にある列 'B000_制御' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Byte)
                    Me(Me.tableT330.B000_制御Column) = value
                End Set
            End Property

            Public Property M900_M_予備1() As String
                Get
                    Try
                        ' For String columns the DBNull rule still applies: CType of DBNull to
                        ' String throws InvalidCastException, so a null reads as
                        ' StrongTypingException, not as Nothing or an empty string.
                        Return CType(Me(Me.tableT330.M900_M_予備1Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T330' にある列 'M900_M_予備1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT330.M900_M_予備1Column) = value
                End Set
            End Property

            ''' <summary>
            ''' The column holds a Single, so the getter returns a Single, and a DBNull raises
            ''' StrongTypingException like the other properties.
            ''' </summary>
            Public Property S005_キー名() As Single
                Get
                    Try
                        Return CType(Me(Me.tableT330.S005_キー名Column), Single)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T330' にある列 'S005_キー名' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Single)
                    Me(Me.tableT330.S005_キー名Column) = value
                End Set
            End Property

            ''' <summary>
            ''' An Int16 column read as Short, with values from -32768 to 32767.
            ''' </summary>
            Public Property I000_Index() As Short
                Get
                    Try
                        Return CType(Me(Me.tableT330.I000_IndexColumn), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T330' にある列 'I000_Index' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableT330.I000_IndexColumn) = value
                End Set
            End Property

            Public Property A000_Form() As String
                Get
                    Try
                        Return CType(Me(Me.tableT330.A000_FormColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T330' にある列 'A000_Form' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT330.A000_FormColumn) = value
                End Set
            End Property

            Public Property A001_KeyName() As String
                Get
                    Try
                        Return CType(Me(Me.tableT330.A001_KeyNameColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T330' にある列 'A001_KeyName' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT330.A001_KeyNameColumn) = value
                End Set
            End Property

            ''' <summary>
            ''' An Int32 column. Check IsL000_領域区分Null before reading.
            ''' </summary>
            Public Property L000_領域区分() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT330.L000_領域区分Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T330' にある列 'L000_領域区分' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT330.L000_領域区分Column) = value
                End Set
            End Property

            Public Property M010_値() As String
                Get
                    Try
                        ' Like M900_M_予備1, a null M010_値 throws instead of returning text, so test
                        ' IsM010_値Null first.
                        Return CType(Me(Me.tableT330.M010_値Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T330' にある列 'M010_値' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT330.M010_値Column) = value
                End Set
            End Property

            Public Function IsB000_制御Null() As Boolean
                Return Me.IsNull(Me.tableT330.B000_制御Column)
            End Function

            Public Sub SetB000_制御Null()
                Me(Me.tableT330.B000_制御Column) = Global.System.Convert.DBNull
            End Sub

            ''' <summary>
            ''' The check to use before reading M900_M_予備1, since that getter throws on DBNull
            ''' instead of returning an empty string.
            ''' </summary>
            Public Function IsM900_M_予備1Null() As Boolean
                Return Me.IsNull(Me.tableT330.M900_M_予備1Column)
            End Function

            Public Sub SetM900_M_予備1Null()
                Me(Me.tableT330.M900_M_予備1Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsS005_キー名Null() As Boolean
                Return Me.IsNull(Me.tableT330.S005_キー名Column)
            End Function

            Public Sub SetS005_キー名Null()
                Me(Me.tableT330.S005_キー名Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI000_IndexNull() As Boolean
                Return Me.IsNull(Me.tableT330.I000_IndexColumn)
            End Function

            Public Sub SetI000_IndexNull()
                Me(Me.tableT330.I000_IndexColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA000_FormNull() As Boolean
                Return Me.IsNull(Me.tableT330.A000_FormColumn)
            End Function

            Public Sub SetA000_FormNull()
                Me(Me.tableT330.A000_FormColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA001_KeyNameNull() As Boolean
                Return Me.IsNull(Me.tableT330.A001_KeyNameColumn)
            End Function

            Public Sub SetA001_KeyNameNull()
                Me(Me.tableT330.A001_KeyNameColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL000_領域区分Null() As Boolean
                Return Me.IsNull(Me.tableT330.L000_領域区分Column)
            End Function

            Public Sub SetL000_領域区分Null()
                Me(Me.tableT330.L000_領域区分Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM010_値Null() As Boolean
                Return Me.IsNull(Me.tableT330.M010_値Column)
            End Function

            ''' <summary>
            ''' Writes DBNull.Value, so IsM010_値Null returns True afterwards and the getter throws.
            ''' </summary>
            Public Sub SetM010_値Null()
                Me(Me.tableT330.M010_値Column) = Global.System.Convert.DBNull
            End Sub

        End Class

        ''' <summary>
        ''' Immutable event data for T330 events, built the same way as T304RowChangeEvent.
        ''' </summary>
        Public Class T330RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T330Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T330Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T330Row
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
