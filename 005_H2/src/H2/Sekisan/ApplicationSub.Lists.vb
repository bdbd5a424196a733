Imports System.Collections
Imports H2Classes.Model

Namespace H2.Sekisan
    Partial Public Class ApplicationSub
        ''' <summary>
        ''' The lists of unit-price kinds and unit-price names every window shares (Sekisan_ViewModel and the
        ''' search read them); made once, kept on later (COM) calls. They are read from the list data (T400) of the
        ''' shared "dataset_sonota" (Fill_TankaLists).
        ''' </summary>
        Private Sub Application_Startup_Lists(ByVal properties As IDictionary)
            If properties("lst_tankasyurui") Is Nothing Then properties("lst_tankasyurui") = New List(Of Row_TankaSyurui)
            If properties("lst_tankaname") Is Nothing Then properties("lst_tankaname") = New List(Of Row_TankaName)
            Dim lstTankaSyurui = CType(properties("lst_tankasyurui"), List(Of Row_TankaSyurui))
            Dim lstTankaName = CType(properties("lst_tankaname"), List(Of Row_TankaName))
            If lstTankaSyurui.Count = 0 AndAlso lstTankaName.Count = 0 Then
                Fill_TankaLists(TryCast(properties("dataset_sonota"), DataSet_Sonota), TryCast(properties("protect"), SkProtection.SkProtection.SkProtection_GI), lstTankaSyurui, lstTankaName)
            End If
        End Sub

        ''' <summary>
        ''' The unit-price kinds and the unit-price tables, from the list data T400 of the その他 database:
        ''' - 名称_区分 "単価種類", in 行 order: 行 = 単価種類No, リストデータ = 単価種類名, M900 "テーブル種類" = the kind's
        '''   table kinds, "," between them (";" ends the M900 item, so a kind after one is not read);
        ''' - 名称_区分 "単価名": リストID = 基準テーブル, リストデータ = 単価名, セクション = 単価種類No, M900 "テーブル名" (the
        '''   price table of the standard database), "ファイル", "地区名", "地区コード" (県 2 and 地区 3 digits),
        '''   "単価区分" and "年月" (yyyyMM). A table is licensed (権限) when the protection's basic unit prices
        '''   (KisoTan, 13 characters: year and month, 単価区分, 県, 地区) grant every table ("9999999999999") or its
        '''   単価区分 and 地区コード.
        ''' </summary>
        Public Shared Sub Fill_TankaLists(ByVal ds As DataSet_Sonota, ByVal protect As SkProtection.SkProtection.SkProtection_GI,
                                          ByVal lstTankaSyurui As List(Of Row_TankaSyurui), ByVal lstTankaName As List(Of Row_TankaName))
            If ds Is Nothing Then Return
            Dim dm As New DataManager_Sonota(Global_Variable.CS_Sonota)
            Dim sd As New SkClasses.Common.SkStringMath.SkStringData
            Dim rows As List(Of DataSet_Sonota.T400Row) = Nothing
            If dm.GetList_T400_A000(ds, rows, "単価種類") Then
                For Each r In rows.Where(Function(x) Not x.IsL003_行Null).OrderBy(Function(x) x.L003_行)
                    lstTankaSyurui.Add(New Row_TankaSyurui With {.TankaSyuruiNo = r.L003_行,
                                                                .TankaSyuruiName = If(r.IsA010_リストデータNull, "", r.A010_リストデータ),
                                                                .TableSyurui = sd.PrmGet(r("M900_M_予備1"), "テーブル種類")})
                Next
            End If
            Dim kisoTan As String() = If(protect Is Nothing OrElse protect.KisoTan Is Nothing, New String() {}, protect.KisoTan)
            rows = Nothing
            If dm.GetList_T400_A000(ds, rows, "単価名") Then
                For Each r In rows
                    Dim prm As Object = r("M900_M_予備1")
                    Dim n As New Row_TankaName With {.TankaKijyunTable = If(r.IsA010_リストIDNull, "", r.A010_リストID),
                                                     .TankaName = If(r.IsA010_リストデータNull, "", r.A010_リストデータ),
                                                     .TankaSyuruiNo = CInt(Val(If(r.IsA001_セクションNull, "", r.A001_セクション))),
                                                     .TableName = sd.PrmGet(prm, "テーブル名"),
                                                     .FileName = sd.PrmGet(prm, "ファイル"),
                                                     .ChikuName = sd.PrmGet(prm, "地区名"),
                                                     .TableName_地区コード = sd.PrmGet(prm, "地区コード"),
                                                     .TableName_単価区分_文字 = sd.PrmGet(prm, "単価区分")}
                    Integer.TryParse(sd.PrmGet(prm, "年月"), n.TableName_年月)
                    ' The region code as 006's region picker gives it (its IDs), by which 004 names an orderer's regions.
                    n.TableName_単価区分_県_地区コード = n.TableName_地区コード
                    n.権限 = kisoTan.Any(Function(code) code IsNot Nothing AndAlso code.Length = 13 AndAlso
                                           (code = "9999999999999" OrElse code.Substring(6) = n.TableName_単価区分_文字 & n.TableName_地区コード))
                    lstTankaName.Add(n)
                Next
            End If
        End Sub
    End Class
End Namespace
