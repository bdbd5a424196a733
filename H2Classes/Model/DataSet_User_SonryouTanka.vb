' Typed DataSet DataSet_User_SonryouTanka: the tables, columns and members the program uses (plain form of a
' Visual Studio typed DataSet). Filled and saved through DataManager_* (System.Data.OleDb).
Namespace H2Classes.Model

    <Global.System.Serializable(), Global.System.ComponentModel.DesignerCategoryAttribute("code")>
    Partial Public Class DataSet_User_SonryouTanka
        Inherits Global.System.Data.DataSet

        ''' <summary>
        ''' Holds the single table that InitClass creates. InitVars re-reads it from Tables by the
        ''' name "T220" when a copy is made.
        ''' </summary>
        Private tableT220 As T220DataTable

        ''' <summary>
        ''' Runs InitClass between BeginInit and EndInit. Once the constructor returns, T220 exists
        ''' and has no rows.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Returns the cached field, which is Nothing if InitVars found no table named "T220".
        ''' </summary>
        Public ReadOnly Property T220() As T220DataTable
            Get
                Return Me.tableT220
            End Get
        End Property

        ''' <summary>
        ''' The base clone copies structure only, no rows. InitVars must run afterwards so that
        ''' tableT220 in the copy refers to the copy's own table.
        ''' </summary>
        Public Overrides Function Clone() As Global.System.Data.DataSet
            Dim cln As DataSet_User_SonryouTanka = CType(MyBase.Clone(), DataSet_User_SonryouTanka)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' Base-class hook for building the derived schema; it performs the same three steps as the
        ''' constructor.
        ''' </summary>
        Protected Overrides Sub InitializeDerivedDataSet()
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Looks the table up by name in Tables. On a miss the field becomes Nothing and the column
        ''' fields are left as they were.
        ''' </summary>
        Friend Sub InitVars()
            Me.tableT220 = CType(MyBase.Tables("T220"), T220DataTable)
            If Me.tableT220 IsNot Nothing Then Me.tableT220.InitVars()
        End Sub

        ''' <summary>
        ''' With EnforceConstraints set to False, rows are not validated when they arrive. The
        ''' DataSetName set here is the DataSet's name, which is used, for example, as the root
        ''' element when the DataSet is written as XML.
        ''' </summary>
        Private Sub InitClass()
            Me.DataSetName = "DataSet_User_SonryouTanka"
            Me.EnforceConstraints = False
            Me.tableT220 = New T220DataTable()
            MyBase.Tables.Add(Me.tableT220)
        End Sub

        ''' <summary>
        ''' Handler type for the four T220 events; the sender is the table.
        ''' </summary>
        Public Delegate Sub T220RowChangeEventHandler(ByVal sender As Object, ByVal e As T220RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T220DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T220Row)

            ''' <summary>
            ''' C014_運転1時間当たり換算値損料_13欄 and C015_供用1日_当たり換算値損料_15欄 are the two Decimal columns;
            ''' M900_M_予備1 and M020_単位換算式 are the two String columns. These fields let the row
            ''' properties index by column object.
            ''' </summary>
            Private columnC014_運転1時間当たり換算値損料_13欄 As Global.System.Data.DataColumn
            Private columnM900_M_予備1 As Global.System.Data.DataColumn
            Private columnC015_供用1日_当たり換算値損料_15欄 As Global.System.Data.DataColumn
            Private columnM020_単位換算式 As Global.System.Data.DataColumn

            ''' <summary>
            ''' "T220" must be set as the name before the columns are built, so that the parent
            ''' DataSet's InitVars finds the table by that name.
            ''' </summary>
            Public Sub New()
                MyBase.New()
                Me.TableName = "T220"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            ''' <summary>
            ''' Deserialization path: the columns come back from info, and InitVars reattaches the
            ''' four fields to them by column name.
            ''' </summary>
            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property C014_運転1時間当たり換算値損料_13欄Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC014_運転1時間当たり換算値損料_13欄
                End Get
            End Property

            Public ReadOnly Property M900_M_予備1Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM900_M_予備1
                End Get
            End Property

            Public ReadOnly Property C015_供用1日_当たり換算値損料_15欄Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC015_供用1日_当たり換算値損料_15欄
                End Get
            End Property

            Public ReadOnly Property M020_単位換算式Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM020_単位換算式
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
            ''' Positional access: an out-of-range index throws from Rows. The cast to T220Row holds
            ''' because NewRowFromBuilder creates every row.
            ''' </summary>
            Default Public ReadOnly Property Item(ByVal index As Integer) As T220Row
                Get
                    Return CType(Me.Rows(index), T220Row)
                End Get
            End Property

            ''' <summary>
            ''' Yields each row as a T220Row on demand. Adding or removing rows in the middle of the
            ''' loop breaks the enumeration.
            ''' </summary>
            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T220Row) Implements Global.System.Collections.Generic.IEnumerable(Of T220Row).GetEnumerator
                Return Me.Rows.Cast(Of T220Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T220RowChanging As T220RowChangeEventHandler
            Public Event T220RowChanged As T220RowChangeEventHandler
            Public Event T220RowDeleting As T220RowChangeEventHandler
            Public Event T220RowDeleted As T220RowChangeEventHandler

            ''' <summary>
            ''' Accepts only a detached row made by NewT220Row on this same table; any other row
            ''' makes Rows.Add throw.
            ''' </summary>
            Public Overloads Sub AddT220Row(ByVal row As T220Row)
                Me.Rows.Add(row)
            End Sub

            ''' <summary>
            ''' The new row is detached and all four cells are DBNull until set. Reading
            ''' C014_運転1時間当たり換算値損料_13欄 straight away therefore throws StrongTypingException.
            ''' </summary>
            Public Function NewT220Row() As T220Row
                Return CType(Me.NewRow(), T220Row)
            End Function

            ''' <summary>
            ''' The removal is immediate and already accepted, so nothing is left in the table for a
            ''' later update to send as a delete.
            ''' </summary>
            Public Sub RemoveT220Row(ByVal row As T220Row)
                Me.Rows.Remove(row)
            End Sub

            ''' <summary>
            ''' Makes a structure-only copy. InitVars then rebinds the four column fields so they
            ''' refer to the copy's own columns.
            ''' </summary>
            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T220DataTable = CType(MyBase.Clone(), T220DataTable)
                cln.InitVars()
                Return cln
            End Function

            ''' <summary>
            ''' Returns the typed table, so base copy routines and the cast in Clone receive a
            ''' T220DataTable.
            ''' </summary>
            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T220DataTable()
            End Function

            ''' <summary>
            ''' Each field is found by exact column name; if a column has been renamed, its field is
            ''' left Nothing.
            ''' </summary>
            Friend Sub InitVars()
                Me.columnC014_運転1時間当たり換算値損料_13欄 = MyBase.Columns("C014_運転1時間当たり換算値損料_13欄")
                Me.columnM900_M_予備1 = MyBase.Columns("M900_M_予備1")
                Me.columnC015_供用1日_当たり換算値損料_15欄 = MyBase.Columns("C015_供用1日_当たり換算値損料_15欄")
                Me.columnM020_単位換算式 = MyBase.Columns("M020_単位換算式")
            End Sub

            ''' <summary>
            ''' Columns are added in this order, giving indexes 0 to 3. All of them accept DBNull
            ''' and none has a default value.
            ''' </summary>
            Private Sub InitClass()
                Me.columnC014_運転1時間当たり換算値損料_13欄 = New Global.System.Data.DataColumn("C014_運転1時間当たり換算値損料_13欄", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC014_運転1時間当たり換算値損料_13欄)
                Me.columnM900_M_予備1 = New Global.System.Data.DataColumn("M900_M_予備1", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM900_M_予備1)
                Me.columnC015_供用1日_当たり換算値損料_15欄 = New Global.System.Data.DataColumn("C015_供用1日_当たり換算値損料_15欄", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC015_供用1日_当たり換算値損料_15欄)
                Me.columnM020_単位換算式 = New Global.System.Data.DataColumn("M020_単位換算式", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM020_単位換算式)
            End Sub

            ''' <summary>
            ''' Every row this table creates is a T220Row, which the casts in Item, the enumerator
            ''' and the event overrides depend on.
            ''' </summary>
            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T220Row(builder)
            End Function

            ''' <summary>
            ''' Row type reported to the base class for typed row arrays.
            ''' </summary>
            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T220Row)
            End Function

            ''' <summary>
            ''' Base processing runs first; then T220RowChanged is raised with the row cast to
            ''' T220Row.
            ''' </summary>
            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T220RowChanged(Me, New T220RowChangeEvent(CType(e.Row, T220Row), e.Action))
            End Sub

            ''' <summary>
            ''' Raised before the change is committed. An exception thrown by a handler propagates
            ''' out of the operation that triggered the change.
            ''' </summary>
            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T220RowChanging(Me, New T220RowChangeEvent(CType(e.Row, T220Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T220RowDeleted(Me, New T220RowChangeEvent(CType(e.Row, T220Row), e.Action))
            End Sub

            ''' <summary>
            ''' At this point the row is not yet deleted, so handlers can still read its values.
            ''' </summary>
            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T220RowDeleting(Me, New T220RowChangeEvent(CType(e.Row, T220Row), e.Action))
            End Sub

        End Class

        Partial Public Class T220Row
            Inherits Global.System.Data.DataRow

            ''' <summary>
            ''' The owning table, kept from construction; every property accessor goes through its
            ''' column fields.
            ''' </summary>
            Private tableT220 As T220DataTable

            ''' <summary>
            ''' Called only through NewRowFromBuilder, by which time the builder has already set
            ''' Me.Table.
            ''' </summary>
            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT220 = CType(Me.Table, T220DataTable)
            End Sub

            ''' <summary>
            ''' Example: a cell holding 3400 returns 3400D. A DBNull cell raises
            ''' StrongTypingException wrapping the InvalidCastException, so guard the call with
            ''' IsC014_運転1時間当たり換算値損料_13欄Null.
            ''' </summary>
            Public Property C014_運転1時間当たり換算値損料_13欄() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableT220.C014_運転1時間当たり換算値損料_13欄Column), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T220' にある列 'C014_運転1時間当たり換算値損料_13欄' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    ' On an attached row, this assignment raises T220RowChanging and then
                    ' T220RowChanged with the action Change.
                    Me(Me.tableT220.C014_運転1時間当たり換算値損料_13欄Column) = value
                End Set
            End Property

            ''' <summary>
            ''' An empty string is returned unchanged; only DBNull makes this getter throw.
            ''' </summary>
            Public Property M900_M_予備1() As String
                Get
                    Try
                        Return CType(Me(Me.tableT220.M900_M_予備1Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T220' にある列 'M900_M_予備1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT220.M900_M_予備1Column) = value
                End Set
            End Property

            ''' <summary>
            ''' Read independently of C014_運転1時間当たり換算値損料_13欄, so one row may hold a value in one
            ''' Decimal column and DBNull in the other.
            ''' </summary>
            Public Property C015_供用1日_当たり換算値損料_15欄() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableT220.C015_供用1日_当たり換算値損料_15欄Column), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T220' にある列 'C015_供用1日_当たり換算値損料_15欄' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableT220.C015_供用1日_当たり換算値損料_15欄Column) = value
                End Set
            End Property

            Public Property M020_単位換算式() As String
                Get
                    Try
                        Return CType(Me(Me.tableT220.M020_単位換算式Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T220' にある列 'M020_単位換算式' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT220.M020_単位換算式Column) = value
                End Set
            End Property

            ''' <summary>
            ''' Tests for DBNull without casting, so unlike the getter it does not throw.
            ''' </summary>
            Public Function IsC014_運転1時間当たり換算値損料_13欄Null() As Boolean
                Return Me.IsNull(Me.tableT220.C014_運転1時間当たり換算値損料_13欄Column)
            End Function

            ''' <summary>
            ''' Writes DBNull. Calling the matching getter then throws StrongTypingException until a
            ''' value is set again.
            ''' </summary>
            Public Sub SetC014_運転1時間当たり換算値損料_13欄Null()
                Me(Me.tableT220.C014_運転1時間当たり換算値損料_13欄Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM900_M_予備1Null() As Boolean
                Return Me.IsNull(Me.tableT220.M900_M_予備1Column)
            End Function

            Public Sub SetM900_M_予備1Null()
                Me(Me.tableT220.M900_M_予備1Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC015_供用1日_当たり換算値損料_15欄Null() As Boolean
                Return Me.IsNull(Me.tableT220.C015_供用1日_当たり換算値損料_15欄Column)
            End Function

            Public Sub SetC015_供用1日_当たり換算値損料_15欄Null()
                Me(Me.tableT220.C015_供用1日_当たり換算値損料_15欄Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM020_単位換算式Null() As Boolean
                Return Me.IsNull(Me.tableT220.M020_単位換算式Column)
            End Function

            Public Sub SetM020_単位換算式Null()
                Me(Me.tableT220.M020_単位換算式Column) = Global.System.Convert.DBNull
            End Sub

        End Class

        ''' <summary>
        ''' Carries the row and the DataRowAction taken from the base event args; both are read-only
        ''' after construction.
        ''' </summary>
        Public Class T220RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T220Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T220Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T220Row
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
