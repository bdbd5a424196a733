' Typed DataSet DataSet_Sagyo: the tables, columns and members the program uses (plain form of a
' Visual Studio typed DataSet). Filled and saved through DataManager_* (System.Data.OleDb).
Namespace H2Classes.Model

    <Global.System.Serializable(), Global.System.ComponentModel.DesignerCategoryAttribute("code")>
    Partial Public Class DataSet_Sagyo
        Inherits Global.System.Data.DataSet

        Private tableU000 As U000DataTable
        Private tableU030 As U030DataTable
        Private tableU031 As U031DataTable
        Private tableU040 As U040DataTable
        Private tableU041 As U041DataTable
        Private tableU042 As U042DataTable
        Private tableU090 As U090DataTable

        Public Sub New()
            MyBase.New()
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        Public ReadOnly Property U000() As U000DataTable
            Get
                Return Me.tableU000
            End Get
        End Property

        Public ReadOnly Property U030() As U030DataTable
            Get
                Return Me.tableU030
            End Get
        End Property

        Public ReadOnly Property U031() As U031DataTable
            Get
                Return Me.tableU031
            End Get
        End Property

        Public ReadOnly Property U040() As U040DataTable
            Get
                Return Me.tableU040
            End Get
        End Property

        Public ReadOnly Property U041() As U041DataTable
            Get
                Return Me.tableU041
            End Get
        End Property

        Public ReadOnly Property U042() As U042DataTable
            Get
                Return Me.tableU042
            End Get
        End Property

        Public ReadOnly Property U090() As U090DataTable
            Get
                Return Me.tableU090
            End Get
        End Property

        Public Overrides Function Clone() As Global.System.Data.DataSet
            Dim cln As DataSet_Sagyo = CType(MyBase.Clone(), DataSet_Sagyo)
            cln.InitVars()
            Return cln
        End Function

        Protected Overrides Sub InitializeDerivedDataSet()
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        Friend Sub InitVars()
            Me.tableU000 = CType(MyBase.Tables("U000"), U000DataTable)
            If Me.tableU000 IsNot Nothing Then Me.tableU000.InitVars()
            Me.tableU030 = CType(MyBase.Tables("U030"), U030DataTable)
            If Me.tableU030 IsNot Nothing Then Me.tableU030.InitVars()
            Me.tableU031 = CType(MyBase.Tables("U031"), U031DataTable)
            If Me.tableU031 IsNot Nothing Then Me.tableU031.InitVars()
            Me.tableU040 = CType(MyBase.Tables("U040"), U040DataTable)
            If Me.tableU040 IsNot Nothing Then Me.tableU040.InitVars()
            Me.tableU041 = CType(MyBase.Tables("U041"), U041DataTable)
            If Me.tableU041 IsNot Nothing Then Me.tableU041.InitVars()
            Me.tableU042 = CType(MyBase.Tables("U042"), U042DataTable)
            If Me.tableU042 IsNot Nothing Then Me.tableU042.InitVars()
            Me.tableU090 = CType(MyBase.Tables("U090"), U090DataTable)
            If Me.tableU090 IsNot Nothing Then Me.tableU090.InitVars()
        End Sub

        Private Sub InitClass()
            Me.DataSetName = "DataSet_Sagyo"
            Me.EnforceConstraints = False
            Me.tableU000 = New U000DataTable()
            MyBase.Tables.Add(Me.tableU000)
            Me.tableU030 = New U030DataTable()
            MyBase.Tables.Add(Me.tableU030)
            Me.tableU031 = New U031DataTable()
            MyBase.Tables.Add(Me.tableU031)
            Me.tableU040 = New U040DataTable()
            MyBase.Tables.Add(Me.tableU040)
            Me.tableU041 = New U041DataTable()
            MyBase.Tables.Add(Me.tableU041)
            Me.tableU042 = New U042DataTable()
            MyBase.Tables.Add(Me.tableU042)
            Me.tableU090 = New U090DataTable()
            MyBase.Tables.Add(Me.tableU090)
        End Sub

        Public Delegate Sub U000RowChangeEventHandler(ByVal sender As Object, ByVal e As U000RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class U000DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of U000Row)

            Private columnB000_制御 As Global.System.Data.DataColumn
            Private columnL000_設計書No As Global.System.Data.DataColumn
            Private columnL001_設計書階層積算No As Global.System.Data.DataColumn
            Private columnL002_設計書階層カウントNo As Global.System.Data.DataColumn
            Private columnL004_設計書階層親No As Global.System.Data.DataColumn
            Private columnL003_設計書階層行 As Global.System.Data.DataColumn
            Private columnL005_設計書階引用ID As Global.System.Data.DataColumn
            Private columnL006_設計書新積算_階層ID As Global.System.Data.DataColumn
            Private columnL007_子設計書ID As Global.System.Data.DataColumn
            Private columnL008_孫設計書ID As Global.System.Data.DataColumn
            Private columnI000_設計書新積算_0_追加_1_標準_2_流用_Plus10_分割_変更不可 As Global.System.Data.DataColumn
            Private columnI001_設計書新積算_0_選択可能_1_選択不可_2_必須 As Global.System.Data.DataColumn
            Private columnI006_設計書新積算_0_通常_1_標準_2_ユーザー As Global.System.Data.DataColumn
            Private columnI010_設計書新積算階層条件の有無_0_なし_1_あり As Global.System.Data.DataColumn
            Private columnI011_設計書新積算ﾌﾛｰ図の有無_0_なし_1_あり As Global.System.Data.DataColumn
            Private columnL010_設計書新積算階層条件の明細行 As Global.System.Data.DataColumn
            Private columnM900_M_予備1 As Global.System.Data.DataColumn
            Private columnI011_設計書新積算フロー図の有無_0_なし_1_あり As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "U000"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property B000_制御Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnB000_制御
                End Get
            End Property

            Public ReadOnly Property L000_設計書NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL000_設計書No
                End Get
            End Property

            Public ReadOnly Property L001_設計書階層積算NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL001_設計書階層積算No
                End Get
            End Property

            Public ReadOnly Property L002_設計書階層カウントNoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL002_設計書階層カウントNo
                End Get
            End Property

            Public ReadOnly Property L004_設計書階層親NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL004_設計書階層親No
                End Get
            End Property

            Public ReadOnly Property L003_設計書階層行Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL003_設計書階層行
                End Get
            End Property

            Public ReadOnly Property L005_設計書階引用IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL005_設計書階引用ID
                End Get
            End Property

            Public ReadOnly Property L006_設計書新積算_階層IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL006_設計書新積算_階層ID
                End Get
            End Property

            Public ReadOnly Property L007_子設計書IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL007_子設計書ID
                End Get
            End Property

            Public ReadOnly Property L008_孫設計書IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL008_孫設計書ID
                End Get
            End Property

            Public ReadOnly Property I000_設計書新積算_0_追加_1_標準_2_流用_Plus10_分割_変更不可Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI000_設計書新積算_0_追加_1_標準_2_流用_Plus10_分割_変更不可
                End Get
            End Property

            Public ReadOnly Property I001_設計書新積算_0_選択可能_1_選択不可_2_必須Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI001_設計書新積算_0_選択可能_1_選択不可_2_必須
                End Get
            End Property

            Public ReadOnly Property I006_設計書新積算_0_通常_1_標準_2_ユーザーColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI006_設計書新積算_0_通常_1_標準_2_ユーザー
                End Get
            End Property

            Public ReadOnly Property I010_設計書新積算階層条件の有無_0_なし_1_ありColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI010_設計書新積算階層条件の有無_0_なし_1_あり
                End Get
            End Property

            Public ReadOnly Property I011_設計書新積算ﾌﾛｰ図の有無_0_なし_1_ありColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI011_設計書新積算ﾌﾛｰ図の有無_0_なし_1_あり
                End Get
            End Property

            Public ReadOnly Property L010_設計書新積算階層条件の明細行Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL010_設計書新積算階層条件の明細行
                End Get
            End Property

            Public ReadOnly Property M900_M_予備1Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM900_M_予備1
                End Get
            End Property

            Public ReadOnly Property I011_設計書新積算フロー図の有無_0_なし_1_ありColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI011_設計書新積算フロー図の有無_0_なし_1_あり
                End Get
            End Property

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As U000Row
                Get
                    Return CType(Me.Rows(index), U000Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of U000Row) Implements Global.System.Collections.Generic.IEnumerable(Of U000Row).GetEnumerator
                Return Me.Rows.Cast(Of U000Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event U000RowChanging As U000RowChangeEventHandler
            Public Event U000RowChanged As U000RowChangeEventHandler
            Public Event U000RowDeleting As U000RowChangeEventHandler
            Public Event U000RowDeleted As U000RowChangeEventHandler

            Public Overloads Sub AddU000Row(ByVal row As U000Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewU000Row() As U000Row
                Return CType(Me.NewRow(), U000Row)
            End Function

            Public Sub RemoveU000Row(ByVal row As U000Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As U000DataTable = CType(MyBase.Clone(), U000DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New U000DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnB000_制御 = MyBase.Columns("B000_制御")
                Me.columnL000_設計書No = MyBase.Columns("L000_設計書No")
                Me.columnL001_設計書階層積算No = MyBase.Columns("L001_設計書階層積算No")
                Me.columnL002_設計書階層カウントNo = MyBase.Columns("L002_設計書階層カウントNo")
                Me.columnL004_設計書階層親No = MyBase.Columns("L004_設計書階層親No")
                Me.columnL003_設計書階層行 = MyBase.Columns("L003_設計書階層行")
                Me.columnL005_設計書階引用ID = MyBase.Columns("L005_設計書階引用ID")
                Me.columnL006_設計書新積算_階層ID = MyBase.Columns("L006_設計書新積算_階層ID")
                Me.columnL007_子設計書ID = MyBase.Columns("L007_子設計書ID")
                Me.columnL008_孫設計書ID = MyBase.Columns("L008_孫設計書ID")
                Me.columnI000_設計書新積算_0_追加_1_標準_2_流用_Plus10_分割_変更不可 = MyBase.Columns("I000_設計書新積算_0_追加_1_標準_2_流用_Plus10_分割_変更不可")
                Me.columnI001_設計書新積算_0_選択可能_1_選択不可_2_必須 = MyBase.Columns("I001_設計書新積算_0_選択可能_1_選択不可_2_必須")
                Me.columnI006_設計書新積算_0_通常_1_標準_2_ユーザー = MyBase.Columns("I006_設計書新積算_0_通常_1_標準_2_ユーザー")
                Me.columnI010_設計書新積算階層条件の有無_0_なし_1_あり = MyBase.Columns("I010_設計書新積算階層条件の有無_0_なし_1_あり")
                Me.columnI011_設計書新積算ﾌﾛｰ図の有無_0_なし_1_あり = MyBase.Columns("I011_設計書新積算ﾌﾛｰ図の有無_0_なし_1_あり")
                Me.columnL010_設計書新積算階層条件の明細行 = MyBase.Columns("L010_設計書新積算階層条件の明細行")
                Me.columnM900_M_予備1 = MyBase.Columns("M900_M_予備1")
                Me.columnI011_設計書新積算フロー図の有無_0_なし_1_あり = MyBase.Columns("I011_設計書新積算フロー図の有無_0_なし_1_あり")
            End Sub

            Private Sub InitClass()
                Me.columnB000_制御 = New Global.System.Data.DataColumn("B000_制御", GetType(Global.System.Byte), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnB000_制御)
                Me.columnL000_設計書No = New Global.System.Data.DataColumn("L000_設計書No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL000_設計書No)
                Me.columnL001_設計書階層積算No = New Global.System.Data.DataColumn("L001_設計書階層積算No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL001_設計書階層積算No)
                Me.columnL002_設計書階層カウントNo = New Global.System.Data.DataColumn("L002_設計書階層カウントNo", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL002_設計書階層カウントNo)
                Me.columnL004_設計書階層親No = New Global.System.Data.DataColumn("L004_設計書階層親No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL004_設計書階層親No)
                Me.columnL003_設計書階層行 = New Global.System.Data.DataColumn("L003_設計書階層行", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL003_設計書階層行)
                Me.columnL005_設計書階引用ID = New Global.System.Data.DataColumn("L005_設計書階引用ID", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL005_設計書階引用ID)
                Me.columnL006_設計書新積算_階層ID = New Global.System.Data.DataColumn("L006_設計書新積算_階層ID", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL006_設計書新積算_階層ID)
                Me.columnL007_子設計書ID = New Global.System.Data.DataColumn("L007_子設計書ID", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL007_子設計書ID)
                Me.columnL008_孫設計書ID = New Global.System.Data.DataColumn("L008_孫設計書ID", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL008_孫設計書ID)
                Me.columnI000_設計書新積算_0_追加_1_標準_2_流用_Plus10_分割_変更不可 = New Global.System.Data.DataColumn("I000_設計書新積算_0_追加_1_標準_2_流用_Plus10_分割_変更不可", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI000_設計書新積算_0_追加_1_標準_2_流用_Plus10_分割_変更不可)
                Me.columnI001_設計書新積算_0_選択可能_1_選択不可_2_必須 = New Global.System.Data.DataColumn("I001_設計書新積算_0_選択可能_1_選択不可_2_必須", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI001_設計書新積算_0_選択可能_1_選択不可_2_必須)
                Me.columnI006_設計書新積算_0_通常_1_標準_2_ユーザー = New Global.System.Data.DataColumn("I006_設計書新積算_0_通常_1_標準_2_ユーザー", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI006_設計書新積算_0_通常_1_標準_2_ユーザー)
                Me.columnI010_設計書新積算階層条件の有無_0_なし_1_あり = New Global.System.Data.DataColumn("I010_設計書新積算階層条件の有無_0_なし_1_あり", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI010_設計書新積算階層条件の有無_0_なし_1_あり)
                Me.columnI011_設計書新積算ﾌﾛｰ図の有無_0_なし_1_あり = New Global.System.Data.DataColumn("I011_設計書新積算ﾌﾛｰ図の有無_0_なし_1_あり", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI011_設計書新積算ﾌﾛｰ図の有無_0_なし_1_あり)
                Me.columnL010_設計書新積算階層条件の明細行 = New Global.System.Data.DataColumn("L010_設計書新積算階層条件の明細行", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL010_設計書新積算階層条件の明細行)
                Me.columnM900_M_予備1 = New Global.System.Data.DataColumn("M900_M_予備1", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM900_M_予備1)
                Me.columnI011_設計書新積算フロー図の有無_0_なし_1_あり = New Global.System.Data.DataColumn("I011_設計書新積算フロー図の有無_0_なし_1_あり", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI011_設計書新積算フロー図の有無_0_なし_1_あり)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New U000Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(U000Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent U000RowChanged(Me, New U000RowChangeEvent(CType(e.Row, U000Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent U000RowChanging(Me, New U000RowChangeEvent(CType(e.Row, U000Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent U000RowDeleted(Me, New U000RowChangeEvent(CType(e.Row, U000Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent U000RowDeleting(Me, New U000RowChangeEvent(CType(e.Row, U000Row), e.Action))
            End Sub

        End Class

        Partial Public Class U000Row
            Inherits Global.System.Data.DataRow

            Private tableU000 As U000DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableU000 = CType(Me.Table, U000DataTable)
            End Sub

            Public Property B000_制御() As Byte
                Get
                    Try
                        Return CType(Me(Me.tableU000.B000_制御Column), Byte)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U000' にある列 'B000_制御' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Byte)
                    Me(Me.tableU000.B000_制御Column) = value
                End Set
            End Property

            Public Property L000_設計書No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU000.L000_設計書NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U000' にある列 'L000_設計書No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU000.L000_設計書NoColumn) = value
                End Set
            End Property

            Public Property L001_設計書階層積算No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU000.L001_設計書階層積算NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U000' にある列 'L001_設計書階層積算No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU000.L001_設計書階層積算NoColumn) = value
                End Set
            End Property

            Public Property L002_設計書階層カウントNo() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU000.L002_設計書階層カウントNoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U000' にある列 'L002_設計書階層カウントNo' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU000.L002_設計書階層カウントNoColumn) = value
                End Set
            End Property

            Public Property L004_設計書階層親No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU000.L004_設計書階層親NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U000' にある列 'L004_設計書階層親No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU000.L004_設計書階層親NoColumn) = value
                End Set
            End Property

            Public Property L003_設計書階層行() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU000.L003_設計書階層行Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U000' にある列 'L003_設計書階層行' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU000.L003_設計書階層行Column) = value
                End Set
            End Property

            Public Property L005_設計書階引用ID() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU000.L005_設計書階引用IDColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U000' にある列 'L005_設計書階引用ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU000.L005_設計書階引用IDColumn) = value
                End Set
            End Property

            Public Property L006_設計書新積算_階層ID() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU000.L006_設計書新積算_階層IDColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U000' にある列 'L006_設計書新積算_階層ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU000.L006_設計書新積算_階層IDColumn) = value
                End Set
            End Property

            Public Property L007_子設計書ID() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU000.L007_子設計書IDColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U000' にある列 'L007_子設計書ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU000.L007_子設計書IDColumn) = value
                End Set
            End Property

            Public Property L008_孫設計書ID() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU000.L008_孫設計書IDColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U000' にある列 'L008_孫設計書ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU000.L008_孫設計書IDColumn) = value
                End Set
            End Property

            Public Property I000_設計書新積算_0_追加_1_標準_2_流用_Plus10_分割_変更不可() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU000.I000_設計書新積算_0_追加_1_標準_2_流用_Plus10_分割_変更不可Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U000' にある列 'I000_設計書新積算_0_追加_1_標準_2_流用_Plus10_分割_変更不可' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU000.I000_設計書新積算_0_追加_1_標準_2_流用_Plus10_分割_変更不可Column) = value
                End Set
            End Property

            Public Property I001_設計書新積算_0_選択可能_1_選択不可_2_必須() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU000.I001_設計書新積算_0_選択可能_1_選択不可_2_必須Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U000' にある列 'I001_設計書新積算_0_選択可能_1_選択不可_2_必須' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU000.I001_設計書新積算_0_選択可能_1_選択不可_2_必須Column) = value
                End Set
            End Property

            Public Property I006_設計書新積算_0_通常_1_標準_2_ユーザー() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU000.I006_設計書新積算_0_通常_1_標準_2_ユーザーColumn), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U000' にある列 'I006_設計書新積算_0_通常_1_標準_2_ユーザー' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU000.I006_設計書新積算_0_通常_1_標準_2_ユーザーColumn) = value
                End Set
            End Property

            Public Property I010_設計書新積算階層条件の有無_0_なし_1_あり() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU000.I010_設計書新積算階層条件の有無_0_なし_1_ありColumn), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U000' にある列 'I010_設計書新積算階層条件の有無_0_なし_1_あり' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU000.I010_設計書新積算階層条件の有無_0_なし_1_ありColumn) = value
                End Set
            End Property

            Public Property I011_設計書新積算ﾌﾛｰ図の有無_0_なし_1_あり() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU000.I011_設計書新積算ﾌﾛｰ図の有無_0_なし_1_ありColumn), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U000' にある列 'I011_設計書新積算ﾌﾛｰ図の有無_0_なし_1_あり' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU000.I011_設計書新積算ﾌﾛｰ図の有無_0_なし_1_ありColumn) = value
                End Set
            End Property

            Public Property L010_設計書新積算階層条件の明細行() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU000.L010_設計書新積算階層条件の明細行Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U000' にある列 'L010_設計書新積算階層条件の明細行' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU000.L010_設計書新積算階層条件の明細行Column) = value
                End Set
            End Property

            Public Property M900_M_予備1() As String
                Get
                    Try
                        Return CType(Me(Me.tableU000.M900_M_予備1Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U000' にある列 'M900_M_予備1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU000.M900_M_予備1Column) = value
                End Set
            End Property

            Public Property I011_設計書新積算フロー図の有無_0_なし_1_あり() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU000.I011_設計書新積算フロー図の有無_0_なし_1_ありColumn), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U000' にある列 'I011_設計書新積算フロー図の有無_0_なし_1_あり' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU000.I011_設計書新積算フロー図の有無_0_なし_1_ありColumn) = value
                End Set
            End Property

            Public Function IsB000_制御Null() As Boolean
                Return Me.IsNull(Me.tableU000.B000_制御Column)
            End Function

            Public Sub SetB000_制御Null()
                Me(Me.tableU000.B000_制御Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL000_設計書NoNull() As Boolean
                Return Me.IsNull(Me.tableU000.L000_設計書NoColumn)
            End Function

            Public Sub SetL000_設計書NoNull()
                Me(Me.tableU000.L000_設計書NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL001_設計書階層積算NoNull() As Boolean
                Return Me.IsNull(Me.tableU000.L001_設計書階層積算NoColumn)
            End Function

            Public Sub SetL001_設計書階層積算NoNull()
                Me(Me.tableU000.L001_設計書階層積算NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL002_設計書階層カウントNoNull() As Boolean
                Return Me.IsNull(Me.tableU000.L002_設計書階層カウントNoColumn)
            End Function

            Public Sub SetL002_設計書階層カウントNoNull()
                Me(Me.tableU000.L002_設計書階層カウントNoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL004_設計書階層親NoNull() As Boolean
                Return Me.IsNull(Me.tableU000.L004_設計書階層親NoColumn)
            End Function

            Public Sub SetL004_設計書階層親NoNull()
                Me(Me.tableU000.L004_設計書階層親NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL003_設計書階層行Null() As Boolean
                Return Me.IsNull(Me.tableU000.L003_設計書階層行Column)
            End Function

            Public Sub SetL003_設計書階層行Null()
                Me(Me.tableU000.L003_設計書階層行Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL005_設計書階引用IDNull() As Boolean
                Return Me.IsNull(Me.tableU000.L005_設計書階引用IDColumn)
            End Function

            Public Sub SetL005_設計書階引用IDNull()
                Me(Me.tableU000.L005_設計書階引用IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL006_設計書新積算_階層IDNull() As Boolean
                Return Me.IsNull(Me.tableU000.L006_設計書新積算_階層IDColumn)
            End Function

            Public Sub SetL006_設計書新積算_階層IDNull()
                Me(Me.tableU000.L006_設計書新積算_階層IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL007_子設計書IDNull() As Boolean
                Return Me.IsNull(Me.tableU000.L007_子設計書IDColumn)
            End Function

            Public Sub SetL007_子設計書IDNull()
                Me(Me.tableU000.L007_子設計書IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL008_孫設計書IDNull() As Boolean
                Return Me.IsNull(Me.tableU000.L008_孫設計書IDColumn)
            End Function

            Public Sub SetL008_孫設計書IDNull()
                Me(Me.tableU000.L008_孫設計書IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI000_設計書新積算_0_追加_1_標準_2_流用_Plus10_分割_変更不可Null() As Boolean
                Return Me.IsNull(Me.tableU000.I000_設計書新積算_0_追加_1_標準_2_流用_Plus10_分割_変更不可Column)
            End Function

            Public Sub SetI000_設計書新積算_0_追加_1_標準_2_流用_Plus10_分割_変更不可Null()
                Me(Me.tableU000.I000_設計書新積算_0_追加_1_標準_2_流用_Plus10_分割_変更不可Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI001_設計書新積算_0_選択可能_1_選択不可_2_必須Null() As Boolean
                Return Me.IsNull(Me.tableU000.I001_設計書新積算_0_選択可能_1_選択不可_2_必須Column)
            End Function

            Public Sub SetI001_設計書新積算_0_選択可能_1_選択不可_2_必須Null()
                Me(Me.tableU000.I001_設計書新積算_0_選択可能_1_選択不可_2_必須Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI006_設計書新積算_0_通常_1_標準_2_ユーザーNull() As Boolean
                Return Me.IsNull(Me.tableU000.I006_設計書新積算_0_通常_1_標準_2_ユーザーColumn)
            End Function

            Public Sub SetI006_設計書新積算_0_通常_1_標準_2_ユーザーNull()
                Me(Me.tableU000.I006_設計書新積算_0_通常_1_標準_2_ユーザーColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI010_設計書新積算階層条件の有無_0_なし_1_ありNull() As Boolean
                Return Me.IsNull(Me.tableU000.I010_設計書新積算階層条件の有無_0_なし_1_ありColumn)
            End Function

            Public Sub SetI010_設計書新積算階層条件の有無_0_なし_1_ありNull()
                Me(Me.tableU000.I010_設計書新積算階層条件の有無_0_なし_1_ありColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI011_設計書新積算ﾌﾛｰ図の有無_0_なし_1_ありNull() As Boolean
                Return Me.IsNull(Me.tableU000.I011_設計書新積算ﾌﾛｰ図の有無_0_なし_1_ありColumn)
            End Function

            Public Sub SetI011_設計書新積算ﾌﾛｰ図の有無_0_なし_1_ありNull()
                Me(Me.tableU000.I011_設計書新積算ﾌﾛｰ図の有無_0_なし_1_ありColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL010_設計書新積算階層条件の明細行Null() As Boolean
                Return Me.IsNull(Me.tableU000.L010_設計書新積算階層条件の明細行Column)
            End Function

            Public Sub SetL010_設計書新積算階層条件の明細行Null()
                Me(Me.tableU000.L010_設計書新積算階層条件の明細行Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM900_M_予備1Null() As Boolean
                Return Me.IsNull(Me.tableU000.M900_M_予備1Column)
            End Function

            Public Sub SetM900_M_予備1Null()
                Me(Me.tableU000.M900_M_予備1Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI011_設計書新積算フロー図の有無_0_なし_1_ありNull() As Boolean
                Return Me.IsNull(Me.tableU000.I011_設計書新積算フロー図の有無_0_なし_1_ありColumn)
            End Function

            Public Sub SetI011_設計書新積算フロー図の有無_0_なし_1_ありNull()
                Me(Me.tableU000.I011_設計書新積算フロー図の有無_0_なし_1_ありColumn) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class U000RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As U000Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As U000Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As U000Row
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

        Public Delegate Sub U030RowChangeEventHandler(ByVal sender As Object, ByVal e As U030RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class U030DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of U030Row)

            Private column行No As Global.System.Data.DataColumn
            Private columnL000_設計書No As Global.System.Data.DataColumn
            Private columnA008_初期値名称 As Global.System.Data.DataColumn
            Private columnA010_積算1_タイトル As Global.System.Data.DataColumn
            Private columnA011_積算2_タイトル As Global.System.Data.DataColumn
            Private columnA012_積算3_タイトル As Global.System.Data.DataColumn
            Private columnA013_積算4_タイトル As Global.System.Data.DataColumn
            Private columnI014_経費算定方法_0_一括算定_1_子工事に按分_2_子工事を合計 As Global.System.Data.DataColumn
            Private columnA015_事業名_タイトル As Global.System.Data.DataColumn
            Private columnA020_事業名 As Global.System.Data.DataColumn
            Private columnA026_事業者名 As Global.System.Data.DataColumn
            Private columnA029_設計者名 As Global.System.Data.DataColumn
            Private columnA030_設計書番号 As Global.System.Data.DataColumn
            Private columnA032_路線名 As Global.System.Data.DataColumn
            Private columnA033_代理人 As Global.System.Data.DataColumn
            Private columnD010_事業年度 As Global.System.Data.DataColumn
            Private columnD011_起工年度 As Global.System.Data.DataColumn
            Private columnD014_設計日 As Global.System.Data.DataColumn
            Private columnM010_備考_表紙 As Global.System.Data.DataColumn
            Private columnM011_備考 As Global.System.Data.DataColumn
            Private columnY010_積算1 As Global.System.Data.DataColumn
            Private columnY011_積算2 As Global.System.Data.DataColumn
            Private columnY012_積算3 As Global.System.Data.DataColumn
            Private columnY013_積算4 As Global.System.Data.DataColumn
            Private columnA001_帳票パターンコード As Global.System.Data.DataColumn
            Private columnA004_帳票区分 As Global.System.Data.DataColumn
            Private columnA011_出力帳票ID As Global.System.Data.DataColumn
            Private columnA012_出力帳票定義ID As Global.System.Data.DataColumn
            Private columnA021_工事名1 As Global.System.Data.DataColumn
            Private columnM015_M_予備1 As Global.System.Data.DataColumn
            Private columnM900_M_予備2 As Global.System.Data.DataColumn
            Private columnD016_更新日 As Global.System.Data.DataColumn
            Private columnM014_リンク設計書path As Global.System.Data.DataColumn
            Private columnL013_リンク設計書ID As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "U030"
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

            Public ReadOnly Property A010_積算1_タイトルColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA010_積算1_タイトル
                End Get
            End Property

            Public ReadOnly Property A011_積算2_タイトルColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA011_積算2_タイトル
                End Get
            End Property

            Public ReadOnly Property A012_積算3_タイトルColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA012_積算3_タイトル
                End Get
            End Property

            Public ReadOnly Property A013_積算4_タイトルColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA013_積算4_タイトル
                End Get
            End Property

            Public ReadOnly Property I014_経費算定方法_0_一括算定_1_子工事に按分_2_子工事を合計Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI014_経費算定方法_0_一括算定_1_子工事に按分_2_子工事を合計
                End Get
            End Property

            Public ReadOnly Property A015_事業名_タイトルColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA015_事業名_タイトル
                End Get
            End Property

            Public ReadOnly Property A020_事業名Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA020_事業名
                End Get
            End Property

            Public ReadOnly Property A026_事業者名Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA026_事業者名
                End Get
            End Property

            Public ReadOnly Property A029_設計者名Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA029_設計者名
                End Get
            End Property

            Public ReadOnly Property A030_設計書番号Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA030_設計書番号
                End Get
            End Property

            Public ReadOnly Property A032_路線名Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA032_路線名
                End Get
            End Property

            Public ReadOnly Property A033_代理人Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA033_代理人
                End Get
            End Property

            Public ReadOnly Property D010_事業年度Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD010_事業年度
                End Get
            End Property

            Public ReadOnly Property D011_起工年度Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD011_起工年度
                End Get
            End Property

            Public ReadOnly Property D014_設計日Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD014_設計日
                End Get
            End Property

            Public ReadOnly Property M010_備考_表紙Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM010_備考_表紙
                End Get
            End Property

            Public ReadOnly Property M011_備考Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM011_備考
                End Get
            End Property

            Public ReadOnly Property Y010_積算1Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnY010_積算1
                End Get
            End Property

            Public ReadOnly Property Y011_積算2Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnY011_積算2
                End Get
            End Property

            Public ReadOnly Property Y012_積算3Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnY012_積算3
                End Get
            End Property

            Public ReadOnly Property Y013_積算4Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnY013_積算4
                End Get
            End Property

            Public ReadOnly Property A001_帳票パターンコードColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA001_帳票パターンコード
                End Get
            End Property

            Public ReadOnly Property A004_帳票区分Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA004_帳票区分
                End Get
            End Property

            Public ReadOnly Property A011_出力帳票IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA011_出力帳票ID
                End Get
            End Property

            Public ReadOnly Property A012_出力帳票定義IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA012_出力帳票定義ID
                End Get
            End Property

            Public ReadOnly Property A021_工事名1Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA021_工事名1
                End Get
            End Property

            Public ReadOnly Property M015_M_予備1Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM015_M_予備1
                End Get
            End Property

            Public ReadOnly Property M900_M_予備2Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM900_M_予備2
                End Get
            End Property

            Public ReadOnly Property D016_更新日Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD016_更新日
                End Get
            End Property

            Public ReadOnly Property M014_リンク設計書pathColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM014_リンク設計書path
                End Get
            End Property

            Public ReadOnly Property L013_リンク設計書IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL013_リンク設計書ID
                End Get
            End Property

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As U030Row
                Get
                    Return CType(Me.Rows(index), U030Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of U030Row) Implements Global.System.Collections.Generic.IEnumerable(Of U030Row).GetEnumerator
                Return Me.Rows.Cast(Of U030Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event U030RowChanging As U030RowChangeEventHandler
            Public Event U030RowChanged As U030RowChangeEventHandler
            Public Event U030RowDeleting As U030RowChangeEventHandler
            Public Event U030RowDeleted As U030RowChangeEventHandler

            Public Overloads Sub AddU030Row(ByVal row As U030Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewU030Row() As U030Row
                Return CType(Me.NewRow(), U030Row)
            End Function

            Public Sub RemoveU030Row(ByVal row As U030Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As U030DataTable = CType(MyBase.Clone(), U030DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New U030DataTable()
            End Function

            Friend Sub InitVars()
                Me.column行No = MyBase.Columns("行No")
                Me.columnL000_設計書No = MyBase.Columns("L000_設計書No")
                Me.columnA008_初期値名称 = MyBase.Columns("A008_初期値名称")
                Me.columnA010_積算1_タイトル = MyBase.Columns("A010_積算1_タイトル")
                Me.columnA011_積算2_タイトル = MyBase.Columns("A011_積算2_タイトル")
                Me.columnA012_積算3_タイトル = MyBase.Columns("A012_積算3_タイトル")
                Me.columnA013_積算4_タイトル = MyBase.Columns("A013_積算4_タイトル")
                Me.columnI014_経費算定方法_0_一括算定_1_子工事に按分_2_子工事を合計 = MyBase.Columns("I014_経費算定方法_0_一括算定_1_子工事に按分_2_子工事を合計")
                Me.columnA015_事業名_タイトル = MyBase.Columns("A015_事業名_タイトル")
                Me.columnA020_事業名 = MyBase.Columns("A020_事業名")
                Me.columnA026_事業者名 = MyBase.Columns("A026_事業者名")
                Me.columnA029_設計者名 = MyBase.Columns("A029_設計者名")
                Me.columnA030_設計書番号 = MyBase.Columns("A030_設計書番号")
                Me.columnA032_路線名 = MyBase.Columns("A032_路線名")
                Me.columnA033_代理人 = MyBase.Columns("A033_代理人")
                Me.columnD010_事業年度 = MyBase.Columns("D010_事業年度")
                Me.columnD011_起工年度 = MyBase.Columns("D011_起工年度")
                Me.columnD014_設計日 = MyBase.Columns("D014_設計日")
                Me.columnM010_備考_表紙 = MyBase.Columns("M010_備考_表紙")
                Me.columnM011_備考 = MyBase.Columns("M011_備考")
                Me.columnY010_積算1 = MyBase.Columns("Y010_積算1")
                Me.columnY011_積算2 = MyBase.Columns("Y011_積算2")
                Me.columnY012_積算3 = MyBase.Columns("Y012_積算3")
                Me.columnY013_積算4 = MyBase.Columns("Y013_積算4")
                Me.columnA001_帳票パターンコード = MyBase.Columns("A001_帳票パターンコード")
                Me.columnA004_帳票区分 = MyBase.Columns("A004_帳票区分")
                Me.columnA011_出力帳票ID = MyBase.Columns("A011_出力帳票ID")
                Me.columnA012_出力帳票定義ID = MyBase.Columns("A012_出力帳票定義ID")
                Me.columnA021_工事名1 = MyBase.Columns("A021_工事名1")
                Me.columnM015_M_予備1 = MyBase.Columns("M015_M_予備1")
                Me.columnM900_M_予備2 = MyBase.Columns("M900_M_予備2")
                Me.columnD016_更新日 = MyBase.Columns("D016_更新日")
                Me.columnM014_リンク設計書path = MyBase.Columns("M014_リンク設計書path")
                Me.columnL013_リンク設計書ID = MyBase.Columns("L013_リンク設計書ID")
            End Sub

            Private Sub InitClass()
                Me.column行No = New Global.System.Data.DataColumn("行No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.column行No)
                Me.columnL000_設計書No = New Global.System.Data.DataColumn("L000_設計書No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL000_設計書No)
                Me.columnA008_初期値名称 = New Global.System.Data.DataColumn("A008_初期値名称", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA008_初期値名称)
                Me.columnA010_積算1_タイトル = New Global.System.Data.DataColumn("A010_積算1_タイトル", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA010_積算1_タイトル)
                Me.columnA011_積算2_タイトル = New Global.System.Data.DataColumn("A011_積算2_タイトル", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA011_積算2_タイトル)
                Me.columnA012_積算3_タイトル = New Global.System.Data.DataColumn("A012_積算3_タイトル", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA012_積算3_タイトル)
                Me.columnA013_積算4_タイトル = New Global.System.Data.DataColumn("A013_積算4_タイトル", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA013_積算4_タイトル)
                Me.columnI014_経費算定方法_0_一括算定_1_子工事に按分_2_子工事を合計 = New Global.System.Data.DataColumn("I014_経費算定方法_0_一括算定_1_子工事に按分_2_子工事を合計", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI014_経費算定方法_0_一括算定_1_子工事に按分_2_子工事を合計)
                Me.columnA015_事業名_タイトル = New Global.System.Data.DataColumn("A015_事業名_タイトル", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA015_事業名_タイトル)
                Me.columnA020_事業名 = New Global.System.Data.DataColumn("A020_事業名", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA020_事業名)
                Me.columnA026_事業者名 = New Global.System.Data.DataColumn("A026_事業者名", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA026_事業者名)
                Me.columnA029_設計者名 = New Global.System.Data.DataColumn("A029_設計者名", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA029_設計者名)
                Me.columnA030_設計書番号 = New Global.System.Data.DataColumn("A030_設計書番号", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA030_設計書番号)
                Me.columnA032_路線名 = New Global.System.Data.DataColumn("A032_路線名", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA032_路線名)
                Me.columnA033_代理人 = New Global.System.Data.DataColumn("A033_代理人", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA033_代理人)
                Me.columnD010_事業年度 = New Global.System.Data.DataColumn("D010_事業年度", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD010_事業年度)
                Me.columnD011_起工年度 = New Global.System.Data.DataColumn("D011_起工年度", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD011_起工年度)
                Me.columnD014_設計日 = New Global.System.Data.DataColumn("D014_設計日", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD014_設計日)
                Me.columnM010_備考_表紙 = New Global.System.Data.DataColumn("M010_備考_表紙", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM010_備考_表紙)
                Me.columnM011_備考 = New Global.System.Data.DataColumn("M011_備考", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM011_備考)
                Me.columnY010_積算1 = New Global.System.Data.DataColumn("Y010_積算1", GetType(Global.System.Boolean), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnY010_積算1)
                Me.columnY011_積算2 = New Global.System.Data.DataColumn("Y011_積算2", GetType(Global.System.Boolean), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnY011_積算2)
                Me.columnY012_積算3 = New Global.System.Data.DataColumn("Y012_積算3", GetType(Global.System.Boolean), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnY012_積算3)
                Me.columnY013_積算4 = New Global.System.Data.DataColumn("Y013_積算4", GetType(Global.System.Boolean), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnY013_積算4)
                Me.columnA001_帳票パターンコード = New Global.System.Data.DataColumn("A001_帳票パターンコード", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA001_帳票パターンコード)
                Me.columnA004_帳票区分 = New Global.System.Data.DataColumn("A004_帳票区分", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA004_帳票区分)
                Me.columnA011_出力帳票ID = New Global.System.Data.DataColumn("A011_出力帳票ID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA011_出力帳票ID)
                Me.columnA012_出力帳票定義ID = New Global.System.Data.DataColumn("A012_出力帳票定義ID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA012_出力帳票定義ID)
                Me.columnA021_工事名1 = New Global.System.Data.DataColumn("A021_工事名1", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA021_工事名1)
                Me.columnM015_M_予備1 = New Global.System.Data.DataColumn("M015_M_予備1", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM015_M_予備1)
                Me.columnM900_M_予備2 = New Global.System.Data.DataColumn("M900_M_予備2", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM900_M_予備2)
                Me.columnD016_更新日 = New Global.System.Data.DataColumn("D016_更新日", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD016_更新日)
                Me.columnM014_リンク設計書path = New Global.System.Data.DataColumn("M014_リンク設計書path", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM014_リンク設計書path)
                Me.columnL013_リンク設計書ID = New Global.System.Data.DataColumn("L013_リンク設計書ID", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL013_リンク設計書ID)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New U030Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(U030Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent U030RowChanged(Me, New U030RowChangeEvent(CType(e.Row, U030Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent U030RowChanging(Me, New U030RowChangeEvent(CType(e.Row, U030Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent U030RowDeleted(Me, New U030RowChangeEvent(CType(e.Row, U030Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent U030RowDeleting(Me, New U030RowChangeEvent(CType(e.Row, U030Row), e.Action))
            End Sub

        End Class

        Partial Public Class U030Row
            Inherits Global.System.Data.DataRow

            Private tableU030 As U030DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableU030 = CType(Me.Table, U030DataTable)
            End Sub

            Public Property 行No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU030.行NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 '行No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU030.行NoColumn) = value
                End Set
            End Property

            Public Property L000_設計書No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU030.L000_設計書NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'L000_設計書No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU030.L000_設計書NoColumn) = value
                End Set
            End Property

            Public Property A008_初期値名称() As String
                Get
                    Try
                        Return CType(Me(Me.tableU030.A008_初期値名称Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'A008_初期値名称' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU030.A008_初期値名称Column) = value
                End Set
            End Property

            Public Property A010_積算1_タイトル() As String
                Get
                    Try
                        Return CType(Me(Me.tableU030.A010_積算1_タイトルColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'A010_積算1_タイトル' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU030.A010_積算1_タイトルColumn) = value
                End Set
            End Property

            Public Property A011_積算2_タイトル() As String
                Get
                    Try
                        Return CType(Me(Me.tableU030.A011_積算2_タイトルColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'A011_積算2_タイトル' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU030.A011_積算2_タイトルColumn) = value
                End Set
            End Property

            Public Property A012_積算3_タイトル() As String
                Get
                    Try
                        Return CType(Me(Me.tableU030.A012_積算3_タイトルColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'A012_積算3_タイトル' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU030.A012_積算3_タイトルColumn) = value
                End Set
            End Property

            Public Property A013_積算4_タイトル() As String
                Get
                    Try
                        Return CType(Me(Me.tableU030.A013_積算4_タイトルColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'A013_積算4_タイトル' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU030.A013_積算4_タイトルColumn) = value
                End Set
            End Property

            Public Property I014_経費算定方法_0_一括算定_1_子工事に按分_2_子工事を合計() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU030.I014_経費算定方法_0_一括算定_1_子工事に按分_2_子工事を合計Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'I014_経費算定方法_0_一括算定_1_子工事に按分_2_子工事を合計' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU030.I014_経費算定方法_0_一括算定_1_子工事に按分_2_子工事を合計Column) = value
                End Set
            End Property

            Public Property A015_事業名_タイトル() As String
                Get
                    Try
                        Return CType(Me(Me.tableU030.A015_事業名_タイトルColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'A015_事業名_タイトル' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU030.A015_事業名_タイトルColumn) = value
                End Set
            End Property

            Public Property A020_事業名() As String
                Get
                    Try
                        Return CType(Me(Me.tableU030.A020_事業名Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'A020_事業名' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU030.A020_事業名Column) = value
                End Set
            End Property

            Public Property A026_事業者名() As String
                Get
                    Try
                        Return CType(Me(Me.tableU030.A026_事業者名Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'A026_事業者名' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU030.A026_事業者名Column) = value
                End Set
            End Property

            Public Property A029_設計者名() As String
                Get
                    Try
                        Return CType(Me(Me.tableU030.A029_設計者名Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'A029_設計者名' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU030.A029_設計者名Column) = value
                End Set
            End Property

            Public Property A030_設計書番号() As String
                Get
                    Try
                        Return CType(Me(Me.tableU030.A030_設計書番号Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'A030_設計書番号' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU030.A030_設計書番号Column) = value
                End Set
            End Property

            Public Property A032_路線名() As String
                Get
                    Try
                        Return CType(Me(Me.tableU030.A032_路線名Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'A032_路線名' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU030.A032_路線名Column) = value
                End Set
            End Property

            Public Property A033_代理人() As String
                Get
                    Try
                        Return CType(Me(Me.tableU030.A033_代理人Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'A033_代理人' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU030.A033_代理人Column) = value
                End Set
            End Property

            Public Property D010_事業年度() As Date
                Get
                    Try
                        Return CType(Me(Me.tableU030.D010_事業年度Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'D010_事業年度' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableU030.D010_事業年度Column) = value
                End Set
            End Property

            Public Property D011_起工年度() As Date
                Get
                    Try
                        Return CType(Me(Me.tableU030.D011_起工年度Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'D011_起工年度' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableU030.D011_起工年度Column) = value
                End Set
            End Property

            Public Property D014_設計日() As Date
                Get
                    Try
                        Return CType(Me(Me.tableU030.D014_設計日Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'D014_設計日' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableU030.D014_設計日Column) = value
                End Set
            End Property

            Public Property M010_備考_表紙() As String
                Get
                    Try
                        Return CType(Me(Me.tableU030.M010_備考_表紙Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'M010_備考_表紙' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU030.M010_備考_表紙Column) = value
                End Set
            End Property

            Public Property M011_備考() As String
                Get
                    Try
                        Return CType(Me(Me.tableU030.M011_備考Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'M011_備考' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU030.M011_備考Column) = value
                End Set
            End Property

            Public Property Y010_積算1() As Boolean
                Get
                    Try
                        Return CType(Me(Me.tableU030.Y010_積算1Column), Boolean)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'Y010_積算1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Boolean)
                    Me(Me.tableU030.Y010_積算1Column) = value
                End Set
            End Property

            Public Property Y011_積算2() As Boolean
                Get
                    Try
                        Return CType(Me(Me.tableU030.Y011_積算2Column), Boolean)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'Y011_積算2' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Boolean)
                    Me(Me.tableU030.Y011_積算2Column) = value
                End Set
            End Property

            Public Property Y012_積算3() As Boolean
                Get
                    Try
                        Return CType(Me(Me.tableU030.Y012_積算3Column), Boolean)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'Y012_積算3' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Boolean)
                    Me(Me.tableU030.Y012_積算3Column) = value
                End Set
            End Property

            Public Property Y013_積算4() As Boolean
                Get
                    Try
                        Return CType(Me(Me.tableU030.Y013_積算4Column), Boolean)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'Y013_積算4' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Boolean)
                    Me(Me.tableU030.Y013_積算4Column) = value
                End Set
            End Property

            Public Property A001_帳票パターンコード() As String
                Get
                    Try
                        Return CType(Me(Me.tableU030.A001_帳票パターンコードColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'A001_帳票パターンコード' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU030.A001_帳票パターンコードColumn) = value
                End Set
            End Property

            Public Property A004_帳票区分() As String
                Get
                    Try
                        Return CType(Me(Me.tableU030.A004_帳票区分Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'A004_帳票区分' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU030.A004_帳票区分Column) = value
                End Set
            End Property

            Public Property A011_出力帳票ID() As String
                Get
                    Try
                        Return CType(Me(Me.tableU030.A011_出力帳票IDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'A011_出力帳票ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU030.A011_出力帳票IDColumn) = value
                End Set
            End Property

            Public Property A012_出力帳票定義ID() As String
                Get
                    Try
                        Return CType(Me(Me.tableU030.A012_出力帳票定義IDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'A012_出力帳票定義ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU030.A012_出力帳票定義IDColumn) = value
                End Set
            End Property

            Public Property A021_工事名1() As String
                Get
                    Try
                        Return CType(Me(Me.tableU030.A021_工事名1Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'A021_工事名1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU030.A021_工事名1Column) = value
                End Set
            End Property

            Public Property M015_M_予備1() As String
                Get
                    Try
                        Return CType(Me(Me.tableU030.M015_M_予備1Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'M015_M_予備1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU030.M015_M_予備1Column) = value
                End Set
            End Property

            Public Property M900_M_予備2() As String
                Get
                    Try
                        Return CType(Me(Me.tableU030.M900_M_予備2Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'M900_M_予備2' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU030.M900_M_予備2Column) = value
                End Set
            End Property

            Public Property D016_更新日() As Date
                Get
                    Try
                        Return CType(Me(Me.tableU030.D016_更新日Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'D016_更新日' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableU030.D016_更新日Column) = value
                End Set
            End Property

            Public Property M014_リンク設計書path() As String
                Get
                    Try
                        Return CType(Me(Me.tableU030.M014_リンク設計書pathColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'M014_リンク設計書path' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU030.M014_リンク設計書pathColumn) = value
                End Set
            End Property

            Public Property L013_リンク設計書ID() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU030.L013_リンク設計書IDColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U030' にある列 'L013_リンク設計書ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU030.L013_リンク設計書IDColumn) = value
                End Set
            End Property

            Public Function Is行NoNull() As Boolean
                Return Me.IsNull(Me.tableU030.行NoColumn)
            End Function

            Public Sub Set行NoNull()
                Me(Me.tableU030.行NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL000_設計書NoNull() As Boolean
                Return Me.IsNull(Me.tableU030.L000_設計書NoColumn)
            End Function

            Public Sub SetL000_設計書NoNull()
                Me(Me.tableU030.L000_設計書NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA008_初期値名称Null() As Boolean
                Return Me.IsNull(Me.tableU030.A008_初期値名称Column)
            End Function

            Public Sub SetA008_初期値名称Null()
                Me(Me.tableU030.A008_初期値名称Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA010_積算1_タイトルNull() As Boolean
                Return Me.IsNull(Me.tableU030.A010_積算1_タイトルColumn)
            End Function

            Public Sub SetA010_積算1_タイトルNull()
                Me(Me.tableU030.A010_積算1_タイトルColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA011_積算2_タイトルNull() As Boolean
                Return Me.IsNull(Me.tableU030.A011_積算2_タイトルColumn)
            End Function

            Public Sub SetA011_積算2_タイトルNull()
                Me(Me.tableU030.A011_積算2_タイトルColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA012_積算3_タイトルNull() As Boolean
                Return Me.IsNull(Me.tableU030.A012_積算3_タイトルColumn)
            End Function

            Public Sub SetA012_積算3_タイトルNull()
                Me(Me.tableU030.A012_積算3_タイトルColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA013_積算4_タイトルNull() As Boolean
                Return Me.IsNull(Me.tableU030.A013_積算4_タイトルColumn)
            End Function

            Public Sub SetA013_積算4_タイトルNull()
                Me(Me.tableU030.A013_積算4_タイトルColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI014_経費算定方法_0_一括算定_1_子工事に按分_2_子工事を合計Null() As Boolean
                Return Me.IsNull(Me.tableU030.I014_経費算定方法_0_一括算定_1_子工事に按分_2_子工事を合計Column)
            End Function

            Public Sub SetI014_経費算定方法_0_一括算定_1_子工事に按分_2_子工事を合計Null()
                Me(Me.tableU030.I014_経費算定方法_0_一括算定_1_子工事に按分_2_子工事を合計Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA015_事業名_タイトルNull() As Boolean
                Return Me.IsNull(Me.tableU030.A015_事業名_タイトルColumn)
            End Function

            Public Sub SetA015_事業名_タイトルNull()
                Me(Me.tableU030.A015_事業名_タイトルColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA020_事業名Null() As Boolean
                Return Me.IsNull(Me.tableU030.A020_事業名Column)
            End Function

            Public Sub SetA020_事業名Null()
                Me(Me.tableU030.A020_事業名Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA026_事業者名Null() As Boolean
                Return Me.IsNull(Me.tableU030.A026_事業者名Column)
            End Function

            Public Sub SetA026_事業者名Null()
                Me(Me.tableU030.A026_事業者名Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA029_設計者名Null() As Boolean
                Return Me.IsNull(Me.tableU030.A029_設計者名Column)
            End Function

            Public Sub SetA029_設計者名Null()
                Me(Me.tableU030.A029_設計者名Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA030_設計書番号Null() As Boolean
                Return Me.IsNull(Me.tableU030.A030_設計書番号Column)
            End Function

            Public Sub SetA030_設計書番号Null()
                Me(Me.tableU030.A030_設計書番号Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA032_路線名Null() As Boolean
                Return Me.IsNull(Me.tableU030.A032_路線名Column)
            End Function

            Public Sub SetA032_路線名Null()
                Me(Me.tableU030.A032_路線名Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA033_代理人Null() As Boolean
                Return Me.IsNull(Me.tableU030.A033_代理人Column)
            End Function

            Public Sub SetA033_代理人Null()
                Me(Me.tableU030.A033_代理人Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD010_事業年度Null() As Boolean
                Return Me.IsNull(Me.tableU030.D010_事業年度Column)
            End Function

            Public Sub SetD010_事業年度Null()
                Me(Me.tableU030.D010_事業年度Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD011_起工年度Null() As Boolean
                Return Me.IsNull(Me.tableU030.D011_起工年度Column)
            End Function

            Public Sub SetD011_起工年度Null()
                Me(Me.tableU030.D011_起工年度Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD014_設計日Null() As Boolean
                Return Me.IsNull(Me.tableU030.D014_設計日Column)
            End Function

            Public Sub SetD014_設計日Null()
                Me(Me.tableU030.D014_設計日Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM010_備考_表紙Null() As Boolean
                Return Me.IsNull(Me.tableU030.M010_備考_表紙Column)
            End Function

            Public Sub SetM010_備考_表紙Null()
                Me(Me.tableU030.M010_備考_表紙Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM011_備考Null() As Boolean
                Return Me.IsNull(Me.tableU030.M011_備考Column)
            End Function

            Public Sub SetM011_備考Null()
                Me(Me.tableU030.M011_備考Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsY010_積算1Null() As Boolean
                Return Me.IsNull(Me.tableU030.Y010_積算1Column)
            End Function

            Public Sub SetY010_積算1Null()
                Me(Me.tableU030.Y010_積算1Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsY011_積算2Null() As Boolean
                Return Me.IsNull(Me.tableU030.Y011_積算2Column)
            End Function

            Public Sub SetY011_積算2Null()
                Me(Me.tableU030.Y011_積算2Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsY012_積算3Null() As Boolean
                Return Me.IsNull(Me.tableU030.Y012_積算3Column)
            End Function

            Public Sub SetY012_積算3Null()
                Me(Me.tableU030.Y012_積算3Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsY013_積算4Null() As Boolean
                Return Me.IsNull(Me.tableU030.Y013_積算4Column)
            End Function

            Public Sub SetY013_積算4Null()
                Me(Me.tableU030.Y013_積算4Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA001_帳票パターンコードNull() As Boolean
                Return Me.IsNull(Me.tableU030.A001_帳票パターンコードColumn)
            End Function

            Public Sub SetA001_帳票パターンコードNull()
                Me(Me.tableU030.A001_帳票パターンコードColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA004_帳票区分Null() As Boolean
                Return Me.IsNull(Me.tableU030.A004_帳票区分Column)
            End Function

            Public Sub SetA004_帳票区分Null()
                Me(Me.tableU030.A004_帳票区分Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA011_出力帳票IDNull() As Boolean
                Return Me.IsNull(Me.tableU030.A011_出力帳票IDColumn)
            End Function

            Public Sub SetA011_出力帳票IDNull()
                Me(Me.tableU030.A011_出力帳票IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA012_出力帳票定義IDNull() As Boolean
                Return Me.IsNull(Me.tableU030.A012_出力帳票定義IDColumn)
            End Function

            Public Sub SetA012_出力帳票定義IDNull()
                Me(Me.tableU030.A012_出力帳票定義IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA021_工事名1Null() As Boolean
                Return Me.IsNull(Me.tableU030.A021_工事名1Column)
            End Function

            Public Sub SetA021_工事名1Null()
                Me(Me.tableU030.A021_工事名1Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM015_M_予備1Null() As Boolean
                Return Me.IsNull(Me.tableU030.M015_M_予備1Column)
            End Function

            Public Sub SetM015_M_予備1Null()
                Me(Me.tableU030.M015_M_予備1Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM900_M_予備2Null() As Boolean
                Return Me.IsNull(Me.tableU030.M900_M_予備2Column)
            End Function

            Public Sub SetM900_M_予備2Null()
                Me(Me.tableU030.M900_M_予備2Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD016_更新日Null() As Boolean
                Return Me.IsNull(Me.tableU030.D016_更新日Column)
            End Function

            Public Sub SetD016_更新日Null()
                Me(Me.tableU030.D016_更新日Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM014_リンク設計書pathNull() As Boolean
                Return Me.IsNull(Me.tableU030.M014_リンク設計書pathColumn)
            End Function

            Public Sub SetM014_リンク設計書pathNull()
                Me(Me.tableU030.M014_リンク設計書pathColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL013_リンク設計書IDNull() As Boolean
                Return Me.IsNull(Me.tableU030.L013_リンク設計書IDColumn)
            End Function

            Public Sub SetL013_リンク設計書IDNull()
                Me(Me.tableU030.L013_リンク設計書IDColumn) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class U030RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As U030Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As U030Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As U030Row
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

        Public Delegate Sub U031RowChangeEventHandler(ByVal sender As Object, ByVal e As U031RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class U031DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of U031Row)

            Private columnL000_設計書No As Global.System.Data.DataColumn
            Private columnL001_積算No As Global.System.Data.DataColumn
            Private columnA015_単価パターン名称_子設計書基本情報_事業者名 As Global.System.Data.DataColumn
            Private columnA018_ユニットプライス経費端数処理_子設計書基本情報_工事名称2 As Global.System.Data.DataColumn
            Private columnA019_基礎単価損料単価_明細単価端数処理_子設計書基本情報_工事場所1 As Global.System.Data.DataColumn
            Private columnA020_単価表_明細数量端数処理1_単価表_子設計書基本情報_工事場所2 As Global.System.Data.DataColumn
            Private columnA021_単価表_明細数量端数処理2_機械運転 As Global.System.Data.DataColumn
            Private columnA022_単価表_明細数量端数処理3_基礎単価_材料費 As Global.System.Data.DataColumn
            Private columnA023_単価表_明細数量端数処理4_基礎単価_労務 As Global.System.Data.DataColumn
            Private columnA024_単価表_明細数量端数処理5_基礎単価_経費 As Global.System.Data.DataColumn
            Private columnA025_単価表_明細数量端数処理6_基礎単価_損料単価 As Global.System.Data.DataColumn
            Private columnA026_単価表_明細数量端数処理7_基礎単価_市場単価 As Global.System.Data.DataColumn
            Private columnA027_単価表_明細数量端数処理8_基礎単価_実行単価 As Global.System.Data.DataColumn
            Private columnA028_単価表_明細数量端数処理9_損料単価 As Global.System.Data.DataColumn
            Private columnA031_機械運転_明細数量端数処理2_燃料 As Global.System.Data.DataColumn
            Private columnA032_機械運転_明細数量端数処理3_損耗費 As Global.System.Data.DataColumn
            Private columnA033_機械運転_明細数量端数処理4_賃料 As Global.System.Data.DataColumn
            Private columnA034_機械運転_明細数量端数処理5_労務費 As Global.System.Data.DataColumn
            Private columnA038_A_予備5 As Global.System.Data.DataColumn
            Private columnD000_対象年月日 As Global.System.Data.DataColumn
            Private columnI001_経費計算_最終計算種類 As Global.System.Data.DataColumn
            Private columnI005_経費合算_按分情報 As Global.System.Data.DataColumn
            Private columnI010_明細_直工_内訳表_含右大_N階層_丸め桁 As Global.System.Data.DataColumn
            Private columnI011_明細_直工_内訳表_含右大_階層_端数処理 As Global.System.Data.DataColumn
            Private columnI012_明細_共通仮設費_内訳表_含右大_N階層_丸め桁 As Global.System.Data.DataColumn
            Private columnI013_明細_共通仮設費_内訳表_含右大_N階層_端数処理 As Global.System.Data.DataColumn
            Private columnI015_明細_直工_内訳表_左大_N階層_丸め桁 As Global.System.Data.DataColumn
            Private columnI017_明細_共通仮設費_内訳表_左大_N階層_丸め桁 As Global.System.Data.DataColumn
            Private columnI018_明細_共通仮設費_内訳表_左大_N階層_端数処理 As Global.System.Data.DataColumn
            Private columnI020_明細_標準単価表_丸め桁 As Global.System.Data.DataColumn
            Private columnI021_明細_標準単価表_端数処理 As Global.System.Data.DataColumn
            Private columnI022_表題_標準単価表_端数処理 As Global.System.Data.DataColumn
            Private columnI023_表題_標準単価表_有効桁数 As Global.System.Data.DataColumn
            Private columnI030_明細_特別単価表_丸め桁 As Global.System.Data.DataColumn
            Private columnI031_明細_特別単価表_端数処理 As Global.System.Data.DataColumn
            Private columnI032_表題_特別単価表_端数処理 As Global.System.Data.DataColumn
            Private columnI033_表題_特別単価表_有効桁数 As Global.System.Data.DataColumn
            Private columnI040_明細_機械運転_丸め桁 As Global.System.Data.DataColumn
            Private columnI041_明細_機械運転_端数処理 As Global.System.Data.DataColumn
            Private columnI042_表題_機械運転_端数処理 As Global.System.Data.DataColumn
            Private columnI043_表題_機械運転_有効桁数 As Global.System.Data.DataColumn
            Private columnI052_率掛処理区分 As Global.System.Data.DataColumn
            Private columnI055_最低制限価格_区分 As Global.System.Data.DataColumn
            Private columnI060_単価表_歩掛_項目値 As Global.System.Data.DataColumn
            Private columnI063_表題_共通仮設費_含右大_N階層_端数処理 As Global.System.Data.DataColumn
            Private columnI064_表題_共通仮設費_左大_N階層_端数処理 As Global.System.Data.DataColumn
            Private columnI066_諸雑費端数処理 As Global.System.Data.DataColumn
            Private columnI067_特殊製品費自動設定_0_自動設定する_1_自動設定しない As Global.System.Data.DataColumn
            Private columnI070_単価表_明細数量端数処理強制_単価表 As Global.System.Data.DataColumn
            Private columnI071_単価表_明細数量端数処理強制_機械運転 As Global.System.Data.DataColumn
            Private columnI072_単価表_明細数量端数処理強制_基礎単価_材料費 As Global.System.Data.DataColumn
            Private columnI073_単価表_明細数量端数処理強制_基礎単価_労務費 As Global.System.Data.DataColumn
            Private columnI074_単価表_明細数量端数処理強制_基礎単価_経費 As Global.System.Data.DataColumn
            Private columnI075_単価表_明細数量端数処理強制_基礎単価_損料単価 As Global.System.Data.DataColumn
            Private columnI076_単価表_明細数量端数処理強制_基礎単価_市場単価 As Global.System.Data.DataColumn
            Private columnI077_単価表_明細数量端数処理強制_基礎単価_実行単価 As Global.System.Data.DataColumn
            Private columnI078_単価表_明細数量端数処理強制_損料単価 As Global.System.Data.DataColumn
            Private columnI080_機械運転_明細数量端数処理強制_損料 As Global.System.Data.DataColumn
            Private columnI081_機械運転_明細数量端数処理強制_燃料 As Global.System.Data.DataColumn
            Private columnI082_機械運転_明細数量端数処理強制_損耗費 As Global.System.Data.DataColumn
            Private columnI083_機械運転_明細数量端数処理強制_賃料 As Global.System.Data.DataColumn
            Private columnI084_機械運転_明細数量端数処理強制_労務費 As Global.System.Data.DataColumn
            Private columnI085_I_予備1 As Global.System.Data.DataColumn
            Private columnI086_低入札価格_区分 As Global.System.Data.DataColumn
            Private columnI089_I_予備2 As Global.System.Data.DataColumn
            Private columnI056_マイナス金額端数処理 As Global.System.Data.DataColumn
            Private columnL010_明細_直工_内訳表_含右大_N階層_階層数 As Global.System.Data.DataColumn
            Private columnL011_明細_共通仮設費_内訳表_含右大_N階層_階層数 As Global.System.Data.DataColumn
            Private columnM010_基礎単価_賃料地域補正 As Global.System.Data.DataColumn
            Private columnM011_基礎単価_亜熱帯補正 As Global.System.Data.DataColumn
            Private columnM013_基礎単価_通勤補正 As Global.System.Data.DataColumn
            Private columnM020_損料単価_風浪海域補正 As Global.System.Data.DataColumn
            Private columnM030_機械運転_港湾船舶供用ランク As Global.System.Data.DataColumn
            Private columnM031_端数処理_集計 As Global.System.Data.DataColumn
            Private columnM035_M_予備7 As Global.System.Data.DataColumn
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
            Private columnM900_M_予備8 As Global.System.Data.DataColumn
            Private columnS010_率掛処理_Percent As Global.System.Data.DataColumn
            Private columnS020_労務補正_時間外 As Global.System.Data.DataColumn
            Private columnS021_労務補正_深夜 As Global.System.Data.DataColumn
            Private columnS022_労務補正_休日 As Global.System.Data.DataColumn
            Private columnS030_率掛処理_材料 As Global.System.Data.DataColumn
            Private columnS031_率掛処理_労務費 As Global.System.Data.DataColumn
            Private columnS032_率掛処理_経費 As Global.System.Data.DataColumn
            Private columnS033_率掛処理_損料 As Global.System.Data.DataColumn
            Private columnS034_率掛処理_市場単価 As Global.System.Data.DataColumn
            Private columnS035_率掛処理_実行単価 As Global.System.Data.DataColumn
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
            Private columnA016_県別仕様区分_子設計書基本情報_事業名称 As Global.System.Data.DataColumn
            Private columnA030_機械運転_明細数量端数処理1_損料 As Global.System.Data.DataColumn
            Private columnI016_明細_直工_内訳表_左大_N階層_端数処理 As Global.System.Data.DataColumn
            Private columnI061_表題_直工_内訳表_含右大_N階層_端数処理 As Global.System.Data.DataColumn
            Private columnI062_表題_直工_内訳表_左大_N階層_端数処理 As Global.System.Data.DataColumn
            Private columnA011_経費区分名称_子設計書基本情報_事業名称タイトル As Global.System.Data.DataColumn
            Private columnM012_基礎単価_冬期補正 As Global.System.Data.DataColumn
            Private columnM014_基礎単価_機械賃貸長期割引 As Global.System.Data.DataColumn
            Private columnM021_損料単価_豪雪補正 As Global.System.Data.DataColumn
            Private columnM033_労務費一括割増 As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "U031"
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

            Public ReadOnly Property L001_積算NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL001_積算No
                End Get
            End Property

            Public ReadOnly Property A015_単価パターン名称_子設計書基本情報_事業者名Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA015_単価パターン名称_子設計書基本情報_事業者名
                End Get
            End Property

            Public ReadOnly Property A018_ユニットプライス経費端数処理_子設計書基本情報_工事名称2Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA018_ユニットプライス経費端数処理_子設計書基本情報_工事名称2
                End Get
            End Property

            Public ReadOnly Property A019_基礎単価損料単価_明細単価端数処理_子設計書基本情報_工事場所1Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA019_基礎単価損料単価_明細単価端数処理_子設計書基本情報_工事場所1
                End Get
            End Property

            Public ReadOnly Property A020_単価表_明細数量端数処理1_単価表_子設計書基本情報_工事場所2Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA020_単価表_明細数量端数処理1_単価表_子設計書基本情報_工事場所2
                End Get
            End Property

            Public ReadOnly Property A021_単価表_明細数量端数処理2_機械運転Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA021_単価表_明細数量端数処理2_機械運転
                End Get
            End Property

            Public ReadOnly Property A022_単価表_明細数量端数処理3_基礎単価_材料費Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA022_単価表_明細数量端数処理3_基礎単価_材料費
                End Get
            End Property

            Public ReadOnly Property A023_単価表_明細数量端数処理4_基礎単価_労務Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA023_単価表_明細数量端数処理4_基礎単価_労務
                End Get
            End Property

            Public ReadOnly Property A024_単価表_明細数量端数処理5_基礎単価_経費Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA024_単価表_明細数量端数処理5_基礎単価_経費
                End Get
            End Property

            Public ReadOnly Property A025_単価表_明細数量端数処理6_基礎単価_損料単価Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA025_単価表_明細数量端数処理6_基礎単価_損料単価
                End Get
            End Property

            Public ReadOnly Property A026_単価表_明細数量端数処理7_基礎単価_市場単価Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA026_単価表_明細数量端数処理7_基礎単価_市場単価
                End Get
            End Property

            Public ReadOnly Property A027_単価表_明細数量端数処理8_基礎単価_実行単価Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA027_単価表_明細数量端数処理8_基礎単価_実行単価
                End Get
            End Property

            Public ReadOnly Property A028_単価表_明細数量端数処理9_損料単価Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA028_単価表_明細数量端数処理9_損料単価
                End Get
            End Property

            Public ReadOnly Property A031_機械運転_明細数量端数処理2_燃料Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA031_機械運転_明細数量端数処理2_燃料
                End Get
            End Property

            Public ReadOnly Property A032_機械運転_明細数量端数処理3_損耗費Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA032_機械運転_明細数量端数処理3_損耗費
                End Get
            End Property

            Public ReadOnly Property A033_機械運転_明細数量端数処理4_賃料Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA033_機械運転_明細数量端数処理4_賃料
                End Get
            End Property

            Public ReadOnly Property A034_機械運転_明細数量端数処理5_労務費Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA034_機械運転_明細数量端数処理5_労務費
                End Get
            End Property

            Public ReadOnly Property A038_A_予備5Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA038_A_予備5
                End Get
            End Property

            Public ReadOnly Property D000_対象年月日Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD000_対象年月日
                End Get
            End Property

            Public ReadOnly Property I001_経費計算_最終計算種類Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI001_経費計算_最終計算種類
                End Get
            End Property

            Public ReadOnly Property I005_経費合算_按分情報Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI005_経費合算_按分情報
                End Get
            End Property

            Public ReadOnly Property I010_明細_直工_内訳表_含右大_N階層_丸め桁Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI010_明細_直工_内訳表_含右大_N階層_丸め桁
                End Get
            End Property

            Public ReadOnly Property I011_明細_直工_内訳表_含右大_階層_端数処理Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI011_明細_直工_内訳表_含右大_階層_端数処理
                End Get
            End Property

            Public ReadOnly Property I012_明細_共通仮設費_内訳表_含右大_N階層_丸め桁Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI012_明細_共通仮設費_内訳表_含右大_N階層_丸め桁
                End Get
            End Property

            Public ReadOnly Property I013_明細_共通仮設費_内訳表_含右大_N階層_端数処理Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI013_明細_共通仮設費_内訳表_含右大_N階層_端数処理
                End Get
            End Property

            Public ReadOnly Property I015_明細_直工_内訳表_左大_N階層_丸め桁Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI015_明細_直工_内訳表_左大_N階層_丸め桁
                End Get
            End Property

            Public ReadOnly Property I017_明細_共通仮設費_内訳表_左大_N階層_丸め桁Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI017_明細_共通仮設費_内訳表_左大_N階層_丸め桁
                End Get
            End Property

            Public ReadOnly Property I018_明細_共通仮設費_内訳表_左大_N階層_端数処理Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI018_明細_共通仮設費_内訳表_左大_N階層_端数処理
                End Get
            End Property

            Public ReadOnly Property I020_明細_標準単価表_丸め桁Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI020_明細_標準単価表_丸め桁
                End Get
            End Property

            Public ReadOnly Property I021_明細_標準単価表_端数処理Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI021_明細_標準単価表_端数処理
                End Get
            End Property

            Public ReadOnly Property I022_表題_標準単価表_端数処理Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI022_表題_標準単価表_端数処理
                End Get
            End Property

            Public ReadOnly Property I023_表題_標準単価表_有効桁数Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI023_表題_標準単価表_有効桁数
                End Get
            End Property

            Public ReadOnly Property I030_明細_特別単価表_丸め桁Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI030_明細_特別単価表_丸め桁
                End Get
            End Property

            Public ReadOnly Property I031_明細_特別単価表_端数処理Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI031_明細_特別単価表_端数処理
                End Get
            End Property

            Public ReadOnly Property I032_表題_特別単価表_端数処理Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI032_表題_特別単価表_端数処理
                End Get
            End Property

            Public ReadOnly Property I033_表題_特別単価表_有効桁数Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI033_表題_特別単価表_有効桁数
                End Get
            End Property

            Public ReadOnly Property I040_明細_機械運転_丸め桁Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI040_明細_機械運転_丸め桁
                End Get
            End Property

            Public ReadOnly Property I041_明細_機械運転_端数処理Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI041_明細_機械運転_端数処理
                End Get
            End Property

            Public ReadOnly Property I042_表題_機械運転_端数処理Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI042_表題_機械運転_端数処理
                End Get
            End Property

            Public ReadOnly Property I043_表題_機械運転_有効桁数Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI043_表題_機械運転_有効桁数
                End Get
            End Property

            Public ReadOnly Property I052_率掛処理区分Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI052_率掛処理区分
                End Get
            End Property

            Public ReadOnly Property I055_最低制限価格_区分Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI055_最低制限価格_区分
                End Get
            End Property

            Public ReadOnly Property I060_単価表_歩掛_項目値Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI060_単価表_歩掛_項目値
                End Get
            End Property

            Public ReadOnly Property I063_表題_共通仮設費_含右大_N階層_端数処理Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI063_表題_共通仮設費_含右大_N階層_端数処理
                End Get
            End Property

            Public ReadOnly Property I064_表題_共通仮設費_左大_N階層_端数処理Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI064_表題_共通仮設費_左大_N階層_端数処理
                End Get
            End Property

            Public ReadOnly Property I066_諸雑費端数処理Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI066_諸雑費端数処理
                End Get
            End Property

            Public ReadOnly Property I067_特殊製品費自動設定_0_自動設定する_1_自動設定しないColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI067_特殊製品費自動設定_0_自動設定する_1_自動設定しない
                End Get
            End Property

            Public ReadOnly Property I070_単価表_明細数量端数処理強制_単価表Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI070_単価表_明細数量端数処理強制_単価表
                End Get
            End Property

            Public ReadOnly Property I071_単価表_明細数量端数処理強制_機械運転Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI071_単価表_明細数量端数処理強制_機械運転
                End Get
            End Property

            Public ReadOnly Property I072_単価表_明細数量端数処理強制_基礎単価_材料費Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI072_単価表_明細数量端数処理強制_基礎単価_材料費
                End Get
            End Property

            Public ReadOnly Property I073_単価表_明細数量端数処理強制_基礎単価_労務費Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI073_単価表_明細数量端数処理強制_基礎単価_労務費
                End Get
            End Property

            Public ReadOnly Property I074_単価表_明細数量端数処理強制_基礎単価_経費Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI074_単価表_明細数量端数処理強制_基礎単価_経費
                End Get
            End Property

            Public ReadOnly Property I075_単価表_明細数量端数処理強制_基礎単価_損料単価Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI075_単価表_明細数量端数処理強制_基礎単価_損料単価
                End Get
            End Property

            Public ReadOnly Property I076_単価表_明細数量端数処理強制_基礎単価_市場単価Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI076_単価表_明細数量端数処理強制_基礎単価_市場単価
                End Get
            End Property

            Public ReadOnly Property I077_単価表_明細数量端数処理強制_基礎単価_実行単価Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI077_単価表_明細数量端数処理強制_基礎単価_実行単価
                End Get
            End Property

            Public ReadOnly Property I078_単価表_明細数量端数処理強制_損料単価Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI078_単価表_明細数量端数処理強制_損料単価
                End Get
            End Property

            Public ReadOnly Property I080_機械運転_明細数量端数処理強制_損料Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI080_機械運転_明細数量端数処理強制_損料
                End Get
            End Property

            Public ReadOnly Property I081_機械運転_明細数量端数処理強制_燃料Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI081_機械運転_明細数量端数処理強制_燃料
                End Get
            End Property

            Public ReadOnly Property I082_機械運転_明細数量端数処理強制_損耗費Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI082_機械運転_明細数量端数処理強制_損耗費
                End Get
            End Property

            Public ReadOnly Property I083_機械運転_明細数量端数処理強制_賃料Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI083_機械運転_明細数量端数処理強制_賃料
                End Get
            End Property

            Public ReadOnly Property I084_機械運転_明細数量端数処理強制_労務費Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI084_機械運転_明細数量端数処理強制_労務費
                End Get
            End Property

            Public ReadOnly Property I085_I_予備1Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI085_I_予備1
                End Get
            End Property

            Public ReadOnly Property I086_低入札価格_区分Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI086_低入札価格_区分
                End Get
            End Property

            Public ReadOnly Property I089_I_予備2Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI089_I_予備2
                End Get
            End Property

            Public ReadOnly Property I056_マイナス金額端数処理Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI056_マイナス金額端数処理
                End Get
            End Property

            Public ReadOnly Property L010_明細_直工_内訳表_含右大_N階層_階層数Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL010_明細_直工_内訳表_含右大_N階層_階層数
                End Get
            End Property

            Public ReadOnly Property L011_明細_共通仮設費_内訳表_含右大_N階層_階層数Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL011_明細_共通仮設費_内訳表_含右大_N階層_階層数
                End Get
            End Property

            Public ReadOnly Property M010_基礎単価_賃料地域補正Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM010_基礎単価_賃料地域補正
                End Get
            End Property

            Public ReadOnly Property M011_基礎単価_亜熱帯補正Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM011_基礎単価_亜熱帯補正
                End Get
            End Property

            Public ReadOnly Property M013_基礎単価_通勤補正Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM013_基礎単価_通勤補正
                End Get
            End Property

            Public ReadOnly Property M020_損料単価_風浪海域補正Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM020_損料単価_風浪海域補正
                End Get
            End Property

            Public ReadOnly Property M030_機械運転_港湾船舶供用ランクColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM030_機械運転_港湾船舶供用ランク
                End Get
            End Property

            Public ReadOnly Property M031_端数処理_集計Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM031_端数処理_集計
                End Get
            End Property

            Public ReadOnly Property M035_M_予備7Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM035_M_予備7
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

            Public ReadOnly Property M900_M_予備8Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM900_M_予備8
                End Get
            End Property

            Public ReadOnly Property S010_率掛処理_PercentColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnS010_率掛処理_Percent
                End Get
            End Property

            Public ReadOnly Property S020_労務補正_時間外Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnS020_労務補正_時間外
                End Get
            End Property

            Public ReadOnly Property S021_労務補正_深夜Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnS021_労務補正_深夜
                End Get
            End Property

            Public ReadOnly Property S022_労務補正_休日Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnS022_労務補正_休日
                End Get
            End Property

            Public ReadOnly Property S030_率掛処理_材料Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnS030_率掛処理_材料
                End Get
            End Property

            Public ReadOnly Property S031_率掛処理_労務費Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnS031_率掛処理_労務費
                End Get
            End Property

            Public ReadOnly Property S032_率掛処理_経費Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnS032_率掛処理_経費
                End Get
            End Property

            Public ReadOnly Property S033_率掛処理_損料Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnS033_率掛処理_損料
                End Get
            End Property

            Public ReadOnly Property S034_率掛処理_市場単価Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnS034_率掛処理_市場単価
                End Get
            End Property

            Public ReadOnly Property S035_率掛処理_実行単価Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnS035_率掛処理_実行単価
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

            Public ReadOnly Property A016_県別仕様区分_子設計書基本情報_事業名称Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA016_県別仕様区分_子設計書基本情報_事業名称
                End Get
            End Property

            Public ReadOnly Property A030_機械運転_明細数量端数処理1_損料Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA030_機械運転_明細数量端数処理1_損料
                End Get
            End Property

            Public ReadOnly Property I016_明細_直工_内訳表_左大_N階層_端数処理Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI016_明細_直工_内訳表_左大_N階層_端数処理
                End Get
            End Property

            Public ReadOnly Property I061_表題_直工_内訳表_含右大_N階層_端数処理Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI061_表題_直工_内訳表_含右大_N階層_端数処理
                End Get
            End Property

            Public ReadOnly Property I062_表題_直工_内訳表_左大_N階層_端数処理Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI062_表題_直工_内訳表_左大_N階層_端数処理
                End Get
            End Property

            Public ReadOnly Property A011_経費区分名称_子設計書基本情報_事業名称タイトルColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA011_経費区分名称_子設計書基本情報_事業名称タイトル
                End Get
            End Property

            Public ReadOnly Property M012_基礎単価_冬期補正Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM012_基礎単価_冬期補正
                End Get
            End Property

            Public ReadOnly Property M014_基礎単価_機械賃貸長期割引Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM014_基礎単価_機械賃貸長期割引
                End Get
            End Property

            Public ReadOnly Property M021_損料単価_豪雪補正Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM021_損料単価_豪雪補正
                End Get
            End Property

            Public ReadOnly Property M033_労務費一括割増Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM033_労務費一括割増
                End Get
            End Property

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As U031Row
                Get
                    Return CType(Me.Rows(index), U031Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of U031Row) Implements Global.System.Collections.Generic.IEnumerable(Of U031Row).GetEnumerator
                Return Me.Rows.Cast(Of U031Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event U031RowChanging As U031RowChangeEventHandler
            Public Event U031RowChanged As U031RowChangeEventHandler
            Public Event U031RowDeleting As U031RowChangeEventHandler
            Public Event U031RowDeleted As U031RowChangeEventHandler

            Public Overloads Sub AddU031Row(ByVal row As U031Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewU031Row() As U031Row
                Return CType(Me.NewRow(), U031Row)
            End Function

            Public Sub RemoveU031Row(ByVal row As U031Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As U031DataTable = CType(MyBase.Clone(), U031DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New U031DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnL000_設計書No = MyBase.Columns("L000_設計書No")
                Me.columnL001_積算No = MyBase.Columns("L001_積算No")
                Me.columnA015_単価パターン名称_子設計書基本情報_事業者名 = MyBase.Columns("A015_単価パターン名称_子設計書基本情報_事業者名")
                Me.columnA018_ユニットプライス経費端数処理_子設計書基本情報_工事名称2 = MyBase.Columns("A018_ユニットプライス経費端数処理_子設計書基本情報_工事名称2")
                Me.columnA019_基礎単価損料単価_明細単価端数処理_子設計書基本情報_工事場所1 = MyBase.Columns("A019_基礎単価損料単価_明細単価端数処理_子設計書基本情報_工事場所1")
                Me.columnA020_単価表_明細数量端数処理1_単価表_子設計書基本情報_工事場所2 = MyBase.Columns("A020_単価表_明細数量端数処理1_単価表_子設計書基本情報_工事場所2")
                Me.columnA021_単価表_明細数量端数処理2_機械運転 = MyBase.Columns("A021_単価表_明細数量端数処理2_機械運転")
                Me.columnA022_単価表_明細数量端数処理3_基礎単価_材料費 = MyBase.Columns("A022_単価表_明細数量端数処理3_基礎単価_材料費")
                Me.columnA023_単価表_明細数量端数処理4_基礎単価_労務 = MyBase.Columns("A023_単価表_明細数量端数処理4_基礎単価_労務")
                Me.columnA024_単価表_明細数量端数処理5_基礎単価_経費 = MyBase.Columns("A024_単価表_明細数量端数処理5_基礎単価_経費")
                Me.columnA025_単価表_明細数量端数処理6_基礎単価_損料単価 = MyBase.Columns("A025_単価表_明細数量端数処理6_基礎単価_損料単価")
                Me.columnA026_単価表_明細数量端数処理7_基礎単価_市場単価 = MyBase.Columns("A026_単価表_明細数量端数処理7_基礎単価_市場単価")
                Me.columnA027_単価表_明細数量端数処理8_基礎単価_実行単価 = MyBase.Columns("A027_単価表_明細数量端数処理8_基礎単価_実行単価")
                Me.columnA028_単価表_明細数量端数処理9_損料単価 = MyBase.Columns("A028_単価表_明細数量端数処理9_損料単価")
                Me.columnA031_機械運転_明細数量端数処理2_燃料 = MyBase.Columns("A031_機械運転_明細数量端数処理2_燃料")
                Me.columnA032_機械運転_明細数量端数処理3_損耗費 = MyBase.Columns("A032_機械運転_明細数量端数処理3_損耗費")
                Me.columnA033_機械運転_明細数量端数処理4_賃料 = MyBase.Columns("A033_機械運転_明細数量端数処理4_賃料")
                Me.columnA034_機械運転_明細数量端数処理5_労務費 = MyBase.Columns("A034_機械運転_明細数量端数処理5_労務費")
                Me.columnA038_A_予備5 = MyBase.Columns("A038_A_予備5")
                Me.columnD000_対象年月日 = MyBase.Columns("D000_対象年月日")
                Me.columnI001_経費計算_最終計算種類 = MyBase.Columns("I001_経費計算_最終計算種類")
                Me.columnI005_経費合算_按分情報 = MyBase.Columns("I005_経費合算_按分情報")
                Me.columnI010_明細_直工_内訳表_含右大_N階層_丸め桁 = MyBase.Columns("I010_明細_直工_内訳表_含右大_N階層_丸め桁")
                Me.columnI011_明細_直工_内訳表_含右大_階層_端数処理 = MyBase.Columns("I011_明細_直工_内訳表_含右大_階層_端数処理")
                Me.columnI012_明細_共通仮設費_内訳表_含右大_N階層_丸め桁 = MyBase.Columns("I012_明細_共通仮設費_内訳表_含右大_N階層_丸め桁")
                Me.columnI013_明細_共通仮設費_内訳表_含右大_N階層_端数処理 = MyBase.Columns("I013_明細_共通仮設費_内訳表_含右大_N階層_端数処理")
                Me.columnI015_明細_直工_内訳表_左大_N階層_丸め桁 = MyBase.Columns("I015_明細_直工_内訳表_左大_N階層_丸め桁")
                Me.columnI017_明細_共通仮設費_内訳表_左大_N階層_丸め桁 = MyBase.Columns("I017_明細_共通仮設費_内訳表_左大_N階層_丸め桁")
                Me.columnI018_明細_共通仮設費_内訳表_左大_N階層_端数処理 = MyBase.Columns("I018_明細_共通仮設費_内訳表_左大_N階層_端数処理")
                Me.columnI020_明細_標準単価表_丸め桁 = MyBase.Columns("I020_明細_標準単価表_丸め桁")
                Me.columnI021_明細_標準単価表_端数処理 = MyBase.Columns("I021_明細_標準単価表_端数処理")
                Me.columnI022_表題_標準単価表_端数処理 = MyBase.Columns("I022_表題_標準単価表_端数処理")
                Me.columnI023_表題_標準単価表_有効桁数 = MyBase.Columns("I023_表題_標準単価表_有効桁数")
                Me.columnI030_明細_特別単価表_丸め桁 = MyBase.Columns("I030_明細_特別単価表_丸め桁")
                Me.columnI031_明細_特別単価表_端数処理 = MyBase.Columns("I031_明細_特別単価表_端数処理")
                Me.columnI032_表題_特別単価表_端数処理 = MyBase.Columns("I032_表題_特別単価表_端数処理")
                Me.columnI033_表題_特別単価表_有効桁数 = MyBase.Columns("I033_表題_特別単価表_有効桁数")
                Me.columnI040_明細_機械運転_丸め桁 = MyBase.Columns("I040_明細_機械運転_丸め桁")
                Me.columnI041_明細_機械運転_端数処理 = MyBase.Columns("I041_明細_機械運転_端数処理")
                Me.columnI042_表題_機械運転_端数処理 = MyBase.Columns("I042_表題_機械運転_端数処理")
                Me.columnI043_表題_機械運転_有効桁数 = MyBase.Columns("I043_表題_機械運転_有効桁数")
                Me.columnI052_率掛処理区分 = MyBase.Columns("I052_率掛処理区分")
                Me.columnI055_最低制限価格_区分 = MyBase.Columns("I055_最低制限価格_区分")
                Me.columnI060_単価表_歩掛_項目値 = MyBase.Columns("I060_単価表_歩掛_項目値")
                Me.columnI063_表題_共通仮設費_含右大_N階層_端数処理 = MyBase.Columns("I063_表題_共通仮設費_含右大_N階層_端数処理")
                Me.columnI064_表題_共通仮設費_左大_N階層_端数処理 = MyBase.Columns("I064_表題_共通仮設費_左大_N階層_端数処理")
                Me.columnI066_諸雑費端数処理 = MyBase.Columns("I066_諸雑費端数処理")
                Me.columnI067_特殊製品費自動設定_0_自動設定する_1_自動設定しない = MyBase.Columns("I067_特殊製品費自動設定_0_自動設定する_1_自動設定しない")
                Me.columnI070_単価表_明細数量端数処理強制_単価表 = MyBase.Columns("I070_単価表_明細数量端数処理強制_単価表")
                Me.columnI071_単価表_明細数量端数処理強制_機械運転 = MyBase.Columns("I071_単価表_明細数量端数処理強制_機械運転")
                Me.columnI072_単価表_明細数量端数処理強制_基礎単価_材料費 = MyBase.Columns("I072_単価表_明細数量端数処理強制_基礎単価_材料費")
                Me.columnI073_単価表_明細数量端数処理強制_基礎単価_労務費 = MyBase.Columns("I073_単価表_明細数量端数処理強制_基礎単価_労務費")
                Me.columnI074_単価表_明細数量端数処理強制_基礎単価_経費 = MyBase.Columns("I074_単価表_明細数量端数処理強制_基礎単価_経費")
                Me.columnI075_単価表_明細数量端数処理強制_基礎単価_損料単価 = MyBase.Columns("I075_単価表_明細数量端数処理強制_基礎単価_損料単価")
                Me.columnI076_単価表_明細数量端数処理強制_基礎単価_市場単価 = MyBase.Columns("I076_単価表_明細数量端数処理強制_基礎単価_市場単価")
                Me.columnI077_単価表_明細数量端数処理強制_基礎単価_実行単価 = MyBase.Columns("I077_単価表_明細数量端数処理強制_基礎単価_実行単価")
                Me.columnI078_単価表_明細数量端数処理強制_損料単価 = MyBase.Columns("I078_単価表_明細数量端数処理強制_損料単価")
                Me.columnI080_機械運転_明細数量端数処理強制_損料 = MyBase.Columns("I080_機械運転_明細数量端数処理強制_損料")
                Me.columnI081_機械運転_明細数量端数処理強制_燃料 = MyBase.Columns("I081_機械運転_明細数量端数処理強制_燃料")
                Me.columnI082_機械運転_明細数量端数処理強制_損耗費 = MyBase.Columns("I082_機械運転_明細数量端数処理強制_損耗費")
                Me.columnI083_機械運転_明細数量端数処理強制_賃料 = MyBase.Columns("I083_機械運転_明細数量端数処理強制_賃料")
                Me.columnI084_機械運転_明細数量端数処理強制_労務費 = MyBase.Columns("I084_機械運転_明細数量端数処理強制_労務費")
                Me.columnI085_I_予備1 = MyBase.Columns("I085_I_予備1")
                Me.columnI086_低入札価格_区分 = MyBase.Columns("I086_低入札価格_区分")
                Me.columnI089_I_予備2 = MyBase.Columns("I089_I_予備2")
                Me.columnI056_マイナス金額端数処理 = MyBase.Columns("I056_マイナス金額端数処理")
                Me.columnL010_明細_直工_内訳表_含右大_N階層_階層数 = MyBase.Columns("L010_明細_直工_内訳表_含右大_N階層_階層数")
                Me.columnL011_明細_共通仮設費_内訳表_含右大_N階層_階層数 = MyBase.Columns("L011_明細_共通仮設費_内訳表_含右大_N階層_階層数")
                Me.columnM010_基礎単価_賃料地域補正 = MyBase.Columns("M010_基礎単価_賃料地域補正")
                Me.columnM011_基礎単価_亜熱帯補正 = MyBase.Columns("M011_基礎単価_亜熱帯補正")
                Me.columnM013_基礎単価_通勤補正 = MyBase.Columns("M013_基礎単価_通勤補正")
                Me.columnM020_損料単価_風浪海域補正 = MyBase.Columns("M020_損料単価_風浪海域補正")
                Me.columnM030_機械運転_港湾船舶供用ランク = MyBase.Columns("M030_機械運転_港湾船舶供用ランク")
                Me.columnM031_端数処理_集計 = MyBase.Columns("M031_端数処理_集計")
                Me.columnM035_M_予備7 = MyBase.Columns("M035_M_予備7")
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
                Me.columnM900_M_予備8 = MyBase.Columns("M900_M_予備8")
                Me.columnS010_率掛処理_Percent = MyBase.Columns("S010_率掛処理_Percent")
                Me.columnS020_労務補正_時間外 = MyBase.Columns("S020_労務補正_時間外")
                Me.columnS021_労務補正_深夜 = MyBase.Columns("S021_労務補正_深夜")
                Me.columnS022_労務補正_休日 = MyBase.Columns("S022_労務補正_休日")
                Me.columnS030_率掛処理_材料 = MyBase.Columns("S030_率掛処理_材料")
                Me.columnS031_率掛処理_労務費 = MyBase.Columns("S031_率掛処理_労務費")
                Me.columnS032_率掛処理_経費 = MyBase.Columns("S032_率掛処理_経費")
                Me.columnS033_率掛処理_損料 = MyBase.Columns("S033_率掛処理_損料")
                Me.columnS034_率掛処理_市場単価 = MyBase.Columns("S034_率掛処理_市場単価")
                Me.columnS035_率掛処理_実行単価 = MyBase.Columns("S035_率掛処理_実行単価")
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
                Me.columnA016_県別仕様区分_子設計書基本情報_事業名称 = MyBase.Columns("A016_県別仕様区分_子設計書基本情報_事業名称")
                Me.columnA030_機械運転_明細数量端数処理1_損料 = MyBase.Columns("A030_機械運転_明細数量端数処理1_損料")
                Me.columnI016_明細_直工_内訳表_左大_N階層_端数処理 = MyBase.Columns("I016_明細_直工_内訳表_左大_N階層_端数処理")
                Me.columnI061_表題_直工_内訳表_含右大_N階層_端数処理 = MyBase.Columns("I061_表題_直工_内訳表_含右大_N階層_端数処理")
                Me.columnI062_表題_直工_内訳表_左大_N階層_端数処理 = MyBase.Columns("I062_表題_直工_内訳表_左大_N階層_端数処理")
                Me.columnA011_経費区分名称_子設計書基本情報_事業名称タイトル = MyBase.Columns("A011_経費区分名称_子設計書基本情報_事業名称タイトル")
                Me.columnM012_基礎単価_冬期補正 = MyBase.Columns("M012_基礎単価_冬期補正")
                Me.columnM014_基礎単価_機械賃貸長期割引 = MyBase.Columns("M014_基礎単価_機械賃貸長期割引")
                Me.columnM021_損料単価_豪雪補正 = MyBase.Columns("M021_損料単価_豪雪補正")
                Me.columnM033_労務費一括割増 = MyBase.Columns("M033_労務費一括割増")
            End Sub

            Private Sub InitClass()
                Me.columnL000_設計書No = New Global.System.Data.DataColumn("L000_設計書No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL000_設計書No)
                Me.columnL001_積算No = New Global.System.Data.DataColumn("L001_積算No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL001_積算No)
                Me.columnA015_単価パターン名称_子設計書基本情報_事業者名 = New Global.System.Data.DataColumn("A015_単価パターン名称_子設計書基本情報_事業者名", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA015_単価パターン名称_子設計書基本情報_事業者名)
                Me.columnA018_ユニットプライス経費端数処理_子設計書基本情報_工事名称2 = New Global.System.Data.DataColumn("A018_ユニットプライス経費端数処理_子設計書基本情報_工事名称2", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA018_ユニットプライス経費端数処理_子設計書基本情報_工事名称2)
                Me.columnA019_基礎単価損料単価_明細単価端数処理_子設計書基本情報_工事場所1 = New Global.System.Data.DataColumn("A019_基礎単価損料単価_明細単価端数処理_子設計書基本情報_工事場所1", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA019_基礎単価損料単価_明細単価端数処理_子設計書基本情報_工事場所1)
                Me.columnA020_単価表_明細数量端数処理1_単価表_子設計書基本情報_工事場所2 = New Global.System.Data.DataColumn("A020_単価表_明細数量端数処理1_単価表_子設計書基本情報_工事場所2", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA020_単価表_明細数量端数処理1_単価表_子設計書基本情報_工事場所2)
                Me.columnA021_単価表_明細数量端数処理2_機械運転 = New Global.System.Data.DataColumn("A021_単価表_明細数量端数処理2_機械運転", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA021_単価表_明細数量端数処理2_機械運転)
                Me.columnA022_単価表_明細数量端数処理3_基礎単価_材料費 = New Global.System.Data.DataColumn("A022_単価表_明細数量端数処理3_基礎単価_材料費", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA022_単価表_明細数量端数処理3_基礎単価_材料費)
                Me.columnA023_単価表_明細数量端数処理4_基礎単価_労務 = New Global.System.Data.DataColumn("A023_単価表_明細数量端数処理4_基礎単価_労務", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA023_単価表_明細数量端数処理4_基礎単価_労務)
                Me.columnA024_単価表_明細数量端数処理5_基礎単価_経費 = New Global.System.Data.DataColumn("A024_単価表_明細数量端数処理5_基礎単価_経費", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA024_単価表_明細数量端数処理5_基礎単価_経費)
                Me.columnA025_単価表_明細数量端数処理6_基礎単価_損料単価 = New Global.System.Data.DataColumn("A025_単価表_明細数量端数処理6_基礎単価_損料単価", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA025_単価表_明細数量端数処理6_基礎単価_損料単価)
                Me.columnA026_単価表_明細数量端数処理7_基礎単価_市場単価 = New Global.System.Data.DataColumn("A026_単価表_明細数量端数処理7_基礎単価_市場単価", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA026_単価表_明細数量端数処理7_基礎単価_市場単価)
                Me.columnA027_単価表_明細数量端数処理8_基礎単価_実行単価 = New Global.System.Data.DataColumn("A027_単価表_明細数量端数処理8_基礎単価_実行単価", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA027_単価表_明細数量端数処理8_基礎単価_実行単価)
                Me.columnA028_単価表_明細数量端数処理9_損料単価 = New Global.System.Data.DataColumn("A028_単価表_明細数量端数処理9_損料単価", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA028_単価表_明細数量端数処理9_損料単価)
                Me.columnA031_機械運転_明細数量端数処理2_燃料 = New Global.System.Data.DataColumn("A031_機械運転_明細数量端数処理2_燃料", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA031_機械運転_明細数量端数処理2_燃料)
                Me.columnA032_機械運転_明細数量端数処理3_損耗費 = New Global.System.Data.DataColumn("A032_機械運転_明細数量端数処理3_損耗費", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA032_機械運転_明細数量端数処理3_損耗費)
                Me.columnA033_機械運転_明細数量端数処理4_賃料 = New Global.System.Data.DataColumn("A033_機械運転_明細数量端数処理4_賃料", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA033_機械運転_明細数量端数処理4_賃料)
                Me.columnA034_機械運転_明細数量端数処理5_労務費 = New Global.System.Data.DataColumn("A034_機械運転_明細数量端数処理5_労務費", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA034_機械運転_明細数量端数処理5_労務費)
                Me.columnA038_A_予備5 = New Global.System.Data.DataColumn("A038_A_予備5", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA038_A_予備5)
                Me.columnD000_対象年月日 = New Global.System.Data.DataColumn("D000_対象年月日", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD000_対象年月日)
                Me.columnI001_経費計算_最終計算種類 = New Global.System.Data.DataColumn("I001_経費計算_最終計算種類", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI001_経費計算_最終計算種類)
                Me.columnI005_経費合算_按分情報 = New Global.System.Data.DataColumn("I005_経費合算_按分情報", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI005_経費合算_按分情報)
                Me.columnI010_明細_直工_内訳表_含右大_N階層_丸め桁 = New Global.System.Data.DataColumn("I010_明細_直工_内訳表_含右大_N階層_丸め桁", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI010_明細_直工_内訳表_含右大_N階層_丸め桁)
                Me.columnI011_明細_直工_内訳表_含右大_階層_端数処理 = New Global.System.Data.DataColumn("I011_明細_直工_内訳表_含右大_階層_端数処理", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI011_明細_直工_内訳表_含右大_階層_端数処理)
                Me.columnI012_明細_共通仮設費_内訳表_含右大_N階層_丸め桁 = New Global.System.Data.DataColumn("I012_明細_共通仮設費_内訳表_含右大_N階層_丸め桁", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI012_明細_共通仮設費_内訳表_含右大_N階層_丸め桁)
                Me.columnI013_明細_共通仮設費_内訳表_含右大_N階層_端数処理 = New Global.System.Data.DataColumn("I013_明細_共通仮設費_内訳表_含右大_N階層_端数処理", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI013_明細_共通仮設費_内訳表_含右大_N階層_端数処理)
                Me.columnI015_明細_直工_内訳表_左大_N階層_丸め桁 = New Global.System.Data.DataColumn("I015_明細_直工_内訳表_左大_N階層_丸め桁", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI015_明細_直工_内訳表_左大_N階層_丸め桁)
                Me.columnI017_明細_共通仮設費_内訳表_左大_N階層_丸め桁 = New Global.System.Data.DataColumn("I017_明細_共通仮設費_内訳表_左大_N階層_丸め桁", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI017_明細_共通仮設費_内訳表_左大_N階層_丸め桁)
                Me.columnI018_明細_共通仮設費_内訳表_左大_N階層_端数処理 = New Global.System.Data.DataColumn("I018_明細_共通仮設費_内訳表_左大_N階層_端数処理", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI018_明細_共通仮設費_内訳表_左大_N階層_端数処理)
                Me.columnI020_明細_標準単価表_丸め桁 = New Global.System.Data.DataColumn("I020_明細_標準単価表_丸め桁", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI020_明細_標準単価表_丸め桁)
                Me.columnI021_明細_標準単価表_端数処理 = New Global.System.Data.DataColumn("I021_明細_標準単価表_端数処理", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI021_明細_標準単価表_端数処理)
                Me.columnI022_表題_標準単価表_端数処理 = New Global.System.Data.DataColumn("I022_表題_標準単価表_端数処理", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI022_表題_標準単価表_端数処理)
                Me.columnI023_表題_標準単価表_有効桁数 = New Global.System.Data.DataColumn("I023_表題_標準単価表_有効桁数", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI023_表題_標準単価表_有効桁数)
                Me.columnI030_明細_特別単価表_丸め桁 = New Global.System.Data.DataColumn("I030_明細_特別単価表_丸め桁", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI030_明細_特別単価表_丸め桁)
                Me.columnI031_明細_特別単価表_端数処理 = New Global.System.Data.DataColumn("I031_明細_特別単価表_端数処理", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI031_明細_特別単価表_端数処理)
                Me.columnI032_表題_特別単価表_端数処理 = New Global.System.Data.DataColumn("I032_表題_特別単価表_端数処理", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI032_表題_特別単価表_端数処理)
                Me.columnI033_表題_特別単価表_有効桁数 = New Global.System.Data.DataColumn("I033_表題_特別単価表_有効桁数", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI033_表題_特別単価表_有効桁数)
                Me.columnI040_明細_機械運転_丸め桁 = New Global.System.Data.DataColumn("I040_明細_機械運転_丸め桁", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI040_明細_機械運転_丸め桁)
                Me.columnI041_明細_機械運転_端数処理 = New Global.System.Data.DataColumn("I041_明細_機械運転_端数処理", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI041_明細_機械運転_端数処理)
                Me.columnI042_表題_機械運転_端数処理 = New Global.System.Data.DataColumn("I042_表題_機械運転_端数処理", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI042_表題_機械運転_端数処理)
                Me.columnI043_表題_機械運転_有効桁数 = New Global.System.Data.DataColumn("I043_表題_機械運転_有効桁数", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI043_表題_機械運転_有効桁数)
                Me.columnI052_率掛処理区分 = New Global.System.Data.DataColumn("I052_率掛処理区分", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI052_率掛処理区分)
                Me.columnI055_最低制限価格_区分 = New Global.System.Data.DataColumn("I055_最低制限価格_区分", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI055_最低制限価格_区分)
                Me.columnI060_単価表_歩掛_項目値 = New Global.System.Data.DataColumn("I060_単価表_歩掛_項目値", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI060_単価表_歩掛_項目値)
                Me.columnI063_表題_共通仮設費_含右大_N階層_端数処理 = New Global.System.Data.DataColumn("I063_表題_共通仮設費_含右大_N階層_端数処理", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI063_表題_共通仮設費_含右大_N階層_端数処理)
                Me.columnI064_表題_共通仮設費_左大_N階層_端数処理 = New Global.System.Data.DataColumn("I064_表題_共通仮設費_左大_N階層_端数処理", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI064_表題_共通仮設費_左大_N階層_端数処理)
                Me.columnI066_諸雑費端数処理 = New Global.System.Data.DataColumn("I066_諸雑費端数処理", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI066_諸雑費端数処理)
                Me.columnI067_特殊製品費自動設定_0_自動設定する_1_自動設定しない = New Global.System.Data.DataColumn("I067_特殊製品費自動設定_0_自動設定する_1_自動設定しない", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI067_特殊製品費自動設定_0_自動設定する_1_自動設定しない)
                Me.columnI070_単価表_明細数量端数処理強制_単価表 = New Global.System.Data.DataColumn("I070_単価表_明細数量端数処理強制_単価表", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI070_単価表_明細数量端数処理強制_単価表)
                Me.columnI071_単価表_明細数量端数処理強制_機械運転 = New Global.System.Data.DataColumn("I071_単価表_明細数量端数処理強制_機械運転", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI071_単価表_明細数量端数処理強制_機械運転)
                Me.columnI072_単価表_明細数量端数処理強制_基礎単価_材料費 = New Global.System.Data.DataColumn("I072_単価表_明細数量端数処理強制_基礎単価_材料費", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI072_単価表_明細数量端数処理強制_基礎単価_材料費)
                Me.columnI073_単価表_明細数量端数処理強制_基礎単価_労務費 = New Global.System.Data.DataColumn("I073_単価表_明細数量端数処理強制_基礎単価_労務費", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI073_単価表_明細数量端数処理強制_基礎単価_労務費)
                Me.columnI074_単価表_明細数量端数処理強制_基礎単価_経費 = New Global.System.Data.DataColumn("I074_単価表_明細数量端数処理強制_基礎単価_経費", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI074_単価表_明細数量端数処理強制_基礎単価_経費)
                Me.columnI075_単価表_明細数量端数処理強制_基礎単価_損料単価 = New Global.System.Data.DataColumn("I075_単価表_明細数量端数処理強制_基礎単価_損料単価", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI075_単価表_明細数量端数処理強制_基礎単価_損料単価)
                Me.columnI076_単価表_明細数量端数処理強制_基礎単価_市場単価 = New Global.System.Data.DataColumn("I076_単価表_明細数量端数処理強制_基礎単価_市場単価", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI076_単価表_明細数量端数処理強制_基礎単価_市場単価)
                Me.columnI077_単価表_明細数量端数処理強制_基礎単価_実行単価 = New Global.System.Data.DataColumn("I077_単価表_明細数量端数処理強制_基礎単価_実行単価", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI077_単価表_明細数量端数処理強制_基礎単価_実行単価)
                Me.columnI078_単価表_明細数量端数処理強制_損料単価 = New Global.System.Data.DataColumn("I078_単価表_明細数量端数処理強制_損料単価", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI078_単価表_明細数量端数処理強制_損料単価)
                Me.columnI080_機械運転_明細数量端数処理強制_損料 = New Global.System.Data.DataColumn("I080_機械運転_明細数量端数処理強制_損料", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI080_機械運転_明細数量端数処理強制_損料)
                Me.columnI081_機械運転_明細数量端数処理強制_燃料 = New Global.System.Data.DataColumn("I081_機械運転_明細数量端数処理強制_燃料", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI081_機械運転_明細数量端数処理強制_燃料)
                Me.columnI082_機械運転_明細数量端数処理強制_損耗費 = New Global.System.Data.DataColumn("I082_機械運転_明細数量端数処理強制_損耗費", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI082_機械運転_明細数量端数処理強制_損耗費)
                Me.columnI083_機械運転_明細数量端数処理強制_賃料 = New Global.System.Data.DataColumn("I083_機械運転_明細数量端数処理強制_賃料", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI083_機械運転_明細数量端数処理強制_賃料)
                Me.columnI084_機械運転_明細数量端数処理強制_労務費 = New Global.System.Data.DataColumn("I084_機械運転_明細数量端数処理強制_労務費", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI084_機械運転_明細数量端数処理強制_労務費)
                Me.columnI085_I_予備1 = New Global.System.Data.DataColumn("I085_I_予備1", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI085_I_予備1)
                Me.columnI086_低入札価格_区分 = New Global.System.Data.DataColumn("I086_低入札価格_区分", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI086_低入札価格_区分)
                Me.columnI089_I_予備2 = New Global.System.Data.DataColumn("I089_I_予備2", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI089_I_予備2)
                Me.columnI056_マイナス金額端数処理 = New Global.System.Data.DataColumn("I056_マイナス金額端数処理", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI056_マイナス金額端数処理)
                Me.columnL010_明細_直工_内訳表_含右大_N階層_階層数 = New Global.System.Data.DataColumn("L010_明細_直工_内訳表_含右大_N階層_階層数", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL010_明細_直工_内訳表_含右大_N階層_階層数)
                Me.columnL011_明細_共通仮設費_内訳表_含右大_N階層_階層数 = New Global.System.Data.DataColumn("L011_明細_共通仮設費_内訳表_含右大_N階層_階層数", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL011_明細_共通仮設費_内訳表_含右大_N階層_階層数)
                Me.columnM010_基礎単価_賃料地域補正 = New Global.System.Data.DataColumn("M010_基礎単価_賃料地域補正", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM010_基礎単価_賃料地域補正)
                Me.columnM011_基礎単価_亜熱帯補正 = New Global.System.Data.DataColumn("M011_基礎単価_亜熱帯補正", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM011_基礎単価_亜熱帯補正)
                Me.columnM013_基礎単価_通勤補正 = New Global.System.Data.DataColumn("M013_基礎単価_通勤補正", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM013_基礎単価_通勤補正)
                Me.columnM020_損料単価_風浪海域補正 = New Global.System.Data.DataColumn("M020_損料単価_風浪海域補正", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM020_損料単価_風浪海域補正)
                Me.columnM030_機械運転_港湾船舶供用ランク = New Global.System.Data.DataColumn("M030_機械運転_港湾船舶供用ランク", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM030_機械運転_港湾船舶供用ランク)
                Me.columnM031_端数処理_集計 = New Global.System.Data.DataColumn("M031_端数処理_集計", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM031_端数処理_集計)
                Me.columnM035_M_予備7 = New Global.System.Data.DataColumn("M035_M_予備7", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM035_M_予備7)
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
                Me.columnM900_M_予備8 = New Global.System.Data.DataColumn("M900_M_予備8", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM900_M_予備8)
                Me.columnS010_率掛処理_Percent = New Global.System.Data.DataColumn("S010_率掛処理_Percent", GetType(Global.System.Single), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnS010_率掛処理_Percent)
                Me.columnS020_労務補正_時間外 = New Global.System.Data.DataColumn("S020_労務補正_時間外", GetType(Global.System.Single), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnS020_労務補正_時間外)
                Me.columnS021_労務補正_深夜 = New Global.System.Data.DataColumn("S021_労務補正_深夜", GetType(Global.System.Single), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnS021_労務補正_深夜)
                Me.columnS022_労務補正_休日 = New Global.System.Data.DataColumn("S022_労務補正_休日", GetType(Global.System.Single), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnS022_労務補正_休日)
                Me.columnS030_率掛処理_材料 = New Global.System.Data.DataColumn("S030_率掛処理_材料", GetType(Global.System.Single), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnS030_率掛処理_材料)
                Me.columnS031_率掛処理_労務費 = New Global.System.Data.DataColumn("S031_率掛処理_労務費", GetType(Global.System.Single), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnS031_率掛処理_労務費)
                Me.columnS032_率掛処理_経費 = New Global.System.Data.DataColumn("S032_率掛処理_経費", GetType(Global.System.Single), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnS032_率掛処理_経費)
                Me.columnS033_率掛処理_損料 = New Global.System.Data.DataColumn("S033_率掛処理_損料", GetType(Global.System.Single), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnS033_率掛処理_損料)
                Me.columnS034_率掛処理_市場単価 = New Global.System.Data.DataColumn("S034_率掛処理_市場単価", GetType(Global.System.Single), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnS034_率掛処理_市場単価)
                Me.columnS035_率掛処理_実行単価 = New Global.System.Data.DataColumn("S035_率掛処理_実行単価", GetType(Global.System.Single), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnS035_率掛処理_実行単価)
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
                Me.columnA016_県別仕様区分_子設計書基本情報_事業名称 = New Global.System.Data.DataColumn("A016_県別仕様区分_子設計書基本情報_事業名称", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA016_県別仕様区分_子設計書基本情報_事業名称)
                Me.columnA030_機械運転_明細数量端数処理1_損料 = New Global.System.Data.DataColumn("A030_機械運転_明細数量端数処理1_損料", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA030_機械運転_明細数量端数処理1_損料)
                Me.columnI016_明細_直工_内訳表_左大_N階層_端数処理 = New Global.System.Data.DataColumn("I016_明細_直工_内訳表_左大_N階層_端数処理", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI016_明細_直工_内訳表_左大_N階層_端数処理)
                Me.columnI061_表題_直工_内訳表_含右大_N階層_端数処理 = New Global.System.Data.DataColumn("I061_表題_直工_内訳表_含右大_N階層_端数処理", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI061_表題_直工_内訳表_含右大_N階層_端数処理)
                Me.columnI062_表題_直工_内訳表_左大_N階層_端数処理 = New Global.System.Data.DataColumn("I062_表題_直工_内訳表_左大_N階層_端数処理", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI062_表題_直工_内訳表_左大_N階層_端数処理)
                Me.columnA011_経費区分名称_子設計書基本情報_事業名称タイトル = New Global.System.Data.DataColumn("A011_経費区分名称_子設計書基本情報_事業名称タイトル", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA011_経費区分名称_子設計書基本情報_事業名称タイトル)
                Me.columnM012_基礎単価_冬期補正 = New Global.System.Data.DataColumn("M012_基礎単価_冬期補正", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM012_基礎単価_冬期補正)
                Me.columnM014_基礎単価_機械賃貸長期割引 = New Global.System.Data.DataColumn("M014_基礎単価_機械賃貸長期割引", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM014_基礎単価_機械賃貸長期割引)
                Me.columnM021_損料単価_豪雪補正 = New Global.System.Data.DataColumn("M021_損料単価_豪雪補正", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM021_損料単価_豪雪補正)
                Me.columnM033_労務費一括割増 = New Global.System.Data.DataColumn("M033_労務費一括割増", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM033_労務費一括割増)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New U031Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(U031Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent U031RowChanged(Me, New U031RowChangeEvent(CType(e.Row, U031Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent U031RowChanging(Me, New U031RowChangeEvent(CType(e.Row, U031Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent U031RowDeleted(Me, New U031RowChangeEvent(CType(e.Row, U031Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent U031RowDeleting(Me, New U031RowChangeEvent(CType(e.Row, U031Row), e.Action))
            End Sub

        End Class

        Partial Public Class U031Row
            Inherits Global.System.Data.DataRow

            Private tableU031 As U031DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableU031 = CType(Me.Table, U031DataTable)
            End Sub

            Public Property L000_設計書No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU031.L000_設計書NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'L000_設計書No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU031.L000_設計書NoColumn) = value
                End Set
            End Property

            Public Property L001_積算No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU031.L001_積算NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'L001_積算No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU031.L001_積算NoColumn) = value
                End Set
            End Property

            Public Property A015_単価パターン名称_子設計書基本情報_事業者名() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.A015_単価パターン名称_子設計書基本情報_事業者名Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'A015_単価パターン名称_子設計書基本情報_事業者名' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.A015_単価パターン名称_子設計書基本情報_事業者名Column) = value
                End Set
            End Property

            Public Property A018_ユニットプライス経費端数処理_子設計書基本情報_工事名称2() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.A018_ユニットプライス経費端数処理_子設計書基本情報_工事名称2Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'A018_ユニットプライス経費端数処理_子設計書基本情報_工事名称2' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.A018_ユニットプライス経費端数処理_子設計書基本情報_工事名称2Column) = value
                End Set
            End Property

            Public Property A019_基礎単価損料単価_明細単価端数処理_子設計書基本情報_工事場所1() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.A019_基礎単価損料単価_明細単価端数処理_子設計書基本情報_工事場所1Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'A019_基礎単価損料単価_明細単価端数処理_子設計書基本情報_工事場所1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.A019_基礎単価損料単価_明細単価端数処理_子設計書基本情報_工事場所1Column) = value
                End Set
            End Property

            Public Property A020_単価表_明細数量端数処理1_単価表_子設計書基本情報_工事場所2() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.A020_単価表_明細数量端数処理1_単価表_子設計書基本情報_工事場所2Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'A020_単価表_明細数量端数処理1_単価表_子設計書基本情報_工事場所2' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.A020_単価表_明細数量端数処理1_単価表_子設計書基本情報_工事場所2Column) = value
                End Set
            End Property

            Public Property A021_単価表_明細数量端数処理2_機械運転() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.A021_単価表_明細数量端数処理2_機械運転Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'A021_単価表_明細数量端数処理2_機械運転' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.A021_単価表_明細数量端数処理2_機械運転Column) = value
                End Set
            End Property

            Public Property A022_単価表_明細数量端数処理3_基礎単価_材料費() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.A022_単価表_明細数量端数処理3_基礎単価_材料費Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'A022_単価表_明細数量端数処理3_基礎単価_材料費' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.A022_単価表_明細数量端数処理3_基礎単価_材料費Column) = value
                End Set
            End Property

            Public Property A023_単価表_明細数量端数処理4_基礎単価_労務() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.A023_単価表_明細数量端数処理4_基礎単価_労務Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'A023_単価表_明細数量端数処理4_基礎単価_労務' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.A023_単価表_明細数量端数処理4_基礎単価_労務Column) = value
                End Set
            End Property

            Public Property A024_単価表_明細数量端数処理5_基礎単価_経費() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.A024_単価表_明細数量端数処理5_基礎単価_経費Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'A024_単価表_明細数量端数処理5_基礎単価_経費' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.A024_単価表_明細数量端数処理5_基礎単価_経費Column) = value
                End Set
            End Property

            Public Property A025_単価表_明細数量端数処理6_基礎単価_損料単価() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.A025_単価表_明細数量端数処理6_基礎単価_損料単価Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'A025_単価表_明細数量端数処理6_基礎単価_損料単価' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.A025_単価表_明細数量端数処理6_基礎単価_損料単価Column) = value
                End Set
            End Property

            Public Property A026_単価表_明細数量端数処理7_基礎単価_市場単価() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.A026_単価表_明細数量端数処理7_基礎単価_市場単価Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'A026_単価表_明細数量端数処理7_基礎単価_市場単価' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.A026_単価表_明細数量端数処理7_基礎単価_市場単価Column) = value
                End Set
            End Property

            Public Property A027_単価表_明細数量端数処理8_基礎単価_実行単価() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.A027_単価表_明細数量端数処理8_基礎単価_実行単価Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'A027_単価表_明細数量端数処理8_基礎単価_実行単価' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.A027_単価表_明細数量端数処理8_基礎単価_実行単価Column) = value
                End Set
            End Property

            Public Property A028_単価表_明細数量端数処理9_損料単価() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.A028_単価表_明細数量端数処理9_損料単価Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'A028_単価表_明細数量端数処理9_損料単価' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.A028_単価表_明細数量端数処理9_損料単価Column) = value
                End Set
            End Property

            Public Property A031_機械運転_明細数量端数処理2_燃料() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.A031_機械運転_明細数量端数処理2_燃料Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'A031_機械運転_明細数量端数処理2_燃料' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.A031_機械運転_明細数量端数処理2_燃料Column) = value
                End Set
            End Property

            Public Property A032_機械運転_明細数量端数処理3_損耗費() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.A032_機械運転_明細数量端数処理3_損耗費Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'A032_機械運転_明細数量端数処理3_損耗費' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.A032_機械運転_明細数量端数処理3_損耗費Column) = value
                End Set
            End Property

            Public Property A033_機械運転_明細数量端数処理4_賃料() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.A033_機械運転_明細数量端数処理4_賃料Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'A033_機械運転_明細数量端数処理4_賃料' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.A033_機械運転_明細数量端数処理4_賃料Column) = value
                End Set
            End Property

            Public Property A034_機械運転_明細数量端数処理5_労務費() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.A034_機械運転_明細数量端数処理5_労務費Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'A034_機械運転_明細数量端数処理5_労務費' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.A034_機械運転_明細数量端数処理5_労務費Column) = value
                End Set
            End Property

            Public Property A038_A_予備5() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.A038_A_予備5Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'A038_A_予備5' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.A038_A_予備5Column) = value
                End Set
            End Property

            Public Property D000_対象年月日() As Date
                Get
                    Try
                        Return CType(Me(Me.tableU031.D000_対象年月日Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'D000_対象年月日' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableU031.D000_対象年月日Column) = value
                End Set
            End Property

            Public Property I001_経費計算_最終計算種類() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I001_経費計算_最終計算種類Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I001_経費計算_最終計算種類' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I001_経費計算_最終計算種類Column) = value
                End Set
            End Property

            Public Property I005_経費合算_按分情報() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I005_経費合算_按分情報Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I005_経費合算_按分情報' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I005_経費合算_按分情報Column) = value
                End Set
            End Property

            Public Property I010_明細_直工_内訳表_含右大_N階層_丸め桁() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I010_明細_直工_内訳表_含右大_N階層_丸め桁Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I010_明細_直工_内訳表_含右大_N階層_丸め桁' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I010_明細_直工_内訳表_含右大_N階層_丸め桁Column) = value
                End Set
            End Property

            Public Property I011_明細_直工_内訳表_含右大_階層_端数処理() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I011_明細_直工_内訳表_含右大_階層_端数処理Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I011_明細_直工_内訳表_含右大_階層_端数処理' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I011_明細_直工_内訳表_含右大_階層_端数処理Column) = value
                End Set
            End Property

            Public Property I012_明細_共通仮設費_内訳表_含右大_N階層_丸め桁() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I012_明細_共通仮設費_内訳表_含右大_N階層_丸め桁Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I012_明細_共通仮設費_内訳表_含右大_N階層_丸め桁' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I012_明細_共通仮設費_内訳表_含右大_N階層_丸め桁Column) = value
                End Set
            End Property

            Public Property I013_明細_共通仮設費_内訳表_含右大_N階層_端数処理() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I013_明細_共通仮設費_内訳表_含右大_N階層_端数処理Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I013_明細_共通仮設費_内訳表_含右大_N階層_端数処理' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I013_明細_共通仮設費_内訳表_含右大_N階層_端数処理Column) = value
                End Set
            End Property

            Public Property I015_明細_直工_内訳表_左大_N階層_丸め桁() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I015_明細_直工_内訳表_左大_N階層_丸め桁Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I015_明細_直工_内訳表_左大_N階層_丸め桁' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I015_明細_直工_内訳表_左大_N階層_丸め桁Column) = value
                End Set
            End Property

            Public Property I017_明細_共通仮設費_内訳表_左大_N階層_丸め桁() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I017_明細_共通仮設費_内訳表_左大_N階層_丸め桁Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I017_明細_共通仮設費_内訳表_左大_N階層_丸め桁' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I017_明細_共通仮設費_内訳表_左大_N階層_丸め桁Column) = value
                End Set
            End Property

            Public Property I018_明細_共通仮設費_内訳表_左大_N階層_端数処理() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I018_明細_共通仮設費_内訳表_左大_N階層_端数処理Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I018_明細_共通仮設費_内訳表_左大_N階層_端数処理' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I018_明細_共通仮設費_内訳表_左大_N階層_端数処理Column) = value
                End Set
            End Property

            Public Property I020_明細_標準単価表_丸め桁() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I020_明細_標準単価表_丸め桁Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I020_明細_標準単価表_丸め桁' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I020_明細_標準単価表_丸め桁Column) = value
                End Set
            End Property

            Public Property I021_明細_標準単価表_端数処理() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I021_明細_標準単価表_端数処理Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I021_明細_標準単価表_端数処理' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I021_明細_標準単価表_端数処理Column) = value
                End Set
            End Property

            Public Property I022_表題_標準単価表_端数処理() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I022_表題_標準単価表_端数処理Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I022_表題_標準単価表_端数処理' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I022_表題_標準単価表_端数処理Column) = value
                End Set
            End Property

            Public Property I023_表題_標準単価表_有効桁数() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I023_表題_標準単価表_有効桁数Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I023_表題_標準単価表_有効桁数' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I023_表題_標準単価表_有効桁数Column) = value
                End Set
            End Property

            Public Property I030_明細_特別単価表_丸め桁() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I030_明細_特別単価表_丸め桁Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I030_明細_特別単価表_丸め桁' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I030_明細_特別単価表_丸め桁Column) = value
                End Set
            End Property

            Public Property I031_明細_特別単価表_端数処理() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I031_明細_特別単価表_端数処理Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I031_明細_特別単価表_端数処理' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I031_明細_特別単価表_端数処理Column) = value
                End Set
            End Property

            Public Property I032_表題_特別単価表_端数処理() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I032_表題_特別単価表_端数処理Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I032_表題_特別単価表_端数処理' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I032_表題_特別単価表_端数処理Column) = value
                End Set
            End Property

            Public Property I033_表題_特別単価表_有効桁数() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I033_表題_特別単価表_有効桁数Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I033_表題_特別単価表_有効桁数' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I033_表題_特別単価表_有効桁数Column) = value
                End Set
            End Property

            Public Property I040_明細_機械運転_丸め桁() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I040_明細_機械運転_丸め桁Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I040_明細_機械運転_丸め桁' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I040_明細_機械運転_丸め桁Column) = value
                End Set
            End Property

            Public Property I041_明細_機械運転_端数処理() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I041_明細_機械運転_端数処理Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I041_明細_機械運転_端数処理' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I041_明細_機械運転_端数処理Column) = value
                End Set
            End Property

            Public Property I042_表題_機械運転_端数処理() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I042_表題_機械運転_端数処理Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I042_表題_機械運転_端数処理' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I042_表題_機械運転_端数処理Column) = value
                End Set
            End Property

            Public Property I043_表題_機械運転_有効桁数() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I043_表題_機械運転_有効桁数Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I043_表題_機械運転_有効桁数' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I043_表題_機械運転_有効桁数Column) = value
                End Set
            End Property

            Public Property I052_率掛処理区分() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I052_率掛処理区分Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I052_率掛処理区分' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I052_率掛処理区分Column) = value
                End Set
            End Property

            Public Property I055_最低制限価格_区分() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I055_最低制限価格_区分Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I055_最低制限価格_区分' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I055_最低制限価格_区分Column) = value
                End Set
            End Property

            Public Property I060_単価表_歩掛_項目値() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I060_単価表_歩掛_項目値Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I060_単価表_歩掛_項目値' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I060_単価表_歩掛_項目値Column) = value
                End Set
            End Property

            Public Property I063_表題_共通仮設費_含右大_N階層_端数処理() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I063_表題_共通仮設費_含右大_N階層_端数処理Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I063_表題_共通仮設費_含右大_N階層_端数処理' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I063_表題_共通仮設費_含右大_N階層_端数処理Column) = value
                End Set
            End Property

            Public Property I064_表題_共通仮設費_左大_N階層_端数処理() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I064_表題_共通仮設費_左大_N階層_端数処理Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I064_表題_共通仮設費_左大_N階層_端数処理' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I064_表題_共通仮設費_左大_N階層_端数処理Column) = value
                End Set
            End Property

            Public Property I066_諸雑費端数処理() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I066_諸雑費端数処理Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I066_諸雑費端数処理' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I066_諸雑費端数処理Column) = value
                End Set
            End Property

            Public Property I067_特殊製品費自動設定_0_自動設定する_1_自動設定しない() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I067_特殊製品費自動設定_0_自動設定する_1_自動設定しないColumn), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I067_特殊製品費自動設定_0_自動設定する_1_自動設定しない' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I067_特殊製品費自動設定_0_自動設定する_1_自動設定しないColumn) = value
                End Set
            End Property

            Public Property I070_単価表_明細数量端数処理強制_単価表() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I070_単価表_明細数量端数処理強制_単価表Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I070_単価表_明細数量端数処理強制_単価表' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I070_単価表_明細数量端数処理強制_単価表Column) = value
                End Set
            End Property

            Public Property I071_単価表_明細数量端数処理強制_機械運転() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I071_単価表_明細数量端数処理強制_機械運転Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I071_単価表_明細数量端数処理強制_機械運転' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I071_単価表_明細数量端数処理強制_機械運転Column) = value
                End Set
            End Property

            Public Property I072_単価表_明細数量端数処理強制_基礎単価_材料費() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I072_単価表_明細数量端数処理強制_基礎単価_材料費Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I072_単価表_明細数量端数処理強制_基礎単価_材料費' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I072_単価表_明細数量端数処理強制_基礎単価_材料費Column) = value
                End Set
            End Property

            Public Property I073_単価表_明細数量端数処理強制_基礎単価_労務費() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I073_単価表_明細数量端数処理強制_基礎単価_労務費Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I073_単価表_明細数量端数処理強制_基礎単価_労務費' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I073_単価表_明細数量端数処理強制_基礎単価_労務費Column) = value
                End Set
            End Property

            Public Property I074_単価表_明細数量端数処理強制_基礎単価_経費() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I074_単価表_明細数量端数処理強制_基礎単価_経費Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I074_単価表_明細数量端数処理強制_基礎単価_経費' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I074_単価表_明細数量端数処理強制_基礎単価_経費Column) = value
                End Set
            End Property

            Public Property I075_単価表_明細数量端数処理強制_基礎単価_損料単価() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I075_単価表_明細数量端数処理強制_基礎単価_損料単価Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I075_単価表_明細数量端数処理強制_基礎単価_損料単価' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I075_単価表_明細数量端数処理強制_基礎単価_損料単価Column) = value
                End Set
            End Property

            Public Property I076_単価表_明細数量端数処理強制_基礎単価_市場単価() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I076_単価表_明細数量端数処理強制_基礎単価_市場単価Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I076_単価表_明細数量端数処理強制_基礎単価_市場単価' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I076_単価表_明細数量端数処理強制_基礎単価_市場単価Column) = value
                End Set
            End Property

            Public Property I077_単価表_明細数量端数処理強制_基礎単価_実行単価() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I077_単価表_明細数量端数処理強制_基礎単価_実行単価Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I077_単価表_明細数量端数処理強制_基礎単価_実行単価' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I077_単価表_明細数量端数処理強制_基礎単価_実行単価Column) = value
                End Set
            End Property

            Public Property I078_単価表_明細数量端数処理強制_損料単価() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I078_単価表_明細数量端数処理強制_損料単価Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I078_単価表_明細数量端数処理強制_損料単価' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I078_単価表_明細数量端数処理強制_損料単価Column) = value
                End Set
            End Property

            Public Property I080_機械運転_明細数量端数処理強制_損料() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I080_機械運転_明細数量端数処理強制_損料Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I080_機械運転_明細数量端数処理強制_損料' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I080_機械運転_明細数量端数処理強制_損料Column) = value
                End Set
            End Property

            Public Property I081_機械運転_明細数量端数処理強制_燃料() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I081_機械運転_明細数量端数処理強制_燃料Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I081_機械運転_明細数量端数処理強制_燃料' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I081_機械運転_明細数量端数処理強制_燃料Column) = value
                End Set
            End Property

            Public Property I082_機械運転_明細数量端数処理強制_損耗費() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I082_機械運転_明細数量端数処理強制_損耗費Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I082_機械運転_明細数量端数処理強制_損耗費' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I082_機械運転_明細数量端数処理強制_損耗費Column) = value
                End Set
            End Property

            Public Property I083_機械運転_明細数量端数処理強制_賃料() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I083_機械運転_明細数量端数処理強制_賃料Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I083_機械運転_明細数量端数処理強制_賃料' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I083_機械運転_明細数量端数処理強制_賃料Column) = value
                End Set
            End Property

            Public Property I084_機械運転_明細数量端数処理強制_労務費() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I084_機械運転_明細数量端数処理強制_労務費Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I084_機械運転_明細数量端数処理強制_労務費' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I084_機械運転_明細数量端数処理強制_労務費Column) = value
                End Set
            End Property

            Public Property I085_I_予備1() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I085_I_予備1Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I085_I_予備1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I085_I_予備1Column) = value
                End Set
            End Property

            Public Property I086_低入札価格_区分() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I086_低入札価格_区分Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I086_低入札価格_区分' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I086_低入札価格_区分Column) = value
                End Set
            End Property

            Public Property I089_I_予備2() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I089_I_予備2Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I089_I_予備2' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I089_I_予備2Column) = value
                End Set
            End Property

            Public Property I056_マイナス金額端数処理() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I056_マイナス金額端数処理Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I056_マイナス金額端数処理' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I056_マイナス金額端数処理Column) = value
                End Set
            End Property

            Public Property L010_明細_直工_内訳表_含右大_N階層_階層数() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU031.L010_明細_直工_内訳表_含右大_N階層_階層数Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'L010_明細_直工_内訳表_含右大_N階層_階層数' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU031.L010_明細_直工_内訳表_含右大_N階層_階層数Column) = value
                End Set
            End Property

            Public Property L011_明細_共通仮設費_内訳表_含右大_N階層_階層数() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU031.L011_明細_共通仮設費_内訳表_含右大_N階層_階層数Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'L011_明細_共通仮設費_内訳表_含右大_N階層_階層数' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU031.L011_明細_共通仮設費_内訳表_含右大_N階層_階層数Column) = value
                End Set
            End Property

            Public Property M010_基礎単価_賃料地域補正() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M010_基礎単価_賃料地域補正Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M010_基礎単価_賃料地域補正' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M010_基礎単価_賃料地域補正Column) = value
                End Set
            End Property

            Public Property M011_基礎単価_亜熱帯補正() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M011_基礎単価_亜熱帯補正Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M011_基礎単価_亜熱帯補正' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M011_基礎単価_亜熱帯補正Column) = value
                End Set
            End Property

            Public Property M013_基礎単価_通勤補正() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M013_基礎単価_通勤補正Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M013_基礎単価_通勤補正' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M013_基礎単価_通勤補正Column) = value
                End Set
            End Property

            Public Property M020_損料単価_風浪海域補正() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M020_損料単価_風浪海域補正Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M020_損料単価_風浪海域補正' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M020_損料単価_風浪海域補正Column) = value
                End Set
            End Property

            Public Property M030_機械運転_港湾船舶供用ランク() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M030_機械運転_港湾船舶供用ランクColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M030_機械運転_港湾船舶供用ランク' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M030_機械運転_港湾船舶供用ランクColumn) = value
                End Set
            End Property

            Public Property M031_端数処理_集計() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M031_端数処理_集計Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M031_端数処理_集計' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M031_端数処理_集計Column) = value
                End Set
            End Property

            Public Property M035_M_予備7() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M035_M_予備7Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M035_M_予備7' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M035_M_予備7Column) = value
                End Set
            End Property

            Public Property M150_損料単価01位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M150_損料単価01位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M150_損料単価01位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M150_損料単価01位Column) = value
                End Set
            End Property

            Public Property M151_損料単価02位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M151_損料単価02位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M151_損料単価02位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M151_損料単価02位Column) = value
                End Set
            End Property

            Public Property M152_損料単価03位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M152_損料単価03位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M152_損料単価03位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M152_損料単価03位Column) = value
                End Set
            End Property

            Public Property M153_損料単価04位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M153_損料単価04位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M153_損料単価04位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M153_損料単価04位Column) = value
                End Set
            End Property

            Public Property M154_損料単価05位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M154_損料単価05位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M154_損料単価05位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M154_損料単価05位Column) = value
                End Set
            End Property

            Public Property M155_損料単価06位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M155_損料単価06位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M155_損料単価06位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M155_損料単価06位Column) = value
                End Set
            End Property

            Public Property M156_損料単価07位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M156_損料単価07位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M156_損料単価07位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M156_損料単価07位Column) = value
                End Set
            End Property

            Public Property M157_損料単価08位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M157_損料単価08位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M157_損料単価08位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M157_損料単価08位Column) = value
                End Set
            End Property

            Public Property M158_損料単価09位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M158_損料単価09位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M158_損料単価09位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M158_損料単価09位Column) = value
                End Set
            End Property

            Public Property M159_損料単価10位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M159_損料単価10位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M159_損料単価10位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M159_損料単価10位Column) = value
                End Set
            End Property

            Public Property M900_M_予備8() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M900_M_予備8Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M900_M_予備8' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M900_M_予備8Column) = value
                End Set
            End Property

            Public Property S010_率掛処理_Percent() As Single
                Get
                    Try
                        Return CType(Me(Me.tableU031.S010_率掛処理_PercentColumn), Single)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'S010_率掛処理_Percent' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Single)
                    Me(Me.tableU031.S010_率掛処理_PercentColumn) = value
                End Set
            End Property

            Public Property S020_労務補正_時間外() As Single
                Get
                    Try
                        Return CType(Me(Me.tableU031.S020_労務補正_時間外Column), Single)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'S020_労務補正_時間外' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Single)
                    Me(Me.tableU031.S020_労務補正_時間外Column) = value
                End Set
            End Property

            Public Property S021_労務補正_深夜() As Single
                Get
                    Try
                        Return CType(Me(Me.tableU031.S021_労務補正_深夜Column), Single)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'S021_労務補正_深夜' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Single)
                    Me(Me.tableU031.S021_労務補正_深夜Column) = value
                End Set
            End Property

            Public Property S022_労務補正_休日() As Single
                Get
                    Try
                        Return CType(Me(Me.tableU031.S022_労務補正_休日Column), Single)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'S022_労務補正_休日' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Single)
                    Me(Me.tableU031.S022_労務補正_休日Column) = value
                End Set
            End Property

            Public Property S030_率掛処理_材料() As Single
                Get
                    Try
                        Return CType(Me(Me.tableU031.S030_率掛処理_材料Column), Single)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'S030_率掛処理_材料' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Single)
                    Me(Me.tableU031.S030_率掛処理_材料Column) = value
                End Set
            End Property

            Public Property S031_率掛処理_労務費() As Single
                Get
                    Try
                        Return CType(Me(Me.tableU031.S031_率掛処理_労務費Column), Single)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'S031_率掛処理_労務費' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Single)
                    Me(Me.tableU031.S031_率掛処理_労務費Column) = value
                End Set
            End Property

            Public Property S032_率掛処理_経費() As Single
                Get
                    Try
                        Return CType(Me(Me.tableU031.S032_率掛処理_経費Column), Single)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'S032_率掛処理_経費' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Single)
                    Me(Me.tableU031.S032_率掛処理_経費Column) = value
                End Set
            End Property

            Public Property S033_率掛処理_損料() As Single
                Get
                    Try
                        Return CType(Me(Me.tableU031.S033_率掛処理_損料Column), Single)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'S033_率掛処理_損料' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Single)
                    Me(Me.tableU031.S033_率掛処理_損料Column) = value
                End Set
            End Property

            Public Property S034_率掛処理_市場単価() As Single
                Get
                    Try
                        Return CType(Me(Me.tableU031.S034_率掛処理_市場単価Column), Single)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'S034_率掛処理_市場単価' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Single)
                    Me(Me.tableU031.S034_率掛処理_市場単価Column) = value
                End Set
            End Property

            Public Property S035_率掛処理_実行単価() As Single
                Get
                    Try
                        Return CType(Me(Me.tableU031.S035_率掛処理_実行単価Column), Single)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'S035_率掛処理_実行単価' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Single)
                    Me(Me.tableU031.S035_率掛処理_実行単価Column) = value
                End Set
            End Property

            Public Property M100_基礎単価01位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M100_基礎単価01位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M100_基礎単価01位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M100_基礎単価01位Column) = value
                End Set
            End Property

            Public Property M101_基礎単価02位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M101_基礎単価02位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M101_基礎単価02位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M101_基礎単価02位Column) = value
                End Set
            End Property

            Public Property M102_基礎単価03位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M102_基礎単価03位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M102_基礎単価03位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M102_基礎単価03位Column) = value
                End Set
            End Property

            Public Property M103_基礎単価04位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M103_基礎単価04位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M103_基礎単価04位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M103_基礎単価04位Column) = value
                End Set
            End Property

            Public Property M104_基礎単価05位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M104_基礎単価05位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M104_基礎単価05位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M104_基礎単価05位Column) = value
                End Set
            End Property

            Public Property M105_基礎単価06位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M105_基礎単価06位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M105_基礎単価06位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M105_基礎単価06位Column) = value
                End Set
            End Property

            Public Property M106_基礎単価07位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M106_基礎単価07位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M106_基礎単価07位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M106_基礎単価07位Column) = value
                End Set
            End Property

            Public Property M107_基礎単価08位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M107_基礎単価08位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M107_基礎単価08位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M107_基礎単価08位Column) = value
                End Set
            End Property

            Public Property M108_基礎単価09位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M108_基礎単価09位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M108_基礎単価09位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M108_基礎単価09位Column) = value
                End Set
            End Property

            Public Property M109_基礎単価10位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M109_基礎単価10位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M109_基礎単価10位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M109_基礎単価10位Column) = value
                End Set
            End Property

            Public Property M110_基礎単価11位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M110_基礎単価11位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M110_基礎単価11位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M110_基礎単価11位Column) = value
                End Set
            End Property

            Public Property M111_基礎単価12位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M111_基礎単価12位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M111_基礎単価12位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M111_基礎単価12位Column) = value
                End Set
            End Property

            Public Property M112_基礎単価13位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M112_基礎単価13位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M112_基礎単価13位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M112_基礎単価13位Column) = value
                End Set
            End Property

            Public Property M113_基礎単価14位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M113_基礎単価14位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M113_基礎単価14位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M113_基礎単価14位Column) = value
                End Set
            End Property

            Public Property M114_基礎単価15位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M114_基礎単価15位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M114_基礎単価15位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M114_基礎単価15位Column) = value
                End Set
            End Property

            Public Property M115_基礎単価16位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M115_基礎単価16位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M115_基礎単価16位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M115_基礎単価16位Column) = value
                End Set
            End Property

            Public Property M116_基礎単価17位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M116_基礎単価17位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M116_基礎単価17位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M116_基礎単価17位Column) = value
                End Set
            End Property

            Public Property M117_基礎単価18位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M117_基礎単価18位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M117_基礎単価18位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M117_基礎単価18位Column) = value
                End Set
            End Property

            Public Property M118_基礎単価19位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M118_基礎単価19位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M118_基礎単価19位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M118_基礎単価19位Column) = value
                End Set
            End Property

            Public Property M119_基礎単価20位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M119_基礎単価20位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M119_基礎単価20位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M119_基礎単価20位Column) = value
                End Set
            End Property

            Public Property A016_県別仕様区分_子設計書基本情報_事業名称() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.A016_県別仕様区分_子設計書基本情報_事業名称Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'A016_県別仕様区分_子設計書基本情報_事業名称' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.A016_県別仕様区分_子設計書基本情報_事業名称Column) = value
                End Set
            End Property

            Public Property A030_機械運転_明細数量端数処理1_損料() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.A030_機械運転_明細数量端数処理1_損料Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'A030_機械運転_明細数量端数処理1_損料' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.A030_機械運転_明細数量端数処理1_損料Column) = value
                End Set
            End Property

            Public Property I016_明細_直工_内訳表_左大_N階層_端数処理() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I016_明細_直工_内訳表_左大_N階層_端数処理Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I016_明細_直工_内訳表_左大_N階層_端数処理' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I016_明細_直工_内訳表_左大_N階層_端数処理Column) = value
                End Set
            End Property

            Public Property I061_表題_直工_内訳表_含右大_N階層_端数処理() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I061_表題_直工_内訳表_含右大_N階層_端数処理Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I061_表題_直工_内訳表_含右大_N階層_端数処理' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I061_表題_直工_内訳表_含右大_N階層_端数処理Column) = value
                End Set
            End Property

            Public Property I062_表題_直工_内訳表_左大_N階層_端数処理() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU031.I062_表題_直工_内訳表_左大_N階層_端数処理Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'I062_表題_直工_内訳表_左大_N階層_端数処理' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU031.I062_表題_直工_内訳表_左大_N階層_端数処理Column) = value
                End Set
            End Property

            Public Property A011_経費区分名称_子設計書基本情報_事業名称タイトル() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.A011_経費区分名称_子設計書基本情報_事業名称タイトルColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'A011_経費区分名称_子設計書基本情報_事業名称タイトル' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.A011_経費区分名称_子設計書基本情報_事業名称タイトルColumn) = value
                End Set
            End Property

            Public Property M012_基礎単価_冬期補正() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M012_基礎単価_冬期補正Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M012_基礎単価_冬期補正' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M012_基礎単価_冬期補正Column) = value
                End Set
            End Property

            Public Property M014_基礎単価_機械賃貸長期割引() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M014_基礎単価_機械賃貸長期割引Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M014_基礎単価_機械賃貸長期割引' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M014_基礎単価_機械賃貸長期割引Column) = value
                End Set
            End Property

            Public Property M021_損料単価_豪雪補正() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M021_損料単価_豪雪補正Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M021_損料単価_豪雪補正' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M021_損料単価_豪雪補正Column) = value
                End Set
            End Property

            Public Property M033_労務費一括割増() As String
                Get
                    Try
                        Return CType(Me(Me.tableU031.M033_労務費一括割増Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U031' にある列 'M033_労務費一括割増' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU031.M033_労務費一括割増Column) = value
                End Set
            End Property

            Public Function IsL000_設計書NoNull() As Boolean
                Return Me.IsNull(Me.tableU031.L000_設計書NoColumn)
            End Function

            Public Sub SetL000_設計書NoNull()
                Me(Me.tableU031.L000_設計書NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL001_積算NoNull() As Boolean
                Return Me.IsNull(Me.tableU031.L001_積算NoColumn)
            End Function

            Public Sub SetL001_積算NoNull()
                Me(Me.tableU031.L001_積算NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA015_単価パターン名称_子設計書基本情報_事業者名Null() As Boolean
                Return Me.IsNull(Me.tableU031.A015_単価パターン名称_子設計書基本情報_事業者名Column)
            End Function

            Public Sub SetA015_単価パターン名称_子設計書基本情報_事業者名Null()
                Me(Me.tableU031.A015_単価パターン名称_子設計書基本情報_事業者名Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA018_ユニットプライス経費端数処理_子設計書基本情報_工事名称2Null() As Boolean
                Return Me.IsNull(Me.tableU031.A018_ユニットプライス経費端数処理_子設計書基本情報_工事名称2Column)
            End Function

            Public Sub SetA018_ユニットプライス経費端数処理_子設計書基本情報_工事名称2Null()
                Me(Me.tableU031.A018_ユニットプライス経費端数処理_子設計書基本情報_工事名称2Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA019_基礎単価損料単価_明細単価端数処理_子設計書基本情報_工事場所1Null() As Boolean
                Return Me.IsNull(Me.tableU031.A019_基礎単価損料単価_明細単価端数処理_子設計書基本情報_工事場所1Column)
            End Function

            Public Sub SetA019_基礎単価損料単価_明細単価端数処理_子設計書基本情報_工事場所1Null()
                Me(Me.tableU031.A019_基礎単価損料単価_明細単価端数処理_子設計書基本情報_工事場所1Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA020_単価表_明細数量端数処理1_単価表_子設計書基本情報_工事場所2Null() As Boolean
                Return Me.IsNull(Me.tableU031.A020_単価表_明細数量端数処理1_単価表_子設計書基本情報_工事場所2Column)
            End Function

            Public Sub SetA020_単価表_明細数量端数処理1_単価表_子設計書基本情報_工事場所2Null()
                Me(Me.tableU031.A020_単価表_明細数量端数処理1_単価表_子設計書基本情報_工事場所2Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA021_単価表_明細数量端数処理2_機械運転Null() As Boolean
                Return Me.IsNull(Me.tableU031.A021_単価表_明細数量端数処理2_機械運転Column)
            End Function

            Public Sub SetA021_単価表_明細数量端数処理2_機械運転Null()
                Me(Me.tableU031.A021_単価表_明細数量端数処理2_機械運転Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA022_単価表_明細数量端数処理3_基礎単価_材料費Null() As Boolean
                Return Me.IsNull(Me.tableU031.A022_単価表_明細数量端数処理3_基礎単価_材料費Column)
            End Function

            Public Sub SetA022_単価表_明細数量端数処理3_基礎単価_材料費Null()
                Me(Me.tableU031.A022_単価表_明細数量端数処理3_基礎単価_材料費Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA023_単価表_明細数量端数処理4_基礎単価_労務Null() As Boolean
                Return Me.IsNull(Me.tableU031.A023_単価表_明細数量端数処理4_基礎単価_労務Column)
            End Function

            Public Sub SetA023_単価表_明細数量端数処理4_基礎単価_労務Null()
                Me(Me.tableU031.A023_単価表_明細数量端数処理4_基礎単価_労務Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA024_単価表_明細数量端数処理5_基礎単価_経費Null() As Boolean
                Return Me.IsNull(Me.tableU031.A024_単価表_明細数量端数処理5_基礎単価_経費Column)
            End Function

            Public Sub SetA024_単価表_明細数量端数処理5_基礎単価_経費Null()
                Me(Me.tableU031.A024_単価表_明細数量端数処理5_基礎単価_経費Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA025_単価表_明細数量端数処理6_基礎単価_損料単価Null() As Boolean
                Return Me.IsNull(Me.tableU031.A025_単価表_明細数量端数処理6_基礎単価_損料単価Column)
            End Function

            Public Sub SetA025_単価表_明細数量端数処理6_基礎単価_損料単価Null()
                Me(Me.tableU031.A025_単価表_明細数量端数処理6_基礎単価_損料単価Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA026_単価表_明細数量端数処理7_基礎単価_市場単価Null() As Boolean
                Return Me.IsNull(Me.tableU031.A026_単価表_明細数量端数処理7_基礎単価_市場単価Column)
            End Function

            Public Sub SetA026_単価表_明細数量端数処理7_基礎単価_市場単価Null()
                Me(Me.tableU031.A026_単価表_明細数量端数処理7_基礎単価_市場単価Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA027_単価表_明細数量端数処理8_基礎単価_実行単価Null() As Boolean
                Return Me.IsNull(Me.tableU031.A027_単価表_明細数量端数処理8_基礎単価_実行単価Column)
            End Function

            Public Sub SetA027_単価表_明細数量端数処理8_基礎単価_実行単価Null()
                Me(Me.tableU031.A027_単価表_明細数量端数処理8_基礎単価_実行単価Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA028_単価表_明細数量端数処理9_損料単価Null() As Boolean
                Return Me.IsNull(Me.tableU031.A028_単価表_明細数量端数処理9_損料単価Column)
            End Function

            Public Sub SetA028_単価表_明細数量端数処理9_損料単価Null()
                Me(Me.tableU031.A028_単価表_明細数量端数処理9_損料単価Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA031_機械運転_明細数量端数処理2_燃料Null() As Boolean
                Return Me.IsNull(Me.tableU031.A031_機械運転_明細数量端数処理2_燃料Column)
            End Function

            Public Sub SetA031_機械運転_明細数量端数処理2_燃料Null()
                Me(Me.tableU031.A031_機械運転_明細数量端数処理2_燃料Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA032_機械運転_明細数量端数処理3_損耗費Null() As Boolean
                Return Me.IsNull(Me.tableU031.A032_機械運転_明細数量端数処理3_損耗費Column)
            End Function

            Public Sub SetA032_機械運転_明細数量端数処理3_損耗費Null()
                Me(Me.tableU031.A032_機械運転_明細数量端数処理3_損耗費Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA033_機械運転_明細数量端数処理4_賃料Null() As Boolean
                Return Me.IsNull(Me.tableU031.A033_機械運転_明細数量端数処理4_賃料Column)
            End Function

            Public Sub SetA033_機械運転_明細数量端数処理4_賃料Null()
                Me(Me.tableU031.A033_機械運転_明細数量端数処理4_賃料Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA034_機械運転_明細数量端数処理5_労務費Null() As Boolean
                Return Me.IsNull(Me.tableU031.A034_機械運転_明細数量端数処理5_労務費Column)
            End Function

            Public Sub SetA034_機械運転_明細数量端数処理5_労務費Null()
                Me(Me.tableU031.A034_機械運転_明細数量端数処理5_労務費Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA038_A_予備5Null() As Boolean
                Return Me.IsNull(Me.tableU031.A038_A_予備5Column)
            End Function

            Public Sub SetA038_A_予備5Null()
                Me(Me.tableU031.A038_A_予備5Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD000_対象年月日Null() As Boolean
                Return Me.IsNull(Me.tableU031.D000_対象年月日Column)
            End Function

            Public Sub SetD000_対象年月日Null()
                Me(Me.tableU031.D000_対象年月日Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI001_経費計算_最終計算種類Null() As Boolean
                Return Me.IsNull(Me.tableU031.I001_経費計算_最終計算種類Column)
            End Function

            Public Sub SetI001_経費計算_最終計算種類Null()
                Me(Me.tableU031.I001_経費計算_最終計算種類Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI005_経費合算_按分情報Null() As Boolean
                Return Me.IsNull(Me.tableU031.I005_経費合算_按分情報Column)
            End Function

            Public Sub SetI005_経費合算_按分情報Null()
                Me(Me.tableU031.I005_経費合算_按分情報Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI010_明細_直工_内訳表_含右大_N階層_丸め桁Null() As Boolean
                Return Me.IsNull(Me.tableU031.I010_明細_直工_内訳表_含右大_N階層_丸め桁Column)
            End Function

            Public Sub SetI010_明細_直工_内訳表_含右大_N階層_丸め桁Null()
                Me(Me.tableU031.I010_明細_直工_内訳表_含右大_N階層_丸め桁Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI011_明細_直工_内訳表_含右大_階層_端数処理Null() As Boolean
                Return Me.IsNull(Me.tableU031.I011_明細_直工_内訳表_含右大_階層_端数処理Column)
            End Function

            Public Sub SetI011_明細_直工_内訳表_含右大_階層_端数処理Null()
                Me(Me.tableU031.I011_明細_直工_内訳表_含右大_階層_端数処理Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI012_明細_共通仮設費_内訳表_含右大_N階層_丸め桁Null() As Boolean
                Return Me.IsNull(Me.tableU031.I012_明細_共通仮設費_内訳表_含右大_N階層_丸め桁Column)
            End Function

            Public Sub SetI012_明細_共通仮設費_内訳表_含右大_N階層_丸め桁Null()
                Me(Me.tableU031.I012_明細_共通仮設費_内訳表_含右大_N階層_丸め桁Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI013_明細_共通仮設費_内訳表_含右大_N階層_端数処理Null() As Boolean
                Return Me.IsNull(Me.tableU031.I013_明細_共通仮設費_内訳表_含右大_N階層_端数処理Column)
            End Function

            Public Sub SetI013_明細_共通仮設費_内訳表_含右大_N階層_端数処理Null()
                Me(Me.tableU031.I013_明細_共通仮設費_内訳表_含右大_N階層_端数処理Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI015_明細_直工_内訳表_左大_N階層_丸め桁Null() As Boolean
                Return Me.IsNull(Me.tableU031.I015_明細_直工_内訳表_左大_N階層_丸め桁Column)
            End Function

            Public Sub SetI015_明細_直工_内訳表_左大_N階層_丸め桁Null()
                Me(Me.tableU031.I015_明細_直工_内訳表_左大_N階層_丸め桁Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI017_明細_共通仮設費_内訳表_左大_N階層_丸め桁Null() As Boolean
                Return Me.IsNull(Me.tableU031.I017_明細_共通仮設費_内訳表_左大_N階層_丸め桁Column)
            End Function

            Public Function IsI018_明細_共通仮設費_内訳表_左大_N階層_端数処理Null() As Boolean
                Return Me.IsNull(Me.tableU031.I018_明細_共通仮設費_内訳表_左大_N階層_端数処理Column)
            End Function

            Public Sub SetI017_明細_共通仮設費_内訳表_左大_N階層_丸め桁Null()
                Me(Me.tableU031.I017_明細_共通仮設費_内訳表_左大_N階層_丸め桁Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI020_明細_標準単価表_丸め桁Null() As Boolean
                Return Me.IsNull(Me.tableU031.I020_明細_標準単価表_丸め桁Column)
            End Function

            Public Sub SetI020_明細_標準単価表_丸め桁Null()
                Me(Me.tableU031.I020_明細_標準単価表_丸め桁Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI021_明細_標準単価表_端数処理Null() As Boolean
                Return Me.IsNull(Me.tableU031.I021_明細_標準単価表_端数処理Column)
            End Function

            Public Sub SetI021_明細_標準単価表_端数処理Null()
                Me(Me.tableU031.I021_明細_標準単価表_端数処理Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI022_表題_標準単価表_端数処理Null() As Boolean
                Return Me.IsNull(Me.tableU031.I022_表題_標準単価表_端数処理Column)
            End Function

            Public Sub SetI022_表題_標準単価表_端数処理Null()
                Me(Me.tableU031.I022_表題_標準単価表_端数処理Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI023_表題_標準単価表_有効桁数Null() As Boolean
                Return Me.IsNull(Me.tableU031.I023_表題_標準単価表_有効桁数Column)
            End Function

            Public Sub SetI023_表題_標準単価表_有効桁数Null()
                Me(Me.tableU031.I023_表題_標準単価表_有効桁数Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI030_明細_特別単価表_丸め桁Null() As Boolean
                Return Me.IsNull(Me.tableU031.I030_明細_特別単価表_丸め桁Column)
            End Function

            Public Sub SetI030_明細_特別単価表_丸め桁Null()
                Me(Me.tableU031.I030_明細_特別単価表_丸め桁Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI031_明細_特別単価表_端数処理Null() As Boolean
                Return Me.IsNull(Me.tableU031.I031_明細_特別単価表_端数処理Column)
            End Function

            Public Sub SetI031_明細_特別単価表_端数処理Null()
                Me(Me.tableU031.I031_明細_特別単価表_端数処理Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI032_表題_特別単価表_端数処理Null() As Boolean
                Return Me.IsNull(Me.tableU031.I032_表題_特別単価表_端数処理Column)
            End Function

            Public Sub SetI032_表題_特別単価表_端数処理Null()
                Me(Me.tableU031.I032_表題_特別単価表_端数処理Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI033_表題_特別単価表_有効桁数Null() As Boolean
                Return Me.IsNull(Me.tableU031.I033_表題_特別単価表_有効桁数Column)
            End Function

            Public Sub SetI033_表題_特別単価表_有効桁数Null()
                Me(Me.tableU031.I033_表題_特別単価表_有効桁数Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI040_明細_機械運転_丸め桁Null() As Boolean
                Return Me.IsNull(Me.tableU031.I040_明細_機械運転_丸め桁Column)
            End Function

            Public Sub SetI040_明細_機械運転_丸め桁Null()
                Me(Me.tableU031.I040_明細_機械運転_丸め桁Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI041_明細_機械運転_端数処理Null() As Boolean
                Return Me.IsNull(Me.tableU031.I041_明細_機械運転_端数処理Column)
            End Function

            Public Sub SetI041_明細_機械運転_端数処理Null()
                Me(Me.tableU031.I041_明細_機械運転_端数処理Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI042_表題_機械運転_端数処理Null() As Boolean
                Return Me.IsNull(Me.tableU031.I042_表題_機械運転_端数処理Column)
            End Function

            Public Sub SetI042_表題_機械運転_端数処理Null()
                Me(Me.tableU031.I042_表題_機械運転_端数処理Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI043_表題_機械運転_有効桁数Null() As Boolean
                Return Me.IsNull(Me.tableU031.I043_表題_機械運転_有効桁数Column)
            End Function

            Public Sub SetI043_表題_機械運転_有効桁数Null()
                Me(Me.tableU031.I043_表題_機械運転_有効桁数Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI052_率掛処理区分Null() As Boolean
                Return Me.IsNull(Me.tableU031.I052_率掛処理区分Column)
            End Function

            Public Sub SetI052_率掛処理区分Null()
                Me(Me.tableU031.I052_率掛処理区分Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI055_最低制限価格_区分Null() As Boolean
                Return Me.IsNull(Me.tableU031.I055_最低制限価格_区分Column)
            End Function

            Public Sub SetI055_最低制限価格_区分Null()
                Me(Me.tableU031.I055_最低制限価格_区分Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI060_単価表_歩掛_項目値Null() As Boolean
                Return Me.IsNull(Me.tableU031.I060_単価表_歩掛_項目値Column)
            End Function

            Public Sub SetI060_単価表_歩掛_項目値Null()
                Me(Me.tableU031.I060_単価表_歩掛_項目値Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI063_表題_共通仮設費_含右大_N階層_端数処理Null() As Boolean
                Return Me.IsNull(Me.tableU031.I063_表題_共通仮設費_含右大_N階層_端数処理Column)
            End Function

            Public Sub SetI063_表題_共通仮設費_含右大_N階層_端数処理Null()
                Me(Me.tableU031.I063_表題_共通仮設費_含右大_N階層_端数処理Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI064_表題_共通仮設費_左大_N階層_端数処理Null() As Boolean
                Return Me.IsNull(Me.tableU031.I064_表題_共通仮設費_左大_N階層_端数処理Column)
            End Function

            Public Sub SetI064_表題_共通仮設費_左大_N階層_端数処理Null()
                Me(Me.tableU031.I064_表題_共通仮設費_左大_N階層_端数処理Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI066_諸雑費端数処理Null() As Boolean
                Return Me.IsNull(Me.tableU031.I066_諸雑費端数処理Column)
            End Function

            Public Sub SetI066_諸雑費端数処理Null()
                Me(Me.tableU031.I066_諸雑費端数処理Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI067_特殊製品費自動設定_0_自動設定する_1_自動設定しないNull() As Boolean
                Return Me.IsNull(Me.tableU031.I067_特殊製品費自動設定_0_自動設定する_1_自動設定しないColumn)
            End Function

            Public Sub SetI067_特殊製品費自動設定_0_自動設定する_1_自動設定しないNull()
                Me(Me.tableU031.I067_特殊製品費自動設定_0_自動設定する_1_自動設定しないColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI070_単価表_明細数量端数処理強制_単価表Null() As Boolean
                Return Me.IsNull(Me.tableU031.I070_単価表_明細数量端数処理強制_単価表Column)
            End Function

            Public Sub SetI070_単価表_明細数量端数処理強制_単価表Null()
                Me(Me.tableU031.I070_単価表_明細数量端数処理強制_単価表Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI071_単価表_明細数量端数処理強制_機械運転Null() As Boolean
                Return Me.IsNull(Me.tableU031.I071_単価表_明細数量端数処理強制_機械運転Column)
            End Function

            Public Sub SetI071_単価表_明細数量端数処理強制_機械運転Null()
                Me(Me.tableU031.I071_単価表_明細数量端数処理強制_機械運転Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI072_単価表_明細数量端数処理強制_基礎単価_材料費Null() As Boolean
                Return Me.IsNull(Me.tableU031.I072_単価表_明細数量端数処理強制_基礎単価_材料費Column)
            End Function

            Public Sub SetI072_単価表_明細数量端数処理強制_基礎単価_材料費Null()
                Me(Me.tableU031.I072_単価表_明細数量端数処理強制_基礎単価_材料費Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI073_単価表_明細数量端数処理強制_基礎単価_労務費Null() As Boolean
                Return Me.IsNull(Me.tableU031.I073_単価表_明細数量端数処理強制_基礎単価_労務費Column)
            End Function

            Public Sub SetI073_単価表_明細数量端数処理強制_基礎単価_労務費Null()
                Me(Me.tableU031.I073_単価表_明細数量端数処理強制_基礎単価_労務費Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI074_単価表_明細数量端数処理強制_基礎単価_経費Null() As Boolean
                Return Me.IsNull(Me.tableU031.I074_単価表_明細数量端数処理強制_基礎単価_経費Column)
            End Function

            Public Sub SetI074_単価表_明細数量端数処理強制_基礎単価_経費Null()
                Me(Me.tableU031.I074_単価表_明細数量端数処理強制_基礎単価_経費Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI075_単価表_明細数量端数処理強制_基礎単価_損料単価Null() As Boolean
                Return Me.IsNull(Me.tableU031.I075_単価表_明細数量端数処理強制_基礎単価_損料単価Column)
            End Function

            Public Sub SetI075_単価表_明細数量端数処理強制_基礎単価_損料単価Null()
                Me(Me.tableU031.I075_単価表_明細数量端数処理強制_基礎単価_損料単価Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI076_単価表_明細数量端数処理強制_基礎単価_市場単価Null() As Boolean
                Return Me.IsNull(Me.tableU031.I076_単価表_明細数量端数処理強制_基礎単価_市場単価Column)
            End Function

            Public Sub SetI076_単価表_明細数量端数処理強制_基礎単価_市場単価Null()
                Me(Me.tableU031.I076_単価表_明細数量端数処理強制_基礎単価_市場単価Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI077_単価表_明細数量端数処理強制_基礎単価_実行単価Null() As Boolean
                Return Me.IsNull(Me.tableU031.I077_単価表_明細数量端数処理強制_基礎単価_実行単価Column)
            End Function

            Public Sub SetI077_単価表_明細数量端数処理強制_基礎単価_実行単価Null()
                Me(Me.tableU031.I077_単価表_明細数量端数処理強制_基礎単価_実行単価Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI078_単価表_明細数量端数処理強制_損料単価Null() As Boolean
                Return Me.IsNull(Me.tableU031.I078_単価表_明細数量端数処理強制_損料単価Column)
            End Function

            Public Sub SetI078_単価表_明細数量端数処理強制_損料単価Null()
                Me(Me.tableU031.I078_単価表_明細数量端数処理強制_損料単価Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI080_機械運転_明細数量端数処理強制_損料Null() As Boolean
                Return Me.IsNull(Me.tableU031.I080_機械運転_明細数量端数処理強制_損料Column)
            End Function

            Public Sub SetI080_機械運転_明細数量端数処理強制_損料Null()
                Me(Me.tableU031.I080_機械運転_明細数量端数処理強制_損料Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI081_機械運転_明細数量端数処理強制_燃料Null() As Boolean
                Return Me.IsNull(Me.tableU031.I081_機械運転_明細数量端数処理強制_燃料Column)
            End Function

            Public Sub SetI081_機械運転_明細数量端数処理強制_燃料Null()
                Me(Me.tableU031.I081_機械運転_明細数量端数処理強制_燃料Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI082_機械運転_明細数量端数処理強制_損耗費Null() As Boolean
                Return Me.IsNull(Me.tableU031.I082_機械運転_明細数量端数処理強制_損耗費Column)
            End Function

            Public Sub SetI082_機械運転_明細数量端数処理強制_損耗費Null()
                Me(Me.tableU031.I082_機械運転_明細数量端数処理強制_損耗費Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI083_機械運転_明細数量端数処理強制_賃料Null() As Boolean
                Return Me.IsNull(Me.tableU031.I083_機械運転_明細数量端数処理強制_賃料Column)
            End Function

            Public Sub SetI083_機械運転_明細数量端数処理強制_賃料Null()
                Me(Me.tableU031.I083_機械運転_明細数量端数処理強制_賃料Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI084_機械運転_明細数量端数処理強制_労務費Null() As Boolean
                Return Me.IsNull(Me.tableU031.I084_機械運転_明細数量端数処理強制_労務費Column)
            End Function

            Public Sub SetI084_機械運転_明細数量端数処理強制_労務費Null()
                Me(Me.tableU031.I084_機械運転_明細数量端数処理強制_労務費Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI085_I_予備1Null() As Boolean
                Return Me.IsNull(Me.tableU031.I085_I_予備1Column)
            End Function

            Public Sub SetI085_I_予備1Null()
                Me(Me.tableU031.I085_I_予備1Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI086_低入札価格_区分Null() As Boolean
                Return Me.IsNull(Me.tableU031.I086_低入札価格_区分Column)
            End Function

            Public Sub SetI086_低入札価格_区分Null()
                Me(Me.tableU031.I086_低入札価格_区分Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI089_I_予備2Null() As Boolean
                Return Me.IsNull(Me.tableU031.I089_I_予備2Column)
            End Function

            Public Sub SetI089_I_予備2Null()
                Me(Me.tableU031.I089_I_予備2Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI056_マイナス金額端数処理Null() As Boolean
                Return Me.IsNull(Me.tableU031.I056_マイナス金額端数処理Column)
            End Function

            Public Sub SetI056_マイナス金額端数処理Null()
                Me(Me.tableU031.I056_マイナス金額端数処理Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL010_明細_直工_内訳表_含右大_N階層_階層数Null() As Boolean
                Return Me.IsNull(Me.tableU031.L010_明細_直工_内訳表_含右大_N階層_階層数Column)
            End Function

            Public Sub SetL010_明細_直工_内訳表_含右大_N階層_階層数Null()
                Me(Me.tableU031.L010_明細_直工_内訳表_含右大_N階層_階層数Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL011_明細_共通仮設費_内訳表_含右大_N階層_階層数Null() As Boolean
                Return Me.IsNull(Me.tableU031.L011_明細_共通仮設費_内訳表_含右大_N階層_階層数Column)
            End Function

            Public Sub SetL011_明細_共通仮設費_内訳表_含右大_N階層_階層数Null()
                Me(Me.tableU031.L011_明細_共通仮設費_内訳表_含右大_N階層_階層数Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM010_基礎単価_賃料地域補正Null() As Boolean
                Return Me.IsNull(Me.tableU031.M010_基礎単価_賃料地域補正Column)
            End Function

            Public Sub SetM010_基礎単価_賃料地域補正Null()
                Me(Me.tableU031.M010_基礎単価_賃料地域補正Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM011_基礎単価_亜熱帯補正Null() As Boolean
                Return Me.IsNull(Me.tableU031.M011_基礎単価_亜熱帯補正Column)
            End Function

            Public Sub SetM011_基礎単価_亜熱帯補正Null()
                Me(Me.tableU031.M011_基礎単価_亜熱帯補正Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM013_基礎単価_通勤補正Null() As Boolean
                Return Me.IsNull(Me.tableU031.M013_基礎単価_通勤補正Column)
            End Function

            Public Sub SetM013_基礎単価_通勤補正Null()
                Me(Me.tableU031.M013_基礎単価_通勤補正Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM020_損料単価_風浪海域補正Null() As Boolean
                Return Me.IsNull(Me.tableU031.M020_損料単価_風浪海域補正Column)
            End Function

            Public Sub SetM020_損料単価_風浪海域補正Null()
                Me(Me.tableU031.M020_損料単価_風浪海域補正Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM030_機械運転_港湾船舶供用ランクNull() As Boolean
                Return Me.IsNull(Me.tableU031.M030_機械運転_港湾船舶供用ランクColumn)
            End Function

            Public Sub SetM030_機械運転_港湾船舶供用ランクNull()
                Me(Me.tableU031.M030_機械運転_港湾船舶供用ランクColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM031_端数処理_集計Null() As Boolean
                Return Me.IsNull(Me.tableU031.M031_端数処理_集計Column)
            End Function

            Public Sub SetM031_端数処理_集計Null()
                Me(Me.tableU031.M031_端数処理_集計Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM035_M_予備7Null() As Boolean
                Return Me.IsNull(Me.tableU031.M035_M_予備7Column)
            End Function

            Public Sub SetM035_M_予備7Null()
                Me(Me.tableU031.M035_M_予備7Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM150_損料単価01位Null() As Boolean
                Return Me.IsNull(Me.tableU031.M150_損料単価01位Column)
            End Function

            Public Sub SetM150_損料単価01位Null()
                Me(Me.tableU031.M150_損料単価01位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM151_損料単価02位Null() As Boolean
                Return Me.IsNull(Me.tableU031.M151_損料単価02位Column)
            End Function

            Public Sub SetM151_損料単価02位Null()
                Me(Me.tableU031.M151_損料単価02位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM152_損料単価03位Null() As Boolean
                Return Me.IsNull(Me.tableU031.M152_損料単価03位Column)
            End Function

            Public Sub SetM152_損料単価03位Null()
                Me(Me.tableU031.M152_損料単価03位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM153_損料単価04位Null() As Boolean
                Return Me.IsNull(Me.tableU031.M153_損料単価04位Column)
            End Function

            Public Sub SetM153_損料単価04位Null()
                Me(Me.tableU031.M153_損料単価04位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM154_損料単価05位Null() As Boolean
                Return Me.IsNull(Me.tableU031.M154_損料単価05位Column)
            End Function

            Public Sub SetM154_損料単価05位Null()
                Me(Me.tableU031.M154_損料単価05位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM155_損料単価06位Null() As Boolean
                Return Me.IsNull(Me.tableU031.M155_損料単価06位Column)
            End Function

            Public Sub SetM155_損料単価06位Null()
                Me(Me.tableU031.M155_損料単価06位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM156_損料単価07位Null() As Boolean
                Return Me.IsNull(Me.tableU031.M156_損料単価07位Column)
            End Function

            Public Sub SetM156_損料単価07位Null()
                Me(Me.tableU031.M156_損料単価07位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM157_損料単価08位Null() As Boolean
                Return Me.IsNull(Me.tableU031.M157_損料単価08位Column)
            End Function

            Public Sub SetM157_損料単価08位Null()
                Me(Me.tableU031.M157_損料単価08位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM158_損料単価09位Null() As Boolean
                Return Me.IsNull(Me.tableU031.M158_損料単価09位Column)
            End Function

            Public Sub SetM158_損料単価09位Null()
                Me(Me.tableU031.M158_損料単価09位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM159_損料単価10位Null() As Boolean
                Return Me.IsNull(Me.tableU031.M159_損料単価10位Column)
            End Function

            Public Sub SetM159_損料単価10位Null()
                Me(Me.tableU031.M159_損料単価10位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM900_M_予備8Null() As Boolean
                Return Me.IsNull(Me.tableU031.M900_M_予備8Column)
            End Function

            Public Sub SetM900_M_予備8Null()
                Me(Me.tableU031.M900_M_予備8Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsS010_率掛処理_PercentNull() As Boolean
                Return Me.IsNull(Me.tableU031.S010_率掛処理_PercentColumn)
            End Function

            Public Sub SetS010_率掛処理_PercentNull()
                Me(Me.tableU031.S010_率掛処理_PercentColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsS020_労務補正_時間外Null() As Boolean
                Return Me.IsNull(Me.tableU031.S020_労務補正_時間外Column)
            End Function

            Public Sub SetS020_労務補正_時間外Null()
                Me(Me.tableU031.S020_労務補正_時間外Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsS021_労務補正_深夜Null() As Boolean
                Return Me.IsNull(Me.tableU031.S021_労務補正_深夜Column)
            End Function

            Public Sub SetS021_労務補正_深夜Null()
                Me(Me.tableU031.S021_労務補正_深夜Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsS022_労務補正_休日Null() As Boolean
                Return Me.IsNull(Me.tableU031.S022_労務補正_休日Column)
            End Function

            Public Sub SetS022_労務補正_休日Null()
                Me(Me.tableU031.S022_労務補正_休日Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsS030_率掛処理_材料Null() As Boolean
                Return Me.IsNull(Me.tableU031.S030_率掛処理_材料Column)
            End Function

            Public Sub SetS030_率掛処理_材料Null()
                Me(Me.tableU031.S030_率掛処理_材料Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsS031_率掛処理_労務費Null() As Boolean
                Return Me.IsNull(Me.tableU031.S031_率掛処理_労務費Column)
            End Function

            Public Sub SetS031_率掛処理_労務費Null()
                Me(Me.tableU031.S031_率掛処理_労務費Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsS032_率掛処理_経費Null() As Boolean
                Return Me.IsNull(Me.tableU031.S032_率掛処理_経費Column)
            End Function

            Public Sub SetS032_率掛処理_経費Null()
                Me(Me.tableU031.S032_率掛処理_経費Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsS033_率掛処理_損料Null() As Boolean
                Return Me.IsNull(Me.tableU031.S033_率掛処理_損料Column)
            End Function

            Public Sub SetS033_率掛処理_損料Null()
                Me(Me.tableU031.S033_率掛処理_損料Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsS034_率掛処理_市場単価Null() As Boolean
                Return Me.IsNull(Me.tableU031.S034_率掛処理_市場単価Column)
            End Function

            Public Sub SetS034_率掛処理_市場単価Null()
                Me(Me.tableU031.S034_率掛処理_市場単価Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsS035_率掛処理_実行単価Null() As Boolean
                Return Me.IsNull(Me.tableU031.S035_率掛処理_実行単価Column)
            End Function

            Public Sub SetS035_率掛処理_実行単価Null()
                Me(Me.tableU031.S035_率掛処理_実行単価Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM100_基礎単価01位Null() As Boolean
                Return Me.IsNull(Me.tableU031.M100_基礎単価01位Column)
            End Function

            Public Sub SetM100_基礎単価01位Null()
                Me(Me.tableU031.M100_基礎単価01位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM101_基礎単価02位Null() As Boolean
                Return Me.IsNull(Me.tableU031.M101_基礎単価02位Column)
            End Function

            Public Sub SetM101_基礎単価02位Null()
                Me(Me.tableU031.M101_基礎単価02位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM102_基礎単価03位Null() As Boolean
                Return Me.IsNull(Me.tableU031.M102_基礎単価03位Column)
            End Function

            Public Sub SetM102_基礎単価03位Null()
                Me(Me.tableU031.M102_基礎単価03位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM103_基礎単価04位Null() As Boolean
                Return Me.IsNull(Me.tableU031.M103_基礎単価04位Column)
            End Function

            Public Sub SetM103_基礎単価04位Null()
                Me(Me.tableU031.M103_基礎単価04位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM104_基礎単価05位Null() As Boolean
                Return Me.IsNull(Me.tableU031.M104_基礎単価05位Column)
            End Function

            Public Sub SetM104_基礎単価05位Null()
                Me(Me.tableU031.M104_基礎単価05位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM105_基礎単価06位Null() As Boolean
                Return Me.IsNull(Me.tableU031.M105_基礎単価06位Column)
            End Function

            Public Sub SetM105_基礎単価06位Null()
                Me(Me.tableU031.M105_基礎単価06位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM106_基礎単価07位Null() As Boolean
                Return Me.IsNull(Me.tableU031.M106_基礎単価07位Column)
            End Function

            Public Sub SetM106_基礎単価07位Null()
                Me(Me.tableU031.M106_基礎単価07位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM107_基礎単価08位Null() As Boolean
                Return Me.IsNull(Me.tableU031.M107_基礎単価08位Column)
            End Function

            Public Sub SetM107_基礎単価08位Null()
                Me(Me.tableU031.M107_基礎単価08位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM108_基礎単価09位Null() As Boolean
                Return Me.IsNull(Me.tableU031.M108_基礎単価09位Column)
            End Function

            Public Sub SetM108_基礎単価09位Null()
                Me(Me.tableU031.M108_基礎単価09位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM109_基礎単価10位Null() As Boolean
                Return Me.IsNull(Me.tableU031.M109_基礎単価10位Column)
            End Function

            Public Sub SetM109_基礎単価10位Null()
                Me(Me.tableU031.M109_基礎単価10位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM110_基礎単価11位Null() As Boolean
                Return Me.IsNull(Me.tableU031.M110_基礎単価11位Column)
            End Function

            Public Sub SetM110_基礎単価11位Null()
                Me(Me.tableU031.M110_基礎単価11位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM111_基礎単価12位Null() As Boolean
                Return Me.IsNull(Me.tableU031.M111_基礎単価12位Column)
            End Function

            Public Sub SetM111_基礎単価12位Null()
                Me(Me.tableU031.M111_基礎単価12位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM112_基礎単価13位Null() As Boolean
                Return Me.IsNull(Me.tableU031.M112_基礎単価13位Column)
            End Function

            Public Sub SetM112_基礎単価13位Null()
                Me(Me.tableU031.M112_基礎単価13位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM113_基礎単価14位Null() As Boolean
                Return Me.IsNull(Me.tableU031.M113_基礎単価14位Column)
            End Function

            Public Sub SetM113_基礎単価14位Null()
                Me(Me.tableU031.M113_基礎単価14位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM114_基礎単価15位Null() As Boolean
                Return Me.IsNull(Me.tableU031.M114_基礎単価15位Column)
            End Function

            Public Sub SetM114_基礎単価15位Null()
                Me(Me.tableU031.M114_基礎単価15位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM115_基礎単価16位Null() As Boolean
                Return Me.IsNull(Me.tableU031.M115_基礎単価16位Column)
            End Function

            Public Sub SetM115_基礎単価16位Null()
                Me(Me.tableU031.M115_基礎単価16位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM116_基礎単価17位Null() As Boolean
                Return Me.IsNull(Me.tableU031.M116_基礎単価17位Column)
            End Function

            Public Sub SetM116_基礎単価17位Null()
                Me(Me.tableU031.M116_基礎単価17位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM117_基礎単価18位Null() As Boolean
                Return Me.IsNull(Me.tableU031.M117_基礎単価18位Column)
            End Function

            Public Sub SetM117_基礎単価18位Null()
                Me(Me.tableU031.M117_基礎単価18位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM118_基礎単価19位Null() As Boolean
                Return Me.IsNull(Me.tableU031.M118_基礎単価19位Column)
            End Function

            Public Sub SetM118_基礎単価19位Null()
                Me(Me.tableU031.M118_基礎単価19位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM119_基礎単価20位Null() As Boolean
                Return Me.IsNull(Me.tableU031.M119_基礎単価20位Column)
            End Function

            Public Sub SetM119_基礎単価20位Null()
                Me(Me.tableU031.M119_基礎単価20位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA016_県別仕様区分_子設計書基本情報_事業名称Null() As Boolean
                Return Me.IsNull(Me.tableU031.A016_県別仕様区分_子設計書基本情報_事業名称Column)
            End Function

            Public Sub SetA016_県別仕様区分_子設計書基本情報_事業名称Null()
                Me(Me.tableU031.A016_県別仕様区分_子設計書基本情報_事業名称Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA030_機械運転_明細数量端数処理1_損料Null() As Boolean
                Return Me.IsNull(Me.tableU031.A030_機械運転_明細数量端数処理1_損料Column)
            End Function

            Public Sub SetA030_機械運転_明細数量端数処理1_損料Null()
                Me(Me.tableU031.A030_機械運転_明細数量端数処理1_損料Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI016_明細_直工_内訳表_左大_N階層_端数処理Null() As Boolean
                Return Me.IsNull(Me.tableU031.I016_明細_直工_内訳表_左大_N階層_端数処理Column)
            End Function

            Public Sub SetI016_明細_直工_内訳表_左大_N階層_端数処理Null()
                Me(Me.tableU031.I016_明細_直工_内訳表_左大_N階層_端数処理Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI061_表題_直工_内訳表_含右大_N階層_端数処理Null() As Boolean
                Return Me.IsNull(Me.tableU031.I061_表題_直工_内訳表_含右大_N階層_端数処理Column)
            End Function

            Public Function IsI062_表題_直工_内訳表_左大_N階層_端数処理Null() As Boolean
                Return Me.IsNull(Me.tableU031.I062_表題_直工_内訳表_左大_N階層_端数処理Column)
            End Function

            Public Sub SetI061_表題_直工_内訳表_含右大_N階層_端数処理Null()
                Me(Me.tableU031.I061_表題_直工_内訳表_含右大_N階層_端数処理Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA011_経費区分名称_子設計書基本情報_事業名称タイトルNull() As Boolean
                Return Me.IsNull(Me.tableU031.A011_経費区分名称_子設計書基本情報_事業名称タイトルColumn)
            End Function

            Public Sub SetA011_経費区分名称_子設計書基本情報_事業名称タイトルNull()
                Me(Me.tableU031.A011_経費区分名称_子設計書基本情報_事業名称タイトルColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM012_基礎単価_冬期補正Null() As Boolean
                Return Me.IsNull(Me.tableU031.M012_基礎単価_冬期補正Column)
            End Function

            Public Sub SetM012_基礎単価_冬期補正Null()
                Me(Me.tableU031.M012_基礎単価_冬期補正Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM014_基礎単価_機械賃貸長期割引Null() As Boolean
                Return Me.IsNull(Me.tableU031.M014_基礎単価_機械賃貸長期割引Column)
            End Function

            Public Sub SetM014_基礎単価_機械賃貸長期割引Null()
                Me(Me.tableU031.M014_基礎単価_機械賃貸長期割引Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM021_損料単価_豪雪補正Null() As Boolean
                Return Me.IsNull(Me.tableU031.M021_損料単価_豪雪補正Column)
            End Function

            Public Sub SetM021_損料単価_豪雪補正Null()
                Me(Me.tableU031.M021_損料単価_豪雪補正Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM033_労務費一括割増Null() As Boolean
                Return Me.IsNull(Me.tableU031.M033_労務費一括割増Column)
            End Function

            Public Sub SetM033_労務費一括割増Null()
                Me(Me.tableU031.M033_労務費一括割増Column) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class U031RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As U031Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As U031Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As U031Row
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

        Public Delegate Sub U040RowChangeEventHandler(ByVal sender As Object, ByVal e As U040RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class U040DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of U040Row)

            Private columnB000_制御 As Global.System.Data.DataColumn
            Private columnL000_設計書No As Global.System.Data.DataColumn
            Private columnL001_積算No As Global.System.Data.DataColumn
            Private columnL002_階層ID As Global.System.Data.DataColumn
            Private columnL005_実行単価カウントNo As Global.System.Data.DataColumn
            Private columnD000_対象年月日 As Global.System.Data.DataColumn
            Private columnI000_条件完了_経費明細_積上区分 As Global.System.Data.DataColumn
            Private columnI001_再計算_経費明細_手修正区分 As Global.System.Data.DataColumn
            Private columnI002_単価表更新区分 As Global.System.Data.DataColumn
            Private columnA000_カウントID As Global.System.Data.DataColumn
            Private columnA001_明細ID As Global.System.Data.DataColumn
            Private columnA003_ユーザー_標準ユーザー As Global.System.Data.DataColumn
            Private columnA004_ユーザーID As Global.System.Data.DataColumn
            Private columnA006_区分 As Global.System.Data.DataColumn
            Private columnA007_標準ユーザー As Global.System.Data.DataColumn
            Private columnA008_Type As Global.System.Data.DataColumn
            Private columnA010_カナ名 As Global.System.Data.DataColumn
            Private columnA011_名称 As Global.System.Data.DataColumn
            Private columnA012_規格 As Global.System.Data.DataColumn
            Private columnA013_備考 As Global.System.Data.DataColumn
            Private columnA014_単位 As Global.System.Data.DataColumn
            Private columnA015_キーワード_経費明細_最低制限価格_調整変数 As Global.System.Data.DataColumn
            Private columnA016_明細備考 As Global.System.Data.DataColumn
            Private columnA017_数量計算式端数処理 As Global.System.Data.DataColumn
            Private columnA018_施工箇所_メモ As Global.System.Data.DataColumn
            Private columnA019_施工方法等 As Global.System.Data.DataColumn
            Private columnD010_更新日 As Global.System.Data.DataColumn
            Private columnD011_D_予備1 As Global.System.Data.DataColumn
            Private columnD012_D_予備2 As Global.System.Data.DataColumn
            Private columnD013_D_予備3 As Global.System.Data.DataColumn
            Private columnC010_数量 As Global.System.Data.DataColumn
            Private columnC011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる As Global.System.Data.DataColumn
            Private columnC012_金額 As Global.System.Data.DataColumn
            Private columnC013_表題数量_経費明細_最低制限価格_調整率 As Global.System.Data.DataColumn
            Private columnC014_表題合計_経費明細_最低制限価格_調整金額 As Global.System.Data.DataColumn
            Private columnC015_C_予備1 As Global.System.Data.DataColumn
            Private columnO010_階層数量 As Global.System.Data.DataColumn
            Private columnC020_係数 As Global.System.Data.DataColumn
            Private columnC030_労務補正_時間外 As Global.System.Data.DataColumn
            Private columnC031_労務補正_深夜 As Global.System.Data.DataColumn
            Private columnC032_労務補正_休日 As Global.System.Data.DataColumn
            Private columnC033_低入札用元数量 As Global.System.Data.DataColumn
            Private columnC034_低入札用元単価 As Global.System.Data.DataColumn
            Private columnC035_水替え数量 As Global.System.Data.DataColumn
            Private columnO030_階層時間外数量 As Global.System.Data.DataColumn
            Private columnO031_階層深夜数量 As Global.System.Data.DataColumn
            Private columnO035_階層水替え数量 As Global.System.Data.DataColumn
            Private columnI010_被系 As Global.System.Data.DataColumn
            Private columnI011_集計 As Global.System.Data.DataColumn
            Private columnI012_出力フラグ_出力する_出力しない As Global.System.Data.DataColumn
            Private columnI013_分割 As Global.System.Data.DataColumn
            Private columnI014_レベル3印刷_する_しない As Global.System.Data.DataColumn
            Private columnI015_置換え候補_経費明細_最低制限価格_調整項目 As Global.System.Data.DataColumn
            Private columnM010_名称計算式 As Global.System.Data.DataColumn
            Private columnM011_規格計算式 As Global.System.Data.DataColumn
            Private columnM012_数量計算式 As Global.System.Data.DataColumn
            Private columnM013_単位計算式 As Global.System.Data.DataColumn
            Private columnM014_単価計算式_経費明細_金額計算式 As Global.System.Data.DataColumn
            Private columnM015_係数計算式_経費明細_最低制限価格計算式 As Global.System.Data.DataColumn
            Private columnI020_集計区分_材料費_労務費_経費_損料_市場単価 As Global.System.Data.DataColumn
            Private columnI021_特殊製品_標準_特殊製品 As Global.System.Data.DataColumn
            Private columnI022_一覧優先_設定しない_する_一覧で上にくるかどうか As Global.System.Data.DataColumn
            Private columnI023_単価区分_基礎価格区分 As Global.System.Data.DataColumn
            Private columnI024_共通仮設費_設定する_しない As Global.System.Data.DataColumn
            Private columnI025_現場管理費_設定する_しない As Global.System.Data.DataColumn
            Private columnI026_一般管理費_設定する_しない As Global.System.Data.DataColumn
            Private columnI027_燃料区分_計算式区分 As Global.System.Data.DataColumn
            Private columnI028_歩掛集計分類 As Global.System.Data.DataColumn
            Private columnA020_ユーザー集計区分_経費明細_変数名 As Global.System.Data.DataColumn
            Private columnC040_労務歩掛_集計区分eq市場単価のときのみ As Global.System.Data.DataColumn
            Private columnO040_階層労務歩掛 As Global.System.Data.DataColumn
            Private columnM100_最優先基礎単価 As Global.System.Data.DataColumn
            Private columnM150_最優先損料単価 As Global.System.Data.DataColumn
            Private columnA030_外注 As Global.System.Data.DataColumn
            Private columnI030_諸雑費計上_する_しない As Global.System.Data.DataColumn
            Private columnI031_水替対象_しない_する As Global.System.Data.DataColumn
            Private columnI032_水替明細_しない_水替え日数計算 As Global.System.Data.DataColumn
            Private columnM030_船舶供用係数 As Global.System.Data.DataColumn
            Private columnM031_施工日数集計フラグ As Global.System.Data.DataColumn
            Private columnM032_M_予備1 As Global.System.Data.DataColumn
            Private columnM033_労務費一括割増 As Global.System.Data.DataColumn
            Private columnM034_機械損料一括補正 As Global.System.Data.DataColumn
            Private columnI033_共通仮設費_明細の設定_対象にする_対象にしない As Global.System.Data.DataColumn
            Private columnI034_現場管理費_明細の設定_対象にする_対象にしない As Global.System.Data.DataColumn
            Private columnI035_一般管理費_明細の設定_対象にする_対象にしない As Global.System.Data.DataColumn
            Private columnA040_明細ユーザー集計区分 As Global.System.Data.DataColumn
            Private columnI040_設計区分 As Global.System.Data.DataColumn
            Private columnI041_管理費区分_経費明細_最低制限価格_表示明細 As Global.System.Data.DataColumn
            Private columnI042_主たる工種 As Global.System.Data.DataColumn
            Private columnI043_集計区分 As Global.System.Data.DataColumn
            Private columnI044_設備分類番号 As Global.System.Data.DataColumn
            Private columnI045_処分費_0_設定しない_1_設定する As Global.System.Data.DataColumn
            Private columnI046_スクラップ費_0_設定しない_1_設定する As Global.System.Data.DataColumn
            Private columnI047_I_予備1 As Global.System.Data.DataColumn
            Private columnI048_I_予備2 As Global.System.Data.DataColumn
            Private columnI049_I_予備3 As Global.System.Data.DataColumn
            Private columnA050_総括表用単位 As Global.System.Data.DataColumn
            Private columnA051_明細メモ As Global.System.Data.DataColumn
            Private columnA052_低入札用数量 As Global.System.Data.DataColumn
            Private columnA053_低入札用単価 As Global.System.Data.DataColumn
            Private columnC050_総括表用数量 As Global.System.Data.DataColumn
            Private columnC051_単位当り_ユニットプライス_ As Global.System.Data.DataColumn
            Private columnC052_共通仮設費率額_ユニットプライス As Global.System.Data.DataColumn
            Private columnC053_現場管理費率額_ユニットプライス As Global.System.Data.DataColumn
            Private columnI050_率掛処理_0_設定しない_1_対象にする_2_対象にしない As Global.System.Data.DataColumn
            Private columnI051_率掛処理_明細の設定_対象にする_対象にしない As Global.System.Data.DataColumn
            Private columnI052_率掛処理区分 As Global.System.Data.DataColumn
            Private columnI053_諸経費_設定する_しない As Global.System.Data.DataColumn
            Private columnI054_諸経費_明細の設定_対象にする_対象にしない As Global.System.Data.DataColumn
            Private columnI055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方 As Global.System.Data.DataColumn
            Private columnC060_日当施工数量 As Global.System.Data.DataColumn
            Private columnC061_施工日数 As Global.System.Data.DataColumn
            Private columnC062_施工日数_編集 As Global.System.Data.DataColumn
            Private columnC063_施工日数補正率 As Global.System.Data.DataColumn
            Private columnC064_補正後施工日数 As Global.System.Data.DataColumn
            Private columnC065_誘導員配置人数 As Global.System.Data.DataColumn
            Private columnS010_率掛処理Percent As Global.System.Data.DataColumn
            Private columnS030_率掛処理_材料 As Global.System.Data.DataColumn
            Private columnS031_率掛処理_労務費 As Global.System.Data.DataColumn
            Private columnS032_率掛処理_経費 As Global.System.Data.DataColumn
            Private columnS033_率掛処理_損料 As Global.System.Data.DataColumn
            Private columnS034_率掛処理_市場単価 As Global.System.Data.DataColumn
            Private columnS035_率掛処理_実行単価 As Global.System.Data.DataColumn
            Private columnS036_共通仮設費率_ユニットプライス As Global.System.Data.DataColumn
            Private columnS037_現場管理費率_ユニットプライス As Global.System.Data.DataColumn
            Private columnS038_S_予備1 As Global.System.Data.DataColumn
            Private columnS039_S_予備2 As Global.System.Data.DataColumn
            Private columnM900_M_予備2 As Global.System.Data.DataColumn
            Private columnC011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC053_になる As Global.System.Data.DataColumn
            Private columnC051_単位当り_ユニットプライス As Global.System.Data.DataColumn
            Private columnI014_レベル4印刷_する_しない As Global.System.Data.DataColumn
            Private columnS010_率掛処理_Percent As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "U040"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property B000_制御Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnB000_制御
                End Get
            End Property

            Public ReadOnly Property L000_設計書NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL000_設計書No
                End Get
            End Property

            Public ReadOnly Property L001_積算NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL001_積算No
                End Get
            End Property

            Public ReadOnly Property L002_階層IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL002_階層ID
                End Get
            End Property

            Public ReadOnly Property L005_実行単価カウントNoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL005_実行単価カウントNo
                End Get
            End Property

            Public ReadOnly Property D000_対象年月日Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD000_対象年月日
                End Get
            End Property

            Public ReadOnly Property I000_条件完了_経費明細_積上区分Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI000_条件完了_経費明細_積上区分
                End Get
            End Property

            Public ReadOnly Property I001_再計算_経費明細_手修正区分Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI001_再計算_経費明細_手修正区分
                End Get
            End Property

            Public ReadOnly Property I002_単価表更新区分Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI002_単価表更新区分
                End Get
            End Property

            Public ReadOnly Property A000_カウントIDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA000_カウントID
                End Get
            End Property

            Public ReadOnly Property A001_明細IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA001_明細ID
                End Get
            End Property

            Public ReadOnly Property A003_ユーザー_標準ユーザーColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA003_ユーザー_標準ユーザー
                End Get
            End Property

            Public ReadOnly Property A004_ユーザーIDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA004_ユーザーID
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

            Public ReadOnly Property A008_TypeColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA008_Type
                End Get
            End Property

            Public ReadOnly Property A010_カナ名Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA010_カナ名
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

            Public ReadOnly Property A013_備考Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA013_備考
                End Get
            End Property

            Public ReadOnly Property A014_単位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA014_単位
                End Get
            End Property

            Public ReadOnly Property A015_キーワード_経費明細_最低制限価格_調整変数Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA015_キーワード_経費明細_最低制限価格_調整変数
                End Get
            End Property

            Public ReadOnly Property A016_明細備考Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA016_明細備考
                End Get
            End Property

            Public ReadOnly Property A017_数量計算式端数処理Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA017_数量計算式端数処理
                End Get
            End Property

            Public ReadOnly Property A018_施工箇所_メモColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA018_施工箇所_メモ
                End Get
            End Property

            Public ReadOnly Property A019_施工方法等Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA019_施工方法等
                End Get
            End Property

            Public ReadOnly Property D010_更新日Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD010_更新日
                End Get
            End Property

            Public ReadOnly Property D011_D_予備1Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD011_D_予備1
                End Get
            End Property

            Public ReadOnly Property D012_D_予備2Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD012_D_予備2
                End Get
            End Property

            Public ReadOnly Property D013_D_予備3Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnD013_D_予備3
                End Get
            End Property

            Public ReadOnly Property C010_数量Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC010_数量
                End Get
            End Property

            Public ReadOnly Property C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になるColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる
                End Get
            End Property

            Public ReadOnly Property C012_金額Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC012_金額
                End Get
            End Property

            Public ReadOnly Property C013_表題数量_経費明細_最低制限価格_調整率Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC013_表題数量_経費明細_最低制限価格_調整率
                End Get
            End Property

            Public ReadOnly Property C014_表題合計_経費明細_最低制限価格_調整金額Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC014_表題合計_経費明細_最低制限価格_調整金額
                End Get
            End Property

            Public ReadOnly Property C015_C_予備1Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC015_C_予備1
                End Get
            End Property

            Public ReadOnly Property O010_階層数量Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnO010_階層数量
                End Get
            End Property

            Public ReadOnly Property C020_係数Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC020_係数
                End Get
            End Property

            Public ReadOnly Property C030_労務補正_時間外Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC030_労務補正_時間外
                End Get
            End Property

            Public ReadOnly Property C031_労務補正_深夜Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC031_労務補正_深夜
                End Get
            End Property

            Public ReadOnly Property C032_労務補正_休日Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC032_労務補正_休日
                End Get
            End Property

            Public ReadOnly Property C033_低入札用元数量Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC033_低入札用元数量
                End Get
            End Property

            Public ReadOnly Property C034_低入札用元単価Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC034_低入札用元単価
                End Get
            End Property

            Public ReadOnly Property C035_水替え数量Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC035_水替え数量
                End Get
            End Property

            Public ReadOnly Property O030_階層時間外数量Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnO030_階層時間外数量
                End Get
            End Property

            Public ReadOnly Property O031_階層深夜数量Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnO031_階層深夜数量
                End Get
            End Property

            Public ReadOnly Property O035_階層水替え数量Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnO035_階層水替え数量
                End Get
            End Property

            Public ReadOnly Property I010_被系Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI010_被系
                End Get
            End Property

            Public ReadOnly Property I011_集計Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI011_集計
                End Get
            End Property

            Public ReadOnly Property I012_出力フラグ_出力する_出力しないColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI012_出力フラグ_出力する_出力しない
                End Get
            End Property

            Public ReadOnly Property I013_分割Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI013_分割
                End Get
            End Property

            Public ReadOnly Property I014_レベル3印刷_する_しないColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI014_レベル3印刷_する_しない
                End Get
            End Property

            Public ReadOnly Property I015_置換え候補_経費明細_最低制限価格_調整項目Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI015_置換え候補_経費明細_最低制限価格_調整項目
                End Get
            End Property

            Public ReadOnly Property M010_名称計算式Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM010_名称計算式
                End Get
            End Property

            Public ReadOnly Property M011_規格計算式Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM011_規格計算式
                End Get
            End Property

            Public ReadOnly Property M012_数量計算式Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM012_数量計算式
                End Get
            End Property

            Public ReadOnly Property M013_単位計算式Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM013_単位計算式
                End Get
            End Property

            Public ReadOnly Property M014_単価計算式_経費明細_金額計算式Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM014_単価計算式_経費明細_金額計算式
                End Get
            End Property

            Public ReadOnly Property M015_係数計算式_経費明細_最低制限価格計算式Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM015_係数計算式_経費明細_最低制限価格計算式
                End Get
            End Property

            Public ReadOnly Property I020_集計区分_材料費_労務費_経費_損料_市場単価Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI020_集計区分_材料費_労務費_経費_損料_市場単価
                End Get
            End Property

            Public ReadOnly Property I021_特殊製品_標準_特殊製品Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI021_特殊製品_標準_特殊製品
                End Get
            End Property

            Public ReadOnly Property I022_一覧優先_設定しない_する_一覧で上にくるかどうかColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI022_一覧優先_設定しない_する_一覧で上にくるかどうか
                End Get
            End Property

            Public ReadOnly Property I023_単価区分_基礎価格区分Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI023_単価区分_基礎価格区分
                End Get
            End Property

            Public ReadOnly Property I024_共通仮設費_設定する_しないColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI024_共通仮設費_設定する_しない
                End Get
            End Property

            Public ReadOnly Property I025_現場管理費_設定する_しないColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI025_現場管理費_設定する_しない
                End Get
            End Property

            Public ReadOnly Property I026_一般管理費_設定する_しないColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI026_一般管理費_設定する_しない
                End Get
            End Property

            Public ReadOnly Property I027_燃料区分_計算式区分Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI027_燃料区分_計算式区分
                End Get
            End Property

            Public ReadOnly Property I028_歩掛集計分類Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI028_歩掛集計分類
                End Get
            End Property

            Public ReadOnly Property A020_ユーザー集計区分_経費明細_変数名Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA020_ユーザー集計区分_経費明細_変数名
                End Get
            End Property

            Public ReadOnly Property C040_労務歩掛_集計区分eq市場単価のときのみColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC040_労務歩掛_集計区分eq市場単価のときのみ
                End Get
            End Property

            Public ReadOnly Property O040_階層労務歩掛Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnO040_階層労務歩掛
                End Get
            End Property

            Public ReadOnly Property M100_最優先基礎単価Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM100_最優先基礎単価
                End Get
            End Property

            Public ReadOnly Property M150_最優先損料単価Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM150_最優先損料単価
                End Get
            End Property

            Public ReadOnly Property A030_外注Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA030_外注
                End Get
            End Property

            Public ReadOnly Property I030_諸雑費計上_する_しないColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI030_諸雑費計上_する_しない
                End Get
            End Property

            Public ReadOnly Property I031_水替対象_しない_するColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI031_水替対象_しない_する
                End Get
            End Property

            Public ReadOnly Property I032_水替明細_しない_水替え日数計算Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI032_水替明細_しない_水替え日数計算
                End Get
            End Property

            Public ReadOnly Property M030_船舶供用係数Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM030_船舶供用係数
                End Get
            End Property

            Public ReadOnly Property M031_施工日数集計フラグColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM031_施工日数集計フラグ
                End Get
            End Property

            Public ReadOnly Property M032_M_予備1Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM032_M_予備1
                End Get
            End Property

            Public ReadOnly Property M033_労務費一括割増Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM033_労務費一括割増
                End Get
            End Property

            Public ReadOnly Property M034_機械損料一括補正Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM034_機械損料一括補正
                End Get
            End Property

            Public ReadOnly Property I033_共通仮設費_明細の設定_対象にする_対象にしないColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI033_共通仮設費_明細の設定_対象にする_対象にしない
                End Get
            End Property

            Public ReadOnly Property I034_現場管理費_明細の設定_対象にする_対象にしないColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI034_現場管理費_明細の設定_対象にする_対象にしない
                End Get
            End Property

            Public ReadOnly Property I035_一般管理費_明細の設定_対象にする_対象にしないColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI035_一般管理費_明細の設定_対象にする_対象にしない
                End Get
            End Property

            Public ReadOnly Property A040_明細ユーザー集計区分Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA040_明細ユーザー集計区分
                End Get
            End Property

            Public ReadOnly Property I040_設計区分Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI040_設計区分
                End Get
            End Property

            Public ReadOnly Property I041_管理費区分_経費明細_最低制限価格_表示明細Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI041_管理費区分_経費明細_最低制限価格_表示明細
                End Get
            End Property

            Public ReadOnly Property I042_主たる工種Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI042_主たる工種
                End Get
            End Property

            Public ReadOnly Property I043_集計区分Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI043_集計区分
                End Get
            End Property

            Public ReadOnly Property I044_設備分類番号Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI044_設備分類番号
                End Get
            End Property

            Public ReadOnly Property I045_処分費_0_設定しない_1_設定するColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI045_処分費_0_設定しない_1_設定する
                End Get
            End Property

            Public ReadOnly Property I046_スクラップ費_0_設定しない_1_設定するColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI046_スクラップ費_0_設定しない_1_設定する
                End Get
            End Property

            Public ReadOnly Property I047_I_予備1Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI047_I_予備1
                End Get
            End Property

            Public ReadOnly Property I048_I_予備2Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI048_I_予備2
                End Get
            End Property

            Public ReadOnly Property I049_I_予備3Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI049_I_予備3
                End Get
            End Property

            Public ReadOnly Property A050_総括表用単位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA050_総括表用単位
                End Get
            End Property

            Public ReadOnly Property A051_明細メモColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA051_明細メモ
                End Get
            End Property

            Public ReadOnly Property A052_低入札用数量Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA052_低入札用数量
                End Get
            End Property

            Public ReadOnly Property A053_低入札用単価Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA053_低入札用単価
                End Get
            End Property

            Public ReadOnly Property C050_総括表用数量Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC050_総括表用数量
                End Get
            End Property

            Public ReadOnly Property C051_単位当り_ユニットプライス_Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC051_単位当り_ユニットプライス_
                End Get
            End Property

            Public ReadOnly Property C052_共通仮設費率額_ユニットプライスColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC052_共通仮設費率額_ユニットプライス
                End Get
            End Property

            Public ReadOnly Property C053_現場管理費率額_ユニットプライスColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC053_現場管理費率額_ユニットプライス
                End Get
            End Property

            Public ReadOnly Property I050_率掛処理_0_設定しない_1_対象にする_2_対象にしないColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI050_率掛処理_0_設定しない_1_対象にする_2_対象にしない
                End Get
            End Property

            Public ReadOnly Property I051_率掛処理_明細の設定_対象にする_対象にしないColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI051_率掛処理_明細の設定_対象にする_対象にしない
                End Get
            End Property

            Public ReadOnly Property I052_率掛処理区分Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI052_率掛処理区分
                End Get
            End Property

            Public ReadOnly Property I053_諸経費_設定する_しないColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI053_諸経費_設定する_しない
                End Get
            End Property

            Public ReadOnly Property I054_諸経費_明細の設定_対象にする_対象にしないColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI054_諸経費_明細の設定_対象にする_対象にしない
                End Get
            End Property

            Public ReadOnly Property I055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方
                End Get
            End Property

            Public ReadOnly Property C060_日当施工数量Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC060_日当施工数量
                End Get
            End Property

            Public ReadOnly Property C061_施工日数Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC061_施工日数
                End Get
            End Property

            Public ReadOnly Property C062_施工日数_編集Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC062_施工日数_編集
                End Get
            End Property

            Public ReadOnly Property C063_施工日数補正率Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC063_施工日数補正率
                End Get
            End Property

            Public ReadOnly Property C064_補正後施工日数Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC064_補正後施工日数
                End Get
            End Property

            Public ReadOnly Property C065_誘導員配置人数Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC065_誘導員配置人数
                End Get
            End Property

            Public ReadOnly Property S010_率掛処理PercentColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnS010_率掛処理Percent
                End Get
            End Property

            Public ReadOnly Property S030_率掛処理_材料Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnS030_率掛処理_材料
                End Get
            End Property

            Public ReadOnly Property S031_率掛処理_労務費Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnS031_率掛処理_労務費
                End Get
            End Property

            Public ReadOnly Property S032_率掛処理_経費Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnS032_率掛処理_経費
                End Get
            End Property

            Public ReadOnly Property S033_率掛処理_損料Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnS033_率掛処理_損料
                End Get
            End Property

            Public ReadOnly Property S034_率掛処理_市場単価Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnS034_率掛処理_市場単価
                End Get
            End Property

            Public ReadOnly Property S035_率掛処理_実行単価Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnS035_率掛処理_実行単価
                End Get
            End Property

            Public ReadOnly Property S036_共通仮設費率_ユニットプライスColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnS036_共通仮設費率_ユニットプライス
                End Get
            End Property

            Public ReadOnly Property S037_現場管理費率_ユニットプライスColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnS037_現場管理費率_ユニットプライス
                End Get
            End Property

            Public ReadOnly Property S038_S_予備1Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnS038_S_予備1
                End Get
            End Property

            Public ReadOnly Property S039_S_予備2Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnS039_S_予備2
                End Get
            End Property

            Public ReadOnly Property M900_M_予備2Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM900_M_予備2
                End Get
            End Property

            Public ReadOnly Property C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC053_になるColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC053_になる
                End Get
            End Property

            Public ReadOnly Property C051_単位当り_ユニットプライスColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC051_単位当り_ユニットプライス
                End Get
            End Property

            Public ReadOnly Property I014_レベル4印刷_する_しないColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI014_レベル4印刷_する_しない
                End Get
            End Property

            Public ReadOnly Property S010_率掛処理_PercentColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnS010_率掛処理_Percent
                End Get
            End Property

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As U040Row
                Get
                    Return CType(Me.Rows(index), U040Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of U040Row) Implements Global.System.Collections.Generic.IEnumerable(Of U040Row).GetEnumerator
                Return Me.Rows.Cast(Of U040Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event U040RowChanging As U040RowChangeEventHandler
            Public Event U040RowChanged As U040RowChangeEventHandler
            Public Event U040RowDeleting As U040RowChangeEventHandler
            Public Event U040RowDeleted As U040RowChangeEventHandler

            Public Overloads Sub AddU040Row(ByVal row As U040Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewU040Row() As U040Row
                Return CType(Me.NewRow(), U040Row)
            End Function

            Public Sub RemoveU040Row(ByVal row As U040Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As U040DataTable = CType(MyBase.Clone(), U040DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New U040DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnB000_制御 = MyBase.Columns("B000_制御")
                Me.columnL000_設計書No = MyBase.Columns("L000_設計書No")
                Me.columnL001_積算No = MyBase.Columns("L001_積算No")
                Me.columnL002_階層ID = MyBase.Columns("L002_階層ID")
                Me.columnL005_実行単価カウントNo = MyBase.Columns("L005_実行単価カウントNo")
                Me.columnD000_対象年月日 = MyBase.Columns("D000_対象年月日")
                Me.columnI000_条件完了_経費明細_積上区分 = MyBase.Columns("I000_条件完了_経費明細_積上区分")
                Me.columnI001_再計算_経費明細_手修正区分 = MyBase.Columns("I001_再計算_経費明細_手修正区分")
                Me.columnI002_単価表更新区分 = MyBase.Columns("I002_単価表更新区分")
                Me.columnA000_カウントID = MyBase.Columns("A000_カウントID")
                Me.columnA001_明細ID = MyBase.Columns("A001_明細ID")
                Me.columnA003_ユーザー_標準ユーザー = MyBase.Columns("A003_ユーザー_標準ユーザー")
                Me.columnA004_ユーザーID = MyBase.Columns("A004_ユーザーID")
                Me.columnA006_区分 = MyBase.Columns("A006_区分")
                Me.columnA007_標準ユーザー = MyBase.Columns("A007_標準ユーザー")
                Me.columnA008_Type = MyBase.Columns("A008_Type")
                Me.columnA010_カナ名 = MyBase.Columns("A010_カナ名")
                Me.columnA011_名称 = MyBase.Columns("A011_名称")
                Me.columnA012_規格 = MyBase.Columns("A012_規格")
                Me.columnA013_備考 = MyBase.Columns("A013_備考")
                Me.columnA014_単位 = MyBase.Columns("A014_単位")
                Me.columnA015_キーワード_経費明細_最低制限価格_調整変数 = MyBase.Columns("A015_キーワード_経費明細_最低制限価格_調整変数")
                Me.columnA016_明細備考 = MyBase.Columns("A016_明細備考")
                Me.columnA017_数量計算式端数処理 = MyBase.Columns("A017_数量計算式端数処理")
                Me.columnA018_施工箇所_メモ = MyBase.Columns("A018_施工箇所_メモ")
                Me.columnA019_施工方法等 = MyBase.Columns("A019_施工方法等")
                Me.columnD010_更新日 = MyBase.Columns("D010_更新日")
                Me.columnD011_D_予備1 = MyBase.Columns("D011_D_予備1")
                Me.columnD012_D_予備2 = MyBase.Columns("D012_D_予備2")
                Me.columnD013_D_予備3 = MyBase.Columns("D013_D_予備3")
                Me.columnC010_数量 = MyBase.Columns("C010_数量")
                Me.columnC011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる = MyBase.Columns("C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる")
                Me.columnC012_金額 = MyBase.Columns("C012_金額")
                Me.columnC013_表題数量_経費明細_最低制限価格_調整率 = MyBase.Columns("C013_表題数量_経費明細_最低制限価格_調整率")
                Me.columnC014_表題合計_経費明細_最低制限価格_調整金額 = MyBase.Columns("C014_表題合計_経費明細_最低制限価格_調整金額")
                Me.columnC015_C_予備1 = MyBase.Columns("C015_C_予備1")
                Me.columnO010_階層数量 = MyBase.Columns("O010_階層数量")
                Me.columnC020_係数 = MyBase.Columns("C020_係数")
                Me.columnC030_労務補正_時間外 = MyBase.Columns("C030_労務補正_時間外")
                Me.columnC031_労務補正_深夜 = MyBase.Columns("C031_労務補正_深夜")
                Me.columnC032_労務補正_休日 = MyBase.Columns("C032_労務補正_休日")
                Me.columnC033_低入札用元数量 = MyBase.Columns("C033_低入札用元数量")
                Me.columnC034_低入札用元単価 = MyBase.Columns("C034_低入札用元単価")
                Me.columnC035_水替え数量 = MyBase.Columns("C035_水替え数量")
                Me.columnO030_階層時間外数量 = MyBase.Columns("O030_階層時間外数量")
                Me.columnO031_階層深夜数量 = MyBase.Columns("O031_階層深夜数量")
                Me.columnO035_階層水替え数量 = MyBase.Columns("O035_階層水替え数量")
                Me.columnI010_被系 = MyBase.Columns("I010_被系")
                Me.columnI011_集計 = MyBase.Columns("I011_集計")
                Me.columnI012_出力フラグ_出力する_出力しない = MyBase.Columns("I012_出力フラグ_出力する_出力しない")
                Me.columnI013_分割 = MyBase.Columns("I013_分割")
                Me.columnI014_レベル3印刷_する_しない = MyBase.Columns("I014_レベル3印刷_する_しない")
                Me.columnI015_置換え候補_経費明細_最低制限価格_調整項目 = MyBase.Columns("I015_置換え候補_経費明細_最低制限価格_調整項目")
                Me.columnM010_名称計算式 = MyBase.Columns("M010_名称計算式")
                Me.columnM011_規格計算式 = MyBase.Columns("M011_規格計算式")
                Me.columnM012_数量計算式 = MyBase.Columns("M012_数量計算式")
                Me.columnM013_単位計算式 = MyBase.Columns("M013_単位計算式")
                Me.columnM014_単価計算式_経費明細_金額計算式 = MyBase.Columns("M014_単価計算式_経費明細_金額計算式")
                Me.columnM015_係数計算式_経費明細_最低制限価格計算式 = MyBase.Columns("M015_係数計算式_経費明細_最低制限価格計算式")
                Me.columnI020_集計区分_材料費_労務費_経費_損料_市場単価 = MyBase.Columns("I020_集計区分_材料費_労務費_経費_損料_市場単価")
                Me.columnI021_特殊製品_標準_特殊製品 = MyBase.Columns("I021_特殊製品_標準_特殊製品")
                Me.columnI022_一覧優先_設定しない_する_一覧で上にくるかどうか = MyBase.Columns("I022_一覧優先_設定しない_する_一覧で上にくるかどうか")
                Me.columnI023_単価区分_基礎価格区分 = MyBase.Columns("I023_単価区分_基礎価格区分")
                Me.columnI024_共通仮設費_設定する_しない = MyBase.Columns("I024_共通仮設費_設定する_しない")
                Me.columnI025_現場管理費_設定する_しない = MyBase.Columns("I025_現場管理費_設定する_しない")
                Me.columnI026_一般管理費_設定する_しない = MyBase.Columns("I026_一般管理費_設定する_しない")
                Me.columnI027_燃料区分_計算式区分 = MyBase.Columns("I027_燃料区分_計算式区分")
                Me.columnI028_歩掛集計分類 = MyBase.Columns("I028_歩掛集計分類")
                Me.columnA020_ユーザー集計区分_経費明細_変数名 = MyBase.Columns("A020_ユーザー集計区分_経費明細_変数名")
                Me.columnC040_労務歩掛_集計区分eq市場単価のときのみ = MyBase.Columns("C040_労務歩掛_集計区分eq市場単価のときのみ")
                Me.columnO040_階層労務歩掛 = MyBase.Columns("O040_階層労務歩掛")
                Me.columnM100_最優先基礎単価 = MyBase.Columns("M100_最優先基礎単価")
                Me.columnM150_最優先損料単価 = MyBase.Columns("M150_最優先損料単価")
                Me.columnA030_外注 = MyBase.Columns("A030_外注")
                Me.columnI030_諸雑費計上_する_しない = MyBase.Columns("I030_諸雑費計上_する_しない")
                Me.columnI031_水替対象_しない_する = MyBase.Columns("I031_水替対象_しない_する")
                Me.columnI032_水替明細_しない_水替え日数計算 = MyBase.Columns("I032_水替明細_しない_水替え日数計算")
                Me.columnM030_船舶供用係数 = MyBase.Columns("M030_船舶供用係数")
                Me.columnM031_施工日数集計フラグ = MyBase.Columns("M031_施工日数集計フラグ")
                Me.columnM032_M_予備1 = MyBase.Columns("M032_M_予備1")
                Me.columnM033_労務費一括割増 = MyBase.Columns("M033_労務費一括割増")
                Me.columnM034_機械損料一括補正 = MyBase.Columns("M034_機械損料一括補正")
                Me.columnI033_共通仮設費_明細の設定_対象にする_対象にしない = MyBase.Columns("I033_共通仮設費_明細の設定_対象にする_対象にしない")
                Me.columnI034_現場管理費_明細の設定_対象にする_対象にしない = MyBase.Columns("I034_現場管理費_明細の設定_対象にする_対象にしない")
                Me.columnI035_一般管理費_明細の設定_対象にする_対象にしない = MyBase.Columns("I035_一般管理費_明細の設定_対象にする_対象にしない")
                Me.columnA040_明細ユーザー集計区分 = MyBase.Columns("A040_明細ユーザー集計区分")
                Me.columnI040_設計区分 = MyBase.Columns("I040_設計区分")
                Me.columnI041_管理費区分_経費明細_最低制限価格_表示明細 = MyBase.Columns("I041_管理費区分_経費明細_最低制限価格_表示明細")
                Me.columnI042_主たる工種 = MyBase.Columns("I042_主たる工種")
                Me.columnI043_集計区分 = MyBase.Columns("I043_集計区分")
                Me.columnI044_設備分類番号 = MyBase.Columns("I044_設備分類番号")
                Me.columnI045_処分費_0_設定しない_1_設定する = MyBase.Columns("I045_処分費_0_設定しない_1_設定する")
                Me.columnI046_スクラップ費_0_設定しない_1_設定する = MyBase.Columns("I046_スクラップ費_0_設定しない_1_設定する")
                Me.columnI047_I_予備1 = MyBase.Columns("I047_I_予備1")
                Me.columnI048_I_予備2 = MyBase.Columns("I048_I_予備2")
                Me.columnI049_I_予備3 = MyBase.Columns("I049_I_予備3")
                Me.columnA050_総括表用単位 = MyBase.Columns("A050_総括表用単位")
                Me.columnA051_明細メモ = MyBase.Columns("A051_明細メモ")
                Me.columnA052_低入札用数量 = MyBase.Columns("A052_低入札用数量")
                Me.columnA053_低入札用単価 = MyBase.Columns("A053_低入札用単価")
                Me.columnC050_総括表用数量 = MyBase.Columns("C050_総括表用数量")
                Me.columnC051_単位当り_ユニットプライス_ = MyBase.Columns("C051_単位当り_ユニットプライス_")
                Me.columnC052_共通仮設費率額_ユニットプライス = MyBase.Columns("C052_共通仮設費率額_ユニットプライス")
                Me.columnC053_現場管理費率額_ユニットプライス = MyBase.Columns("C053_現場管理費率額_ユニットプライス")
                Me.columnI050_率掛処理_0_設定しない_1_対象にする_2_対象にしない = MyBase.Columns("I050_率掛処理_0_設定しない_1_対象にする_2_対象にしない")
                Me.columnI051_率掛処理_明細の設定_対象にする_対象にしない = MyBase.Columns("I051_率掛処理_明細の設定_対象にする_対象にしない")
                Me.columnI052_率掛処理区分 = MyBase.Columns("I052_率掛処理区分")
                Me.columnI053_諸経費_設定する_しない = MyBase.Columns("I053_諸経費_設定する_しない")
                Me.columnI054_諸経費_明細の設定_対象にする_対象にしない = MyBase.Columns("I054_諸経費_明細の設定_対象にする_対象にしない")
                Me.columnI055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方 = MyBase.Columns("I055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方")
                Me.columnC060_日当施工数量 = MyBase.Columns("C060_日当施工数量")
                Me.columnC061_施工日数 = MyBase.Columns("C061_施工日数")
                Me.columnC062_施工日数_編集 = MyBase.Columns("C062_施工日数_編集")
                Me.columnC063_施工日数補正率 = MyBase.Columns("C063_施工日数補正率")
                Me.columnC064_補正後施工日数 = MyBase.Columns("C064_補正後施工日数")
                Me.columnC065_誘導員配置人数 = MyBase.Columns("C065_誘導員配置人数")
                Me.columnS010_率掛処理Percent = MyBase.Columns("S010_率掛処理Percent")
                Me.columnS030_率掛処理_材料 = MyBase.Columns("S030_率掛処理_材料")
                Me.columnS031_率掛処理_労務費 = MyBase.Columns("S031_率掛処理_労務費")
                Me.columnS032_率掛処理_経費 = MyBase.Columns("S032_率掛処理_経費")
                Me.columnS033_率掛処理_損料 = MyBase.Columns("S033_率掛処理_損料")
                Me.columnS034_率掛処理_市場単価 = MyBase.Columns("S034_率掛処理_市場単価")
                Me.columnS035_率掛処理_実行単価 = MyBase.Columns("S035_率掛処理_実行単価")
                Me.columnS036_共通仮設費率_ユニットプライス = MyBase.Columns("S036_共通仮設費率_ユニットプライス")
                Me.columnS037_現場管理費率_ユニットプライス = MyBase.Columns("S037_現場管理費率_ユニットプライス")
                Me.columnS038_S_予備1 = MyBase.Columns("S038_S_予備1")
                Me.columnS039_S_予備2 = MyBase.Columns("S039_S_予備2")
                Me.columnM900_M_予備2 = MyBase.Columns("M900_M_予備2")
                Me.columnC011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC053_になる = MyBase.Columns("C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC053_になる")
                Me.columnC051_単位当り_ユニットプライス = MyBase.Columns("C051_単位当り_ユニットプライス")
                Me.columnI014_レベル4印刷_する_しない = MyBase.Columns("I014_レベル4印刷_する_しない")
                Me.columnS010_率掛処理_Percent = MyBase.Columns("S010_率掛処理_Percent")
            End Sub

            Private Sub InitClass()
                Me.columnB000_制御 = New Global.System.Data.DataColumn("B000_制御", GetType(Global.System.Byte), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnB000_制御)
                Me.columnL000_設計書No = New Global.System.Data.DataColumn("L000_設計書No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL000_設計書No)
                Me.columnL001_積算No = New Global.System.Data.DataColumn("L001_積算No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL001_積算No)
                Me.columnL002_階層ID = New Global.System.Data.DataColumn("L002_階層ID", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL002_階層ID)
                Me.columnL005_実行単価カウントNo = New Global.System.Data.DataColumn("L005_実行単価カウントNo", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL005_実行単価カウントNo)
                Me.columnD000_対象年月日 = New Global.System.Data.DataColumn("D000_対象年月日", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD000_対象年月日)
                Me.columnI000_条件完了_経費明細_積上区分 = New Global.System.Data.DataColumn("I000_条件完了_経費明細_積上区分", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI000_条件完了_経費明細_積上区分)
                Me.columnI001_再計算_経費明細_手修正区分 = New Global.System.Data.DataColumn("I001_再計算_経費明細_手修正区分", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI001_再計算_経費明細_手修正区分)
                Me.columnI002_単価表更新区分 = New Global.System.Data.DataColumn("I002_単価表更新区分", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI002_単価表更新区分)
                Me.columnA000_カウントID = New Global.System.Data.DataColumn("A000_カウントID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA000_カウントID)
                Me.columnA001_明細ID = New Global.System.Data.DataColumn("A001_明細ID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA001_明細ID)
                Me.columnA003_ユーザー_標準ユーザー = New Global.System.Data.DataColumn("A003_ユーザー_標準ユーザー", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA003_ユーザー_標準ユーザー)
                Me.columnA004_ユーザーID = New Global.System.Data.DataColumn("A004_ユーザーID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA004_ユーザーID)
                Me.columnA006_区分 = New Global.System.Data.DataColumn("A006_区分", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA006_区分)
                Me.columnA007_標準ユーザー = New Global.System.Data.DataColumn("A007_標準ユーザー", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA007_標準ユーザー)
                Me.columnA008_Type = New Global.System.Data.DataColumn("A008_Type", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA008_Type)
                Me.columnA010_カナ名 = New Global.System.Data.DataColumn("A010_カナ名", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA010_カナ名)
                Me.columnA011_名称 = New Global.System.Data.DataColumn("A011_名称", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA011_名称)
                Me.columnA012_規格 = New Global.System.Data.DataColumn("A012_規格", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA012_規格)
                Me.columnA013_備考 = New Global.System.Data.DataColumn("A013_備考", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA013_備考)
                Me.columnA014_単位 = New Global.System.Data.DataColumn("A014_単位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA014_単位)
                Me.columnA015_キーワード_経費明細_最低制限価格_調整変数 = New Global.System.Data.DataColumn("A015_キーワード_経費明細_最低制限価格_調整変数", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA015_キーワード_経費明細_最低制限価格_調整変数)
                Me.columnA016_明細備考 = New Global.System.Data.DataColumn("A016_明細備考", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA016_明細備考)
                Me.columnA017_数量計算式端数処理 = New Global.System.Data.DataColumn("A017_数量計算式端数処理", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA017_数量計算式端数処理)
                Me.columnA018_施工箇所_メモ = New Global.System.Data.DataColumn("A018_施工箇所_メモ", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA018_施工箇所_メモ)
                Me.columnA019_施工方法等 = New Global.System.Data.DataColumn("A019_施工方法等", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA019_施工方法等)
                Me.columnD010_更新日 = New Global.System.Data.DataColumn("D010_更新日", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD010_更新日)
                Me.columnD011_D_予備1 = New Global.System.Data.DataColumn("D011_D_予備1", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD011_D_予備1)
                Me.columnD012_D_予備2 = New Global.System.Data.DataColumn("D012_D_予備2", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD012_D_予備2)
                Me.columnD013_D_予備3 = New Global.System.Data.DataColumn("D013_D_予備3", GetType(Global.System.DateTime), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnD013_D_予備3)
                Me.columnC010_数量 = New Global.System.Data.DataColumn("C010_数量", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC010_数量)
                Me.columnC011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる = New Global.System.Data.DataColumn("C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる)
                Me.columnC012_金額 = New Global.System.Data.DataColumn("C012_金額", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC012_金額)
                Me.columnC013_表題数量_経費明細_最低制限価格_調整率 = New Global.System.Data.DataColumn("C013_表題数量_経費明細_最低制限価格_調整率", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC013_表題数量_経費明細_最低制限価格_調整率)
                Me.columnC014_表題合計_経費明細_最低制限価格_調整金額 = New Global.System.Data.DataColumn("C014_表題合計_経費明細_最低制限価格_調整金額", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC014_表題合計_経費明細_最低制限価格_調整金額)
                Me.columnC015_C_予備1 = New Global.System.Data.DataColumn("C015_C_予備1", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC015_C_予備1)
                Me.columnO010_階層数量 = New Global.System.Data.DataColumn("O010_階層数量", GetType(Global.System.Double), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnO010_階層数量)
                Me.columnC020_係数 = New Global.System.Data.DataColumn("C020_係数", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC020_係数)
                Me.columnC030_労務補正_時間外 = New Global.System.Data.DataColumn("C030_労務補正_時間外", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC030_労務補正_時間外)
                Me.columnC031_労務補正_深夜 = New Global.System.Data.DataColumn("C031_労務補正_深夜", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC031_労務補正_深夜)
                Me.columnC032_労務補正_休日 = New Global.System.Data.DataColumn("C032_労務補正_休日", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC032_労務補正_休日)
                Me.columnC033_低入札用元数量 = New Global.System.Data.DataColumn("C033_低入札用元数量", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC033_低入札用元数量)
                Me.columnC034_低入札用元単価 = New Global.System.Data.DataColumn("C034_低入札用元単価", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC034_低入札用元単価)
                Me.columnC035_水替え数量 = New Global.System.Data.DataColumn("C035_水替え数量", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC035_水替え数量)
                Me.columnO030_階層時間外数量 = New Global.System.Data.DataColumn("O030_階層時間外数量", GetType(Global.System.Double), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnO030_階層時間外数量)
                Me.columnO031_階層深夜数量 = New Global.System.Data.DataColumn("O031_階層深夜数量", GetType(Global.System.Double), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnO031_階層深夜数量)
                Me.columnO035_階層水替え数量 = New Global.System.Data.DataColumn("O035_階層水替え数量", GetType(Global.System.Double), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnO035_階層水替え数量)
                Me.columnI010_被系 = New Global.System.Data.DataColumn("I010_被系", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI010_被系)
                Me.columnI011_集計 = New Global.System.Data.DataColumn("I011_集計", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI011_集計)
                Me.columnI012_出力フラグ_出力する_出力しない = New Global.System.Data.DataColumn("I012_出力フラグ_出力する_出力しない", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI012_出力フラグ_出力する_出力しない)
                Me.columnI013_分割 = New Global.System.Data.DataColumn("I013_分割", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI013_分割)
                Me.columnI014_レベル3印刷_する_しない = New Global.System.Data.DataColumn("I014_レベル3印刷_する_しない", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI014_レベル3印刷_する_しない)
                Me.columnI015_置換え候補_経費明細_最低制限価格_調整項目 = New Global.System.Data.DataColumn("I015_置換え候補_経費明細_最低制限価格_調整項目", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI015_置換え候補_経費明細_最低制限価格_調整項目)
                Me.columnM010_名称計算式 = New Global.System.Data.DataColumn("M010_名称計算式", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM010_名称計算式)
                Me.columnM011_規格計算式 = New Global.System.Data.DataColumn("M011_規格計算式", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM011_規格計算式)
                Me.columnM012_数量計算式 = New Global.System.Data.DataColumn("M012_数量計算式", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM012_数量計算式)
                Me.columnM013_単位計算式 = New Global.System.Data.DataColumn("M013_単位計算式", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM013_単位計算式)
                Me.columnM014_単価計算式_経費明細_金額計算式 = New Global.System.Data.DataColumn("M014_単価計算式_経費明細_金額計算式", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM014_単価計算式_経費明細_金額計算式)
                Me.columnM015_係数計算式_経費明細_最低制限価格計算式 = New Global.System.Data.DataColumn("M015_係数計算式_経費明細_最低制限価格計算式", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM015_係数計算式_経費明細_最低制限価格計算式)
                Me.columnI020_集計区分_材料費_労務費_経費_損料_市場単価 = New Global.System.Data.DataColumn("I020_集計区分_材料費_労務費_経費_損料_市場単価", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI020_集計区分_材料費_労務費_経費_損料_市場単価)
                Me.columnI021_特殊製品_標準_特殊製品 = New Global.System.Data.DataColumn("I021_特殊製品_標準_特殊製品", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI021_特殊製品_標準_特殊製品)
                Me.columnI022_一覧優先_設定しない_する_一覧で上にくるかどうか = New Global.System.Data.DataColumn("I022_一覧優先_設定しない_する_一覧で上にくるかどうか", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI022_一覧優先_設定しない_する_一覧で上にくるかどうか)
                Me.columnI023_単価区分_基礎価格区分 = New Global.System.Data.DataColumn("I023_単価区分_基礎価格区分", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI023_単価区分_基礎価格区分)
                Me.columnI024_共通仮設費_設定する_しない = New Global.System.Data.DataColumn("I024_共通仮設費_設定する_しない", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI024_共通仮設費_設定する_しない)
                Me.columnI025_現場管理費_設定する_しない = New Global.System.Data.DataColumn("I025_現場管理費_設定する_しない", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI025_現場管理費_設定する_しない)
                Me.columnI026_一般管理費_設定する_しない = New Global.System.Data.DataColumn("I026_一般管理費_設定する_しない", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI026_一般管理費_設定する_しない)
                Me.columnI027_燃料区分_計算式区分 = New Global.System.Data.DataColumn("I027_燃料区分_計算式区分", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI027_燃料区分_計算式区分)
                Me.columnI028_歩掛集計分類 = New Global.System.Data.DataColumn("I028_歩掛集計分類", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI028_歩掛集計分類)
                Me.columnA020_ユーザー集計区分_経費明細_変数名 = New Global.System.Data.DataColumn("A020_ユーザー集計区分_経費明細_変数名", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA020_ユーザー集計区分_経費明細_変数名)
                Me.columnC040_労務歩掛_集計区分eq市場単価のときのみ = New Global.System.Data.DataColumn("C040_労務歩掛_集計区分eq市場単価のときのみ", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC040_労務歩掛_集計区分eq市場単価のときのみ)
                Me.columnO040_階層労務歩掛 = New Global.System.Data.DataColumn("O040_階層労務歩掛", GetType(Global.System.Double), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnO040_階層労務歩掛)
                Me.columnM100_最優先基礎単価 = New Global.System.Data.DataColumn("M100_最優先基礎単価", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM100_最優先基礎単価)
                Me.columnM150_最優先損料単価 = New Global.System.Data.DataColumn("M150_最優先損料単価", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM150_最優先損料単価)
                Me.columnA030_外注 = New Global.System.Data.DataColumn("A030_外注", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA030_外注)
                Me.columnI030_諸雑費計上_する_しない = New Global.System.Data.DataColumn("I030_諸雑費計上_する_しない", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI030_諸雑費計上_する_しない)
                Me.columnI031_水替対象_しない_する = New Global.System.Data.DataColumn("I031_水替対象_しない_する", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI031_水替対象_しない_する)
                Me.columnI032_水替明細_しない_水替え日数計算 = New Global.System.Data.DataColumn("I032_水替明細_しない_水替え日数計算", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI032_水替明細_しない_水替え日数計算)
                Me.columnM030_船舶供用係数 = New Global.System.Data.DataColumn("M030_船舶供用係数", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM030_船舶供用係数)
                Me.columnM031_施工日数集計フラグ = New Global.System.Data.DataColumn("M031_施工日数集計フラグ", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM031_施工日数集計フラグ)
                Me.columnM032_M_予備1 = New Global.System.Data.DataColumn("M032_M_予備1", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM032_M_予備1)
                Me.columnM033_労務費一括割増 = New Global.System.Data.DataColumn("M033_労務費一括割増", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM033_労務費一括割増)
                Me.columnM034_機械損料一括補正 = New Global.System.Data.DataColumn("M034_機械損料一括補正", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM034_機械損料一括補正)
                Me.columnI033_共通仮設費_明細の設定_対象にする_対象にしない = New Global.System.Data.DataColumn("I033_共通仮設費_明細の設定_対象にする_対象にしない", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI033_共通仮設費_明細の設定_対象にする_対象にしない)
                Me.columnI034_現場管理費_明細の設定_対象にする_対象にしない = New Global.System.Data.DataColumn("I034_現場管理費_明細の設定_対象にする_対象にしない", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI034_現場管理費_明細の設定_対象にする_対象にしない)
                Me.columnI035_一般管理費_明細の設定_対象にする_対象にしない = New Global.System.Data.DataColumn("I035_一般管理費_明細の設定_対象にする_対象にしない", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI035_一般管理費_明細の設定_対象にする_対象にしない)
                Me.columnA040_明細ユーザー集計区分 = New Global.System.Data.DataColumn("A040_明細ユーザー集計区分", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA040_明細ユーザー集計区分)
                Me.columnI040_設計区分 = New Global.System.Data.DataColumn("I040_設計区分", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI040_設計区分)
                Me.columnI041_管理費区分_経費明細_最低制限価格_表示明細 = New Global.System.Data.DataColumn("I041_管理費区分_経費明細_最低制限価格_表示明細", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI041_管理費区分_経費明細_最低制限価格_表示明細)
                Me.columnI042_主たる工種 = New Global.System.Data.DataColumn("I042_主たる工種", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI042_主たる工種)
                Me.columnI043_集計区分 = New Global.System.Data.DataColumn("I043_集計区分", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI043_集計区分)
                Me.columnI044_設備分類番号 = New Global.System.Data.DataColumn("I044_設備分類番号", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI044_設備分類番号)
                Me.columnI045_処分費_0_設定しない_1_設定する = New Global.System.Data.DataColumn("I045_処分費_0_設定しない_1_設定する", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI045_処分費_0_設定しない_1_設定する)
                Me.columnI046_スクラップ費_0_設定しない_1_設定する = New Global.System.Data.DataColumn("I046_スクラップ費_0_設定しない_1_設定する", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI046_スクラップ費_0_設定しない_1_設定する)
                Me.columnI047_I_予備1 = New Global.System.Data.DataColumn("I047_I_予備1", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI047_I_予備1)
                Me.columnI048_I_予備2 = New Global.System.Data.DataColumn("I048_I_予備2", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI048_I_予備2)
                Me.columnI049_I_予備3 = New Global.System.Data.DataColumn("I049_I_予備3", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI049_I_予備3)
                Me.columnA050_総括表用単位 = New Global.System.Data.DataColumn("A050_総括表用単位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA050_総括表用単位)
                Me.columnA051_明細メモ = New Global.System.Data.DataColumn("A051_明細メモ", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA051_明細メモ)
                Me.columnA052_低入札用数量 = New Global.System.Data.DataColumn("A052_低入札用数量", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA052_低入札用数量)
                Me.columnA053_低入札用単価 = New Global.System.Data.DataColumn("A053_低入札用単価", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA053_低入札用単価)
                Me.columnC050_総括表用数量 = New Global.System.Data.DataColumn("C050_総括表用数量", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC050_総括表用数量)
                Me.columnC051_単位当り_ユニットプライス_ = New Global.System.Data.DataColumn("C051_単位当り_ユニットプライス_", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC051_単位当り_ユニットプライス_)
                Me.columnC052_共通仮設費率額_ユニットプライス = New Global.System.Data.DataColumn("C052_共通仮設費率額_ユニットプライス", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC052_共通仮設費率額_ユニットプライス)
                Me.columnC053_現場管理費率額_ユニットプライス = New Global.System.Data.DataColumn("C053_現場管理費率額_ユニットプライス", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC053_現場管理費率額_ユニットプライス)
                Me.columnI050_率掛処理_0_設定しない_1_対象にする_2_対象にしない = New Global.System.Data.DataColumn("I050_率掛処理_0_設定しない_1_対象にする_2_対象にしない", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI050_率掛処理_0_設定しない_1_対象にする_2_対象にしない)
                Me.columnI051_率掛処理_明細の設定_対象にする_対象にしない = New Global.System.Data.DataColumn("I051_率掛処理_明細の設定_対象にする_対象にしない", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI051_率掛処理_明細の設定_対象にする_対象にしない)
                Me.columnI052_率掛処理区分 = New Global.System.Data.DataColumn("I052_率掛処理区分", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI052_率掛処理区分)
                Me.columnI053_諸経費_設定する_しない = New Global.System.Data.DataColumn("I053_諸経費_設定する_しない", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI053_諸経費_設定する_しない)
                Me.columnI054_諸経費_明細の設定_対象にする_対象にしない = New Global.System.Data.DataColumn("I054_諸経費_明細の設定_対象にする_対象にしない", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI054_諸経費_明細の設定_対象にする_対象にしない)
                Me.columnI055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方 = New Global.System.Data.DataColumn("I055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方)
                Me.columnC060_日当施工数量 = New Global.System.Data.DataColumn("C060_日当施工数量", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC060_日当施工数量)
                Me.columnC061_施工日数 = New Global.System.Data.DataColumn("C061_施工日数", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC061_施工日数)
                Me.columnC062_施工日数_編集 = New Global.System.Data.DataColumn("C062_施工日数_編集", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC062_施工日数_編集)
                Me.columnC063_施工日数補正率 = New Global.System.Data.DataColumn("C063_施工日数補正率", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC063_施工日数補正率)
                Me.columnC064_補正後施工日数 = New Global.System.Data.DataColumn("C064_補正後施工日数", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC064_補正後施工日数)
                Me.columnC065_誘導員配置人数 = New Global.System.Data.DataColumn("C065_誘導員配置人数", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC065_誘導員配置人数)
                Me.columnS010_率掛処理Percent = New Global.System.Data.DataColumn("S010_率掛処理Percent", GetType(Global.System.Single), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnS010_率掛処理Percent)
                Me.columnS030_率掛処理_材料 = New Global.System.Data.DataColumn("S030_率掛処理_材料", GetType(Global.System.Single), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnS030_率掛処理_材料)
                Me.columnS031_率掛処理_労務費 = New Global.System.Data.DataColumn("S031_率掛処理_労務費", GetType(Global.System.Single), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnS031_率掛処理_労務費)
                Me.columnS032_率掛処理_経費 = New Global.System.Data.DataColumn("S032_率掛処理_経費", GetType(Global.System.Single), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnS032_率掛処理_経費)
                Me.columnS033_率掛処理_損料 = New Global.System.Data.DataColumn("S033_率掛処理_損料", GetType(Global.System.Single), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnS033_率掛処理_損料)
                Me.columnS034_率掛処理_市場単価 = New Global.System.Data.DataColumn("S034_率掛処理_市場単価", GetType(Global.System.Single), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnS034_率掛処理_市場単価)
                Me.columnS035_率掛処理_実行単価 = New Global.System.Data.DataColumn("S035_率掛処理_実行単価", GetType(Global.System.Single), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnS035_率掛処理_実行単価)
                Me.columnS036_共通仮設費率_ユニットプライス = New Global.System.Data.DataColumn("S036_共通仮設費率_ユニットプライス", GetType(Global.System.Single), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnS036_共通仮設費率_ユニットプライス)
                Me.columnS037_現場管理費率_ユニットプライス = New Global.System.Data.DataColumn("S037_現場管理費率_ユニットプライス", GetType(Global.System.Single), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnS037_現場管理費率_ユニットプライス)
                Me.columnS038_S_予備1 = New Global.System.Data.DataColumn("S038_S_予備1", GetType(Global.System.Single), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnS038_S_予備1)
                Me.columnS039_S_予備2 = New Global.System.Data.DataColumn("S039_S_予備2", GetType(Global.System.Single), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnS039_S_予備2)
                Me.columnM900_M_予備2 = New Global.System.Data.DataColumn("M900_M_予備2", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM900_M_予備2)
                Me.columnC011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC053_になる = New Global.System.Data.DataColumn("C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC053_になる", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC053_になる)
                Me.columnC051_単位当り_ユニットプライス = New Global.System.Data.DataColumn("C051_単位当り_ユニットプライス", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC051_単位当り_ユニットプライス)
                Me.columnI014_レベル4印刷_する_しない = New Global.System.Data.DataColumn("I014_レベル4印刷_する_しない", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI014_レベル4印刷_する_しない)
                Me.columnS010_率掛処理_Percent = New Global.System.Data.DataColumn("S010_率掛処理_Percent", GetType(Global.System.Single), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnS010_率掛処理_Percent)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New U040Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(U040Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent U040RowChanged(Me, New U040RowChangeEvent(CType(e.Row, U040Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent U040RowChanging(Me, New U040RowChangeEvent(CType(e.Row, U040Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent U040RowDeleted(Me, New U040RowChangeEvent(CType(e.Row, U040Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent U040RowDeleting(Me, New U040RowChangeEvent(CType(e.Row, U040Row), e.Action))
            End Sub

        End Class

        Partial Public Class U040Row
            Inherits Global.System.Data.DataRow

            Private tableU040 As U040DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableU040 = CType(Me.Table, U040DataTable)
            End Sub

            Public Property B000_制御() As Byte
                Get
                    Try
                        Return CType(Me(Me.tableU040.B000_制御Column), Byte)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'B000_制御' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Byte)
                    Me(Me.tableU040.B000_制御Column) = value
                End Set
            End Property

            Public Property L000_設計書No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU040.L000_設計書NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'L000_設計書No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU040.L000_設計書NoColumn) = value
                End Set
            End Property

            Public Property L001_積算No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU040.L001_積算NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'L001_積算No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU040.L001_積算NoColumn) = value
                End Set
            End Property

            Public Property L002_階層ID() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU040.L002_階層IDColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'L002_階層ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU040.L002_階層IDColumn) = value
                End Set
            End Property

            Public Property L005_実行単価カウントNo() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU040.L005_実行単価カウントNoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'L005_実行単価カウントNo' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU040.L005_実行単価カウントNoColumn) = value
                End Set
            End Property

            Public Property D000_対象年月日() As Date
                Get
                    Try
                        Return CType(Me(Me.tableU040.D000_対象年月日Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'D000_対象年月日' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableU040.D000_対象年月日Column) = value
                End Set
            End Property

            Public Property I000_条件完了_経費明細_積上区分() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I000_条件完了_経費明細_積上区分Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I000_条件完了_経費明細_積上区分' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I000_条件完了_経費明細_積上区分Column) = value
                End Set
            End Property

            Public Property I001_再計算_経費明細_手修正区分() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I001_再計算_経費明細_手修正区分Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I001_再計算_経費明細_手修正区分' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I001_再計算_経費明細_手修正区分Column) = value
                End Set
            End Property

            Public Property I002_単価表更新区分() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I002_単価表更新区分Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I002_単価表更新区分' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I002_単価表更新区分Column) = value
                End Set
            End Property

            Public Property A000_カウントID() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.A000_カウントIDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'A000_カウントID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.A000_カウントIDColumn) = value
                End Set
            End Property

            Public Property A001_明細ID() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.A001_明細IDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'A001_明細ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.A001_明細IDColumn) = value
                End Set
            End Property

            Public Property A003_ユーザー_標準ユーザー() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.A003_ユーザー_標準ユーザーColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'A003_ユーザー_標準ユーザー' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.A003_ユーザー_標準ユーザーColumn) = value
                End Set
            End Property

            Public Property A004_ユーザーID() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.A004_ユーザーIDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'A004_ユーザーID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.A004_ユーザーIDColumn) = value
                End Set
            End Property

            Public Property A006_区分() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.A006_区分Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'A006_区分' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.A006_区分Column) = value
                End Set
            End Property

            Public Property A007_標準ユーザー() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.A007_標準ユーザーColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'A007_標準ユーザー' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.A007_標準ユーザーColumn) = value
                End Set
            End Property

            Public Property A008_Type() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.A008_TypeColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'A008_Type' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.A008_TypeColumn) = value
                End Set
            End Property

            Public Property A010_カナ名() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.A010_カナ名Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'A010_カナ名' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.A010_カナ名Column) = value
                End Set
            End Property

            Public Property A011_名称() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.A011_名称Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'A011_名称' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.A011_名称Column) = value
                End Set
            End Property

            Public Property A012_規格() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.A012_規格Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'A012_規格' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.A012_規格Column) = value
                End Set
            End Property

            Public Property A013_備考() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.A013_備考Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'A013_備考' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.A013_備考Column) = value
                End Set
            End Property

            Public Property A014_単位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.A014_単位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'A014_単位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.A014_単位Column) = value
                End Set
            End Property

            Public Property A015_キーワード_経費明細_最低制限価格_調整変数() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.A015_キーワード_経費明細_最低制限価格_調整変数Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'A015_キーワード_経費明細_最低制限価格_調整変数' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.A015_キーワード_経費明細_最低制限価格_調整変数Column) = value
                End Set
            End Property

            Public Property A016_明細備考() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.A016_明細備考Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'A016_明細備考' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.A016_明細備考Column) = value
                End Set
            End Property

            Public Property A017_数量計算式端数処理() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.A017_数量計算式端数処理Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'A017_数量計算式端数処理' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.A017_数量計算式端数処理Column) = value
                End Set
            End Property

            Public Property A018_施工箇所_メモ() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.A018_施工箇所_メモColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'A018_施工箇所_メモ' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.A018_施工箇所_メモColumn) = value
                End Set
            End Property

            Public Property A019_施工方法等() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.A019_施工方法等Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'A019_施工方法等' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.A019_施工方法等Column) = value
                End Set
            End Property

            Public Property D010_更新日() As Date
                Get
                    Try
                        Return CType(Me(Me.tableU040.D010_更新日Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'D010_更新日' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableU040.D010_更新日Column) = value
                End Set
            End Property

            Public Property D011_D_予備1() As Date
                Get
                    Try
                        Return CType(Me(Me.tableU040.D011_D_予備1Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'D011_D_予備1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableU040.D011_D_予備1Column) = value
                End Set
            End Property

            Public Property D012_D_予備2() As Date
                Get
                    Try
                        Return CType(Me(Me.tableU040.D012_D_予備2Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'D012_D_予備2' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableU040.D012_D_予備2Column) = value
                End Set
            End Property

            Public Property D013_D_予備3() As Date
                Get
                    Try
                        Return CType(Me(Me.tableU040.D013_D_予備3Column), Date)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'D013_D_予備3' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Date)
                    Me(Me.tableU040.D013_D_予備3Column) = value
                End Set
            End Property

            Public Property C010_数量() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableU040.C010_数量Column), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'C010_数量' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableU040.C010_数量Column) = value
                End Set
            End Property

            Public Property C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableU040.C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になるColumn), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableU040.C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になるColumn) = value
                End Set
            End Property

            Public Property C012_金額() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableU040.C012_金額Column), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'C012_金額' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableU040.C012_金額Column) = value
                End Set
            End Property

            Public Property C013_表題数量_経費明細_最低制限価格_調整率() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableU040.C013_表題数量_経費明細_最低制限価格_調整率Column), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'C013_表題数量_経費明細_最低制限価格_調整率' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableU040.C013_表題数量_経費明細_最低制限価格_調整率Column) = value
                End Set
            End Property

            Public Property C014_表題合計_経費明細_最低制限価格_調整金額() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableU040.C014_表題合計_経費明細_最低制限価格_調整金額Column), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'C014_表題合計_経費明細_最低制限価格_調整金額' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableU040.C014_表題合計_経費明細_最低制限価格_調整金額Column) = value
                End Set
            End Property

            Public Property C015_C_予備1() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableU040.C015_C_予備1Column), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'C015_C_予備1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableU040.C015_C_予備1Column) = value
                End Set
            End Property

            Public Property O010_階層数量() As Double
                Get
                    Try
                        Return CType(Me(Me.tableU040.O010_階層数量Column), Double)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'O010_階層数量' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Double)
                    Me(Me.tableU040.O010_階層数量Column) = value
                End Set
            End Property

            Public Property C020_係数() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableU040.C020_係数Column), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'C020_係数' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableU040.C020_係数Column) = value
                End Set
            End Property

            Public Property C030_労務補正_時間外() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableU040.C030_労務補正_時間外Column), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'C030_労務補正_時間外' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableU040.C030_労務補正_時間外Column) = value
                End Set
            End Property

            Public Property C031_労務補正_深夜() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableU040.C031_労務補正_深夜Column), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'C031_労務補正_深夜' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableU040.C031_労務補正_深夜Column) = value
                End Set
            End Property

            Public Property C032_労務補正_休日() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableU040.C032_労務補正_休日Column), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'C032_労務補正_休日' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableU040.C032_労務補正_休日Column) = value
                End Set
            End Property

            Public Property C033_低入札用元数量() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableU040.C033_低入札用元数量Column), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'C033_低入札用元数量' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableU040.C033_低入札用元数量Column) = value
                End Set
            End Property

            Public Property C034_低入札用元単価() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableU040.C034_低入札用元単価Column), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'C034_低入札用元単価' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableU040.C034_低入札用元単価Column) = value
                End Set
            End Property

            Public Property C035_水替え数量() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableU040.C035_水替え数量Column), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'C035_水替え数量' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableU040.C035_水替え数量Column) = value
                End Set
            End Property

            Public Property O030_階層時間外数量() As Double
                Get
                    Try
                        Return CType(Me(Me.tableU040.O030_階層時間外数量Column), Double)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'O030_階層時間外数量' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Double)
                    Me(Me.tableU040.O030_階層時間外数量Column) = value
                End Set
            End Property

            Public Property O031_階層深夜数量() As Double
                Get
                    Try
                        Return CType(Me(Me.tableU040.O031_階層深夜数量Column), Double)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'O031_階層深夜数量' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Double)
                    Me(Me.tableU040.O031_階層深夜数量Column) = value
                End Set
            End Property

            Public Property O035_階層水替え数量() As Double
                Get
                    Try
                        Return CType(Me(Me.tableU040.O035_階層水替え数量Column), Double)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'O035_階層水替え数量' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Double)
                    Me(Me.tableU040.O035_階層水替え数量Column) = value
                End Set
            End Property

            Public Property I010_被系() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I010_被系Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I010_被系' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I010_被系Column) = value
                End Set
            End Property

            Public Property I011_集計() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I011_集計Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I011_集計' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I011_集計Column) = value
                End Set
            End Property

            Public Property I012_出力フラグ_出力する_出力しない() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I012_出力フラグ_出力する_出力しないColumn), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I012_出力フラグ_出力する_出力しない' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I012_出力フラグ_出力する_出力しないColumn) = value
                End Set
            End Property

            Public Property I013_分割() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I013_分割Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I013_分割' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I013_分割Column) = value
                End Set
            End Property

            Public Property I014_レベル3印刷_する_しない() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I014_レベル3印刷_する_しないColumn), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I014_レベル3印刷_する_しない' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I014_レベル3印刷_する_しないColumn) = value
                End Set
            End Property

            Public Property I015_置換え候補_経費明細_最低制限価格_調整項目() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I015_置換え候補_経費明細_最低制限価格_調整項目Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I015_置換え候補_経費明細_最低制限価格_調整項目' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I015_置換え候補_経費明細_最低制限価格_調整項目Column) = value
                End Set
            End Property

            Public Property M010_名称計算式() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.M010_名称計算式Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'M010_名称計算式' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.M010_名称計算式Column) = value
                End Set
            End Property

            Public Property M011_規格計算式() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.M011_規格計算式Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'M011_規格計算式' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.M011_規格計算式Column) = value
                End Set
            End Property

            Public Property M012_数量計算式() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.M012_数量計算式Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'M012_数量計算式' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.M012_数量計算式Column) = value
                End Set
            End Property

            Public Property M013_単位計算式() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.M013_単位計算式Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'M013_単位計算式' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.M013_単位計算式Column) = value
                End Set
            End Property

            Public Property M014_単価計算式_経費明細_金額計算式() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.M014_単価計算式_経費明細_金額計算式Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'M014_単価計算式_経費明細_金額計算式' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.M014_単価計算式_経費明細_金額計算式Column) = value
                End Set
            End Property

            Public Property M015_係数計算式_経費明細_最低制限価格計算式() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.M015_係数計算式_経費明細_最低制限価格計算式Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'M015_係数計算式_経費明細_最低制限価格計算式' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.M015_係数計算式_経費明細_最低制限価格計算式Column) = value
                End Set
            End Property

            Public Property I020_集計区分_材料費_労務費_経費_損料_市場単価() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I020_集計区分_材料費_労務費_経費_損料_市場単価Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I020_集計区分_材料費_労務費_経費_損料_市場単価' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I020_集計区分_材料費_労務費_経費_損料_市場単価Column) = value
                End Set
            End Property

            Public Property I021_特殊製品_標準_特殊製品() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I021_特殊製品_標準_特殊製品Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I021_特殊製品_標準_特殊製品' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I021_特殊製品_標準_特殊製品Column) = value
                End Set
            End Property

            Public Property I022_一覧優先_設定しない_する_一覧で上にくるかどうか() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I022_一覧優先_設定しない_する_一覧で上にくるかどうかColumn), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I022_一覧優先_設定しない_する_一覧で上にくるかどうか' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I022_一覧優先_設定しない_する_一覧で上にくるかどうかColumn) = value
                End Set
            End Property

            Public Property I023_単価区分_基礎価格区分() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I023_単価区分_基礎価格区分Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I023_単価区分_基礎価格区分' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I023_単価区分_基礎価格区分Column) = value
                End Set
            End Property

            Public Property I024_共通仮設費_設定する_しない() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I024_共通仮設費_設定する_しないColumn), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I024_共通仮設費_設定する_しない' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I024_共通仮設費_設定する_しないColumn) = value
                End Set
            End Property

            Public Property I025_現場管理費_設定する_しない() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I025_現場管理費_設定する_しないColumn), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I025_現場管理費_設定する_しない' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I025_現場管理費_設定する_しないColumn) = value
                End Set
            End Property

            Public Property I026_一般管理費_設定する_しない() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I026_一般管理費_設定する_しないColumn), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I026_一般管理費_設定する_しない' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I026_一般管理費_設定する_しないColumn) = value
                End Set
            End Property

            Public Property I027_燃料区分_計算式区分() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I027_燃料区分_計算式区分Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I027_燃料区分_計算式区分' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I027_燃料区分_計算式区分Column) = value
                End Set
            End Property

            Public Property I028_歩掛集計分類() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I028_歩掛集計分類Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I028_歩掛集計分類' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I028_歩掛集計分類Column) = value
                End Set
            End Property

            Public Property A020_ユーザー集計区分_経費明細_変数名() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.A020_ユーザー集計区分_経費明細_変数名Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'A020_ユーザー集計区分_経費明細_変数名' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.A020_ユーザー集計区分_経費明細_変数名Column) = value
                End Set
            End Property

            Public Property C040_労務歩掛_集計区分eq市場単価のときのみ() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableU040.C040_労務歩掛_集計区分eq市場単価のときのみColumn), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'C040_労務歩掛_集計区分eq市場単価のときのみ' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableU040.C040_労務歩掛_集計区分eq市場単価のときのみColumn) = value
                End Set
            End Property

            Public Property O040_階層労務歩掛() As Double
                Get
                    Try
                        Return CType(Me(Me.tableU040.O040_階層労務歩掛Column), Double)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'O040_階層労務歩掛' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Double)
                    Me(Me.tableU040.O040_階層労務歩掛Column) = value
                End Set
            End Property

            Public Property M100_最優先基礎単価() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.M100_最優先基礎単価Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'M100_最優先基礎単価' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.M100_最優先基礎単価Column) = value
                End Set
            End Property

            Public Property M150_最優先損料単価() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.M150_最優先損料単価Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'M150_最優先損料単価' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.M150_最優先損料単価Column) = value
                End Set
            End Property

            Public Property A030_外注() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.A030_外注Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'A030_外注' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.A030_外注Column) = value
                End Set
            End Property

            Public Property I030_諸雑費計上_する_しない() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I030_諸雑費計上_する_しないColumn), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I030_諸雑費計上_する_しない' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I030_諸雑費計上_する_しないColumn) = value
                End Set
            End Property

            Public Property I031_水替対象_しない_する() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I031_水替対象_しない_するColumn), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I031_水替対象_しない_する' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I031_水替対象_しない_するColumn) = value
                End Set
            End Property

            Public Property I032_水替明細_しない_水替え日数計算() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU040.I032_水替明細_しない_水替え日数計算Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I032_水替明細_しない_水替え日数計算' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU040.I032_水替明細_しない_水替え日数計算Column) = value
                End Set
            End Property

            Public Property M030_船舶供用係数() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.M030_船舶供用係数Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'M030_船舶供用係数' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.M030_船舶供用係数Column) = value
                End Set
            End Property

            Public Property M031_施工日数集計フラグ() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.M031_施工日数集計フラグColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'M031_施工日数集計フラグ' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.M031_施工日数集計フラグColumn) = value
                End Set
            End Property

            Public Property M032_M_予備1() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.M032_M_予備1Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'M032_M_予備1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.M032_M_予備1Column) = value
                End Set
            End Property

            Public Property M033_労務費一括割増() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.M033_労務費一括割増Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'M033_労務費一括割増' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.M033_労務費一括割増Column) = value
                End Set
            End Property

            Public Property M034_機械損料一括補正() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.M034_機械損料一括補正Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'M034_機械損料一括補正' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.M034_機械損料一括補正Column) = value
                End Set
            End Property

            Public Property I033_共通仮設費_明細の設定_対象にする_対象にしない() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I033_共通仮設費_明細の設定_対象にする_対象にしないColumn), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I033_共通仮設費_明細の設定_対象にする_対象にしない' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I033_共通仮設費_明細の設定_対象にする_対象にしないColumn) = value
                End Set
            End Property

            Public Property I034_現場管理費_明細の設定_対象にする_対象にしない() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I034_現場管理費_明細の設定_対象にする_対象にしないColumn), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I034_現場管理費_明細の設定_対象にする_対象にしない' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I034_現場管理費_明細の設定_対象にする_対象にしないColumn) = value
                End Set
            End Property

            Public Property I035_一般管理費_明細の設定_対象にする_対象にしない() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I035_一般管理費_明細の設定_対象にする_対象にしないColumn), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I035_一般管理費_明細の設定_対象にする_対象にしない' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I035_一般管理費_明細の設定_対象にする_対象にしないColumn) = value
                End Set
            End Property

            Public Property A040_明細ユーザー集計区分() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.A040_明細ユーザー集計区分Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'A040_明細ユーザー集計区分' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.A040_明細ユーザー集計区分Column) = value
                End Set
            End Property

            Public Property I040_設計区分() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I040_設計区分Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I040_設計区分' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I040_設計区分Column) = value
                End Set
            End Property

            Public Property I041_管理費区分_経費明細_最低制限価格_表示明細() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I041_管理費区分_経費明細_最低制限価格_表示明細Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I041_管理費区分_経費明細_最低制限価格_表示明細' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I041_管理費区分_経費明細_最低制限価格_表示明細Column) = value
                End Set
            End Property

            Public Property I042_主たる工種() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I042_主たる工種Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I042_主たる工種' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I042_主たる工種Column) = value
                End Set
            End Property

            Public Property I043_集計区分() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I043_集計区分Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I043_集計区分' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I043_集計区分Column) = value
                End Set
            End Property

            Public Property I044_設備分類番号() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I044_設備分類番号Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I044_設備分類番号' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I044_設備分類番号Column) = value
                End Set
            End Property

            Public Property I045_処分費_0_設定しない_1_設定する() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I045_処分費_0_設定しない_1_設定するColumn), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I045_処分費_0_設定しない_1_設定する' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I045_処分費_0_設定しない_1_設定するColumn) = value
                End Set
            End Property

            Public Property I046_スクラップ費_0_設定しない_1_設定する() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I046_スクラップ費_0_設定しない_1_設定するColumn), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I046_スクラップ費_0_設定しない_1_設定する' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I046_スクラップ費_0_設定しない_1_設定するColumn) = value
                End Set
            End Property

            Public Property I047_I_予備1() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I047_I_予備1Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I047_I_予備1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I047_I_予備1Column) = value
                End Set
            End Property

            Public Property I048_I_予備2() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I048_I_予備2Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I048_I_予備2' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I048_I_予備2Column) = value
                End Set
            End Property

            Public Property I049_I_予備3() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I049_I_予備3Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I049_I_予備3' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I049_I_予備3Column) = value
                End Set
            End Property

            Public Property A050_総括表用単位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.A050_総括表用単位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'A050_総括表用単位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.A050_総括表用単位Column) = value
                End Set
            End Property

            Public Property A051_明細メモ() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.A051_明細メモColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'A051_明細メモ' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.A051_明細メモColumn) = value
                End Set
            End Property

            Public Property A052_低入札用数量() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.A052_低入札用数量Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'A052_低入札用数量' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.A052_低入札用数量Column) = value
                End Set
            End Property

            Public Property A053_低入札用単価() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.A053_低入札用単価Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'A053_低入札用単価' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.A053_低入札用単価Column) = value
                End Set
            End Property

            Public Property C050_総括表用数量() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableU040.C050_総括表用数量Column), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'C050_総括表用数量' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableU040.C050_総括表用数量Column) = value
                End Set
            End Property

            Public Property C051_単位当り_ユニットプライス_() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableU040.C051_単位当り_ユニットプライス_Column), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'C051_単位当り_ユニットプライス_' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableU040.C051_単位当り_ユニットプライス_Column) = value
                End Set
            End Property

            Public Property C052_共通仮設費率額_ユニットプライス() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableU040.C052_共通仮設費率額_ユニットプライスColumn), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'C052_共通仮設費率額_ユニットプライス' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableU040.C052_共通仮設費率額_ユニットプライスColumn) = value
                End Set
            End Property

            Public Property C053_現場管理費率額_ユニットプライス() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableU040.C053_現場管理費率額_ユニットプライスColumn), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'C053_現場管理費率額_ユニットプライス' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableU040.C053_現場管理費率額_ユニットプライスColumn) = value
                End Set
            End Property

            Public Property I050_率掛処理_0_設定しない_1_対象にする_2_対象にしない() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I050_率掛処理_0_設定しない_1_対象にする_2_対象にしないColumn), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I050_率掛処理_0_設定しない_1_対象にする_2_対象にしない' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I050_率掛処理_0_設定しない_1_対象にする_2_対象にしないColumn) = value
                End Set
            End Property

            Public Property I051_率掛処理_明細の設定_対象にする_対象にしない() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I051_率掛処理_明細の設定_対象にする_対象にしないColumn), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I051_率掛処理_明細の設定_対象にする_対象にしない' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I051_率掛処理_明細の設定_対象にする_対象にしないColumn) = value
                End Set
            End Property

            Public Property I052_率掛処理区分() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I052_率掛処理区分Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I052_率掛処理区分' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I052_率掛処理区分Column) = value
                End Set
            End Property

            Public Property I053_諸経費_設定する_しない() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I053_諸経費_設定する_しないColumn), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I053_諸経費_設定する_しない' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I053_諸経費_設定する_しないColumn) = value
                End Set
            End Property

            Public Property I054_諸経費_明細の設定_対象にする_対象にしない() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I054_諸経費_明細の設定_対象にする_対象にしないColumn), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I054_諸経費_明細の設定_対象にする_対象にしない' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I054_諸経費_明細の設定_対象にする_対象にしないColumn) = value
                End Set
            End Property

            Public Property I055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方Column) = value
                End Set
            End Property

            Public Property C060_日当施工数量() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableU040.C060_日当施工数量Column), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'C060_日当施工数量' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableU040.C060_日当施工数量Column) = value
                End Set
            End Property

            Public Property C061_施工日数() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableU040.C061_施工日数Column), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'C061_施工日数' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableU040.C061_施工日数Column) = value
                End Set
            End Property

            Public Property C062_施工日数_編集() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableU040.C062_施工日数_編集Column), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'C062_施工日数_編集' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableU040.C062_施工日数_編集Column) = value
                End Set
            End Property

            Public Property C063_施工日数補正率() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableU040.C063_施工日数補正率Column), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'C063_施工日数補正率' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableU040.C063_施工日数補正率Column) = value
                End Set
            End Property

            Public Property C064_補正後施工日数() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableU040.C064_補正後施工日数Column), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'C064_補正後施工日数' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableU040.C064_補正後施工日数Column) = value
                End Set
            End Property

            Public Property C065_誘導員配置人数() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableU040.C065_誘導員配置人数Column), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'C065_誘導員配置人数' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableU040.C065_誘導員配置人数Column) = value
                End Set
            End Property

            Public Property S010_率掛処理Percent() As Single
                Get
                    Try
                        Return CType(Me(Me.tableU040.S010_率掛処理PercentColumn), Single)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'S010_率掛処理Percent' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Single)
                    Me(Me.tableU040.S010_率掛処理PercentColumn) = value
                End Set
            End Property

            Public Property S030_率掛処理_材料() As Single
                Get
                    Try
                        Return CType(Me(Me.tableU040.S030_率掛処理_材料Column), Single)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'S030_率掛処理_材料' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Single)
                    Me(Me.tableU040.S030_率掛処理_材料Column) = value
                End Set
            End Property

            Public Property S031_率掛処理_労務費() As Single
                Get
                    Try
                        Return CType(Me(Me.tableU040.S031_率掛処理_労務費Column), Single)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'S031_率掛処理_労務費' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Single)
                    Me(Me.tableU040.S031_率掛処理_労務費Column) = value
                End Set
            End Property

            Public Property S032_率掛処理_経費() As Single
                Get
                    Try
                        Return CType(Me(Me.tableU040.S032_率掛処理_経費Column), Single)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'S032_率掛処理_経費' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Single)
                    Me(Me.tableU040.S032_率掛処理_経費Column) = value
                End Set
            End Property

            Public Property S033_率掛処理_損料() As Single
                Get
                    Try
                        Return CType(Me(Me.tableU040.S033_率掛処理_損料Column), Single)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'S033_率掛処理_損料' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Single)
                    Me(Me.tableU040.S033_率掛処理_損料Column) = value
                End Set
            End Property

            Public Property S034_率掛処理_市場単価() As Single
                Get
                    Try
                        Return CType(Me(Me.tableU040.S034_率掛処理_市場単価Column), Single)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'S034_率掛処理_市場単価' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Single)
                    Me(Me.tableU040.S034_率掛処理_市場単価Column) = value
                End Set
            End Property

            Public Property S035_率掛処理_実行単価() As Single
                Get
                    Try
                        Return CType(Me(Me.tableU040.S035_率掛処理_実行単価Column), Single)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'S035_率掛処理_実行単価' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Single)
                    Me(Me.tableU040.S035_率掛処理_実行単価Column) = value
                End Set
            End Property

            Public Property S036_共通仮設費率_ユニットプライス() As Single
                Get
                    Try
                        Return CType(Me(Me.tableU040.S036_共通仮設費率_ユニットプライスColumn), Single)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'S036_共通仮設費率_ユニットプライス' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Single)
                    Me(Me.tableU040.S036_共通仮設費率_ユニットプライスColumn) = value
                End Set
            End Property

            Public Property S037_現場管理費率_ユニットプライス() As Single
                Get
                    Try
                        Return CType(Me(Me.tableU040.S037_現場管理費率_ユニットプライスColumn), Single)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'S037_現場管理費率_ユニットプライス' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Single)
                    Me(Me.tableU040.S037_現場管理費率_ユニットプライスColumn) = value
                End Set
            End Property

            Public Property S038_S_予備1() As Single
                Get
                    Try
                        Return CType(Me(Me.tableU040.S038_S_予備1Column), Single)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'S038_S_予備1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Single)
                    Me(Me.tableU040.S038_S_予備1Column) = value
                End Set
            End Property

            Public Property S039_S_予備2() As Single
                Get
                    Try
                        Return CType(Me(Me.tableU040.S039_S_予備2Column), Single)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'S039_S_予備2' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Single)
                    Me(Me.tableU040.S039_S_予備2Column) = value
                End Set
            End Property

            Public Property M900_M_予備2() As String
                Get
                    Try
                        Return CType(Me(Me.tableU040.M900_M_予備2Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'M900_M_予備2' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU040.M900_M_予備2Column) = value
                End Set
            End Property

            Public Property C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC053_になる() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableU040.C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC053_になるColumn), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC053_になる' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableU040.C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC053_になるColumn) = value
                End Set
            End Property

            Public Property C051_単位当り_ユニットプライス() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableU040.C051_単位当り_ユニットプライスColumn), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'C051_単位当り_ユニットプライス' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableU040.C051_単位当り_ユニットプライスColumn) = value
                End Set
            End Property

            Public Property I014_レベル4印刷_する_しない() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU040.I014_レベル4印刷_する_しないColumn), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'I014_レベル4印刷_する_しない' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU040.I014_レベル4印刷_する_しないColumn) = value
                End Set
            End Property

            Public Property S010_率掛処理_Percent() As Single
                Get
                    Try
                        Return CType(Me(Me.tableU040.S010_率掛処理_PercentColumn), Single)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U040' にある列 'S010_率掛処理_Percent' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Single)
                    Me(Me.tableU040.S010_率掛処理_PercentColumn) = value
                End Set
            End Property

            Public Function IsB000_制御Null() As Boolean
                Return Me.IsNull(Me.tableU040.B000_制御Column)
            End Function

            Public Sub SetB000_制御Null()
                Me(Me.tableU040.B000_制御Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL000_設計書NoNull() As Boolean
                Return Me.IsNull(Me.tableU040.L000_設計書NoColumn)
            End Function

            Public Sub SetL000_設計書NoNull()
                Me(Me.tableU040.L000_設計書NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL001_積算NoNull() As Boolean
                Return Me.IsNull(Me.tableU040.L001_積算NoColumn)
            End Function

            Public Sub SetL001_積算NoNull()
                Me(Me.tableU040.L001_積算NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL002_階層IDNull() As Boolean
                Return Me.IsNull(Me.tableU040.L002_階層IDColumn)
            End Function

            Public Sub SetL002_階層IDNull()
                Me(Me.tableU040.L002_階層IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL005_実行単価カウントNoNull() As Boolean
                Return Me.IsNull(Me.tableU040.L005_実行単価カウントNoColumn)
            End Function

            Public Sub SetL005_実行単価カウントNoNull()
                Me(Me.tableU040.L005_実行単価カウントNoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD000_対象年月日Null() As Boolean
                Return Me.IsNull(Me.tableU040.D000_対象年月日Column)
            End Function

            Public Sub SetD000_対象年月日Null()
                Me(Me.tableU040.D000_対象年月日Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI000_条件完了_経費明細_積上区分Null() As Boolean
                Return Me.IsNull(Me.tableU040.I000_条件完了_経費明細_積上区分Column)
            End Function

            Public Sub SetI000_条件完了_経費明細_積上区分Null()
                Me(Me.tableU040.I000_条件完了_経費明細_積上区分Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI001_再計算_経費明細_手修正区分Null() As Boolean
                Return Me.IsNull(Me.tableU040.I001_再計算_経費明細_手修正区分Column)
            End Function

            Public Sub SetI001_再計算_経費明細_手修正区分Null()
                Me(Me.tableU040.I001_再計算_経費明細_手修正区分Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI002_単価表更新区分Null() As Boolean
                Return Me.IsNull(Me.tableU040.I002_単価表更新区分Column)
            End Function

            Public Sub SetI002_単価表更新区分Null()
                Me(Me.tableU040.I002_単価表更新区分Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA000_カウントIDNull() As Boolean
                Return Me.IsNull(Me.tableU040.A000_カウントIDColumn)
            End Function

            Public Sub SetA000_カウントIDNull()
                Me(Me.tableU040.A000_カウントIDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA001_明細IDNull() As Boolean
                Return Me.IsNull(Me.tableU040.A001_明細IDColumn)
            End Function

            Public Sub SetA001_明細IDNull()
                Me(Me.tableU040.A001_明細IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA003_ユーザー_標準ユーザーNull() As Boolean
                Return Me.IsNull(Me.tableU040.A003_ユーザー_標準ユーザーColumn)
            End Function

            Public Sub SetA003_ユーザー_標準ユーザーNull()
                Me(Me.tableU040.A003_ユーザー_標準ユーザーColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA004_ユーザーIDNull() As Boolean
                Return Me.IsNull(Me.tableU040.A004_ユーザーIDColumn)
            End Function

            Public Sub SetA004_ユーザーIDNull()
                Me(Me.tableU040.A004_ユーザーIDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA006_区分Null() As Boolean
                Return Me.IsNull(Me.tableU040.A006_区分Column)
            End Function

            Public Sub SetA006_区分Null()
                Me(Me.tableU040.A006_区分Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA007_標準ユーザーNull() As Boolean
                Return Me.IsNull(Me.tableU040.A007_標準ユーザーColumn)
            End Function

            Public Sub SetA007_標準ユーザーNull()
                Me(Me.tableU040.A007_標準ユーザーColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA008_TypeNull() As Boolean
                Return Me.IsNull(Me.tableU040.A008_TypeColumn)
            End Function

            Public Sub SetA008_TypeNull()
                Me(Me.tableU040.A008_TypeColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA010_カナ名Null() As Boolean
                Return Me.IsNull(Me.tableU040.A010_カナ名Column)
            End Function

            Public Sub SetA010_カナ名Null()
                Me(Me.tableU040.A010_カナ名Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA011_名称Null() As Boolean
                Return Me.IsNull(Me.tableU040.A011_名称Column)
            End Function

            Public Sub SetA011_名称Null()
                Me(Me.tableU040.A011_名称Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA012_規格Null() As Boolean
                Return Me.IsNull(Me.tableU040.A012_規格Column)
            End Function

            Public Sub SetA012_規格Null()
                Me(Me.tableU040.A012_規格Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA013_備考Null() As Boolean
                Return Me.IsNull(Me.tableU040.A013_備考Column)
            End Function

            Public Sub SetA013_備考Null()
                Me(Me.tableU040.A013_備考Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA014_単位Null() As Boolean
                Return Me.IsNull(Me.tableU040.A014_単位Column)
            End Function

            Public Sub SetA014_単位Null()
                Me(Me.tableU040.A014_単位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA015_キーワード_経費明細_最低制限価格_調整変数Null() As Boolean
                Return Me.IsNull(Me.tableU040.A015_キーワード_経費明細_最低制限価格_調整変数Column)
            End Function

            Public Sub SetA015_キーワード_経費明細_最低制限価格_調整変数Null()
                Me(Me.tableU040.A015_キーワード_経費明細_最低制限価格_調整変数Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA016_明細備考Null() As Boolean
                Return Me.IsNull(Me.tableU040.A016_明細備考Column)
            End Function

            Public Sub SetA016_明細備考Null()
                Me(Me.tableU040.A016_明細備考Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA017_数量計算式端数処理Null() As Boolean
                Return Me.IsNull(Me.tableU040.A017_数量計算式端数処理Column)
            End Function

            Public Sub SetA017_数量計算式端数処理Null()
                Me(Me.tableU040.A017_数量計算式端数処理Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA018_施工箇所_メモNull() As Boolean
                Return Me.IsNull(Me.tableU040.A018_施工箇所_メモColumn)
            End Function

            Public Sub SetA018_施工箇所_メモNull()
                Me(Me.tableU040.A018_施工箇所_メモColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA019_施工方法等Null() As Boolean
                Return Me.IsNull(Me.tableU040.A019_施工方法等Column)
            End Function

            Public Sub SetA019_施工方法等Null()
                Me(Me.tableU040.A019_施工方法等Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD010_更新日Null() As Boolean
                Return Me.IsNull(Me.tableU040.D010_更新日Column)
            End Function

            Public Sub SetD010_更新日Null()
                Me(Me.tableU040.D010_更新日Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD011_D_予備1Null() As Boolean
                Return Me.IsNull(Me.tableU040.D011_D_予備1Column)
            End Function

            Public Sub SetD011_D_予備1Null()
                Me(Me.tableU040.D011_D_予備1Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD012_D_予備2Null() As Boolean
                Return Me.IsNull(Me.tableU040.D012_D_予備2Column)
            End Function

            Public Sub SetD012_D_予備2Null()
                Me(Me.tableU040.D012_D_予備2Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsD013_D_予備3Null() As Boolean
                Return Me.IsNull(Me.tableU040.D013_D_予備3Column)
            End Function

            Public Sub SetD013_D_予備3Null()
                Me(Me.tableU040.D013_D_予備3Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC010_数量Null() As Boolean
                Return Me.IsNull(Me.tableU040.C010_数量Column)
            End Function

            Public Sub SetC010_数量Null()
                Me(Me.tableU040.C010_数量Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になるNull() As Boolean
                Return Me.IsNull(Me.tableU040.C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になるColumn)
            End Function

            Public Sub SetC011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になるNull()
                Me(Me.tableU040.C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になるColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC012_金額Null() As Boolean
                Return Me.IsNull(Me.tableU040.C012_金額Column)
            End Function

            Public Sub SetC012_金額Null()
                Me(Me.tableU040.C012_金額Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC013_表題数量_経費明細_最低制限価格_調整率Null() As Boolean
                Return Me.IsNull(Me.tableU040.C013_表題数量_経費明細_最低制限価格_調整率Column)
            End Function

            Public Sub SetC013_表題数量_経費明細_最低制限価格_調整率Null()
                Me(Me.tableU040.C013_表題数量_経費明細_最低制限価格_調整率Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC014_表題合計_経費明細_最低制限価格_調整金額Null() As Boolean
                Return Me.IsNull(Me.tableU040.C014_表題合計_経費明細_最低制限価格_調整金額Column)
            End Function

            Public Sub SetC014_表題合計_経費明細_最低制限価格_調整金額Null()
                Me(Me.tableU040.C014_表題合計_経費明細_最低制限価格_調整金額Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC015_C_予備1Null() As Boolean
                Return Me.IsNull(Me.tableU040.C015_C_予備1Column)
            End Function

            Public Sub SetC015_C_予備1Null()
                Me(Me.tableU040.C015_C_予備1Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsO010_階層数量Null() As Boolean
                Return Me.IsNull(Me.tableU040.O010_階層数量Column)
            End Function

            Public Sub SetO010_階層数量Null()
                Me(Me.tableU040.O010_階層数量Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC020_係数Null() As Boolean
                Return Me.IsNull(Me.tableU040.C020_係数Column)
            End Function

            Public Sub SetC020_係数Null()
                Me(Me.tableU040.C020_係数Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC030_労務補正_時間外Null() As Boolean
                Return Me.IsNull(Me.tableU040.C030_労務補正_時間外Column)
            End Function

            Public Sub SetC030_労務補正_時間外Null()
                Me(Me.tableU040.C030_労務補正_時間外Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC031_労務補正_深夜Null() As Boolean
                Return Me.IsNull(Me.tableU040.C031_労務補正_深夜Column)
            End Function

            Public Sub SetC031_労務補正_深夜Null()
                Me(Me.tableU040.C031_労務補正_深夜Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC032_労務補正_休日Null() As Boolean
                Return Me.IsNull(Me.tableU040.C032_労務補正_休日Column)
            End Function

            Public Sub SetC032_労務補正_休日Null()
                Me(Me.tableU040.C032_労務補正_休日Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC033_低入札用元数量Null() As Boolean
                Return Me.IsNull(Me.tableU040.C033_低入札用元数量Column)
            End Function

            Public Sub SetC033_低入札用元数量Null()
                Me(Me.tableU040.C033_低入札用元数量Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC034_低入札用元単価Null() As Boolean
                Return Me.IsNull(Me.tableU040.C034_低入札用元単価Column)
            End Function

            Public Sub SetC034_低入札用元単価Null()
                Me(Me.tableU040.C034_低入札用元単価Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC035_水替え数量Null() As Boolean
                Return Me.IsNull(Me.tableU040.C035_水替え数量Column)
            End Function

            Public Sub SetC035_水替え数量Null()
                Me(Me.tableU040.C035_水替え数量Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsO030_階層時間外数量Null() As Boolean
                Return Me.IsNull(Me.tableU040.O030_階層時間外数量Column)
            End Function

            Public Sub SetO030_階層時間外数量Null()
                Me(Me.tableU040.O030_階層時間外数量Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsO031_階層深夜数量Null() As Boolean
                Return Me.IsNull(Me.tableU040.O031_階層深夜数量Column)
            End Function

            Public Sub SetO031_階層深夜数量Null()
                Me(Me.tableU040.O031_階層深夜数量Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsO035_階層水替え数量Null() As Boolean
                Return Me.IsNull(Me.tableU040.O035_階層水替え数量Column)
            End Function

            Public Sub SetO035_階層水替え数量Null()
                Me(Me.tableU040.O035_階層水替え数量Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI010_被系Null() As Boolean
                Return Me.IsNull(Me.tableU040.I010_被系Column)
            End Function

            Public Sub SetI010_被系Null()
                Me(Me.tableU040.I010_被系Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI011_集計Null() As Boolean
                Return Me.IsNull(Me.tableU040.I011_集計Column)
            End Function

            Public Sub SetI011_集計Null()
                Me(Me.tableU040.I011_集計Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI012_出力フラグ_出力する_出力しないNull() As Boolean
                Return Me.IsNull(Me.tableU040.I012_出力フラグ_出力する_出力しないColumn)
            End Function

            Public Sub SetI012_出力フラグ_出力する_出力しないNull()
                Me(Me.tableU040.I012_出力フラグ_出力する_出力しないColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI013_分割Null() As Boolean
                Return Me.IsNull(Me.tableU040.I013_分割Column)
            End Function

            Public Sub SetI013_分割Null()
                Me(Me.tableU040.I013_分割Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI014_レベル3印刷_する_しないNull() As Boolean
                Return Me.IsNull(Me.tableU040.I014_レベル3印刷_する_しないColumn)
            End Function

            Public Sub SetI014_レベル3印刷_する_しないNull()
                Me(Me.tableU040.I014_レベル3印刷_する_しないColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI015_置換え候補_経費明細_最低制限価格_調整項目Null() As Boolean
                Return Me.IsNull(Me.tableU040.I015_置換え候補_経費明細_最低制限価格_調整項目Column)
            End Function

            Public Sub SetI015_置換え候補_経費明細_最低制限価格_調整項目Null()
                Me(Me.tableU040.I015_置換え候補_経費明細_最低制限価格_調整項目Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM010_名称計算式Null() As Boolean
                Return Me.IsNull(Me.tableU040.M010_名称計算式Column)
            End Function

            Public Sub SetM010_名称計算式Null()
                Me(Me.tableU040.M010_名称計算式Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM011_規格計算式Null() As Boolean
                Return Me.IsNull(Me.tableU040.M011_規格計算式Column)
            End Function

            Public Sub SetM011_規格計算式Null()
                Me(Me.tableU040.M011_規格計算式Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM012_数量計算式Null() As Boolean
                Return Me.IsNull(Me.tableU040.M012_数量計算式Column)
            End Function

            Public Sub SetM012_数量計算式Null()
                Me(Me.tableU040.M012_数量計算式Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM013_単位計算式Null() As Boolean
                Return Me.IsNull(Me.tableU040.M013_単位計算式Column)
            End Function

            Public Sub SetM013_単位計算式Null()
                Me(Me.tableU040.M013_単位計算式Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM014_単価計算式_経費明細_金額計算式Null() As Boolean
                Return Me.IsNull(Me.tableU040.M014_単価計算式_経費明細_金額計算式Column)
            End Function

            Public Sub SetM014_単価計算式_経費明細_金額計算式Null()
                Me(Me.tableU040.M014_単価計算式_経費明細_金額計算式Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM015_係数計算式_経費明細_最低制限価格計算式Null() As Boolean
                Return Me.IsNull(Me.tableU040.M015_係数計算式_経費明細_最低制限価格計算式Column)
            End Function

            Public Sub SetM015_係数計算式_経費明細_最低制限価格計算式Null()
                Me(Me.tableU040.M015_係数計算式_経費明細_最低制限価格計算式Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI020_集計区分_材料費_労務費_経費_損料_市場単価Null() As Boolean
                Return Me.IsNull(Me.tableU040.I020_集計区分_材料費_労務費_経費_損料_市場単価Column)
            End Function

            Public Sub SetI020_集計区分_材料費_労務費_経費_損料_市場単価Null()
                Me(Me.tableU040.I020_集計区分_材料費_労務費_経費_損料_市場単価Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI021_特殊製品_標準_特殊製品Null() As Boolean
                Return Me.IsNull(Me.tableU040.I021_特殊製品_標準_特殊製品Column)
            End Function

            Public Sub SetI021_特殊製品_標準_特殊製品Null()
                Me(Me.tableU040.I021_特殊製品_標準_特殊製品Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI022_一覧優先_設定しない_する_一覧で上にくるかどうかNull() As Boolean
                Return Me.IsNull(Me.tableU040.I022_一覧優先_設定しない_する_一覧で上にくるかどうかColumn)
            End Function

            Public Sub SetI022_一覧優先_設定しない_する_一覧で上にくるかどうかNull()
                Me(Me.tableU040.I022_一覧優先_設定しない_する_一覧で上にくるかどうかColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI023_単価区分_基礎価格区分Null() As Boolean
                Return Me.IsNull(Me.tableU040.I023_単価区分_基礎価格区分Column)
            End Function

            Public Sub SetI023_単価区分_基礎価格区分Null()
                Me(Me.tableU040.I023_単価区分_基礎価格区分Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI024_共通仮設費_設定する_しないNull() As Boolean
                Return Me.IsNull(Me.tableU040.I024_共通仮設費_設定する_しないColumn)
            End Function

            Public Sub SetI024_共通仮設費_設定する_しないNull()
                Me(Me.tableU040.I024_共通仮設費_設定する_しないColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI025_現場管理費_設定する_しないNull() As Boolean
                Return Me.IsNull(Me.tableU040.I025_現場管理費_設定する_しないColumn)
            End Function

            Public Sub SetI025_現場管理費_設定する_しないNull()
                Me(Me.tableU040.I025_現場管理費_設定する_しないColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI026_一般管理費_設定する_しないNull() As Boolean
                Return Me.IsNull(Me.tableU040.I026_一般管理費_設定する_しないColumn)
            End Function

            Public Sub SetI026_一般管理費_設定する_しないNull()
                Me(Me.tableU040.I026_一般管理費_設定する_しないColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI027_燃料区分_計算式区分Null() As Boolean
                Return Me.IsNull(Me.tableU040.I027_燃料区分_計算式区分Column)
            End Function

            Public Sub SetI027_燃料区分_計算式区分Null()
                Me(Me.tableU040.I027_燃料区分_計算式区分Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI028_歩掛集計分類Null() As Boolean
                Return Me.IsNull(Me.tableU040.I028_歩掛集計分類Column)
            End Function

            Public Sub SetI028_歩掛集計分類Null()
                Me(Me.tableU040.I028_歩掛集計分類Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA020_ユーザー集計区分_経費明細_変数名Null() As Boolean
                Return Me.IsNull(Me.tableU040.A020_ユーザー集計区分_経費明細_変数名Column)
            End Function

            Public Sub SetA020_ユーザー集計区分_経費明細_変数名Null()
                Me(Me.tableU040.A020_ユーザー集計区分_経費明細_変数名Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC040_労務歩掛_集計区分eq市場単価のときのみNull() As Boolean
                Return Me.IsNull(Me.tableU040.C040_労務歩掛_集計区分eq市場単価のときのみColumn)
            End Function

            Public Sub SetC040_労務歩掛_集計区分eq市場単価のときのみNull()
                Me(Me.tableU040.C040_労務歩掛_集計区分eq市場単価のときのみColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsO040_階層労務歩掛Null() As Boolean
                Return Me.IsNull(Me.tableU040.O040_階層労務歩掛Column)
            End Function

            Public Sub SetO040_階層労務歩掛Null()
                Me(Me.tableU040.O040_階層労務歩掛Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM100_最優先基礎単価Null() As Boolean
                Return Me.IsNull(Me.tableU040.M100_最優先基礎単価Column)
            End Function

            Public Sub SetM100_最優先基礎単価Null()
                Me(Me.tableU040.M100_最優先基礎単価Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM150_最優先損料単価Null() As Boolean
                Return Me.IsNull(Me.tableU040.M150_最優先損料単価Column)
            End Function

            Public Sub SetM150_最優先損料単価Null()
                Me(Me.tableU040.M150_最優先損料単価Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA030_外注Null() As Boolean
                Return Me.IsNull(Me.tableU040.A030_外注Column)
            End Function

            Public Sub SetA030_外注Null()
                Me(Me.tableU040.A030_外注Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI030_諸雑費計上_する_しないNull() As Boolean
                Return Me.IsNull(Me.tableU040.I030_諸雑費計上_する_しないColumn)
            End Function

            Public Sub SetI030_諸雑費計上_する_しないNull()
                Me(Me.tableU040.I030_諸雑費計上_する_しないColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI031_水替対象_しない_するNull() As Boolean
                Return Me.IsNull(Me.tableU040.I031_水替対象_しない_するColumn)
            End Function

            Public Sub SetI031_水替対象_しない_するNull()
                Me(Me.tableU040.I031_水替対象_しない_するColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI032_水替明細_しない_水替え日数計算Null() As Boolean
                Return Me.IsNull(Me.tableU040.I032_水替明細_しない_水替え日数計算Column)
            End Function

            Public Sub SetI032_水替明細_しない_水替え日数計算Null()
                Me(Me.tableU040.I032_水替明細_しない_水替え日数計算Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM030_船舶供用係数Null() As Boolean
                Return Me.IsNull(Me.tableU040.M030_船舶供用係数Column)
            End Function

            Public Sub SetM030_船舶供用係数Null()
                Me(Me.tableU040.M030_船舶供用係数Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM031_施工日数集計フラグNull() As Boolean
                Return Me.IsNull(Me.tableU040.M031_施工日数集計フラグColumn)
            End Function

            Public Sub SetM031_施工日数集計フラグNull()
                Me(Me.tableU040.M031_施工日数集計フラグColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM032_M_予備1Null() As Boolean
                Return Me.IsNull(Me.tableU040.M032_M_予備1Column)
            End Function

            Public Sub SetM032_M_予備1Null()
                Me(Me.tableU040.M032_M_予備1Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM033_労務費一括割増Null() As Boolean
                Return Me.IsNull(Me.tableU040.M033_労務費一括割増Column)
            End Function

            Public Sub SetM033_労務費一括割増Null()
                Me(Me.tableU040.M033_労務費一括割増Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM034_機械損料一括補正Null() As Boolean
                Return Me.IsNull(Me.tableU040.M034_機械損料一括補正Column)
            End Function

            Public Sub SetM034_機械損料一括補正Null()
                Me(Me.tableU040.M034_機械損料一括補正Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI033_共通仮設費_明細の設定_対象にする_対象にしないNull() As Boolean
                Return Me.IsNull(Me.tableU040.I033_共通仮設費_明細の設定_対象にする_対象にしないColumn)
            End Function

            Public Sub SetI033_共通仮設費_明細の設定_対象にする_対象にしないNull()
                Me(Me.tableU040.I033_共通仮設費_明細の設定_対象にする_対象にしないColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI034_現場管理費_明細の設定_対象にする_対象にしないNull() As Boolean
                Return Me.IsNull(Me.tableU040.I034_現場管理費_明細の設定_対象にする_対象にしないColumn)
            End Function

            Public Sub SetI034_現場管理費_明細の設定_対象にする_対象にしないNull()
                Me(Me.tableU040.I034_現場管理費_明細の設定_対象にする_対象にしないColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI035_一般管理費_明細の設定_対象にする_対象にしないNull() As Boolean
                Return Me.IsNull(Me.tableU040.I035_一般管理費_明細の設定_対象にする_対象にしないColumn)
            End Function

            Public Sub SetI035_一般管理費_明細の設定_対象にする_対象にしないNull()
                Me(Me.tableU040.I035_一般管理費_明細の設定_対象にする_対象にしないColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA040_明細ユーザー集計区分Null() As Boolean
                Return Me.IsNull(Me.tableU040.A040_明細ユーザー集計区分Column)
            End Function

            Public Sub SetA040_明細ユーザー集計区分Null()
                Me(Me.tableU040.A040_明細ユーザー集計区分Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI040_設計区分Null() As Boolean
                Return Me.IsNull(Me.tableU040.I040_設計区分Column)
            End Function

            Public Sub SetI040_設計区分Null()
                Me(Me.tableU040.I040_設計区分Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI041_管理費区分_経費明細_最低制限価格_表示明細Null() As Boolean
                Return Me.IsNull(Me.tableU040.I041_管理費区分_経費明細_最低制限価格_表示明細Column)
            End Function

            Public Sub SetI041_管理費区分_経費明細_最低制限価格_表示明細Null()
                Me(Me.tableU040.I041_管理費区分_経費明細_最低制限価格_表示明細Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI042_主たる工種Null() As Boolean
                Return Me.IsNull(Me.tableU040.I042_主たる工種Column)
            End Function

            Public Sub SetI042_主たる工種Null()
                Me(Me.tableU040.I042_主たる工種Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI043_集計区分Null() As Boolean
                Return Me.IsNull(Me.tableU040.I043_集計区分Column)
            End Function

            Public Sub SetI043_集計区分Null()
                Me(Me.tableU040.I043_集計区分Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI044_設備分類番号Null() As Boolean
                Return Me.IsNull(Me.tableU040.I044_設備分類番号Column)
            End Function

            Public Sub SetI044_設備分類番号Null()
                Me(Me.tableU040.I044_設備分類番号Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI045_処分費_0_設定しない_1_設定するNull() As Boolean
                Return Me.IsNull(Me.tableU040.I045_処分費_0_設定しない_1_設定するColumn)
            End Function

            Public Sub SetI045_処分費_0_設定しない_1_設定するNull()
                Me(Me.tableU040.I045_処分費_0_設定しない_1_設定するColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI046_スクラップ費_0_設定しない_1_設定するNull() As Boolean
                Return Me.IsNull(Me.tableU040.I046_スクラップ費_0_設定しない_1_設定するColumn)
            End Function

            Public Sub SetI046_スクラップ費_0_設定しない_1_設定するNull()
                Me(Me.tableU040.I046_スクラップ費_0_設定しない_1_設定するColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI047_I_予備1Null() As Boolean
                Return Me.IsNull(Me.tableU040.I047_I_予備1Column)
            End Function

            Public Sub SetI047_I_予備1Null()
                Me(Me.tableU040.I047_I_予備1Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI048_I_予備2Null() As Boolean
                Return Me.IsNull(Me.tableU040.I048_I_予備2Column)
            End Function

            Public Sub SetI048_I_予備2Null()
                Me(Me.tableU040.I048_I_予備2Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI049_I_予備3Null() As Boolean
                Return Me.IsNull(Me.tableU040.I049_I_予備3Column)
            End Function

            Public Sub SetI049_I_予備3Null()
                Me(Me.tableU040.I049_I_予備3Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA050_総括表用単位Null() As Boolean
                Return Me.IsNull(Me.tableU040.A050_総括表用単位Column)
            End Function

            Public Sub SetA050_総括表用単位Null()
                Me(Me.tableU040.A050_総括表用単位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA051_明細メモNull() As Boolean
                Return Me.IsNull(Me.tableU040.A051_明細メモColumn)
            End Function

            Public Sub SetA051_明細メモNull()
                Me(Me.tableU040.A051_明細メモColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA052_低入札用数量Null() As Boolean
                Return Me.IsNull(Me.tableU040.A052_低入札用数量Column)
            End Function

            Public Sub SetA052_低入札用数量Null()
                Me(Me.tableU040.A052_低入札用数量Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA053_低入札用単価Null() As Boolean
                Return Me.IsNull(Me.tableU040.A053_低入札用単価Column)
            End Function

            Public Sub SetA053_低入札用単価Null()
                Me(Me.tableU040.A053_低入札用単価Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC050_総括表用数量Null() As Boolean
                Return Me.IsNull(Me.tableU040.C050_総括表用数量Column)
            End Function

            Public Sub SetC050_総括表用数量Null()
                Me(Me.tableU040.C050_総括表用数量Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC051_単位当り_ユニットプライス_Null() As Boolean
                Return Me.IsNull(Me.tableU040.C051_単位当り_ユニットプライス_Column)
            End Function

            Public Sub SetC051_単位当り_ユニットプライス_Null()
                Me(Me.tableU040.C051_単位当り_ユニットプライス_Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC052_共通仮設費率額_ユニットプライスNull() As Boolean
                Return Me.IsNull(Me.tableU040.C052_共通仮設費率額_ユニットプライスColumn)
            End Function

            Public Sub SetC052_共通仮設費率額_ユニットプライスNull()
                Me(Me.tableU040.C052_共通仮設費率額_ユニットプライスColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC053_現場管理費率額_ユニットプライスNull() As Boolean
                Return Me.IsNull(Me.tableU040.C053_現場管理費率額_ユニットプライスColumn)
            End Function

            Public Sub SetC053_現場管理費率額_ユニットプライスNull()
                Me(Me.tableU040.C053_現場管理費率額_ユニットプライスColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI050_率掛処理_0_設定しない_1_対象にする_2_対象にしないNull() As Boolean
                Return Me.IsNull(Me.tableU040.I050_率掛処理_0_設定しない_1_対象にする_2_対象にしないColumn)
            End Function

            Public Sub SetI050_率掛処理_0_設定しない_1_対象にする_2_対象にしないNull()
                Me(Me.tableU040.I050_率掛処理_0_設定しない_1_対象にする_2_対象にしないColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI051_率掛処理_明細の設定_対象にする_対象にしないNull() As Boolean
                Return Me.IsNull(Me.tableU040.I051_率掛処理_明細の設定_対象にする_対象にしないColumn)
            End Function

            Public Sub SetI051_率掛処理_明細の設定_対象にする_対象にしないNull()
                Me(Me.tableU040.I051_率掛処理_明細の設定_対象にする_対象にしないColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI052_率掛処理区分Null() As Boolean
                Return Me.IsNull(Me.tableU040.I052_率掛処理区分Column)
            End Function

            Public Sub SetI052_率掛処理区分Null()
                Me(Me.tableU040.I052_率掛処理区分Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI053_諸経費_設定する_しないNull() As Boolean
                Return Me.IsNull(Me.tableU040.I053_諸経費_設定する_しないColumn)
            End Function

            Public Sub SetI053_諸経費_設定する_しないNull()
                Me(Me.tableU040.I053_諸経費_設定する_しないColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI054_諸経費_明細の設定_対象にする_対象にしないNull() As Boolean
                Return Me.IsNull(Me.tableU040.I054_諸経費_明細の設定_対象にする_対象にしないColumn)
            End Function

            Public Sub SetI054_諸経費_明細の設定_対象にする_対象にしないNull()
                Me(Me.tableU040.I054_諸経費_明細の設定_対象にする_対象にしないColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方Null() As Boolean
                Return Me.IsNull(Me.tableU040.I055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方Column)
            End Function

            Public Sub SetI055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方Null()
                Me(Me.tableU040.I055_共通仮設費_現場管理費の計上_ユニットプライス_1_共通仮設費_2_現場管理費_3_共通仮設費と現場管理費両方Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC060_日当施工数量Null() As Boolean
                Return Me.IsNull(Me.tableU040.C060_日当施工数量Column)
            End Function

            Public Sub SetC060_日当施工数量Null()
                Me(Me.tableU040.C060_日当施工数量Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC061_施工日数Null() As Boolean
                Return Me.IsNull(Me.tableU040.C061_施工日数Column)
            End Function

            Public Sub SetC061_施工日数Null()
                Me(Me.tableU040.C061_施工日数Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC062_施工日数_編集Null() As Boolean
                Return Me.IsNull(Me.tableU040.C062_施工日数_編集Column)
            End Function

            Public Sub SetC062_施工日数_編集Null()
                Me(Me.tableU040.C062_施工日数_編集Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC063_施工日数補正率Null() As Boolean
                Return Me.IsNull(Me.tableU040.C063_施工日数補正率Column)
            End Function

            Public Sub SetC063_施工日数補正率Null()
                Me(Me.tableU040.C063_施工日数補正率Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC064_補正後施工日数Null() As Boolean
                Return Me.IsNull(Me.tableU040.C064_補正後施工日数Column)
            End Function

            Public Sub SetC064_補正後施工日数Null()
                Me(Me.tableU040.C064_補正後施工日数Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC065_誘導員配置人数Null() As Boolean
                Return Me.IsNull(Me.tableU040.C065_誘導員配置人数Column)
            End Function

            Public Sub SetC065_誘導員配置人数Null()
                Me(Me.tableU040.C065_誘導員配置人数Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsS010_率掛処理PercentNull() As Boolean
                Return Me.IsNull(Me.tableU040.S010_率掛処理PercentColumn)
            End Function

            Public Sub SetS010_率掛処理PercentNull()
                Me(Me.tableU040.S010_率掛処理PercentColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsS030_率掛処理_材料Null() As Boolean
                Return Me.IsNull(Me.tableU040.S030_率掛処理_材料Column)
            End Function

            Public Sub SetS030_率掛処理_材料Null()
                Me(Me.tableU040.S030_率掛処理_材料Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsS031_率掛処理_労務費Null() As Boolean
                Return Me.IsNull(Me.tableU040.S031_率掛処理_労務費Column)
            End Function

            Public Sub SetS031_率掛処理_労務費Null()
                Me(Me.tableU040.S031_率掛処理_労務費Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsS032_率掛処理_経費Null() As Boolean
                Return Me.IsNull(Me.tableU040.S032_率掛処理_経費Column)
            End Function

            Public Sub SetS032_率掛処理_経費Null()
                Me(Me.tableU040.S032_率掛処理_経費Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsS033_率掛処理_損料Null() As Boolean
                Return Me.IsNull(Me.tableU040.S033_率掛処理_損料Column)
            End Function

            Public Sub SetS033_率掛処理_損料Null()
                Me(Me.tableU040.S033_率掛処理_損料Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsS034_率掛処理_市場単価Null() As Boolean
                Return Me.IsNull(Me.tableU040.S034_率掛処理_市場単価Column)
            End Function

            Public Sub SetS034_率掛処理_市場単価Null()
                Me(Me.tableU040.S034_率掛処理_市場単価Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsS035_率掛処理_実行単価Null() As Boolean
                Return Me.IsNull(Me.tableU040.S035_率掛処理_実行単価Column)
            End Function

            Public Sub SetS035_率掛処理_実行単価Null()
                Me(Me.tableU040.S035_率掛処理_実行単価Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsS036_共通仮設費率_ユニットプライスNull() As Boolean
                Return Me.IsNull(Me.tableU040.S036_共通仮設費率_ユニットプライスColumn)
            End Function

            Public Sub SetS036_共通仮設費率_ユニットプライスNull()
                Me(Me.tableU040.S036_共通仮設費率_ユニットプライスColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsS037_現場管理費率_ユニットプライスNull() As Boolean
                Return Me.IsNull(Me.tableU040.S037_現場管理費率_ユニットプライスColumn)
            End Function

            Public Sub SetS037_現場管理費率_ユニットプライスNull()
                Me(Me.tableU040.S037_現場管理費率_ユニットプライスColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsS038_S_予備1Null() As Boolean
                Return Me.IsNull(Me.tableU040.S038_S_予備1Column)
            End Function

            Public Sub SetS038_S_予備1Null()
                Me(Me.tableU040.S038_S_予備1Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsS039_S_予備2Null() As Boolean
                Return Me.IsNull(Me.tableU040.S039_S_予備2Column)
            End Function

            Public Sub SetS039_S_予備2Null()
                Me(Me.tableU040.S039_S_予備2Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM900_M_予備2Null() As Boolean
                Return Me.IsNull(Me.tableU040.M900_M_予備2Column)
            End Function

            Public Sub SetM900_M_予備2Null()
                Me(Me.tableU040.M900_M_予備2Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC053_になるNull() As Boolean
                Return Me.IsNull(Me.tableU040.C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC053_になるColumn)
            End Function

            Public Sub SetC011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC053_になるNull()
                Me(Me.tableU040.C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC053_になるColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC051_単位当り_ユニットプライスNull() As Boolean
                Return Me.IsNull(Me.tableU040.C051_単位当り_ユニットプライスColumn)
            End Function

            Public Sub SetC051_単位当り_ユニットプライスNull()
                Me(Me.tableU040.C051_単位当り_ユニットプライスColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI014_レベル4印刷_する_しないNull() As Boolean
                Return Me.IsNull(Me.tableU040.I014_レベル4印刷_する_しないColumn)
            End Function

            Public Sub SetI014_レベル4印刷_する_しないNull()
                Me(Me.tableU040.I014_レベル4印刷_する_しないColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsS010_率掛処理_PercentNull() As Boolean
                Return Me.IsNull(Me.tableU040.S010_率掛処理_PercentColumn)
            End Function

            Public Sub SetS010_率掛処理_PercentNull()
                Me(Me.tableU040.S010_率掛処理_PercentColumn) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class U040RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As U040Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As U040Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As U040Row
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

        Public Delegate Sub U041RowChangeEventHandler(ByVal sender As Object, ByVal e As U041RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class U041DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of U041Row)

            Private columnL000_設計書No As Global.System.Data.DataColumn
            Private columnL001_積算No As Global.System.Data.DataColumn
            Private columnM900_M_予備1 As Global.System.Data.DataColumn
            Private columnI000_区分_1_明細_5_共通基礎単価_6_共通損料単価 As Global.System.Data.DataColumn
            Private columnM010_データ4 As Global.System.Data.DataColumn
            Private columnL002_階層ID As Global.System.Data.DataColumn
            Private columnL004_区分行 As Global.System.Data.DataColumn
            Private columnI000_区分_Minus1_明細_5_共通基礎単価_6_共通損料単価 As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "U041"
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

            Public ReadOnly Property L001_積算NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL001_積算No
                End Get
            End Property

            Public ReadOnly Property M900_M_予備1Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM900_M_予備1
                End Get
            End Property

            Public ReadOnly Property I000_区分_1_明細_5_共通基礎単価_6_共通損料単価Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI000_区分_1_明細_5_共通基礎単価_6_共通損料単価
                End Get
            End Property

            Public ReadOnly Property M010_データ4Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM010_データ4
                End Get
            End Property

            Public ReadOnly Property L002_階層IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL002_階層ID
                End Get
            End Property

            Public ReadOnly Property L004_区分行Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL004_区分行
                End Get
            End Property

            Public ReadOnly Property I000_区分_Minus1_明細_5_共通基礎単価_6_共通損料単価Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI000_区分_Minus1_明細_5_共通基礎単価_6_共通損料単価
                End Get
            End Property

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As U041Row
                Get
                    Return CType(Me.Rows(index), U041Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of U041Row) Implements Global.System.Collections.Generic.IEnumerable(Of U041Row).GetEnumerator
                Return Me.Rows.Cast(Of U041Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event U041RowChanging As U041RowChangeEventHandler
            Public Event U041RowChanged As U041RowChangeEventHandler
            Public Event U041RowDeleting As U041RowChangeEventHandler
            Public Event U041RowDeleted As U041RowChangeEventHandler

            Public Overloads Sub AddU041Row(ByVal row As U041Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewU041Row() As U041Row
                Return CType(Me.NewRow(), U041Row)
            End Function

            Public Sub RemoveU041Row(ByVal row As U041Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As U041DataTable = CType(MyBase.Clone(), U041DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New U041DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnL000_設計書No = MyBase.Columns("L000_設計書No")
                Me.columnL001_積算No = MyBase.Columns("L001_積算No")
                Me.columnM900_M_予備1 = MyBase.Columns("M900_M_予備1")
                Me.columnI000_区分_1_明細_5_共通基礎単価_6_共通損料単価 = MyBase.Columns("I000_区分_1_明細_5_共通基礎単価_6_共通損料単価")
                Me.columnM010_データ4 = MyBase.Columns("M010_データ4")
                Me.columnL002_階層ID = MyBase.Columns("L002_階層ID")
                Me.columnL004_区分行 = MyBase.Columns("L004_区分行")
                Me.columnI000_区分_Minus1_明細_5_共通基礎単価_6_共通損料単価 = MyBase.Columns("I000_区分_Minus1_明細_5_共通基礎単価_6_共通損料単価")
            End Sub

            Private Sub InitClass()
                Me.columnL000_設計書No = New Global.System.Data.DataColumn("L000_設計書No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL000_設計書No)
                Me.columnL001_積算No = New Global.System.Data.DataColumn("L001_積算No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL001_積算No)
                Me.columnM900_M_予備1 = New Global.System.Data.DataColumn("M900_M_予備1", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM900_M_予備1)
                Me.columnI000_区分_1_明細_5_共通基礎単価_6_共通損料単価 = New Global.System.Data.DataColumn("I000_区分_1_明細_5_共通基礎単価_6_共通損料単価", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI000_区分_1_明細_5_共通基礎単価_6_共通損料単価)
                Me.columnM010_データ4 = New Global.System.Data.DataColumn("M010_データ4", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM010_データ4)
                Me.columnL002_階層ID = New Global.System.Data.DataColumn("L002_階層ID", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL002_階層ID)
                Me.columnL004_区分行 = New Global.System.Data.DataColumn("L004_区分行", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL004_区分行)
                Me.columnI000_区分_Minus1_明細_5_共通基礎単価_6_共通損料単価 = New Global.System.Data.DataColumn("I000_区分_Minus1_明細_5_共通基礎単価_6_共通損料単価", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI000_区分_Minus1_明細_5_共通基礎単価_6_共通損料単価)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New U041Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(U041Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent U041RowChanged(Me, New U041RowChangeEvent(CType(e.Row, U041Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent U041RowChanging(Me, New U041RowChangeEvent(CType(e.Row, U041Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent U041RowDeleted(Me, New U041RowChangeEvent(CType(e.Row, U041Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent U041RowDeleting(Me, New U041RowChangeEvent(CType(e.Row, U041Row), e.Action))
            End Sub

        End Class

        Partial Public Class U041Row
            Inherits Global.System.Data.DataRow

            Private tableU041 As U041DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableU041 = CType(Me.Table, U041DataTable)
            End Sub

            Public Property L000_設計書No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU041.L000_設計書NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U041' にある列 'L000_設計書No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU041.L000_設計書NoColumn) = value
                End Set
            End Property

            Public Property L001_積算No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU041.L001_積算NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U041' にある列 'L001_積算No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU041.L001_積算NoColumn) = value
                End Set
            End Property

            Public Property M900_M_予備1() As String
                Get
                    Try
                        Return CType(Me(Me.tableU041.M900_M_予備1Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U041' にある列 'M900_M_予備1' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU041.M900_M_予備1Column) = value
                End Set
            End Property

            Public Property I000_区分_1_明細_5_共通基礎単価_6_共通損料単価() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU041.I000_区分_1_明細_5_共通基礎単価_6_共通損料単価Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U041' にある列 'I000_区分_1_明細_5_共通基礎単価_6_共通損料単価' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU041.I000_区分_1_明細_5_共通基礎単価_6_共通損料単価Column) = value
                End Set
            End Property

            Public Property M010_データ4() As String
                Get
                    Try
                        Return CType(Me(Me.tableU041.M010_データ4Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U041' にある列 'M010_データ4' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU041.M010_データ4Column) = value
                End Set
            End Property

            Public Property L002_階層ID() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU041.L002_階層IDColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U041' にある列 'L002_階層ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU041.L002_階層IDColumn) = value
                End Set
            End Property

            Public Property L004_区分行() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU041.L004_区分行Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U041' にある列 'L004_区分行' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU041.L004_区分行Column) = value
                End Set
            End Property

            Public Property I000_区分_Minus1_明細_5_共通基礎単価_6_共通損料単価() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU041.I000_区分_Minus1_明細_5_共通基礎単価_6_共通損料単価Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U041' にある列 'I000_区分_Minus1_明細_5_共通基礎単価_6_共通損料単価' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU041.I000_区分_Minus1_明細_5_共通基礎単価_6_共通損料単価Column) = value
                End Set
            End Property

            Public Function IsL000_設計書NoNull() As Boolean
                Return Me.IsNull(Me.tableU041.L000_設計書NoColumn)
            End Function

            Public Sub SetL000_設計書NoNull()
                Me(Me.tableU041.L000_設計書NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL001_積算NoNull() As Boolean
                Return Me.IsNull(Me.tableU041.L001_積算NoColumn)
            End Function

            Public Sub SetL001_積算NoNull()
                Me(Me.tableU041.L001_積算NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM900_M_予備1Null() As Boolean
                Return Me.IsNull(Me.tableU041.M900_M_予備1Column)
            End Function

            Public Sub SetM900_M_予備1Null()
                Me(Me.tableU041.M900_M_予備1Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI000_区分_1_明細_5_共通基礎単価_6_共通損料単価Null() As Boolean
                Return Me.IsNull(Me.tableU041.I000_区分_1_明細_5_共通基礎単価_6_共通損料単価Column)
            End Function

            Public Sub SetI000_区分_1_明細_5_共通基礎単価_6_共通損料単価Null()
                Me(Me.tableU041.I000_区分_1_明細_5_共通基礎単価_6_共通損料単価Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM010_データ4Null() As Boolean
                Return Me.IsNull(Me.tableU041.M010_データ4Column)
            End Function

            Public Sub SetM010_データ4Null()
                Me(Me.tableU041.M010_データ4Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL002_階層IDNull() As Boolean
                Return Me.IsNull(Me.tableU041.L002_階層IDColumn)
            End Function

            Public Sub SetL002_階層IDNull()
                Me(Me.tableU041.L002_階層IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL004_区分行Null() As Boolean
                Return Me.IsNull(Me.tableU041.L004_区分行Column)
            End Function

            Public Sub SetL004_区分行Null()
                Me(Me.tableU041.L004_区分行Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI000_区分_Minus1_明細_5_共通基礎単価_6_共通損料単価Null() As Boolean
                Return Me.IsNull(Me.tableU041.I000_区分_Minus1_明細_5_共通基礎単価_6_共通損料単価Column)
            End Function

            Public Sub SetI000_区分_Minus1_明細_5_共通基礎単価_6_共通損料単価Null()
                Me(Me.tableU041.I000_区分_Minus1_明細_5_共通基礎単価_6_共通損料単価Column) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class U041RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As U041Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As U041Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As U041Row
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

        Public Delegate Sub U042RowChangeEventHandler(ByVal sender As Object, ByVal e As U042RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class U042DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of U042Row)

            Private columnL000_設計書No As Global.System.Data.DataColumn
            Private columnL001_積算No As Global.System.Data.DataColumn
            Private columnL002_階層ID As Global.System.Data.DataColumn
            Private columnI010_0_数値型_1_文字型 As Global.System.Data.DataColumn
            Private columnM010_0_定数変数_端数処理_エイリアス関数 As Global.System.Data.DataColumn
            Private columnM011_0_定数変数_設定PlusMinus用_経費_手修正 As Global.System.Data.DataColumn
            Private columnA013_データ_出力順位 As Global.System.Data.DataColumn
            Private columnC010_金額 As Global.System.Data.DataColumn
            Private columnI000_区分_0_定数変数_1_一覧_2_規格_3_条件_10_引継変数_13_引継条件_20_単価表_30_集計区分_40_ユーザー集計_50_特殊_60_経費_70_歩掛集計分類_80_市場単価労務歩掛_90_外注_100_水替え_110_明細ユーザー集計区分_120_主たる工種_130_ユニットプライス経費 As Global.System.Data.DataColumn
            Private columnA010_データ_変数値_ID_規格値_選択順 As Global.System.Data.DataColumn
            Private columnA011_データ_条件ID As Global.System.Data.DataColumn
            Private columnA012_データ_ユーザー歩掛 As Global.System.Data.DataColumn
            Private columnA001_Key_変数名_一覧名_規格順序_選択順 As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "U042"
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

            Public ReadOnly Property L001_積算NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL001_積算No
                End Get
            End Property

            Public ReadOnly Property L002_階層IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL002_階層ID
                End Get
            End Property

            Public ReadOnly Property I010_0_数値型_1_文字型Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI010_0_数値型_1_文字型
                End Get
            End Property

            Public ReadOnly Property M010_0_定数変数_端数処理_エイリアス関数Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM010_0_定数変数_端数処理_エイリアス関数
                End Get
            End Property

            Public ReadOnly Property M011_0_定数変数_設定PlusMinus用_経費_手修正Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM011_0_定数変数_設定PlusMinus用_経費_手修正
                End Get
            End Property

            Public ReadOnly Property A013_データ_出力順位Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA013_データ_出力順位
                End Get
            End Property

            Public ReadOnly Property C010_金額Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnC010_金額
                End Get
            End Property

            Public ReadOnly Property I000_区分_0_定数変数_1_一覧_2_規格_3_条件_10_引継変数_13_引継条件_20_単価表_30_集計区分_40_ユーザー集計_50_特殊_60_経費_70_歩掛集計分類_80_市場単価労務歩掛_90_外注_100_水替え_110_明細ユーザー集計区分_120_主たる工種_130_ユニットプライス経費Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnI000_区分_0_定数変数_1_一覧_2_規格_3_条件_10_引継変数_13_引継条件_20_単価表_30_集計区分_40_ユーザー集計_50_特殊_60_経費_70_歩掛集計分類_80_市場単価労務歩掛_90_外注_100_水替え_110_明細ユーザー集計区分_120_主たる工種_130_ユニットプライス経費
                End Get
            End Property

            Public ReadOnly Property A010_データ_変数値_ID_規格値_選択順Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA010_データ_変数値_ID_規格値_選択順
                End Get
            End Property

            Public ReadOnly Property A011_データ_条件IDColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA011_データ_条件ID
                End Get
            End Property

            Public ReadOnly Property A012_データ_ユーザー歩掛Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA012_データ_ユーザー歩掛
                End Get
            End Property

            Public ReadOnly Property A001_Key_変数名_一覧名_規格順序_選択順Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnA001_Key_変数名_一覧名_規格順序_選択順
                End Get
            End Property

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As U042Row
                Get
                    Return CType(Me.Rows(index), U042Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of U042Row) Implements Global.System.Collections.Generic.IEnumerable(Of U042Row).GetEnumerator
                Return Me.Rows.Cast(Of U042Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event U042RowChanging As U042RowChangeEventHandler
            Public Event U042RowChanged As U042RowChangeEventHandler
            Public Event U042RowDeleting As U042RowChangeEventHandler
            Public Event U042RowDeleted As U042RowChangeEventHandler

            Public Overloads Sub AddU042Row(ByVal row As U042Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewU042Row() As U042Row
                Return CType(Me.NewRow(), U042Row)
            End Function

            Public Sub RemoveU042Row(ByVal row As U042Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As U042DataTable = CType(MyBase.Clone(), U042DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New U042DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnL000_設計書No = MyBase.Columns("L000_設計書No")
                Me.columnL001_積算No = MyBase.Columns("L001_積算No")
                Me.columnL002_階層ID = MyBase.Columns("L002_階層ID")
                Me.columnI010_0_数値型_1_文字型 = MyBase.Columns("I010_0_数値型_1_文字型")
                Me.columnM010_0_定数変数_端数処理_エイリアス関数 = MyBase.Columns("M010_0_定数変数_端数処理_エイリアス関数")
                Me.columnM011_0_定数変数_設定PlusMinus用_経費_手修正 = MyBase.Columns("M011_0_定数変数_設定PlusMinus用_経費_手修正")
                Me.columnA013_データ_出力順位 = MyBase.Columns("A013_データ_出力順位")
                Me.columnC010_金額 = MyBase.Columns("C010_金額")
                Me.columnI000_区分_0_定数変数_1_一覧_2_規格_3_条件_10_引継変数_13_引継条件_20_単価表_30_集計区分_40_ユーザー集計_50_特殊_60_経費_70_歩掛集計分類_80_市場単価労務歩掛_90_外注_100_水替え_110_明細ユーザー集計区分_120_主たる工種_130_ユニットプライス経費 = MyBase.Columns("I000_区分_0_定数変数_1_一覧_2_規格_3_条件_10_引継変数_13_引継条件_20_単価表_30_集計区分_40_ユーザー集計_50_特殊_60_経費_70_歩掛集計分類_80_市場単価労務歩掛_90_外注_100_水替え_110_明細ユーザー集計区分_120_主たる工種_130_ユニットプライス経費")
                Me.columnA010_データ_変数値_ID_規格値_選択順 = MyBase.Columns("A010_データ_変数値_ID_規格値_選択順")
                Me.columnA011_データ_条件ID = MyBase.Columns("A011_データ_条件ID")
                Me.columnA012_データ_ユーザー歩掛 = MyBase.Columns("A012_データ_ユーザー歩掛")
                Me.columnA001_Key_変数名_一覧名_規格順序_選択順 = MyBase.Columns("A001_Key_変数名_一覧名_規格順序_選択順")
            End Sub

            Private Sub InitClass()
                Me.columnL000_設計書No = New Global.System.Data.DataColumn("L000_設計書No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL000_設計書No)
                Me.columnL001_積算No = New Global.System.Data.DataColumn("L001_積算No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL001_積算No)
                Me.columnL002_階層ID = New Global.System.Data.DataColumn("L002_階層ID", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL002_階層ID)
                Me.columnI010_0_数値型_1_文字型 = New Global.System.Data.DataColumn("I010_0_数値型_1_文字型", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI010_0_数値型_1_文字型)
                Me.columnM010_0_定数変数_端数処理_エイリアス関数 = New Global.System.Data.DataColumn("M010_0_定数変数_端数処理_エイリアス関数", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM010_0_定数変数_端数処理_エイリアス関数)
                Me.columnM011_0_定数変数_設定PlusMinus用_経費_手修正 = New Global.System.Data.DataColumn("M011_0_定数変数_設定PlusMinus用_経費_手修正", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM011_0_定数変数_設定PlusMinus用_経費_手修正)
                Me.columnA013_データ_出力順位 = New Global.System.Data.DataColumn("A013_データ_出力順位", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA013_データ_出力順位)
                Me.columnC010_金額 = New Global.System.Data.DataColumn("C010_金額", GetType(Global.System.Decimal), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnC010_金額)
                Me.columnI000_区分_0_定数変数_1_一覧_2_規格_3_条件_10_引継変数_13_引継条件_20_単価表_30_集計区分_40_ユーザー集計_50_特殊_60_経費_70_歩掛集計分類_80_市場単価労務歩掛_90_外注_100_水替え_110_明細ユーザー集計区分_120_主たる工種_130_ユニットプライス経費 = New Global.System.Data.DataColumn("I000_区分_0_定数変数_1_一覧_2_規格_3_条件_10_引継変数_13_引継条件_20_単価表_30_集計区分_40_ユーザー集計_50_特殊_60_経費_70_歩掛集計分類_80_市場単価労務歩掛_90_外注_100_水替え_110_明細ユーザー集計区分_120_主たる工種_130_ユニットプライス経費", GetType(Global.System.Int16), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnI000_区分_0_定数変数_1_一覧_2_規格_3_条件_10_引継変数_13_引継条件_20_単価表_30_集計区分_40_ユーザー集計_50_特殊_60_経費_70_歩掛集計分類_80_市場単価労務歩掛_90_外注_100_水替え_110_明細ユーザー集計区分_120_主たる工種_130_ユニットプライス経費)
                Me.columnA010_データ_変数値_ID_規格値_選択順 = New Global.System.Data.DataColumn("A010_データ_変数値_ID_規格値_選択順", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA010_データ_変数値_ID_規格値_選択順)
                Me.columnA011_データ_条件ID = New Global.System.Data.DataColumn("A011_データ_条件ID", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA011_データ_条件ID)
                Me.columnA012_データ_ユーザー歩掛 = New Global.System.Data.DataColumn("A012_データ_ユーザー歩掛", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA012_データ_ユーザー歩掛)
                Me.columnA001_Key_変数名_一覧名_規格順序_選択順 = New Global.System.Data.DataColumn("A001_Key_変数名_一覧名_規格順序_選択順", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnA001_Key_変数名_一覧名_規格順序_選択順)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New U042Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(U042Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent U042RowChanged(Me, New U042RowChangeEvent(CType(e.Row, U042Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent U042RowChanging(Me, New U042RowChangeEvent(CType(e.Row, U042Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent U042RowDeleted(Me, New U042RowChangeEvent(CType(e.Row, U042Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent U042RowDeleting(Me, New U042RowChangeEvent(CType(e.Row, U042Row), e.Action))
            End Sub

        End Class

        Partial Public Class U042Row
            Inherits Global.System.Data.DataRow

            Private tableU042 As U042DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableU042 = CType(Me.Table, U042DataTable)
            End Sub

            Public Property L000_設計書No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU042.L000_設計書NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U042' にある列 'L000_設計書No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU042.L000_設計書NoColumn) = value
                End Set
            End Property

            Public Property L001_積算No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU042.L001_積算NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U042' にある列 'L001_積算No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU042.L001_積算NoColumn) = value
                End Set
            End Property

            Public Property L002_階層ID() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU042.L002_階層IDColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U042' にある列 'L002_階層ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU042.L002_階層IDColumn) = value
                End Set
            End Property

            Public Property I010_0_数値型_1_文字型() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU042.I010_0_数値型_1_文字型Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U042' にある列 'I010_0_数値型_1_文字型' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU042.I010_0_数値型_1_文字型Column) = value
                End Set
            End Property

            Public Property M010_0_定数変数_端数処理_エイリアス関数() As String
                Get
                    Try
                        Return CType(Me(Me.tableU042.M010_0_定数変数_端数処理_エイリアス関数Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U042' にある列 'M010_0_定数変数_端数処理_エイリアス関数' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU042.M010_0_定数変数_端数処理_エイリアス関数Column) = value
                End Set
            End Property

            Public Property M011_0_定数変数_設定PlusMinus用_経費_手修正() As String
                Get
                    Try
                        Return CType(Me(Me.tableU042.M011_0_定数変数_設定PlusMinus用_経費_手修正Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U042' にある列 'M011_0_定数変数_設定PlusMinus用_経費_手修正' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU042.M011_0_定数変数_設定PlusMinus用_経費_手修正Column) = value
                End Set
            End Property

            Public Property A013_データ_出力順位() As String
                Get
                    Try
                        Return CType(Me(Me.tableU042.A013_データ_出力順位Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U042' にある列 'A013_データ_出力順位' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU042.A013_データ_出力順位Column) = value
                End Set
            End Property

            Public Property C010_金額() As Decimal
                Get
                    Try
                        Return CType(Me(Me.tableU042.C010_金額Column), Decimal)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U042' にある列 'C010_金額' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Decimal)
                    Me(Me.tableU042.C010_金額Column) = value
                End Set
            End Property

            Public Property I000_区分_0_定数変数_1_一覧_2_規格_3_条件_10_引継変数_13_引継条件_20_単価表_30_集計区分_40_ユーザー集計_50_特殊_60_経費_70_歩掛集計分類_80_市場単価労務歩掛_90_外注_100_水替え_110_明細ユーザー集計区分_120_主たる工種_130_ユニットプライス経費() As Short
                Get
                    Try
                        Return CType(Me(Me.tableU042.I000_区分_0_定数変数_1_一覧_2_規格_3_条件_10_引継変数_13_引継条件_20_単価表_30_集計区分_40_ユーザー集計_50_特殊_60_経費_70_歩掛集計分類_80_市場単価労務歩掛_90_外注_100_水替え_110_明細ユーザー集計区分_120_主たる工種_130_ユニットプライス経費Column), Short)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U042' にある列 'I000_区分_0_定数変数_1_一覧_2_規格_3_条件_10_引継変数_13_引継条件_20_単価表_30_集計区分_40_ユーザー集計_50_特殊_60_経費_70_歩掛集計分類_80_市場単価労務歩掛_90_外注_100_水替え_110_明細ユーザー集計区分_120_主たる工種_130_ユニットプライス経費' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Short)
                    Me(Me.tableU042.I000_区分_0_定数変数_1_一覧_2_規格_3_条件_10_引継変数_13_引継条件_20_単価表_30_集計区分_40_ユーザー集計_50_特殊_60_経費_70_歩掛集計分類_80_市場単価労務歩掛_90_外注_100_水替え_110_明細ユーザー集計区分_120_主たる工種_130_ユニットプライス経費Column) = value
                End Set
            End Property

            Public Property A010_データ_変数値_ID_規格値_選択順() As String
                Get
                    Try
                        Return CType(Me(Me.tableU042.A010_データ_変数値_ID_規格値_選択順Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U042' にある列 'A010_データ_変数値_ID_規格値_選択順' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU042.A010_データ_変数値_ID_規格値_選択順Column) = value
                End Set
            End Property

            Public Property A011_データ_条件ID() As String
                Get
                    Try
                        Return CType(Me(Me.tableU042.A011_データ_条件IDColumn), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U042' にある列 'A011_データ_条件ID' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU042.A011_データ_条件IDColumn) = value
                End Set
            End Property

            Public Property A012_データ_ユーザー歩掛() As String
                Get
                    Try
                        Return CType(Me(Me.tableU042.A012_データ_ユーザー歩掛Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U042' にある列 'A012_データ_ユーザー歩掛' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU042.A012_データ_ユーザー歩掛Column) = value
                End Set
            End Property

            Public Property A001_Key_変数名_一覧名_規格順序_選択順() As String
                Get
                    Try
                        Return CType(Me(Me.tableU042.A001_Key_変数名_一覧名_規格順序_選択順Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U042' にある列 'A001_Key_変数名_一覧名_規格順序_選択順' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU042.A001_Key_変数名_一覧名_規格順序_選択順Column) = value
                End Set
            End Property

            Public Function IsL000_設計書NoNull() As Boolean
                Return Me.IsNull(Me.tableU042.L000_設計書NoColumn)
            End Function

            Public Sub SetL000_設計書NoNull()
                Me(Me.tableU042.L000_設計書NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL001_積算NoNull() As Boolean
                Return Me.IsNull(Me.tableU042.L001_積算NoColumn)
            End Function

            Public Sub SetL001_積算NoNull()
                Me(Me.tableU042.L001_積算NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL002_階層IDNull() As Boolean
                Return Me.IsNull(Me.tableU042.L002_階層IDColumn)
            End Function

            Public Sub SetL002_階層IDNull()
                Me(Me.tableU042.L002_階層IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI010_0_数値型_1_文字型Null() As Boolean
                Return Me.IsNull(Me.tableU042.I010_0_数値型_1_文字型Column)
            End Function

            Public Sub SetI010_0_数値型_1_文字型Null()
                Me(Me.tableU042.I010_0_数値型_1_文字型Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM010_0_定数変数_端数処理_エイリアス関数Null() As Boolean
                Return Me.IsNull(Me.tableU042.M010_0_定数変数_端数処理_エイリアス関数Column)
            End Function

            Public Sub SetM010_0_定数変数_端数処理_エイリアス関数Null()
                Me(Me.tableU042.M010_0_定数変数_端数処理_エイリアス関数Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM011_0_定数変数_設定PlusMinus用_経費_手修正Null() As Boolean
                Return Me.IsNull(Me.tableU042.M011_0_定数変数_設定PlusMinus用_経費_手修正Column)
            End Function

            Public Sub SetM011_0_定数変数_設定PlusMinus用_経費_手修正Null()
                Me(Me.tableU042.M011_0_定数変数_設定PlusMinus用_経費_手修正Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA013_データ_出力順位Null() As Boolean
                Return Me.IsNull(Me.tableU042.A013_データ_出力順位Column)
            End Function

            Public Sub SetA013_データ_出力順位Null()
                Me(Me.tableU042.A013_データ_出力順位Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsC010_金額Null() As Boolean
                Return Me.IsNull(Me.tableU042.C010_金額Column)
            End Function

            Public Sub SetC010_金額Null()
                Me(Me.tableU042.C010_金額Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsI000_区分_0_定数変数_1_一覧_2_規格_3_条件_10_引継変数_13_引継条件_20_単価表_30_集計区分_40_ユーザー集計_50_特殊_60_経費_70_歩掛集計分類_80_市場単価労務歩掛_90_外注_100_水替え_110_明細ユーザー集計区分_120_主たる工種_130_ユニットプライス経費Null() As Boolean
                Return Me.IsNull(Me.tableU042.I000_区分_0_定数変数_1_一覧_2_規格_3_条件_10_引継変数_13_引継条件_20_単価表_30_集計区分_40_ユーザー集計_50_特殊_60_経費_70_歩掛集計分類_80_市場単価労務歩掛_90_外注_100_水替え_110_明細ユーザー集計区分_120_主たる工種_130_ユニットプライス経費Column)
            End Function

            Public Sub SetI000_区分_0_定数変数_1_一覧_2_規格_3_条件_10_引継変数_13_引継条件_20_単価表_30_集計区分_40_ユーザー集計_50_特殊_60_経費_70_歩掛集計分類_80_市場単価労務歩掛_90_外注_100_水替え_110_明細ユーザー集計区分_120_主たる工種_130_ユニットプライス経費Null()
                Me(Me.tableU042.I000_区分_0_定数変数_1_一覧_2_規格_3_条件_10_引継変数_13_引継条件_20_単価表_30_集計区分_40_ユーザー集計_50_特殊_60_経費_70_歩掛集計分類_80_市場単価労務歩掛_90_外注_100_水替え_110_明細ユーザー集計区分_120_主たる工種_130_ユニットプライス経費Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA010_データ_変数値_ID_規格値_選択順Null() As Boolean
                Return Me.IsNull(Me.tableU042.A010_データ_変数値_ID_規格値_選択順Column)
            End Function

            Public Sub SetA010_データ_変数値_ID_規格値_選択順Null()
                Me(Me.tableU042.A010_データ_変数値_ID_規格値_選択順Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA011_データ_条件IDNull() As Boolean
                Return Me.IsNull(Me.tableU042.A011_データ_条件IDColumn)
            End Function

            Public Sub SetA011_データ_条件IDNull()
                Me(Me.tableU042.A011_データ_条件IDColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA012_データ_ユーザー歩掛Null() As Boolean
                Return Me.IsNull(Me.tableU042.A012_データ_ユーザー歩掛Column)
            End Function

            Public Sub SetA012_データ_ユーザー歩掛Null()
                Me(Me.tableU042.A012_データ_ユーザー歩掛Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsA001_Key_変数名_一覧名_規格順序_選択順Null() As Boolean
                Return Me.IsNull(Me.tableU042.A001_Key_変数名_一覧名_規格順序_選択順Column)
            End Function

            Public Sub SetA001_Key_変数名_一覧名_規格順序_選択順Null()
                Me(Me.tableU042.A001_Key_変数名_一覧名_規格順序_選択順Column) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class U042RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As U042Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As U042Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As U042Row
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

        Public Delegate Sub U090RowChangeEventHandler(ByVal sender As Object, ByVal e As U090RowChangeEvent)

        <Global.System.Serializable()>
        Partial Public Class U090DataTable
            Inherits Global.System.Data.DataTable
            Implements Global.System.Collections.Generic.IEnumerable(Of U090Row)

            Private columnL010_設計書No As Global.System.Data.DataColumn
            Private columnL001_カウントNo As Global.System.Data.DataColumn
            Private columnL002_親No As Global.System.Data.DataColumn
            Private columnL003_行 As Global.System.Data.DataColumn
            Private columnL004_区分 As Global.System.Data.DataColumn
            Private columnB000_制御 As Global.System.Data.DataColumn
            Private columnM010_棚名 As Global.System.Data.DataColumn

            Public Sub New()
                MyBase.New()
                Me.TableName = "U090"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub

            Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub

            Public ReadOnly Property L010_設計書NoColumn() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL010_設計書No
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

            Public ReadOnly Property L003_行Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL003_行
                End Get
            End Property

            Public ReadOnly Property L004_区分Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnL004_区分
                End Get
            End Property

            Public ReadOnly Property B000_制御Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnB000_制御
                End Get
            End Property

            Public ReadOnly Property M010_棚名Column() As Global.System.Data.DataColumn
                Get
                    Return Me.columnM010_棚名
                End Get
            End Property

            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As U090Row
                Get
                    Return CType(Me.Rows(index), U090Row)
                End Get
            End Property

            Public Function GetEnumerator() As Global.System.Collections.Generic.IEnumerator(Of U090Row) Implements Global.System.Collections.Generic.IEnumerable(Of U090Row).GetEnumerator
                Return Me.Rows.Cast(Of U090Row)().GetEnumerator()
            End Function

            Private Function GetEnumerator1() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
                Return Me.GetEnumerator()
            End Function

            Public Event U090RowChanging As U090RowChangeEventHandler
            Public Event U090RowChanged As U090RowChangeEventHandler
            Public Event U090RowDeleting As U090RowChangeEventHandler
            Public Event U090RowDeleted As U090RowChangeEventHandler

            Public Overloads Sub AddU090Row(ByVal row As U090Row)
                Me.Rows.Add(row)
            End Sub

            Public Function NewU090Row() As U090Row
                Return CType(Me.NewRow(), U090Row)
            End Function

            Public Sub RemoveU090Row(ByVal row As U090Row)
                Me.Rows.Remove(row)
            End Sub

            Public Overrides Function Clone() As Global.System.Data.DataTable
                Dim cln As U090DataTable = CType(MyBase.Clone(), U090DataTable)
                cln.InitVars()
                Return cln
            End Function

            Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
                Return New U090DataTable()
            End Function

            Friend Sub InitVars()
                Me.columnL010_設計書No = MyBase.Columns("L010_設計書No")
                Me.columnL001_カウントNo = MyBase.Columns("L001_カウントNo")
                Me.columnL002_親No = MyBase.Columns("L002_親No")
                Me.columnL003_行 = MyBase.Columns("L003_行")
                Me.columnL004_区分 = MyBase.Columns("L004_区分")
                Me.columnB000_制御 = MyBase.Columns("B000_制御")
                Me.columnM010_棚名 = MyBase.Columns("M010_棚名")
            End Sub

            Private Sub InitClass()
                Me.columnL010_設計書No = New Global.System.Data.DataColumn("L010_設計書No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL010_設計書No)
                Me.columnL001_カウントNo = New Global.System.Data.DataColumn("L001_カウントNo", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL001_カウントNo)
                Me.columnL002_親No = New Global.System.Data.DataColumn("L002_親No", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL002_親No)
                Me.columnL003_行 = New Global.System.Data.DataColumn("L003_行", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL003_行)
                Me.columnL004_区分 = New Global.System.Data.DataColumn("L004_区分", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnL004_区分)
                Me.columnB000_制御 = New Global.System.Data.DataColumn("B000_制御", GetType(Global.System.Byte), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnB000_制御)
                Me.columnM010_棚名 = New Global.System.Data.DataColumn("M010_棚名", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnM010_棚名)
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
                Return New U090Row(builder)
            End Function

            Protected Overrides Function GetRowType() As Global.System.Type
                Return GetType(U090Row)
            End Function

            Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                RaiseEvent U090RowChanged(Me, New U090RowChangeEvent(CType(e.Row, U090Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                RaiseEvent U090RowChanging(Me, New U090RowChangeEvent(CType(e.Row, U090Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                RaiseEvent U090RowDeleted(Me, New U090RowChangeEvent(CType(e.Row, U090Row), e.Action))
            End Sub

            Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                RaiseEvent U090RowDeleting(Me, New U090RowChangeEvent(CType(e.Row, U090Row), e.Action))
            End Sub

        End Class

        Partial Public Class U090Row
            Inherits Global.System.Data.DataRow

            Private tableU090 As U090DataTable

            Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
                MyBase.New(rb)
                Me.tableU090 = CType(Me.Table, U090DataTable)
            End Sub

            Public Property L010_設計書No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU090.L010_設計書NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U090' にある列 'L010_設計書No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU090.L010_設計書NoColumn) = value
                End Set
            End Property

            Public Property L001_カウントNo() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU090.L001_カウントNoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U090' にある列 'L001_カウントNo' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU090.L001_カウントNoColumn) = value
                End Set
            End Property

            Public Property L002_親No() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU090.L002_親NoColumn), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U090' にある列 'L002_親No' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU090.L002_親NoColumn) = value
                End Set
            End Property

            Public Property L003_行() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU090.L003_行Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U090' にある列 'L003_行' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU090.L003_行Column) = value
                End Set
            End Property

            Public Property L004_区分() As Integer
                Get
                    Try
                        Return CType(Me(Me.tableU090.L004_区分Column), Integer)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U090' にある列 'L004_区分' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Integer)
                    Me(Me.tableU090.L004_区分Column) = value
                End Set
            End Property

            Public Property B000_制御() As Byte
                Get
                    Try
                        Return CType(Me(Me.tableU090.B000_制御Column), Byte)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U090' にある列 'B000_制御' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As Byte)
                    Me(Me.tableU090.B000_制御Column) = value
                End Set
            End Property

            Public Property M010_棚名() As String
                Get
                    Try
                        Return CType(Me(Me.tableU090.M010_棚名Column), String)
                    Catch e As Global.System.InvalidCastException
                        Throw New Global.System.Data.StrongTypingException("テーブル 'U090' にある列 'M010_棚名' の値は DBNull です。", e)
                    End Try
                End Get
                Set(ByVal value As String)
                    Me(Me.tableU090.M010_棚名Column) = value
                End Set
            End Property

            Public Function IsL010_設計書NoNull() As Boolean
                Return Me.IsNull(Me.tableU090.L010_設計書NoColumn)
            End Function

            Public Sub SetL010_設計書NoNull()
                Me(Me.tableU090.L010_設計書NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL001_カウントNoNull() As Boolean
                Return Me.IsNull(Me.tableU090.L001_カウントNoColumn)
            End Function

            Public Sub SetL001_カウントNoNull()
                Me(Me.tableU090.L001_カウントNoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL002_親NoNull() As Boolean
                Return Me.IsNull(Me.tableU090.L002_親NoColumn)
            End Function

            Public Sub SetL002_親NoNull()
                Me(Me.tableU090.L002_親NoColumn) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL003_行Null() As Boolean
                Return Me.IsNull(Me.tableU090.L003_行Column)
            End Function

            Public Sub SetL003_行Null()
                Me(Me.tableU090.L003_行Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsL004_区分Null() As Boolean
                Return Me.IsNull(Me.tableU090.L004_区分Column)
            End Function

            Public Sub SetL004_区分Null()
                Me(Me.tableU090.L004_区分Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsB000_制御Null() As Boolean
                Return Me.IsNull(Me.tableU090.B000_制御Column)
            End Function

            Public Sub SetB000_制御Null()
                Me(Me.tableU090.B000_制御Column) = Global.System.Convert.DBNull
            End Sub

            Public Function IsM010_棚名Null() As Boolean
                Return Me.IsNull(Me.tableU090.M010_棚名Column)
            End Function

            Public Sub SetM010_棚名Null()
                Me(Me.tableU090.M010_棚名Column) = Global.System.Convert.DBNull
            End Sub

        End Class

        Public Class U090RowChangeEvent
            Inherits Global.System.EventArgs
            Private ReadOnly eventRow As U090Row
            Private ReadOnly eventAction As Global.System.Data.DataRowAction
            Public Sub New(ByVal row As U090Row, ByVal action As Global.System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub
            Public ReadOnly Property Row() As U090Row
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
