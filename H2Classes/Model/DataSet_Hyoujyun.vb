' Typed DataSet DataSet_Hyoujyun: the tables, columns and members the program uses (plain form of a
' Visual Studio typed DataSet). Filled and saved through DataManager_* (System.Data.OleDb).
Namespace H2Classes.Model

    <Global.System.Serializable(), Global.System.ComponentModel.DesignerCategoryAttribute("code")>
    Partial Public Class DataSet_Hyoujyun
        Inherits Global.System.Data.DataSet

        Private tableT110 As T110DataTable
        Private tableT114 As T114DataTable
        Private tableT116 As T116DataTable
        Private tableT120 As T120DataTable
        Private tableT122 As T122DataTable
        Private tableT124 As T124DataTable
        Private tableT126 As T126DataTable
        Private tableT130 As T130DataTable
        Private tableT131 As T131DataTable
        Private tableT146 As T146DataTable
        Private tableT151 As T151DataTable
        Private tableT152 As T152DataTable
        Private tableT153 As T153DataTable
        Private tableT154 As T154DataTable
        Private tableT156 As T156DataTable
        Private tableT164 As T164DataTable
        Private tableT166 As T166DataTable
        Private tableT180 As T180DataTable
        Private tableT182 As T182DataTable
        Private tableT184 As T184DataTable

        Public Sub New()
            MyBase.New()
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        Public ReadOnly Property T110() As T110DataTable
            Get
                Return Me.tableT110
            End Get
        End Property

        Public ReadOnly Property T114() As T114DataTable
            Get
                Return Me.tableT114
            End Get
        End Property

        Public ReadOnly Property T116() As T116DataTable
            Get
                Return Me.tableT116
            End Get
        End Property

        Public ReadOnly Property T120() As T120DataTable
            Get
                Return Me.tableT120
            End Get
        End Property

        Public ReadOnly Property T122() As T122DataTable
            Get
                Return Me.tableT122
            End Get
        End Property

        Public ReadOnly Property T124() As T124DataTable
            Get
                Return Me.tableT124
            End Get
        End Property

        Public ReadOnly Property T126() As T126DataTable
            Get
                Return Me.tableT126
            End Get
        End Property

        Public ReadOnly Property T130() As T130DataTable
            Get
                Return Me.tableT130
            End Get
        End Property

        Public ReadOnly Property T131() As T131DataTable
            Get
                Return Me.tableT131
            End Get
        End Property

        Public ReadOnly Property T146() As T146DataTable
            Get
                Return Me.tableT146
            End Get
        End Property

        Public ReadOnly Property T151() As T151DataTable
            Get
                Return Me.tableT151
            End Get
        End Property

        Public ReadOnly Property T152() As T152DataTable
            Get
                Return Me.tableT152
            End Get
        End Property

        Public ReadOnly Property T153() As T153DataTable
            Get
                Return Me.tableT153
            End Get
        End Property

        Public ReadOnly Property T154() As T154DataTable
            Get
                Return Me.tableT154
            End Get
        End Property

        Public ReadOnly Property T156() As T156DataTable
            Get
                Return Me.tableT156
            End Get
        End Property

        Public ReadOnly Property T164() As T164DataTable
            Get
                Return Me.tableT164
            End Get
        End Property

        Public ReadOnly Property T166() As T166DataTable
            Get
                Return Me.tableT166
            End Get
        End Property

        Public ReadOnly Property T180() As T180DataTable
            Get
                Return Me.tableT180
            End Get
        End Property

        Public ReadOnly Property T182() As T182DataTable
            Get
                Return Me.tableT182
            End Get
        End Property

        Public ReadOnly Property T184() As T184DataTable
            Get
                Return Me.tableT184
            End Get
        End Property

        Public Overrides Function Clone() As Global.System.Data.DataSet
            Dim cln As DataSet_Hyoujyun = CType(MyBase.Clone(), DataSet_Hyoujyun)
            cln.InitVars()
            Return cln
        End Function

        Protected Overrides Sub InitializeDerivedDataSet()
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        Friend Sub InitVars()
            Me.tableT110 = CType(MyBase.Tables("T110"), T110DataTable)
            If Me.tableT110 IsNot Nothing Then Me.tableT110.InitVars()
            Me.tableT114 = CType(MyBase.Tables("T114"), T114DataTable)
            If Me.tableT114 IsNot Nothing Then Me.tableT114.InitVars()
            Me.tableT116 = CType(MyBase.Tables("T116"), T116DataTable)
            If Me.tableT116 IsNot Nothing Then Me.tableT116.InitVars()
            Me.tableT120 = CType(MyBase.Tables("T120"), T120DataTable)
            If Me.tableT120 IsNot Nothing Then Me.tableT120.InitVars()
            Me.tableT122 = CType(MyBase.Tables("T122"), T122DataTable)
            If Me.tableT122 IsNot Nothing Then Me.tableT122.InitVars()
            Me.tableT124 = CType(MyBase.Tables("T124"), T124DataTable)
            If Me.tableT124 IsNot Nothing Then Me.tableT124.InitVars()
            Me.tableT126 = CType(MyBase.Tables("T126"), T126DataTable)
            If Me.tableT126 IsNot Nothing Then Me.tableT126.InitVars()
            Me.tableT130 = CType(MyBase.Tables("T130"), T130DataTable)
            If Me.tableT130 IsNot Nothing Then Me.tableT130.InitVars()
            Me.tableT131 = CType(MyBase.Tables("T131"), T131DataTable)
            If Me.tableT131 IsNot Nothing Then Me.tableT131.InitVars()
            Me.tableT146 = CType(MyBase.Tables("T146"), T146DataTable)
            If Me.tableT146 IsNot Nothing Then Me.tableT146.InitVars()
            Me.tableT151 = CType(MyBase.Tables("T151"), T151DataTable)
            If Me.tableT151 IsNot Nothing Then Me.tableT151.InitVars()
            Me.tableT152 = CType(MyBase.Tables("T152"), T152DataTable)
            If Me.tableT152 IsNot Nothing Then Me.tableT152.InitVars()
            Me.tableT153 = CType(MyBase.Tables("T153"), T153DataTable)
            If Me.tableT153 IsNot Nothing Then Me.tableT153.InitVars()
            Me.tableT154 = CType(MyBase.Tables("T154"), T154DataTable)
            If Me.tableT154 IsNot Nothing Then Me.tableT154.InitVars()
            Me.tableT156 = CType(MyBase.Tables("T156"), T156DataTable)
            If Me.tableT156 IsNot Nothing Then Me.tableT156.InitVars()
            Me.tableT164 = CType(MyBase.Tables("T164"), T164DataTable)
            If Me.tableT164 IsNot Nothing Then Me.tableT164.InitVars()
            Me.tableT166 = CType(MyBase.Tables("T166"), T166DataTable)
            If Me.tableT166 IsNot Nothing Then Me.tableT166.InitVars()
            Me.tableT180 = CType(MyBase.Tables("T180"), T180DataTable)
            If Me.tableT180 IsNot Nothing Then Me.tableT180.InitVars()
            Me.tableT182 = CType(MyBase.Tables("T182"), T182DataTable)
            If Me.tableT182 IsNot Nothing Then Me.tableT182.InitVars()
            Me.tableT184 = CType(MyBase.Tables("T184"), T184DataTable)
            If Me.tableT184 IsNot Nothing Then Me.tableT184.InitVars()
        End Sub

        Private Sub InitClass()
            Me.DataSetName = "DataSet_Hyoujyun"
            Me.EnforceConstraints = False
            Me.tableT110 = New T110DataTable()
            MyBase.Tables.Add(Me.tableT110)
            Me.tableT114 = New T114DataTable()
            MyBase.Tables.Add(Me.tableT114)
            Me.tableT116 = New T116DataTable()
            MyBase.Tables.Add(Me.tableT116)
            Me.tableT120 = New T120DataTable()
            MyBase.Tables.Add(Me.tableT120)
            Me.tableT122 = New T122DataTable()
            MyBase.Tables.Add(Me.tableT122)
            Me.tableT124 = New T124DataTable()
            MyBase.Tables.Add(Me.tableT124)
            Me.tableT126 = New T126DataTable()
            MyBase.Tables.Add(Me.tableT126)
            Me.tableT130 = New T130DataTable()
            MyBase.Tables.Add(Me.tableT130)
            Me.tableT131 = New T131DataTable()
            MyBase.Tables.Add(Me.tableT131)
            Me.tableT146 = New T146DataTable()
            MyBase.Tables.Add(Me.tableT146)
            Me.tableT151 = New T151DataTable()
            MyBase.Tables.Add(Me.tableT151)
            Me.tableT152 = New T152DataTable()
            MyBase.Tables.Add(Me.tableT152)
            Me.tableT153 = New T153DataTable()
            MyBase.Tables.Add(Me.tableT153)
            Me.tableT154 = New T154DataTable()
            MyBase.Tables.Add(Me.tableT154)
            Me.tableT156 = New T156DataTable()
            MyBase.Tables.Add(Me.tableT156)
            Me.tableT164 = New T164DataTable()
            MyBase.Tables.Add(Me.tableT164)
            Me.tableT166 = New T166DataTable()
            MyBase.Tables.Add(Me.tableT166)
            Me.tableT180 = New T180DataTable()
            MyBase.Tables.Add(Me.tableT180)
            Me.tableT182 = New T182DataTable()
            MyBase.Tables.Add(Me.tableT182)
            Me.tableT184 = New T184DataTable()
            MyBase.Tables.Add(Me.tableT184)
        End Sub

        Public Delegate Sub T110RowChangeEventHandler(ByVal sender As Object, ByVal e As T110RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T110DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T110Row)

            Private columnA000_基礎単価標準ID As Global.System.Data.DataColumn
            Private columnM020_単位換算式 As Global.System.Data.DataColumn
            Private columnC010_単価 As Global.System.Data.DataColumn
            Private columnM900_M_予備1 As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T110"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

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

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As T110Row
                Get
                    Return CType(Me.Rows(index), T110Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T110Row) Implements Global.System.Collections.Generic.IEnumerable(Of T110Row).GetEnumerator
                Return Me.Rows.Cast(Of T110Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T110RowChanging As T110RowChangeEventHandler
            Public Event T110RowChanged As T110RowChangeEventHandler
            Public Event T110RowDeleting As T110RowChangeEventHandler
            Public Event T110RowDeleted As T110RowChangeEventHandler

            Public Overloads Sub AddT110Row(ByVal row As T110Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT110Row() As T110Row
                Return CType(Me.NewRow(), T110Row)
            End Function

            Public Sub RemoveT110Row(ByVal row As T110Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T110DataTable = CType(MyBase.Clone(), T110DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T110DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnA000_基礎単価標準ID = MyBase.Columns("A000_基礎単価標準ID")
                Me.columnM020_単位換算式 = MyBase.Columns("M020_単位換算式")
                Me.columnC010_単価 = MyBase.Columns("C010_単価")
                Me.columnM900_M_予備1 = MyBase.Columns("M900_M_予備1")
            End Sub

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

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T110Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T110Row)
            End Function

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

            Private tableT110 As T110DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT110 = CType(Me.Table, T110DataTable)
            End Sub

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

            Public Function IsA000_基礎単価標準IDNull() As Boolean
                Return Me.IsNull(Me.tableT110.A000_基礎単価標準IDColumn)
            End Function

            Public Sub SetA000_基礎単価標準IDNull()
                Me(Me.tableT110.A000_基礎単価標準IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM020_単位換算式Null() As Boolean
                Return Me.IsNull(Me.tableT110.M020_単位換算式Column)
            End Function

            Public Sub SetM020_単位換算式Null()
                Me(Me.tableT110.M020_単位換算式Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC010_単価Null() As Boolean
                Return Me.IsNull(Me.tableT110.C010_単価Column)
            End Function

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

        Public Delegate Sub T114RowChangeEventHandler(ByVal sender As Object, ByVal e As T114RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T114DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T114Row)

            Private columnA004_基礎単価標準ID As Global.System.Data.DataColumn
            Private columnD000_運用開始年月 As Global.System.Data.DataColumn
            Private columnD001_有効終了年月 As Global.System.Data.DataColumn
            Private columnA011_名称 As Global.System.Data.DataColumn
            Private columnA012_規格 As Global.System.Data.DataColumn
            Private columnA014_単位 As Global.System.Data.DataColumn
            Private columnA000_基礎単価カウントID As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T114"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property A004_基礎単価標準IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA004_基礎単価標準ID
                End Get
            End Property

            Public ReadOnly Property D000_運用開始年月Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD000_運用開始年月
                End Get
            End Property

            Public ReadOnly Property D001_有効終了年月Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD001_有効終了年月
                End Get
            End Property

            Public ReadOnly Property A011_名称Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA011_名称
                End Get
            End Property

            Public ReadOnly Property A012_規格Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA012_規格
                End Get
            End Property

            Public ReadOnly Property A014_単位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA014_単位
                End Get
            End Property

            Public ReadOnly Property A000_基礎単価カウントIDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA000_基礎単価カウントID
                End Get
            End Property

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As T114Row
                Get
                    Return CType(Me.Rows(index), T114Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T114Row) Implements Global.System.Collections.Generic.IEnumerable(Of T114Row).GetEnumerator
                Return Me.Rows.Cast(Of T114Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T114RowChanging As T114RowChangeEventHandler
            Public Event T114RowChanged As T114RowChangeEventHandler
            Public Event T114RowDeleting As T114RowChangeEventHandler
            Public Event T114RowDeleted As T114RowChangeEventHandler

            Public Overloads Sub AddT114Row(ByVal row As T114Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT114Row() As T114Row
                Return CType(Me.NewRow(), T114Row)
            End Function

            Public Sub RemoveT114Row(ByVal row As T114Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T114DataTable = CType(MyBase.Clone(), T114DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T114DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnA004_基礎単価標準ID = MyBase.Columns("A004_基礎単価標準ID")
                Me.columnD000_運用開始年月 = MyBase.Columns("D000_運用開始年月")
                Me.columnD001_有効終了年月 = MyBase.Columns("D001_有効終了年月")
                Me.columnA011_名称 = MyBase.Columns("A011_名称")
                Me.columnA012_規格 = MyBase.Columns("A012_規格")
                Me.columnA014_単位 = MyBase.Columns("A014_単位")
                Me.columnA000_基礎単価カウントID = MyBase.Columns("A000_基礎単価カウントID")
            End Sub

            Private Sub InitClass()
                Me.columnA004_基礎単価標準ID = New Global.System.Data.DataColumn("A004_基礎単価標準ID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA004_基礎単価標準ID)
                Me.columnD000_運用開始年月 = New Global.System.Data.DataColumn("D000_運用開始年月", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD000_運用開始年月)
                Me.columnD001_有効終了年月 = New Global.System.Data.DataColumn("D001_有効終了年月", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD001_有効終了年月)
                Me.columnA011_名称 = New Global.System.Data.DataColumn("A011_名称", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA011_名称)
                Me.columnA012_規格 = New Global.System.Data.DataColumn("A012_規格", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA012_規格)
                Me.columnA014_単位 = New Global.System.Data.DataColumn("A014_単位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA014_単位)
                Me.columnA000_基礎単価カウントID = New Global.System.Data.DataColumn("A000_基礎単価カウントID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA000_基礎単価カウントID)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T114Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T114Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T114RowChanged(Me, New T114RowChangeEvent(CType(e.Row, T114Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T114RowChanging(Me, New T114RowChangeEvent(CType(e.Row, T114Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T114RowDeleted(Me, New T114RowChangeEvent(CType(e.Row, T114Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T114RowDeleting(Me, New T114RowChangeEvent(CType(e.Row, T114Row), e.Action))
            End Sub

        End Class

        Partial Public Class T114Row
            Inherits Global.System.Data.DataRow

            Private tableT114 As T114DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT114 = CType(Me.Table, T114DataTable)
            End Sub

            Public Property A004_基礎単価標準ID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT114.A004_基礎単価標準IDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T114' にある列 'A004_基礎単価標準ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT114.A004_基礎単価標準IDColumn) = value
                End Set
            End Property

            Public Property D000_運用開始年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT114.D000_運用開始年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T114' にある列 'D000_運用開始年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT114.D000_運用開始年月Column) = value
                End Set
            End Property

            Public Property D001_有効終了年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT114.D001_有効終了年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T114' にある列 'D001_有効終了年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT114.D001_有効終了年月Column) = value
                End Set
            End Property

            Public Property A011_名称() As String
                Get
                    Try
                        Return CType(Me(Me.tableT114.A011_名称Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T114' にある列 'A011_名称' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT114.A011_名称Column) = value
                End Set
            End Property

            Public Property A012_規格() As String
                Get
                    Try
                        Return CType(Me(Me.tableT114.A012_規格Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T114' にある列 'A012_規格' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT114.A012_規格Column) = value
                End Set
            End Property

            Public Property A014_単位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT114.A014_単位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T114' にある列 'A014_単位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT114.A014_単位Column) = value
                End Set
            End Property

            Public Property A000_基礎単価カウントID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT114.A000_基礎単価カウントIDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T114' にある列 'A000_基礎単価カウントID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT114.A000_基礎単価カウントIDColumn) = value
                End Set
            End Property

            Public Function IsA004_基礎単価標準IDNull() As Boolean
                Return Me.IsNull(Me.tableT114.A004_基礎単価標準IDColumn)
            End Function

            Public Sub SetA004_基礎単価標準IDNull()
                Me(Me.tableT114.A004_基礎単価標準IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD000_運用開始年月Null() As Boolean
                Return Me.IsNull(Me.tableT114.D000_運用開始年月Column)
            End Function

            Public Sub SetD000_運用開始年月Null()
                Me(Me.tableT114.D000_運用開始年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD001_有効終了年月Null() As Boolean
                Return Me.IsNull(Me.tableT114.D001_有効終了年月Column)
            End Function

            Public Sub SetD001_有効終了年月Null()
                Me(Me.tableT114.D001_有効終了年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA011_名称Null() As Boolean
                Return Me.IsNull(Me.tableT114.A011_名称Column)
            End Function

            Public Sub SetA011_名称Null()
                Me(Me.tableT114.A011_名称Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA012_規格Null() As Boolean
                Return Me.IsNull(Me.tableT114.A012_規格Column)
            End Function

            Public Sub SetA012_規格Null()
                Me(Me.tableT114.A012_規格Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA014_単位Null() As Boolean
                Return Me.IsNull(Me.tableT114.A014_単位Column)
            End Function

            Public Sub SetA014_単位Null()
                Me(Me.tableT114.A014_単位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA000_基礎単価カウントIDNull() As Boolean
                Return Me.IsNull(Me.tableT114.A000_基礎単価カウントIDColumn)
            End Function

            Public Sub SetA000_基礎単価カウントIDNull()
                Me(Me.tableT114.A000_基礎単価カウントIDColumn) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T114RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T114Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T114Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T114Row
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

        Public Delegate Sub T116RowChangeEventHandler(ByVal sender As Object, ByVal e As T116RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T116DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T116Row)

            Private columnA010_基礎単価ID As Global.System.Data.DataColumn
            Private columnA007_標準ユーザー As Global.System.Data.DataColumn
            Private columnD000_運用開始年月 As Global.System.Data.DataColumn
            Private columnD001_有効終了年月 As Global.System.Data.DataColumn
            Private columnM010_階層名_機械運転明細50Byte以内 As Global.System.Data.DataColumn
            Private columnM900_M_予備1 As Global.System.Data.DataColumn
            Private columnL004_0階層1明細 As Global.System.Data.DataColumn
            Private columnL000_設計書No As Global.System.Data.DataColumn
            Private columnL003_行 As Global.System.Data.DataColumn
            Private columnL001_カウントNo As Global.System.Data.DataColumn
            Private columnL002_親No As Global.System.Data.DataColumn
            Private columnA008_Type As Global.System.Data.DataColumn
            Private columnB000_制御 As Global.System.Data.DataColumn
            Private columnA006_区分 As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T116"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property A010_基礎単価IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA010_基礎単価ID
                End Get
            End Property

            Public ReadOnly Property A007_標準ユーザーColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA007_標準ユーザー
                End Get
            End Property

            Public ReadOnly Property D000_運用開始年月Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD000_運用開始年月
                End Get
            End Property

            Public ReadOnly Property D001_有効終了年月Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD001_有効終了年月
                End Get
            End Property

            Public ReadOnly Property M010_階層名_機械運転明細50Byte以内Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM010_階層名_機械運転明細50Byte以内
                End Get
            End Property

            Public ReadOnly Property M900_M_予備1Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM900_M_予備1
                End Get
            End Property

            Public ReadOnly Property L004_0階層1明細Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL004_0階層1明細
                End Get
            End Property

            Public ReadOnly Property L000_設計書NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL000_設計書No
                End Get
            End Property

            Public ReadOnly Property L003_行Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL003_行
                End Get
            End Property

            Public ReadOnly Property L001_カウントNoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL001_カウントNo
                End Get
            End Property

            Public ReadOnly Property L002_親NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL002_親No
                End Get
            End Property

            Public ReadOnly Property A008_TypeColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA008_Type
                End Get
            End Property

            Public ReadOnly Property B000_制御Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnB000_制御
                End Get
            End Property

            Public ReadOnly Property A006_区分Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA006_区分
                End Get
            End Property

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As T116Row
                Get
                    Return CType(Me.Rows(index), T116Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T116Row) Implements Global.System.Collections.Generic.IEnumerable(Of T116Row).GetEnumerator
                Return Me.Rows.Cast(Of T116Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T116RowChanging As T116RowChangeEventHandler
            Public Event T116RowChanged As T116RowChangeEventHandler
            Public Event T116RowDeleting As T116RowChangeEventHandler
            Public Event T116RowDeleted As T116RowChangeEventHandler

            Public Overloads Sub AddT116Row(ByVal row As T116Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT116Row() As T116Row
                Return CType(Me.NewRow(), T116Row)
            End Function

            Public Sub RemoveT116Row(ByVal row As T116Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T116DataTable = CType(MyBase.Clone(), T116DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T116DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnA010_基礎単価ID = MyBase.Columns("A010_基礎単価ID")
                Me.columnA007_標準ユーザー = MyBase.Columns("A007_標準ユーザー")
                Me.columnD000_運用開始年月 = MyBase.Columns("D000_運用開始年月")
                Me.columnD001_有効終了年月 = MyBase.Columns("D001_有効終了年月")
                Me.columnM010_階層名_機械運転明細50Byte以内 = MyBase.Columns("M010_階層名_機械運転明細50Byte以内")
                Me.columnM900_M_予備1 = MyBase.Columns("M900_M_予備1")
                Me.columnL004_0階層1明細 = MyBase.Columns("L004_0階層1明細")
                Me.columnL000_設計書No = MyBase.Columns("L000_設計書No")
                Me.columnL003_行 = MyBase.Columns("L003_行")
                Me.columnL001_カウントNo = MyBase.Columns("L001_カウントNo")
                Me.columnL002_親No = MyBase.Columns("L002_親No")
                Me.columnA008_Type = MyBase.Columns("A008_Type")
                Me.columnB000_制御 = MyBase.Columns("B000_制御")
                Me.columnA006_区分 = MyBase.Columns("A006_区分")
            End Sub

            Private Sub InitClass()
                Me.columnA010_基礎単価ID = New Global.System.Data.DataColumn("A010_基礎単価ID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA010_基礎単価ID)
                Me.columnA007_標準ユーザー = New Global.System.Data.DataColumn("A007_標準ユーザー", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA007_標準ユーザー)
                Me.columnD000_運用開始年月 = New Global.System.Data.DataColumn("D000_運用開始年月", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD000_運用開始年月)
                Me.columnD001_有効終了年月 = New Global.System.Data.DataColumn("D001_有効終了年月", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD001_有効終了年月)
                Me.columnM010_階層名_機械運転明細50Byte以内 = New Global.System.Data.DataColumn("M010_階層名_機械運転明細50Byte以内", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM010_階層名_機械運転明細50Byte以内)
                Me.columnM900_M_予備1 = New Global.System.Data.DataColumn("M900_M_予備1", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM900_M_予備1)
                Me.columnL004_0階層1明細 = New Global.System.Data.DataColumn("L004_0階層1明細", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL004_0階層1明細)
                Me.columnL000_設計書No = New Global.System.Data.DataColumn("L000_設計書No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL000_設計書No)
                Me.columnL003_行 = New Global.System.Data.DataColumn("L003_行", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL003_行)
                Me.columnL001_カウントNo = New Global.System.Data.DataColumn("L001_カウントNo", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL001_カウントNo)
                Me.columnL002_親No = New Global.System.Data.DataColumn("L002_親No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL002_親No)
                Me.columnA008_Type = New Global.System.Data.DataColumn("A008_Type", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA008_Type)
                Me.columnB000_制御 = New Global.System.Data.DataColumn("B000_制御", GetType(Global.System.Byte), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnB000_制御)
                Me.columnA006_区分 = New Global.System.Data.DataColumn("A006_区分", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA006_区分)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T116Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T116Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T116RowChanged(Me, New T116RowChangeEvent(CType(e.Row, T116Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T116RowChanging(Me, New T116RowChangeEvent(CType(e.Row, T116Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T116RowDeleted(Me, New T116RowChangeEvent(CType(e.Row, T116Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T116RowDeleting(Me, New T116RowChangeEvent(CType(e.Row, T116Row), e.Action))
            End Sub

        End Class

        Partial Public Class T116Row
            Inherits Global.System.Data.DataRow

            Private tableT116 As T116DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT116 = CType(Me.Table, T116DataTable)
            End Sub

            Public Property A010_基礎単価ID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT116.A010_基礎単価IDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T116' にある列 'A010_基礎単価ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT116.A010_基礎単価IDColumn) = value
                End Set
            End Property

            Public Property A007_標準ユーザー() As String
                Get
                    Try
                        Return CType(Me(Me.tableT116.A007_標準ユーザーColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T116' にある列 'A007_標準ユーザー' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT116.A007_標準ユーザーColumn) = value
                End Set
            End Property

            Public Property D000_運用開始年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT116.D000_運用開始年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T116' にある列 'D000_運用開始年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT116.D000_運用開始年月Column) = value
                End Set
            End Property

            Public Property D001_有効終了年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT116.D001_有効終了年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T116' にある列 'D001_有効終了年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT116.D001_有効終了年月Column) = value
                End Set
            End Property

            Public Property M010_階層名_機械運転明細50Byte以内() As String
                Get
                    Try
                        Return CType(Me(Me.tableT116.M010_階層名_機械運転明細50Byte以内Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T116' にある列 'M010_階層名_機械運転明細50Byte以内' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT116.M010_階層名_機械運転明細50Byte以内Column) = value
                End Set
            End Property

            Public Property M900_M_予備1() As String
                Get
                    Try
                        Return CType(Me(Me.tableT116.M900_M_予備1Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T116' にある列 'M900_M_予備1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT116.M900_M_予備1Column) = value
                End Set
            End Property

            Public Property L004_0階層1明細() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT116.L004_0階層1明細Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T116' にある列 'L004_0階層1明細' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT116.L004_0階層1明細Column) = value
                End Set
            End Property

            Public Property L000_設計書No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT116.L000_設計書NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T116' にある列 'L000_設計書No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT116.L000_設計書NoColumn) = value
                End Set
            End Property

            Public Property L003_行() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT116.L003_行Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T116' にある列 'L003_行' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT116.L003_行Column) = value
                End Set
            End Property

            Public Property L001_カウントNo() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT116.L001_カウントNoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T116' にある列 'L001_カウントNo' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT116.L001_カウントNoColumn) = value
                End Set
            End Property

            Public Property L002_親No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT116.L002_親NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T116' にある列 'L002_親No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT116.L002_親NoColumn) = value
                End Set
            End Property

            Public Property A008_Type() As String
                Get
                    Try
                        Return CType(Me(Me.tableT116.A008_TypeColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T116' にある列 'A008_Type' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT116.A008_TypeColumn) = value
                End Set
            End Property

            Public Property B000_制御() As Byte
                Get
                    Try
                        Return CType(Me(Me.tableT116.B000_制御Column), Byte)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T116' にある列 'B000_制御' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Byte)
                    Me(Me.tableT116.B000_制御Column) = value
                End Set
            End Property

            Public Property A006_区分() As String
                Get
                    Try
                        Return CType(Me(Me.tableT116.A006_区分Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T116' にある列 'A006_区分' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT116.A006_区分Column) = value
                End Set
            End Property

            Public Function IsA010_基礎単価IDNull() As Boolean
                Return Me.IsNull(Me.tableT116.A010_基礎単価IDColumn)
            End Function

            Public Sub SetA010_基礎単価IDNull()
                Me(Me.tableT116.A010_基礎単価IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA007_標準ユーザーNull() As Boolean
                Return Me.IsNull(Me.tableT116.A007_標準ユーザーColumn)
            End Function

            Public Sub SetA007_標準ユーザーNull()
                Me(Me.tableT116.A007_標準ユーザーColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD000_運用開始年月Null() As Boolean
                Return Me.IsNull(Me.tableT116.D000_運用開始年月Column)
            End Function

            Public Sub SetD000_運用開始年月Null()
                Me(Me.tableT116.D000_運用開始年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD001_有効終了年月Null() As Boolean
                Return Me.IsNull(Me.tableT116.D001_有効終了年月Column)
            End Function

            Public Sub SetD001_有効終了年月Null()
                Me(Me.tableT116.D001_有効終了年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM010_階層名_機械運転明細50Byte以内Null() As Boolean
                Return Me.IsNull(Me.tableT116.M010_階層名_機械運転明細50Byte以内Column)
            End Function

            Public Sub SetM010_階層名_機械運転明細50Byte以内Null()
                Me(Me.tableT116.M010_階層名_機械運転明細50Byte以内Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM900_M_予備1Null() As Boolean
                Return Me.IsNull(Me.tableT116.M900_M_予備1Column)
            End Function

            Public Sub SetM900_M_予備1Null()
                Me(Me.tableT116.M900_M_予備1Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL004_0階層1明細Null() As Boolean
                Return Me.IsNull(Me.tableT116.L004_0階層1明細Column)
            End Function

            Public Sub SetL004_0階層1明細Null()
                Me(Me.tableT116.L004_0階層1明細Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL000_設計書NoNull() As Boolean
                Return Me.IsNull(Me.tableT116.L000_設計書NoColumn)
            End Function

            Public Sub SetL000_設計書NoNull()
                Me(Me.tableT116.L000_設計書NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL003_行Null() As Boolean
                Return Me.IsNull(Me.tableT116.L003_行Column)
            End Function

            Public Sub SetL003_行Null()
                Me(Me.tableT116.L003_行Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL001_カウントNoNull() As Boolean
                Return Me.IsNull(Me.tableT116.L001_カウントNoColumn)
            End Function

            Public Sub SetL001_カウントNoNull()
                Me(Me.tableT116.L001_カウントNoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL002_親NoNull() As Boolean
                Return Me.IsNull(Me.tableT116.L002_親NoColumn)
            End Function

            Public Sub SetL002_親NoNull()
                Me(Me.tableT116.L002_親NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA008_TypeNull() As Boolean
                Return Me.IsNull(Me.tableT116.A008_TypeColumn)
            End Function

            Public Sub SetA008_TypeNull()
                Me(Me.tableT116.A008_TypeColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsB000_制御Null() As Boolean
                Return Me.IsNull(Me.tableT116.B000_制御Column)
            End Function

            Public Sub SetB000_制御Null()
                Me(Me.tableT116.B000_制御Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA006_区分Null() As Boolean
                Return Me.IsNull(Me.tableT116.A006_区分Column)
            End Function

            Public Sub SetA006_区分Null()
                Me(Me.tableT116.A006_区分Column) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T116RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T116Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T116Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T116Row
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

        Public Delegate Sub T120RowChangeEventHandler(ByVal sender As Object, ByVal e As T120RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T120DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T120Row)

            Private columnC014_運転1時間当たり換算値損料_13欄 As Global.System.Data.DataColumn
            Private columnC015_供用1日_当たり換算値損料_15欄 As Global.System.Data.DataColumn
            Private columnM020_単位換算式 As Global.System.Data.DataColumn
            Private columnM900_M_予備1 As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T120"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property C014_運転1時間当たり換算値損料_13欄Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC014_運転1時間当たり換算値損料_13欄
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

            Public ReadOnly Property M900_M_予備1Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM900_M_予備1
                End Get
            End Property

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As T120Row
                Get
                    Return CType(Me.Rows(index), T120Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T120Row) Implements Global.System.Collections.Generic.IEnumerable(Of T120Row).GetEnumerator
                Return Me.Rows.Cast(Of T120Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T120RowChanging As T120RowChangeEventHandler
            Public Event T120RowChanged As T120RowChangeEventHandler
            Public Event T120RowDeleting As T120RowChangeEventHandler
            Public Event T120RowDeleted As T120RowChangeEventHandler

            Public Overloads Sub AddT120Row(ByVal row As T120Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT120Row() As T120Row
                Return CType(Me.NewRow(), T120Row)
            End Function

            Public Sub RemoveT120Row(ByVal row As T120Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T120DataTable = CType(MyBase.Clone(), T120DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T120DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnC014_運転1時間当たり換算値損料_13欄 = MyBase.Columns("C014_運転1時間当たり換算値損料_13欄")
                Me.columnC015_供用1日_当たり換算値損料_15欄 = MyBase.Columns("C015_供用1日_当たり換算値損料_15欄")
                Me.columnM020_単位換算式 = MyBase.Columns("M020_単位換算式")
                Me.columnM900_M_予備1 = MyBase.Columns("M900_M_予備1")
            End Sub

            Private Sub InitClass()
                Me.columnC014_運転1時間当たり換算値損料_13欄 = New Global.System.Data.DataColumn("C014_運転1時間当たり換算値損料_13欄", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC014_運転1時間当たり換算値損料_13欄)
                Me.columnC015_供用1日_当たり換算値損料_15欄 = New Global.System.Data.DataColumn("C015_供用1日_当たり換算値損料_15欄", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC015_供用1日_当たり換算値損料_15欄)
                Me.columnM020_単位換算式 = New Global.System.Data.DataColumn("M020_単位換算式", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM020_単位換算式)
                Me.columnM900_M_予備1 = New Global.System.Data.DataColumn("M900_M_予備1", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM900_M_予備1)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T120Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T120Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T120RowChanged(Me, New T120RowChangeEvent(CType(e.Row, T120Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T120RowChanging(Me, New T120RowChangeEvent(CType(e.Row, T120Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T120RowDeleted(Me, New T120RowChangeEvent(CType(e.Row, T120Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T120RowDeleting(Me, New T120RowChangeEvent(CType(e.Row, T120Row), e.Action))
            End Sub

        End Class

        Partial Public Class T120Row
            Inherits Global.System.Data.DataRow

            Private tableT120 As T120DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT120 = CType(Me.Table, T120DataTable)
            End Sub

            Public Property C014_運転1時間当たり換算値損料_13欄() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableT120.C014_運転1時間当たり換算値損料_13欄Column), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T120' にある列 'C014_運転1時間当たり換算値損料_13欄' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableT120.C014_運転1時間当たり換算値損料_13欄Column) = value
                End Set
            End Property

            Public Property C015_供用1日_当たり換算値損料_15欄() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableT120.C015_供用1日_当たり換算値損料_15欄Column), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T120' にある列 'C015_供用1日_当たり換算値損料_15欄' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableT120.C015_供用1日_当たり換算値損料_15欄Column) = value
                End Set
            End Property

            Public Property M020_単位換算式() As String
                Get
                    Try
                        Return CType(Me(Me.tableT120.M020_単位換算式Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T120' にある列 'M020_単位換算式' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT120.M020_単位換算式Column) = value
                End Set
            End Property

            Public Property M900_M_予備1() As String
                Get
                    Try
                        Return CType(Me(Me.tableT120.M900_M_予備1Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T120' にある列 'M900_M_予備1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT120.M900_M_予備1Column) = value
                End Set
            End Property

            Public Function IsC014_運転1時間当たり換算値損料_13欄Null() As Boolean
                Return Me.IsNull(Me.tableT120.C014_運転1時間当たり換算値損料_13欄Column)
            End Function

            Public Sub SetC014_運転1時間当たり換算値損料_13欄Null()
                Me(Me.tableT120.C014_運転1時間当たり換算値損料_13欄Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC015_供用1日_当たり換算値損料_15欄Null() As Boolean
                Return Me.IsNull(Me.tableT120.C015_供用1日_当たり換算値損料_15欄Column)
            End Function

            Public Sub SetC015_供用1日_当たり換算値損料_15欄Null()
                Me(Me.tableT120.C015_供用1日_当たり換算値損料_15欄Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM020_単位換算式Null() As Boolean
                Return Me.IsNull(Me.tableT120.M020_単位換算式Column)
            End Function

            Public Sub SetM020_単位換算式Null()
                Me(Me.tableT120.M020_単位換算式Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM900_M_予備1Null() As Boolean
                Return Me.IsNull(Me.tableT120.M900_M_予備1Column)
            End Function

            Public Sub SetM900_M_予備1Null()
                Me(Me.tableT120.M900_M_予備1Column) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T120RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T120Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T120Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T120Row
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

        Public Delegate Sub T122RowChangeEventHandler(ByVal sender As Object, ByVal e As T122RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T122DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T122Row)

            Private columnL010_表示順 As Global.System.Data.DataColumn
            Private columnA000_港湾名 As Global.System.Data.DataColumn
            Private columnA010_管轄名 As Global.System.Data.DataColumn
            Private columnL001_係数ランク As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T122"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property L010_表示順Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL010_表示順
                End Get
            End Property

            Public ReadOnly Property A000_港湾名Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA000_港湾名
                End Get
            End Property

            Public ReadOnly Property A010_管轄名Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA010_管轄名
                End Get
            End Property

            Public ReadOnly Property L001_係数ランクColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL001_係数ランク
                End Get
            End Property

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As T122Row
                Get
                    Return CType(Me.Rows(index), T122Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T122Row) Implements Global.System.Collections.Generic.IEnumerable(Of T122Row).GetEnumerator
                Return Me.Rows.Cast(Of T122Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T122RowChanging As T122RowChangeEventHandler
            Public Event T122RowChanged As T122RowChangeEventHandler
            Public Event T122RowDeleting As T122RowChangeEventHandler
            Public Event T122RowDeleted As T122RowChangeEventHandler

            Public Overloads Sub AddT122Row(ByVal row As T122Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT122Row() As T122Row
                Return CType(Me.NewRow(), T122Row)
            End Function

            Public Sub RemoveT122Row(ByVal row As T122Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T122DataTable = CType(MyBase.Clone(), T122DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T122DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnL010_表示順 = MyBase.Columns("L010_表示順")
                Me.columnA000_港湾名 = MyBase.Columns("A000_港湾名")
                Me.columnA010_管轄名 = MyBase.Columns("A010_管轄名")
                Me.columnL001_係数ランク = MyBase.Columns("L001_係数ランク")
            End Sub

            Private Sub InitClass()
                Me.columnL010_表示順 = New Global.System.Data.DataColumn("L010_表示順", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL010_表示順)
                Me.columnA000_港湾名 = New Global.System.Data.DataColumn("A000_港湾名", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA000_港湾名)
                Me.columnA010_管轄名 = New Global.System.Data.DataColumn("A010_管轄名", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA010_管轄名)
                Me.columnL001_係数ランク = New Global.System.Data.DataColumn("L001_係数ランク", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL001_係数ランク)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T122Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T122Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T122RowChanged(Me, New T122RowChangeEvent(CType(e.Row, T122Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T122RowChanging(Me, New T122RowChangeEvent(CType(e.Row, T122Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T122RowDeleted(Me, New T122RowChangeEvent(CType(e.Row, T122Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T122RowDeleting(Me, New T122RowChangeEvent(CType(e.Row, T122Row), e.Action))
            End Sub

        End Class

        Partial Public Class T122Row
            Inherits Global.System.Data.DataRow

            Private tableT122 As T122DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT122 = CType(Me.Table, T122DataTable)
            End Sub

            Public Property L010_表示順() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT122.L010_表示順Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T122' にある列 'L010_表示順' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT122.L010_表示順Column) = value
                End Set
            End Property

            Public Property A000_港湾名() As String
                Get
                    Try
                        Return CType(Me(Me.tableT122.A000_港湾名Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T122' にある列 'A000_港湾名' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT122.A000_港湾名Column) = value
                End Set
            End Property

            Public Property A010_管轄名() As String
                Get
                    Try
                        Return CType(Me(Me.tableT122.A010_管轄名Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T122' にある列 'A010_管轄名' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT122.A010_管轄名Column) = value
                End Set
            End Property

            Public Property L001_係数ランク() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT122.L001_係数ランクColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T122' にある列 'L001_係数ランク' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT122.L001_係数ランクColumn) = value
                End Set
            End Property

            Public Function IsL010_表示順Null() As Boolean
                Return Me.IsNull(Me.tableT122.L010_表示順Column)
            End Function

            Public Sub SetL010_表示順Null()
                Me(Me.tableT122.L010_表示順Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA000_港湾名Null() As Boolean
                Return Me.IsNull(Me.tableT122.A000_港湾名Column)
            End Function

            Public Sub SetA000_港湾名Null()
                Me(Me.tableT122.A000_港湾名Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA010_管轄名Null() As Boolean
                Return Me.IsNull(Me.tableT122.A010_管轄名Column)
            End Function

            Public Sub SetA010_管轄名Null()
                Me(Me.tableT122.A010_管轄名Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL001_係数ランクNull() As Boolean
                Return Me.IsNull(Me.tableT122.L001_係数ランクColumn)
            End Function

            Public Sub SetL001_係数ランクNull()
                Me(Me.tableT122.L001_係数ランクColumn) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T122RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T122Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T122Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T122Row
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

        Public Delegate Sub T124RowChangeEventHandler(ByVal sender As Object, ByVal e As T124RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T124DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T124Row)


            Public Sub New()
                MyBase.New()
                Me.TableName = "T124"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As T124Row
                Get
                    Return CType(Me.Rows(index), T124Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T124Row) Implements Global.System.Collections.Generic.IEnumerable(Of T124Row).GetEnumerator
                Return Me.Rows.Cast(Of T124Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T124RowChanging As T124RowChangeEventHandler
            Public Event T124RowChanged As T124RowChangeEventHandler
            Public Event T124RowDeleting As T124RowChangeEventHandler
            Public Event T124RowDeleted As T124RowChangeEventHandler

            Public Overloads Sub AddT124Row(ByVal row As T124Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT124Row() As T124Row
                Return CType(Me.NewRow(), T124Row)
            End Function

            Public Sub RemoveT124Row(ByVal row As T124Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T124DataTable = CType(MyBase.Clone(), T124DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T124DataTable()
            End Function

            Friend Sub InitVars()
            End Sub

            Private Sub InitClass()
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T124Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T124Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T124RowChanged(Me, New T124RowChangeEvent(CType(e.Row, T124Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T124RowChanging(Me, New T124RowChangeEvent(CType(e.Row, T124Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T124RowDeleted(Me, New T124RowChangeEvent(CType(e.Row, T124Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T124RowDeleting(Me, New T124RowChangeEvent(CType(e.Row, T124Row), e.Action))
            End Sub

        End Class

        Partial Public Class T124Row
            Inherits Global.System.Data.DataRow

            Private tableT124 As T124DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT124 = CType(Me.Table, T124DataTable)
            End Sub

        End Class

        Public Class T124RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T124Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T124Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T124Row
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

        Public Delegate Sub T126RowChangeEventHandler(ByVal sender As Object, ByVal e As T126RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T126DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T126Row)

            Private columnL000_設計書No As Global.System.Data.DataColumn
            Private columnL001_カウントNo As Global.System.Data.DataColumn
            Private columnL003_行 As Global.System.Data.DataColumn
            Private columnL004_0階層1明細 As Global.System.Data.DataColumn
            Private columnD000_運用開始年月 As Global.System.Data.DataColumn
            Private columnD001_有効終了年月 As Global.System.Data.DataColumn
            Private columnM010_階層名 As Global.System.Data.DataColumn
            Private columnL002_親No As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T126"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property L000_設計書NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL000_設計書No
                End Get
            End Property

            Public ReadOnly Property L001_カウントNoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL001_カウントNo
                End Get
            End Property

            Public ReadOnly Property L003_行Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL003_行
                End Get
            End Property

            Public ReadOnly Property L004_0階層1明細Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL004_0階層1明細
                End Get
            End Property

            Public ReadOnly Property D000_運用開始年月Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD000_運用開始年月
                End Get
            End Property

            Public ReadOnly Property D001_有効終了年月Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD001_有効終了年月
                End Get
            End Property

            Public ReadOnly Property M010_階層名Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM010_階層名
                End Get
            End Property

            Public ReadOnly Property L002_親NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL002_親No
                End Get
            End Property

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As T126Row
                Get
                    Return CType(Me.Rows(index), T126Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T126Row) Implements Global.System.Collections.Generic.IEnumerable(Of T126Row).GetEnumerator
                Return Me.Rows.Cast(Of T126Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T126RowChanging As T126RowChangeEventHandler
            Public Event T126RowChanged As T126RowChangeEventHandler
            Public Event T126RowDeleting As T126RowChangeEventHandler
            Public Event T126RowDeleted As T126RowChangeEventHandler

            Public Overloads Sub AddT126Row(ByVal row As T126Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT126Row() As T126Row
                Return CType(Me.NewRow(), T126Row)
            End Function

            Public Sub RemoveT126Row(ByVal row As T126Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T126DataTable = CType(MyBase.Clone(), T126DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T126DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnL000_設計書No = MyBase.Columns("L000_設計書No")
                Me.columnL001_カウントNo = MyBase.Columns("L001_カウントNo")
                Me.columnL003_行 = MyBase.Columns("L003_行")
                Me.columnL004_0階層1明細 = MyBase.Columns("L004_0階層1明細")
                Me.columnD000_運用開始年月 = MyBase.Columns("D000_運用開始年月")
                Me.columnD001_有効終了年月 = MyBase.Columns("D001_有効終了年月")
                Me.columnM010_階層名 = MyBase.Columns("M010_階層名")
                Me.columnL002_親No = MyBase.Columns("L002_親No")
            End Sub

            Private Sub InitClass()
                Me.columnL000_設計書No = New Global.System.Data.DataColumn("L000_設計書No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL000_設計書No)
                Me.columnL001_カウントNo = New Global.System.Data.DataColumn("L001_カウントNo", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL001_カウントNo)
                Me.columnL003_行 = New Global.System.Data.DataColumn("L003_行", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL003_行)
                Me.columnL004_0階層1明細 = New Global.System.Data.DataColumn("L004_0階層1明細", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL004_0階層1明細)
                Me.columnD000_運用開始年月 = New Global.System.Data.DataColumn("D000_運用開始年月", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD000_運用開始年月)
                Me.columnD001_有効終了年月 = New Global.System.Data.DataColumn("D001_有効終了年月", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD001_有効終了年月)
                Me.columnM010_階層名 = New Global.System.Data.DataColumn("M010_階層名", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM010_階層名)
                Me.columnL002_親No = New Global.System.Data.DataColumn("L002_親No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL002_親No)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T126Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T126Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T126RowChanged(Me, New T126RowChangeEvent(CType(e.Row, T126Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T126RowChanging(Me, New T126RowChangeEvent(CType(e.Row, T126Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T126RowDeleted(Me, New T126RowChangeEvent(CType(e.Row, T126Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T126RowDeleting(Me, New T126RowChangeEvent(CType(e.Row, T126Row), e.Action))
            End Sub

        End Class

        Partial Public Class T126Row
            Inherits Global.System.Data.DataRow

            Private tableT126 As T126DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT126 = CType(Me.Table, T126DataTable)
            End Sub

            Public Property L000_設計書No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT126.L000_設計書NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T126' にある列 'L000_設計書No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT126.L000_設計書NoColumn) = value
                End Set
            End Property

            Public Property L001_カウントNo() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT126.L001_カウントNoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T126' にある列 'L001_カウントNo' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT126.L001_カウントNoColumn) = value
                End Set
            End Property

            Public Property L003_行() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT126.L003_行Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T126' にある列 'L003_行' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT126.L003_行Column) = value
                End Set
            End Property

            Public Property L004_0階層1明細() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT126.L004_0階層1明細Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T126' にある列 'L004_0階層1明細' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT126.L004_0階層1明細Column) = value
                End Set
            End Property

            Public Property D000_運用開始年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT126.D000_運用開始年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T126' にある列 'D000_運用開始年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT126.D000_運用開始年月Column) = value
                End Set
            End Property

            Public Property D001_有効終了年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT126.D001_有効終了年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T126' にある列 'D001_有効終了年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT126.D001_有効終了年月Column) = value
                End Set
            End Property

            Public Property M010_階層名() As String
                Get
                    Try
                        Return CType(Me(Me.tableT126.M010_階層名Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T126' にある列 'M010_階層名' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT126.M010_階層名Column) = value
                End Set
            End Property

            Public Property L002_親No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT126.L002_親NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T126' にある列 'L002_親No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT126.L002_親NoColumn) = value
                End Set
            End Property

            Public Function IsL000_設計書NoNull() As Boolean
                Return Me.IsNull(Me.tableT126.L000_設計書NoColumn)
            End Function

            Public Sub SetL000_設計書NoNull()
                Me(Me.tableT126.L000_設計書NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL001_カウントNoNull() As Boolean
                Return Me.IsNull(Me.tableT126.L001_カウントNoColumn)
            End Function

            Public Sub SetL001_カウントNoNull()
                Me(Me.tableT126.L001_カウントNoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL003_行Null() As Boolean
                Return Me.IsNull(Me.tableT126.L003_行Column)
            End Function

            Public Sub SetL003_行Null()
                Me(Me.tableT126.L003_行Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL004_0階層1明細Null() As Boolean
                Return Me.IsNull(Me.tableT126.L004_0階層1明細Column)
            End Function

            Public Sub SetL004_0階層1明細Null()
                Me(Me.tableT126.L004_0階層1明細Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD000_運用開始年月Null() As Boolean
                Return Me.IsNull(Me.tableT126.D000_運用開始年月Column)
            End Function

            Public Sub SetD000_運用開始年月Null()
                Me(Me.tableT126.D000_運用開始年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD001_有効終了年月Null() As Boolean
                Return Me.IsNull(Me.tableT126.D001_有効終了年月Column)
            End Function

            Public Sub SetD001_有効終了年月Null()
                Me(Me.tableT126.D001_有効終了年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM010_階層名Null() As Boolean
                Return Me.IsNull(Me.tableT126.M010_階層名Column)
            End Function

            Public Sub SetM010_階層名Null()
                Me(Me.tableT126.M010_階層名Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL002_親NoNull() As Boolean
                Return Me.IsNull(Me.tableT126.L002_親NoColumn)
            End Function

            Public Sub SetL002_親NoNull()
                Me(Me.tableT126.L002_親NoColumn) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T126RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T126Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T126Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T126Row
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

        Public Delegate Sub T130RowChangeEventHandler(ByVal sender As Object, ByVal e As T130RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T130DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T130Row)

            Private column行No As Global.System.Data.DataColumn
            Private columnM015_M_予備1 As Global.System.Data.DataColumn
            Private columnL000_設計書No As Global.System.Data.DataColumn
            Private columnA008_初期値名称 As Global.System.Data.DataColumn
            Private columnM900_M_予備2 As Global.System.Data.DataColumn
            Private columnA020_事業名 As Global.System.Data.DataColumn
            Private columnD016_更新日 As Global.System.Data.DataColumn
            Private columnL001_初期値設定_元設計書No As Global.System.Data.DataColumn
            Private columnL000_ID As Global.System.Data.DataColumn
            Private columnL001_ID As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T130"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property 行NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.column行No
                End Get
            End Property

            Public ReadOnly Property M015_M_予備1Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM015_M_予備1
                End Get
            End Property

            Public ReadOnly Property L000_設計書NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL000_設計書No
                End Get
            End Property

            Public ReadOnly Property A008_初期値名称Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA008_初期値名称
                End Get
            End Property

            Public ReadOnly Property M900_M_予備2Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM900_M_予備2
                End Get
            End Property

            Public ReadOnly Property A020_事業名Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA020_事業名
                End Get
            End Property

            Public ReadOnly Property D016_更新日Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD016_更新日
                End Get
            End Property

            Public ReadOnly Property L001_初期値設定_元設計書NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL001_初期値設定_元設計書No
                End Get
            End Property

            Public ReadOnly Property L000_IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL000_ID
                End Get
            End Property

            Public ReadOnly Property L001_IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL001_ID
                End Get
            End Property

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As T130Row
                Get
                    Return CType(Me.Rows(index), T130Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T130Row) Implements Global.System.Collections.Generic.IEnumerable(Of T130Row).GetEnumerator
                Return Me.Rows.Cast(Of T130Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T130RowChanging As T130RowChangeEventHandler
            Public Event T130RowChanged As T130RowChangeEventHandler
            Public Event T130RowDeleting As T130RowChangeEventHandler
            Public Event T130RowDeleted As T130RowChangeEventHandler

            Public Overloads Sub AddT130Row(ByVal row As T130Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT130Row() As T130Row
                Return CType(Me.NewRow(), T130Row)
            End Function

            Public Sub RemoveT130Row(ByVal row As T130Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T130DataTable = CType(MyBase.Clone(), T130DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T130DataTable()
            End Function

            Friend Sub InitVars()
                Me.column行No = MyBase.Columns("行No")
                Me.columnM015_M_予備1 = MyBase.Columns("M015_M_予備1")
                Me.columnL000_設計書No = MyBase.Columns("L000_設計書No")
                Me.columnA008_初期値名称 = MyBase.Columns("A008_初期値名称")
                Me.columnM900_M_予備2 = MyBase.Columns("M900_M_予備2")
                Me.columnA020_事業名 = MyBase.Columns("A020_事業名")
                Me.columnD016_更新日 = MyBase.Columns("D016_更新日")
                Me.columnL001_初期値設定_元設計書No = MyBase.Columns("L001_初期値設定_元設計書No")
                Me.columnL000_ID = MyBase.Columns("L000_ID")
                Me.columnL001_ID = MyBase.Columns("L001_ID")
            End Sub

            Private Sub InitClass()
                Me.column行No = New Global.System.Data.DataColumn("行No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.column行No)
                Me.columnM015_M_予備1 = New Global.System.Data.DataColumn("M015_M_予備1", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM015_M_予備1)
                Me.columnL000_設計書No = New Global.System.Data.DataColumn("L000_設計書No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL000_設計書No)
                Me.columnA008_初期値名称 = New Global.System.Data.DataColumn("A008_初期値名称", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA008_初期値名称)
                Me.columnM900_M_予備2 = New Global.System.Data.DataColumn("M900_M_予備2", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM900_M_予備2)
                Me.columnA020_事業名 = New Global.System.Data.DataColumn("A020_事業名", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA020_事業名)
                Me.columnD016_更新日 = New Global.System.Data.DataColumn("D016_更新日", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD016_更新日)
                Me.columnL001_初期値設定_元設計書No = New Global.System.Data.DataColumn("L001_初期値設定_元設計書No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL001_初期値設定_元設計書No)
                Me.columnL000_ID = New Global.System.Data.DataColumn("L000_ID", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL000_ID)
                Me.columnL001_ID = New Global.System.Data.DataColumn("L001_ID", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL001_ID)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T130Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T130Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T130RowChanged(Me, New T130RowChangeEvent(CType(e.Row, T130Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T130RowChanging(Me, New T130RowChangeEvent(CType(e.Row, T130Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T130RowDeleted(Me, New T130RowChangeEvent(CType(e.Row, T130Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T130RowDeleting(Me, New T130RowChangeEvent(CType(e.Row, T130Row), e.Action))
            End Sub

        End Class

        Partial Public Class T130Row
            Inherits Global.System.Data.DataRow

            Private tableT130 As T130DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT130 = CType(Me.Table, T130DataTable)
            End Sub

            Public Property 行No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT130.行NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T130' にある列 '行No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT130.行NoColumn) = value
                End Set
            End Property

            Public Property M015_M_予備1() As String
                Get
                    Try
                        Return CType(Me(Me.tableT130.M015_M_予備1Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T130' にある列 'M015_M_予備1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT130.M015_M_予備1Column) = value
                End Set
            End Property

            Public Property L000_設計書No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT130.L000_設計書NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T130' にある列 'L000_設計書No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT130.L000_設計書NoColumn) = value
                End Set
            End Property

            Public Property A008_初期値名称() As String
                Get
                    Try
                        Return CType(Me(Me.tableT130.A008_初期値名称Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T130' にある列 'A008_初期値名称' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT130.A008_初期値名称Column) = value
                End Set
            End Property

            Public Property M900_M_予備2() As String
                Get
                    Try
                        Return CType(Me(Me.tableT130.M900_M_予備2Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T130' にある列 'M900_M_予備2' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT130.M900_M_予備2Column) = value
                End Set
            End Property

            Public Property A020_事業名() As String
                Get
                    Try
                        Return CType(Me(Me.tableT130.A020_事業名Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T130' にある列 'A020_事業名' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT130.A020_事業名Column) = value
                End Set
            End Property

            Public Property D016_更新日() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT130.D016_更新日Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T130' にある列 'D016_更新日' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT130.D016_更新日Column) = value
                End Set
            End Property

            Public Property L001_初期値設定_元設計書No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT130.L001_初期値設定_元設計書NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T130' にある列 'L001_初期値設定_元設計書No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT130.L001_初期値設定_元設計書NoColumn) = value
                End Set
            End Property

            Public Property L000_ID() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT130.L000_IDColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T130' にある列 'L000_ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT130.L000_IDColumn) = value
                End Set
            End Property

            Public Property L001_ID() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT130.L001_IDColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T130' にある列 'L001_ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT130.L001_IDColumn) = value
                End Set
            End Property

            Public Function Is行NoNull() As Boolean
                Return Me.IsNull(Me.tableT130.行NoColumn)
            End Function

            Public Sub Set行NoNull()
                Me(Me.tableT130.行NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM015_M_予備1Null() As Boolean
                Return Me.IsNull(Me.tableT130.M015_M_予備1Column)
            End Function

            Public Sub SetM015_M_予備1Null()
                Me(Me.tableT130.M015_M_予備1Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL000_設計書NoNull() As Boolean
                Return Me.IsNull(Me.tableT130.L000_設計書NoColumn)
            End Function

            Public Sub SetL000_設計書NoNull()
                Me(Me.tableT130.L000_設計書NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA008_初期値名称Null() As Boolean
                Return Me.IsNull(Me.tableT130.A008_初期値名称Column)
            End Function

            Public Sub SetA008_初期値名称Null()
                Me(Me.tableT130.A008_初期値名称Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM900_M_予備2Null() As Boolean
                Return Me.IsNull(Me.tableT130.M900_M_予備2Column)
            End Function

            Public Sub SetM900_M_予備2Null()
                Me(Me.tableT130.M900_M_予備2Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA020_事業名Null() As Boolean
                Return Me.IsNull(Me.tableT130.A020_事業名Column)
            End Function

            Public Sub SetA020_事業名Null()
                Me(Me.tableT130.A020_事業名Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD016_更新日Null() As Boolean
                Return Me.IsNull(Me.tableT130.D016_更新日Column)
            End Function

            Public Sub SetD016_更新日Null()
                Me(Me.tableT130.D016_更新日Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL001_初期値設定_元設計書NoNull() As Boolean
                Return Me.IsNull(Me.tableT130.L001_初期値設定_元設計書NoColumn)
            End Function

            Public Sub SetL001_初期値設定_元設計書NoNull()
                Me(Me.tableT130.L001_初期値設定_元設計書NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL000_IDNull() As Boolean
                Return Me.IsNull(Me.tableT130.L000_IDColumn)
            End Function

            Public Sub SetL000_IDNull()
                Me(Me.tableT130.L000_IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL001_IDNull() As Boolean
                Return Me.IsNull(Me.tableT130.L001_IDColumn)
            End Function

            Public Sub SetL001_IDNull()
                Me(Me.tableT130.L001_IDColumn) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T130RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T130Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T130Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T130Row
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

        Public Delegate Sub T131RowChangeEventHandler(ByVal sender As Object, ByVal e As T131RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T131DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T131Row)

            Private columnL001_積算No As Global.System.Data.DataColumn
            Private columnA001_経費区分ID As Global.System.Data.DataColumn
            Private columnA006_経費区分区分 As Global.System.Data.DataColumn
            Private columnA007_経費区分標準ユーザー As Global.System.Data.DataColumn
            Private columnA035_A_予備2 As Global.System.Data.DataColumn
            Private columnA037_A_予備4 As Global.System.Data.DataColumn
            Private columnD000_対象年月日 As Global.System.Data.DataColumn
            Private columnM900_M_予備9 As Global.System.Data.DataColumn
            Private columnA008_経費区分Type As Global.System.Data.DataColumn
            Private columnA042_A_予備9 As Global.System.Data.DataColumn
            Private columnA043_A_予備10 As Global.System.Data.DataColumn
            Private columnA029_A_予備1 As Global.System.Data.DataColumn
            Private columnM100_基礎単価01位 As Global.System.Data.DataColumn
            Private columnM101_基礎単価02位 As Global.System.Data.DataColumn
            Private columnM102_基礎単価03位 As Global.System.Data.DataColumn
            Private columnM103_基礎単価04位 As Global.System.Data.DataColumn
            Private columnM104_基礎単価05位 As Global.System.Data.DataColumn
            Private columnM105_基礎単価06位 As Global.System.Data.DataColumn
            Private columnM106_基礎単価07位 As Global.System.Data.DataColumn
            Private columnM107_基礎単価08位 As Global.System.Data.DataColumn
            Private columnM108_基礎単価09位 As Global.System.Data.DataColumn
            Private columnM109_基礎単価10位 As Global.System.Data.DataColumn
            Private columnM110_基礎単価11位 As Global.System.Data.DataColumn
            Private columnM111_基礎単価12位 As Global.System.Data.DataColumn
            Private columnM112_基礎単価13位 As Global.System.Data.DataColumn
            Private columnM113_基礎単価14位 As Global.System.Data.DataColumn
            Private columnM114_基礎単価15位 As Global.System.Data.DataColumn
            Private columnM115_基礎単価16位 As Global.System.Data.DataColumn
            Private columnM116_基礎単価17位 As Global.System.Data.DataColumn
            Private columnM117_基礎単価18位 As Global.System.Data.DataColumn
            Private columnM118_基礎単価19位 As Global.System.Data.DataColumn
            Private columnM119_基礎単価20位 As Global.System.Data.DataColumn
            Private columnM150_損料単価01位 As Global.System.Data.DataColumn
            Private columnM151_損料単価02位 As Global.System.Data.DataColumn
            Private columnM152_損料単価03位 As Global.System.Data.DataColumn
            Private columnM153_損料単価04位 As Global.System.Data.DataColumn
            Private columnM154_損料単価05位 As Global.System.Data.DataColumn
            Private columnM155_損料単価06位 As Global.System.Data.DataColumn
            Private columnM156_損料単価07位 As Global.System.Data.DataColumn
            Private columnM157_損料単価08位 As Global.System.Data.DataColumn
            Private columnM158_損料単価09位 As Global.System.Data.DataColumn
            Private columnM159_損料単価10位 As Global.System.Data.DataColumn
            Private columnL000_設計書No As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T131"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property L001_積算NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL001_積算No
                End Get
            End Property

            Public ReadOnly Property A001_経費区分IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA001_経費区分ID
                End Get
            End Property

            Public ReadOnly Property A006_経費区分区分Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA006_経費区分区分
                End Get
            End Property

            Public ReadOnly Property A007_経費区分標準ユーザーColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA007_経費区分標準ユーザー
                End Get
            End Property

            Public ReadOnly Property A035_A_予備2Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA035_A_予備2
                End Get
            End Property

            Public ReadOnly Property A037_A_予備4Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA037_A_予備4
                End Get
            End Property

            Public ReadOnly Property D000_対象年月日Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD000_対象年月日
                End Get
            End Property

            Public ReadOnly Property M900_M_予備9Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM900_M_予備9
                End Get
            End Property

            Public ReadOnly Property A008_経費区分TypeColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA008_経費区分Type
                End Get
            End Property

            Public ReadOnly Property A042_A_予備9Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA042_A_予備9
                End Get
            End Property

            Public ReadOnly Property A043_A_予備10Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA043_A_予備10
                End Get
            End Property

            Public ReadOnly Property A029_A_予備1Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA029_A_予備1
                End Get
            End Property

            Public ReadOnly Property M100_基礎単価01位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM100_基礎単価01位
                End Get
            End Property

            Public ReadOnly Property M101_基礎単価02位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM101_基礎単価02位
                End Get
            End Property

            Public ReadOnly Property M102_基礎単価03位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM102_基礎単価03位
                End Get
            End Property

            Public ReadOnly Property M103_基礎単価04位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM103_基礎単価04位
                End Get
            End Property

            Public ReadOnly Property M104_基礎単価05位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM104_基礎単価05位
                End Get
            End Property

            Public ReadOnly Property M105_基礎単価06位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM105_基礎単価06位
                End Get
            End Property

            Public ReadOnly Property M106_基礎単価07位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM106_基礎単価07位
                End Get
            End Property

            Public ReadOnly Property M107_基礎単価08位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM107_基礎単価08位
                End Get
            End Property

            Public ReadOnly Property M108_基礎単価09位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM108_基礎単価09位
                End Get
            End Property

            Public ReadOnly Property M109_基礎単価10位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM109_基礎単価10位
                End Get
            End Property

            Public ReadOnly Property M110_基礎単価11位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM110_基礎単価11位
                End Get
            End Property

            Public ReadOnly Property M111_基礎単価12位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM111_基礎単価12位
                End Get
            End Property

            Public ReadOnly Property M112_基礎単価13位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM112_基礎単価13位
                End Get
            End Property

            Public ReadOnly Property M113_基礎単価14位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM113_基礎単価14位
                End Get
            End Property

            Public ReadOnly Property M114_基礎単価15位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM114_基礎単価15位
                End Get
            End Property

            Public ReadOnly Property M115_基礎単価16位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM115_基礎単価16位
                End Get
            End Property

            Public ReadOnly Property M116_基礎単価17位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM116_基礎単価17位
                End Get
            End Property

            Public ReadOnly Property M117_基礎単価18位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM117_基礎単価18位
                End Get
            End Property

            Public ReadOnly Property M118_基礎単価19位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM118_基礎単価19位
                End Get
            End Property

            Public ReadOnly Property M119_基礎単価20位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM119_基礎単価20位
                End Get
            End Property

            Public ReadOnly Property M150_損料単価01位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM150_損料単価01位
                End Get
            End Property

            Public ReadOnly Property M151_損料単価02位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM151_損料単価02位
                End Get
            End Property

            Public ReadOnly Property M152_損料単価03位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM152_損料単価03位
                End Get
            End Property

            Public ReadOnly Property M153_損料単価04位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM153_損料単価04位
                End Get
            End Property

            Public ReadOnly Property M154_損料単価05位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM154_損料単価05位
                End Get
            End Property

            Public ReadOnly Property M155_損料単価06位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM155_損料単価06位
                End Get
            End Property

            Public ReadOnly Property M156_損料単価07位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM156_損料単価07位
                End Get
            End Property

            Public ReadOnly Property M157_損料単価08位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM157_損料単価08位
                End Get
            End Property

            Public ReadOnly Property M158_損料単価09位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM158_損料単価09位
                End Get
            End Property

            Public ReadOnly Property M159_損料単価10位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM159_損料単価10位
                End Get
            End Property

            Public ReadOnly Property L000_設計書NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL000_設計書No
                End Get
            End Property

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As T131Row
                Get
                    Return CType(Me.Rows(index), T131Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T131Row) Implements Global.System.Collections.Generic.IEnumerable(Of T131Row).GetEnumerator
                Return Me.Rows.Cast(Of T131Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T131RowChanging As T131RowChangeEventHandler
            Public Event T131RowChanged As T131RowChangeEventHandler
            Public Event T131RowDeleting As T131RowChangeEventHandler
            Public Event T131RowDeleted As T131RowChangeEventHandler

            Public Overloads Sub AddT131Row(ByVal row As T131Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT131Row() As T131Row
                Return CType(Me.NewRow(), T131Row)
            End Function

            Public Sub RemoveT131Row(ByVal row As T131Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T131DataTable = CType(MyBase.Clone(), T131DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T131DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnL001_積算No = MyBase.Columns("L001_積算No")
                Me.columnA001_経費区分ID = MyBase.Columns("A001_経費区分ID")
                Me.columnA006_経費区分区分 = MyBase.Columns("A006_経費区分区分")
                Me.columnA007_経費区分標準ユーザー = MyBase.Columns("A007_経費区分標準ユーザー")
                Me.columnA035_A_予備2 = MyBase.Columns("A035_A_予備2")
                Me.columnA037_A_予備4 = MyBase.Columns("A037_A_予備4")
                Me.columnD000_対象年月日 = MyBase.Columns("D000_対象年月日")
                Me.columnM900_M_予備9 = MyBase.Columns("M900_M_予備9")
                Me.columnA008_経費区分Type = MyBase.Columns("A008_経費区分Type")
                Me.columnA042_A_予備9 = MyBase.Columns("A042_A_予備9")
                Me.columnA043_A_予備10 = MyBase.Columns("A043_A_予備10")
                Me.columnA029_A_予備1 = MyBase.Columns("A029_A_予備1")
                Me.columnM100_基礎単価01位 = MyBase.Columns("M100_基礎単価01位")
                Me.columnM101_基礎単価02位 = MyBase.Columns("M101_基礎単価02位")
                Me.columnM102_基礎単価03位 = MyBase.Columns("M102_基礎単価03位")
                Me.columnM103_基礎単価04位 = MyBase.Columns("M103_基礎単価04位")
                Me.columnM104_基礎単価05位 = MyBase.Columns("M104_基礎単価05位")
                Me.columnM105_基礎単価06位 = MyBase.Columns("M105_基礎単価06位")
                Me.columnM106_基礎単価07位 = MyBase.Columns("M106_基礎単価07位")
                Me.columnM107_基礎単価08位 = MyBase.Columns("M107_基礎単価08位")
                Me.columnM108_基礎単価09位 = MyBase.Columns("M108_基礎単価09位")
                Me.columnM109_基礎単価10位 = MyBase.Columns("M109_基礎単価10位")
                Me.columnM110_基礎単価11位 = MyBase.Columns("M110_基礎単価11位")
                Me.columnM111_基礎単価12位 = MyBase.Columns("M111_基礎単価12位")
                Me.columnM112_基礎単価13位 = MyBase.Columns("M112_基礎単価13位")
                Me.columnM113_基礎単価14位 = MyBase.Columns("M113_基礎単価14位")
                Me.columnM114_基礎単価15位 = MyBase.Columns("M114_基礎単価15位")
                Me.columnM115_基礎単価16位 = MyBase.Columns("M115_基礎単価16位")
                Me.columnM116_基礎単価17位 = MyBase.Columns("M116_基礎単価17位")
                Me.columnM117_基礎単価18位 = MyBase.Columns("M117_基礎単価18位")
                Me.columnM118_基礎単価19位 = MyBase.Columns("M118_基礎単価19位")
                Me.columnM119_基礎単価20位 = MyBase.Columns("M119_基礎単価20位")
                Me.columnM150_損料単価01位 = MyBase.Columns("M150_損料単価01位")
                Me.columnM151_損料単価02位 = MyBase.Columns("M151_損料単価02位")
                Me.columnM152_損料単価03位 = MyBase.Columns("M152_損料単価03位")
                Me.columnM153_損料単価04位 = MyBase.Columns("M153_損料単価04位")
                Me.columnM154_損料単価05位 = MyBase.Columns("M154_損料単価05位")
                Me.columnM155_損料単価06位 = MyBase.Columns("M155_損料単価06位")
                Me.columnM156_損料単価07位 = MyBase.Columns("M156_損料単価07位")
                Me.columnM157_損料単価08位 = MyBase.Columns("M157_損料単価08位")
                Me.columnM158_損料単価09位 = MyBase.Columns("M158_損料単価09位")
                Me.columnM159_損料単価10位 = MyBase.Columns("M159_損料単価10位")
                Me.columnL000_設計書No = MyBase.Columns("L000_設計書No")
            End Sub

            Private Sub InitClass()
                Me.columnL001_積算No = New Global.System.Data.DataColumn("L001_積算No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL001_積算No)
                Me.columnA001_経費区分ID = New Global.System.Data.DataColumn("A001_経費区分ID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA001_経費区分ID)
                Me.columnA006_経費区分区分 = New Global.System.Data.DataColumn("A006_経費区分区分", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA006_経費区分区分)
                Me.columnA007_経費区分標準ユーザー = New Global.System.Data.DataColumn("A007_経費区分標準ユーザー", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA007_経費区分標準ユーザー)
                Me.columnA035_A_予備2 = New Global.System.Data.DataColumn("A035_A_予備2", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA035_A_予備2)
                Me.columnA037_A_予備4 = New Global.System.Data.DataColumn("A037_A_予備4", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA037_A_予備4)
                Me.columnD000_対象年月日 = New Global.System.Data.DataColumn("D000_対象年月日", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD000_対象年月日)
                Me.columnM900_M_予備9 = New Global.System.Data.DataColumn("M900_M_予備9", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM900_M_予備9)
                Me.columnA008_経費区分Type = New Global.System.Data.DataColumn("A008_経費区分Type", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA008_経費区分Type)
                Me.columnA042_A_予備9 = New Global.System.Data.DataColumn("A042_A_予備9", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA042_A_予備9)
                Me.columnA043_A_予備10 = New Global.System.Data.DataColumn("A043_A_予備10", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA043_A_予備10)
                Me.columnA029_A_予備1 = New Global.System.Data.DataColumn("A029_A_予備1", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA029_A_予備1)
                Me.columnM100_基礎単価01位 = New Global.System.Data.DataColumn("M100_基礎単価01位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM100_基礎単価01位)
                Me.columnM101_基礎単価02位 = New Global.System.Data.DataColumn("M101_基礎単価02位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM101_基礎単価02位)
                Me.columnM102_基礎単価03位 = New Global.System.Data.DataColumn("M102_基礎単価03位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM102_基礎単価03位)
                Me.columnM103_基礎単価04位 = New Global.System.Data.DataColumn("M103_基礎単価04位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM103_基礎単価04位)
                Me.columnM104_基礎単価05位 = New Global.System.Data.DataColumn("M104_基礎単価05位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM104_基礎単価05位)
                Me.columnM105_基礎単価06位 = New Global.System.Data.DataColumn("M105_基礎単価06位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM105_基礎単価06位)
                Me.columnM106_基礎単価07位 = New Global.System.Data.DataColumn("M106_基礎単価07位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM106_基礎単価07位)
                Me.columnM107_基礎単価08位 = New Global.System.Data.DataColumn("M107_基礎単価08位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM107_基礎単価08位)
                Me.columnM108_基礎単価09位 = New Global.System.Data.DataColumn("M108_基礎単価09位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM108_基礎単価09位)
                Me.columnM109_基礎単価10位 = New Global.System.Data.DataColumn("M109_基礎単価10位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM109_基礎単価10位)
                Me.columnM110_基礎単価11位 = New Global.System.Data.DataColumn("M110_基礎単価11位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM110_基礎単価11位)
                Me.columnM111_基礎単価12位 = New Global.System.Data.DataColumn("M111_基礎単価12位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM111_基礎単価12位)
                Me.columnM112_基礎単価13位 = New Global.System.Data.DataColumn("M112_基礎単価13位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM112_基礎単価13位)
                Me.columnM113_基礎単価14位 = New Global.System.Data.DataColumn("M113_基礎単価14位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM113_基礎単価14位)
                Me.columnM114_基礎単価15位 = New Global.System.Data.DataColumn("M114_基礎単価15位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM114_基礎単価15位)
                Me.columnM115_基礎単価16位 = New Global.System.Data.DataColumn("M115_基礎単価16位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM115_基礎単価16位)
                Me.columnM116_基礎単価17位 = New Global.System.Data.DataColumn("M116_基礎単価17位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM116_基礎単価17位)
                Me.columnM117_基礎単価18位 = New Global.System.Data.DataColumn("M117_基礎単価18位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM117_基礎単価18位)
                Me.columnM118_基礎単価19位 = New Global.System.Data.DataColumn("M118_基礎単価19位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM118_基礎単価19位)
                Me.columnM119_基礎単価20位 = New Global.System.Data.DataColumn("M119_基礎単価20位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM119_基礎単価20位)
                Me.columnM150_損料単価01位 = New Global.System.Data.DataColumn("M150_損料単価01位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM150_損料単価01位)
                Me.columnM151_損料単価02位 = New Global.System.Data.DataColumn("M151_損料単価02位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM151_損料単価02位)
                Me.columnM152_損料単価03位 = New Global.System.Data.DataColumn("M152_損料単価03位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM152_損料単価03位)
                Me.columnM153_損料単価04位 = New Global.System.Data.DataColumn("M153_損料単価04位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM153_損料単価04位)
                Me.columnM154_損料単価05位 = New Global.System.Data.DataColumn("M154_損料単価05位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM154_損料単価05位)
                Me.columnM155_損料単価06位 = New Global.System.Data.DataColumn("M155_損料単価06位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM155_損料単価06位)
                Me.columnM156_損料単価07位 = New Global.System.Data.DataColumn("M156_損料単価07位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM156_損料単価07位)
                Me.columnM157_損料単価08位 = New Global.System.Data.DataColumn("M157_損料単価08位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM157_損料単価08位)
                Me.columnM158_損料単価09位 = New Global.System.Data.DataColumn("M158_損料単価09位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM158_損料単価09位)
                Me.columnM159_損料単価10位 = New Global.System.Data.DataColumn("M159_損料単価10位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM159_損料単価10位)
                Me.columnL000_設計書No = New Global.System.Data.DataColumn("L000_設計書No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL000_設計書No)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T131Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T131Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T131RowChanged(Me, New T131RowChangeEvent(CType(e.Row, T131Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T131RowChanging(Me, New T131RowChangeEvent(CType(e.Row, T131Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T131RowDeleted(Me, New T131RowChangeEvent(CType(e.Row, T131Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T131RowDeleting(Me, New T131RowChangeEvent(CType(e.Row, T131Row), e.Action))
            End Sub

        End Class

        Partial Public Class T131Row
            Inherits Global.System.Data.DataRow

            Private tableT131 As T131DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT131 = CType(Me.Table, T131DataTable)
            End Sub

            Public Property L001_積算No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT131.L001_積算NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'L001_積算No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT131.L001_積算NoColumn) = value
                End Set
            End Property

            Public Property A001_経費区分ID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.A001_経費区分IDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'A001_経費区分ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.A001_経費区分IDColumn) = value
                End Set
            End Property

            Public Property A006_経費区分区分() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.A006_経費区分区分Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'A006_経費区分区分' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.A006_経費区分区分Column) = value
                End Set
            End Property

            Public Property A007_経費区分標準ユーザー() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.A007_経費区分標準ユーザーColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'A007_経費区分標準ユーザー' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.A007_経費区分標準ユーザーColumn) = value
                End Set
            End Property

            Public Property A035_A_予備2() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.A035_A_予備2Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'A035_A_予備2' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.A035_A_予備2Column) = value
                End Set
            End Property

            Public Property A037_A_予備4() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.A037_A_予備4Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'A037_A_予備4' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.A037_A_予備4Column) = value
                End Set
            End Property

            Public Property D000_対象年月日() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT131.D000_対象年月日Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'D000_対象年月日' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT131.D000_対象年月日Column) = value
                End Set
            End Property

            Public Property M900_M_予備9() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M900_M_予備9Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M900_M_予備9' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M900_M_予備9Column) = value
                End Set
            End Property

            Public Property A008_経費区分Type() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.A008_経費区分TypeColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'A008_経費区分Type' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.A008_経費区分TypeColumn) = value
                End Set
            End Property

            Public Property A042_A_予備9() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.A042_A_予備9Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'A042_A_予備9' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.A042_A_予備9Column) = value
                End Set
            End Property

            Public Property A043_A_予備10() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.A043_A_予備10Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'A043_A_予備10' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.A043_A_予備10Column) = value
                End Set
            End Property

            Public Property A029_A_予備1() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.A029_A_予備1Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'A029_A_予備1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.A029_A_予備1Column) = value
                End Set
            End Property

            Public Property M100_基礎単価01位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M100_基礎単価01位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M100_基礎単価01位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M100_基礎単価01位Column) = value
                End Set
            End Property

            Public Property M101_基礎単価02位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M101_基礎単価02位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M101_基礎単価02位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M101_基礎単価02位Column) = value
                End Set
            End Property

            Public Property M102_基礎単価03位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M102_基礎単価03位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M102_基礎単価03位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M102_基礎単価03位Column) = value
                End Set
            End Property

            Public Property M103_基礎単価04位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M103_基礎単価04位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M103_基礎単価04位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M103_基礎単価04位Column) = value
                End Set
            End Property

            Public Property M104_基礎単価05位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M104_基礎単価05位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M104_基礎単価05位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M104_基礎単価05位Column) = value
                End Set
            End Property

            Public Property M105_基礎単価06位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M105_基礎単価06位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M105_基礎単価06位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M105_基礎単価06位Column) = value
                End Set
            End Property

            Public Property M106_基礎単価07位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M106_基礎単価07位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M106_基礎単価07位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M106_基礎単価07位Column) = value
                End Set
            End Property

            Public Property M107_基礎単価08位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M107_基礎単価08位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M107_基礎単価08位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M107_基礎単価08位Column) = value
                End Set
            End Property

            Public Property M108_基礎単価09位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M108_基礎単価09位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M108_基礎単価09位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M108_基礎単価09位Column) = value
                End Set
            End Property

            Public Property M109_基礎単価10位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M109_基礎単価10位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M109_基礎単価10位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M109_基礎単価10位Column) = value
                End Set
            End Property

            Public Property M110_基礎単価11位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M110_基礎単価11位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M110_基礎単価11位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M110_基礎単価11位Column) = value
                End Set
            End Property

            Public Property M111_基礎単価12位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M111_基礎単価12位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M111_基礎単価12位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M111_基礎単価12位Column) = value
                End Set
            End Property

            Public Property M112_基礎単価13位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M112_基礎単価13位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M112_基礎単価13位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M112_基礎単価13位Column) = value
                End Set
            End Property

            Public Property M113_基礎単価14位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M113_基礎単価14位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M113_基礎単価14位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M113_基礎単価14位Column) = value
                End Set
            End Property

            Public Property M114_基礎単価15位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M114_基礎単価15位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M114_基礎単価15位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M114_基礎単価15位Column) = value
                End Set
            End Property

            Public Property M115_基礎単価16位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M115_基礎単価16位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M115_基礎単価16位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M115_基礎単価16位Column) = value
                End Set
            End Property

            Public Property M116_基礎単価17位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M116_基礎単価17位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M116_基礎単価17位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M116_基礎単価17位Column) = value
                End Set
            End Property

            Public Property M117_基礎単価18位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M117_基礎単価18位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M117_基礎単価18位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M117_基礎単価18位Column) = value
                End Set
            End Property

            Public Property M118_基礎単価19位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M118_基礎単価19位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M118_基礎単価19位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M118_基礎単価19位Column) = value
                End Set
            End Property

            Public Property M119_基礎単価20位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M119_基礎単価20位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M119_基礎単価20位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M119_基礎単価20位Column) = value
                End Set
            End Property

            Public Property M150_損料単価01位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M150_損料単価01位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M150_損料単価01位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M150_損料単価01位Column) = value
                End Set
            End Property

            Public Property M151_損料単価02位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M151_損料単価02位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M151_損料単価02位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M151_損料単価02位Column) = value
                End Set
            End Property

            Public Property M152_損料単価03位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M152_損料単価03位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M152_損料単価03位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M152_損料単価03位Column) = value
                End Set
            End Property

            Public Property M153_損料単価04位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M153_損料単価04位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M153_損料単価04位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M153_損料単価04位Column) = value
                End Set
            End Property

            Public Property M154_損料単価05位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M154_損料単価05位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M154_損料単価05位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M154_損料単価05位Column) = value
                End Set
            End Property

            Public Property M155_損料単価06位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M155_損料単価06位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M155_損料単価06位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M155_損料単価06位Column) = value
                End Set
            End Property

            Public Property M156_損料単価07位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M156_損料単価07位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M156_損料単価07位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M156_損料単価07位Column) = value
                End Set
            End Property

            Public Property M157_損料単価08位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M157_損料単価08位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M157_損料単価08位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M157_損料単価08位Column) = value
                End Set
            End Property

            Public Property M158_損料単価09位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M158_損料単価09位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M158_損料単価09位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M158_損料単価09位Column) = value
                End Set
            End Property

            Public Property M159_損料単価10位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT131.M159_損料単価10位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'M159_損料単価10位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT131.M159_損料単価10位Column) = value
                End Set
            End Property

            Public Property L000_設計書No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT131.L000_設計書NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T131' にある列 'L000_設計書No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT131.L000_設計書NoColumn) = value
                End Set
            End Property

            Public Function IsL001_積算NoNull() As Boolean
                Return Me.IsNull(Me.tableT131.L001_積算NoColumn)
            End Function

            Public Sub SetL001_積算NoNull()
                Me(Me.tableT131.L001_積算NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA001_経費区分IDNull() As Boolean
                Return Me.IsNull(Me.tableT131.A001_経費区分IDColumn)
            End Function

            Public Sub SetA001_経費区分IDNull()
                Me(Me.tableT131.A001_経費区分IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA006_経費区分区分Null() As Boolean
                Return Me.IsNull(Me.tableT131.A006_経費区分区分Column)
            End Function

            Public Sub SetA006_経費区分区分Null()
                Me(Me.tableT131.A006_経費区分区分Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA007_経費区分標準ユーザーNull() As Boolean
                Return Me.IsNull(Me.tableT131.A007_経費区分標準ユーザーColumn)
            End Function

            Public Sub SetA007_経費区分標準ユーザーNull()
                Me(Me.tableT131.A007_経費区分標準ユーザーColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA035_A_予備2Null() As Boolean
                Return Me.IsNull(Me.tableT131.A035_A_予備2Column)
            End Function

            Public Sub SetA035_A_予備2Null()
                Me(Me.tableT131.A035_A_予備2Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA037_A_予備4Null() As Boolean
                Return Me.IsNull(Me.tableT131.A037_A_予備4Column)
            End Function

            Public Sub SetA037_A_予備4Null()
                Me(Me.tableT131.A037_A_予備4Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD000_対象年月日Null() As Boolean
                Return Me.IsNull(Me.tableT131.D000_対象年月日Column)
            End Function

            Public Sub SetD000_対象年月日Null()
                Me(Me.tableT131.D000_対象年月日Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM900_M_予備9Null() As Boolean
                Return Me.IsNull(Me.tableT131.M900_M_予備9Column)
            End Function

            Public Sub SetM900_M_予備9Null()
                Me(Me.tableT131.M900_M_予備9Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA008_経費区分TypeNull() As Boolean
                Return Me.IsNull(Me.tableT131.A008_経費区分TypeColumn)
            End Function

            Public Sub SetA008_経費区分TypeNull()
                Me(Me.tableT131.A008_経費区分TypeColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA042_A_予備9Null() As Boolean
                Return Me.IsNull(Me.tableT131.A042_A_予備9Column)
            End Function

            Public Sub SetA042_A_予備9Null()
                Me(Me.tableT131.A042_A_予備9Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA043_A_予備10Null() As Boolean
                Return Me.IsNull(Me.tableT131.A043_A_予備10Column)
            End Function

            Public Sub SetA043_A_予備10Null()
                Me(Me.tableT131.A043_A_予備10Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA029_A_予備1Null() As Boolean
                Return Me.IsNull(Me.tableT131.A029_A_予備1Column)
            End Function

            Public Sub SetA029_A_予備1Null()
                Me(Me.tableT131.A029_A_予備1Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM100_基礎単価01位Null() As Boolean
                Return Me.IsNull(Me.tableT131.M100_基礎単価01位Column)
            End Function

            Public Sub SetM100_基礎単価01位Null()
                Me(Me.tableT131.M100_基礎単価01位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM101_基礎単価02位Null() As Boolean
                Return Me.IsNull(Me.tableT131.M101_基礎単価02位Column)
            End Function

            Public Sub SetM101_基礎単価02位Null()
                Me(Me.tableT131.M101_基礎単価02位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM102_基礎単価03位Null() As Boolean
                Return Me.IsNull(Me.tableT131.M102_基礎単価03位Column)
            End Function

            Public Sub SetM102_基礎単価03位Null()
                Me(Me.tableT131.M102_基礎単価03位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM103_基礎単価04位Null() As Boolean
                Return Me.IsNull(Me.tableT131.M103_基礎単価04位Column)
            End Function

            Public Sub SetM103_基礎単価04位Null()
                Me(Me.tableT131.M103_基礎単価04位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM104_基礎単価05位Null() As Boolean
                Return Me.IsNull(Me.tableT131.M104_基礎単価05位Column)
            End Function

            Public Sub SetM104_基礎単価05位Null()
                Me(Me.tableT131.M104_基礎単価05位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM105_基礎単価06位Null() As Boolean
                Return Me.IsNull(Me.tableT131.M105_基礎単価06位Column)
            End Function

            Public Sub SetM105_基礎単価06位Null()
                Me(Me.tableT131.M105_基礎単価06位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM106_基礎単価07位Null() As Boolean
                Return Me.IsNull(Me.tableT131.M106_基礎単価07位Column)
            End Function

            Public Sub SetM106_基礎単価07位Null()
                Me(Me.tableT131.M106_基礎単価07位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM107_基礎単価08位Null() As Boolean
                Return Me.IsNull(Me.tableT131.M107_基礎単価08位Column)
            End Function

            Public Sub SetM107_基礎単価08位Null()
                Me(Me.tableT131.M107_基礎単価08位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM108_基礎単価09位Null() As Boolean
                Return Me.IsNull(Me.tableT131.M108_基礎単価09位Column)
            End Function

            Public Sub SetM108_基礎単価09位Null()
                Me(Me.tableT131.M108_基礎単価09位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM109_基礎単価10位Null() As Boolean
                Return Me.IsNull(Me.tableT131.M109_基礎単価10位Column)
            End Function

            Public Sub SetM109_基礎単価10位Null()
                Me(Me.tableT131.M109_基礎単価10位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM110_基礎単価11位Null() As Boolean
                Return Me.IsNull(Me.tableT131.M110_基礎単価11位Column)
            End Function

            Public Sub SetM110_基礎単価11位Null()
                Me(Me.tableT131.M110_基礎単価11位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM111_基礎単価12位Null() As Boolean
                Return Me.IsNull(Me.tableT131.M111_基礎単価12位Column)
            End Function

            Public Sub SetM111_基礎単価12位Null()
                Me(Me.tableT131.M111_基礎単価12位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM112_基礎単価13位Null() As Boolean
                Return Me.IsNull(Me.tableT131.M112_基礎単価13位Column)
            End Function

            Public Sub SetM112_基礎単価13位Null()
                Me(Me.tableT131.M112_基礎単価13位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM113_基礎単価14位Null() As Boolean
                Return Me.IsNull(Me.tableT131.M113_基礎単価14位Column)
            End Function

            Public Sub SetM113_基礎単価14位Null()
                Me(Me.tableT131.M113_基礎単価14位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM114_基礎単価15位Null() As Boolean
                Return Me.IsNull(Me.tableT131.M114_基礎単価15位Column)
            End Function

            Public Sub SetM114_基礎単価15位Null()
                Me(Me.tableT131.M114_基礎単価15位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM115_基礎単価16位Null() As Boolean
                Return Me.IsNull(Me.tableT131.M115_基礎単価16位Column)
            End Function

            Public Sub SetM115_基礎単価16位Null()
                Me(Me.tableT131.M115_基礎単価16位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM116_基礎単価17位Null() As Boolean
                Return Me.IsNull(Me.tableT131.M116_基礎単価17位Column)
            End Function

            Public Sub SetM116_基礎単価17位Null()
                Me(Me.tableT131.M116_基礎単価17位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM117_基礎単価18位Null() As Boolean
                Return Me.IsNull(Me.tableT131.M117_基礎単価18位Column)
            End Function

            Public Sub SetM117_基礎単価18位Null()
                Me(Me.tableT131.M117_基礎単価18位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM118_基礎単価19位Null() As Boolean
                Return Me.IsNull(Me.tableT131.M118_基礎単価19位Column)
            End Function

            Public Sub SetM118_基礎単価19位Null()
                Me(Me.tableT131.M118_基礎単価19位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM119_基礎単価20位Null() As Boolean
                Return Me.IsNull(Me.tableT131.M119_基礎単価20位Column)
            End Function

            Public Sub SetM119_基礎単価20位Null()
                Me(Me.tableT131.M119_基礎単価20位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM150_損料単価01位Null() As Boolean
                Return Me.IsNull(Me.tableT131.M150_損料単価01位Column)
            End Function

            Public Sub SetM150_損料単価01位Null()
                Me(Me.tableT131.M150_損料単価01位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM151_損料単価02位Null() As Boolean
                Return Me.IsNull(Me.tableT131.M151_損料単価02位Column)
            End Function

            Public Sub SetM151_損料単価02位Null()
                Me(Me.tableT131.M151_損料単価02位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM152_損料単価03位Null() As Boolean
                Return Me.IsNull(Me.tableT131.M152_損料単価03位Column)
            End Function

            Public Sub SetM152_損料単価03位Null()
                Me(Me.tableT131.M152_損料単価03位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM153_損料単価04位Null() As Boolean
                Return Me.IsNull(Me.tableT131.M153_損料単価04位Column)
            End Function

            Public Sub SetM153_損料単価04位Null()
                Me(Me.tableT131.M153_損料単価04位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM154_損料単価05位Null() As Boolean
                Return Me.IsNull(Me.tableT131.M154_損料単価05位Column)
            End Function

            Public Sub SetM154_損料単価05位Null()
                Me(Me.tableT131.M154_損料単価05位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM155_損料単価06位Null() As Boolean
                Return Me.IsNull(Me.tableT131.M155_損料単価06位Column)
            End Function

            Public Sub SetM155_損料単価06位Null()
                Me(Me.tableT131.M155_損料単価06位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM156_損料単価07位Null() As Boolean
                Return Me.IsNull(Me.tableT131.M156_損料単価07位Column)
            End Function

            Public Sub SetM156_損料単価07位Null()
                Me(Me.tableT131.M156_損料単価07位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM157_損料単価08位Null() As Boolean
                Return Me.IsNull(Me.tableT131.M157_損料単価08位Column)
            End Function

            Public Sub SetM157_損料単価08位Null()
                Me(Me.tableT131.M157_損料単価08位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM158_損料単価09位Null() As Boolean
                Return Me.IsNull(Me.tableT131.M158_損料単価09位Column)
            End Function

            Public Sub SetM158_損料単価09位Null()
                Me(Me.tableT131.M158_損料単価09位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM159_損料単価10位Null() As Boolean
                Return Me.IsNull(Me.tableT131.M159_損料単価10位Column)
            End Function

            Public Sub SetM159_損料単価10位Null()
                Me(Me.tableT131.M159_損料単価10位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL000_設計書NoNull() As Boolean
                Return Me.IsNull(Me.tableT131.L000_設計書NoColumn)
            End Function

            Public Sub SetL000_設計書NoNull()
                Me(Me.tableT131.L000_設計書NoColumn) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T131RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T131Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T131Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T131Row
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

        Public Delegate Sub T146RowChangeEventHandler(ByVal sender As Object, ByVal e As T146RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T146DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T146Row)

            Private columnA007_標準ユーザー As Global.System.Data.DataColumn
            Private columnA010_内訳表ID As Global.System.Data.DataColumn
            Private columnL002_親No As Global.System.Data.DataColumn
            Private columnM900_M_予備1 As Global.System.Data.DataColumn
            Private columnL003_行 As Global.System.Data.DataColumn
            Private columnL004_0階層1明細 As Global.System.Data.DataColumn
            Private columnM010_階層名 As Global.System.Data.DataColumn
            Private columnB000_制御 As Global.System.Data.DataColumn
            Private columnL001_カウントNo As Global.System.Data.DataColumn
            Private columnD000_運用開始年月 As Global.System.Data.DataColumn
            Private columnD001_有効終了年月 As Global.System.Data.DataColumn
            Private columnL000_設計書No As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T146"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property A007_標準ユーザーColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA007_標準ユーザー
                End Get
            End Property

            Public ReadOnly Property A010_内訳表IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA010_内訳表ID
                End Get
            End Property

            Public ReadOnly Property L002_親NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL002_親No
                End Get
            End Property

            Public ReadOnly Property M900_M_予備1Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM900_M_予備1
                End Get
            End Property

            Public ReadOnly Property L003_行Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL003_行
                End Get
            End Property

            Public ReadOnly Property L004_0階層1明細Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL004_0階層1明細
                End Get
            End Property

            Public ReadOnly Property M010_階層名Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM010_階層名
                End Get
            End Property

            Public ReadOnly Property B000_制御Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnB000_制御
                End Get
            End Property

            Public ReadOnly Property L001_カウントNoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL001_カウントNo
                End Get
            End Property

            Public ReadOnly Property D000_運用開始年月Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD000_運用開始年月
                End Get
            End Property

            Public ReadOnly Property D001_有効終了年月Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD001_有効終了年月
                End Get
            End Property

            Public ReadOnly Property L000_設計書NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL000_設計書No
                End Get
            End Property

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As T146Row
                Get
                    Return CType(Me.Rows(index), T146Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T146Row) Implements Global.System.Collections.Generic.IEnumerable(Of T146Row).GetEnumerator
                Return Me.Rows.Cast(Of T146Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T146RowChanging As T146RowChangeEventHandler
            Public Event T146RowChanged As T146RowChangeEventHandler
            Public Event T146RowDeleting As T146RowChangeEventHandler
            Public Event T146RowDeleted As T146RowChangeEventHandler

            Public Overloads Sub AddT146Row(ByVal row As T146Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT146Row() As T146Row
                Return CType(Me.NewRow(), T146Row)
            End Function

            Public Sub RemoveT146Row(ByVal row As T146Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T146DataTable = CType(MyBase.Clone(), T146DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T146DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnA007_標準ユーザー = MyBase.Columns("A007_標準ユーザー")
                Me.columnA010_内訳表ID = MyBase.Columns("A010_内訳表ID")
                Me.columnL002_親No = MyBase.Columns("L002_親No")
                Me.columnM900_M_予備1 = MyBase.Columns("M900_M_予備1")
                Me.columnL003_行 = MyBase.Columns("L003_行")
                Me.columnL004_0階層1明細 = MyBase.Columns("L004_0階層1明細")
                Me.columnM010_階層名 = MyBase.Columns("M010_階層名")
                Me.columnB000_制御 = MyBase.Columns("B000_制御")
                Me.columnL001_カウントNo = MyBase.Columns("L001_カウントNo")
                Me.columnD000_運用開始年月 = MyBase.Columns("D000_運用開始年月")
                Me.columnD001_有効終了年月 = MyBase.Columns("D001_有効終了年月")
                Me.columnL000_設計書No = MyBase.Columns("L000_設計書No")
            End Sub

            Private Sub InitClass()
                Me.columnA007_標準ユーザー = New Global.System.Data.DataColumn("A007_標準ユーザー", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA007_標準ユーザー)
                Me.columnA010_内訳表ID = New Global.System.Data.DataColumn("A010_内訳表ID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA010_内訳表ID)
                Me.columnL002_親No = New Global.System.Data.DataColumn("L002_親No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL002_親No)
                Me.columnM900_M_予備1 = New Global.System.Data.DataColumn("M900_M_予備1", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM900_M_予備1)
                Me.columnL003_行 = New Global.System.Data.DataColumn("L003_行", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL003_行)
                Me.columnL004_0階層1明細 = New Global.System.Data.DataColumn("L004_0階層1明細", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL004_0階層1明細)
                Me.columnM010_階層名 = New Global.System.Data.DataColumn("M010_階層名", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM010_階層名)
                Me.columnB000_制御 = New Global.System.Data.DataColumn("B000_制御", GetType(Global.System.Byte), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnB000_制御)
                Me.columnL001_カウントNo = New Global.System.Data.DataColumn("L001_カウントNo", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL001_カウントNo)
                Me.columnD000_運用開始年月 = New Global.System.Data.DataColumn("D000_運用開始年月", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD000_運用開始年月)
                Me.columnD001_有効終了年月 = New Global.System.Data.DataColumn("D001_有効終了年月", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD001_有効終了年月)
                Me.columnL000_設計書No = New Global.System.Data.DataColumn("L000_設計書No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL000_設計書No)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T146Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T146Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T146RowChanged(Me, New T146RowChangeEvent(CType(e.Row, T146Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T146RowChanging(Me, New T146RowChangeEvent(CType(e.Row, T146Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T146RowDeleted(Me, New T146RowChangeEvent(CType(e.Row, T146Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T146RowDeleting(Me, New T146RowChangeEvent(CType(e.Row, T146Row), e.Action))
            End Sub

        End Class

        Partial Public Class T146Row
            Inherits Global.System.Data.DataRow

            Private tableT146 As T146DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT146 = CType(Me.Table, T146DataTable)
            End Sub

            Public Property A007_標準ユーザー() As String
                Get
                    Try
                        Return CType(Me(Me.tableT146.A007_標準ユーザーColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T146' にある列 'A007_標準ユーザー' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT146.A007_標準ユーザーColumn) = value
                End Set
            End Property

            Public Property A010_内訳表ID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT146.A010_内訳表IDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T146' にある列 'A010_内訳表ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT146.A010_内訳表IDColumn) = value
                End Set
            End Property

            Public Property L002_親No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT146.L002_親NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T146' にある列 'L002_親No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT146.L002_親NoColumn) = value
                End Set
            End Property

            Public Property M900_M_予備1() As String
                Get
                    Try
                        Return CType(Me(Me.tableT146.M900_M_予備1Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T146' にある列 'M900_M_予備1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT146.M900_M_予備1Column) = value
                End Set
            End Property

            Public Property L003_行() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT146.L003_行Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T146' にある列 'L003_行' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT146.L003_行Column) = value
                End Set
            End Property

            Public Property L004_0階層1明細() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT146.L004_0階層1明細Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T146' にある列 'L004_0階層1明細' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT146.L004_0階層1明細Column) = value
                End Set
            End Property

            Public Property M010_階層名() As String
                Get
                    Try
                        Return CType(Me(Me.tableT146.M010_階層名Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T146' にある列 'M010_階層名' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT146.M010_階層名Column) = value
                End Set
            End Property

            Public Property B000_制御() As Byte
                Get
                    Try
                        Return CType(Me(Me.tableT146.B000_制御Column), Byte)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T146' にある列 'B000_制御' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Byte)
                    Me(Me.tableT146.B000_制御Column) = value
                End Set
            End Property

            Public Property L001_カウントNo() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT146.L001_カウントNoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T146' にある列 'L001_カウントNo' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT146.L001_カウントNoColumn) = value
                End Set
            End Property

            Public Property D000_運用開始年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT146.D000_運用開始年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T146' にある列 'D000_運用開始年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT146.D000_運用開始年月Column) = value
                End Set
            End Property

            Public Property D001_有効終了年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT146.D001_有効終了年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T146' にある列 'D001_有効終了年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT146.D001_有効終了年月Column) = value
                End Set
            End Property

            Public Property L000_設計書No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT146.L000_設計書NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T146' にある列 'L000_設計書No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT146.L000_設計書NoColumn) = value
                End Set
            End Property

            Public Function IsA007_標準ユーザーNull() As Boolean
                Return Me.IsNull(Me.tableT146.A007_標準ユーザーColumn)
            End Function

            Public Sub SetA007_標準ユーザーNull()
                Me(Me.tableT146.A007_標準ユーザーColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA010_内訳表IDNull() As Boolean
                Return Me.IsNull(Me.tableT146.A010_内訳表IDColumn)
            End Function

            Public Sub SetA010_内訳表IDNull()
                Me(Me.tableT146.A010_内訳表IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL002_親NoNull() As Boolean
                Return Me.IsNull(Me.tableT146.L002_親NoColumn)
            End Function

            Public Sub SetL002_親NoNull()
                Me(Me.tableT146.L002_親NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM900_M_予備1Null() As Boolean
                Return Me.IsNull(Me.tableT146.M900_M_予備1Column)
            End Function

            Public Sub SetM900_M_予備1Null()
                Me(Me.tableT146.M900_M_予備1Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL003_行Null() As Boolean
                Return Me.IsNull(Me.tableT146.L003_行Column)
            End Function

            Public Sub SetL003_行Null()
                Me(Me.tableT146.L003_行Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL004_0階層1明細Null() As Boolean
                Return Me.IsNull(Me.tableT146.L004_0階層1明細Column)
            End Function

            Public Sub SetL004_0階層1明細Null()
                Me(Me.tableT146.L004_0階層1明細Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM010_階層名Null() As Boolean
                Return Me.IsNull(Me.tableT146.M010_階層名Column)
            End Function

            Public Sub SetM010_階層名Null()
                Me(Me.tableT146.M010_階層名Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsB000_制御Null() As Boolean
                Return Me.IsNull(Me.tableT146.B000_制御Column)
            End Function

            Public Sub SetB000_制御Null()
                Me(Me.tableT146.B000_制御Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL001_カウントNoNull() As Boolean
                Return Me.IsNull(Me.tableT146.L001_カウントNoColumn)
            End Function

            Public Sub SetL001_カウントNoNull()
                Me(Me.tableT146.L001_カウントNoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD000_運用開始年月Null() As Boolean
                Return Me.IsNull(Me.tableT146.D000_運用開始年月Column)
            End Function

            Public Sub SetD000_運用開始年月Null()
                Me(Me.tableT146.D000_運用開始年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD001_有効終了年月Null() As Boolean
                Return Me.IsNull(Me.tableT146.D001_有効終了年月Column)
            End Function

            Public Sub SetD001_有効終了年月Null()
                Me(Me.tableT146.D001_有効終了年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL000_設計書NoNull() As Boolean
                Return Me.IsNull(Me.tableT146.L000_設計書NoColumn)
            End Function

            Public Sub SetL000_設計書NoNull()
                Me(Me.tableT146.L000_設計書NoColumn) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T146RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T146Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T146Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T146Row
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

        Public Delegate Sub T151RowChangeEventHandler(ByVal sender As Object, ByVal e As T151RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T151DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T151Row)

            Private columnM010_データ4 As Global.System.Data.DataColumn
            Private columnA001_Key1 As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T151"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property M010_データ4Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM010_データ4
                End Get
            End Property

            Public ReadOnly Property A001_Key1Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA001_Key1
                End Get
            End Property

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As T151Row
                Get
                    Return CType(Me.Rows(index), T151Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T151Row) Implements Global.System.Collections.Generic.IEnumerable(Of T151Row).GetEnumerator
                Return Me.Rows.Cast(Of T151Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T151RowChanging As T151RowChangeEventHandler
            Public Event T151RowChanged As T151RowChangeEventHandler
            Public Event T151RowDeleting As T151RowChangeEventHandler
            Public Event T151RowDeleted As T151RowChangeEventHandler

            Public Overloads Sub AddT151Row(ByVal row As T151Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT151Row() As T151Row
                Return CType(Me.NewRow(), T151Row)
            End Function

            Public Sub RemoveT151Row(ByVal row As T151Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T151DataTable = CType(MyBase.Clone(), T151DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T151DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnM010_データ4 = MyBase.Columns("M010_データ4")
                Me.columnA001_Key1 = MyBase.Columns("A001_Key1")
            End Sub

            Private Sub InitClass()
                Me.columnM010_データ4 = New Global.System.Data.DataColumn("M010_データ4", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM010_データ4)
                Me.columnA001_Key1 = New Global.System.Data.DataColumn("A001_Key1", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA001_Key1)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T151Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T151Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T151RowChanged(Me, New T151RowChangeEvent(CType(e.Row, T151Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T151RowChanging(Me, New T151RowChangeEvent(CType(e.Row, T151Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T151RowDeleted(Me, New T151RowChangeEvent(CType(e.Row, T151Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T151RowDeleting(Me, New T151RowChangeEvent(CType(e.Row, T151Row), e.Action))
            End Sub

        End Class

        Partial Public Class T151Row
            Inherits Global.System.Data.DataRow

            Private tableT151 As T151DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT151 = CType(Me.Table, T151DataTable)
            End Sub

            Public Property M010_データ4() As String
                Get
                    Try
                        Return CType(Me(Me.tableT151.M010_データ4Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T151' にある列 'M010_データ4' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT151.M010_データ4Column) = value
                End Set
            End Property

            Public Property A001_Key1() As String
                Get
                    Try
                        Return CType(Me(Me.tableT151.A001_Key1Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T151' にある列 'A001_Key1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT151.A001_Key1Column) = value
                End Set
            End Property

            Public Function IsM010_データ4Null() As Boolean
                Return Me.IsNull(Me.tableT151.M010_データ4Column)
            End Function

            Public Sub SetM010_データ4Null()
                Me(Me.tableT151.M010_データ4Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA001_Key1Null() As Boolean
                Return Me.IsNull(Me.tableT151.A001_Key1Column)
            End Function

            Public Sub SetA001_Key1Null()
                Me(Me.tableT151.A001_Key1Column) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T151RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T151Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T151Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T151Row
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

        Public Delegate Sub T152RowChangeEventHandler(ByVal sender As Object, ByVal e As T152RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T152DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T152Row)

            Private columnI011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置 As Global.System.Data.DataColumn
            Private columnA015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_Color As Global.System.Data.DataColumn
            Private columnA014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_Type As Global.System.Data.DataColumn
            Private columnM011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7 As Global.System.Data.DataColumn
            Private columnL003_条件表カウントID As Global.System.Data.DataColumn
            Private columnM010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置 As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T152"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property I011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置
                End Get
            End Property

            Public ReadOnly Property A015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_ColorColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_Color
                End Get
            End Property

            Public ReadOnly Property A014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_TypeColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_Type
                End Get
            End Property

            Public ReadOnly Property M011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7
                End Get
            End Property

            Public ReadOnly Property L003_条件表カウントIDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL003_条件表カウントID
                End Get
            End Property

            Public ReadOnly Property M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置
                End Get
            End Property

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As T152Row
                Get
                    Return CType(Me.Rows(index), T152Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T152Row) Implements Global.System.Collections.Generic.IEnumerable(Of T152Row).GetEnumerator
                Return Me.Rows.Cast(Of T152Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T152RowChanging As T152RowChangeEventHandler
            Public Event T152RowChanged As T152RowChangeEventHandler
            Public Event T152RowDeleting As T152RowChangeEventHandler
            Public Event T152RowDeleted As T152RowChangeEventHandler

            Public Overloads Sub AddT152Row(ByVal row As T152Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT152Row() As T152Row
                Return CType(Me.NewRow(), T152Row)
            End Function

            Public Sub RemoveT152Row(ByVal row As T152Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T152DataTable = CType(MyBase.Clone(), T152DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T152DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnI011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置 = MyBase.Columns("I011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置")
                Me.columnA015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_Color = MyBase.Columns("A015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_Color")
                Me.columnA014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_Type = MyBase.Columns("A014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_Type")
                Me.columnM011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7 = MyBase.Columns("M011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7")
                Me.columnL003_条件表カウントID = MyBase.Columns("L003_条件表カウントID")
                Me.columnM010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置 = MyBase.Columns("M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置")
            End Sub

            Private Sub InitClass()
                Me.columnI011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置 = New Global.System.Data.DataColumn("I011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置)
                Me.columnA015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_Color = New Global.System.Data.DataColumn("A015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_Color", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_Color)
                Me.columnA014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_Type = New Global.System.Data.DataColumn("A014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_Type", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_Type)
                Me.columnM011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7 = New Global.System.Data.DataColumn("M011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7)
                Me.columnL003_条件表カウントID = New Global.System.Data.DataColumn("L003_条件表カウントID", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL003_条件表カウントID)
                Me.columnM010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置 = New Global.System.Data.DataColumn("M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T152Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T152Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T152RowChanged(Me, New T152RowChangeEvent(CType(e.Row, T152Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T152RowChanging(Me, New T152RowChangeEvent(CType(e.Row, T152Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T152RowDeleted(Me, New T152RowChangeEvent(CType(e.Row, T152Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T152RowDeleting(Me, New T152RowChangeEvent(CType(e.Row, T152Row), e.Action))
            End Sub

        End Class

        Partial Public Class T152Row
            Inherits Global.System.Data.DataRow

            Private tableT152 As T152DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT152 = CType(Me.Table, T152DataTable)
            End Sub

            Public Property I011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置() As Short
                Get
                    Try
                        Return CType(Me(Me.tableT152.I011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T152' にある列 'I011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableT152.I011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置Column) = value
                End Set
            End Property

            Public Property A015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_Color() As String
                Get
                    Try
                        Return CType(Me(Me.tableT152.A015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_ColorColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T152' にある列 'A015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_Color' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT152.A015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_ColorColumn) = value
                End Set
            End Property

            Public Property A014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_Type() As String
                Get
                    Try
                        Return CType(Me(Me.tableT152.A014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_TypeColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T152' にある列 'A014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_Type' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT152.A014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_TypeColumn) = value
                End Set
            End Property

            Public Property M011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7() As String
                Get
                    Try
                        Return CType(Me(Me.tableT152.M011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T152' にある列 'M011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT152.M011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7Column) = value
                End Set
            End Property

            Public Property L003_条件表カウントID() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT152.L003_条件表カウントIDColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T152' にある列 'L003_条件表カウントID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT152.L003_条件表カウントIDColumn) = value
                End Set
            End Property

            Public Property M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置() As String
                Get
                    Try
                        Return CType(Me(Me.tableT152.M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T152' にある列 'M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT152.M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置Column) = value
                End Set
            End Property

            Public Function IsI011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置Null() As Boolean
                Return Me.IsNull(Me.tableT152.I011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置Column)
            End Function

            Public Sub SetI011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置Null()
                Me(Me.tableT152.I011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_ColorNull() As Boolean
                Return Me.IsNull(Me.tableT152.A015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_ColorColumn)
            End Function

            Public Sub SetA015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_ColorNull()
                Me(Me.tableT152.A015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_ColorColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_TypeNull() As Boolean
                Return Me.IsNull(Me.tableT152.A014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_TypeColumn)
            End Function

            Public Sub SetA014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_TypeNull()
                Me(Me.tableT152.A014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_TypeColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7Null() As Boolean
                Return Me.IsNull(Me.tableT152.M011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7Column)
            End Function

            Public Sub SetM011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7Null()
                Me(Me.tableT152.M011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL003_条件表カウントIDNull() As Boolean
                Return Me.IsNull(Me.tableT152.L003_条件表カウントIDColumn)
            End Function

            Public Sub SetL003_条件表カウントIDNull()
                Me(Me.tableT152.L003_条件表カウントIDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置Null() As Boolean
                Return Me.IsNull(Me.tableT152.M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置Column)
            End Function

            Public Sub SetM010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置Null()
                Me(Me.tableT152.M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置Column) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T152RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T152Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T152Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T152Row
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

        Public Delegate Sub T153RowChangeEventHandler(ByVal sender As Object, ByVal e As T153RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T153DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T153Row)

            Private columnI000_区分_0_次の条件_1_次の絞込_2_値の確定_3_値の絞込_4_説明範囲_5_再選択_6_計算式順位_20_29_ユーザー歩掛り_50_一覧複数_51_一覧階層_52_一覧範囲_53_一覧単位 As Global.System.Data.DataColumn
            Private columnL003_行 As Global.System.Data.DataColumn
            Private columnL010_親ID As Global.System.Data.DataColumn
            Private columnL011_子ID As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T153"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property I000_区分_0_次の条件_1_次の絞込_2_値の確定_3_値の絞込_4_説明範囲_5_再選択_6_計算式順位_20_29_ユーザー歩掛り_50_一覧複数_51_一覧階層_52_一覧範囲_53_一覧単位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI000_区分_0_次の条件_1_次の絞込_2_値の確定_3_値の絞込_4_説明範囲_5_再選択_6_計算式順位_20_29_ユーザー歩掛り_50_一覧複数_51_一覧階層_52_一覧範囲_53_一覧単位
                End Get
            End Property

            Public ReadOnly Property L003_行Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL003_行
                End Get
            End Property

            Public ReadOnly Property L010_親IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL010_親ID
                End Get
            End Property

            Public ReadOnly Property L011_子IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL011_子ID
                End Get
            End Property

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As T153Row
                Get
                    Return CType(Me.Rows(index), T153Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T153Row) Implements Global.System.Collections.Generic.IEnumerable(Of T153Row).GetEnumerator
                Return Me.Rows.Cast(Of T153Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T153RowChanging As T153RowChangeEventHandler
            Public Event T153RowChanged As T153RowChangeEventHandler
            Public Event T153RowDeleting As T153RowChangeEventHandler
            Public Event T153RowDeleted As T153RowChangeEventHandler

            Public Overloads Sub AddT153Row(ByVal row As T153Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT153Row() As T153Row
                Return CType(Me.NewRow(), T153Row)
            End Function

            Public Sub RemoveT153Row(ByVal row As T153Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T153DataTable = CType(MyBase.Clone(), T153DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T153DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnI000_区分_0_次の条件_1_次の絞込_2_値の確定_3_値の絞込_4_説明範囲_5_再選択_6_計算式順位_20_29_ユーザー歩掛り_50_一覧複数_51_一覧階層_52_一覧範囲_53_一覧単位 = MyBase.Columns("I000_区分_0_次の条件_1_次の絞込_2_値の確定_3_値の絞込_4_説明範囲_5_再選択_6_計算式順位_20_29_ユーザー歩掛り_50_一覧複数_51_一覧階層_52_一覧範囲_53_一覧単位")
                Me.columnL003_行 = MyBase.Columns("L003_行")
                Me.columnL010_親ID = MyBase.Columns("L010_親ID")
                Me.columnL011_子ID = MyBase.Columns("L011_子ID")
            End Sub

            Private Sub InitClass()
                Me.columnI000_区分_0_次の条件_1_次の絞込_2_値の確定_3_値の絞込_4_説明範囲_5_再選択_6_計算式順位_20_29_ユーザー歩掛り_50_一覧複数_51_一覧階層_52_一覧範囲_53_一覧単位 = New Global.System.Data.DataColumn("I000_区分_0_次の条件_1_次の絞込_2_値の確定_3_値の絞込_4_説明範囲_5_再選択_6_計算式順位_20_29_ユーザー歩掛り_50_一覧複数_51_一覧階層_52_一覧範囲_53_一覧単位", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI000_区分_0_次の条件_1_次の絞込_2_値の確定_3_値の絞込_4_説明範囲_5_再選択_6_計算式順位_20_29_ユーザー歩掛り_50_一覧複数_51_一覧階層_52_一覧範囲_53_一覧単位)
                Me.columnL003_行 = New Global.System.Data.DataColumn("L003_行", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL003_行)
                Me.columnL010_親ID = New Global.System.Data.DataColumn("L010_親ID", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL010_親ID)
                Me.columnL011_子ID = New Global.System.Data.DataColumn("L011_子ID", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL011_子ID)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T153Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T153Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T153RowChanged(Me, New T153RowChangeEvent(CType(e.Row, T153Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T153RowChanging(Me, New T153RowChangeEvent(CType(e.Row, T153Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T153RowDeleted(Me, New T153RowChangeEvent(CType(e.Row, T153Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T153RowDeleting(Me, New T153RowChangeEvent(CType(e.Row, T153Row), e.Action))
            End Sub

        End Class

        Partial Public Class T153Row
            Inherits Global.System.Data.DataRow

            Private tableT153 As T153DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT153 = CType(Me.Table, T153DataTable)
            End Sub

            Public Property I000_区分_0_次の条件_1_次の絞込_2_値の確定_3_値の絞込_4_説明範囲_5_再選択_6_計算式順位_20_29_ユーザー歩掛り_50_一覧複数_51_一覧階層_52_一覧範囲_53_一覧単位() As Short
                Get
                    Try
                        Return CType(Me(Me.tableT153.I000_区分_0_次の条件_1_次の絞込_2_値の確定_3_値の絞込_4_説明範囲_5_再選択_6_計算式順位_20_29_ユーザー歩掛り_50_一覧複数_51_一覧階層_52_一覧範囲_53_一覧単位Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T153' にある列 'I000_区分_0_次の条件_1_次の絞込_2_値の確定_3_値の絞込_4_説明範囲_5_再選択_6_計算式順位_20_29_ユーザー歩掛り_50_一覧複数_51_一覧階層_52_一覧範囲_53_一覧単位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableT153.I000_区分_0_次の条件_1_次の絞込_2_値の確定_3_値の絞込_4_説明範囲_5_再選択_6_計算式順位_20_29_ユーザー歩掛り_50_一覧複数_51_一覧階層_52_一覧範囲_53_一覧単位Column) = value
                End Set
            End Property

            Public Property L003_行() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT153.L003_行Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T153' にある列 'L003_行' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT153.L003_行Column) = value
                End Set
            End Property

            Public Property L010_親ID() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT153.L010_親IDColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T153' にある列 'L010_親ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT153.L010_親IDColumn) = value
                End Set
            End Property

            Public Property L011_子ID() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT153.L011_子IDColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T153' にある列 'L011_子ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT153.L011_子IDColumn) = value
                End Set
            End Property

            Public Function IsI000_区分_0_次の条件_1_次の絞込_2_値の確定_3_値の絞込_4_説明範囲_5_再選択_6_計算式順位_20_29_ユーザー歩掛り_50_一覧複数_51_一覧階層_52_一覧範囲_53_一覧単位Null() As Boolean
                Return Me.IsNull(Me.tableT153.I000_区分_0_次の条件_1_次の絞込_2_値の確定_3_値の絞込_4_説明範囲_5_再選択_6_計算式順位_20_29_ユーザー歩掛り_50_一覧複数_51_一覧階層_52_一覧範囲_53_一覧単位Column)
            End Function

            Public Sub SetI000_区分_0_次の条件_1_次の絞込_2_値の確定_3_値の絞込_4_説明範囲_5_再選択_6_計算式順位_20_29_ユーザー歩掛り_50_一覧複数_51_一覧階層_52_一覧範囲_53_一覧単位Null()
                Me(Me.tableT153.I000_区分_0_次の条件_1_次の絞込_2_値の確定_3_値の絞込_4_説明範囲_5_再選択_6_計算式順位_20_29_ユーザー歩掛り_50_一覧複数_51_一覧階層_52_一覧範囲_53_一覧単位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL003_行Null() As Boolean
                Return Me.IsNull(Me.tableT153.L003_行Column)
            End Function

            Public Sub SetL003_行Null()
                Me(Me.tableT153.L003_行Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL010_親IDNull() As Boolean
                Return Me.IsNull(Me.tableT153.L010_親IDColumn)
            End Function

            Public Sub SetL010_親IDNull()
                Me(Me.tableT153.L010_親IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL011_子IDNull() As Boolean
                Return Me.IsNull(Me.tableT153.L011_子IDColumn)
            End Function

            Public Sub SetL011_子IDNull()
                Me(Me.tableT153.L011_子IDColumn) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T153RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T153Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T153Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T153Row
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

        Public Delegate Sub T154RowChangeEventHandler(ByVal sender As Object, ByVal e As T154RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T154DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T154Row)

            Private columnM900_M_予備1 As Global.System.Data.DataColumn
            Private columnL000_設計書No As Global.System.Data.DataColumn
            Private columnA004_単価表標準ID As Global.System.Data.DataColumn
            Private columnA011_名称 As Global.System.Data.DataColumn
            Private columnA012_規格 As Global.System.Data.DataColumn
            Private columnA014_単位 As Global.System.Data.DataColumn
            Private columnD000_運用開始年月 As Global.System.Data.DataColumn
            Private columnD001_有効終了年月 As Global.System.Data.DataColumn
            Private columnA000_単価表カウントID As Global.System.Data.DataColumn
            Private columnD010_更新日 As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T154"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property M900_M_予備1Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM900_M_予備1
                End Get
            End Property

            Public ReadOnly Property L000_設計書NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL000_設計書No
                End Get
            End Property

            Public ReadOnly Property A004_単価表標準IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA004_単価表標準ID
                End Get
            End Property

            Public ReadOnly Property A011_名称Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA011_名称
                End Get
            End Property

            Public ReadOnly Property A012_規格Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA012_規格
                End Get
            End Property

            Public ReadOnly Property A014_単位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA014_単位
                End Get
            End Property

            Public ReadOnly Property D000_運用開始年月Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD000_運用開始年月
                End Get
            End Property

            Public ReadOnly Property D001_有効終了年月Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD001_有効終了年月
                End Get
            End Property

            Public ReadOnly Property A000_単価表カウントIDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA000_単価表カウントID
                End Get
            End Property

            Public ReadOnly Property D010_更新日Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD010_更新日
                End Get
            End Property

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As T154Row
                Get
                    Return CType(Me.Rows(index), T154Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T154Row) Implements Global.System.Collections.Generic.IEnumerable(Of T154Row).GetEnumerator
                Return Me.Rows.Cast(Of T154Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T154RowChanging As T154RowChangeEventHandler
            Public Event T154RowChanged As T154RowChangeEventHandler
            Public Event T154RowDeleting As T154RowChangeEventHandler
            Public Event T154RowDeleted As T154RowChangeEventHandler

            Public Overloads Sub AddT154Row(ByVal row As T154Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT154Row() As T154Row
                Return CType(Me.NewRow(), T154Row)
            End Function

            Public Sub RemoveT154Row(ByVal row As T154Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T154DataTable = CType(MyBase.Clone(), T154DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T154DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnM900_M_予備1 = MyBase.Columns("M900_M_予備1")
                Me.columnL000_設計書No = MyBase.Columns("L000_設計書No")
                Me.columnA004_単価表標準ID = MyBase.Columns("A004_単価表標準ID")
                Me.columnA011_名称 = MyBase.Columns("A011_名称")
                Me.columnA012_規格 = MyBase.Columns("A012_規格")
                Me.columnA014_単位 = MyBase.Columns("A014_単位")
                Me.columnD000_運用開始年月 = MyBase.Columns("D000_運用開始年月")
                Me.columnD001_有効終了年月 = MyBase.Columns("D001_有効終了年月")
                Me.columnA000_単価表カウントID = MyBase.Columns("A000_単価表カウントID")
                Me.columnD010_更新日 = MyBase.Columns("D010_更新日")
            End Sub

            Private Sub InitClass()
                Me.columnM900_M_予備1 = New Global.System.Data.DataColumn("M900_M_予備1", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM900_M_予備1)
                Me.columnL000_設計書No = New Global.System.Data.DataColumn("L000_設計書No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL000_設計書No)
                Me.columnA004_単価表標準ID = New Global.System.Data.DataColumn("A004_単価表標準ID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA004_単価表標準ID)
                Me.columnA011_名称 = New Global.System.Data.DataColumn("A011_名称", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA011_名称)
                Me.columnA012_規格 = New Global.System.Data.DataColumn("A012_規格", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA012_規格)
                Me.columnA014_単位 = New Global.System.Data.DataColumn("A014_単位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA014_単位)
                Me.columnD000_運用開始年月 = New Global.System.Data.DataColumn("D000_運用開始年月", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD000_運用開始年月)
                Me.columnD001_有効終了年月 = New Global.System.Data.DataColumn("D001_有効終了年月", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD001_有効終了年月)
                Me.columnA000_単価表カウントID = New Global.System.Data.DataColumn("A000_単価表カウントID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA000_単価表カウントID)
                Me.columnD010_更新日 = New Global.System.Data.DataColumn("D010_更新日", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD010_更新日)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T154Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T154Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T154RowChanged(Me, New T154RowChangeEvent(CType(e.Row, T154Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T154RowChanging(Me, New T154RowChangeEvent(CType(e.Row, T154Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T154RowDeleted(Me, New T154RowChangeEvent(CType(e.Row, T154Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T154RowDeleting(Me, New T154RowChangeEvent(CType(e.Row, T154Row), e.Action))
            End Sub

        End Class

        Partial Public Class T154Row
            Inherits Global.System.Data.DataRow

            Private tableT154 As T154DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT154 = CType(Me.Table, T154DataTable)
            End Sub

            Public Property M900_M_予備1() As String
                Get
                    Try
                        Return CType(Me(Me.tableT154.M900_M_予備1Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T154' にある列 'M900_M_予備1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT154.M900_M_予備1Column) = value
                End Set
            End Property

            Public Property L000_設計書No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT154.L000_設計書NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T154' にある列 'L000_設計書No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT154.L000_設計書NoColumn) = value
                End Set
            End Property

            Public Property A004_単価表標準ID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT154.A004_単価表標準IDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T154' にある列 'A004_単価表標準ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT154.A004_単価表標準IDColumn) = value
                End Set
            End Property

            Public Property A011_名称() As String
                Get
                    Try
                        Return CType(Me(Me.tableT154.A011_名称Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T154' にある列 'A011_名称' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT154.A011_名称Column) = value
                End Set
            End Property

            Public Property A012_規格() As String
                Get
                    Try
                        Return CType(Me(Me.tableT154.A012_規格Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T154' にある列 'A012_規格' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT154.A012_規格Column) = value
                End Set
            End Property

            Public Property A014_単位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT154.A014_単位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T154' にある列 'A014_単位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT154.A014_単位Column) = value
                End Set
            End Property

            Public Property D000_運用開始年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT154.D000_運用開始年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T154' にある列 'D000_運用開始年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT154.D000_運用開始年月Column) = value
                End Set
            End Property

            Public Property D001_有効終了年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT154.D001_有効終了年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T154' にある列 'D001_有効終了年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT154.D001_有効終了年月Column) = value
                End Set
            End Property

            Public Property A000_単価表カウントID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT154.A000_単価表カウントIDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T154' にある列 'A000_単価表カウントID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT154.A000_単価表カウントIDColumn) = value
                End Set
            End Property

            Public Property D010_更新日() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT154.D010_更新日Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T154' にある列 'D010_更新日' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT154.D010_更新日Column) = value
                End Set
            End Property

            Public Function IsM900_M_予備1Null() As Boolean
                Return Me.IsNull(Me.tableT154.M900_M_予備1Column)
            End Function

            Public Sub SetM900_M_予備1Null()
                Me(Me.tableT154.M900_M_予備1Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL000_設計書NoNull() As Boolean
                Return Me.IsNull(Me.tableT154.L000_設計書NoColumn)
            End Function

            Public Sub SetL000_設計書NoNull()
                Me(Me.tableT154.L000_設計書NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA004_単価表標準IDNull() As Boolean
                Return Me.IsNull(Me.tableT154.A004_単価表標準IDColumn)
            End Function

            Public Sub SetA004_単価表標準IDNull()
                Me(Me.tableT154.A004_単価表標準IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA011_名称Null() As Boolean
                Return Me.IsNull(Me.tableT154.A011_名称Column)
            End Function

            Public Sub SetA011_名称Null()
                Me(Me.tableT154.A011_名称Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA012_規格Null() As Boolean
                Return Me.IsNull(Me.tableT154.A012_規格Column)
            End Function

            Public Sub SetA012_規格Null()
                Me(Me.tableT154.A012_規格Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA014_単位Null() As Boolean
                Return Me.IsNull(Me.tableT154.A014_単位Column)
            End Function

            Public Sub SetA014_単位Null()
                Me(Me.tableT154.A014_単位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD000_運用開始年月Null() As Boolean
                Return Me.IsNull(Me.tableT154.D000_運用開始年月Column)
            End Function

            Public Sub SetD000_運用開始年月Null()
                Me(Me.tableT154.D000_運用開始年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD001_有効終了年月Null() As Boolean
                Return Me.IsNull(Me.tableT154.D001_有効終了年月Column)
            End Function

            Public Sub SetD001_有効終了年月Null()
                Me(Me.tableT154.D001_有効終了年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA000_単価表カウントIDNull() As Boolean
                Return Me.IsNull(Me.tableT154.A000_単価表カウントIDColumn)
            End Function

            Public Sub SetA000_単価表カウントIDNull()
                Me(Me.tableT154.A000_単価表カウントIDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD010_更新日Null() As Boolean
                Return Me.IsNull(Me.tableT154.D010_更新日Column)
            End Function

            Public Sub SetD010_更新日Null()
                Me(Me.tableT154.D010_更新日Column) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T154RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T154Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T154Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T154Row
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

        Public Delegate Sub T156RowChangeEventHandler(ByVal sender As Object, ByVal e As T156RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T156DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T156Row)

            Private columnA006_区分 As Global.System.Data.DataColumn
            Private columnA008_Type As Global.System.Data.DataColumn
            Private columnA010_単価表ID As Global.System.Data.DataColumn
            Private columnA007_標準ユーザー As Global.System.Data.DataColumn
            Private columnM900_M_予備1 As Global.System.Data.DataColumn
            Private columnD000_運用開始年月 As Global.System.Data.DataColumn
            Private columnD001_有効終了年月 As Global.System.Data.DataColumn
            Private columnM010_階層名 As Global.System.Data.DataColumn
            Private columnL000_設計書No As Global.System.Data.DataColumn
            Private columnL003_行 As Global.System.Data.DataColumn
            Private columnL004_0階層1明細 As Global.System.Data.DataColumn
            Private columnL001_カウントNo As Global.System.Data.DataColumn
            Private columnL002_親No As Global.System.Data.DataColumn
            Private columnB000_制御 As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T156"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property A006_区分Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA006_区分
                End Get
            End Property

            Public ReadOnly Property A008_TypeColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA008_Type
                End Get
            End Property

            Public ReadOnly Property A010_単価表IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA010_単価表ID
                End Get
            End Property

            Public ReadOnly Property A007_標準ユーザーColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA007_標準ユーザー
                End Get
            End Property

            Public ReadOnly Property M900_M_予備1Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM900_M_予備1
                End Get
            End Property

            Public ReadOnly Property D000_運用開始年月Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD000_運用開始年月
                End Get
            End Property

            Public ReadOnly Property D001_有効終了年月Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD001_有効終了年月
                End Get
            End Property

            Public ReadOnly Property M010_階層名Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM010_階層名
                End Get
            End Property

            Public ReadOnly Property L000_設計書NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL000_設計書No
                End Get
            End Property

            Public ReadOnly Property L003_行Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL003_行
                End Get
            End Property

            Public ReadOnly Property L004_0階層1明細Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL004_0階層1明細
                End Get
            End Property

            Public ReadOnly Property L001_カウントNoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL001_カウントNo
                End Get
            End Property

            Public ReadOnly Property L002_親NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL002_親No
                End Get
            End Property

            Public ReadOnly Property B000_制御Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnB000_制御
                End Get
            End Property

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As T156Row
                Get
                    Return CType(Me.Rows(index), T156Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T156Row) Implements Global.System.Collections.Generic.IEnumerable(Of T156Row).GetEnumerator
                Return Me.Rows.Cast(Of T156Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T156RowChanging As T156RowChangeEventHandler
            Public Event T156RowChanged As T156RowChangeEventHandler
            Public Event T156RowDeleting As T156RowChangeEventHandler
            Public Event T156RowDeleted As T156RowChangeEventHandler

            Public Overloads Sub AddT156Row(ByVal row As T156Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT156Row() As T156Row
                Return CType(Me.NewRow(), T156Row)
            End Function

            Public Sub RemoveT156Row(ByVal row As T156Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T156DataTable = CType(MyBase.Clone(), T156DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T156DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnA006_区分 = MyBase.Columns("A006_区分")
                Me.columnA008_Type = MyBase.Columns("A008_Type")
                Me.columnA010_単価表ID = MyBase.Columns("A010_単価表ID")
                Me.columnA007_標準ユーザー = MyBase.Columns("A007_標準ユーザー")
                Me.columnM900_M_予備1 = MyBase.Columns("M900_M_予備1")
                Me.columnD000_運用開始年月 = MyBase.Columns("D000_運用開始年月")
                Me.columnD001_有効終了年月 = MyBase.Columns("D001_有効終了年月")
                Me.columnM010_階層名 = MyBase.Columns("M010_階層名")
                Me.columnL000_設計書No = MyBase.Columns("L000_設計書No")
                Me.columnL003_行 = MyBase.Columns("L003_行")
                Me.columnL004_0階層1明細 = MyBase.Columns("L004_0階層1明細")
                Me.columnL001_カウントNo = MyBase.Columns("L001_カウントNo")
                Me.columnL002_親No = MyBase.Columns("L002_親No")
                Me.columnB000_制御 = MyBase.Columns("B000_制御")
            End Sub

            Private Sub InitClass()
                Me.columnA006_区分 = New Global.System.Data.DataColumn("A006_区分", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA006_区分)
                Me.columnA008_Type = New Global.System.Data.DataColumn("A008_Type", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA008_Type)
                Me.columnA010_単価表ID = New Global.System.Data.DataColumn("A010_単価表ID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA010_単価表ID)
                Me.columnA007_標準ユーザー = New Global.System.Data.DataColumn("A007_標準ユーザー", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA007_標準ユーザー)
                Me.columnM900_M_予備1 = New Global.System.Data.DataColumn("M900_M_予備1", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM900_M_予備1)
                Me.columnD000_運用開始年月 = New Global.System.Data.DataColumn("D000_運用開始年月", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD000_運用開始年月)
                Me.columnD001_有効終了年月 = New Global.System.Data.DataColumn("D001_有効終了年月", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD001_有効終了年月)
                Me.columnM010_階層名 = New Global.System.Data.DataColumn("M010_階層名", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM010_階層名)
                Me.columnL000_設計書No = New Global.System.Data.DataColumn("L000_設計書No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL000_設計書No)
                Me.columnL003_行 = New Global.System.Data.DataColumn("L003_行", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL003_行)
                Me.columnL004_0階層1明細 = New Global.System.Data.DataColumn("L004_0階層1明細", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL004_0階層1明細)
                Me.columnL001_カウントNo = New Global.System.Data.DataColumn("L001_カウントNo", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL001_カウントNo)
                Me.columnL002_親No = New Global.System.Data.DataColumn("L002_親No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL002_親No)
                Me.columnB000_制御 = New Global.System.Data.DataColumn("B000_制御", GetType(Global.System.Byte), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnB000_制御)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T156Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T156Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T156RowChanged(Me, New T156RowChangeEvent(CType(e.Row, T156Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T156RowChanging(Me, New T156RowChangeEvent(CType(e.Row, T156Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T156RowDeleted(Me, New T156RowChangeEvent(CType(e.Row, T156Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T156RowDeleting(Me, New T156RowChangeEvent(CType(e.Row, T156Row), e.Action))
            End Sub

        End Class

        Partial Public Class T156Row
            Inherits Global.System.Data.DataRow

            Private tableT156 As T156DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT156 = CType(Me.Table, T156DataTable)
            End Sub

            Public Property A006_区分() As String
                Get
                    Try
                        Return CType(Me(Me.tableT156.A006_区分Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T156' にある列 'A006_区分' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT156.A006_区分Column) = value
                End Set
            End Property

            Public Property A008_Type() As String
                Get
                    Try
                        Return CType(Me(Me.tableT156.A008_TypeColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T156' にある列 'A008_Type' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT156.A008_TypeColumn) = value
                End Set
            End Property

            Public Property A010_単価表ID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT156.A010_単価表IDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T156' にある列 'A010_単価表ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT156.A010_単価表IDColumn) = value
                End Set
            End Property

            Public Property A007_標準ユーザー() As String
                Get
                    Try
                        Return CType(Me(Me.tableT156.A007_標準ユーザーColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T156' にある列 'A007_標準ユーザー' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT156.A007_標準ユーザーColumn) = value
                End Set
            End Property

            Public Property M900_M_予備1() As String
                Get
                    Try
                        Return CType(Me(Me.tableT156.M900_M_予備1Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T156' にある列 'M900_M_予備1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT156.M900_M_予備1Column) = value
                End Set
            End Property

            Public Property D000_運用開始年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT156.D000_運用開始年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T156' にある列 'D000_運用開始年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT156.D000_運用開始年月Column) = value
                End Set
            End Property

            Public Property D001_有効終了年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT156.D001_有効終了年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T156' にある列 'D001_有効終了年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT156.D001_有効終了年月Column) = value
                End Set
            End Property

            Public Property M010_階層名() As String
                Get
                    Try
                        Return CType(Me(Me.tableT156.M010_階層名Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T156' にある列 'M010_階層名' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT156.M010_階層名Column) = value
                End Set
            End Property

            Public Property L000_設計書No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT156.L000_設計書NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T156' にある列 'L000_設計書No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT156.L000_設計書NoColumn) = value
                End Set
            End Property

            Public Property L003_行() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT156.L003_行Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T156' にある列 'L003_行' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT156.L003_行Column) = value
                End Set
            End Property

            Public Property L004_0階層1明細() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT156.L004_0階層1明細Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T156' にある列 'L004_0階層1明細' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT156.L004_0階層1明細Column) = value
                End Set
            End Property

            Public Property L001_カウントNo() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT156.L001_カウントNoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T156' にある列 'L001_カウントNo' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT156.L001_カウントNoColumn) = value
                End Set
            End Property

            Public Property L002_親No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT156.L002_親NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T156' にある列 'L002_親No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT156.L002_親NoColumn) = value
                End Set
            End Property

            Public Property B000_制御() As Byte
                Get
                    Try
                        Return CType(Me(Me.tableT156.B000_制御Column), Byte)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T156' にある列 'B000_制御' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Byte)
                    Me(Me.tableT156.B000_制御Column) = value
                End Set
            End Property

            Public Function IsA006_区分Null() As Boolean
                Return Me.IsNull(Me.tableT156.A006_区分Column)
            End Function

            Public Sub SetA006_区分Null()
                Me(Me.tableT156.A006_区分Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA008_TypeNull() As Boolean
                Return Me.IsNull(Me.tableT156.A008_TypeColumn)
            End Function

            Public Sub SetA008_TypeNull()
                Me(Me.tableT156.A008_TypeColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA010_単価表IDNull() As Boolean
                Return Me.IsNull(Me.tableT156.A010_単価表IDColumn)
            End Function

            Public Sub SetA010_単価表IDNull()
                Me(Me.tableT156.A010_単価表IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA007_標準ユーザーNull() As Boolean
                Return Me.IsNull(Me.tableT156.A007_標準ユーザーColumn)
            End Function

            Public Sub SetA007_標準ユーザーNull()
                Me(Me.tableT156.A007_標準ユーザーColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM900_M_予備1Null() As Boolean
                Return Me.IsNull(Me.tableT156.M900_M_予備1Column)
            End Function

            Public Sub SetM900_M_予備1Null()
                Me(Me.tableT156.M900_M_予備1Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD000_運用開始年月Null() As Boolean
                Return Me.IsNull(Me.tableT156.D000_運用開始年月Column)
            End Function

            Public Sub SetD000_運用開始年月Null()
                Me(Me.tableT156.D000_運用開始年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD001_有効終了年月Null() As Boolean
                Return Me.IsNull(Me.tableT156.D001_有効終了年月Column)
            End Function

            Public Sub SetD001_有効終了年月Null()
                Me(Me.tableT156.D001_有効終了年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM010_階層名Null() As Boolean
                Return Me.IsNull(Me.tableT156.M010_階層名Column)
            End Function

            Public Sub SetM010_階層名Null()
                Me(Me.tableT156.M010_階層名Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL000_設計書NoNull() As Boolean
                Return Me.IsNull(Me.tableT156.L000_設計書NoColumn)
            End Function

            Public Sub SetL000_設計書NoNull()
                Me(Me.tableT156.L000_設計書NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL003_行Null() As Boolean
                Return Me.IsNull(Me.tableT156.L003_行Column)
            End Function

            Public Sub SetL003_行Null()
                Me(Me.tableT156.L003_行Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL004_0階層1明細Null() As Boolean
                Return Me.IsNull(Me.tableT156.L004_0階層1明細Column)
            End Function

            Public Sub SetL004_0階層1明細Null()
                Me(Me.tableT156.L004_0階層1明細Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL001_カウントNoNull() As Boolean
                Return Me.IsNull(Me.tableT156.L001_カウントNoColumn)
            End Function

            Public Sub SetL001_カウントNoNull()
                Me(Me.tableT156.L001_カウントNoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL002_親NoNull() As Boolean
                Return Me.IsNull(Me.tableT156.L002_親NoColumn)
            End Function

            Public Sub SetL002_親NoNull()
                Me(Me.tableT156.L002_親NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsB000_制御Null() As Boolean
                Return Me.IsNull(Me.tableT156.B000_制御Column)
            End Function

            Public Sub SetB000_制御Null()
                Me(Me.tableT156.B000_制御Column) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T156RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T156Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T156Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T156Row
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

        Public Delegate Sub T164RowChangeEventHandler(ByVal sender As Object, ByVal e As T164RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T164DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T164Row)

            Private columnA011_名称 As Global.System.Data.DataColumn
            Private columnA012_規格 As Global.System.Data.DataColumn
            Private columnA015_キーワード As Global.System.Data.DataColumn
            Private columnD000_運用開始年月 As Global.System.Data.DataColumn
            Private columnD001_有効終了年月 As Global.System.Data.DataColumn
            Private columnD010_更新日 As Global.System.Data.DataColumn
            Private columnI010_修正 As Global.System.Data.DataColumn
            Private columnA004_経費区分標準ID As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T164"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property A011_名称Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA011_名称
                End Get
            End Property

            Public ReadOnly Property A012_規格Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA012_規格
                End Get
            End Property

            Public ReadOnly Property A015_キーワードColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA015_キーワード
                End Get
            End Property

            Public ReadOnly Property D000_運用開始年月Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD000_運用開始年月
                End Get
            End Property

            Public ReadOnly Property D001_有効終了年月Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD001_有効終了年月
                End Get
            End Property

            Public ReadOnly Property D010_更新日Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD010_更新日
                End Get
            End Property

            Public ReadOnly Property I010_修正Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI010_修正
                End Get
            End Property

            Public ReadOnly Property A004_経費区分標準IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA004_経費区分標準ID
                End Get
            End Property

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As T164Row
                Get
                    Return CType(Me.Rows(index), T164Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T164Row) Implements Global.System.Collections.Generic.IEnumerable(Of T164Row).GetEnumerator
                Return Me.Rows.Cast(Of T164Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T164RowChanging As T164RowChangeEventHandler
            Public Event T164RowChanged As T164RowChangeEventHandler
            Public Event T164RowDeleting As T164RowChangeEventHandler
            Public Event T164RowDeleted As T164RowChangeEventHandler

            Public Overloads Sub AddT164Row(ByVal row As T164Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT164Row() As T164Row
                Return CType(Me.NewRow(), T164Row)
            End Function

            Public Sub RemoveT164Row(ByVal row As T164Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T164DataTable = CType(MyBase.Clone(), T164DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T164DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnA011_名称 = MyBase.Columns("A011_名称")
                Me.columnA012_規格 = MyBase.Columns("A012_規格")
                Me.columnA015_キーワード = MyBase.Columns("A015_キーワード")
                Me.columnD000_運用開始年月 = MyBase.Columns("D000_運用開始年月")
                Me.columnD001_有効終了年月 = MyBase.Columns("D001_有効終了年月")
                Me.columnD010_更新日 = MyBase.Columns("D010_更新日")
                Me.columnI010_修正 = MyBase.Columns("I010_修正")
                Me.columnA004_経費区分標準ID = MyBase.Columns("A004_経費区分標準ID")
            End Sub

            Private Sub InitClass()
                Me.columnA011_名称 = New Global.System.Data.DataColumn("A011_名称", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA011_名称)
                Me.columnA012_規格 = New Global.System.Data.DataColumn("A012_規格", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA012_規格)
                Me.columnA015_キーワード = New Global.System.Data.DataColumn("A015_キーワード", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA015_キーワード)
                Me.columnD000_運用開始年月 = New Global.System.Data.DataColumn("D000_運用開始年月", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD000_運用開始年月)
                Me.columnD001_有効終了年月 = New Global.System.Data.DataColumn("D001_有効終了年月", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD001_有効終了年月)
                Me.columnD010_更新日 = New Global.System.Data.DataColumn("D010_更新日", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD010_更新日)
                Me.columnI010_修正 = New Global.System.Data.DataColumn("I010_修正", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI010_修正)
                Me.columnA004_経費区分標準ID = New Global.System.Data.DataColumn("A004_経費区分標準ID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA004_経費区分標準ID)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T164Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T164Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T164RowChanged(Me, New T164RowChangeEvent(CType(e.Row, T164Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T164RowChanging(Me, New T164RowChangeEvent(CType(e.Row, T164Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T164RowDeleted(Me, New T164RowChangeEvent(CType(e.Row, T164Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T164RowDeleting(Me, New T164RowChangeEvent(CType(e.Row, T164Row), e.Action))
            End Sub

        End Class

        Partial Public Class T164Row
            Inherits Global.System.Data.DataRow

            Private tableT164 As T164DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT164 = CType(Me.Table, T164DataTable)
            End Sub

            Public Property A011_名称() As String
                Get
                    Try
                        Return CType(Me(Me.tableT164.A011_名称Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T164' にある列 'A011_名称' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT164.A011_名称Column) = value
                End Set
            End Property

            Public Property A012_規格() As String
                Get
                    Try
                        Return CType(Me(Me.tableT164.A012_規格Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T164' にある列 'A012_規格' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT164.A012_規格Column) = value
                End Set
            End Property

            Public Property A015_キーワード() As String
                Get
                    Try
                        Return CType(Me(Me.tableT164.A015_キーワードColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T164' にある列 'A015_キーワード' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT164.A015_キーワードColumn) = value
                End Set
            End Property

            Public Property D000_運用開始年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT164.D000_運用開始年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T164' にある列 'D000_運用開始年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT164.D000_運用開始年月Column) = value
                End Set
            End Property

            Public Property D001_有効終了年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT164.D001_有効終了年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T164' にある列 'D001_有効終了年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT164.D001_有効終了年月Column) = value
                End Set
            End Property

            Public Property D010_更新日() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT164.D010_更新日Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T164' にある列 'D010_更新日' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT164.D010_更新日Column) = value
                End Set
            End Property

            Public Property I010_修正() As Short
                Get
                    Try
                        Return CType(Me(Me.tableT164.I010_修正Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T164' にある列 'I010_修正' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableT164.I010_修正Column) = value
                End Set
            End Property

            Public Property A004_経費区分標準ID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT164.A004_経費区分標準IDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T164' にある列 'A004_経費区分標準ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT164.A004_経費区分標準IDColumn) = value
                End Set
            End Property

            Public Function IsA011_名称Null() As Boolean
                Return Me.IsNull(Me.tableT164.A011_名称Column)
            End Function

            Public Sub SetA011_名称Null()
                Me(Me.tableT164.A011_名称Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA012_規格Null() As Boolean
                Return Me.IsNull(Me.tableT164.A012_規格Column)
            End Function

            Public Sub SetA012_規格Null()
                Me(Me.tableT164.A012_規格Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA015_キーワードNull() As Boolean
                Return Me.IsNull(Me.tableT164.A015_キーワードColumn)
            End Function

            Public Sub SetA015_キーワードNull()
                Me(Me.tableT164.A015_キーワードColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD000_運用開始年月Null() As Boolean
                Return Me.IsNull(Me.tableT164.D000_運用開始年月Column)
            End Function

            Public Sub SetD000_運用開始年月Null()
                Me(Me.tableT164.D000_運用開始年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD001_有効終了年月Null() As Boolean
                Return Me.IsNull(Me.tableT164.D001_有効終了年月Column)
            End Function

            Public Sub SetD001_有効終了年月Null()
                Me(Me.tableT164.D001_有効終了年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD010_更新日Null() As Boolean
                Return Me.IsNull(Me.tableT164.D010_更新日Column)
            End Function

            Public Sub SetD010_更新日Null()
                Me(Me.tableT164.D010_更新日Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI010_修正Null() As Boolean
                Return Me.IsNull(Me.tableT164.I010_修正Column)
            End Function

            Public Sub SetI010_修正Null()
                Me(Me.tableT164.I010_修正Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA004_経費区分標準IDNull() As Boolean
                Return Me.IsNull(Me.tableT164.A004_経費区分標準IDColumn)
            End Function

            Public Sub SetA004_経費区分標準IDNull()
                Me(Me.tableT164.A004_経費区分標準IDColumn) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T164RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T164Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T164Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T164Row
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

        Public Delegate Sub T166RowChangeEventHandler(ByVal sender As Object, ByVal e As T166RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T166DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T166Row)

            Private columnA006_区分 As Global.System.Data.DataColumn
            Private columnA008_Type As Global.System.Data.DataColumn
            Private columnA010_経費区分ID As Global.System.Data.DataColumn
            Private columnL002_親No As Global.System.Data.DataColumn
            Private columnM010_階層名 As Global.System.Data.DataColumn
            Private columnA007_標準ユーザー As Global.System.Data.DataColumn
            Private columnL003_行 As Global.System.Data.DataColumn
            Private columnL001_カウントNo As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T166"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property A006_区分Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA006_区分
                End Get
            End Property

            Public ReadOnly Property A008_TypeColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA008_Type
                End Get
            End Property

            Public ReadOnly Property A010_経費区分IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA010_経費区分ID
                End Get
            End Property

            Public ReadOnly Property L002_親NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL002_親No
                End Get
            End Property

            Public ReadOnly Property M010_階層名Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM010_階層名
                End Get
            End Property

            Public ReadOnly Property A007_標準ユーザーColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA007_標準ユーザー
                End Get
            End Property

            Public ReadOnly Property L003_行Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL003_行
                End Get
            End Property

            Public ReadOnly Property L001_カウントNoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL001_カウントNo
                End Get
            End Property

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As T166Row
                Get
                    Return CType(Me.Rows(index), T166Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T166Row) Implements Global.System.Collections.Generic.IEnumerable(Of T166Row).GetEnumerator
                Return Me.Rows.Cast(Of T166Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T166RowChanging As T166RowChangeEventHandler
            Public Event T166RowChanged As T166RowChangeEventHandler
            Public Event T166RowDeleting As T166RowChangeEventHandler
            Public Event T166RowDeleted As T166RowChangeEventHandler

            Public Overloads Sub AddT166Row(ByVal row As T166Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT166Row() As T166Row
                Return CType(Me.NewRow(), T166Row)
            End Function

            Public Sub RemoveT166Row(ByVal row As T166Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T166DataTable = CType(MyBase.Clone(), T166DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T166DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnA006_区分 = MyBase.Columns("A006_区分")
                Me.columnA008_Type = MyBase.Columns("A008_Type")
                Me.columnA010_経費区分ID = MyBase.Columns("A010_経費区分ID")
                Me.columnL002_親No = MyBase.Columns("L002_親No")
                Me.columnM010_階層名 = MyBase.Columns("M010_階層名")
                Me.columnA007_標準ユーザー = MyBase.Columns("A007_標準ユーザー")
                Me.columnL003_行 = MyBase.Columns("L003_行")
                Me.columnL001_カウントNo = MyBase.Columns("L001_カウントNo")
            End Sub

            Private Sub InitClass()
                Me.columnA006_区分 = New Global.System.Data.DataColumn("A006_区分", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA006_区分)
                Me.columnA008_Type = New Global.System.Data.DataColumn("A008_Type", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA008_Type)
                Me.columnA010_経費区分ID = New Global.System.Data.DataColumn("A010_経費区分ID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA010_経費区分ID)
                Me.columnL002_親No = New Global.System.Data.DataColumn("L002_親No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL002_親No)
                Me.columnM010_階層名 = New Global.System.Data.DataColumn("M010_階層名", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM010_階層名)
                Me.columnA007_標準ユーザー = New Global.System.Data.DataColumn("A007_標準ユーザー", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA007_標準ユーザー)
                Me.columnL003_行 = New Global.System.Data.DataColumn("L003_行", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL003_行)
                Me.columnL001_カウントNo = New Global.System.Data.DataColumn("L001_カウントNo", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL001_カウントNo)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T166Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T166Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T166RowChanged(Me, New T166RowChangeEvent(CType(e.Row, T166Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T166RowChanging(Me, New T166RowChangeEvent(CType(e.Row, T166Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T166RowDeleted(Me, New T166RowChangeEvent(CType(e.Row, T166Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T166RowDeleting(Me, New T166RowChangeEvent(CType(e.Row, T166Row), e.Action))
            End Sub

        End Class

        Partial Public Class T166Row
            Inherits Global.System.Data.DataRow

            Private tableT166 As T166DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT166 = CType(Me.Table, T166DataTable)
            End Sub

            Public Property A006_区分() As String
                Get
                    Try
                        Return CType(Me(Me.tableT166.A006_区分Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T166' にある列 'A006_区分' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT166.A006_区分Column) = value
                End Set
            End Property

            Public Property A008_Type() As String
                Get
                    Try
                        Return CType(Me(Me.tableT166.A008_TypeColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T166' にある列 'A008_Type' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT166.A008_TypeColumn) = value
                End Set
            End Property

            Public Property A010_経費区分ID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT166.A010_経費区分IDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T166' にある列 'A010_経費区分ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT166.A010_経費区分IDColumn) = value
                End Set
            End Property

            Public Property L002_親No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT166.L002_親NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T166' にある列 'L002_親No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT166.L002_親NoColumn) = value
                End Set
            End Property

            Public Property M010_階層名() As String
                Get
                    Try
                        Return CType(Me(Me.tableT166.M010_階層名Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T166' にある列 'M010_階層名' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT166.M010_階層名Column) = value
                End Set
            End Property

            Public Property A007_標準ユーザー() As String
                Get
                    Try
                        Return CType(Me(Me.tableT166.A007_標準ユーザーColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T166' にある列 'A007_標準ユーザー' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT166.A007_標準ユーザーColumn) = value
                End Set
            End Property

            Public Property L003_行() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT166.L003_行Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T166' にある列 'L003_行' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT166.L003_行Column) = value
                End Set
            End Property

            Public Property L001_カウントNo() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT166.L001_カウントNoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T166' にある列 'L001_カウントNo' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT166.L001_カウントNoColumn) = value
                End Set
            End Property

            Public Function IsA006_区分Null() As Boolean
                Return Me.IsNull(Me.tableT166.A006_区分Column)
            End Function

            Public Sub SetA006_区分Null()
                Me(Me.tableT166.A006_区分Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA008_TypeNull() As Boolean
                Return Me.IsNull(Me.tableT166.A008_TypeColumn)
            End Function

            Public Sub SetA008_TypeNull()
                Me(Me.tableT166.A008_TypeColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA010_経費区分IDNull() As Boolean
                Return Me.IsNull(Me.tableT166.A010_経費区分IDColumn)
            End Function

            Public Sub SetA010_経費区分IDNull()
                Me(Me.tableT166.A010_経費区分IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL002_親NoNull() As Boolean
                Return Me.IsNull(Me.tableT166.L002_親NoColumn)
            End Function

            Public Sub SetL002_親NoNull()
                Me(Me.tableT166.L002_親NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM010_階層名Null() As Boolean
                Return Me.IsNull(Me.tableT166.M010_階層名Column)
            End Function

            Public Sub SetM010_階層名Null()
                Me(Me.tableT166.M010_階層名Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA007_標準ユーザーNull() As Boolean
                Return Me.IsNull(Me.tableT166.A007_標準ユーザーColumn)
            End Function

            Public Sub SetA007_標準ユーザーNull()
                Me(Me.tableT166.A007_標準ユーザーColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL003_行Null() As Boolean
                Return Me.IsNull(Me.tableT166.L003_行Column)
            End Function

            Public Sub SetL003_行Null()
                Me(Me.tableT166.L003_行Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL001_カウントNoNull() As Boolean
                Return Me.IsNull(Me.tableT166.L001_カウントNoColumn)
            End Function

            Public Sub SetL001_カウントNoNull()
                Me(Me.tableT166.L001_カウントNoColumn) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T166RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T166Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T166Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T166Row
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

        Public Delegate Sub T180RowChangeEventHandler(ByVal sender As Object, ByVal e As T180RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T180DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T180Row)

            Private columnA004_出力帳票標準ID As Global.System.Data.DataColumn
            Private columnD000_運用開始年月 As Global.System.Data.DataColumn
            Private columnD001_有効終了年月 As Global.System.Data.DataColumn
            Private columnM900_M_予備1 As Global.System.Data.DataColumn
            Private columnA000_帳票パターンカウントID As Global.System.Data.DataColumn
            Private columnA001_帳票標準ID As Global.System.Data.DataColumn
            Private columnA011_名称 As Global.System.Data.DataColumn
            Private columnL000_設計書No As Global.System.Data.DataColumn
            Private columnL003_行No As Global.System.Data.DataColumn
            Private columnM010_備考 As Global.System.Data.DataColumn
            Private columnA004_出力帳票ユーザーID As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T180"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property A004_出力帳票標準IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA004_出力帳票標準ID
                End Get
            End Property

            Public ReadOnly Property D000_運用開始年月Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD000_運用開始年月
                End Get
            End Property

            Public ReadOnly Property D001_有効終了年月Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD001_有効終了年月
                End Get
            End Property

            Public ReadOnly Property M900_M_予備1Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM900_M_予備1
                End Get
            End Property

            Public ReadOnly Property A000_帳票パターンカウントIDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA000_帳票パターンカウントID
                End Get
            End Property

            Public ReadOnly Property A001_帳票標準IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA001_帳票標準ID
                End Get
            End Property

            Public ReadOnly Property A011_名称Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA011_名称
                End Get
            End Property

            Public ReadOnly Property L000_設計書NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL000_設計書No
                End Get
            End Property

            Public ReadOnly Property L003_行NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL003_行No
                End Get
            End Property

            Public ReadOnly Property M010_備考Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM010_備考
                End Get
            End Property

            Public ReadOnly Property A004_出力帳票ユーザーIDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA004_出力帳票ユーザーID
                End Get
            End Property

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As T180Row
                Get
                    Return CType(Me.Rows(index), T180Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T180Row) Implements Global.System.Collections.Generic.IEnumerable(Of T180Row).GetEnumerator
                Return Me.Rows.Cast(Of T180Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T180RowChanging As T180RowChangeEventHandler
            Public Event T180RowChanged As T180RowChangeEventHandler
            Public Event T180RowDeleting As T180RowChangeEventHandler
            Public Event T180RowDeleted As T180RowChangeEventHandler

            Public Overloads Sub AddT180Row(ByVal row As T180Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT180Row() As T180Row
                Return CType(Me.NewRow(), T180Row)
            End Function

            Public Sub RemoveT180Row(ByVal row As T180Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T180DataTable = CType(MyBase.Clone(), T180DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T180DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnA004_出力帳票標準ID = MyBase.Columns("A004_出力帳票標準ID")
                Me.columnD000_運用開始年月 = MyBase.Columns("D000_運用開始年月")
                Me.columnD001_有効終了年月 = MyBase.Columns("D001_有効終了年月")
                Me.columnM900_M_予備1 = MyBase.Columns("M900_M_予備1")
                Me.columnA000_帳票パターンカウントID = MyBase.Columns("A000_帳票パターンカウントID")
                Me.columnA001_帳票標準ID = MyBase.Columns("A001_帳票標準ID")
                Me.columnA011_名称 = MyBase.Columns("A011_名称")
                Me.columnL000_設計書No = MyBase.Columns("L000_設計書No")
                Me.columnL003_行No = MyBase.Columns("L003_行No")
                Me.columnM010_備考 = MyBase.Columns("M010_備考")
                Me.columnA004_出力帳票ユーザーID = MyBase.Columns("A004_出力帳票ユーザーID")
            End Sub

            Private Sub InitClass()
                Me.columnA004_出力帳票標準ID = New Global.System.Data.DataColumn("A004_出力帳票標準ID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA004_出力帳票標準ID)
                Me.columnD000_運用開始年月 = New Global.System.Data.DataColumn("D000_運用開始年月", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD000_運用開始年月)
                Me.columnD001_有効終了年月 = New Global.System.Data.DataColumn("D001_有効終了年月", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD001_有効終了年月)
                Me.columnM900_M_予備1 = New Global.System.Data.DataColumn("M900_M_予備1", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM900_M_予備1)
                Me.columnA000_帳票パターンカウントID = New Global.System.Data.DataColumn("A000_帳票パターンカウントID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA000_帳票パターンカウントID)
                Me.columnA001_帳票標準ID = New Global.System.Data.DataColumn("A001_帳票標準ID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA001_帳票標準ID)
                Me.columnA011_名称 = New Global.System.Data.DataColumn("A011_名称", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA011_名称)
                Me.columnL000_設計書No = New Global.System.Data.DataColumn("L000_設計書No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL000_設計書No)
                Me.columnL003_行No = New Global.System.Data.DataColumn("L003_行No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL003_行No)
                Me.columnM010_備考 = New Global.System.Data.DataColumn("M010_備考", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM010_備考)
                Me.columnA004_出力帳票ユーザーID = New Global.System.Data.DataColumn("A004_出力帳票ユーザーID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA004_出力帳票ユーザーID)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T180Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T180Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T180RowChanged(Me, New T180RowChangeEvent(CType(e.Row, T180Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T180RowChanging(Me, New T180RowChangeEvent(CType(e.Row, T180Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T180RowDeleted(Me, New T180RowChangeEvent(CType(e.Row, T180Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T180RowDeleting(Me, New T180RowChangeEvent(CType(e.Row, T180Row), e.Action))
            End Sub

        End Class

        Partial Public Class T180Row
            Inherits Global.System.Data.DataRow

            Private tableT180 As T180DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT180 = CType(Me.Table, T180DataTable)
            End Sub

            Public Property A004_出力帳票標準ID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT180.A004_出力帳票標準IDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T180' にある列 'A004_出力帳票標準ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT180.A004_出力帳票標準IDColumn) = value
                End Set
            End Property

            Public Property D000_運用開始年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT180.D000_運用開始年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T180' にある列 'D000_運用開始年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT180.D000_運用開始年月Column) = value
                End Set
            End Property

            Public Property D001_有効終了年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT180.D001_有効終了年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T180' にある列 'D001_有効終了年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT180.D001_有効終了年月Column) = value
                End Set
            End Property

            Public Property M900_M_予備1() As String
                Get
                    Try
                        Return CType(Me(Me.tableT180.M900_M_予備1Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T180' にある列 'M900_M_予備1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT180.M900_M_予備1Column) = value
                End Set
            End Property

            Public Property A000_帳票パターンカウントID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT180.A000_帳票パターンカウントIDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T180' にある列 'A000_帳票パターンカウントID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT180.A000_帳票パターンカウントIDColumn) = value
                End Set
            End Property

            Public Property A001_帳票標準ID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT180.A001_帳票標準IDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T180' にある列 'A001_帳票標準ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT180.A001_帳票標準IDColumn) = value
                End Set
            End Property

            Public Property A011_名称() As String
                Get
                    Try
                        Return CType(Me(Me.tableT180.A011_名称Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T180' にある列 'A011_名称' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT180.A011_名称Column) = value
                End Set
            End Property

            Public Property L000_設計書No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT180.L000_設計書NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T180' にある列 'L000_設計書No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT180.L000_設計書NoColumn) = value
                End Set
            End Property

            Public Property L003_行No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT180.L003_行NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T180' にある列 'L003_行No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT180.L003_行NoColumn) = value
                End Set
            End Property

            Public Property M010_備考() As String
                Get
                    Try
                        Return CType(Me(Me.tableT180.M010_備考Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T180' にある列 'M010_備考' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT180.M010_備考Column) = value
                End Set
            End Property

            Public Property A004_出力帳票ユーザーID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT180.A004_出力帳票ユーザーIDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T180' にある列 'A004_出力帳票ユーザーID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT180.A004_出力帳票ユーザーIDColumn) = value
                End Set
            End Property

            Public Function IsA004_出力帳票標準IDNull() As Boolean
                Return Me.IsNull(Me.tableT180.A004_出力帳票標準IDColumn)
            End Function

            Public Sub SetA004_出力帳票標準IDNull()
                Me(Me.tableT180.A004_出力帳票標準IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD000_運用開始年月Null() As Boolean
                Return Me.IsNull(Me.tableT180.D000_運用開始年月Column)
            End Function

            Public Sub SetD000_運用開始年月Null()
                Me(Me.tableT180.D000_運用開始年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD001_有効終了年月Null() As Boolean
                Return Me.IsNull(Me.tableT180.D001_有効終了年月Column)
            End Function

            Public Sub SetD001_有効終了年月Null()
                Me(Me.tableT180.D001_有効終了年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM900_M_予備1Null() As Boolean
                Return Me.IsNull(Me.tableT180.M900_M_予備1Column)
            End Function

            Public Sub SetM900_M_予備1Null()
                Me(Me.tableT180.M900_M_予備1Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA000_帳票パターンカウントIDNull() As Boolean
                Return Me.IsNull(Me.tableT180.A000_帳票パターンカウントIDColumn)
            End Function

            Public Sub SetA000_帳票パターンカウントIDNull()
                Me(Me.tableT180.A000_帳票パターンカウントIDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA001_帳票標準IDNull() As Boolean
                Return Me.IsNull(Me.tableT180.A001_帳票標準IDColumn)
            End Function

            Public Sub SetA001_帳票標準IDNull()
                Me(Me.tableT180.A001_帳票標準IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA011_名称Null() As Boolean
                Return Me.IsNull(Me.tableT180.A011_名称Column)
            End Function

            Public Sub SetA011_名称Null()
                Me(Me.tableT180.A011_名称Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL000_設計書NoNull() As Boolean
                Return Me.IsNull(Me.tableT180.L000_設計書NoColumn)
            End Function

            Public Sub SetL000_設計書NoNull()
                Me(Me.tableT180.L000_設計書NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL003_行NoNull() As Boolean
                Return Me.IsNull(Me.tableT180.L003_行NoColumn)
            End Function

            Public Sub SetL003_行NoNull()
                Me(Me.tableT180.L003_行NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM010_備考Null() As Boolean
                Return Me.IsNull(Me.tableT180.M010_備考Column)
            End Function

            Public Sub SetM010_備考Null()
                Me(Me.tableT180.M010_備考Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA004_出力帳票ユーザーIDNull() As Boolean
                Return Me.IsNull(Me.tableT180.A004_出力帳票ユーザーIDColumn)
            End Function

            Public Sub SetA004_出力帳票ユーザーIDNull()
                Me(Me.tableT180.A004_出力帳票ユーザーIDColumn) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T180RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T180Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T180Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T180Row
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

        Public Delegate Sub T182RowChangeEventHandler(ByVal sender As Object, ByVal e As T182RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T182DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T182Row)

            Private columnE010_テンプレート１ As Global.System.Data.DataColumn
            Private columnE011_テンプレート２ As Global.System.Data.DataColumn
            Private columnE012_テンプレート３ As Global.System.Data.DataColumn
            Private columnE013_テンプレート４ As Global.System.Data.DataColumn
            Private columnM010_計算式 As Global.System.Data.DataColumn
            Private columnT182_A003_テンプレートコード As Global.System.Data.DataColumn
            Private columnT182_L000_テンプレートID As Global.System.Data.DataColumn
            Private columnT182_M010_パターンID As Global.System.Data.DataColumn
            Private columnT282_A003_テンプレートコード As Global.System.Data.DataColumn
            Private columnT282_L000_テンプレートID As Global.System.Data.DataColumn
            Private columnT282_M010_パターンID As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T182"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property E010_テンプレート１Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnE010_テンプレート１
                End Get
            End Property

            Public ReadOnly Property E011_テンプレート２Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnE011_テンプレート２
                End Get
            End Property

            Public ReadOnly Property E012_テンプレート３Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnE012_テンプレート３
                End Get
            End Property

            Public ReadOnly Property E013_テンプレート４Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnE013_テンプレート４
                End Get
            End Property

            Public ReadOnly Property M010_計算式Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM010_計算式
                End Get
            End Property

            Public ReadOnly Property T182_A003_テンプレートコードColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnT182_A003_テンプレートコード
                End Get
            End Property

            Public ReadOnly Property T182_L000_テンプレートIDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnT182_L000_テンプレートID
                End Get
            End Property

            Public ReadOnly Property T182_M010_パターンIDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnT182_M010_パターンID
                End Get
            End Property

            Public ReadOnly Property T282_A003_テンプレートコードColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnT282_A003_テンプレートコード
                End Get
            End Property

            Public ReadOnly Property T282_L000_テンプレートIDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnT282_L000_テンプレートID
                End Get
            End Property

            Public ReadOnly Property T282_M010_パターンIDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnT282_M010_パターンID
                End Get
            End Property

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As T182Row
                Get
                    Return CType(Me.Rows(index), T182Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T182Row) Implements Global.System.Collections.Generic.IEnumerable(Of T182Row).GetEnumerator
                Return Me.Rows.Cast(Of T182Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T182RowChanging As T182RowChangeEventHandler
            Public Event T182RowChanged As T182RowChangeEventHandler
            Public Event T182RowDeleting As T182RowChangeEventHandler
            Public Event T182RowDeleted As T182RowChangeEventHandler

            Public Overloads Sub AddT182Row(ByVal row As T182Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT182Row() As T182Row
                Return CType(Me.NewRow(), T182Row)
            End Function

            Public Sub RemoveT182Row(ByVal row As T182Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T182DataTable = CType(MyBase.Clone(), T182DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T182DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnE010_テンプレート１ = MyBase.Columns("E010_テンプレート１")
                Me.columnE011_テンプレート２ = MyBase.Columns("E011_テンプレート２")
                Me.columnE012_テンプレート３ = MyBase.Columns("E012_テンプレート３")
                Me.columnE013_テンプレート４ = MyBase.Columns("E013_テンプレート４")
                Me.columnM010_計算式 = MyBase.Columns("M010_計算式")
                Me.columnT182_A003_テンプレートコード = MyBase.Columns("T182_A003_テンプレートコード")
                Me.columnT182_L000_テンプレートID = MyBase.Columns("T182_L000_テンプレートID")
                Me.columnT182_M010_パターンID = MyBase.Columns("T182_M010_パターンID")
                Me.columnT282_A003_テンプレートコード = MyBase.Columns("T282_A003_テンプレートコード")
                Me.columnT282_L000_テンプレートID = MyBase.Columns("T282_L000_テンプレートID")
                Me.columnT282_M010_パターンID = MyBase.Columns("T282_M010_パターンID")
            End Sub

            Private Sub InitClass()
                Me.columnE010_テンプレート１ = New Global.System.Data.DataColumn("E010_テンプレート１", GetType(Global.System.Object), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnE010_テンプレート１)
                Me.columnE011_テンプレート２ = New Global.System.Data.DataColumn("E011_テンプレート２", GetType(Global.System.Object), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnE011_テンプレート２)
                Me.columnE012_テンプレート３ = New Global.System.Data.DataColumn("E012_テンプレート３", GetType(Global.System.Object), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnE012_テンプレート３)
                Me.columnE013_テンプレート４ = New Global.System.Data.DataColumn("E013_テンプレート４", GetType(Global.System.Object), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnE013_テンプレート４)
                Me.columnM010_計算式 = New Global.System.Data.DataColumn("M010_計算式", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM010_計算式)
                Me.columnT182_A003_テンプレートコード = New Global.System.Data.DataColumn("T182_A003_テンプレートコード", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnT182_A003_テンプレートコード)
                Me.columnT182_L000_テンプレートID = New Global.System.Data.DataColumn("T182_L000_テンプレートID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnT182_L000_テンプレートID)
                Me.columnT182_M010_パターンID = New Global.System.Data.DataColumn("T182_M010_パターンID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnT182_M010_パターンID)
                Me.columnT282_A003_テンプレートコード = New Global.System.Data.DataColumn("T282_A003_テンプレートコード", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnT282_A003_テンプレートコード)
                Me.columnT282_L000_テンプレートID = New Global.System.Data.DataColumn("T282_L000_テンプレートID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnT282_L000_テンプレートID)
                Me.columnT282_M010_パターンID = New Global.System.Data.DataColumn("T282_M010_パターンID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnT282_M010_パターンID)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T182Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T182Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T182RowChanged(Me, New T182RowChangeEvent(CType(e.Row, T182Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T182RowChanging(Me, New T182RowChangeEvent(CType(e.Row, T182Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T182RowDeleted(Me, New T182RowChangeEvent(CType(e.Row, T182Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T182RowDeleting(Me, New T182RowChangeEvent(CType(e.Row, T182Row), e.Action))
            End Sub

        End Class

        Partial Public Class T182Row
            Inherits Global.System.Data.DataRow

            Private tableT182 As T182DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT182 = CType(Me.Table, T182DataTable)
            End Sub

            Public Property E010_テンプレート１() As Object
                Get
                    Try
                        Return CType(Me(Me.tableT182.E010_テンプレート１Column), Object)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T182' にある列 'E010_テンプレート１' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Object)
                    Me(Me.tableT182.E010_テンプレート１Column) = value
                End Set
            End Property

            Public Property E011_テンプレート２() As Object
                Get
                    Try
                        Return CType(Me(Me.tableT182.E011_テンプレート２Column), Object)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T182' にある列 'E011_テンプレート２' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Object)
                    Me(Me.tableT182.E011_テンプレート２Column) = value
                End Set
            End Property

            Public Property E012_テンプレート３() As Object
                Get
                    Try
                        Return CType(Me(Me.tableT182.E012_テンプレート３Column), Object)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T182' にある列 'E012_テンプレート３' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Object)
                    Me(Me.tableT182.E012_テンプレート３Column) = value
                End Set
            End Property

            Public Property E013_テンプレート４() As Object
                Get
                    Try
                        Return CType(Me(Me.tableT182.E013_テンプレート４Column), Object)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T182' にある列 'E013_テンプレート４' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Object)
                    Me(Me.tableT182.E013_テンプレート４Column) = value
                End Set
            End Property

            Public Property M010_計算式() As String
                Get
                    Try
                        Return CType(Me(Me.tableT182.M010_計算式Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T182' にある列 'M010_計算式' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT182.M010_計算式Column) = value
                End Set
            End Property

            Public Property T182_A003_テンプレートコード() As String
                Get
                    Try
                        Return CType(Me(Me.tableT182.T182_A003_テンプレートコードColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T182' にある列 'T182_A003_テンプレートコード' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT182.T182_A003_テンプレートコードColumn) = value
                End Set
            End Property

            Public Property T182_L000_テンプレートID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT182.T182_L000_テンプレートIDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T182' にある列 'T182_L000_テンプレートID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT182.T182_L000_テンプレートIDColumn) = value
                End Set
            End Property

            Public Property T182_M010_パターンID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT182.T182_M010_パターンIDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T182' にある列 'T182_M010_パターンID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT182.T182_M010_パターンIDColumn) = value
                End Set
            End Property

            Public Property T282_A003_テンプレートコード() As String
                Get
                    Try
                        Return CType(Me(Me.tableT182.T282_A003_テンプレートコードColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T182' にある列 'T282_A003_テンプレートコード' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT182.T282_A003_テンプレートコードColumn) = value
                End Set
            End Property

            Public Property T282_L000_テンプレートID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT182.T282_L000_テンプレートIDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T182' にある列 'T282_L000_テンプレートID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT182.T282_L000_テンプレートIDColumn) = value
                End Set
            End Property

            Public Property T282_M010_パターンID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT182.T282_M010_パターンIDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T182' にある列 'T282_M010_パターンID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT182.T282_M010_パターンIDColumn) = value
                End Set
            End Property

            Public Function IsE010_テンプレート１Null() As Boolean
                Return Me.IsNull(Me.tableT182.E010_テンプレート１Column)
            End Function

            Public Sub SetE010_テンプレート１Null()
                Me(Me.tableT182.E010_テンプレート１Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsE011_テンプレート２Null() As Boolean
                Return Me.IsNull(Me.tableT182.E011_テンプレート２Column)
            End Function

            Public Sub SetE011_テンプレート２Null()
                Me(Me.tableT182.E011_テンプレート２Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsE012_テンプレート３Null() As Boolean
                Return Me.IsNull(Me.tableT182.E012_テンプレート３Column)
            End Function

            Public Sub SetE012_テンプレート３Null()
                Me(Me.tableT182.E012_テンプレート３Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsE013_テンプレート４Null() As Boolean
                Return Me.IsNull(Me.tableT182.E013_テンプレート４Column)
            End Function

            Public Sub SetE013_テンプレート４Null()
                Me(Me.tableT182.E013_テンプレート４Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM010_計算式Null() As Boolean
                Return Me.IsNull(Me.tableT182.M010_計算式Column)
            End Function

            Public Sub SetM010_計算式Null()
                Me(Me.tableT182.M010_計算式Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsT182_A003_テンプレートコードNull() As Boolean
                Return Me.IsNull(Me.tableT182.T182_A003_テンプレートコードColumn)
            End Function

            Public Sub SetT182_A003_テンプレートコードNull()
                Me(Me.tableT182.T182_A003_テンプレートコードColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsT182_L000_テンプレートIDNull() As Boolean
                Return Me.IsNull(Me.tableT182.T182_L000_テンプレートIDColumn)
            End Function

            Public Sub SetT182_L000_テンプレートIDNull()
                Me(Me.tableT182.T182_L000_テンプレートIDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsT182_M010_パターンIDNull() As Boolean
                Return Me.IsNull(Me.tableT182.T182_M010_パターンIDColumn)
            End Function

            Public Sub SetT182_M010_パターンIDNull()
                Me(Me.tableT182.T182_M010_パターンIDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsT282_A003_テンプレートコードNull() As Boolean
                Return Me.IsNull(Me.tableT182.T282_A003_テンプレートコードColumn)
            End Function

            Public Sub SetT282_A003_テンプレートコードNull()
                Me(Me.tableT182.T282_A003_テンプレートコードColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsT282_L000_テンプレートIDNull() As Boolean
                Return Me.IsNull(Me.tableT182.T282_L000_テンプレートIDColumn)
            End Function

            Public Sub SetT282_L000_テンプレートIDNull()
                Me(Me.tableT182.T282_L000_テンプレートIDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsT282_M010_パターンIDNull() As Boolean
                Return Me.IsNull(Me.tableT182.T282_M010_パターンIDColumn)
            End Function

            Public Sub SetT282_M010_パターンIDNull()
                Me(Me.tableT182.T282_M010_パターンIDColumn) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T182RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T182Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T182Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T182Row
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

        Public Delegate Sub T184RowChangeEventHandler(ByVal sender As Object, ByVal e As T184RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T184DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T184Row)

            Private columnA004_出力帳票標準ID As Global.System.Data.DataColumn
            Private columnA011_名称 As Global.System.Data.DataColumn
            Private columnA004_出力帳票ユーザーID As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T184"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property A004_出力帳票標準IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA004_出力帳票標準ID
                End Get
            End Property

            Public ReadOnly Property A011_名称Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA011_名称
                End Get
            End Property

            Public ReadOnly Property A004_出力帳票ユーザーIDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA004_出力帳票ユーザーID
                End Get
            End Property

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As T184Row
                Get
                    Return CType(Me.Rows(index), T184Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T184Row) Implements Global.System.Collections.Generic.IEnumerable(Of T184Row).GetEnumerator
                Return Me.Rows.Cast(Of T184Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T184RowChanging As T184RowChangeEventHandler
            Public Event T184RowChanged As T184RowChangeEventHandler
            Public Event T184RowDeleting As T184RowChangeEventHandler
            Public Event T184RowDeleted As T184RowChangeEventHandler

            Public Overloads Sub AddT184Row(ByVal row As T184Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT184Row() As T184Row
                Return CType(Me.NewRow(), T184Row)
            End Function

            Public Sub RemoveT184Row(ByVal row As T184Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T184DataTable = CType(MyBase.Clone(), T184DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T184DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnA004_出力帳票標準ID = MyBase.Columns("A004_出力帳票標準ID")
                Me.columnA011_名称 = MyBase.Columns("A011_名称")
                Me.columnA004_出力帳票ユーザーID = MyBase.Columns("A004_出力帳票ユーザーID")
            End Sub

            Private Sub InitClass()
                Me.columnA004_出力帳票標準ID = New Global.System.Data.DataColumn("A004_出力帳票標準ID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA004_出力帳票標準ID)
                Me.columnA011_名称 = New Global.System.Data.DataColumn("A011_名称", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA011_名称)
                Me.columnA004_出力帳票ユーザーID = New Global.System.Data.DataColumn("A004_出力帳票ユーザーID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA004_出力帳票ユーザーID)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T184Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T184Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T184RowChanged(Me, New T184RowChangeEvent(CType(e.Row, T184Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T184RowChanging(Me, New T184RowChangeEvent(CType(e.Row, T184Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T184RowDeleted(Me, New T184RowChangeEvent(CType(e.Row, T184Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T184RowDeleting(Me, New T184RowChangeEvent(CType(e.Row, T184Row), e.Action))
            End Sub

        End Class

        Partial Public Class T184Row
            Inherits Global.System.Data.DataRow

            Private tableT184 As T184DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT184 = CType(Me.Table, T184DataTable)
            End Sub

            Public Property A004_出力帳票標準ID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT184.A004_出力帳票標準IDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T184' にある列 'A004_出力帳票標準ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT184.A004_出力帳票標準IDColumn) = value
                End Set
            End Property

            Public Property A011_名称() As String
                Get
                    Try
                        Return CType(Me(Me.tableT184.A011_名称Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T184' にある列 'A011_名称' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT184.A011_名称Column) = value
                End Set
            End Property

            Public Property A004_出力帳票ユーザーID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT184.A004_出力帳票ユーザーIDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T184' にある列 'A004_出力帳票ユーザーID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT184.A004_出力帳票ユーザーIDColumn) = value
                End Set
            End Property

            Public Function IsA004_出力帳票標準IDNull() As Boolean
                Return Me.IsNull(Me.tableT184.A004_出力帳票標準IDColumn)
            End Function

            Public Sub SetA004_出力帳票標準IDNull()
                Me(Me.tableT184.A004_出力帳票標準IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA011_名称Null() As Boolean
                Return Me.IsNull(Me.tableT184.A011_名称Column)
            End Function

            Public Sub SetA011_名称Null()
                Me(Me.tableT184.A011_名称Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA004_出力帳票ユーザーIDNull() As Boolean
                Return Me.IsNull(Me.tableT184.A004_出力帳票ユーザーIDColumn)
            End Function

            Public Sub SetA004_出力帳票ユーザーIDNull()
                Me(Me.tableT184.A004_出力帳票ユーザーIDColumn) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T184RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T184Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T184Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T184Row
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
