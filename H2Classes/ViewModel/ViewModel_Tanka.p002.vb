Imports H2Classes.Model

Namespace H2Classes.ViewModel

    Partial Public Class ViewModel_Tanka

        ''' <summary>
        ''' Reads one ranked unit-price setting of an orderer master ("基準テーブル:単価名", optionally followed by
        ''' ":採用:地区:適用年月"): the unit-price kind of the table, the price name and the 採用 / 地区 / 適用年月
        ''' rules. strComments gets "_lstTankaNameに無い" when the table is not among the known unit-price tables
        ''' (its kind then stays 0). False when the setting holds no table before a ":". Written from its callers
        ''' (002 Kihon_ViewModel.FromMaster SetCollection_HaccyuusyaMaster_To_TankaSyousaiSettei_Sub, .HaccyuusyaMasterCheck Check_HaccyuusyaMaster_…).
        ''' </summary>
        Public Function Get_HaccyuusyaMaster_Tanka(ByRef intTankaSyuruiNo As Integer, ByRef strTankaName As String, ByRef strComments As String,
                                                   ByRef strSaiyou As String, ByRef strChiku As String, ByRef strTekiyouNengetu As String,
                                                   ByVal strSettei As String) As Boolean
            If String.IsNullOrEmpty(strSettei) OrElse strSettei.IndexOf(":"c) <= 0 Then Return False
            Dim parts As String() = strSettei.Split(":"c)
            Dim strTable As String = parts(0)
            strTankaName = parts(1)
            strSaiyou = If(parts.Length > 2, parts(2), "")
            strChiku = If(parts.Length > 3, parts(3), "")
            strTekiyouNengetu = If(parts.Length > 4, parts(4), "")
            strComments = ""
            intTankaSyuruiNo = 0
            Dim n As Row_TankaName = _lstTankaName.FirstOrDefault(Function(x) x.TankaKijyunTable = strTable)
            If n Is Nothing Then
                strComments = "_lstTankaNameに無い"
            Else
                intTankaSyuruiNo = n.TankaSyuruiNo
            End If
            Return True
        End Function

    End Class

End Namespace
