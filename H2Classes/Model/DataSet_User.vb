' Typed DataSet DataSet_User: the tables, columns and members the program uses (plain form of a
' Visual Studio typed DataSet). Filled and saved through DataManager_* (System.Data.OleDb).
Namespace H2Classes.Model

    <Global.System.Serializable(), Global.System.ComponentModel.DesignerCategoryAttribute("code")>
    Partial Public Class DataSet_User
        Inherits Global.System.Data.DataSet

        Private tableT210 As T210DataTable
        Private tableT213 As T213DataTable
        Private tableT214 As T214DataTable
        Private tableT216 As T216DataTable
        Private tableT220 As T220DataTable
        Private tableT222 As T222DataTable
        Private tableT230 As T230DataTable
        Private tableT231 As T231DataTable
        Private tableT246 As T246DataTable
        Private tableT251 As T251DataTable
        Private tableT252 As T252DataTable
        Private tableT253 As T253DataTable
        Private tableT254 As T254DataTable
        Private tableT256 As T256DataTable
        Private tableT264 As T264DataTable
        Private tableT266 As T266DataTable
        Private tableT280 As T280DataTable
        Private tableT282 As T282DataTable
        Private tableT284 As T284DataTable
        Private tableT224 As T224DataTable
        Private tableT226 As T226DataTable

        Public Sub New()
            MyBase.New()
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        Public ReadOnly Property T210() As T210DataTable
            Get
                Return Me.tableT210
            End Get
        End Property

        Public ReadOnly Property T213() As T213DataTable
            Get
                Return Me.tableT213
            End Get
        End Property

        Public ReadOnly Property T214() As T214DataTable
            Get
                Return Me.tableT214
            End Get
        End Property

        Public ReadOnly Property T216() As T216DataTable
            Get
                Return Me.tableT216
            End Get
        End Property

        Public ReadOnly Property T220() As T220DataTable
            Get
                Return Me.tableT220
            End Get
        End Property

        Public ReadOnly Property T222() As T222DataTable
            Get
                Return Me.tableT222
            End Get
        End Property

        Public ReadOnly Property T230() As T230DataTable
            Get
                Return Me.tableT230
            End Get
        End Property

        Public ReadOnly Property T231() As T231DataTable
            Get
                Return Me.tableT231
            End Get
        End Property

        Public ReadOnly Property T246() As T246DataTable
            Get
                Return Me.tableT246
            End Get
        End Property

        Public ReadOnly Property T251() As T251DataTable
            Get
                Return Me.tableT251
            End Get
        End Property

        Public ReadOnly Property T252() As T252DataTable
            Get
                Return Me.tableT252
            End Get
        End Property

        Public ReadOnly Property T253() As T253DataTable
            Get
                Return Me.tableT253
            End Get
        End Property

        Public ReadOnly Property T254() As T254DataTable
            Get
                Return Me.tableT254
            End Get
        End Property

        Public ReadOnly Property T256() As T256DataTable
            Get
                Return Me.tableT256
            End Get
        End Property

        Public ReadOnly Property T264() As T264DataTable
            Get
                Return Me.tableT264
            End Get
        End Property

        Public ReadOnly Property T266() As T266DataTable
            Get
                Return Me.tableT266
            End Get
        End Property

        Public ReadOnly Property T280() As T280DataTable
            Get
                Return Me.tableT280
            End Get
        End Property

        Public ReadOnly Property T282() As T282DataTable
            Get
                Return Me.tableT282
            End Get
        End Property

        Public ReadOnly Property T284() As T284DataTable
            Get
                Return Me.tableT284
            End Get
        End Property

        Public ReadOnly Property T224() As T224DataTable
            Get
                Return Me.tableT224
            End Get
        End Property

        Public ReadOnly Property T226() As T226DataTable
            Get
                Return Me.tableT226
            End Get
        End Property

        Public Overrides Function Clone() As Global.System.Data.DataSet
            Dim cln As DataSet_User = CType(MyBase.Clone(), DataSet_User)
            cln.InitVars()
            Return cln
        End Function

        Protected Overrides Sub InitializeDerivedDataSet()
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        Friend Sub InitVars()
            Me.tableT210 = CType(MyBase.Tables("T210"), T210DataTable)
            If Me.tableT210 IsNot Nothing Then Me.tableT210.InitVars()
            Me.tableT213 = CType(MyBase.Tables("T213"), T213DataTable)
            If Me.tableT213 IsNot Nothing Then Me.tableT213.InitVars()
            Me.tableT214 = CType(MyBase.Tables("T214"), T214DataTable)
            If Me.tableT214 IsNot Nothing Then Me.tableT214.InitVars()
            Me.tableT216 = CType(MyBase.Tables("T216"), T216DataTable)
            If Me.tableT216 IsNot Nothing Then Me.tableT216.InitVars()
            Me.tableT220 = CType(MyBase.Tables("T220"), T220DataTable)
            If Me.tableT220 IsNot Nothing Then Me.tableT220.InitVars()
            Me.tableT222 = CType(MyBase.Tables("T222"), T222DataTable)
            If Me.tableT222 IsNot Nothing Then Me.tableT222.InitVars()
            Me.tableT230 = CType(MyBase.Tables("T230"), T230DataTable)
            If Me.tableT230 IsNot Nothing Then Me.tableT230.InitVars()
            Me.tableT231 = CType(MyBase.Tables("T231"), T231DataTable)
            If Me.tableT231 IsNot Nothing Then Me.tableT231.InitVars()
            Me.tableT246 = CType(MyBase.Tables("T246"), T246DataTable)
            If Me.tableT246 IsNot Nothing Then Me.tableT246.InitVars()
            Me.tableT251 = CType(MyBase.Tables("T251"), T251DataTable)
            If Me.tableT251 IsNot Nothing Then Me.tableT251.InitVars()
            Me.tableT252 = CType(MyBase.Tables("T252"), T252DataTable)
            If Me.tableT252 IsNot Nothing Then Me.tableT252.InitVars()
            Me.tableT253 = CType(MyBase.Tables("T253"), T253DataTable)
            If Me.tableT253 IsNot Nothing Then Me.tableT253.InitVars()
            Me.tableT254 = CType(MyBase.Tables("T254"), T254DataTable)
            If Me.tableT254 IsNot Nothing Then Me.tableT254.InitVars()
            Me.tableT256 = CType(MyBase.Tables("T256"), T256DataTable)
            If Me.tableT256 IsNot Nothing Then Me.tableT256.InitVars()
            Me.tableT264 = CType(MyBase.Tables("T264"), T264DataTable)
            If Me.tableT264 IsNot Nothing Then Me.tableT264.InitVars()
            Me.tableT266 = CType(MyBase.Tables("T266"), T266DataTable)
            If Me.tableT266 IsNot Nothing Then Me.tableT266.InitVars()
            Me.tableT280 = CType(MyBase.Tables("T280"), T280DataTable)
            If Me.tableT280 IsNot Nothing Then Me.tableT280.InitVars()
            Me.tableT282 = CType(MyBase.Tables("T282"), T282DataTable)
            If Me.tableT282 IsNot Nothing Then Me.tableT282.InitVars()
            Me.tableT284 = CType(MyBase.Tables("T284"), T284DataTable)
            If Me.tableT284 IsNot Nothing Then Me.tableT284.InitVars()
            Me.tableT224 = CType(MyBase.Tables("T224"), T224DataTable)
            If Me.tableT224 IsNot Nothing Then Me.tableT224.InitVars()
            Me.tableT226 = CType(MyBase.Tables("T226"), T226DataTable)
            If Me.tableT226 IsNot Nothing Then Me.tableT226.InitVars()
        End Sub

        Private Sub InitClass()
            Me.DataSetName = "DataSet_User"
            Me.EnforceConstraints = False
            Me.tableT210 = New T210DataTable()
            MyBase.Tables.Add(Me.tableT210)
            Me.tableT213 = New T213DataTable()
            MyBase.Tables.Add(Me.tableT213)
            Me.tableT214 = New T214DataTable()
            MyBase.Tables.Add(Me.tableT214)
            Me.tableT216 = New T216DataTable()
            MyBase.Tables.Add(Me.tableT216)
            Me.tableT220 = New T220DataTable()
            MyBase.Tables.Add(Me.tableT220)
            Me.tableT222 = New T222DataTable()
            MyBase.Tables.Add(Me.tableT222)
            Me.tableT230 = New T230DataTable()
            MyBase.Tables.Add(Me.tableT230)
            Me.tableT231 = New T231DataTable()
            MyBase.Tables.Add(Me.tableT231)
            Me.tableT246 = New T246DataTable()
            MyBase.Tables.Add(Me.tableT246)
            Me.tableT251 = New T251DataTable()
            MyBase.Tables.Add(Me.tableT251)
            Me.tableT252 = New T252DataTable()
            MyBase.Tables.Add(Me.tableT252)
            Me.tableT253 = New T253DataTable()
            MyBase.Tables.Add(Me.tableT253)
            Me.tableT254 = New T254DataTable()
            MyBase.Tables.Add(Me.tableT254)
            Me.tableT256 = New T256DataTable()
            MyBase.Tables.Add(Me.tableT256)
            Me.tableT264 = New T264DataTable()
            MyBase.Tables.Add(Me.tableT264)
            Me.tableT266 = New T266DataTable()
            MyBase.Tables.Add(Me.tableT266)
            Me.tableT280 = New T280DataTable()
            MyBase.Tables.Add(Me.tableT280)
            Me.tableT282 = New T282DataTable()
            MyBase.Tables.Add(Me.tableT282)
            Me.tableT284 = New T284DataTable()
            MyBase.Tables.Add(Me.tableT284)
            Me.tableT224 = New T224DataTable()
            MyBase.Tables.Add(Me.tableT224)
            Me.tableT226 = New T226DataTable()
            MyBase.Tables.Add(Me.tableT226)
        End Sub

        Public Delegate Sub T210RowChangeEventHandler(ByVal sender As Object, ByVal e As T210RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T210DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T210Row)

            Private columnM900_M_予備1 As Global.System.Data.DataColumn
            Private columnC010_単価 As Global.System.Data.DataColumn
            Private columnA000_基礎単価標準ID As Global.System.Data.DataColumn
            Private columnM020_単位換算式 As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T210"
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

            Public ReadOnly Property C010_単価Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC010_単価
                End Get
            End Property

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

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As T210Row
                Get
                    Return CType(Me.Rows(index), T210Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T210Row) Implements Global.System.Collections.Generic.IEnumerable(Of T210Row).GetEnumerator
                Return Me.Rows.Cast(Of T210Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T210RowChanging As T210RowChangeEventHandler
            Public Event T210RowChanged As T210RowChangeEventHandler
            Public Event T210RowDeleting As T210RowChangeEventHandler
            Public Event T210RowDeleted As T210RowChangeEventHandler

            Public Overloads Sub AddT210Row(ByVal row As T210Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT210Row() As T210Row
                Return CType(Me.NewRow(), T210Row)
            End Function

            Public Sub RemoveT210Row(ByVal row As T210Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T210DataTable = CType(MyBase.Clone(), T210DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T210DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnM900_M_予備1 = MyBase.Columns("M900_M_予備1")
                Me.columnC010_単価 = MyBase.Columns("C010_単価")
                Me.columnA000_基礎単価標準ID = MyBase.Columns("A000_基礎単価標準ID")
                Me.columnM020_単位換算式 = MyBase.Columns("M020_単位換算式")
            End Sub

            Private Sub InitClass()
                Me.columnM900_M_予備1 = New Global.System.Data.DataColumn("M900_M_予備1", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM900_M_予備1)
                Me.columnC010_単価 = New Global.System.Data.DataColumn("C010_単価", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC010_単価)
                Me.columnA000_基礎単価標準ID = New Global.System.Data.DataColumn("A000_基礎単価標準ID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA000_基礎単価標準ID)
                Me.columnM020_単位換算式 = New Global.System.Data.DataColumn("M020_単位換算式", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM020_単位換算式)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T210Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T210Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T210RowChanged(Me, New T210RowChangeEvent(CType(e.Row, T210Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T210RowChanging(Me, New T210RowChangeEvent(CType(e.Row, T210Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T210RowDeleted(Me, New T210RowChangeEvent(CType(e.Row, T210Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T210RowDeleting(Me, New T210RowChangeEvent(CType(e.Row, T210Row), e.Action))
            End Sub

        End Class

        Partial Public Class T210Row
            Inherits Global.System.Data.DataRow

            Private tableT210 As T210DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT210 = CType(Me.Table, T210DataTable)
            End Sub

            Public Property M900_M_予備1() As String
                Get
                    Try
                        Return CType(Me(Me.tableT210.M900_M_予備1Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T210' にある列 'M900_M_予備1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT210.M900_M_予備1Column) = value
                End Set
            End Property

            Public Property C010_単価() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableT210.C010_単価Column), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T210' にある列 'C010_単価' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableT210.C010_単価Column) = value
                End Set
            End Property

            Public Property A000_基礎単価標準ID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT210.A000_基礎単価標準IDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T210' にある列 'A000_基礎単価標準ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT210.A000_基礎単価標準IDColumn) = value
                End Set
            End Property

            Public Property M020_単位換算式() As String
                Get
                    Try
                        Return CType(Me(Me.tableT210.M020_単位換算式Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T210' にある列 'M020_単位換算式' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT210.M020_単位換算式Column) = value
                End Set
            End Property

            Public Function IsM900_M_予備1Null() As Boolean
                Return Me.IsNull(Me.tableT210.M900_M_予備1Column)
            End Function

            Public Sub SetM900_M_予備1Null()
                Me(Me.tableT210.M900_M_予備1Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC010_単価Null() As Boolean
                Return Me.IsNull(Me.tableT210.C010_単価Column)
            End Function

            Public Sub SetC010_単価Null()
                Me(Me.tableT210.C010_単価Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA000_基礎単価標準IDNull() As Boolean
                Return Me.IsNull(Me.tableT210.A000_基礎単価標準IDColumn)
            End Function

            Public Sub SetA000_基礎単価標準IDNull()
                Me(Me.tableT210.A000_基礎単価標準IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM020_単位換算式Null() As Boolean
                Return Me.IsNull(Me.tableT210.M020_単位換算式Column)
            End Function

            Public Sub SetM020_単位換算式Null()
                Me(Me.tableT210.M020_単位換算式Column) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T210RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T210Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T210Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T210Row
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

        Public Delegate Sub T213RowChangeEventHandler(ByVal sender As Object, ByVal e As T213RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T213DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T213Row)


            Public Sub New()
                MyBase.New()
                Me.TableName = "T213"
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

            Default Public ReadOnly Property Item(ByVal index As Integer) As T213Row
                Get
                    Return CType(Me.Rows(index), T213Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T213Row) Implements Global.System.Collections.Generic.IEnumerable(Of T213Row).GetEnumerator
                Return Me.Rows.Cast(Of T213Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T213RowChanging As T213RowChangeEventHandler
            Public Event T213RowChanged As T213RowChangeEventHandler
            Public Event T213RowDeleting As T213RowChangeEventHandler
            Public Event T213RowDeleted As T213RowChangeEventHandler

            Public Overloads Sub AddT213Row(ByVal row As T213Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT213Row() As T213Row
                Return CType(Me.NewRow(), T213Row)
            End Function

            Public Sub RemoveT213Row(ByVal row As T213Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T213DataTable = CType(MyBase.Clone(), T213DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T213DataTable()
            End Function

            Friend Sub InitVars()
            End Sub

            Private Sub InitClass()
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T213Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T213Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T213RowChanged(Me, New T213RowChangeEvent(CType(e.Row, T213Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T213RowChanging(Me, New T213RowChangeEvent(CType(e.Row, T213Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T213RowDeleted(Me, New T213RowChangeEvent(CType(e.Row, T213Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T213RowDeleting(Me, New T213RowChangeEvent(CType(e.Row, T213Row), e.Action))
            End Sub

        End Class

        Partial Public Class T213Row
            Inherits Global.System.Data.DataRow

            Private tableT213 As T213DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT213 = CType(Me.Table, T213DataTable)
            End Sub

        End Class

        Public Class T213RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T213Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T213Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T213Row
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

        Public Delegate Sub T214RowChangeEventHandler(ByVal sender As Object, ByVal e As T214RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T214DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T214Row)

            Private columnA004_基礎単価標準ID As Global.System.Data.DataColumn
            Private columnD000_運用開始年月 As Global.System.Data.DataColumn
            Private columnD001_有効終了年月 As Global.System.Data.DataColumn
            Private columnA011_名称 As Global.System.Data.DataColumn
            Private columnA012_規格 As Global.System.Data.DataColumn
            Private columnA014_単位 As Global.System.Data.DataColumn
            Private columnA000_基礎単価カウントID As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T214"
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

            Default Public ReadOnly Property Item(ByVal index As Integer) As T214Row
                Get
                    Return CType(Me.Rows(index), T214Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T214Row) Implements Global.System.Collections.Generic.IEnumerable(Of T214Row).GetEnumerator
                Return Me.Rows.Cast(Of T214Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T214RowChanging As T214RowChangeEventHandler
            Public Event T214RowChanged As T214RowChangeEventHandler
            Public Event T214RowDeleting As T214RowChangeEventHandler
            Public Event T214RowDeleted As T214RowChangeEventHandler

            Public Overloads Sub AddT214Row(ByVal row As T214Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT214Row() As T214Row
                Return CType(Me.NewRow(), T214Row)
            End Function

            Public Sub RemoveT214Row(ByVal row As T214Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T214DataTable = CType(MyBase.Clone(), T214DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T214DataTable()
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
                Return New T214Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T214Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T214RowChanged(Me, New T214RowChangeEvent(CType(e.Row, T214Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T214RowChanging(Me, New T214RowChangeEvent(CType(e.Row, T214Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T214RowDeleted(Me, New T214RowChangeEvent(CType(e.Row, T214Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T214RowDeleting(Me, New T214RowChangeEvent(CType(e.Row, T214Row), e.Action))
            End Sub

        End Class

        Partial Public Class T214Row
            Inherits Global.System.Data.DataRow

            Private tableT214 As T214DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT214 = CType(Me.Table, T214DataTable)
            End Sub

            Public Property A004_基礎単価標準ID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT214.A004_基礎単価標準IDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T214' にある列 'A004_基礎単価標準ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT214.A004_基礎単価標準IDColumn) = value
                End Set
            End Property

            Public Property D000_運用開始年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT214.D000_運用開始年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T214' にある列 'D000_運用開始年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT214.D000_運用開始年月Column) = value
                End Set
            End Property

            Public Property D001_有効終了年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT214.D001_有効終了年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T214' にある列 'D001_有効終了年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT214.D001_有効終了年月Column) = value
                End Set
            End Property

            Public Property A011_名称() As String
                Get
                    Try
                        Return CType(Me(Me.tableT214.A011_名称Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T214' にある列 'A011_名称' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT214.A011_名称Column) = value
                End Set
            End Property

            Public Property A012_規格() As String
                Get
                    Try
                        Return CType(Me(Me.tableT214.A012_規格Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T214' にある列 'A012_規格' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT214.A012_規格Column) = value
                End Set
            End Property

            Public Property A014_単位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT214.A014_単位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T214' にある列 'A014_単位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT214.A014_単位Column) = value
                End Set
            End Property

            Public Property A000_基礎単価カウントID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT214.A000_基礎単価カウントIDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T214' にある列 'A000_基礎単価カウントID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT214.A000_基礎単価カウントIDColumn) = value
                End Set
            End Property

            Public Function IsA004_基礎単価標準IDNull() As Boolean
                Return Me.IsNull(Me.tableT214.A004_基礎単価標準IDColumn)
            End Function

            Public Sub SetA004_基礎単価標準IDNull()
                Me(Me.tableT214.A004_基礎単価標準IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD000_運用開始年月Null() As Boolean
                Return Me.IsNull(Me.tableT214.D000_運用開始年月Column)
            End Function

            Public Sub SetD000_運用開始年月Null()
                Me(Me.tableT214.D000_運用開始年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD001_有効終了年月Null() As Boolean
                Return Me.IsNull(Me.tableT214.D001_有効終了年月Column)
            End Function

            Public Sub SetD001_有効終了年月Null()
                Me(Me.tableT214.D001_有効終了年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA011_名称Null() As Boolean
                Return Me.IsNull(Me.tableT214.A011_名称Column)
            End Function

            Public Sub SetA011_名称Null()
                Me(Me.tableT214.A011_名称Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA012_規格Null() As Boolean
                Return Me.IsNull(Me.tableT214.A012_規格Column)
            End Function

            Public Sub SetA012_規格Null()
                Me(Me.tableT214.A012_規格Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA014_単位Null() As Boolean
                Return Me.IsNull(Me.tableT214.A014_単位Column)
            End Function

            Public Sub SetA014_単位Null()
                Me(Me.tableT214.A014_単位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA000_基礎単価カウントIDNull() As Boolean
                Return Me.IsNull(Me.tableT214.A000_基礎単価カウントIDColumn)
            End Function

            Public Sub SetA000_基礎単価カウントIDNull()
                Me(Me.tableT214.A000_基礎単価カウントIDColumn) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T214RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T214Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T214Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T214Row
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

        Public Delegate Sub T216RowChangeEventHandler(ByVal sender As Object, ByVal e As T216RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T216DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T216Row)

            Private columnA008_Type As Global.System.Data.DataColumn
            Private columnL002_親No As Global.System.Data.DataColumn
            Private columnL003_行 As Global.System.Data.DataColumn
            Private columnL004_0階層1明細 As Global.System.Data.DataColumn
            Private columnM010_階層名_機械運転明細50Byte以内 As Global.System.Data.DataColumn
            Private columnB000_制御 As Global.System.Data.DataColumn
            Private columnA006_区分 As Global.System.Data.DataColumn
            Private columnA007_標準ユーザー As Global.System.Data.DataColumn
            Private columnD000_運用開始年月 As Global.System.Data.DataColumn
            Private columnD001_有効終了年月 As Global.System.Data.DataColumn
            Private columnA010_基礎単価ID As Global.System.Data.DataColumn
            Private columnM900_M_予備1 As Global.System.Data.DataColumn
            Private columnL001_カウントNo As Global.System.Data.DataColumn
            Private columnL000_設計書No As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T216"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property A008_TypeColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA008_Type
                End Get
            End Property

            Public ReadOnly Property L002_親NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL002_親No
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

            Public ReadOnly Property M010_階層名_機械運転明細50Byte以内Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM010_階層名_機械運転明細50Byte以内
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

            Public ReadOnly Property A010_基礎単価IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA010_基礎単価ID
                End Get
            End Property

            Public ReadOnly Property M900_M_予備1Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM900_M_予備1
                End Get
            End Property

            Public ReadOnly Property L001_カウントNoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL001_カウントNo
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

            Default Public ReadOnly Property Item(ByVal index As Integer) As T216Row
                Get
                    Return CType(Me.Rows(index), T216Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T216Row) Implements Global.System.Collections.Generic.IEnumerable(Of T216Row).GetEnumerator
                Return Me.Rows.Cast(Of T216Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T216RowChanging As T216RowChangeEventHandler
            Public Event T216RowChanged As T216RowChangeEventHandler
            Public Event T216RowDeleting As T216RowChangeEventHandler
            Public Event T216RowDeleted As T216RowChangeEventHandler

            Public Overloads Sub AddT216Row(ByVal row As T216Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT216Row() As T216Row
                Return CType(Me.NewRow(), T216Row)
            End Function

            Public Sub RemoveT216Row(ByVal row As T216Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T216DataTable = CType(MyBase.Clone(), T216DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T216DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnA008_Type = MyBase.Columns("A008_Type")
                Me.columnL002_親No = MyBase.Columns("L002_親No")
                Me.columnL003_行 = MyBase.Columns("L003_行")
                Me.columnL004_0階層1明細 = MyBase.Columns("L004_0階層1明細")
                Me.columnM010_階層名_機械運転明細50Byte以内 = MyBase.Columns("M010_階層名_機械運転明細50Byte以内")
                Me.columnB000_制御 = MyBase.Columns("B000_制御")
                Me.columnA006_区分 = MyBase.Columns("A006_区分")
                Me.columnA007_標準ユーザー = MyBase.Columns("A007_標準ユーザー")
                Me.columnD000_運用開始年月 = MyBase.Columns("D000_運用開始年月")
                Me.columnD001_有効終了年月 = MyBase.Columns("D001_有効終了年月")
                Me.columnA010_基礎単価ID = MyBase.Columns("A010_基礎単価ID")
                Me.columnM900_M_予備1 = MyBase.Columns("M900_M_予備1")
                Me.columnL001_カウントNo = MyBase.Columns("L001_カウントNo")
                Me.columnL000_設計書No = MyBase.Columns("L000_設計書No")
            End Sub

            Private Sub InitClass()
                Me.columnA008_Type = New Global.System.Data.DataColumn("A008_Type", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA008_Type)
                Me.columnL002_親No = New Global.System.Data.DataColumn("L002_親No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL002_親No)
                Me.columnL003_行 = New Global.System.Data.DataColumn("L003_行", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL003_行)
                Me.columnL004_0階層1明細 = New Global.System.Data.DataColumn("L004_0階層1明細", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL004_0階層1明細)
                Me.columnM010_階層名_機械運転明細50Byte以内 = New Global.System.Data.DataColumn("M010_階層名_機械運転明細50Byte以内", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM010_階層名_機械運転明細50Byte以内)
                Me.columnB000_制御 = New Global.System.Data.DataColumn("B000_制御", GetType(Global.System.Byte), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnB000_制御)
                Me.columnA006_区分 = New Global.System.Data.DataColumn("A006_区分", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA006_区分)
                Me.columnA007_標準ユーザー = New Global.System.Data.DataColumn("A007_標準ユーザー", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA007_標準ユーザー)
                Me.columnD000_運用開始年月 = New Global.System.Data.DataColumn("D000_運用開始年月", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD000_運用開始年月)
                Me.columnD001_有効終了年月 = New Global.System.Data.DataColumn("D001_有効終了年月", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD001_有効終了年月)
                Me.columnA010_基礎単価ID = New Global.System.Data.DataColumn("A010_基礎単価ID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA010_基礎単価ID)
                Me.columnM900_M_予備1 = New Global.System.Data.DataColumn("M900_M_予備1", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM900_M_予備1)
                Me.columnL001_カウントNo = New Global.System.Data.DataColumn("L001_カウントNo", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL001_カウントNo)
                Me.columnL000_設計書No = New Global.System.Data.DataColumn("L000_設計書No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL000_設計書No)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T216Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T216Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T216RowChanged(Me, New T216RowChangeEvent(CType(e.Row, T216Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T216RowChanging(Me, New T216RowChangeEvent(CType(e.Row, T216Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T216RowDeleted(Me, New T216RowChangeEvent(CType(e.Row, T216Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T216RowDeleting(Me, New T216RowChangeEvent(CType(e.Row, T216Row), e.Action))
            End Sub

        End Class

        Partial Public Class T216Row
            Inherits Global.System.Data.DataRow

            Private tableT216 As T216DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT216 = CType(Me.Table, T216DataTable)
            End Sub

            Public Property A008_Type() As String
                Get
                    Try
                        Return CType(Me(Me.tableT216.A008_TypeColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T216' にある列 'A008_Type' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT216.A008_TypeColumn) = value
                End Set
            End Property

            Public Property L002_親No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT216.L002_親NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T216' にある列 'L002_親No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT216.L002_親NoColumn) = value
                End Set
            End Property

            Public Property L003_行() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT216.L003_行Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T216' にある列 'L003_行' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT216.L003_行Column) = value
                End Set
            End Property

            Public Property L004_0階層1明細() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT216.L004_0階層1明細Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T216' にある列 'L004_0階層1明細' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT216.L004_0階層1明細Column) = value
                End Set
            End Property

            Public Property M010_階層名_機械運転明細50Byte以内() As String
                Get
                    Try
                        Return CType(Me(Me.tableT216.M010_階層名_機械運転明細50Byte以内Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T216' にある列 'M010_階層名_機械運転明細50Byte以内' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT216.M010_階層名_機械運転明細50Byte以内Column) = value
                End Set
            End Property

            Public Property B000_制御() As Byte
                Get
                    Try
                        Return CType(Me(Me.tableT216.B000_制御Column), Byte)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T216' にある列 'B000_制御' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Byte)
                    Me(Me.tableT216.B000_制御Column) = value
                End Set
            End Property

            Public Property A006_区分() As String
                Get
                    Try
                        Return CType(Me(Me.tableT216.A006_区分Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T216' にある列 'A006_区分' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT216.A006_区分Column) = value
                End Set
            End Property

            Public Property A007_標準ユーザー() As String
                Get
                    Try
                        Return CType(Me(Me.tableT216.A007_標準ユーザーColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T216' にある列 'A007_標準ユーザー' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT216.A007_標準ユーザーColumn) = value
                End Set
            End Property

            Public Property D000_運用開始年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT216.D000_運用開始年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T216' にある列 'D000_運用開始年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT216.D000_運用開始年月Column) = value
                End Set
            End Property

            Public Property D001_有効終了年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT216.D001_有効終了年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T216' にある列 'D001_有効終了年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT216.D001_有効終了年月Column) = value
                End Set
            End Property

            Public Property A010_基礎単価ID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT216.A010_基礎単価IDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T216' にある列 'A010_基礎単価ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT216.A010_基礎単価IDColumn) = value
                End Set
            End Property

            Public Property M900_M_予備1() As String
                Get
                    Try
                        Return CType(Me(Me.tableT216.M900_M_予備1Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T216' にある列 'M900_M_予備1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT216.M900_M_予備1Column) = value
                End Set
            End Property

            Public Property L001_カウントNo() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT216.L001_カウントNoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T216' にある列 'L001_カウントNo' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT216.L001_カウントNoColumn) = value
                End Set
            End Property

            Public Property L000_設計書No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT216.L000_設計書NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T216' にある列 'L000_設計書No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT216.L000_設計書NoColumn) = value
                End Set
            End Property

            Public Function IsA008_TypeNull() As Boolean
                Return Me.IsNull(Me.tableT216.A008_TypeColumn)
            End Function

            Public Sub SetA008_TypeNull()
                Me(Me.tableT216.A008_TypeColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL002_親NoNull() As Boolean
                Return Me.IsNull(Me.tableT216.L002_親NoColumn)
            End Function

            Public Sub SetL002_親NoNull()
                Me(Me.tableT216.L002_親NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL003_行Null() As Boolean
                Return Me.IsNull(Me.tableT216.L003_行Column)
            End Function

            Public Sub SetL003_行Null()
                Me(Me.tableT216.L003_行Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL004_0階層1明細Null() As Boolean
                Return Me.IsNull(Me.tableT216.L004_0階層1明細Column)
            End Function

            Public Sub SetL004_0階層1明細Null()
                Me(Me.tableT216.L004_0階層1明細Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM010_階層名_機械運転明細50Byte以内Null() As Boolean
                Return Me.IsNull(Me.tableT216.M010_階層名_機械運転明細50Byte以内Column)
            End Function

            Public Sub SetM010_階層名_機械運転明細50Byte以内Null()
                Me(Me.tableT216.M010_階層名_機械運転明細50Byte以内Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsB000_制御Null() As Boolean
                Return Me.IsNull(Me.tableT216.B000_制御Column)
            End Function

            Public Sub SetB000_制御Null()
                Me(Me.tableT216.B000_制御Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA006_区分Null() As Boolean
                Return Me.IsNull(Me.tableT216.A006_区分Column)
            End Function

            Public Sub SetA006_区分Null()
                Me(Me.tableT216.A006_区分Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA007_標準ユーザーNull() As Boolean
                Return Me.IsNull(Me.tableT216.A007_標準ユーザーColumn)
            End Function

            Public Sub SetA007_標準ユーザーNull()
                Me(Me.tableT216.A007_標準ユーザーColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD000_運用開始年月Null() As Boolean
                Return Me.IsNull(Me.tableT216.D000_運用開始年月Column)
            End Function

            Public Sub SetD000_運用開始年月Null()
                Me(Me.tableT216.D000_運用開始年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD001_有効終了年月Null() As Boolean
                Return Me.IsNull(Me.tableT216.D001_有効終了年月Column)
            End Function

            Public Sub SetD001_有効終了年月Null()
                Me(Me.tableT216.D001_有効終了年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA010_基礎単価IDNull() As Boolean
                Return Me.IsNull(Me.tableT216.A010_基礎単価IDColumn)
            End Function

            Public Sub SetA010_基礎単価IDNull()
                Me(Me.tableT216.A010_基礎単価IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM900_M_予備1Null() As Boolean
                Return Me.IsNull(Me.tableT216.M900_M_予備1Column)
            End Function

            Public Sub SetM900_M_予備1Null()
                Me(Me.tableT216.M900_M_予備1Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL001_カウントNoNull() As Boolean
                Return Me.IsNull(Me.tableT216.L001_カウントNoColumn)
            End Function

            Public Sub SetL001_カウントNoNull()
                Me(Me.tableT216.L001_カウントNoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL000_設計書NoNull() As Boolean
                Return Me.IsNull(Me.tableT216.L000_設計書NoColumn)
            End Function

            Public Sub SetL000_設計書NoNull()
                Me(Me.tableT216.L000_設計書NoColumn) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T216RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T216Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T216Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T216Row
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

        Public Delegate Sub T220RowChangeEventHandler(ByVal sender As Object, ByVal e As T220RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T220DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T220Row)

            Private columnC014_運転1時間当たり換算値損料_13欄 As Global.System.Data.DataColumn
            Private columnM900_M_予備1 As Global.System.Data.DataColumn
            Private columnC015_供用1日_当たり換算値損料_15欄 As Global.System.Data.DataColumn
            Private columnM020_単位換算式 As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T220"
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

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As T220Row
                Get
                    Return CType(Me.Rows(index), T220Row)
                End Get
            End Property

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

            Public Overloads Sub AddT220Row(ByVal row As T220Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT220Row() As T220Row
                Return CType(Me.NewRow(), T220Row)
            End Function

            Public Sub RemoveT220Row(ByVal row As T220Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T220DataTable = CType(MyBase.Clone(), T220DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T220DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnC014_運転1時間当たり換算値損料_13欄 = MyBase.Columns("C014_運転1時間当たり換算値損料_13欄")
                Me.columnM900_M_予備1 = MyBase.Columns("M900_M_予備1")
                Me.columnC015_供用1日_当たり換算値損料_15欄 = MyBase.Columns("C015_供用1日_当たり換算値損料_15欄")
                Me.columnM020_単位換算式 = MyBase.Columns("M020_単位換算式")
            End Sub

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

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T220Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T220Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T220RowChanged(Me, New T220RowChangeEvent(CType(e.Row, T220Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T220RowChanging(Me, New T220RowChangeEvent(CType(e.Row, T220Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T220RowDeleted(Me, New T220RowChangeEvent(CType(e.Row, T220Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T220RowDeleting(Me, New T220RowChangeEvent(CType(e.Row, T220Row), e.Action))
            End Sub

        End Class

        Partial Public Class T220Row
            Inherits Global.System.Data.DataRow

            Private tableT220 As T220DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT220 = CType(Me.Table, T220DataTable)
            End Sub

            Public Property C014_運転1時間当たり換算値損料_13欄() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableT220.C014_運転1時間当たり換算値損料_13欄Column), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T220' にある列 'C014_運転1時間当たり換算値損料_13欄' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableT220.C014_運転1時間当たり換算値損料_13欄Column) = value
                End Set
            End Property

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

            Public Function IsC014_運転1時間当たり換算値損料_13欄Null() As Boolean
                Return Me.IsNull(Me.tableT220.C014_運転1時間当たり換算値損料_13欄Column)
            End Function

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

        Public Delegate Sub T222RowChangeEventHandler(ByVal sender As Object, ByVal e As T222RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T222DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T222Row)

            Private columnL010_表示順 As Global.System.Data.DataColumn
            Private columnA000_港湾名 As Global.System.Data.DataColumn
            Private columnA010_管轄名 As Global.System.Data.DataColumn
            Private columnL001_係数ランク As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T222"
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

            Default Public ReadOnly Property Item(ByVal index As Integer) As T222Row
                Get
                    Return CType(Me.Rows(index), T222Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T222Row) Implements Global.System.Collections.Generic.IEnumerable(Of T222Row).GetEnumerator
                Return Me.Rows.Cast(Of T222Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T222RowChanging As T222RowChangeEventHandler
            Public Event T222RowChanged As T222RowChangeEventHandler
            Public Event T222RowDeleting As T222RowChangeEventHandler
            Public Event T222RowDeleted As T222RowChangeEventHandler

            Public Overloads Sub AddT222Row(ByVal row As T222Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT222Row() As T222Row
                Return CType(Me.NewRow(), T222Row)
            End Function

            Public Sub RemoveT222Row(ByVal row As T222Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T222DataTable = CType(MyBase.Clone(), T222DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T222DataTable()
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
                Return New T222Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T222Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T222RowChanged(Me, New T222RowChangeEvent(CType(e.Row, T222Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T222RowChanging(Me, New T222RowChangeEvent(CType(e.Row, T222Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T222RowDeleted(Me, New T222RowChangeEvent(CType(e.Row, T222Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T222RowDeleting(Me, New T222RowChangeEvent(CType(e.Row, T222Row), e.Action))
            End Sub

        End Class

        Partial Public Class T222Row
            Inherits Global.System.Data.DataRow

            Private tableT222 As T222DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT222 = CType(Me.Table, T222DataTable)
            End Sub

            Public Property L010_表示順() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT222.L010_表示順Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T222' にある列 'L010_表示順' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT222.L010_表示順Column) = value
                End Set
            End Property

            Public Property A000_港湾名() As String
                Get
                    Try
                        Return CType(Me(Me.tableT222.A000_港湾名Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T222' にある列 'A000_港湾名' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT222.A000_港湾名Column) = value
                End Set
            End Property

            Public Property A010_管轄名() As String
                Get
                    Try
                        Return CType(Me(Me.tableT222.A010_管轄名Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T222' にある列 'A010_管轄名' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT222.A010_管轄名Column) = value
                End Set
            End Property

            Public Property L001_係数ランク() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT222.L001_係数ランクColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T222' にある列 'L001_係数ランク' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT222.L001_係数ランクColumn) = value
                End Set
            End Property

            Public Function IsL010_表示順Null() As Boolean
                Return Me.IsNull(Me.tableT222.L010_表示順Column)
            End Function

            Public Sub SetL010_表示順Null()
                Me(Me.tableT222.L010_表示順Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA000_港湾名Null() As Boolean
                Return Me.IsNull(Me.tableT222.A000_港湾名Column)
            End Function

            Public Sub SetA000_港湾名Null()
                Me(Me.tableT222.A000_港湾名Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA010_管轄名Null() As Boolean
                Return Me.IsNull(Me.tableT222.A010_管轄名Column)
            End Function

            Public Sub SetA010_管轄名Null()
                Me(Me.tableT222.A010_管轄名Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL001_係数ランクNull() As Boolean
                Return Me.IsNull(Me.tableT222.L001_係数ランクColumn)
            End Function

            Public Sub SetL001_係数ランクNull()
                Me(Me.tableT222.L001_係数ランクColumn) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T222RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T222Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T222Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T222Row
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

        Public Delegate Sub T230RowChangeEventHandler(ByVal sender As Object, ByVal e As T230RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T230DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T230Row)

            Private column行No As Global.System.Data.DataColumn
            Private columnA008_初期値名称 As Global.System.Data.DataColumn
            Private columnM900_M_予備2 As Global.System.Data.DataColumn
            Private columnM015_M_予備1 As Global.System.Data.DataColumn
            Private columnL000_設計書No As Global.System.Data.DataColumn
            Private columnD016_更新日 As Global.System.Data.DataColumn
            Private columnA020_事業名 As Global.System.Data.DataColumn
            Private columnL001_初期値設定_元設計書No As Global.System.Data.DataColumn
            Private columnL000_ID As Global.System.Data.DataColumn
            Private columnL001_ID As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T230"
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

            Public ReadOnly Property D016_更新日Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD016_更新日
                End Get
            End Property

            Public ReadOnly Property A020_事業名Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA020_事業名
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

            Default Public ReadOnly Property Item(ByVal index As Integer) As T230Row
                Get
                    Return CType(Me.Rows(index), T230Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T230Row) Implements Global.System.Collections.Generic.IEnumerable(Of T230Row).GetEnumerator
                Return Me.Rows.Cast(Of T230Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T230RowChanging As T230RowChangeEventHandler
            Public Event T230RowChanged As T230RowChangeEventHandler
            Public Event T230RowDeleting As T230RowChangeEventHandler
            Public Event T230RowDeleted As T230RowChangeEventHandler

            Public Overloads Sub AddT230Row(ByVal row As T230Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT230Row() As T230Row
                Return CType(Me.NewRow(), T230Row)
            End Function

            Public Sub RemoveT230Row(ByVal row As T230Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T230DataTable = CType(MyBase.Clone(), T230DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T230DataTable()
            End Function

            Friend Sub InitVars()
                Me.column行No = MyBase.Columns("行No")
                Me.columnA008_初期値名称 = MyBase.Columns("A008_初期値名称")
                Me.columnM900_M_予備2 = MyBase.Columns("M900_M_予備2")
                Me.columnM015_M_予備1 = MyBase.Columns("M015_M_予備1")
                Me.columnL000_設計書No = MyBase.Columns("L000_設計書No")
                Me.columnD016_更新日 = MyBase.Columns("D016_更新日")
                Me.columnA020_事業名 = MyBase.Columns("A020_事業名")
                Me.columnL001_初期値設定_元設計書No = MyBase.Columns("L001_初期値設定_元設計書No")
                Me.columnL000_ID = MyBase.Columns("L000_ID")
                Me.columnL001_ID = MyBase.Columns("L001_ID")
            End Sub

            Private Sub InitClass()
                Me.column行No = New Global.System.Data.DataColumn("行No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.column行No)
                Me.columnA008_初期値名称 = New Global.System.Data.DataColumn("A008_初期値名称", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA008_初期値名称)
                Me.columnM900_M_予備2 = New Global.System.Data.DataColumn("M900_M_予備2", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM900_M_予備2)
                Me.columnM015_M_予備1 = New Global.System.Data.DataColumn("M015_M_予備1", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM015_M_予備1)
                Me.columnL000_設計書No = New Global.System.Data.DataColumn("L000_設計書No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL000_設計書No)
                Me.columnD016_更新日 = New Global.System.Data.DataColumn("D016_更新日", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD016_更新日)
                Me.columnA020_事業名 = New Global.System.Data.DataColumn("A020_事業名", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA020_事業名)
                Me.columnL001_初期値設定_元設計書No = New Global.System.Data.DataColumn("L001_初期値設定_元設計書No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL001_初期値設定_元設計書No)
                Me.columnL000_ID = New Global.System.Data.DataColumn("L000_ID", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL000_ID)
                Me.columnL001_ID = New Global.System.Data.DataColumn("L001_ID", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL001_ID)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T230Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T230Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T230RowChanged(Me, New T230RowChangeEvent(CType(e.Row, T230Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T230RowChanging(Me, New T230RowChangeEvent(CType(e.Row, T230Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T230RowDeleted(Me, New T230RowChangeEvent(CType(e.Row, T230Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T230RowDeleting(Me, New T230RowChangeEvent(CType(e.Row, T230Row), e.Action))
            End Sub

        End Class

        Partial Public Class T230Row
            Inherits Global.System.Data.DataRow

            Private tableT230 As T230DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT230 = CType(Me.Table, T230DataTable)
            End Sub

            Public Property 行No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT230.行NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T230' にある列 '行No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT230.行NoColumn) = value
                End Set
            End Property

            Public Property A008_初期値名称() As String
                Get
                    Try
                        Return CType(Me(Me.tableT230.A008_初期値名称Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T230' にある列 'A008_初期値名称' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT230.A008_初期値名称Column) = value
                End Set
            End Property

            Public Property M900_M_予備2() As String
                Get
                    Try
                        Return CType(Me(Me.tableT230.M900_M_予備2Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T230' にある列 'M900_M_予備2' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT230.M900_M_予備2Column) = value
                End Set
            End Property

            Public Property M015_M_予備1() As String
                Get
                    Try
                        Return CType(Me(Me.tableT230.M015_M_予備1Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T230' にある列 'M015_M_予備1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT230.M015_M_予備1Column) = value
                End Set
            End Property

            Public Property L000_設計書No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT230.L000_設計書NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T230' にある列 'L000_設計書No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT230.L000_設計書NoColumn) = value
                End Set
            End Property

            Public Property D016_更新日() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT230.D016_更新日Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T230' にある列 'D016_更新日' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT230.D016_更新日Column) = value
                End Set
            End Property

            Public Property A020_事業名() As String
                Get
                    Try
                        Return CType(Me(Me.tableT230.A020_事業名Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T230' にある列 'A020_事業名' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT230.A020_事業名Column) = value
                End Set
            End Property

            Public Property L001_初期値設定_元設計書No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT230.L001_初期値設定_元設計書NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T230' にある列 'L001_初期値設定_元設計書No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT230.L001_初期値設定_元設計書NoColumn) = value
                End Set
            End Property

            Public Property L000_ID() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT230.L000_IDColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T230' にある列 'L000_ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT230.L000_IDColumn) = value
                End Set
            End Property

            Public Property L001_ID() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT230.L001_IDColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T230' にある列 'L001_ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT230.L001_IDColumn) = value
                End Set
            End Property

            Public Function Is行NoNull() As Boolean
                Return Me.IsNull(Me.tableT230.行NoColumn)
            End Function

            Public Sub Set行NoNull()
                Me(Me.tableT230.行NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA008_初期値名称Null() As Boolean
                Return Me.IsNull(Me.tableT230.A008_初期値名称Column)
            End Function

            Public Sub SetA008_初期値名称Null()
                Me(Me.tableT230.A008_初期値名称Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM900_M_予備2Null() As Boolean
                Return Me.IsNull(Me.tableT230.M900_M_予備2Column)
            End Function

            Public Sub SetM900_M_予備2Null()
                Me(Me.tableT230.M900_M_予備2Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM015_M_予備1Null() As Boolean
                Return Me.IsNull(Me.tableT230.M015_M_予備1Column)
            End Function

            Public Sub SetM015_M_予備1Null()
                Me(Me.tableT230.M015_M_予備1Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL000_設計書NoNull() As Boolean
                Return Me.IsNull(Me.tableT230.L000_設計書NoColumn)
            End Function

            Public Sub SetL000_設計書NoNull()
                Me(Me.tableT230.L000_設計書NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD016_更新日Null() As Boolean
                Return Me.IsNull(Me.tableT230.D016_更新日Column)
            End Function

            Public Sub SetD016_更新日Null()
                Me(Me.tableT230.D016_更新日Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA020_事業名Null() As Boolean
                Return Me.IsNull(Me.tableT230.A020_事業名Column)
            End Function

            Public Sub SetA020_事業名Null()
                Me(Me.tableT230.A020_事業名Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL001_初期値設定_元設計書NoNull() As Boolean
                Return Me.IsNull(Me.tableT230.L001_初期値設定_元設計書NoColumn)
            End Function

            Public Sub SetL001_初期値設定_元設計書NoNull()
                Me(Me.tableT230.L001_初期値設定_元設計書NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL000_IDNull() As Boolean
                Return Me.IsNull(Me.tableT230.L000_IDColumn)
            End Function

            Public Sub SetL000_IDNull()
                Me(Me.tableT230.L000_IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL001_IDNull() As Boolean
                Return Me.IsNull(Me.tableT230.L001_IDColumn)
            End Function

            Public Sub SetL001_IDNull()
                Me(Me.tableT230.L001_IDColumn) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T230RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T230Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T230Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T230Row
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

        Public Delegate Sub T231RowChangeEventHandler(ByVal sender As Object, ByVal e As T231RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T231DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T231Row)

            Private columnL001_積算No As Global.System.Data.DataColumn
            Private columnA001_経費区分ID As Global.System.Data.DataColumn
            Private columnA006_経費区分区分 As Global.System.Data.DataColumn
            Private columnA007_経費区分標準ユーザー As Global.System.Data.DataColumn
            Private columnA035_A_予備2 As Global.System.Data.DataColumn
            Private columnA037_A_予備4 As Global.System.Data.DataColumn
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
            Private columnM900_M_予備9 As Global.System.Data.DataColumn
            Private columnA008_経費区分Type As Global.System.Data.DataColumn
            Private columnA042_A_予備9 As Global.System.Data.DataColumn
            Private columnA043_A_予備10 As Global.System.Data.DataColumn
            Private columnD000_対象年月日 As Global.System.Data.DataColumn
            Private columnL000_設計書No As Global.System.Data.DataColumn
            Private columnA029_A_予備1 As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T231"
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

            Public ReadOnly Property D000_対象年月日Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD000_対象年月日
                End Get
            End Property

            Public ReadOnly Property L000_設計書NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL000_設計書No
                End Get
            End Property

            Public ReadOnly Property A029_A_予備1Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA029_A_予備1
                End Get
            End Property

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As T231Row
                Get
                    Return CType(Me.Rows(index), T231Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T231Row) Implements Global.System.Collections.Generic.IEnumerable(Of T231Row).GetEnumerator
                Return Me.Rows.Cast(Of T231Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T231RowChanging As T231RowChangeEventHandler
            Public Event T231RowChanged As T231RowChangeEventHandler
            Public Event T231RowDeleting As T231RowChangeEventHandler
            Public Event T231RowDeleted As T231RowChangeEventHandler

            Public Overloads Sub AddT231Row(ByVal row As T231Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT231Row() As T231Row
                Return CType(Me.NewRow(), T231Row)
            End Function

            Public Sub RemoveT231Row(ByVal row As T231Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T231DataTable = CType(MyBase.Clone(), T231DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T231DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnL001_積算No = MyBase.Columns("L001_積算No")
                Me.columnA001_経費区分ID = MyBase.Columns("A001_経費区分ID")
                Me.columnA006_経費区分区分 = MyBase.Columns("A006_経費区分区分")
                Me.columnA007_経費区分標準ユーザー = MyBase.Columns("A007_経費区分標準ユーザー")
                Me.columnA035_A_予備2 = MyBase.Columns("A035_A_予備2")
                Me.columnA037_A_予備4 = MyBase.Columns("A037_A_予備4")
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
                Me.columnM900_M_予備9 = MyBase.Columns("M900_M_予備9")
                Me.columnA008_経費区分Type = MyBase.Columns("A008_経費区分Type")
                Me.columnA042_A_予備9 = MyBase.Columns("A042_A_予備9")
                Me.columnA043_A_予備10 = MyBase.Columns("A043_A_予備10")
                Me.columnD000_対象年月日 = MyBase.Columns("D000_対象年月日")
                Me.columnL000_設計書No = MyBase.Columns("L000_設計書No")
                Me.columnA029_A_予備1 = MyBase.Columns("A029_A_予備1")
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
                Me.columnM900_M_予備9 = New Global.System.Data.DataColumn("M900_M_予備9", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM900_M_予備9)
                Me.columnA008_経費区分Type = New Global.System.Data.DataColumn("A008_経費区分Type", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA008_経費区分Type)
                Me.columnA042_A_予備9 = New Global.System.Data.DataColumn("A042_A_予備9", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA042_A_予備9)
                Me.columnA043_A_予備10 = New Global.System.Data.DataColumn("A043_A_予備10", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA043_A_予備10)
                Me.columnD000_対象年月日 = New Global.System.Data.DataColumn("D000_対象年月日", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD000_対象年月日)
                Me.columnL000_設計書No = New Global.System.Data.DataColumn("L000_設計書No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL000_設計書No)
                Me.columnA029_A_予備1 = New Global.System.Data.DataColumn("A029_A_予備1", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA029_A_予備1)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T231Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T231Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T231RowChanged(Me, New T231RowChangeEvent(CType(e.Row, T231Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T231RowChanging(Me, New T231RowChangeEvent(CType(e.Row, T231Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T231RowDeleted(Me, New T231RowChangeEvent(CType(e.Row, T231Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T231RowDeleting(Me, New T231RowChangeEvent(CType(e.Row, T231Row), e.Action))
            End Sub

        End Class

        Partial Public Class T231Row
            Inherits Global.System.Data.DataRow

            Private tableT231 As T231DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT231 = CType(Me.Table, T231DataTable)
            End Sub

            Public Property L001_積算No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT231.L001_積算NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'L001_積算No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT231.L001_積算NoColumn) = value
                End Set
            End Property

            Public Property A001_経費区分ID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.A001_経費区分IDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'A001_経費区分ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.A001_経費区分IDColumn) = value
                End Set
            End Property

            Public Property A006_経費区分区分() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.A006_経費区分区分Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'A006_経費区分区分' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.A006_経費区分区分Column) = value
                End Set
            End Property

            Public Property A007_経費区分標準ユーザー() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.A007_経費区分標準ユーザーColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'A007_経費区分標準ユーザー' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.A007_経費区分標準ユーザーColumn) = value
                End Set
            End Property

            Public Property A035_A_予備2() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.A035_A_予備2Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'A035_A_予備2' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.A035_A_予備2Column) = value
                End Set
            End Property

            Public Property A037_A_予備4() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.A037_A_予備4Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'A037_A_予備4' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.A037_A_予備4Column) = value
                End Set
            End Property

            Public Property M100_基礎単価01位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M100_基礎単価01位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M100_基礎単価01位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M100_基礎単価01位Column) = value
                End Set
            End Property

            Public Property M101_基礎単価02位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M101_基礎単価02位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M101_基礎単価02位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M101_基礎単価02位Column) = value
                End Set
            End Property

            Public Property M102_基礎単価03位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M102_基礎単価03位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M102_基礎単価03位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M102_基礎単価03位Column) = value
                End Set
            End Property

            Public Property M103_基礎単価04位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M103_基礎単価04位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M103_基礎単価04位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M103_基礎単価04位Column) = value
                End Set
            End Property

            Public Property M104_基礎単価05位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M104_基礎単価05位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M104_基礎単価05位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M104_基礎単価05位Column) = value
                End Set
            End Property

            Public Property M105_基礎単価06位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M105_基礎単価06位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M105_基礎単価06位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M105_基礎単価06位Column) = value
                End Set
            End Property

            Public Property M106_基礎単価07位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M106_基礎単価07位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M106_基礎単価07位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M106_基礎単価07位Column) = value
                End Set
            End Property

            Public Property M107_基礎単価08位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M107_基礎単価08位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M107_基礎単価08位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M107_基礎単価08位Column) = value
                End Set
            End Property

            Public Property M108_基礎単価09位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M108_基礎単価09位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M108_基礎単価09位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M108_基礎単価09位Column) = value
                End Set
            End Property

            Public Property M109_基礎単価10位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M109_基礎単価10位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M109_基礎単価10位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M109_基礎単価10位Column) = value
                End Set
            End Property

            Public Property M110_基礎単価11位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M110_基礎単価11位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M110_基礎単価11位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M110_基礎単価11位Column) = value
                End Set
            End Property

            Public Property M111_基礎単価12位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M111_基礎単価12位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M111_基礎単価12位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M111_基礎単価12位Column) = value
                End Set
            End Property

            Public Property M112_基礎単価13位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M112_基礎単価13位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M112_基礎単価13位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M112_基礎単価13位Column) = value
                End Set
            End Property

            Public Property M113_基礎単価14位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M113_基礎単価14位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M113_基礎単価14位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M113_基礎単価14位Column) = value
                End Set
            End Property

            Public Property M114_基礎単価15位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M114_基礎単価15位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M114_基礎単価15位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M114_基礎単価15位Column) = value
                End Set
            End Property

            Public Property M115_基礎単価16位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M115_基礎単価16位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M115_基礎単価16位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M115_基礎単価16位Column) = value
                End Set
            End Property

            Public Property M116_基礎単価17位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M116_基礎単価17位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M116_基礎単価17位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M116_基礎単価17位Column) = value
                End Set
            End Property

            Public Property M117_基礎単価18位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M117_基礎単価18位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M117_基礎単価18位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M117_基礎単価18位Column) = value
                End Set
            End Property

            Public Property M118_基礎単価19位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M118_基礎単価19位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M118_基礎単価19位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M118_基礎単価19位Column) = value
                End Set
            End Property

            Public Property M119_基礎単価20位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M119_基礎単価20位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M119_基礎単価20位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M119_基礎単価20位Column) = value
                End Set
            End Property

            Public Property M150_損料単価01位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M150_損料単価01位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M150_損料単価01位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M150_損料単価01位Column) = value
                End Set
            End Property

            Public Property M151_損料単価02位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M151_損料単価02位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M151_損料単価02位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M151_損料単価02位Column) = value
                End Set
            End Property

            Public Property M152_損料単価03位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M152_損料単価03位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M152_損料単価03位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M152_損料単価03位Column) = value
                End Set
            End Property

            Public Property M153_損料単価04位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M153_損料単価04位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M153_損料単価04位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M153_損料単価04位Column) = value
                End Set
            End Property

            Public Property M154_損料単価05位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M154_損料単価05位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M154_損料単価05位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M154_損料単価05位Column) = value
                End Set
            End Property

            Public Property M155_損料単価06位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M155_損料単価06位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M155_損料単価06位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M155_損料単価06位Column) = value
                End Set
            End Property

            Public Property M156_損料単価07位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M156_損料単価07位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M156_損料単価07位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M156_損料単価07位Column) = value
                End Set
            End Property

            Public Property M157_損料単価08位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M157_損料単価08位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M157_損料単価08位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M157_損料単価08位Column) = value
                End Set
            End Property

            Public Property M158_損料単価09位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M158_損料単価09位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M158_損料単価09位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M158_損料単価09位Column) = value
                End Set
            End Property

            Public Property M159_損料単価10位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M159_損料単価10位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M159_損料単価10位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M159_損料単価10位Column) = value
                End Set
            End Property

            Public Property M900_M_予備9() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.M900_M_予備9Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'M900_M_予備9' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.M900_M_予備9Column) = value
                End Set
            End Property

            Public Property A008_経費区分Type() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.A008_経費区分TypeColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'A008_経費区分Type' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.A008_経費区分TypeColumn) = value
                End Set
            End Property

            Public Property A042_A_予備9() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.A042_A_予備9Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'A042_A_予備9' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.A042_A_予備9Column) = value
                End Set
            End Property

            Public Property A043_A_予備10() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.A043_A_予備10Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'A043_A_予備10' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.A043_A_予備10Column) = value
                End Set
            End Property

            Public Property D000_対象年月日() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT231.D000_対象年月日Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'D000_対象年月日' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT231.D000_対象年月日Column) = value
                End Set
            End Property

            Public Property L000_設計書No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT231.L000_設計書NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'L000_設計書No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT231.L000_設計書NoColumn) = value
                End Set
            End Property

            Public Property A029_A_予備1() As String
                Get
                    Try
                        Return CType(Me(Me.tableT231.A029_A_予備1Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T231' にある列 'A029_A_予備1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT231.A029_A_予備1Column) = value
                End Set
            End Property

            Public Function IsL001_積算NoNull() As Boolean
                Return Me.IsNull(Me.tableT231.L001_積算NoColumn)
            End Function

            Public Sub SetL001_積算NoNull()
                Me(Me.tableT231.L001_積算NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA001_経費区分IDNull() As Boolean
                Return Me.IsNull(Me.tableT231.A001_経費区分IDColumn)
            End Function

            Public Sub SetA001_経費区分IDNull()
                Me(Me.tableT231.A001_経費区分IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA006_経費区分区分Null() As Boolean
                Return Me.IsNull(Me.tableT231.A006_経費区分区分Column)
            End Function

            Public Sub SetA006_経費区分区分Null()
                Me(Me.tableT231.A006_経費区分区分Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA007_経費区分標準ユーザーNull() As Boolean
                Return Me.IsNull(Me.tableT231.A007_経費区分標準ユーザーColumn)
            End Function

            Public Sub SetA007_経費区分標準ユーザーNull()
                Me(Me.tableT231.A007_経費区分標準ユーザーColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA035_A_予備2Null() As Boolean
                Return Me.IsNull(Me.tableT231.A035_A_予備2Column)
            End Function

            Public Sub SetA035_A_予備2Null()
                Me(Me.tableT231.A035_A_予備2Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA037_A_予備4Null() As Boolean
                Return Me.IsNull(Me.tableT231.A037_A_予備4Column)
            End Function

            Public Sub SetA037_A_予備4Null()
                Me(Me.tableT231.A037_A_予備4Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM100_基礎単価01位Null() As Boolean
                Return Me.IsNull(Me.tableT231.M100_基礎単価01位Column)
            End Function

            Public Sub SetM100_基礎単価01位Null()
                Me(Me.tableT231.M100_基礎単価01位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM101_基礎単価02位Null() As Boolean
                Return Me.IsNull(Me.tableT231.M101_基礎単価02位Column)
            End Function

            Public Sub SetM101_基礎単価02位Null()
                Me(Me.tableT231.M101_基礎単価02位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM102_基礎単価03位Null() As Boolean
                Return Me.IsNull(Me.tableT231.M102_基礎単価03位Column)
            End Function

            Public Sub SetM102_基礎単価03位Null()
                Me(Me.tableT231.M102_基礎単価03位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM103_基礎単価04位Null() As Boolean
                Return Me.IsNull(Me.tableT231.M103_基礎単価04位Column)
            End Function

            Public Sub SetM103_基礎単価04位Null()
                Me(Me.tableT231.M103_基礎単価04位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM104_基礎単価05位Null() As Boolean
                Return Me.IsNull(Me.tableT231.M104_基礎単価05位Column)
            End Function

            Public Sub SetM104_基礎単価05位Null()
                Me(Me.tableT231.M104_基礎単価05位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM105_基礎単価06位Null() As Boolean
                Return Me.IsNull(Me.tableT231.M105_基礎単価06位Column)
            End Function

            Public Sub SetM105_基礎単価06位Null()
                Me(Me.tableT231.M105_基礎単価06位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM106_基礎単価07位Null() As Boolean
                Return Me.IsNull(Me.tableT231.M106_基礎単価07位Column)
            End Function

            Public Sub SetM106_基礎単価07位Null()
                Me(Me.tableT231.M106_基礎単価07位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM107_基礎単価08位Null() As Boolean
                Return Me.IsNull(Me.tableT231.M107_基礎単価08位Column)
            End Function

            Public Sub SetM107_基礎単価08位Null()
                Me(Me.tableT231.M107_基礎単価08位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM108_基礎単価09位Null() As Boolean
                Return Me.IsNull(Me.tableT231.M108_基礎単価09位Column)
            End Function

            Public Sub SetM108_基礎単価09位Null()
                Me(Me.tableT231.M108_基礎単価09位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM109_基礎単価10位Null() As Boolean
                Return Me.IsNull(Me.tableT231.M109_基礎単価10位Column)
            End Function

            Public Sub SetM109_基礎単価10位Null()
                Me(Me.tableT231.M109_基礎単価10位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM110_基礎単価11位Null() As Boolean
                Return Me.IsNull(Me.tableT231.M110_基礎単価11位Column)
            End Function

            Public Sub SetM110_基礎単価11位Null()
                Me(Me.tableT231.M110_基礎単価11位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM111_基礎単価12位Null() As Boolean
                Return Me.IsNull(Me.tableT231.M111_基礎単価12位Column)
            End Function

            Public Sub SetM111_基礎単価12位Null()
                Me(Me.tableT231.M111_基礎単価12位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM112_基礎単価13位Null() As Boolean
                Return Me.IsNull(Me.tableT231.M112_基礎単価13位Column)
            End Function

            Public Sub SetM112_基礎単価13位Null()
                Me(Me.tableT231.M112_基礎単価13位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM113_基礎単価14位Null() As Boolean
                Return Me.IsNull(Me.tableT231.M113_基礎単価14位Column)
            End Function

            Public Sub SetM113_基礎単価14位Null()
                Me(Me.tableT231.M113_基礎単価14位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM114_基礎単価15位Null() As Boolean
                Return Me.IsNull(Me.tableT231.M114_基礎単価15位Column)
            End Function

            Public Sub SetM114_基礎単価15位Null()
                Me(Me.tableT231.M114_基礎単価15位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM115_基礎単価16位Null() As Boolean
                Return Me.IsNull(Me.tableT231.M115_基礎単価16位Column)
            End Function

            Public Sub SetM115_基礎単価16位Null()
                Me(Me.tableT231.M115_基礎単価16位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM116_基礎単価17位Null() As Boolean
                Return Me.IsNull(Me.tableT231.M116_基礎単価17位Column)
            End Function

            Public Sub SetM116_基礎単価17位Null()
                Me(Me.tableT231.M116_基礎単価17位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM117_基礎単価18位Null() As Boolean
                Return Me.IsNull(Me.tableT231.M117_基礎単価18位Column)
            End Function

            Public Sub SetM117_基礎単価18位Null()
                Me(Me.tableT231.M117_基礎単価18位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM118_基礎単価19位Null() As Boolean
                Return Me.IsNull(Me.tableT231.M118_基礎単価19位Column)
            End Function

            Public Sub SetM118_基礎単価19位Null()
                Me(Me.tableT231.M118_基礎単価19位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM119_基礎単価20位Null() As Boolean
                Return Me.IsNull(Me.tableT231.M119_基礎単価20位Column)
            End Function

            Public Sub SetM119_基礎単価20位Null()
                Me(Me.tableT231.M119_基礎単価20位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM150_損料単価01位Null() As Boolean
                Return Me.IsNull(Me.tableT231.M150_損料単価01位Column)
            End Function

            Public Sub SetM150_損料単価01位Null()
                Me(Me.tableT231.M150_損料単価01位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM151_損料単価02位Null() As Boolean
                Return Me.IsNull(Me.tableT231.M151_損料単価02位Column)
            End Function

            Public Sub SetM151_損料単価02位Null()
                Me(Me.tableT231.M151_損料単価02位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM152_損料単価03位Null() As Boolean
                Return Me.IsNull(Me.tableT231.M152_損料単価03位Column)
            End Function

            Public Sub SetM152_損料単価03位Null()
                Me(Me.tableT231.M152_損料単価03位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM153_損料単価04位Null() As Boolean
                Return Me.IsNull(Me.tableT231.M153_損料単価04位Column)
            End Function

            Public Sub SetM153_損料単価04位Null()
                Me(Me.tableT231.M153_損料単価04位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM154_損料単価05位Null() As Boolean
                Return Me.IsNull(Me.tableT231.M154_損料単価05位Column)
            End Function

            Public Sub SetM154_損料単価05位Null()
                Me(Me.tableT231.M154_損料単価05位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM155_損料単価06位Null() As Boolean
                Return Me.IsNull(Me.tableT231.M155_損料単価06位Column)
            End Function

            Public Sub SetM155_損料単価06位Null()
                Me(Me.tableT231.M155_損料単価06位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM156_損料単価07位Null() As Boolean
                Return Me.IsNull(Me.tableT231.M156_損料単価07位Column)
            End Function

            Public Sub SetM156_損料単価07位Null()
                Me(Me.tableT231.M156_損料単価07位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM157_損料単価08位Null() As Boolean
                Return Me.IsNull(Me.tableT231.M157_損料単価08位Column)
            End Function

            Public Sub SetM157_損料単価08位Null()
                Me(Me.tableT231.M157_損料単価08位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM158_損料単価09位Null() As Boolean
                Return Me.IsNull(Me.tableT231.M158_損料単価09位Column)
            End Function

            Public Sub SetM158_損料単価09位Null()
                Me(Me.tableT231.M158_損料単価09位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM159_損料単価10位Null() As Boolean
                Return Me.IsNull(Me.tableT231.M159_損料単価10位Column)
            End Function

            Public Sub SetM159_損料単価10位Null()
                Me(Me.tableT231.M159_損料単価10位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM900_M_予備9Null() As Boolean
                Return Me.IsNull(Me.tableT231.M900_M_予備9Column)
            End Function

            Public Sub SetM900_M_予備9Null()
                Me(Me.tableT231.M900_M_予備9Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA008_経費区分TypeNull() As Boolean
                Return Me.IsNull(Me.tableT231.A008_経費区分TypeColumn)
            End Function

            Public Sub SetA008_経費区分TypeNull()
                Me(Me.tableT231.A008_経費区分TypeColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA042_A_予備9Null() As Boolean
                Return Me.IsNull(Me.tableT231.A042_A_予備9Column)
            End Function

            Public Sub SetA042_A_予備9Null()
                Me(Me.tableT231.A042_A_予備9Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA043_A_予備10Null() As Boolean
                Return Me.IsNull(Me.tableT231.A043_A_予備10Column)
            End Function

            Public Sub SetA043_A_予備10Null()
                Me(Me.tableT231.A043_A_予備10Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD000_対象年月日Null() As Boolean
                Return Me.IsNull(Me.tableT231.D000_対象年月日Column)
            End Function

            Public Sub SetD000_対象年月日Null()
                Me(Me.tableT231.D000_対象年月日Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL000_設計書NoNull() As Boolean
                Return Me.IsNull(Me.tableT231.L000_設計書NoColumn)
            End Function

            Public Sub SetL000_設計書NoNull()
                Me(Me.tableT231.L000_設計書NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA029_A_予備1Null() As Boolean
                Return Me.IsNull(Me.tableT231.A029_A_予備1Column)
            End Function

            Public Sub SetA029_A_予備1Null()
                Me(Me.tableT231.A029_A_予備1Column) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T231RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T231Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T231Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T231Row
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

        Public Delegate Sub T246RowChangeEventHandler(ByVal sender As Object, ByVal e As T246RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T246DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T246Row)

            Private columnA007_標準ユーザー As Global.System.Data.DataColumn
            Private columnL002_親No As Global.System.Data.DataColumn
            Private columnM010_階層名 As Global.System.Data.DataColumn
            Private columnB000_制御 As Global.System.Data.DataColumn
            Private columnD000_運用開始年月 As Global.System.Data.DataColumn
            Private columnD001_有効終了年月 As Global.System.Data.DataColumn
            Private columnL004_0階層1明細 As Global.System.Data.DataColumn
            Private columnL003_行 As Global.System.Data.DataColumn
            Private columnL000_設計書No As Global.System.Data.DataColumn
            Private columnL001_カウントNo As Global.System.Data.DataColumn
            Private columnA010_内訳表ID As Global.System.Data.DataColumn
            Private columnM900_M_予備1 As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T246"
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

            Public ReadOnly Property B000_制御Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnB000_制御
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

            Public ReadOnly Property L004_0階層1明細Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL004_0階層1明細
                End Get
            End Property

            Public ReadOnly Property L003_行Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL003_行
                End Get
            End Property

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

            Public ReadOnly Property A010_内訳表IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA010_内訳表ID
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

            Default Public ReadOnly Property Item(ByVal index As Integer) As T246Row
                Get
                    Return CType(Me.Rows(index), T246Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T246Row) Implements Global.System.Collections.Generic.IEnumerable(Of T246Row).GetEnumerator
                Return Me.Rows.Cast(Of T246Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T246RowChanging As T246RowChangeEventHandler
            Public Event T246RowChanged As T246RowChangeEventHandler
            Public Event T246RowDeleting As T246RowChangeEventHandler
            Public Event T246RowDeleted As T246RowChangeEventHandler

            Public Overloads Sub AddT246Row(ByVal row As T246Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT246Row() As T246Row
                Return CType(Me.NewRow(), T246Row)
            End Function

            Public Sub RemoveT246Row(ByVal row As T246Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T246DataTable = CType(MyBase.Clone(), T246DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T246DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnA007_標準ユーザー = MyBase.Columns("A007_標準ユーザー")
                Me.columnL002_親No = MyBase.Columns("L002_親No")
                Me.columnM010_階層名 = MyBase.Columns("M010_階層名")
                Me.columnB000_制御 = MyBase.Columns("B000_制御")
                Me.columnD000_運用開始年月 = MyBase.Columns("D000_運用開始年月")
                Me.columnD001_有効終了年月 = MyBase.Columns("D001_有効終了年月")
                Me.columnL004_0階層1明細 = MyBase.Columns("L004_0階層1明細")
                Me.columnL003_行 = MyBase.Columns("L003_行")
                Me.columnL000_設計書No = MyBase.Columns("L000_設計書No")
                Me.columnL001_カウントNo = MyBase.Columns("L001_カウントNo")
                Me.columnA010_内訳表ID = MyBase.Columns("A010_内訳表ID")
                Me.columnM900_M_予備1 = MyBase.Columns("M900_M_予備1")
            End Sub

            Private Sub InitClass()
                Me.columnA007_標準ユーザー = New Global.System.Data.DataColumn("A007_標準ユーザー", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA007_標準ユーザー)
                Me.columnL002_親No = New Global.System.Data.DataColumn("L002_親No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL002_親No)
                Me.columnM010_階層名 = New Global.System.Data.DataColumn("M010_階層名", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM010_階層名)
                Me.columnB000_制御 = New Global.System.Data.DataColumn("B000_制御", GetType(Global.System.Byte), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnB000_制御)
                Me.columnD000_運用開始年月 = New Global.System.Data.DataColumn("D000_運用開始年月", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD000_運用開始年月)
                Me.columnD001_有効終了年月 = New Global.System.Data.DataColumn("D001_有効終了年月", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD001_有効終了年月)
                Me.columnL004_0階層1明細 = New Global.System.Data.DataColumn("L004_0階層1明細", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL004_0階層1明細)
                Me.columnL003_行 = New Global.System.Data.DataColumn("L003_行", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL003_行)
                Me.columnL000_設計書No = New Global.System.Data.DataColumn("L000_設計書No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL000_設計書No)
                Me.columnL001_カウントNo = New Global.System.Data.DataColumn("L001_カウントNo", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL001_カウントNo)
                Me.columnA010_内訳表ID = New Global.System.Data.DataColumn("A010_内訳表ID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA010_内訳表ID)
                Me.columnM900_M_予備1 = New Global.System.Data.DataColumn("M900_M_予備1", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM900_M_予備1)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T246Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T246Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T246RowChanged(Me, New T246RowChangeEvent(CType(e.Row, T246Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T246RowChanging(Me, New T246RowChangeEvent(CType(e.Row, T246Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T246RowDeleted(Me, New T246RowChangeEvent(CType(e.Row, T246Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T246RowDeleting(Me, New T246RowChangeEvent(CType(e.Row, T246Row), e.Action))
            End Sub

        End Class

        Partial Public Class T246Row
            Inherits Global.System.Data.DataRow

            Private tableT246 As T246DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT246 = CType(Me.Table, T246DataTable)
            End Sub

            Public Property A007_標準ユーザー() As String
                Get
                    Try
                        Return CType(Me(Me.tableT246.A007_標準ユーザーColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T246' にある列 'A007_標準ユーザー' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT246.A007_標準ユーザーColumn) = value
                End Set
            End Property

            Public Property L002_親No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT246.L002_親NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T246' にある列 'L002_親No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT246.L002_親NoColumn) = value
                End Set
            End Property

            Public Property M010_階層名() As String
                Get
                    Try
                        Return CType(Me(Me.tableT246.M010_階層名Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T246' にある列 'M010_階層名' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT246.M010_階層名Column) = value
                End Set
            End Property

            Public Property B000_制御() As Byte
                Get
                    Try
                        Return CType(Me(Me.tableT246.B000_制御Column), Byte)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T246' にある列 'B000_制御' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Byte)
                    Me(Me.tableT246.B000_制御Column) = value
                End Set
            End Property

            Public Property D000_運用開始年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT246.D000_運用開始年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T246' にある列 'D000_運用開始年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT246.D000_運用開始年月Column) = value
                End Set
            End Property

            Public Property D001_有効終了年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT246.D001_有効終了年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T246' にある列 'D001_有効終了年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT246.D001_有効終了年月Column) = value
                End Set
            End Property

            Public Property L004_0階層1明細() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT246.L004_0階層1明細Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T246' にある列 'L004_0階層1明細' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT246.L004_0階層1明細Column) = value
                End Set
            End Property

            Public Property L003_行() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT246.L003_行Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T246' にある列 'L003_行' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT246.L003_行Column) = value
                End Set
            End Property

            Public Property L000_設計書No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT246.L000_設計書NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T246' にある列 'L000_設計書No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT246.L000_設計書NoColumn) = value
                End Set
            End Property

            Public Property L001_カウントNo() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT246.L001_カウントNoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T246' にある列 'L001_カウントNo' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT246.L001_カウントNoColumn) = value
                End Set
            End Property

            Public Property A010_内訳表ID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT246.A010_内訳表IDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T246' にある列 'A010_内訳表ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT246.A010_内訳表IDColumn) = value
                End Set
            End Property

            Public Property M900_M_予備1() As String
                Get
                    Try
                        Return CType(Me(Me.tableT246.M900_M_予備1Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T246' にある列 'M900_M_予備1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT246.M900_M_予備1Column) = value
                End Set
            End Property

            Public Function IsA007_標準ユーザーNull() As Boolean
                Return Me.IsNull(Me.tableT246.A007_標準ユーザーColumn)
            End Function

            Public Sub SetA007_標準ユーザーNull()
                Me(Me.tableT246.A007_標準ユーザーColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL002_親NoNull() As Boolean
                Return Me.IsNull(Me.tableT246.L002_親NoColumn)
            End Function

            Public Sub SetL002_親NoNull()
                Me(Me.tableT246.L002_親NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM010_階層名Null() As Boolean
                Return Me.IsNull(Me.tableT246.M010_階層名Column)
            End Function

            Public Sub SetM010_階層名Null()
                Me(Me.tableT246.M010_階層名Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsB000_制御Null() As Boolean
                Return Me.IsNull(Me.tableT246.B000_制御Column)
            End Function

            Public Sub SetB000_制御Null()
                Me(Me.tableT246.B000_制御Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD000_運用開始年月Null() As Boolean
                Return Me.IsNull(Me.tableT246.D000_運用開始年月Column)
            End Function

            Public Sub SetD000_運用開始年月Null()
                Me(Me.tableT246.D000_運用開始年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD001_有効終了年月Null() As Boolean
                Return Me.IsNull(Me.tableT246.D001_有効終了年月Column)
            End Function

            Public Sub SetD001_有効終了年月Null()
                Me(Me.tableT246.D001_有効終了年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL004_0階層1明細Null() As Boolean
                Return Me.IsNull(Me.tableT246.L004_0階層1明細Column)
            End Function

            Public Sub SetL004_0階層1明細Null()
                Me(Me.tableT246.L004_0階層1明細Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL003_行Null() As Boolean
                Return Me.IsNull(Me.tableT246.L003_行Column)
            End Function

            Public Sub SetL003_行Null()
                Me(Me.tableT246.L003_行Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL000_設計書NoNull() As Boolean
                Return Me.IsNull(Me.tableT246.L000_設計書NoColumn)
            End Function

            Public Sub SetL000_設計書NoNull()
                Me(Me.tableT246.L000_設計書NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL001_カウントNoNull() As Boolean
                Return Me.IsNull(Me.tableT246.L001_カウントNoColumn)
            End Function

            Public Sub SetL001_カウントNoNull()
                Me(Me.tableT246.L001_カウントNoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA010_内訳表IDNull() As Boolean
                Return Me.IsNull(Me.tableT246.A010_内訳表IDColumn)
            End Function

            Public Sub SetA010_内訳表IDNull()
                Me(Me.tableT246.A010_内訳表IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM900_M_予備1Null() As Boolean
                Return Me.IsNull(Me.tableT246.M900_M_予備1Column)
            End Function

            Public Sub SetM900_M_予備1Null()
                Me(Me.tableT246.M900_M_予備1Column) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T246RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T246Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T246Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T246Row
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

        Public Delegate Sub T251RowChangeEventHandler(ByVal sender As Object, ByVal e As T251RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T251DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T251Row)

            Private columnA001_Key1 As Global.System.Data.DataColumn
            Private columnM010_データ4 As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T251"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property A001_Key1Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA001_Key1
                End Get
            End Property

            Public ReadOnly Property M010_データ4Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM010_データ4
                End Get
            End Property

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As T251Row
                Get
                    Return CType(Me.Rows(index), T251Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T251Row) Implements Global.System.Collections.Generic.IEnumerable(Of T251Row).GetEnumerator
                Return Me.Rows.Cast(Of T251Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T251RowChanging As T251RowChangeEventHandler
            Public Event T251RowChanged As T251RowChangeEventHandler
            Public Event T251RowDeleting As T251RowChangeEventHandler
            Public Event T251RowDeleted As T251RowChangeEventHandler

            Public Overloads Sub AddT251Row(ByVal row As T251Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT251Row() As T251Row
                Return CType(Me.NewRow(), T251Row)
            End Function

            Public Sub RemoveT251Row(ByVal row As T251Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T251DataTable = CType(MyBase.Clone(), T251DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T251DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnA001_Key1 = MyBase.Columns("A001_Key1")
                Me.columnM010_データ4 = MyBase.Columns("M010_データ4")
            End Sub

            Private Sub InitClass()
                Me.columnA001_Key1 = New Global.System.Data.DataColumn("A001_Key1", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA001_Key1)
                Me.columnM010_データ4 = New Global.System.Data.DataColumn("M010_データ4", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM010_データ4)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T251Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T251Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T251RowChanged(Me, New T251RowChangeEvent(CType(e.Row, T251Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T251RowChanging(Me, New T251RowChangeEvent(CType(e.Row, T251Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T251RowDeleted(Me, New T251RowChangeEvent(CType(e.Row, T251Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T251RowDeleting(Me, New T251RowChangeEvent(CType(e.Row, T251Row), e.Action))
            End Sub

        End Class

        Partial Public Class T251Row
            Inherits Global.System.Data.DataRow

            Private tableT251 As T251DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT251 = CType(Me.Table, T251DataTable)
            End Sub

            Public Property A001_Key1() As String
                Get
                    Try
                        Return CType(Me(Me.tableT251.A001_Key1Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T251' にある列 'A001_Key1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT251.A001_Key1Column) = value
                End Set
            End Property

            Public Property M010_データ4() As String
                Get
                    Try
                        Return CType(Me(Me.tableT251.M010_データ4Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T251' にある列 'M010_データ4' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT251.M010_データ4Column) = value
                End Set
            End Property

            Public Function IsA001_Key1Null() As Boolean
                Return Me.IsNull(Me.tableT251.A001_Key1Column)
            End Function

            Public Sub SetA001_Key1Null()
                Me(Me.tableT251.A001_Key1Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM010_データ4Null() As Boolean
                Return Me.IsNull(Me.tableT251.M010_データ4Column)
            End Function

            Public Sub SetM010_データ4Null()
                Me(Me.tableT251.M010_データ4Column) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T251RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T251Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T251Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T251Row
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

        Public Delegate Sub T252RowChangeEventHandler(ByVal sender As Object, ByVal e As T252RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T252DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T252Row)

            Private columnI011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置 As Global.System.Data.DataColumn
            Private columnL003_条件表カウントID As Global.System.Data.DataColumn
            Private columnA015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_Color As Global.System.Data.DataColumn
            Private columnA014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_Type As Global.System.Data.DataColumn
            Private columnM011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7 As Global.System.Data.DataColumn
            Private columnM010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置 As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T252"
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

            Public ReadOnly Property L003_条件表カウントIDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL003_条件表カウントID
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

            Default Public ReadOnly Property Item(ByVal index As Integer) As T252Row
                Get
                    Return CType(Me.Rows(index), T252Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T252Row) Implements Global.System.Collections.Generic.IEnumerable(Of T252Row).GetEnumerator
                Return Me.Rows.Cast(Of T252Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T252RowChanging As T252RowChangeEventHandler
            Public Event T252RowChanged As T252RowChangeEventHandler
            Public Event T252RowDeleting As T252RowChangeEventHandler
            Public Event T252RowDeleted As T252RowChangeEventHandler

            Public Overloads Sub AddT252Row(ByVal row As T252Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT252Row() As T252Row
                Return CType(Me.NewRow(), T252Row)
            End Function

            Public Sub RemoveT252Row(ByVal row As T252Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T252DataTable = CType(MyBase.Clone(), T252DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T252DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnI011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置 = MyBase.Columns("I011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置")
                Me.columnL003_条件表カウントID = MyBase.Columns("L003_条件表カウントID")
                Me.columnA015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_Color = MyBase.Columns("A015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_Color")
                Me.columnA014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_Type = MyBase.Columns("A014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_Type")
                Me.columnM011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7 = MyBase.Columns("M011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7")
                Me.columnM010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置 = MyBase.Columns("M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置")
            End Sub

            Private Sub InitClass()
                Me.columnI011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置 = New Global.System.Data.DataColumn("I011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置)
                Me.columnL003_条件表カウントID = New Global.System.Data.DataColumn("L003_条件表カウントID", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL003_条件表カウントID)
                Me.columnA015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_Color = New Global.System.Data.DataColumn("A015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_Color", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_Color)
                Me.columnA014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_Type = New Global.System.Data.DataColumn("A014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_Type", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_Type)
                Me.columnM011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7 = New Global.System.Data.DataColumn("M011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7)
                Me.columnM010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置 = New Global.System.Data.DataColumn("M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T252Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T252Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T252RowChanged(Me, New T252RowChangeEvent(CType(e.Row, T252Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T252RowChanging(Me, New T252RowChangeEvent(CType(e.Row, T252Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T252RowDeleted(Me, New T252RowChangeEvent(CType(e.Row, T252Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T252RowDeleting(Me, New T252RowChangeEvent(CType(e.Row, T252Row), e.Action))
            End Sub

        End Class

        Partial Public Class T252Row
            Inherits Global.System.Data.DataRow

            Private tableT252 As T252DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT252 = CType(Me.Table, T252DataTable)
            End Sub

            Public Property I011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置() As Short
                Get
                    Try
                        Return CType(Me(Me.tableT252.I011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T252' にある列 'I011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableT252.I011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置Column) = value
                End Set
            End Property

            Public Property L003_条件表カウントID() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT252.L003_条件表カウントIDColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T252' にある列 'L003_条件表カウントID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT252.L003_条件表カウントIDColumn) = value
                End Set
            End Property

            Public Property A015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_Color() As String
                Get
                    Try
                        Return CType(Me(Me.tableT252.A015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_ColorColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T252' にある列 'A015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_Color' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT252.A015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_ColorColumn) = value
                End Set
            End Property

            Public Property A014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_Type() As String
                Get
                    Try
                        Return CType(Me(Me.tableT252.A014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_TypeColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T252' にある列 'A014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_Type' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT252.A014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_TypeColumn) = value
                End Set
            End Property

            Public Property M011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7() As String
                Get
                    Try
                        Return CType(Me(Me.tableT252.M011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T252' にある列 'M011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT252.M011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7Column) = value
                End Set
            End Property

            Public Property M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置() As String
                Get
                    Try
                        Return CType(Me(Me.tableT252.M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T252' にある列 'M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT252.M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置Column) = value
                End Set
            End Property

            Public Function IsI011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置Null() As Boolean
                Return Me.IsNull(Me.tableT252.I011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置Column)
            End Function

            Public Sub SetI011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置Null()
                Me(Me.tableT252.I011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL003_条件表カウントIDNull() As Boolean
                Return Me.IsNull(Me.tableT252.L003_条件表カウントIDColumn)
            End Function

            Public Sub SetL003_条件表カウントIDNull()
                Me(Me.tableT252.L003_条件表カウントIDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_ColorNull() As Boolean
                Return Me.IsNull(Me.tableT252.A015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_ColorColumn)
            End Function

            Public Sub SetA015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_ColorNull()
                Me(Me.tableT252.A015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_ColorColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_TypeNull() As Boolean
                Return Me.IsNull(Me.tableT252.A014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_TypeColumn)
            End Function

            Public Sub SetA014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_TypeNull()
                Me(Me.tableT252.A014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_TypeColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7Null() As Boolean
                Return Me.IsNull(Me.tableT252.M011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7Column)
            End Function

            Public Sub SetM011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7Null()
                Me(Me.tableT252.M011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置Null() As Boolean
                Return Me.IsNull(Me.tableT252.M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置Column)
            End Function

            Public Sub SetM010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置Null()
                Me(Me.tableT252.M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置Column) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T252RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T252Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T252Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T252Row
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

        Public Delegate Sub T253RowChangeEventHandler(ByVal sender As Object, ByVal e As T253RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T253DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T253Row)

            Private columnI000_区分_0_次の条件_1_次の絞込_2_値の確定_3_値の絞込_4_説明範囲_5_再選択_6_計算式順位_20_29_ユーザー歩掛り_50_一覧複数_51_一覧階層_52_一覧範囲_53_一覧単位 As Global.System.Data.DataColumn
            Private columnL003_行 As Global.System.Data.DataColumn
            Private columnL010_親ID As Global.System.Data.DataColumn
            Private columnL011_子ID As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T253"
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

            Default Public ReadOnly Property Item(ByVal index As Integer) As T253Row
                Get
                    Return CType(Me.Rows(index), T253Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T253Row) Implements Global.System.Collections.Generic.IEnumerable(Of T253Row).GetEnumerator
                Return Me.Rows.Cast(Of T253Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T253RowChanging As T253RowChangeEventHandler
            Public Event T253RowChanged As T253RowChangeEventHandler
            Public Event T253RowDeleting As T253RowChangeEventHandler
            Public Event T253RowDeleted As T253RowChangeEventHandler

            Public Overloads Sub AddT253Row(ByVal row As T253Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT253Row() As T253Row
                Return CType(Me.NewRow(), T253Row)
            End Function

            Public Sub RemoveT253Row(ByVal row As T253Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T253DataTable = CType(MyBase.Clone(), T253DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T253DataTable()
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
                Return New T253Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T253Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T253RowChanged(Me, New T253RowChangeEvent(CType(e.Row, T253Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T253RowChanging(Me, New T253RowChangeEvent(CType(e.Row, T253Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T253RowDeleted(Me, New T253RowChangeEvent(CType(e.Row, T253Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T253RowDeleting(Me, New T253RowChangeEvent(CType(e.Row, T253Row), e.Action))
            End Sub

        End Class

        Partial Public Class T253Row
            Inherits Global.System.Data.DataRow

            Private tableT253 As T253DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT253 = CType(Me.Table, T253DataTable)
            End Sub

            Public Property I000_区分_0_次の条件_1_次の絞込_2_値の確定_3_値の絞込_4_説明範囲_5_再選択_6_計算式順位_20_29_ユーザー歩掛り_50_一覧複数_51_一覧階層_52_一覧範囲_53_一覧単位() As Short
                Get
                    Try
                        Return CType(Me(Me.tableT253.I000_区分_0_次の条件_1_次の絞込_2_値の確定_3_値の絞込_4_説明範囲_5_再選択_6_計算式順位_20_29_ユーザー歩掛り_50_一覧複数_51_一覧階層_52_一覧範囲_53_一覧単位Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T253' にある列 'I000_区分_0_次の条件_1_次の絞込_2_値の確定_3_値の絞込_4_説明範囲_5_再選択_6_計算式順位_20_29_ユーザー歩掛り_50_一覧複数_51_一覧階層_52_一覧範囲_53_一覧単位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableT253.I000_区分_0_次の条件_1_次の絞込_2_値の確定_3_値の絞込_4_説明範囲_5_再選択_6_計算式順位_20_29_ユーザー歩掛り_50_一覧複数_51_一覧階層_52_一覧範囲_53_一覧単位Column) = value
                End Set
            End Property

            Public Property L003_行() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT253.L003_行Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T253' にある列 'L003_行' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT253.L003_行Column) = value
                End Set
            End Property

            Public Property L010_親ID() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT253.L010_親IDColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T253' にある列 'L010_親ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT253.L010_親IDColumn) = value
                End Set
            End Property

            Public Property L011_子ID() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT253.L011_子IDColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T253' にある列 'L011_子ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT253.L011_子IDColumn) = value
                End Set
            End Property

            Public Function IsI000_区分_0_次の条件_1_次の絞込_2_値の確定_3_値の絞込_4_説明範囲_5_再選択_6_計算式順位_20_29_ユーザー歩掛り_50_一覧複数_51_一覧階層_52_一覧範囲_53_一覧単位Null() As Boolean
                Return Me.IsNull(Me.tableT253.I000_区分_0_次の条件_1_次の絞込_2_値の確定_3_値の絞込_4_説明範囲_5_再選択_6_計算式順位_20_29_ユーザー歩掛り_50_一覧複数_51_一覧階層_52_一覧範囲_53_一覧単位Column)
            End Function

            Public Sub SetI000_区分_0_次の条件_1_次の絞込_2_値の確定_3_値の絞込_4_説明範囲_5_再選択_6_計算式順位_20_29_ユーザー歩掛り_50_一覧複数_51_一覧階層_52_一覧範囲_53_一覧単位Null()
                Me(Me.tableT253.I000_区分_0_次の条件_1_次の絞込_2_値の確定_3_値の絞込_4_説明範囲_5_再選択_6_計算式順位_20_29_ユーザー歩掛り_50_一覧複数_51_一覧階層_52_一覧範囲_53_一覧単位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL003_行Null() As Boolean
                Return Me.IsNull(Me.tableT253.L003_行Column)
            End Function

            Public Sub SetL003_行Null()
                Me(Me.tableT253.L003_行Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL010_親IDNull() As Boolean
                Return Me.IsNull(Me.tableT253.L010_親IDColumn)
            End Function

            Public Sub SetL010_親IDNull()
                Me(Me.tableT253.L010_親IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL011_子IDNull() As Boolean
                Return Me.IsNull(Me.tableT253.L011_子IDColumn)
            End Function

            Public Sub SetL011_子IDNull()
                Me(Me.tableT253.L011_子IDColumn) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T253RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T253Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T253Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T253Row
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

        Public Delegate Sub T254RowChangeEventHandler(ByVal sender As Object, ByVal e As T254RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T254DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T254Row)

            Private columnA011_名称 As Global.System.Data.DataColumn
            Private columnA012_規格 As Global.System.Data.DataColumn
            Private columnA014_単位 As Global.System.Data.DataColumn
            Private columnM900_M_予備1 As Global.System.Data.DataColumn
            Private columnD010_更新日 As Global.System.Data.DataColumn
            Private columnA004_単価表標準ID As Global.System.Data.DataColumn
            Private columnD000_運用開始年月 As Global.System.Data.DataColumn
            Private columnD001_有効終了年月 As Global.System.Data.DataColumn
            Private columnA000_単価表カウントID As Global.System.Data.DataColumn
            Private columnL000_設計書No As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T254"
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

            Public ReadOnly Property A014_単位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA014_単位
                End Get
            End Property

            Public ReadOnly Property M900_M_予備1Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM900_M_予備1
                End Get
            End Property

            Public ReadOnly Property D010_更新日Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD010_更新日
                End Get
            End Property

            Public ReadOnly Property A004_単価表標準IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA004_単価表標準ID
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

            Default Public ReadOnly Property Item(ByVal index As Integer) As T254Row
                Get
                    Return CType(Me.Rows(index), T254Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T254Row) Implements Global.System.Collections.Generic.IEnumerable(Of T254Row).GetEnumerator
                Return Me.Rows.Cast(Of T254Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T254RowChanging As T254RowChangeEventHandler
            Public Event T254RowChanged As T254RowChangeEventHandler
            Public Event T254RowDeleting As T254RowChangeEventHandler
            Public Event T254RowDeleted As T254RowChangeEventHandler

            Public Overloads Sub AddT254Row(ByVal row As T254Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT254Row() As T254Row
                Return CType(Me.NewRow(), T254Row)
            End Function

            Public Sub RemoveT254Row(ByVal row As T254Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T254DataTable = CType(MyBase.Clone(), T254DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T254DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnA011_名称 = MyBase.Columns("A011_名称")
                Me.columnA012_規格 = MyBase.Columns("A012_規格")
                Me.columnA014_単位 = MyBase.Columns("A014_単位")
                Me.columnM900_M_予備1 = MyBase.Columns("M900_M_予備1")
                Me.columnD010_更新日 = MyBase.Columns("D010_更新日")
                Me.columnA004_単価表標準ID = MyBase.Columns("A004_単価表標準ID")
                Me.columnD000_運用開始年月 = MyBase.Columns("D000_運用開始年月")
                Me.columnD001_有効終了年月 = MyBase.Columns("D001_有効終了年月")
                Me.columnA000_単価表カウントID = MyBase.Columns("A000_単価表カウントID")
                Me.columnL000_設計書No = MyBase.Columns("L000_設計書No")
            End Sub

            Private Sub InitClass()
                Me.columnA011_名称 = New Global.System.Data.DataColumn("A011_名称", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA011_名称)
                Me.columnA012_規格 = New Global.System.Data.DataColumn("A012_規格", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA012_規格)
                Me.columnA014_単位 = New Global.System.Data.DataColumn("A014_単位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA014_単位)
                Me.columnM900_M_予備1 = New Global.System.Data.DataColumn("M900_M_予備1", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM900_M_予備1)
                Me.columnD010_更新日 = New Global.System.Data.DataColumn("D010_更新日", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD010_更新日)
                Me.columnA004_単価表標準ID = New Global.System.Data.DataColumn("A004_単価表標準ID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA004_単価表標準ID)
                Me.columnD000_運用開始年月 = New Global.System.Data.DataColumn("D000_運用開始年月", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD000_運用開始年月)
                Me.columnD001_有効終了年月 = New Global.System.Data.DataColumn("D001_有効終了年月", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD001_有効終了年月)
                Me.columnA000_単価表カウントID = New Global.System.Data.DataColumn("A000_単価表カウントID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA000_単価表カウントID)
                Me.columnL000_設計書No = New Global.System.Data.DataColumn("L000_設計書No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL000_設計書No)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T254Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T254Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T254RowChanged(Me, New T254RowChangeEvent(CType(e.Row, T254Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T254RowChanging(Me, New T254RowChangeEvent(CType(e.Row, T254Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T254RowDeleted(Me, New T254RowChangeEvent(CType(e.Row, T254Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T254RowDeleting(Me, New T254RowChangeEvent(CType(e.Row, T254Row), e.Action))
            End Sub

        End Class

        Partial Public Class T254Row
            Inherits Global.System.Data.DataRow

            Private tableT254 As T254DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT254 = CType(Me.Table, T254DataTable)
            End Sub

            Public Property A011_名称() As String
                Get
                    Try
                        Return CType(Me(Me.tableT254.A011_名称Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T254' にある列 'A011_名称' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT254.A011_名称Column) = value
                End Set
            End Property

            Public Property A012_規格() As String
                Get
                    Try
                        Return CType(Me(Me.tableT254.A012_規格Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T254' にある列 'A012_規格' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT254.A012_規格Column) = value
                End Set
            End Property

            Public Property A014_単位() As String
                Get
                    Try
                        Return CType(Me(Me.tableT254.A014_単位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T254' にある列 'A014_単位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT254.A014_単位Column) = value
                End Set
            End Property

            Public Property M900_M_予備1() As String
                Get
                    Try
                        Return CType(Me(Me.tableT254.M900_M_予備1Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T254' にある列 'M900_M_予備1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT254.M900_M_予備1Column) = value
                End Set
            End Property

            Public Property D010_更新日() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT254.D010_更新日Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T254' にある列 'D010_更新日' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT254.D010_更新日Column) = value
                End Set
            End Property

            Public Property A004_単価表標準ID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT254.A004_単価表標準IDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T254' にある列 'A004_単価表標準ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT254.A004_単価表標準IDColumn) = value
                End Set
            End Property

            Public Property D000_運用開始年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT254.D000_運用開始年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T254' にある列 'D000_運用開始年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT254.D000_運用開始年月Column) = value
                End Set
            End Property

            Public Property D001_有効終了年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT254.D001_有効終了年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T254' にある列 'D001_有効終了年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT254.D001_有効終了年月Column) = value
                End Set
            End Property

            Public Property A000_単価表カウントID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT254.A000_単価表カウントIDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T254' にある列 'A000_単価表カウントID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT254.A000_単価表カウントIDColumn) = value
                End Set
            End Property

            Public Property L000_設計書No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT254.L000_設計書NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T254' にある列 'L000_設計書No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT254.L000_設計書NoColumn) = value
                End Set
            End Property

            Public Function IsA011_名称Null() As Boolean
                Return Me.IsNull(Me.tableT254.A011_名称Column)
            End Function

            Public Sub SetA011_名称Null()
                Me(Me.tableT254.A011_名称Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA012_規格Null() As Boolean
                Return Me.IsNull(Me.tableT254.A012_規格Column)
            End Function

            Public Sub SetA012_規格Null()
                Me(Me.tableT254.A012_規格Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA014_単位Null() As Boolean
                Return Me.IsNull(Me.tableT254.A014_単位Column)
            End Function

            Public Sub SetA014_単位Null()
                Me(Me.tableT254.A014_単位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM900_M_予備1Null() As Boolean
                Return Me.IsNull(Me.tableT254.M900_M_予備1Column)
            End Function

            Public Sub SetM900_M_予備1Null()
                Me(Me.tableT254.M900_M_予備1Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD010_更新日Null() As Boolean
                Return Me.IsNull(Me.tableT254.D010_更新日Column)
            End Function

            Public Sub SetD010_更新日Null()
                Me(Me.tableT254.D010_更新日Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA004_単価表標準IDNull() As Boolean
                Return Me.IsNull(Me.tableT254.A004_単価表標準IDColumn)
            End Function

            Public Sub SetA004_単価表標準IDNull()
                Me(Me.tableT254.A004_単価表標準IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD000_運用開始年月Null() As Boolean
                Return Me.IsNull(Me.tableT254.D000_運用開始年月Column)
            End Function

            Public Sub SetD000_運用開始年月Null()
                Me(Me.tableT254.D000_運用開始年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD001_有効終了年月Null() As Boolean
                Return Me.IsNull(Me.tableT254.D001_有効終了年月Column)
            End Function

            Public Sub SetD001_有効終了年月Null()
                Me(Me.tableT254.D001_有効終了年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA000_単価表カウントIDNull() As Boolean
                Return Me.IsNull(Me.tableT254.A000_単価表カウントIDColumn)
            End Function

            Public Sub SetA000_単価表カウントIDNull()
                Me(Me.tableT254.A000_単価表カウントIDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL000_設計書NoNull() As Boolean
                Return Me.IsNull(Me.tableT254.L000_設計書NoColumn)
            End Function

            Public Sub SetL000_設計書NoNull()
                Me(Me.tableT254.L000_設計書NoColumn) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T254RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T254Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T254Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T254Row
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

        Public Delegate Sub T256RowChangeEventHandler(ByVal sender As Object, ByVal e As T256RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T256DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T256Row)

            Private columnA008_Type As Global.System.Data.DataColumn
            Private columnB000_制御 As Global.System.Data.DataColumn
            Private columnD000_運用開始年月 As Global.System.Data.DataColumn
            Private columnD001_有効終了年月 As Global.System.Data.DataColumn
            Private columnA010_単価表ID As Global.System.Data.DataColumn
            Private columnL002_親No As Global.System.Data.DataColumn
            Private columnL003_行 As Global.System.Data.DataColumn
            Private columnL004_0階層1明細 As Global.System.Data.DataColumn
            Private columnM010_階層名 As Global.System.Data.DataColumn
            Private columnA006_区分 As Global.System.Data.DataColumn
            Private columnA007_標準ユーザー As Global.System.Data.DataColumn
            Private columnM900_M_予備1 As Global.System.Data.DataColumn
            Private columnL001_カウントNo As Global.System.Data.DataColumn
            Private columnL000_設計書No As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T256"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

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

            Public ReadOnly Property A010_単価表IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA010_単価表ID
                End Get
            End Property

            Public ReadOnly Property L002_親NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL002_親No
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

            Public ReadOnly Property A006_区分Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA006_区分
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

            Public ReadOnly Property L001_カウントNoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL001_カウントNo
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

            Default Public ReadOnly Property Item(ByVal index As Integer) As T256Row
                Get
                    Return CType(Me.Rows(index), T256Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T256Row) Implements Global.System.Collections.Generic.IEnumerable(Of T256Row).GetEnumerator
                Return Me.Rows.Cast(Of T256Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T256RowChanging As T256RowChangeEventHandler
            Public Event T256RowChanged As T256RowChangeEventHandler
            Public Event T256RowDeleting As T256RowChangeEventHandler
            Public Event T256RowDeleted As T256RowChangeEventHandler

            Public Overloads Sub AddT256Row(ByVal row As T256Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT256Row() As T256Row
                Return CType(Me.NewRow(), T256Row)
            End Function

            Public Sub RemoveT256Row(ByVal row As T256Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T256DataTable = CType(MyBase.Clone(), T256DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T256DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnA008_Type = MyBase.Columns("A008_Type")
                Me.columnB000_制御 = MyBase.Columns("B000_制御")
                Me.columnD000_運用開始年月 = MyBase.Columns("D000_運用開始年月")
                Me.columnD001_有効終了年月 = MyBase.Columns("D001_有効終了年月")
                Me.columnA010_単価表ID = MyBase.Columns("A010_単価表ID")
                Me.columnL002_親No = MyBase.Columns("L002_親No")
                Me.columnL003_行 = MyBase.Columns("L003_行")
                Me.columnL004_0階層1明細 = MyBase.Columns("L004_0階層1明細")
                Me.columnM010_階層名 = MyBase.Columns("M010_階層名")
                Me.columnA006_区分 = MyBase.Columns("A006_区分")
                Me.columnA007_標準ユーザー = MyBase.Columns("A007_標準ユーザー")
                Me.columnM900_M_予備1 = MyBase.Columns("M900_M_予備1")
                Me.columnL001_カウントNo = MyBase.Columns("L001_カウントNo")
                Me.columnL000_設計書No = MyBase.Columns("L000_設計書No")
            End Sub

            Private Sub InitClass()
                Me.columnA008_Type = New Global.System.Data.DataColumn("A008_Type", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA008_Type)
                Me.columnB000_制御 = New Global.System.Data.DataColumn("B000_制御", GetType(Global.System.Byte), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnB000_制御)
                Me.columnD000_運用開始年月 = New Global.System.Data.DataColumn("D000_運用開始年月", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD000_運用開始年月)
                Me.columnD001_有効終了年月 = New Global.System.Data.DataColumn("D001_有効終了年月", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD001_有効終了年月)
                Me.columnA010_単価表ID = New Global.System.Data.DataColumn("A010_単価表ID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA010_単価表ID)
                Me.columnL002_親No = New Global.System.Data.DataColumn("L002_親No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL002_親No)
                Me.columnL003_行 = New Global.System.Data.DataColumn("L003_行", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL003_行)
                Me.columnL004_0階層1明細 = New Global.System.Data.DataColumn("L004_0階層1明細", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL004_0階層1明細)
                Me.columnM010_階層名 = New Global.System.Data.DataColumn("M010_階層名", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM010_階層名)
                Me.columnA006_区分 = New Global.System.Data.DataColumn("A006_区分", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA006_区分)
                Me.columnA007_標準ユーザー = New Global.System.Data.DataColumn("A007_標準ユーザー", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA007_標準ユーザー)
                Me.columnM900_M_予備1 = New Global.System.Data.DataColumn("M900_M_予備1", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM900_M_予備1)
                Me.columnL001_カウントNo = New Global.System.Data.DataColumn("L001_カウントNo", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL001_カウントNo)
                Me.columnL000_設計書No = New Global.System.Data.DataColumn("L000_設計書No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL000_設計書No)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T256Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T256Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T256RowChanged(Me, New T256RowChangeEvent(CType(e.Row, T256Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T256RowChanging(Me, New T256RowChangeEvent(CType(e.Row, T256Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T256RowDeleted(Me, New T256RowChangeEvent(CType(e.Row, T256Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T256RowDeleting(Me, New T256RowChangeEvent(CType(e.Row, T256Row), e.Action))
            End Sub

        End Class

        Partial Public Class T256Row
            Inherits Global.System.Data.DataRow

            Private tableT256 As T256DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT256 = CType(Me.Table, T256DataTable)
            End Sub

            Public Property A008_Type() As String
                Get
                    Try
                        Return CType(Me(Me.tableT256.A008_TypeColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T256' にある列 'A008_Type' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT256.A008_TypeColumn) = value
                End Set
            End Property

            Public Property B000_制御() As Byte
                Get
                    Try
                        Return CType(Me(Me.tableT256.B000_制御Column), Byte)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T256' にある列 'B000_制御' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Byte)
                    Me(Me.tableT256.B000_制御Column) = value
                End Set
            End Property

            Public Property D000_運用開始年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT256.D000_運用開始年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T256' にある列 'D000_運用開始年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT256.D000_運用開始年月Column) = value
                End Set
            End Property

            Public Property D001_有効終了年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT256.D001_有効終了年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T256' にある列 'D001_有効終了年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT256.D001_有効終了年月Column) = value
                End Set
            End Property

            Public Property A010_単価表ID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT256.A010_単価表IDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T256' にある列 'A010_単価表ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT256.A010_単価表IDColumn) = value
                End Set
            End Property

            Public Property L002_親No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT256.L002_親NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T256' にある列 'L002_親No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT256.L002_親NoColumn) = value
                End Set
            End Property

            Public Property L003_行() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT256.L003_行Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T256' にある列 'L003_行' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT256.L003_行Column) = value
                End Set
            End Property

            Public Property L004_0階層1明細() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT256.L004_0階層1明細Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T256' にある列 'L004_0階層1明細' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT256.L004_0階層1明細Column) = value
                End Set
            End Property

            Public Property M010_階層名() As String
                Get
                    Try
                        Return CType(Me(Me.tableT256.M010_階層名Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T256' にある列 'M010_階層名' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT256.M010_階層名Column) = value
                End Set
            End Property

            Public Property A006_区分() As String
                Get
                    Try
                        Return CType(Me(Me.tableT256.A006_区分Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T256' にある列 'A006_区分' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT256.A006_区分Column) = value
                End Set
            End Property

            Public Property A007_標準ユーザー() As String
                Get
                    Try
                        Return CType(Me(Me.tableT256.A007_標準ユーザーColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T256' にある列 'A007_標準ユーザー' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT256.A007_標準ユーザーColumn) = value
                End Set
            End Property

            Public Property M900_M_予備1() As String
                Get
                    Try
                        Return CType(Me(Me.tableT256.M900_M_予備1Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T256' にある列 'M900_M_予備1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT256.M900_M_予備1Column) = value
                End Set
            End Property

            Public Property L001_カウントNo() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT256.L001_カウントNoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T256' にある列 'L001_カウントNo' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT256.L001_カウントNoColumn) = value
                End Set
            End Property

            Public Property L000_設計書No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT256.L000_設計書NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T256' にある列 'L000_設計書No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT256.L000_設計書NoColumn) = value
                End Set
            End Property

            Public Function IsA008_TypeNull() As Boolean
                Return Me.IsNull(Me.tableT256.A008_TypeColumn)
            End Function

            Public Sub SetA008_TypeNull()
                Me(Me.tableT256.A008_TypeColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsB000_制御Null() As Boolean
                Return Me.IsNull(Me.tableT256.B000_制御Column)
            End Function

            Public Sub SetB000_制御Null()
                Me(Me.tableT256.B000_制御Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD000_運用開始年月Null() As Boolean
                Return Me.IsNull(Me.tableT256.D000_運用開始年月Column)
            End Function

            Public Sub SetD000_運用開始年月Null()
                Me(Me.tableT256.D000_運用開始年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD001_有効終了年月Null() As Boolean
                Return Me.IsNull(Me.tableT256.D001_有効終了年月Column)
            End Function

            Public Sub SetD001_有効終了年月Null()
                Me(Me.tableT256.D001_有効終了年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA010_単価表IDNull() As Boolean
                Return Me.IsNull(Me.tableT256.A010_単価表IDColumn)
            End Function

            Public Sub SetA010_単価表IDNull()
                Me(Me.tableT256.A010_単価表IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL002_親NoNull() As Boolean
                Return Me.IsNull(Me.tableT256.L002_親NoColumn)
            End Function

            Public Sub SetL002_親NoNull()
                Me(Me.tableT256.L002_親NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL003_行Null() As Boolean
                Return Me.IsNull(Me.tableT256.L003_行Column)
            End Function

            Public Sub SetL003_行Null()
                Me(Me.tableT256.L003_行Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL004_0階層1明細Null() As Boolean
                Return Me.IsNull(Me.tableT256.L004_0階層1明細Column)
            End Function

            Public Sub SetL004_0階層1明細Null()
                Me(Me.tableT256.L004_0階層1明細Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM010_階層名Null() As Boolean
                Return Me.IsNull(Me.tableT256.M010_階層名Column)
            End Function

            Public Sub SetM010_階層名Null()
                Me(Me.tableT256.M010_階層名Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA006_区分Null() As Boolean
                Return Me.IsNull(Me.tableT256.A006_区分Column)
            End Function

            Public Sub SetA006_区分Null()
                Me(Me.tableT256.A006_区分Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA007_標準ユーザーNull() As Boolean
                Return Me.IsNull(Me.tableT256.A007_標準ユーザーColumn)
            End Function

            Public Sub SetA007_標準ユーザーNull()
                Me(Me.tableT256.A007_標準ユーザーColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM900_M_予備1Null() As Boolean
                Return Me.IsNull(Me.tableT256.M900_M_予備1Column)
            End Function

            Public Sub SetM900_M_予備1Null()
                Me(Me.tableT256.M900_M_予備1Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL001_カウントNoNull() As Boolean
                Return Me.IsNull(Me.tableT256.L001_カウントNoColumn)
            End Function

            Public Sub SetL001_カウントNoNull()
                Me(Me.tableT256.L001_カウントNoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL000_設計書NoNull() As Boolean
                Return Me.IsNull(Me.tableT256.L000_設計書NoColumn)
            End Function

            Public Sub SetL000_設計書NoNull()
                Me(Me.tableT256.L000_設計書NoColumn) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T256RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T256Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T256Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T256Row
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

        Public Delegate Sub T264RowChangeEventHandler(ByVal sender As Object, ByVal e As T264RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T264DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T264Row)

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
                Me.TableName = "T264"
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

            Default Public ReadOnly Property Item(ByVal index As Integer) As T264Row
                Get
                    Return CType(Me.Rows(index), T264Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T264Row) Implements Global.System.Collections.Generic.IEnumerable(Of T264Row).GetEnumerator
                Return Me.Rows.Cast(Of T264Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T264RowChanging As T264RowChangeEventHandler
            Public Event T264RowChanged As T264RowChangeEventHandler
            Public Event T264RowDeleting As T264RowChangeEventHandler
            Public Event T264RowDeleted As T264RowChangeEventHandler

            Public Overloads Sub AddT264Row(ByVal row As T264Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT264Row() As T264Row
                Return CType(Me.NewRow(), T264Row)
            End Function

            Public Sub RemoveT264Row(ByVal row As T264Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T264DataTable = CType(MyBase.Clone(), T264DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T264DataTable()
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
                Return New T264Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T264Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T264RowChanged(Me, New T264RowChangeEvent(CType(e.Row, T264Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T264RowChanging(Me, New T264RowChangeEvent(CType(e.Row, T264Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T264RowDeleted(Me, New T264RowChangeEvent(CType(e.Row, T264Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T264RowDeleting(Me, New T264RowChangeEvent(CType(e.Row, T264Row), e.Action))
            End Sub

        End Class

        Partial Public Class T264Row
            Inherits Global.System.Data.DataRow

            Private tableT264 As T264DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT264 = CType(Me.Table, T264DataTable)
            End Sub

            Public Property A011_名称() As String
                Get
                    Try
                        Return CType(Me(Me.tableT264.A011_名称Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T264' にある列 'A011_名称' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT264.A011_名称Column) = value
                End Set
            End Property

            Public Property A012_規格() As String
                Get
                    Try
                        Return CType(Me(Me.tableT264.A012_規格Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T264' にある列 'A012_規格' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT264.A012_規格Column) = value
                End Set
            End Property

            Public Property A015_キーワード() As String
                Get
                    Try
                        Return CType(Me(Me.tableT264.A015_キーワードColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T264' にある列 'A015_キーワード' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT264.A015_キーワードColumn) = value
                End Set
            End Property

            Public Property D000_運用開始年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT264.D000_運用開始年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T264' にある列 'D000_運用開始年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT264.D000_運用開始年月Column) = value
                End Set
            End Property

            Public Property D001_有効終了年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT264.D001_有効終了年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T264' にある列 'D001_有効終了年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT264.D001_有効終了年月Column) = value
                End Set
            End Property

            Public Property D010_更新日() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT264.D010_更新日Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T264' にある列 'D010_更新日' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT264.D010_更新日Column) = value
                End Set
            End Property

            Public Property I010_修正() As Short
                Get
                    Try
                        Return CType(Me(Me.tableT264.I010_修正Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T264' にある列 'I010_修正' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableT264.I010_修正Column) = value
                End Set
            End Property

            Public Property A004_経費区分標準ID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT264.A004_経費区分標準IDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T264' にある列 'A004_経費区分標準ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT264.A004_経費区分標準IDColumn) = value
                End Set
            End Property

            Public Function IsA011_名称Null() As Boolean
                Return Me.IsNull(Me.tableT264.A011_名称Column)
            End Function

            Public Sub SetA011_名称Null()
                Me(Me.tableT264.A011_名称Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA012_規格Null() As Boolean
                Return Me.IsNull(Me.tableT264.A012_規格Column)
            End Function

            Public Sub SetA012_規格Null()
                Me(Me.tableT264.A012_規格Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA015_キーワードNull() As Boolean
                Return Me.IsNull(Me.tableT264.A015_キーワードColumn)
            End Function

            Public Sub SetA015_キーワードNull()
                Me(Me.tableT264.A015_キーワードColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD000_運用開始年月Null() As Boolean
                Return Me.IsNull(Me.tableT264.D000_運用開始年月Column)
            End Function

            Public Sub SetD000_運用開始年月Null()
                Me(Me.tableT264.D000_運用開始年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD001_有効終了年月Null() As Boolean
                Return Me.IsNull(Me.tableT264.D001_有効終了年月Column)
            End Function

            Public Sub SetD001_有効終了年月Null()
                Me(Me.tableT264.D001_有効終了年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD010_更新日Null() As Boolean
                Return Me.IsNull(Me.tableT264.D010_更新日Column)
            End Function

            Public Sub SetD010_更新日Null()
                Me(Me.tableT264.D010_更新日Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI010_修正Null() As Boolean
                Return Me.IsNull(Me.tableT264.I010_修正Column)
            End Function

            Public Sub SetI010_修正Null()
                Me(Me.tableT264.I010_修正Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA004_経費区分標準IDNull() As Boolean
                Return Me.IsNull(Me.tableT264.A004_経費区分標準IDColumn)
            End Function

            Public Sub SetA004_経費区分標準IDNull()
                Me(Me.tableT264.A004_経費区分標準IDColumn) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T264RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T264Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T264Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T264Row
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

        Public Delegate Sub T266RowChangeEventHandler(ByVal sender As Object, ByVal e As T266RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T266DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T266Row)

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
                Me.TableName = "T266"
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

            Default Public ReadOnly Property Item(ByVal index As Integer) As T266Row
                Get
                    Return CType(Me.Rows(index), T266Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T266Row) Implements Global.System.Collections.Generic.IEnumerable(Of T266Row).GetEnumerator
                Return Me.Rows.Cast(Of T266Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T266RowChanging As T266RowChangeEventHandler
            Public Event T266RowChanged As T266RowChangeEventHandler
            Public Event T266RowDeleting As T266RowChangeEventHandler
            Public Event T266RowDeleted As T266RowChangeEventHandler

            Public Overloads Sub AddT266Row(ByVal row As T266Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT266Row() As T266Row
                Return CType(Me.NewRow(), T266Row)
            End Function

            Public Sub RemoveT266Row(ByVal row As T266Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T266DataTable = CType(MyBase.Clone(), T266DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T266DataTable()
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
                Return New T266Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T266Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T266RowChanged(Me, New T266RowChangeEvent(CType(e.Row, T266Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T266RowChanging(Me, New T266RowChangeEvent(CType(e.Row, T266Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T266RowDeleted(Me, New T266RowChangeEvent(CType(e.Row, T266Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T266RowDeleting(Me, New T266RowChangeEvent(CType(e.Row, T266Row), e.Action))
            End Sub

        End Class

        Partial Public Class T266Row
            Inherits Global.System.Data.DataRow

            Private tableT266 As T266DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT266 = CType(Me.Table, T266DataTable)
            End Sub

            Public Property A006_区分() As String
                Get
                    Try
                        Return CType(Me(Me.tableT266.A006_区分Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T266' にある列 'A006_区分' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT266.A006_区分Column) = value
                End Set
            End Property

            Public Property A008_Type() As String
                Get
                    Try
                        Return CType(Me(Me.tableT266.A008_TypeColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T266' にある列 'A008_Type' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT266.A008_TypeColumn) = value
                End Set
            End Property

            Public Property A010_経費区分ID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT266.A010_経費区分IDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T266' にある列 'A010_経費区分ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT266.A010_経費区分IDColumn) = value
                End Set
            End Property

            Public Property L002_親No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT266.L002_親NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T266' にある列 'L002_親No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT266.L002_親NoColumn) = value
                End Set
            End Property

            Public Property M010_階層名() As String
                Get
                    Try
                        Return CType(Me(Me.tableT266.M010_階層名Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T266' にある列 'M010_階層名' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT266.M010_階層名Column) = value
                End Set
            End Property

            Public Property A007_標準ユーザー() As String
                Get
                    Try
                        Return CType(Me(Me.tableT266.A007_標準ユーザーColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T266' にある列 'A007_標準ユーザー' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT266.A007_標準ユーザーColumn) = value
                End Set
            End Property

            Public Property L003_行() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT266.L003_行Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T266' にある列 'L003_行' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT266.L003_行Column) = value
                End Set
            End Property

            Public Property L001_カウントNo() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT266.L001_カウントNoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T266' にある列 'L001_カウントNo' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT266.L001_カウントNoColumn) = value
                End Set
            End Property

            Public Function IsA006_区分Null() As Boolean
                Return Me.IsNull(Me.tableT266.A006_区分Column)
            End Function

            Public Sub SetA006_区分Null()
                Me(Me.tableT266.A006_区分Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA008_TypeNull() As Boolean
                Return Me.IsNull(Me.tableT266.A008_TypeColumn)
            End Function

            Public Sub SetA008_TypeNull()
                Me(Me.tableT266.A008_TypeColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA010_経費区分IDNull() As Boolean
                Return Me.IsNull(Me.tableT266.A010_経費区分IDColumn)
            End Function

            Public Sub SetA010_経費区分IDNull()
                Me(Me.tableT266.A010_経費区分IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL002_親NoNull() As Boolean
                Return Me.IsNull(Me.tableT266.L002_親NoColumn)
            End Function

            Public Sub SetL002_親NoNull()
                Me(Me.tableT266.L002_親NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM010_階層名Null() As Boolean
                Return Me.IsNull(Me.tableT266.M010_階層名Column)
            End Function

            Public Sub SetM010_階層名Null()
                Me(Me.tableT266.M010_階層名Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA007_標準ユーザーNull() As Boolean
                Return Me.IsNull(Me.tableT266.A007_標準ユーザーColumn)
            End Function

            Public Sub SetA007_標準ユーザーNull()
                Me(Me.tableT266.A007_標準ユーザーColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL003_行Null() As Boolean
                Return Me.IsNull(Me.tableT266.L003_行Column)
            End Function

            Public Sub SetL003_行Null()
                Me(Me.tableT266.L003_行Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL001_カウントNoNull() As Boolean
                Return Me.IsNull(Me.tableT266.L001_カウントNoColumn)
            End Function

            Public Sub SetL001_カウントNoNull()
                Me(Me.tableT266.L001_カウントNoColumn) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T266RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T266Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T266Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T266Row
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

        Public Delegate Sub T280RowChangeEventHandler(ByVal sender As Object, ByVal e As T280RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T280DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T280Row)

            Private columnA004_出力帳票ユーザーID As Global.System.Data.DataColumn
            Private columnD000_運用開始年月 As Global.System.Data.DataColumn
            Private columnD001_有効終了年月 As Global.System.Data.DataColumn
            Private columnM900_M_予備1 As Global.System.Data.DataColumn
            Private columnA000_帳票パターンカウントID As Global.System.Data.DataColumn
            Private columnA001_帳票標準ID As Global.System.Data.DataColumn
            Private columnA011_名称 As Global.System.Data.DataColumn
            Private columnL000_設計書No As Global.System.Data.DataColumn
            Private columnL003_行No As Global.System.Data.DataColumn
            Private columnM010_備考 As Global.System.Data.DataColumn
            Private columnA004_出力帳票標準ID As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T280"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property A004_出力帳票ユーザーIDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA004_出力帳票ユーザーID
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

            Public ReadOnly Property A004_出力帳票標準IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA004_出力帳票標準ID
                End Get
            End Property

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As T280Row
                Get
                    Return CType(Me.Rows(index), T280Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T280Row) Implements Global.System.Collections.Generic.IEnumerable(Of T280Row).GetEnumerator
                Return Me.Rows.Cast(Of T280Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T280RowChanging As T280RowChangeEventHandler
            Public Event T280RowChanged As T280RowChangeEventHandler
            Public Event T280RowDeleting As T280RowChangeEventHandler
            Public Event T280RowDeleted As T280RowChangeEventHandler

            Public Overloads Sub AddT280Row(ByVal row As T280Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT280Row() As T280Row
                Return CType(Me.NewRow(), T280Row)
            End Function

            Public Sub RemoveT280Row(ByVal row As T280Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T280DataTable = CType(MyBase.Clone(), T280DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T280DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnA004_出力帳票ユーザーID = MyBase.Columns("A004_出力帳票ユーザーID")
                Me.columnD000_運用開始年月 = MyBase.Columns("D000_運用開始年月")
                Me.columnD001_有効終了年月 = MyBase.Columns("D001_有効終了年月")
                Me.columnM900_M_予備1 = MyBase.Columns("M900_M_予備1")
                Me.columnA000_帳票パターンカウントID = MyBase.Columns("A000_帳票パターンカウントID")
                Me.columnA001_帳票標準ID = MyBase.Columns("A001_帳票標準ID")
                Me.columnA011_名称 = MyBase.Columns("A011_名称")
                Me.columnL000_設計書No = MyBase.Columns("L000_設計書No")
                Me.columnL003_行No = MyBase.Columns("L003_行No")
                Me.columnM010_備考 = MyBase.Columns("M010_備考")
                Me.columnA004_出力帳票標準ID = MyBase.Columns("A004_出力帳票標準ID")
            End Sub

            Private Sub InitClass()
                Me.columnA004_出力帳票ユーザーID = New Global.System.Data.DataColumn("A004_出力帳票ユーザーID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA004_出力帳票ユーザーID)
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
                Me.columnA004_出力帳票標準ID = New Global.System.Data.DataColumn("A004_出力帳票標準ID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA004_出力帳票標準ID)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T280Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T280Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T280RowChanged(Me, New T280RowChangeEvent(CType(e.Row, T280Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T280RowChanging(Me, New T280RowChangeEvent(CType(e.Row, T280Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T280RowDeleted(Me, New T280RowChangeEvent(CType(e.Row, T280Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T280RowDeleting(Me, New T280RowChangeEvent(CType(e.Row, T280Row), e.Action))
            End Sub

        End Class

        Partial Public Class T280Row
            Inherits Global.System.Data.DataRow

            Private tableT280 As T280DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT280 = CType(Me.Table, T280DataTable)
            End Sub

            Public Property A004_出力帳票ユーザーID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT280.A004_出力帳票ユーザーIDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T280' にある列 'A004_出力帳票ユーザーID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT280.A004_出力帳票ユーザーIDColumn) = value
                End Set
            End Property

            Public Property D000_運用開始年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT280.D000_運用開始年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T280' にある列 'D000_運用開始年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT280.D000_運用開始年月Column) = value
                End Set
            End Property

            Public Property D001_有効終了年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT280.D001_有効終了年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T280' にある列 'D001_有効終了年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT280.D001_有効終了年月Column) = value
                End Set
            End Property

            Public Property M900_M_予備1() As String
                Get
                    Try
                        Return CType(Me(Me.tableT280.M900_M_予備1Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T280' にある列 'M900_M_予備1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT280.M900_M_予備1Column) = value
                End Set
            End Property

            Public Property A000_帳票パターンカウントID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT280.A000_帳票パターンカウントIDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T280' にある列 'A000_帳票パターンカウントID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT280.A000_帳票パターンカウントIDColumn) = value
                End Set
            End Property

            Public Property A001_帳票標準ID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT280.A001_帳票標準IDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T280' にある列 'A001_帳票標準ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT280.A001_帳票標準IDColumn) = value
                End Set
            End Property

            Public Property A011_名称() As String
                Get
                    Try
                        Return CType(Me(Me.tableT280.A011_名称Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T280' にある列 'A011_名称' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT280.A011_名称Column) = value
                End Set
            End Property

            Public Property L000_設計書No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT280.L000_設計書NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T280' にある列 'L000_設計書No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT280.L000_設計書NoColumn) = value
                End Set
            End Property

            Public Property L003_行No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT280.L003_行NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T280' にある列 'L003_行No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT280.L003_行NoColumn) = value
                End Set
            End Property

            Public Property M010_備考() As String
                Get
                    Try
                        Return CType(Me(Me.tableT280.M010_備考Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T280' にある列 'M010_備考' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT280.M010_備考Column) = value
                End Set
            End Property

            Public Property A004_出力帳票標準ID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT280.A004_出力帳票標準IDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T280' にある列 'A004_出力帳票標準ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT280.A004_出力帳票標準IDColumn) = value
                End Set
            End Property

            Public Function IsA004_出力帳票ユーザーIDNull() As Boolean
                Return Me.IsNull(Me.tableT280.A004_出力帳票ユーザーIDColumn)
            End Function

            Public Sub SetA004_出力帳票ユーザーIDNull()
                Me(Me.tableT280.A004_出力帳票ユーザーIDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD000_運用開始年月Null() As Boolean
                Return Me.IsNull(Me.tableT280.D000_運用開始年月Column)
            End Function

            Public Sub SetD000_運用開始年月Null()
                Me(Me.tableT280.D000_運用開始年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD001_有効終了年月Null() As Boolean
                Return Me.IsNull(Me.tableT280.D001_有効終了年月Column)
            End Function

            Public Sub SetD001_有効終了年月Null()
                Me(Me.tableT280.D001_有効終了年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM900_M_予備1Null() As Boolean
                Return Me.IsNull(Me.tableT280.M900_M_予備1Column)
            End Function

            Public Sub SetM900_M_予備1Null()
                Me(Me.tableT280.M900_M_予備1Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA000_帳票パターンカウントIDNull() As Boolean
                Return Me.IsNull(Me.tableT280.A000_帳票パターンカウントIDColumn)
            End Function

            Public Sub SetA000_帳票パターンカウントIDNull()
                Me(Me.tableT280.A000_帳票パターンカウントIDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA001_帳票標準IDNull() As Boolean
                Return Me.IsNull(Me.tableT280.A001_帳票標準IDColumn)
            End Function

            Public Sub SetA001_帳票標準IDNull()
                Me(Me.tableT280.A001_帳票標準IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA011_名称Null() As Boolean
                Return Me.IsNull(Me.tableT280.A011_名称Column)
            End Function

            Public Sub SetA011_名称Null()
                Me(Me.tableT280.A011_名称Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL000_設計書NoNull() As Boolean
                Return Me.IsNull(Me.tableT280.L000_設計書NoColumn)
            End Function

            Public Sub SetL000_設計書NoNull()
                Me(Me.tableT280.L000_設計書NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL003_行NoNull() As Boolean
                Return Me.IsNull(Me.tableT280.L003_行NoColumn)
            End Function

            Public Sub SetL003_行NoNull()
                Me(Me.tableT280.L003_行NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM010_備考Null() As Boolean
                Return Me.IsNull(Me.tableT280.M010_備考Column)
            End Function

            Public Sub SetM010_備考Null()
                Me(Me.tableT280.M010_備考Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA004_出力帳票標準IDNull() As Boolean
                Return Me.IsNull(Me.tableT280.A004_出力帳票標準IDColumn)
            End Function

            Public Sub SetA004_出力帳票標準IDNull()
                Me(Me.tableT280.A004_出力帳票標準IDColumn) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T280RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T280Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T280Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T280Row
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

        Public Delegate Sub T282RowChangeEventHandler(ByVal sender As Object, ByVal e As T282RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T282DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T282Row)

            Private columnE010_テンプレート１ As Global.System.Data.DataColumn
            Private columnE011_テンプレート２ As Global.System.Data.DataColumn
            Private columnE012_テンプレート３ As Global.System.Data.DataColumn
            Private columnE013_テンプレート４ As Global.System.Data.DataColumn
            Private columnM010_計算式 As Global.System.Data.DataColumn
            Private columnT282_A003_テンプレートコード As Global.System.Data.DataColumn
            Private columnT282_L000_テンプレートID As Global.System.Data.DataColumn
            Private columnT282_M010_パターンID As Global.System.Data.DataColumn
            Private columnT182_A003_テンプレートコード As Global.System.Data.DataColumn
            Private columnT182_L000_テンプレートID As Global.System.Data.DataColumn
            Private columnT182_M010_パターンID As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T282"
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

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As T282Row
                Get
                    Return CType(Me.Rows(index), T282Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T282Row) Implements Global.System.Collections.Generic.IEnumerable(Of T282Row).GetEnumerator
                Return Me.Rows.Cast(Of T282Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T282RowChanging As T282RowChangeEventHandler
            Public Event T282RowChanged As T282RowChangeEventHandler
            Public Event T282RowDeleting As T282RowChangeEventHandler
            Public Event T282RowDeleted As T282RowChangeEventHandler

            Public Overloads Sub AddT282Row(ByVal row As T282Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT282Row() As T282Row
                Return CType(Me.NewRow(), T282Row)
            End Function

            Public Sub RemoveT282Row(ByVal row As T282Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T282DataTable = CType(MyBase.Clone(), T282DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T282DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnE010_テンプレート１ = MyBase.Columns("E010_テンプレート１")
                Me.columnE011_テンプレート２ = MyBase.Columns("E011_テンプレート２")
                Me.columnE012_テンプレート３ = MyBase.Columns("E012_テンプレート３")
                Me.columnE013_テンプレート４ = MyBase.Columns("E013_テンプレート４")
                Me.columnM010_計算式 = MyBase.Columns("M010_計算式")
                Me.columnT282_A003_テンプレートコード = MyBase.Columns("T282_A003_テンプレートコード")
                Me.columnT282_L000_テンプレートID = MyBase.Columns("T282_L000_テンプレートID")
                Me.columnT282_M010_パターンID = MyBase.Columns("T282_M010_パターンID")
                Me.columnT182_A003_テンプレートコード = MyBase.Columns("T182_A003_テンプレートコード")
                Me.columnT182_L000_テンプレートID = MyBase.Columns("T182_L000_テンプレートID")
                Me.columnT182_M010_パターンID = MyBase.Columns("T182_M010_パターンID")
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
                Me.columnT282_A003_テンプレートコード = New Global.System.Data.DataColumn("T282_A003_テンプレートコード", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnT282_A003_テンプレートコード)
                Me.columnT282_L000_テンプレートID = New Global.System.Data.DataColumn("T282_L000_テンプレートID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnT282_L000_テンプレートID)
                Me.columnT282_M010_パターンID = New Global.System.Data.DataColumn("T282_M010_パターンID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnT282_M010_パターンID)
                Me.columnT182_A003_テンプレートコード = New Global.System.Data.DataColumn("T182_A003_テンプレートコード", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnT182_A003_テンプレートコード)
                Me.columnT182_L000_テンプレートID = New Global.System.Data.DataColumn("T182_L000_テンプレートID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnT182_L000_テンプレートID)
                Me.columnT182_M010_パターンID = New Global.System.Data.DataColumn("T182_M010_パターンID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnT182_M010_パターンID)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T282Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T282Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T282RowChanged(Me, New T282RowChangeEvent(CType(e.Row, T282Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T282RowChanging(Me, New T282RowChangeEvent(CType(e.Row, T282Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T282RowDeleted(Me, New T282RowChangeEvent(CType(e.Row, T282Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T282RowDeleting(Me, New T282RowChangeEvent(CType(e.Row, T282Row), e.Action))
            End Sub

        End Class

        Partial Public Class T282Row
            Inherits Global.System.Data.DataRow

            Private tableT282 As T282DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT282 = CType(Me.Table, T282DataTable)
            End Sub

            Public Property E010_テンプレート１() As Object
                Get
                    Try
                        Return CType(Me(Me.tableT282.E010_テンプレート１Column), Object)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T282' にある列 'E010_テンプレート１' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Object)
                    Me(Me.tableT282.E010_テンプレート１Column) = value
                End Set
            End Property

            Public Property E011_テンプレート２() As Object
                Get
                    Try
                        Return CType(Me(Me.tableT282.E011_テンプレート２Column), Object)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T282' にある列 'E011_テンプレート２' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Object)
                    Me(Me.tableT282.E011_テンプレート２Column) = value
                End Set
            End Property

            Public Property E012_テンプレート３() As Object
                Get
                    Try
                        Return CType(Me(Me.tableT282.E012_テンプレート３Column), Object)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T282' にある列 'E012_テンプレート３' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Object)
                    Me(Me.tableT282.E012_テンプレート３Column) = value
                End Set
            End Property

            Public Property E013_テンプレート４() As Object
                Get
                    Try
                        Return CType(Me(Me.tableT282.E013_テンプレート４Column), Object)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T282' にある列 'E013_テンプレート４' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Object)
                    Me(Me.tableT282.E013_テンプレート４Column) = value
                End Set
            End Property

            Public Property M010_計算式() As String
                Get
                    Try
                        Return CType(Me(Me.tableT282.M010_計算式Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T282' にある列 'M010_計算式' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT282.M010_計算式Column) = value
                End Set
            End Property

            Public Property T282_A003_テンプレートコード() As String
                Get
                    Try
                        Return CType(Me(Me.tableT282.T282_A003_テンプレートコードColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T282' にある列 'T282_A003_テンプレートコード' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT282.T282_A003_テンプレートコードColumn) = value
                End Set
            End Property

            Public Property T282_L000_テンプレートID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT282.T282_L000_テンプレートIDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T282' にある列 'T282_L000_テンプレートID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT282.T282_L000_テンプレートIDColumn) = value
                End Set
            End Property

            Public Property T282_M010_パターンID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT282.T282_M010_パターンIDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T282' にある列 'T282_M010_パターンID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT282.T282_M010_パターンIDColumn) = value
                End Set
            End Property

            Public Property T182_A003_テンプレートコード() As String
                Get
                    Try
                        Return CType(Me(Me.tableT282.T182_A003_テンプレートコードColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T282' にある列 'T182_A003_テンプレートコード' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT282.T182_A003_テンプレートコードColumn) = value
                End Set
            End Property

            Public Property T182_L000_テンプレートID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT282.T182_L000_テンプレートIDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T282' にある列 'T182_L000_テンプレートID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT282.T182_L000_テンプレートIDColumn) = value
                End Set
            End Property

            Public Property T182_M010_パターンID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT282.T182_M010_パターンIDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T282' にある列 'T182_M010_パターンID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT282.T182_M010_パターンIDColumn) = value
                End Set
            End Property

            Public Function IsE010_テンプレート１Null() As Boolean
                Return Me.IsNull(Me.tableT282.E010_テンプレート１Column)
            End Function

            Public Sub SetE010_テンプレート１Null()
                Me(Me.tableT282.E010_テンプレート１Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsE011_テンプレート２Null() As Boolean
                Return Me.IsNull(Me.tableT282.E011_テンプレート２Column)
            End Function

            Public Sub SetE011_テンプレート２Null()
                Me(Me.tableT282.E011_テンプレート２Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsE012_テンプレート３Null() As Boolean
                Return Me.IsNull(Me.tableT282.E012_テンプレート３Column)
            End Function

            Public Sub SetE012_テンプレート３Null()
                Me(Me.tableT282.E012_テンプレート３Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsE013_テンプレート４Null() As Boolean
                Return Me.IsNull(Me.tableT282.E013_テンプレート４Column)
            End Function

            Public Sub SetE013_テンプレート４Null()
                Me(Me.tableT282.E013_テンプレート４Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM010_計算式Null() As Boolean
                Return Me.IsNull(Me.tableT282.M010_計算式Column)
            End Function

            Public Sub SetM010_計算式Null()
                Me(Me.tableT282.M010_計算式Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsT282_A003_テンプレートコードNull() As Boolean
                Return Me.IsNull(Me.tableT282.T282_A003_テンプレートコードColumn)
            End Function

            Public Sub SetT282_A003_テンプレートコードNull()
                Me(Me.tableT282.T282_A003_テンプレートコードColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsT282_L000_テンプレートIDNull() As Boolean
                Return Me.IsNull(Me.tableT282.T282_L000_テンプレートIDColumn)
            End Function

            Public Sub SetT282_L000_テンプレートIDNull()
                Me(Me.tableT282.T282_L000_テンプレートIDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsT282_M010_パターンIDNull() As Boolean
                Return Me.IsNull(Me.tableT282.T282_M010_パターンIDColumn)
            End Function

            Public Sub SetT282_M010_パターンIDNull()
                Me(Me.tableT282.T282_M010_パターンIDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsT182_A003_テンプレートコードNull() As Boolean
                Return Me.IsNull(Me.tableT282.T182_A003_テンプレートコードColumn)
            End Function

            Public Sub SetT182_A003_テンプレートコードNull()
                Me(Me.tableT282.T182_A003_テンプレートコードColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsT182_L000_テンプレートIDNull() As Boolean
                Return Me.IsNull(Me.tableT282.T182_L000_テンプレートIDColumn)
            End Function

            Public Sub SetT182_L000_テンプレートIDNull()
                Me(Me.tableT282.T182_L000_テンプレートIDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsT182_M010_パターンIDNull() As Boolean
                Return Me.IsNull(Me.tableT282.T182_M010_パターンIDColumn)
            End Function

            Public Sub SetT182_M010_パターンIDNull()
                Me(Me.tableT282.T182_M010_パターンIDColumn) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T282RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T282Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T282Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T282Row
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

        Public Delegate Sub T284RowChangeEventHandler(ByVal sender As Object, ByVal e As T284RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T284DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T284Row)

            Private columnA004_出力帳票ユーザーID As Global.System.Data.DataColumn
            Private columnA011_名称 As Global.System.Data.DataColumn
            Private columnA004_出力帳票標準ID As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "T284"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property A004_出力帳票ユーザーIDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA004_出力帳票ユーザーID
                End Get
            End Property

            Public ReadOnly Property A011_名称Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA011_名称
                End Get
            End Property

            Public ReadOnly Property A004_出力帳票標準IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA004_出力帳票標準ID
                End Get
            End Property

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As T284Row
                Get
                    Return CType(Me.Rows(index), T284Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T284Row) Implements Global.System.Collections.Generic.IEnumerable(Of T284Row).GetEnumerator
                Return Me.Rows.Cast(Of T284Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T284RowChanging As T284RowChangeEventHandler
            Public Event T284RowChanged As T284RowChangeEventHandler
            Public Event T284RowDeleting As T284RowChangeEventHandler
            Public Event T284RowDeleted As T284RowChangeEventHandler

            Public Overloads Sub AddT284Row(ByVal row As T284Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT284Row() As T284Row
                Return CType(Me.NewRow(), T284Row)
            End Function

            Public Sub RemoveT284Row(ByVal row As T284Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T284DataTable = CType(MyBase.Clone(), T284DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T284DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnA004_出力帳票ユーザーID = MyBase.Columns("A004_出力帳票ユーザーID")
                Me.columnA011_名称 = MyBase.Columns("A011_名称")
                Me.columnA004_出力帳票標準ID = MyBase.Columns("A004_出力帳票標準ID")
            End Sub

            Private Sub InitClass()
                Me.columnA004_出力帳票ユーザーID = New Global.System.Data.DataColumn("A004_出力帳票ユーザーID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA004_出力帳票ユーザーID)
                Me.columnA011_名称 = New Global.System.Data.DataColumn("A011_名称", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA011_名称)
                Me.columnA004_出力帳票標準ID = New Global.System.Data.DataColumn("A004_出力帳票標準ID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA004_出力帳票標準ID)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T284Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T284Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T284RowChanged(Me, New T284RowChangeEvent(CType(e.Row, T284Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T284RowChanging(Me, New T284RowChangeEvent(CType(e.Row, T284Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T284RowDeleted(Me, New T284RowChangeEvent(CType(e.Row, T284Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T284RowDeleting(Me, New T284RowChangeEvent(CType(e.Row, T284Row), e.Action))
            End Sub

        End Class

        Partial Public Class T284Row
            Inherits Global.System.Data.DataRow

            Private tableT284 As T284DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT284 = CType(Me.Table, T284DataTable)
            End Sub

            Public Property A004_出力帳票ユーザーID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT284.A004_出力帳票ユーザーIDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T284' にある列 'A004_出力帳票ユーザーID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT284.A004_出力帳票ユーザーIDColumn) = value
                End Set
            End Property

            Public Property A011_名称() As String
                Get
                    Try
                        Return CType(Me(Me.tableT284.A011_名称Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T284' にある列 'A011_名称' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT284.A011_名称Column) = value
                End Set
            End Property

            Public Property A004_出力帳票標準ID() As String
                Get
                    Try
                        Return CType(Me(Me.tableT284.A004_出力帳票標準IDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T284' にある列 'A004_出力帳票標準ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT284.A004_出力帳票標準IDColumn) = value
                End Set
            End Property

            Public Function IsA004_出力帳票ユーザーIDNull() As Boolean
                Return Me.IsNull(Me.tableT284.A004_出力帳票ユーザーIDColumn)
            End Function

            Public Sub SetA004_出力帳票ユーザーIDNull()
                Me(Me.tableT284.A004_出力帳票ユーザーIDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA011_名称Null() As Boolean
                Return Me.IsNull(Me.tableT284.A011_名称Column)
            End Function

            Public Sub SetA011_名称Null()
                Me(Me.tableT284.A011_名称Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA004_出力帳票標準IDNull() As Boolean
                Return Me.IsNull(Me.tableT284.A004_出力帳票標準IDColumn)
            End Function

            Public Sub SetA004_出力帳票標準IDNull()
                Me(Me.tableT284.A004_出力帳票標準IDColumn) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T284RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T284Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T284Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T284Row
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

        Public Delegate Sub T224RowChangeEventHandler(ByVal sender As Object, ByVal e As T224RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T224DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T224Row)


            Public Sub New()
                MyBase.New()
                Me.TableName = "T224"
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

            Default Public ReadOnly Property Item(ByVal index As Integer) As T224Row
                Get
                    Return CType(Me.Rows(index), T224Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T224Row) Implements Global.System.Collections.Generic.IEnumerable(Of T224Row).GetEnumerator
                Return Me.Rows.Cast(Of T224Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T224RowChanging As T224RowChangeEventHandler
            Public Event T224RowChanged As T224RowChangeEventHandler
            Public Event T224RowDeleting As T224RowChangeEventHandler
            Public Event T224RowDeleted As T224RowChangeEventHandler

            Public Overloads Sub AddT224Row(ByVal row As T224Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT224Row() As T224Row
                Return CType(Me.NewRow(), T224Row)
            End Function

            Public Sub RemoveT224Row(ByVal row As T224Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T224DataTable = CType(MyBase.Clone(), T224DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T224DataTable()
            End Function

            Friend Sub InitVars()
            End Sub

            Private Sub InitClass()
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New T224Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T224Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T224RowChanged(Me, New T224RowChangeEvent(CType(e.Row, T224Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T224RowChanging(Me, New T224RowChangeEvent(CType(e.Row, T224Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T224RowDeleted(Me, New T224RowChangeEvent(CType(e.Row, T224Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T224RowDeleting(Me, New T224RowChangeEvent(CType(e.Row, T224Row), e.Action))
            End Sub

        End Class

        Partial Public Class T224Row
            Inherits Global.System.Data.DataRow

            Private tableT224 As T224DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT224 = CType(Me.Table, T224DataTable)
            End Sub

        End Class

        Public Class T224RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T224Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T224Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T224Row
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

        Public Delegate Sub T226RowChangeEventHandler(ByVal sender As Object, ByVal e As T226RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class T226DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of T226Row)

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
                Me.TableName = "T226"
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

            Default Public ReadOnly Property Item(ByVal index As Integer) As T226Row
                Get
                    Return CType(Me.Rows(index), T226Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of T226Row) Implements Global.System.Collections.Generic.IEnumerable(Of T226Row).GetEnumerator
                Return Me.Rows.Cast(Of T226Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event T226RowChanging As T226RowChangeEventHandler
            Public Event T226RowChanged As T226RowChangeEventHandler
            Public Event T226RowDeleting As T226RowChangeEventHandler
            Public Event T226RowDeleted As T226RowChangeEventHandler

            Public Overloads Sub AddT226Row(ByVal row As T226Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewT226Row() As T226Row
                Return CType(Me.NewRow(), T226Row)
            End Function

            Public Sub RemoveT226Row(ByVal row As T226Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As T226DataTable = CType(MyBase.Clone(), T226DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New T226DataTable()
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
                Return New T226Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(T226Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent T226RowChanged(Me, New T226RowChangeEvent(CType(e.Row, T226Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent T226RowChanging(Me, New T226RowChangeEvent(CType(e.Row, T226Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent T226RowDeleted(Me, New T226RowChangeEvent(CType(e.Row, T226Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent T226RowDeleting(Me, New T226RowChangeEvent(CType(e.Row, T226Row), e.Action))
            End Sub

        End Class

        Partial Public Class T226Row
            Inherits Global.System.Data.DataRow

            Private tableT226 As T226DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableT226 = CType(Me.Table, T226DataTable)
            End Sub

            Public Property L000_設計書No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT226.L000_設計書NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T226' にある列 'L000_設計書No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT226.L000_設計書NoColumn) = value
                End Set
            End Property

            Public Property L001_カウントNo() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT226.L001_カウントNoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T226' にある列 'L001_カウントNo' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT226.L001_カウントNoColumn) = value
                End Set
            End Property

            Public Property L003_行() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT226.L003_行Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T226' にある列 'L003_行' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT226.L003_行Column) = value
                End Set
            End Property

            Public Property L004_0階層1明細() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT226.L004_0階層1明細Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T226' にある列 'L004_0階層1明細' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT226.L004_0階層1明細Column) = value
                End Set
            End Property

            Public Property D000_運用開始年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT226.D000_運用開始年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T226' にある列 'D000_運用開始年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT226.D000_運用開始年月Column) = value
                End Set
            End Property

            Public Property D001_有効終了年月() As Date
                Get
                    Try
                        Return CType(Me(Me.tableT226.D001_有効終了年月Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T226' にある列 'D001_有効終了年月' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableT226.D001_有効終了年月Column) = value
                End Set
            End Property

            Public Property M010_階層名() As String
                Get
                    Try
                        Return CType(Me(Me.tableT226.M010_階層名Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T226' にある列 'M010_階層名' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableT226.M010_階層名Column) = value
                End Set
            End Property

            Public Property L002_親No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableT226.L002_親NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'T226' にある列 'L002_親No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableT226.L002_親NoColumn) = value
                End Set
            End Property

            Public Function IsL000_設計書NoNull() As Boolean
                Return Me.IsNull(Me.tableT226.L000_設計書NoColumn)
            End Function

            Public Sub SetL000_設計書NoNull()
                Me(Me.tableT226.L000_設計書NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL001_カウントNoNull() As Boolean
                Return Me.IsNull(Me.tableT226.L001_カウントNoColumn)
            End Function

            Public Sub SetL001_カウントNoNull()
                Me(Me.tableT226.L001_カウントNoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL003_行Null() As Boolean
                Return Me.IsNull(Me.tableT226.L003_行Column)
            End Function

            Public Sub SetL003_行Null()
                Me(Me.tableT226.L003_行Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL004_0階層1明細Null() As Boolean
                Return Me.IsNull(Me.tableT226.L004_0階層1明細Column)
            End Function

            Public Sub SetL004_0階層1明細Null()
                Me(Me.tableT226.L004_0階層1明細Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD000_運用開始年月Null() As Boolean
                Return Me.IsNull(Me.tableT226.D000_運用開始年月Column)
            End Function

            Public Sub SetD000_運用開始年月Null()
                Me(Me.tableT226.D000_運用開始年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD001_有効終了年月Null() As Boolean
                Return Me.IsNull(Me.tableT226.D001_有効終了年月Column)
            End Function

            Public Sub SetD001_有効終了年月Null()
                Me(Me.tableT226.D001_有効終了年月Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM010_階層名Null() As Boolean
                Return Me.IsNull(Me.tableT226.M010_階層名Column)
            End Function

            Public Sub SetM010_階層名Null()
                Me(Me.tableT226.M010_階層名Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL002_親NoNull() As Boolean
                Return Me.IsNull(Me.tableT226.L002_親NoColumn)
            End Function

            Public Sub SetL002_親NoNull()
                Me(Me.tableT226.L002_親NoColumn) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class T226RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As T226Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As T226Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As T226Row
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
