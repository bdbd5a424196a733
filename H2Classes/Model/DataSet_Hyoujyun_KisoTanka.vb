' Typed DataSet DataSet_Hyoujyun_KisoTanka: the tables, columns and members the program uses (plain form of a
' Visual Studio typed DataSet). Filled and saved through DataManager_* (System.Data.OleDb).
Namespace H2Classes.Model

    <Global.System.Serializable(), Global.System.ComponentModel.DesignerCategoryAttribute("code")>
    Partial Public Class DataSet_Hyoujyun_KisoTanka
        Inherits Global.System.Data.DataSet

        ''' <summary>
        ''' Typed reference to the T110 table. InitClass sets it when the DataSet is built, and
        ''' InitVars points it again at the table named "T110" after Clone, so the T110 property
        ''' always returns this instance's own table.
        ''' </summary>
        Private tableT110 As T110DataTable

        ''' <summary>
        ''' Runs InitClass between BeginInit and EndInit, so T110 is created and already added to
        ''' Tables by the time the constructor returns.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Returns the cached field instead of looking up Tables("T110") each time, so it depends
        ''' on InitClass or InitVars having set the field.
        ''' </summary>
        Public ReadOnly Property T110() As T110DataTable
            Get
                Return Me.tableT110
            End Get
        End Property

        ''' <summary>
        ''' After the base Clone, InitVars rebinds tableT110 to the T110 table held in the copy's
        ''' own Tables collection, so the copy's T110 property does not hand out the original's
        ''' table.
        ''' </summary>
        Public Overrides Function Clone() As Global.System.Data.DataSet
            Dim cln As DataSet_Hyoujyun_KisoTanka = CType(MyBase.Clone(), DataSet_Hyoujyun_KisoTanka)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' Builds the same schema as the public constructor, with the same BeginInit, InitClass,
        ''' EndInit order.
        ''' </summary>
        Protected Overrides Sub InitializeDerivedDataSet()
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Looks up the table by the name "T110". If it is absent the field becomes Nothing, the
        ''' table-level InitVars is skipped, and T110 returns Nothing.
        ''' </summary>
        Friend Sub InitVars()
            Me.tableT110 = CType(MyBase.Tables("T110"), T110DataTable)
            If Me.tableT110 IsNot Nothing Then Me.tableT110.InitVars()
        End Sub

        ''' <summary>
        ''' With EnforceConstraints False, the DataSet does not check unique or foreign-key
        ''' constraints while rows are loaded or edited. T110 defines no key in any case.
        ''' </summary>
        Private Sub InitClass()
            Me.DataSetName = "DataSet_Hyoujyun_KisoTanka"
            Me.EnforceConstraints = False
            Me.tableT110 = New T110DataTable()
            MyBase.Tables.Add(Me.tableT110)
        End Sub

        ''' <summary>
        ''' Signature shared by the four typed row events that T110DataTable raises.
        ''' </summary>
        Public Delegate Sub T110RowChangeEventHandler(ByVal sender As Object, ByVal e As T110RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T110DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T110Row)

            ''' <summary>
            ''' Cached column references that the typed row properties use as indexers. InitClass
            ''' fills them for a new table, and InitVars fills them by column name after
            ''' deserialization or Clone.
            ''' </summary>
            Private columnA000_基礎単価標準ID As Global.System.Data.DataColumn
            Private columnM020_単位換算式 As Global.System.Data.DataColumn
            Private columnC010_単価 As Global.System.Data.DataColumn
            Private columnM900_M_予備1 As Global.System.Data.DataColumn

            ''' <summary>
            ''' TableName is set to "T110" before InitClass runs. That is the name the DataSet's
            ''' InitVars looks up.
            ''' </summary>
            Public Sub New()
                MyBase.New()
                Me.TableName = "T110"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            ''' <summary>
            ''' The base constructor restores the serialized columns, so only InitVars is needed to
            ''' rebind the column fields by name. InitClass would add the columns a second time.
            ''' </summary>
            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property A000_基礎単価標準IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA000_基礎単価標準ID
                End Get
            End Property

            Public ReadOnly Property M020_単位換算式Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM020_単位換算式
                End Get
            End Property

            Public ReadOnly Property C010_単価Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC010_単価
                End Get
            End Property

            Public ReadOnly Property M900_M_予備1Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM900_M_予備1
                End Get
            End Property

            ''' <summary>
            ''' Counts every entry in Rows, including rows marked Deleted that have not yet been
            ''' accepted.
            ''' </summary>
            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            ''' <summary>
            ''' The cast cannot fail, because NewRowFromBuilder creates every row as a T110Row. An
            ''' index outside 0 to Count-1 throws from Rows.
            ''' </summary>
            Default Public ReadOnly Property Item(ByVal index As Integer) As T110Row
                Get
                    Return CType(Me.Rows(index), T110Row)
                End Get
            End Property

            ''' <summary>
            ''' Yields the rows lazily in Rows order through Cast, including rows marked Deleted.
            ''' </summary>
            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T110Row) Implements Global.System.Collections.Generic.IEnumerable(Of T110Row).GetEnumerator
                Return Me.Rows.Cast(Of T110Row)().GetEnumerator()
            End Function

            ''' <summary>
            ''' The non-generic IEnumerable forwards to the typed enumerator, so For Each over
            ''' either interface gives the same sequence.
            ''' </summary>
            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            ''' <summary>
            ''' Each event is raised by the matching On* override, after the base DataTable has
            ''' handled the change.
            ''' </summary>
            Public Event T110RowChanging As T110RowChangeEventHandler
            Public Event T110RowChanged As T110RowChangeEventHandler
            Public Event T110RowDeleting As T110RowChangeEventHandler
            Public Event T110RowDeleted As T110RowChangeEventHandler

            ''' <summary>
            ''' The row should come from NewT110Row on this table. A row that belongs to another
            ''' table, or that is already in Rows, makes Rows.Add throw.
            ''' </summary>
            Public Overloads Sub AddT110Row(ByVal row As T110Row)
                Me.Rows.Add(row)
            End Sub

            ''' <summary>
            ''' NewRow goes through NewRowFromBuilder, so the cast always succeeds. The row stays
            ''' detached until AddT110Row adds it.
            ''' </summary>
            Public Function NewT110Row() As T110Row
                Return CType(Me.NewRow(), T110Row)
            End Function

            ''' <summary>
            ''' Rows.Remove drops the row at once instead of marking it Deleted. A later save
            ''' therefore has no delete to send for it; use row.Delete when the database row must go
            ''' too.
            ''' </summary>
            Public Sub RemoveT110Row(ByVal row As T110Row)
                Me.Rows.Remove(row)
            End Sub

            ''' <summary>
            ''' Same pattern as the DataSet's Clone: the copy's column fields are rebound to its own
            ''' columns by InitVars.
            ''' </summary>
            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T110DataTable = CType(MyBase.Clone(), T110DataTable)
                cln.InitVars()
                Return cln
            End Function

            ''' <summary>
            ''' The base Clone and Copy call this to make the new table. Returning T110DataTable is
            ''' what lets the cast in Clone succeed.
            ''' </summary>
            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T110DataTable()
            End Function

            ''' <summary>
            ''' Missing columns leave their field Nothing, and a typed property that uses that field
            ''' then fails when read.
            ''' </summary>
            Friend Sub InitVars()
                Me.columnA000_基礎単価標準ID = MyBase.Columns("A000_基礎単価標準ID")
                Me.columnM020_単位換算式 = MyBase.Columns("M020_単位換算式")
                Me.columnC010_単価 = MyBase.Columns("C010_単価")
                Me.columnM900_M_予備1 = MyBase.Columns("M900_M_予備1")
            End Sub

            ''' <summary>
            ''' Defines four columns: C010_単価 is Decimal and the other three are String. None sets
            ''' AllowDBNull False and no primary key is set, so every column accepts DBNull.
            ''' </summary>
            Private Sub InitClass()
                Me.columnA000_基礎単価標準ID = New Global.System.Data.DataColumn("A000_基礎単価標準ID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA000_基礎単価標準ID)
                Me.columnM020_単位換算式 = New Global.System.Data.DataColumn("M020_単位換算式", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM020_単位換算式)
                Me.columnC010_単価 = New Global.System.Data.DataColumn("C010_単価", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC010_単価)
                Me.columnM900_M_予備1 = New Global.System.Data.DataColumn("M900_M_予備1", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM900_M_予備1)
            End Sub

            ''' <summary>
            ''' Every row the table creates, whether from NewRow or from loading, comes back as a
            ''' T110Row.
            ''' </summary>
            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T110Row(builder)
            End Function

            ''' <summary>
            ''' Tells the base DataTable which row class to allocate for arrays of rows.
            ''' </summary>
            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T110Row)
            End Function

            ''' <summary>
            ''' The base handler runs first, then the typed event passes the same row, cast to
            ''' T110Row, and the same action.
            ''' </summary>
            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T110RowChanged(Me, New T110RowChangeEvent(CType(e.Row, T110Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T110RowChanging(Me, New T110RowChangeEvent(CType(e.Row, T110Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T110RowDeleted(Me, New T110RowChangeEvent(CType(e.Row, T110Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T110RowDeleting(Me, New T110RowChangeEvent(CType(e.Row, T110Row), e.Action))
            End Sub

        End Class

        Partial Public Class T110Row
            Inherits Global.System.Data.DataRow

            ''' <summary>
            ''' The owning table is captured once, so each property reaches its column through the
            ''' table's cached column fields.
            ''' </summary>
            Private tableT110 As T110DataTable

            ''' <summary>
            ''' Me.Table is the T110DataTable whose NewRowFromBuilder created this row, so the cast
            ''' holds.
            ''' </summary>
            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT110 = CType(Me.Table, T110DataTable)
            End Sub

            ''' <summary>
            ''' A DBNull value cannot be cast to String. The InvalidCastException is rethrown as
            ''' StrongTypingException, whose Japanese message says the column value is DBNull. Call
            ''' IsA000_基礎単価標準IDNull before reading a column that may be empty.
            ''' </summary>
            Public Property A000_基礎単価標準ID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT110.A000_基礎単価標準IDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T110' にある列 'A000_基礎単価標準ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT110.A000_基礎単価標準IDColumn) = value
                End Set
            End Property

            ''' <summary>
            ''' Same DBNull rule as A000_基礎単価標準ID: an empty cell throws StrongTypingException on
            ''' read.
            ''' </summary>
            Public Property M020_単位換算式() As String
                Get
                    Try
                        Return CType(Me(Me.tableT110.M020_単位換算式Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T110' にある列 'M020_単位換算式' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT110.M020_単位換算式Column) = value
                End Set
            End Property

            ''' <summary>
            ''' The setter takes a Decimal, so it cannot store an empty value; use SetC010_単価Null
            ''' for that. Reading DBNull throws StrongTypingException, so a row loaded without a
            ''' price needs IsC010_単価Null checked before this getter is used.
            ''' </summary>
            Public Property C010_単価() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableT110.C010_単価Column), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T110' にある列 'C010_単価' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableT110.C010_単価Column) = value
                End Set
            End Property

            ''' <summary>
            ''' Reading throws StrongTypingException when the value is DBNull, so check
            ''' IsM900_M_予備1Null first.
            ''' </summary>
            Public Property M900_M_予備1() As String
                Get
                    Try
                        Return CType(Me(Me.tableT110.M900_M_予備1Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T110' にある列 'M900_M_予備1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT110.M900_M_予備1Column) = value
                End Set
            End Property

            ''' <summary>
            ''' True when the row's current value is DBNull. This is the guard for the getter, which
            ''' throws in that case.
            ''' </summary>
            Public Function IsA000_基礎単価標準IDNull() As Boolean
                Return Me.IsNull(Me.tableT110.A000_基礎単価標準IDColumn)
            End Function

            ''' <summary>
            ''' Writes DBNull.Value, which the String setter cannot express, and raises the row
            ''' change events.
            ''' </summary>
            Public Sub SetA000_基礎単価標準IDNull()
                Me(Me.tableT110.A000_基礎単価標準IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM020_単位換算式Null() As Boolean
                Return Me.IsNull(Me.tableT110.M020_単位換算式Column)
            End Function

            Public Sub SetM020_単位換算式Null()
                Me(Me.tableT110.M020_単位換算式Column) = Global.System.Convert.DBNull
            End Sub

            ''' <summary>
            ''' Check this before reading C010_単価, since a Decimal property has no way to return an
            ''' empty value.
            ''' </summary>
            Public Function IsC010_単価Null() As Boolean
                Return Me.IsNull(Me.tableT110.C010_単価Column)
            End Function

            ''' <summary>
            ''' The only way to clear the price, because the C010_単価 setter accepts only a Decimal.
            ''' </summary>
            Public Sub SetC010_単価Null()
                Me(Me.tableT110.C010_単価Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM900_M_予備1Null() As Boolean
                Return Me.IsNull(Me.tableT110.M900_M_予備1Column)
            End Function

            Public Sub SetM900_M_予備1Null()
                Me(Me.tableT110.M900_M_予備1Column) = Global.System.Convert.DBNull
            End Sub

        End Class

        ''' <summary>
        ''' Event data for the typed row events. Row and Action are fixed at construction and
        ''' exposed read-only.
        ''' </summary>
        Public Class T110RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T110Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T110Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T110Row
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
