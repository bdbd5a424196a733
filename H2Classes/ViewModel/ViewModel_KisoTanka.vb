Imports H2Classes.Model

Namespace H2Classes.ViewModel

    ''' <summary>
    ''' Priority table of the basic unit prices (基礎単価 優先順, T031 M100-M119): the DataSets
    ''' "dataset_hyoujyun_kisotanka" &amp; n (T110 rows of the ranked price tables) and the lookups over them.
    ''' </summary>
    Public Class ViewModel_KisoTanka
        Inherits ViewModel_Yuusenjyun_Tanka

        Protected Overrides ReadOnly Property RankColumnFirst As Integer = 100
        Protected Overrides ReadOnly Property RankCount As Integer = 20
        Public Overrides ReadOnly Property DataSetPropertyPrefix As String = "dataset_hyoujyun_kisotanka"

        Protected Overrides Function LoadTable(ByVal rowTankaName As Row_TankaName) As DataSet
            Dim ds As New DataSet_Hyoujyun_KisoTanka
            FillFromDatabase(ds.T110, Global_Variable.CS_Hyoujyun, rowTankaName.TableName)
            Return ds
        End Function

        ''' <summary>Adds estimate 積算Index's ranked basic-price tables (M100-M119 of the T031 row) to the priority tables.</summary>
        Public Function Add_KisoTanka_DataSet_Yuusenjyun_Tanka(ByVal 積算Index As Integer, ByVal rowT031 As DataSet_Sekkeisyo.T031Row,
                                                               ByVal dic優先順 As Dictionary(Of String, Integer), ByVal dic単価名 As Dictionary(Of String, Integer),
                                                               ByRef intDataSetCount As Integer) As Boolean
            Try
                Return Add_DataSet_Yuusenjyun_Tanka(積算Index, Get順位設定(rowT031), dic優先順, dic単価名, intDataSetCount)
            Catch ex As Exception
                Trace.WriteLine(ex.ToString())
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The basic unit price of the code for the estimate, by the priority table of the open
        ''' document (Properties "dic_sekkeisyo_kisotanka_yuusenjun_dataset0"): its rank, kind
        ''' (1 = standard price table), DataSet number and row index. blnFound tells that a price was found.
        ''' </summary>
        Public Function Get_KisoTanka_Tanka(ByVal 設計書ID As Integer, ByVal 積算ID As Integer, ByVal intLevel As Integer, ByVal strCode As String,
                                            ByRef intRank As Integer, ByRef int種別 As Integer, ByRef intDataSetNo As Integer, ByRef intDataIndex As Integer,
                                            ByRef blnFound As Boolean) As Boolean
            Try
                Dim dic As Dictionary(Of String, Integer) = TryCast(System.Windows.Application.Current.Properties("dic_sekkeisyo_kisotanka_yuusenjun_dataset0"), Dictionary(Of String, Integer))
                blnFound = Find_Yuusenjyun_Tanka(dic, 積算ID, strCode, intRank, intDataSetNo, intDataIndex)
                int種別 = If(blnFound, 1, 0)
                Return True
            Catch ex As Exception
                Trace.WriteLine(ex.ToString())
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The prices of the unit-price table with the table name: its Row_TankaName (from the list of
        ''' unit-price names) and one Row_Select_検索結果_基礎単価 per row (ID = A000 code, 単価 = C010).
        ''' False when the table is not in the list.
        ''' </summary>
        Public Function GetLst単価取得_テーブル名指定(ByVal strTableName As String, ByRef lst As List(Of Row_Select_検索結果), ByRef rowTankaName As Row_TankaName) As Boolean
            Try
                lst = New List(Of Row_Select_検索結果)
                Dim names As List(Of Row_TankaName) = If(lstTankaName, TankaNamesOfApplication())
                rowTankaName = If(names, New List(Of Row_TankaName)).FirstOrDefault(Function(n) n.TableName = strTableName)
                If rowTankaName Is Nothing Then Return False
                Dim ds As DataSet = TableLoader.Invoke(rowTankaName)
                If ds Is Nothing OrElse ds.Tables.Count = 0 Then Return False
                For Each r As DataRow In ds.Tables(0).Rows
                    Dim k As New Row_Select_検索結果_基礎単価
                    For Each c As DataColumn In r.Table.Columns
                        If r.IsNull(c) Then Continue For
                        If c.ColumnName.StartsWith("A000_") Then k.ID = CStr(r(c)) : k.単価コード = k.ID
                        If c.ColumnName.StartsWith("C010_") Then k.単価 = CDec(r(c))
                        If c.ColumnName.StartsWith("A011_") Then k.Name = CStr(r(c))
                        If c.ColumnName.StartsWith("A012_") Then k.Kikaku = CStr(r(c))
                        If c.ColumnName.StartsWith("A014_") Then k.単位 = CStr(r(c))
                    Next
                    k.採用単価名 = rowTankaName.TankaName
                    k.単価地区 = rowTankaName.ChikuName
                    lst.Add(k)
                Next
                Return True
            Catch ex As Exception
                Trace.WriteLine(ex.ToString())
                Return False
            End Try
        End Function

        ''' <summary>Fills T110 of the DataSet with the basic prices of the unit-price table (its TableName); False when none is given or the read fails.</summary>
        Public Function Fill_KisoTanka(ByVal ds As DataSet_Hyoujyun_KisoTanka, ByVal rowTankaName As Row_TankaName) As Boolean
            If ds Is Nothing OrElse rowTankaName Is Nothing OrElse String.IsNullOrEmpty(rowTankaName.TableName) Then Return False
            Try
                ds.T110.Clear()
                Return FillFromDatabase(ds.T110, Global_Variable.CS_Hyoujyun, rowTankaName.TableName)
            Catch ex As Exception
                Trace.WriteLine(ex.ToString())
                Return False
            End Try
        End Function

    End Class

End Namespace
