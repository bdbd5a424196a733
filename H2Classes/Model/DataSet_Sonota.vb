' Typed DataSet DataSet_Sonota: the tables, columns and members the program uses (plain form of a
' Visual Studio typed DataSet). Filled and saved through DataManager_* (System.Data.OleDb).
Namespace H2Classes.Model

    <Global.System.Serializable(), Global.System.ComponentModel.DesignerCategoryAttribute("code")>
    Partial Public Class DataSet_Sonota
        Inherits Global.System.Data.DataSet

        ''' <summary>
        ''' Cached reference to the table that Tables holds under the name "T400". InitClass sets it
        ''' to a new table, and InitVars reads it again by name, so the T400 property returns the
        ''' same object the Tables collection holds.
        ''' </summary>
        Private tableT400 As T400DataTable
        ''' <summary>
        ''' Set the same way as tableT400, from InitClass or by looking up the name "T430" in
        ''' InitVars.
        ''' </summary>
        Private tableT430 As T430DataTable
        ''' <summary>
        ''' Set the same way as the other two table fields; the T436 table it points to is built
        ''' with no columns.
        ''' </summary>
        Private tableT436 As T436DataTable

        ''' <summary>
        ''' Builds the schema between BeginInit and EndInit. InitClass adds the tables in the order
        ''' T400, T430, T436, so a new instance starts with three empty tables and Tables(0) is
        ''' T400.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Returns the cached field instead of looking up Tables("T400"). After InitVars runs on a
        ''' dataset that has no table of that name, this returns Nothing.
        ''' </summary>
        Public ReadOnly Property T400() As T400DataTable
            Get
                Return Me.tableT400
            End Get
        End Property

        ''' <summary>
        ''' Like T400, this reads the cached field, so it can be Nothing if InitVars found no table
        ''' named "T430".
        ''' </summary>
        Public ReadOnly Property T430() As T430DataTable
            Get
                Return Me.tableT430
            End Get
        End Property

        ''' <summary>
        ''' The table returned here defines no columns, so its rows expose no typed values.
        ''' </summary>
        Public ReadOnly Property T436() As T436DataTable
            Get
                Return Me.tableT436
            End Get
        End Property

        ''' <summary>
        ''' The base Clone copies the structure (tables and columns, no rows) into a new
        ''' DataSet_Sonota. InitVars then points the copy's table fields, and each table's column
        ''' fields, at the copy's own objects by name. The typed properties and row accessors of the
        ''' copy rely on that step.
        ''' </summary>
        Public Overrides Function Clone() As Global.System.Data.DataSet
            ' The cast holds because the base Clone creates the copy from this object's own
            ' runtime type.
            Dim cln As DataSet_Sonota = CType(MyBase.Clone(), DataSet_Sonota)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' Runs the same BeginInit, InitClass, EndInit sequence as the public constructor, so an
        ''' instance initialized through this override ends up with the same three tables.
        ''' </summary>
        Protected Overrides Sub InitializeDerivedDataSet()
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Rebinds each table field by name from Tables and then calls that table's InitVars to
        ''' rebind its column fields. A missing table leaves its field Nothing and skips its
        ''' InitVars, so this method does not fail, but the matching property then returns Nothing.
        ''' </summary>
        Friend Sub InitVars()
            ' CType of Nothing yields Nothing. A table stored under "T400" that is not a
            ' T400DataTable would make this cast throw InvalidCastException.
            Me.tableT400 = CType(MyBase.Tables("T400"), T400DataTable)
            If Me.tableT400 IsNot Nothing Then Me.tableT400.InitVars()
            Me.tableT430 = CType(MyBase.Tables("T430"), T430DataTable)
            If Me.tableT430 IsNot Nothing Then Me.tableT430.InitVars()
            Me.tableT436 = CType(MyBase.Tables("T436"), T436DataTable)
            If Me.tableT436 IsNot Nothing Then Me.tableT436.InitVars()
        End Sub

        ''' <summary>
        ''' Called from the constructor and from InitializeDerivedDataSet, each time between
        ''' BeginInit and EndInit. It creates the three typed tables and adds them to Tables.
        ''' </summary>
        Private Sub InitClass()
            ' DataSetName is also the root element name used when this dataset is written as XML.
            Me.DataSetName = "DataSet_Sonota"
            ' With EnforceConstraints False, unique and foreign-key constraints are not checked
            ' when rows are added or loaded. None of the tables built here declares a key or
            ' unique column either.
            Me.EnforceConstraints = False
            ' Each table is built by its public constructor, so its name and columns exist before
            ' it is added. Adding a second table with the same name would throw
            ' DuplicateNameException.
            Me.tableT400 = New T400DataTable()
            MyBase.Tables.Add(Me.tableT400)
            Me.tableT430 = New T430DataTable()
            MyBase.Tables.Add(Me.tableT430)
            Me.tableT436 = New T436DataTable()
            MyBase.Tables.Add(Me.tableT436)
        End Sub

        ''' <summary>
        ''' Handler signature for the typed T400 events: sender is the raising T400DataTable, and e
        ''' carries the row already cast to T400Row together with the DataRowAction.
        ''' </summary>
        Public Delegate Sub T400RowChangeEventHandler(ByVal sender As Object, ByVal e As T400RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T400DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T400Row)

            ''' <summary>
            ''' Column fields, set by InitClass for a new table or by InitVars after cloning or
            ''' deserializing. T400Row properties reach their values through these objects rather
            ''' than by name lookup.
            ''' </summary>
            Private columnA001_セクション As Global.System.Data.DataColumn
            Private columnA010_リストID As Global.System.Data.DataColumn
            Private columnM900_M_予備1 As Global.System.Data.DataColumn
            Private columnM010_備考 As Global.System.Data.DataColumn
            Private columnA010_リストデータ As Global.System.Data.DataColumn
            Private columnA000_名称_区分 As Global.System.Data.DataColumn
            Private columnL003_行 As Global.System.Data.DataColumn

            ''' <summary>
            ''' TableName is set before InitClass, so the table is already named "T400" when the
            ''' dataset adds it. The dataset's InitVars later finds it by that name.
            ''' </summary>
            Public Sub New()
                MyBase.New()
                Me.TableName = "T400"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            ''' <summary>
            ''' The base constructor restores columns and rows from the serialized data and
            ''' InitClass is not run. InitVars then binds the column fields to the restored columns
            ''' by name, and a name not found leaves that field Nothing.
            ''' </summary>
            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            ''' <summary>
            ''' Returns the cached column object that the row properties and IsNull checks use.
            ''' </summary>
            Public ReadOnly Property A001_セクションColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA001_セクション
                End Get
            End Property

            Public ReadOnly Property A010_リストIDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA010_リストID
                End Get
            End Property

            Public ReadOnly Property M900_M_予備1Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM900_M_予備1
                End Get
            End Property

            Public ReadOnly Property M010_備考Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM010_備考
                End Get
            End Property

            Public ReadOnly Property A010_リストデータColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA010_リストデータ
                End Get
            End Property

            Public ReadOnly Property A000_名称_区分Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA000_名称_区分
                End Get
            End Property

            ''' <summary>
            ''' The one Int32 column of this table; the other six are String.
            ''' </summary>
            Public ReadOnly Property L003_行Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL003_行
                End Get
            End Property

            ''' <summary>
            ''' Equals Rows.Count, which still includes rows marked Deleted until AcceptChanges or
            ''' RejectChanges runs.
            ''' </summary>
            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            ''' <summary>
            ''' An index outside 0 to Count-1 makes Rows throw IndexOutOfRangeException. The cast
            ''' succeeds because NewRowFromBuilder builds every row of this table as a T400Row.
            ''' </summary>
            Default Public ReadOnly Property Item(ByVal index As Integer) As T400Row
                Get
                    Return CType(Me.Rows(index), T400Row)
                End Get
            End Property

            ''' <summary>
            ''' Cast(Of T400Row) converts lazily, row by row. Rows in Deleted state are included,
            ''' and reading their typed properties throws DeletedRowInaccessibleException.
            ''' </summary>
            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T400Row) Implements Global.System.Collections.Generic.IEnumerable(Of T400Row).GetEnumerator
                Return Me.Rows.Cast(Of T400Row)().GetEnumerator()
            End Function

            ''' <summary>
            ''' The non-generic enumerator forwards to the typed one, so For Each over IEnumerable
            ''' sees the same sequence.
            ''' </summary>
            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            ''' <summary>
            ''' Typed counterparts of the base row events, raised from the On* overrides below after
            ''' the base events have fired.
            ''' </summary>
            Public Event T400RowChanging As T400RowChangeEventHandler
            Public Event T400RowChanged As T400RowChangeEventHandler
            Public Event T400RowDeleting As T400RowChangeEventHandler
            Public Event T400RowDeleted As T400RowChangeEventHandler

            ''' <summary>
            ''' The row should come from NewT400Row of this table and not be attached yet. Rows.Add
            ''' throws ArgumentException for a row that belongs to another table or is already in
            ''' this one. On success its RowState becomes Added.
            ''' </summary>
            Public Overloads Sub AddT400Row(ByVal row As T400Row)
                Me.Rows.Add(row)
            End Sub

            ''' <summary>
            ''' Returns a detached row with this table's seven columns. No column has a
            ''' DefaultValue, so each value starts as DBNull. For example, IsL003_行Null() returns
            ''' True and reading L003_行 throws until a value is assigned.
            ''' </summary>
            Public Function NewT400Row() As T400Row
                Return CType(Me.NewRow(), T400Row)
            End Function

            ''' <summary>
            ''' Rows.Remove deletes and accepts in one step, so the row leaves the table with no
            ''' Deleted version left behind. Calling Delete on the row instead keeps it as a pending
            ''' deletion.
            ''' </summary>
            Public Sub RemoveT400Row(ByVal row As T400Row)
                Me.Rows.Remove(row)
            End Sub

            ''' <summary>
            ''' Same pattern as the dataset's Clone: the base copies the columns, then InitVars
            ''' rebinds the column fields to the copy's own columns.
            ''' </summary>
            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T400DataTable = CType(MyBase.Clone(), T400DataTable)
                cln.InitVars()
                Return cln
            End Function

            ''' <summary>
            ''' The base DataTable calls this during Clone and Copy to make a new empty instance,
            ''' which keeps copies typed as T400DataTable.
            ''' </summary>
            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T400DataTable()
            End Function

            ''' <summary>
            ''' Looks up each column by its exact name. Columns(name) returns Nothing for a name
            ''' that is absent, and the row property using that field would then fail when read or
            ''' written.
            ''' </summary>
            Friend Sub InitVars()
                Me.columnA001_セクション = MyBase.Columns("A001_セクション")
                Me.columnA010_リストID = MyBase.Columns("A010_リストID")
                Me.columnM900_M_予備1 = MyBase.Columns("M900_M_予備1")
                Me.columnM010_備考 = MyBase.Columns("M010_備考")
                Me.columnA010_リストデータ = MyBase.Columns("A010_リストデータ")
                Me.columnA000_名称_区分 = MyBase.Columns("A000_名称_区分")
                Me.columnL003_行 = MyBase.Columns("L003_行")
            End Sub

            ''' <summary>
            ''' Adds seven columns in a fixed order, so their ordinals run 0 to 6 as listed. None
            ''' has an expression (Nothing) and each uses MappingType.Element, so XML output writes
            ''' each value as a child element.
            ''' </summary>
            Private Sub InitClass()
                Me.columnA001_セクション = New Global.System.Data.DataColumn("A001_セクション", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA001_セクション)
                Me.columnA010_リストID = New Global.System.Data.DataColumn("A010_リストID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA010_リストID)
                Me.columnM900_M_予備1 = New Global.System.Data.DataColumn("M900_M_予備1", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM900_M_予備1)
                Me.columnM010_備考 = New Global.System.Data.DataColumn("M010_備考", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM010_備考)
                Me.columnA010_リストデータ = New Global.System.Data.DataColumn("A010_リストデータ", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA010_リストデータ)
                Me.columnA000_名称_区分 = New Global.System.Data.DataColumn("A000_名称_区分", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA000_名称_区分)
                Me.columnL003_行 = New Global.System.Data.DataColumn("L003_行", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL003_行)
            End Sub

            ''' <summary>
            ''' The base calls this whenever it creates a row, whether through NewRow, Load or an
            ''' adapter fill. That is why the casts to T400Row elsewhere in this table succeed.
            ''' </summary>
            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T400Row(builder)
            End Function

            ''' <summary>
            ''' Lets the base create arrays of T400Row, such as the result of Select, so those
            ''' arrays can be cast to T400Row().
            ''' </summary>
            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T400Row)
            End Function

            ''' <summary>
            ''' The base RowChanged event fires first, then the typed event. e.Action tells the
            ''' case: Add after AddT400Row, Change after a setter on an attached row, Commit after
            ''' AcceptChanges.
            ''' </summary>
            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T400RowChanged(Me, New T400RowChangeEvent(CType(e.Row, T400Row), e.Action))
            End Sub

            ''' <summary>
            ''' Raised before the proposed value is stored, with the same typed row and action as
            ''' the matching RowChanged.
            ''' </summary>
            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T400RowChanging(Me, New T400RowChangeEvent(CType(e.Row, T400Row), e.Action))
            End Sub

            ''' <summary>
            ''' Fires after Delete has marked the row. Reading the row's typed properties from a
            ''' handler then throws DeletedRowInaccessibleException.
            ''' </summary>
            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T400RowDeleted(Me, New T400RowChangeEvent(CType(e.Row, T400Row), e.Action))
            End Sub

            ''' <summary>
            ''' Fires before the row is marked Deleted, so handlers can still read its current
            ''' values.
            ''' </summary>
            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T400RowDeleting(Me, New T400RowChangeEvent(CType(e.Row, T400Row), e.Action))
            End Sub

        End Class

        Partial Public Class T400Row
            Inherits Global.System.Data.DataRow

            ''' <summary>
            ''' The owning table, fixed at construction. Every property and null helper below
            ''' reaches its column object through this field.
            ''' </summary>
            Private tableT400 As T400DataTable

            ''' <summary>
            ''' Rows are built by the table's NewRowFromBuilder, so Me.Table is already a
            ''' T400DataTable when this cast runs.
            ''' </summary>
            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT400 = CType(Me.Table, T400DataTable)
            End Sub

            ''' <summary>
            ''' The getter casts the stored value. A DBNull value makes CType throw
            ''' InvalidCastException, which is rethrown as StrongTypingException carrying the
            ''' original as inner exception. Call IsA001_セクションNull first when the value may be
            ''' empty.
            ''' </summary>
            Public Property A001_セクション() As String
                Get
                    Try
                        Return CType(Me(Me.tableT400.A001_セクションColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T400' にある列 'A001_セクション' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    ' Writing to an attached Unchanged row moves it to Modified. Inside BeginEdit
                    ' the value goes into the proposed version until EndEdit.
                    Me(Me.tableT400.A001_セクションColumn) = value
                End Set
            End Property

            ''' <summary>
            ''' Same get and set pattern as A001_セクション. The exception message names table T400 and
            ''' this column.
            ''' </summary>
            Public Property A010_リストID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT400.A010_リストIDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T400' にある列 'A010_リストID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT400.A010_リストIDColumn) = value
                End Set
            End Property

            ''' <summary>
            ''' String property over a String column: the getter returns the text as stored or
            ''' throws StrongTypingException on DBNull.
            ''' </summary>
            Public Property M900_M_予備1() As String
                Get
                    Try
                        Return CType(Me(Me.tableT400.M900_M_予備1Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T400' にある列 'M900_M_予備1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT400.M900_M_予備1Column) = value
                End Set
            End Property

            ''' <summary>
            ''' Same DBNull behaviour as the other String properties. Guard reads with
            ''' IsM010_備考Null.
            ''' </summary>
            Public Property M010_備考() As String
                Get
                    Try
                        Return CType(Me(Me.tableT400.M010_備考Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T400' にある列 'M010_備考' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT400.M010_備考Column) = value
                End Set
            End Property

            ''' <summary>
            ''' Same pattern as the other String properties. Clear the value with
            ''' SetA010_リストデータNull, not by assigning an empty string, which stores "" rather than
            ''' DBNull.
            ''' </summary>
            Public Property A010_リストデータ() As String
                Get
                    Try
                        Return CType(Me(Me.tableT400.A010_リストデータColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T400' にある列 'A010_リストデータ' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT400.A010_リストデータColumn) = value
                End Set
            End Property

            ''' <summary>
            ''' Follows the same DBNull rule. Read it only after IsA000_名称_区分Null returns False.
            ''' </summary>
            Public Property A000_名称_区分() As String
                Get
                    Try
                        Return CType(Me(Me.tableT400.A000_名称_区分Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T400' にある列 'A000_名称_区分' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT400.A000_名称_区分Column) = value
                End Set
            End Property

            ''' <summary>
            ''' Integer over the Int32 column. Assigning 5 stores 5 and reading gives 5 back. On a
            ''' fresh row the value is DBNull, so the read throws StrongTypingException.
            ''' </summary>
            Public Property L003_行() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT400.L003_行Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T400' にある列 'L003_行' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT400.L003_行Column) = value
                End Set
            End Property

            ''' <summary>
            ''' IsNull tests the current version of the value for DBNull; no exception is involved.
            ''' </summary>
            Public Function IsA001_セクションNull() As Boolean
                Return Me.IsNull(Me.tableT400.A001_セクションColumn)
            End Function

            ''' <summary>
            ''' Writes DBNull, which IsA001_セクションNull then reports as True. The write changes
            ''' RowState like any other assignment.
            ''' </summary>
            Public Sub SetA001_セクションNull()
                Me(Me.tableT400.A001_セクションColumn) = Global.System.Convert.DBNull
            End Sub

            ''' <summary>
            ''' Returns True for a new row until A010_リストID is assigned.
            ''' </summary>
            Public Function IsA010_リストIDNull() As Boolean
                Return Me.IsNull(Me.tableT400.A010_リストIDColumn)
            End Function

            Public Sub SetA010_リストIDNull()
                Me(Me.tableT400.A010_リストIDColumn) = Global.System.Convert.DBNull
            End Sub

            ''' <summary>
            ''' DBNull test for M900_M_予備1; use it before reading that property.
            ''' </summary>
            Public Function IsM900_M_予備1Null() As Boolean
                Return Me.IsNull(Me.tableT400.M900_M_予備1Column)
            End Function

            Public Sub SetM900_M_予備1Null()
                Me(Me.tableT400.M900_M_予備1Column) = Global.System.Convert.DBNull
            End Sub

            ''' <summary>
            ''' DBNull test for M010_備考.
            ''' </summary>
            Public Function IsM010_備考Null() As Boolean
                Return Me.IsNull(Me.tableT400.M010_備考Column)
            End Function

            Public Sub SetM010_備考Null()
                Me(Me.tableT400.M010_備考Column) = Global.System.Convert.DBNull
            End Sub

            ''' <summary>
            ''' DBNull test for A010_リストデータ.
            ''' </summary>
            Public Function IsA010_リストデータNull() As Boolean
                Return Me.IsNull(Me.tableT400.A010_リストデータColumn)
            End Function

            Public Sub SetA010_リストデータNull()
                Me(Me.tableT400.A010_リストデータColumn) = Global.System.Convert.DBNull
            End Sub

            ''' <summary>
            ''' DBNull test for A000_名称_区分.
            ''' </summary>
            Public Function IsA000_名称_区分Null() As Boolean
                Return Me.IsNull(Me.tableT400.A000_名称_区分Column)
            End Function

            Public Sub SetA000_名称_区分Null()
                Me(Me.tableT400.A000_名称_区分Column) = Global.System.Convert.DBNull
            End Sub

            ''' <summary>
            ''' True on a fresh row. After L003_行 = 5 it is False, and after SetL003_行Null it is
            ''' True again.
            ''' </summary>
            Public Function IsL003_行Null() As Boolean
                Return Me.IsNull(Me.tableT400.L003_行Column)
            End Function

            ''' <summary>
            ''' The only way to empty the Integer column, since an Integer value cannot hold DBNull.
            ''' </summary>
            Public Sub SetL003_行Null()
                Me(Me.tableT400.L003_行Column) = Global.System.Convert.DBNull
            End Sub

        End Class

        ''' <summary>
        ''' Immutable event argument: the row and action are stored once in the constructor and
        ''' exposed read-only.
        ''' </summary>
        Public Class T400RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T400Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T400Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T400Row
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

        ''' <summary>
        ''' Handler signature for the T430 events: sender is the raising table, and e carries a
        ''' T430Row and its DataRowAction.
        ''' </summary>
        Public Delegate Sub T430RowChangeEventHandler(ByVal sender As Object, ByVal e As T430RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T430DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T430Row)

            ''' <summary>
            ''' Sixteen column fields, bound by InitClass or InitVars, through which T430Row reaches
            ''' its values.
            ''' </summary>
            Private columnA030_テーブル名 As Global.System.Data.DataColumn
            Private columnA031_フィールド名 As Global.System.Data.DataColumn
            Private columnI000_Type As Global.System.Data.DataColumn
            Private columnI000_グループ As Global.System.Data.DataColumn
            Private columnI000_権限レベル As Global.System.Data.DataColumn
            Private columnI001_エイリアス As Global.System.Data.DataColumn
            Private columnI010_0_変数_1_定数_2_関数_3_演算子_4_データ As Global.System.Data.DataColumn
            Private columnI020_0_数値型_1_文字型_2_ブール_3_日付型 As Global.System.Data.DataColumn
            Private columnL000_No As Global.System.Data.DataColumn
            Private columnM020_ヘルプコンテキスト As Global.System.Data.DataColumn
            Private columnA011_フォーマット As Global.System.Data.DataColumn
            Private columnM010_定数_関数式_エイリアス関数_ユーザー関数 As Global.System.Data.DataColumn
            Private columnA010_関数 As Global.System.Data.DataColumn
            Private columnM900_M_予備1 As Global.System.Data.DataColumn
            Private columnA000_区分 As Global.System.Data.DataColumn
            Private columnL003_行 As Global.System.Data.DataColumn

            ''' <summary>
            ''' Names the table "T430" before InitClass builds its columns. The dataset's InitVars
            ''' depends on this name.
            ''' </summary>
            Public Sub New()
                MyBase.New()
                Me.TableName = "T430"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            ''' <summary>
            ''' Deserialization path: the base restores the schema and InitVars binds the sixteen
            ''' fields to it by name.
            ''' </summary>
            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property A030_テーブル名Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA030_テーブル名
                End Get
            End Property

            Public ReadOnly Property A031_フィールド名Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA031_フィールド名
                End Get
            End Property

            ''' <summary>
            ''' Returns the Int16 column object that T430Row.I000_Type reads and writes.
            ''' </summary>
            Public ReadOnly Property I000_TypeColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI000_Type
                End Get
            End Property

            Public ReadOnly Property I000_グループColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI000_グループ
                End Get
            End Property

            Public ReadOnly Property I000_権限レベルColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI000_権限レベル
                End Get
            End Property

            Public ReadOnly Property I001_エイリアスColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI001_エイリアス
                End Get
            End Property

            Public ReadOnly Property I010_0_変数_1_定数_2_関数_3_演算子_4_データColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI010_0_変数_1_定数_2_関数_3_演算子_4_データ
                End Get
            End Property

            Public ReadOnly Property I020_0_数値型_1_文字型_2_ブール_3_日付型Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI020_0_数値型_1_文字型_2_ブール_3_日付型
                End Get
            End Property

            ''' <summary>
            ''' L000_No is Int32, like L003_行. The six I-prefixed columns are Int16.
            ''' </summary>
            Public ReadOnly Property L000_NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL000_No
                End Get
            End Property

            Public ReadOnly Property M020_ヘルプコンテキストColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM020_ヘルプコンテキスト
                End Get
            End Property

            Public ReadOnly Property A011_フォーマットColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA011_フォーマット
                End Get
            End Property

            Public ReadOnly Property M010_定数_関数式_エイリアス関数_ユーザー関数Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM010_定数_関数式_エイリアス関数_ユーザー関数
                End Get
            End Property

            Public ReadOnly Property A010_関数Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA010_関数
                End Get
            End Property

            Public ReadOnly Property M900_M_予備1Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM900_M_予備1
                End Get
            End Property

            Public ReadOnly Property A000_区分Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA000_区分
                End Get
            End Property

            Public ReadOnly Property L003_行Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL003_行
                End Get
            End Property

            ''' <summary>
            ''' Counts every row in Rows, including rows marked Deleted that have not been accepted.
            ''' </summary>
            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            ''' <summary>
            ''' Throws IndexOutOfRangeException outside 0 to Count-1. Otherwise it returns the
            ''' T430Row that NewRowFromBuilder created.
            ''' </summary>
            Default Public ReadOnly Property Item(ByVal index As Integer) As T430Row
                Get
                    Return CType(Me.Rows(index), T430Row)
                End Get
            End Property

            ''' <summary>
            ''' Lazy cast over Rows. Deleted rows appear in the sequence but their typed properties
            ''' cannot be read.
            ''' </summary>
            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T430Row) Implements Global.System.Collections.Generic.IEnumerable(Of T430Row).GetEnumerator
                Return Me.Rows.Cast(Of T430Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            ''' <summary>
            ''' Raised from the On* overrides below, each after its base event.
            ''' </summary>
            Public Event T430RowChanging As T430RowChangeEventHandler
            Public Event T430RowChanged As T430RowChangeEventHandler
            Public Event T430RowDeleting As T430RowChangeEventHandler
            Public Event T430RowDeleted As T430RowChangeEventHandler

            ''' <summary>
            ''' Attaches a row made by NewT430Row. A row already in a table makes Rows.Add throw
            ''' ArgumentException.
            ''' </summary>
            Public Overloads Sub AddT430Row(ByVal row As T430Row)
                Me.Rows.Add(row)
            End Sub

            ''' <summary>
            ''' Every one of the sixteen columns starts as DBNull. For example, IsI000_TypeNull() is
            ''' True, and after row.I000_Type = 3 the getter returns 3.
            ''' </summary>
            Public Function NewT430Row() As T430Row
                Return CType(Me.NewRow(), T430Row)
            End Function

            ''' <summary>
            ''' Removes the row outright: its deletion is accepted at once, so no pending Deleted
            ''' row remains.
            ''' </summary>
            Public Sub RemoveT430Row(ByVal row As T430Row)
                Me.Rows.Remove(row)
            End Sub

            ''' <summary>
            ''' Copies the columns through the base, then rebinds the sixteen fields to the copy's
            ''' columns.
            ''' </summary>
            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T430DataTable = CType(MyBase.Clone(), T430DataTable)
                cln.InitVars()
                Return cln
            End Function

            ''' <summary>
            ''' Used by the base to create a new empty T430DataTable when copying.
            ''' </summary>
            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T430DataTable()
            End Function

            ''' <summary>
            ''' Rebinds every column field by exact name. A name not found yields Nothing for that
            ''' field.
            ''' </summary>
            Friend Sub InitVars()
                Me.columnA030_テーブル名 = MyBase.Columns("A030_テーブル名")
                Me.columnA031_フィールド名 = MyBase.Columns("A031_フィールド名")
                Me.columnI000_Type = MyBase.Columns("I000_Type")
                Me.columnI000_グループ = MyBase.Columns("I000_グループ")
                Me.columnI000_権限レベル = MyBase.Columns("I000_権限レベル")
                Me.columnI001_エイリアス = MyBase.Columns("I001_エイリアス")
                Me.columnI010_0_変数_1_定数_2_関数_3_演算子_4_データ = MyBase.Columns("I010_0_変数_1_定数_2_関数_3_演算子_4_データ")
                Me.columnI020_0_数値型_1_文字型_2_ブール_3_日付型 = MyBase.Columns("I020_0_数値型_1_文字型_2_ブール_3_日付型")
                Me.columnL000_No = MyBase.Columns("L000_No")
                Me.columnM020_ヘルプコンテキスト = MyBase.Columns("M020_ヘルプコンテキスト")
                Me.columnA011_フォーマット = MyBase.Columns("A011_フォーマット")
                Me.columnM010_定数_関数式_エイリアス関数_ユーザー関数 = MyBase.Columns("M010_定数_関数式_エイリアス関数_ユーザー関数")
                Me.columnA010_関数 = MyBase.Columns("A010_関数")
                Me.columnM900_M_予備1 = MyBase.Columns("M900_M_予備1")
                Me.columnA000_区分 = MyBase.Columns("A000_区分")
                Me.columnL003_行 = MyBase.Columns("L003_行")
            End Sub

            ''' <summary>
            ''' Adds sixteen columns in this order: eight String, six Int16 (the I-prefixed ones)
            ''' and two Int32 (L000_No and L003_行). None is computed, and each maps to an XML
            ''' element.
            ''' </summary>
            Private Sub InitClass()
                Me.columnA030_テーブル名 = New Global.System.Data.DataColumn("A030_テーブル名", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA030_テーブル名)
                Me.columnA031_フィールド名 = New Global.System.Data.DataColumn("A031_フィールド名", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA031_フィールド名)
                ' Int16 column, so the matching property is Short and accepts -32768 to 32767.
                Me.columnI000_Type = New Global.System.Data.DataColumn("I000_Type", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI000_Type)
                Me.columnI000_グループ = New Global.System.Data.DataColumn("I000_グループ", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI000_グループ)
                Me.columnI000_権限レベル = New Global.System.Data.DataColumn("I000_権限レベル", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI000_権限レベル)
                Me.columnI001_エイリアス = New Global.System.Data.DataColumn("I001_エイリアス", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI001_エイリアス)
                Me.columnI010_0_変数_1_定数_2_関数_3_演算子_4_データ = New Global.System.Data.DataColumn("I010_0_変数_1_定数_2_関数_3_演算子_4_データ", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI010_0_変数_1_定数_2_関数_3_演算子_4_データ)
                Me.columnI020_0_数値型_1_文字型_2_ブール_3_日付型 = New Global.System.Data.DataColumn("I020_0_数値型_1_文字型_2_ブール_3_日付型", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI020_0_数値型_1_文字型_2_ブール_3_日付型)
                ' Int32 column, exposed as Integer by T430Row.L000_No.
                Me.columnL000_No = New Global.System.Data.DataColumn("L000_No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL000_No)
                Me.columnM020_ヘルプコンテキスト = New Global.System.Data.DataColumn("M020_ヘルプコンテキスト", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM020_ヘルプコンテキスト)
                Me.columnA011_フォーマット = New Global.System.Data.DataColumn("A011_フォーマット", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA011_フォーマット)
                Me.columnM010_定数_関数式_エイリアス関数_ユーザー関数 = New Global.System.Data.DataColumn("M010_定数_関数式_エイリアス関数_ユーザー関数", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM010_定数_関数式_エイリアス関数_ユーザー関数)
                Me.columnA010_関数 = New Global.System.Data.DataColumn("A010_関数", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA010_関数)
                Me.columnM900_M_予備1 = New Global.System.Data.DataColumn("M900_M_予備1", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM900_M_予備1)
                Me.columnA000_区分 = New Global.System.Data.DataColumn("A000_区分", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA000_区分)
                Me.columnL003_行 = New Global.System.Data.DataColumn("L003_行", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL003_行)
            End Sub

            ''' <summary>
            ''' Makes every row created by this table, whether by NewRow, Load or a fill, a T430Row.
            ''' </summary>
            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T430Row(builder)
            End Function

            ''' <summary>
            ''' Lets the base build T430Row arrays, such as Select results.
            ''' </summary>
            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T430Row)
            End Function

            ''' <summary>
            ''' Base RowChanged fires first, then T430RowChanged with the same action.
            ''' </summary>
            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T430RowChanged(Me, New T430RowChangeEvent(CType(e.Row, T430Row), e.Action))
            End Sub

            ''' <summary>
            ''' Raised before the change is stored in the row.
            ''' </summary>
            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T430RowChanging(Me, New T430RowChangeEvent(CType(e.Row, T430Row), e.Action))
            End Sub

            ''' <summary>
            ''' Fires once the row is marked Deleted.
            ''' </summary>
            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T430RowDeleted(Me, New T430RowChangeEvent(CType(e.Row, T430Row), e.Action))
            End Sub

            ''' <summary>
            ''' Fires while the row's current values can still be read.
            ''' </summary>
            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T430RowDeleting(Me, New T430RowChangeEvent(CType(e.Row, T430Row), e.Action))
            End Sub

        End Class

        Partial Public Class T430Row
            Inherits Global.System.Data.DataRow

            ''' <summary>
            ''' Owning table cached at construction. All of the row's accessors go through its
            ''' column fields.
            ''' </summary>
            Private tableT430 As T430DataTable

            ''' <summary>
            ''' Built from NewRowFromBuilder, so Me.Table is a T430DataTable when this cast runs.
            ''' </summary>
            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT430 = CType(Me.Table, T430DataTable)
            End Sub

            ''' <summary>
            ''' The getter rethrows the InvalidCastException from a DBNull value as
            ''' StrongTypingException. Test IsA030_テーブル名Null first.
            ''' </summary>
            Public Property A030_テーブル名() As String
                Get
                    Try
                        Return CType(Me(Me.tableT430.A030_テーブル名Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T430' にある列 'A030_テーブル名' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT430.A030_テーブル名Column) = value
                End Set
            End Property

            ''' <summary>
            ''' Same DBNull handling as A030_テーブル名.
            ''' </summary>
            Public Property A031_フィールド名() As String
                Get
                    Try
                        Return CType(Me(Me.tableT430.A031_フィールド名Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T430' にある列 'A031_フィールド名' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT430.A031_フィールド名Column) = value
                End Set
            End Property

            ''' <summary>
            ''' Short over an Int16 column. For example, I000_Type = 2 stores 2 as Int16 and reading
            ''' returns 2. DBNull throws StrongTypingException.
            ''' </summary>
            Public Property I000_Type() As Short
                Get
                    Try
                        Return CType(Me(Me.tableT430.I000_TypeColumn), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T430' にある列 'I000_Type' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableT430.I000_TypeColumn) = value
                End Set
            End Property

            ''' <summary>
            ''' Short property with the same DBNull rule. Guard reads with IsI000_グループNull.
            ''' </summary>
            Public Property I000_グループ() As Short
                Get
                    Try
                        Return CType(Me(Me.tableT430.I000_グループColumn), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T430' にある列 'I000_グループ' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableT430.I000_グループColumn) = value
                End Set
            End Property

            ''' <summary>
            ''' Short property. Guard reads with IsI000_権限レベルNull.
            ''' </summary>
            Public Property I000_権限レベル() As Short
                Get
                    Try
                        Return CType(Me(Me.tableT430.I000_権限レベルColumn), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T430' にある列 'I000_権限レベル' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableT430.I000_権限レベルColumn) = value
                End Set
            End Property

            ''' <summary>
            ''' Short property over an Int16 column, although its name matches no other column type
            ''' here.
            ''' </summary>
            Public Property I001_エイリアス() As Short
                Get
                    Try
                        Return CType(Me(Me.tableT430.I001_エイリアスColumn), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T430' にある列 'I001_エイリアス' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableT430.I001_エイリアスColumn) = value
                End Set
            End Property

            ''' <summary>
            ''' Stores whatever Short is assigned. The property itself checks no range beyond the
            ''' Int16 limits.
            ''' </summary>
            Public Property I010_0_変数_1_定数_2_関数_3_演算子_4_データ() As Short
                Get
                    Try
                        Return CType(Me(Me.tableT430.I010_0_変数_1_定数_2_関数_3_演算子_4_データColumn), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T430' にある列 'I010_0_変数_1_定数_2_関数_3_演算子_4_データ' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableT430.I010_0_変数_1_定数_2_関数_3_演算子_4_データColumn) = value
                End Set
            End Property

            ''' <summary>
            ''' Like the other Short properties, it accepts any Int16 value and throws
            ''' StrongTypingException when the value is DBNull.
            ''' </summary>
            Public Property I020_0_数値型_1_文字型_2_ブール_3_日付型() As Short
                Get
                    Try
                        Return CType(Me(Me.tableT430.I020_0_数値型_1_文字型_2_ブール_3_日付型Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T430' にある列 'I020_0_数値型_1_文字型_2_ブール_3_日付型' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableT430.I020_0_数値型_1_文字型_2_ブール_3_日付型Column) = value
                End Set
            End Property

            ''' <summary>
            ''' Integer over the Int32 column. A fresh row holds DBNull here, so reading it throws.
            ''' </summary>
            Public Property L000_No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT430.L000_NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T430' にある列 'L000_No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT430.L000_NoColumn) = value
                End Set
            End Property

            ''' <summary>
            ''' String property. Reads throw StrongTypingException on DBNull.
            ''' </summary>
            Public Property M020_ヘルプコンテキスト() As String
                Get
                    Try
                        Return CType(Me(Me.tableT430.M020_ヘルプコンテキストColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T430' にある列 'M020_ヘルプコンテキスト' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT430.M020_ヘルプコンテキストColumn) = value
                End Set
            End Property

            ''' <summary>
            ''' String property with the same DBNull rule.
            ''' </summary>
            Public Property A011_フォーマット() As String
                Get
                    Try
                        Return CType(Me(Me.tableT430.A011_フォーマットColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T430' にある列 'A011_フォーマット' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT430.A011_フォーマットColumn) = value
                End Set
            End Property

            ''' <summary>
            ''' String property. Guard reads with IsM010_定数_関数式_エイリアス関数_ユーザー関数Null.
            ''' </summary>
            Public Property M010_定数_関数式_エイリアス関数_ユーザー関数() As String
                Get
                    Try
                        Return CType(Me(Me.tableT430.M010_定数_関数式_エイリアス関数_ユーザー関数Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T430' にある列 'M010_定数_関数式_エイリアス関数_ユーザー関数' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT430.M010_定数_関数式_エイリアス関数_ユーザー関数Column) = value
                End Set
            End Property

            ''' <summary>
            ''' String property with the same DBNull rule.
            ''' </summary>
            Public Property A010_関数() As String
                Get
                    Try
                        Return CType(Me(Me.tableT430.A010_関数Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T430' にある列 'A010_関数' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT430.A010_関数Column) = value
                End Set
            End Property

            ''' <summary>
            ''' String property. Same name as the T400 column, but bound to this table's own column
            ''' object.
            ''' </summary>
            Public Property M900_M_予備1() As String
                Get
                    Try
                        Return CType(Me(Me.tableT430.M900_M_予備1Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T430' にある列 'M900_M_予備1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT430.M900_M_予備1Column) = value
                End Set
            End Property

            ''' <summary>
            ''' String property with the same DBNull rule.
            ''' </summary>
            Public Property A000_区分() As String
                Get
                    Try
                        Return CType(Me(Me.tableT430.A000_区分Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T430' にある列 'A000_区分' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT430.A000_区分Column) = value
                End Set
            End Property

            ''' <summary>
            ''' Integer over Int32. For example, setting 12 then reading gives 12, and SetL003_行Null
            ''' returns it to DBNull.
            ''' </summary>
            Public Property L003_行() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT430.L003_行Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T430' にある列 'L003_行' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT430.L003_行Column) = value
                End Set
            End Property

            ''' <summary>
            ''' DBNull test on the current value; reading A030_テーブル名 is only reliable when this
            ''' returns False.
            ''' </summary>
            Public Function IsA030_テーブル名Null() As Boolean
                Return Me.IsNull(Me.tableT430.A030_テーブル名Column)
            End Function

            ''' <summary>
            ''' Writes DBNull. An attached Unchanged row becomes Modified.
            ''' </summary>
            Public Sub SetA030_テーブル名Null()
                Me(Me.tableT430.A030_テーブル名Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA031_フィールド名Null() As Boolean
                Return Me.IsNull(Me.tableT430.A031_フィールド名Column)
            End Function

            Public Sub SetA031_フィールド名Null()
                Me(Me.tableT430.A031_フィールド名Column) = Global.System.Convert.DBNull
            End Sub

            ''' <summary>
            ''' True on a fresh row until I000_Type is set.
            ''' </summary>
            Public Function IsI000_TypeNull() As Boolean
                Return Me.IsNull(Me.tableT430.I000_TypeColumn)
            End Function

            ''' <summary>
            ''' Clearing a Short column needs this call, since a Short value cannot carry DBNull.
            ''' </summary>
            Public Sub SetI000_TypeNull()
                Me(Me.tableT430.I000_TypeColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI000_グループNull() As Boolean
                Return Me.IsNull(Me.tableT430.I000_グループColumn)
            End Function

            Public Sub SetI000_グループNull()
                Me(Me.tableT430.I000_グループColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI000_権限レベルNull() As Boolean
                Return Me.IsNull(Me.tableT430.I000_権限レベルColumn)
            End Function

            Public Sub SetI000_権限レベルNull()
                Me(Me.tableT430.I000_権限レベルColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI001_エイリアスNull() As Boolean
                Return Me.IsNull(Me.tableT430.I001_エイリアスColumn)
            End Function

            Public Sub SetI001_エイリアスNull()
                Me(Me.tableT430.I001_エイリアスColumn) = Global.System.Convert.DBNull
            End Sub

            ''' <summary>
            ''' DBNull test for the I010 column.
            ''' </summary>
            Public Function IsI010_0_変数_1_定数_2_関数_3_演算子_4_データNull() As Boolean
                Return Me.IsNull(Me.tableT430.I010_0_変数_1_定数_2_関数_3_演算子_4_データColumn)
            End Function

            Public Sub SetI010_0_変数_1_定数_2_関数_3_演算子_4_データNull()
                Me(Me.tableT430.I010_0_変数_1_定数_2_関数_3_演算子_4_データColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI020_0_数値型_1_文字型_2_ブール_3_日付型Null() As Boolean
                Return Me.IsNull(Me.tableT430.I020_0_数値型_1_文字型_2_ブール_3_日付型Column)
            End Function

            Public Sub SetI020_0_数値型_1_文字型_2_ブール_3_日付型Null()
                Me(Me.tableT430.I020_0_数値型_1_文字型_2_ブール_3_日付型Column) = Global.System.Convert.DBNull
            End Sub

            ''' <summary>
            ''' DBNull test for L000_No.
            ''' </summary>
            Public Function IsL000_NoNull() As Boolean
                Return Me.IsNull(Me.tableT430.L000_NoColumn)
            End Function

            Public Sub SetL000_NoNull()
                Me(Me.tableT430.L000_NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM020_ヘルプコンテキストNull() As Boolean
                Return Me.IsNull(Me.tableT430.M020_ヘルプコンテキストColumn)
            End Function

            Public Sub SetM020_ヘルプコンテキストNull()
                Me(Me.tableT430.M020_ヘルプコンテキストColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA011_フォーマットNull() As Boolean
                Return Me.IsNull(Me.tableT430.A011_フォーマットColumn)
            End Function

            Public Sub SetA011_フォーマットNull()
                Me(Me.tableT430.A011_フォーマットColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM010_定数_関数式_エイリアス関数_ユーザー関数Null() As Boolean
                Return Me.IsNull(Me.tableT430.M010_定数_関数式_エイリアス関数_ユーザー関数Column)
            End Function

            Public Sub SetM010_定数_関数式_エイリアス関数_ユーザー関数Null()
                Me(Me.tableT430.M010_定数_関数式_エイリアス関数_ユーザー関数Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA010_関数Null() As Boolean
                Return Me.IsNull(Me.tableT430.A010_関数Column)
            End Function

            Public Sub SetA010_関数Null()
                Me(Me.tableT430.A010_関数Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM900_M_予備1Null() As Boolean
                Return Me.IsNull(Me.tableT430.M900_M_予備1Column)
            End Function

            Public Sub SetM900_M_予備1Null()
                Me(Me.tableT430.M900_M_予備1Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA000_区分Null() As Boolean
                Return Me.IsNull(Me.tableT430.A000_区分Column)
            End Function

            Public Sub SetA000_区分Null()
                Me(Me.tableT430.A000_区分Column) = Global.System.Convert.DBNull
            End Sub

            ''' <summary>
            ''' DBNull test for L003_行 of T430.
            ''' </summary>
            Public Function IsL003_行Null() As Boolean
                Return Me.IsNull(Me.tableT430.L003_行Column)
            End Function

            Public Sub SetL003_行Null()
                Me(Me.tableT430.L003_行Column) = Global.System.Convert.DBNull
            End Sub

        End Class

        ''' <summary>
        ''' Immutable event argument holding a T430Row and the action that raised the event.
        ''' </summary>
        Public Class T430RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T430Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T430Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T430Row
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

        ''' <summary>
        ''' Handler signature for the T436 events, carrying a T436Row and its action.
        ''' </summary>
        Public Delegate Sub T436RowChangeEventHandler(ByVal sender As Object, ByVal e As T436RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T436DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T436Row)


            ''' <summary>
            ''' InitClass adds nothing here, so the table is named "T436" but has zero columns.
            ''' </summary>
            Public Sub New()
                MyBase.New()
                Me.TableName = "T436"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            ''' <summary>
            ''' Restores whatever schema was serialized. InitVars binds no fields for this table.
            ''' </summary>
            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            ''' <summary>
            ''' Row count, including rows marked Deleted that have not yet been accepted.
            ''' </summary>
            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            ''' <summary>
            ''' Throws IndexOutOfRangeException outside 0 to Count-1.
            ''' </summary>
            Default Public ReadOnly Property Item(ByVal index As Integer) As T436Row
                Get
                    Return CType(Me.Rows(index), T436Row)
                End Get
            End Property

            ''' <summary>
            ''' Lazy cast over Rows, including rows marked Deleted.
            ''' </summary>
            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T436Row) Implements Global.System.Collections.Generic.IEnumerable(Of T436Row).GetEnumerator
                Return Me.Rows.Cast(Of T436Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T436RowChanging As T436RowChangeEventHandler
            Public Event T436RowChanged As T436RowChangeEventHandler
            Public Event T436RowDeleting As T436RowChangeEventHandler
            Public Event T436RowDeleted As T436RowChangeEventHandler

            ''' <summary>
            ''' Rows.Add throws ArgumentException for a row that is already attached to a table.
            ''' </summary>
            Public Overloads Sub AddT436Row(ByVal row As T436Row)
                Me.Rows.Add(row)
            End Sub

            ''' <summary>
            ''' Returns a detached T436Row with no columns, since the table defines none.
            ''' </summary>
            Public Function NewT436Row() As T436Row
                Return CType(Me.NewRow(), T436Row)
            End Function

            ''' <summary>
            ''' Removes the row and accepts the deletion in one step.
            ''' </summary>
            Public Sub RemoveT436Row(ByVal row As T436Row)
                Me.Rows.Remove(row)
            End Sub

            ''' <summary>
            ''' Copies the empty schema through the base, then calls InitVars, which binds nothing.
            ''' </summary>
            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T436DataTable = CType(MyBase.Clone(), T436DataTable)
                cln.InitVars()
                Return cln
            End Function

            ''' <summary>
            ''' Keeps copies typed as T436DataTable.
            ''' </summary>
            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T436DataTable()
            End Function

            ''' <summary>
            ''' No column fields exist, so there is nothing to rebind.
            ''' </summary>
            Friend Sub InitVars()
            End Sub

            ''' <summary>
            ''' Adds no columns, so a new table of this type has an empty schema.
            ''' </summary>
            Private Sub InitClass()
            End Sub

            ''' <summary>
            ''' Every row this table creates is a T436Row.
            ''' </summary>
            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T436Row(builder)
            End Function

            ''' <summary>
            ''' Lets the base build arrays of T436Row.
            ''' </summary>
            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T436Row)
            End Function

            ''' <summary>
            ''' Base RowChanged fires first, then the typed event.
            ''' </summary>
            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T436RowChanged(Me, New T436RowChangeEvent(CType(e.Row, T436Row), e.Action))
            End Sub

            ''' <summary>
            ''' Raised before a change is stored.
            ''' </summary>
            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T436RowChanging(Me, New T436RowChangeEvent(CType(e.Row, T436Row), e.Action))
            End Sub

            ''' <summary>
            ''' Fires after the row is marked Deleted.
            ''' </summary>
            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T436RowDeleted(Me, New T436RowChangeEvent(CType(e.Row, T436Row), e.Action))
            End Sub

            ''' <summary>
            ''' Fires before the row is marked Deleted.
            ''' </summary>
            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T436RowDeleting(Me, New T436RowChangeEvent(CType(e.Row, T436Row), e.Action))
            End Sub

        End Class

        Partial Public Class T436Row
            Inherits Global.System.Data.DataRow

            Private tableT436 As T436DataTable

            ''' <summary>
            ''' Created through NewRowFromBuilder, so the cast to T436DataTable succeeds.
            ''' </summary>
            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT436 = CType(Me.Table, T436DataTable)
            End Sub

        End Class

        ''' <summary>
        ''' Immutable event argument holding a T436Row and its action.
        ''' </summary>
        Public Class T436RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T436Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T436Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T436Row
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
