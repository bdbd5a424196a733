Imports H2Classes.Model

Namespace H2Classes.ViewModel

    ''' <summary>
    ''' The estimates (積算, T031/U031 rows) of a design document as Row_T031_設計書_積算 models, by
    ''' 積算No: lstT031_設計書_積算(積算No), the one being edited (activeT031_設計書_積算), and the way
    ''' back into the DataSet rows and the database (save_DataSet). The ranked unit-price tables are the row's
    ''' M100-M119 (基礎 1-20) and M150-M159 (損料 1-10) columns.
    ''' </summary>
    Public Class ViewModel_T031_設計書_積算

        Public Property lstT031_設計書_積算 As New List(Of Row_T031_設計書_積算)
        Public Property activeT031_設計書_積算 As Row_T031_設計書_積算
        Public Property lstT031_複数設計書_表題 As New List(Of Row_T031_設計書_積算)
        Public Property lstT031_複数設計書_明細 As New List(Of Row_T031_設計書_積算)

        ''' <summary>The T031 (or U031) rows the models were read from, by 積算No.</summary>
        Private ReadOnly _rows As New Dictionary(Of Integer, DataRow)
        Private _table As DataTable
        Private _設計書No As Integer

        ''' <summary>
        ''' Reads the estimate rows (T031 or U031 table) of the design number (all when -1) into models, in 積算No order; the first becomes active.
        ''' Rows from 積算No 130000 on are the 複数設計書 records (Kihon_View_複数設計書): each a detail, and the one at
        ''' 130000 + 番号 × 10 (the detail of estimate 0) the section's title as well.
        ''' </summary>
        Public Sub SetT031_設計書_積算From_DataTable(ByVal table As DataTable, Optional ByVal int設計書No As Integer = -1)
            lstT031_設計書_積算.Clear()
            lstT031_複数設計書_表題.Clear()
            lstT031_複数設計書_明細.Clear()
            _rows.Clear()
            _table = table
            _設計書No = int設計書No
            For Each r As DataRow In table.Rows.Cast(Of DataRow)().Where(Function(x) x.RowState <> DataRowState.Deleted AndAlso Not x.IsNull("L001_積算No") AndAlso
                                                                         (int設計書No < 0 OrElse (Not x.IsNull("L000_設計書No") AndAlso CInt(x("L000_設計書No")) = int設計書No))).
                                                                   OrderBy(Function(x) CInt(x("L001_積算No")))
                Dim m As Row_T031_設計書_積算 = ToModel(r)
                If m.T031_L001_積算ID < 130000 Then
                    lstT031_設計書_積算.Add(m)
                Else
                    lstT031_複数設計書_明細.Add(m)
                    If (m.T031_L001_積算ID - 130000) Mod 10 = 0 Then lstT031_複数設計書_表題.Add(m)
                End If
                _rows(m.T031_L001_積算ID) = r
            Next
            activeT031_設計書_積算 = lstT031_設計書_積算.FirstOrDefault()
        End Sub

        ''' <summary>A model of the estimate row.</summary>
        Public Shared Function ToModel(ByVal r As DataRow) As Row_T031_設計書_積算
            Dim m As New Row_T031_設計書_積算
            ViewModel_RowMapper.RowToModel(r, m, "T031_")
            m.T031_L001_積算ID = CInt(r("L001_積算No"))
            m.T031_単価詳細設定_基礎01_20 = Ranks(r, 100, 20)
            m.T031_単価詳細設定_損料01_10 = Ranks(r, 150, 10)
            m.SetT031_M900_予備8(If(r.Table.Columns.Contains("M900_M_予備8") AndAlso Not r.IsNull("M900_M_予備8"), CStr(r("M900_M_予備8")), ""))
            Return m
        End Function

        Private Shared Function RankColumn(ByVal t As DataTable, ByVal no As Integer) As DataColumn
            Return t.Columns.Cast(Of DataColumn)().FirstOrDefault(Function(c) c.ColumnName.StartsWith("M" & no.ToString("000") & "_"))
        End Function

        Private Shared Function Ranks(ByVal r As DataRow, ByVal first As Integer, ByVal count As Integer) As Dictionary(Of Integer, String)
            Dim dic As New Dictionary(Of Integer, String)
            For i As Integer = 1 To count
                Dim c As DataColumn = RankColumn(r.Table, first + i - 1)
                dic(i) = If(c Is Nothing OrElse r.IsNull(c), "", CStr(r(c)))
            Next
            Return dic
        End Function

        ''' <summary>The model's values back into its estimate row.</summary>
        Public Shared Sub ToRow(ByVal m As Row_T031_設計書_積算, ByVal r As DataRow)
            ViewModel_RowMapper.ModelToRow(m, r, "T031_")
            For Each kv In m.T031_単価詳細設定_基礎01_20
                Dim c As DataColumn = RankColumn(r.Table, 99 + kv.Key)
                If c IsNot Nothing AndAlso kv.Key >= 1 AndAlso kv.Key <= 20 Then r(c) = If(kv.Value, "")
            Next
            For Each kv In m.T031_単価詳細設定_損料01_10
                Dim c As DataColumn = RankColumn(r.Table, 149 + kv.Key)
                If c IsNot Nothing AndAlso kv.Key >= 1 AndAlso kv.Key <= 10 Then r(c) = If(kv.Value, "")
            Next
        End Sub

        ''' <summary>Makes the estimate of the number the one being edited; False when there is none.</summary>
        Public Function 積算Change(ByVal int積算No As Integer) As Boolean
            Dim m As Row_T031_設計書_積算 = lstT031_設計書_積算.FirstOrDefault(Function(x) x.T031_L001_積算ID = int積算No)
            If m Is Nothing Then Return False
            activeT031_設計書_積算 = m
            Return True
        End Function

        ''' <summary>The design document the estimates belong to (set by ViewModel_T030_設計書.SetInstance).</summary>
        Friend Property 設計書 As ViewModel_T030_設計書

        ''' <summary>
        ''' Writes every model (estimates and 複数設計書 records) back into its DataSet row: a model without a row
        ''' (積算追加, a new 複数設計書 section) gets a new one, and the row of a model no longer held (積算削除, a
        ''' dropped section) is deleted.
        ''' </summary>
        Friend Sub ModelsToRows()
            Dim models = lstT031_設計書_積算.Concat(lstT031_複数設計書_表題).Concat(lstT031_複数設計書_明細).Distinct().ToList()
            For Each id In _rows.Keys.Where(Function(k) Not models.Any(Function(m) m.T031_L001_積算ID = k)).ToList()
                _rows(id).Delete()
                _rows.Remove(id)
            Next
            For Each m In models
                If Not _rows.ContainsKey(m.T031_L001_積算ID) Then
                    If _table Is Nothing Then Continue For
                    Dim r As DataRow = _table.NewRow()
                    r("L000_設計書No") = _設計書No
                    r("L001_積算No") = m.T031_L001_積算ID
                    _table.Rows.Add(r)
                    _rows(m.T031_L001_積算ID) = r
                End If
                ToRow(m, _rows(m.T031_L001_積算ID))
            Next
        End Sub

        ''' <summary>
        ''' 積算の追加 (Kihon_View RibbonButton_積算追加_Click after Kihon_View_積算_変更出来高設計書_編集): the estimate int積算ID
        ''' under the document's title for it, with a copy of source's settings when one is given (元設計の内容を複写する),
        ''' else blank. Its row is added at the next save_DataSet.
        ''' </summary>
        Public Function add積算(ByVal int積算ID As Integer, ByVal source As Row_T031_設計書_積算) As Row_T031_設計書_積算
            Dim m As New Row_T031_設計書_積算
            If source IsNot Nothing Then
                For Each p In GetType(Row_T031_設計書_積算).GetProperties()
                    If p.CanWrite AndAlso p.GetIndexParameters().Length = 0 Then p.SetValue(m, p.GetValue(source, Nothing), Nothing)
                Next
                m.T031_単価詳細設定_基礎01_20 = New Dictionary(Of Integer, String)(source.T031_単価詳細設定_基礎01_20)
                m.T031_単価詳細設定_損料01_10 = New Dictionary(Of Integer, String)(source.T031_単価詳細設定_損料01_10)
            End If
            m.T031_L001_積算ID = int積算ID
            If 設計書 IsNot Nothing AndAlso 設計書._T030_設計書 IsNot Nothing Then m.T031_A011_経費区分名称_子設計書基本情報_事業名称タイトル = 設計書._T030_設計書.get積算タイトル(int積算ID)
            lstT031_設計書_積算.Add(m)
            lstT031_設計書_積算.Sort(Function(a, b) a.T031_L001_積算ID.CompareTo(b.T031_L001_積算ID))
            Return m
        End Function

        ''' <summary>
        ''' Saves the estimates (002 Kihon_ViewModel save設計書 / 単価パターンによる単価詳細設定の更新と保存): the models go
        ''' into their rows and the document's title and estimates are written to its database
        ''' (ViewModel_T030_設計書.save_DataSet). Estimates read without a document only go into their rows.
        ''' </summary>
        Public Function save_DataSet() As Boolean
            If 設計書 IsNot Nothing Then Return 設計書.save_DataSet()
            ModelsToRows()
            Return True
        End Function

        ''' <summary>The estimate takes the overhead-classification master (its ID, kind, type, place and update).</summary>
        Public Function SetT031_設計書_積算From経費区分マスタ(ByVal master As Row_KeihikubunMaster, ByVal row As Row_T031_設計書_積算) As Boolean
            If master Is Nothing OrElse row Is Nothing Then Return False
            row.T031_A044_経費区分マスター_階層標準ユーザー = master.Kaisou_HyoujyunUser
            row.T031_A044_経費区分マスター_階層ID = master.Kaisou_ID
            row.T031_A006_経費区分マスター_区分 = master.Kubun
            row.T031_A007_経費区分マスター_標準ユーザー = master.HyoujyunUser
            row.T031_A008_経費区分マスター_タイプ = master.Type
            row.T031_A001_経費区分マスター_ID = master.ID
            row.T031_D010_経費区分マスター_更新日 = master.更新日
            row.T031_I050_経費区分マスター_更新番号 = master.更新番号
            Return True
        End Function

        ''' <summary>Fields of an estimate that belong to the document, not to its calculation settings.</summary>
        Private Shared ReadOnly 設計書固有 As String() = {"T031_L001_", "T031_A001_", "T031_A006_", "T031_A007_", "T031_A008_", "T031_A044_", "T031_D001_", "T031_D010_", "T031_I050_",
                                                         "T031_A035_", "T031_A036_", "T031_A037_", "T031_A039_", "T031_D000_", "T031_A015_", "T031_A042_", "T031_M900_"}

        ''' <summary>
        ''' The estimate takes the calculation settings of the master (its T131/T231 estimate row): every
        ''' setting field except those of the document itself (number, orderer, overhead class, unit-price
        ''' date/region/tables, labour-estimate date), and the master's ID and owner.
        ''' </summary>
        Public Function SetT031_設計書_積算From計算設定マスタ(ByVal master As Row_KeisanSetteiMaster, ByVal row As Row_T031_設計書_積算) As Boolean
            If master Is Nothing OrElse row Is Nothing Then Return False
            Dim src As Row_T031_設計書_積算 = master.Row_T031_設計書_積算
            If src Is Nothing Then
                Dim vm As New ViewModel_T031_設計書_積算_Master_標準(master.L000_設計書No)
                If Not vm.SetT031_設計書_積算From計算設定マスタ(master, src) Then Return False
                master.Row_T031_設計書_積算 = src
            End If
            For Each p In GetType(Row_T031_設計書_積算).GetProperties()
                If Not p.Name.StartsWith("T031_") OrElse Not p.CanWrite OrElse p.PropertyType.IsGenericType AndAlso p.PropertyType.GetGenericTypeDefinition() Is GetType(Dictionary(Of ,)) Then Continue For
                If 設計書固有.Any(Function(x) p.Name.StartsWith(x)) Then Continue For
                p.SetValue(row, p.GetValue(src, Nothing), Nothing)
            Next
            row.T031_A042_計算設定マスター_ID = master.ID
            row.T031_A042_計算設定マスター_標準ユーザー = master.HyoujyunUser
            row.T031_M900_計算設定マスター_更新日 = master.更新日.ToString("yyyy/MM/dd")
            Return True
        End Function

        ''' <summary>The line of the multiple-document details of the estimate at the position, or Nothing.</summary>
        Public Function get複数設計書_明細(ByVal int積算No As Integer, ByVal index As Integer) As Row_T031_設計書_積算
            Dim lst = lstT031_複数設計書_明細.Where(Function(x) x.T031_L001_積算ID = int積算No).ToList()
            If index < 0 OrElse index >= lst.Count Then Return Nothing
            Return lst(index)
        End Function

    End Class

End Namespace
