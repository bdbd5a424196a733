Imports H2Classes.Model
Imports SkClasses.WPF.Collections

Namespace H2Classes.ViewModel

    ''' <summary>
    ''' The unit-price detail settings (単価詳細設定) of an orderer: its ranked basic-price (基礎 1-20)
    ''' and rental-price (損料 1-10) tables as rows of row_単価詳細設定. Rows are made as part 002's
    ''' H2.Kihon.Kihon_ViewModel_単価詳細設定 makes them from "基準テーブル:単価名" texts (which wraps
    ''' this class for the orderer master): Order = rank, the table's month and region from its name
    ''' (X_yyyymm_xxRR), the unit-price kind from the list of unit-price names, else the list of kinds, else 2.
    ''' </summary>
    Public Class Kihon_ViewModel_単価詳細設定

        Public _clt単価詳細設定_基礎 As New ItemPropertyChangedObservableCollection(Of row_単価詳細設定)
        Public _clt単価詳細設定_損料 As New ItemPropertyChangedObservableCollection(Of row_単価詳細設定)

        Public Property lstTankaName As List(Of Row_TankaName)
        Public Property lstTankaSyurui As List(Of Row_TankaSyurui)

        Private Function Tanka() As ViewModel_Tanka
            If lstTankaName Is Nothing OrElse lstTankaSyurui Is Nothing Then
                Dim vm As New ViewModel_Tanka
                If lstTankaName Is Nothing Then lstTankaName = vm._lstTankaName
                If lstTankaSyurui Is Nothing Then lstTankaSyurui = vm._lstTankaSyurui
            End If
            Return New ViewModel_Tanka(lstTankaName, lstTankaSyurui)
        End Function

        ''' <summary>
        ''' Rebuilds both collections from the orderer's ranked tables. True when they differ from
        ''' what they held before.
        ''' </summary>
        Public Function get_clt単価詳細設定_From発注者マスター(ByVal selected発注者マスター As row_HaccyuusyaMaster) As Boolean
            If selected発注者マスター Is Nothing Then Return False
            Dim before As String = Describe(_clt単価詳細設定_基礎) & vbLf & Describe(_clt単価詳細設定_損料)
            Dim vm As ViewModel_Tanka = Tanka()
            _clt単価詳細設定_基礎.Clear()
            For i As Integer = 1 To 20
                Dim row As row_単価詳細設定 = Make_row(vm, i, CStr(CallByName(selected発注者マスター, "Kiso" & i.ToString("00") & "TankaKijyunTable", CallType.Get)),
                                                    CStr(CallByName(selected発注者マスター, "Kiso" & i.ToString("00") & "TankaName", CallType.Get)))
                If row IsNot Nothing Then _clt単価詳細設定_基礎.Add(row)
            Next
            _clt単価詳細設定_損料.Clear()
            For i As Integer = 1 To 10
                Dim row As row_単価詳細設定 = Make_row(vm, i, CStr(CallByName(selected発注者マスター, "Sonryou" & i.ToString("00") & "TankaKijyunTable", CallType.Get)),
                                                    CStr(CallByName(selected発注者マスター, "Sonryou" & i.ToString("00") & "TankaName", CallType.Get)))
                If row IsNot Nothing Then _clt単価詳細設定_損料.Add(row)
            Next
            Return before <> Describe(_clt単価詳細設定_基礎) & vbLf & Describe(_clt単価詳細設定_損料)
        End Function

        Private Shared Function Describe(ByVal clt As IEnumerable(Of row_単価詳細設定)) As String
            Return String.Join(vbTab, clt.Select(Function(r) r.Order.ToString() & ":" & r.TankaKijyunTable & ":" & r.TankaName))
        End Function

        ''' <summary>A row for rank intOrder, or Nothing when no table is set for it.</summary>
        Public Function Make_row(ByVal vm As ViewModel_Tanka, ByVal intOrder As Integer, ByVal strTable As String, ByVal strName As String) As row_単価詳細設定
            If String.IsNullOrEmpty(strTable) Then Return Nothing
            Dim r As New row_単価詳細設定 With {.Order = intOrder, .TankaKijyunTable = strTable, .TankaName = If(strName, "")}
            If r.TankaName = "設定しない" Then r.Comments = "単価名が設定されていません"
            Dim parts As String() = strTable.Split("_"c)
            If parts.Length > 2 Then
                Dim nengetu As Integer
                r.TekiyouNengetu = If(Integer.TryParse(parts(1), nengetu), nengetu, 0).ToString()
                If parts(2).Length > 2 Then r.Chiku = parts(2).Substring(2)
            End If
            Dim n As Row_TankaName = vm._lstTankaName.FirstOrDefault(Function(x) x.TankaKijyunTable = strTable)
            If n IsNot Nothing Then
                r.TankaSyuruiNo = n.TankaSyuruiNo
            Else
                Dim s As Row_TankaSyurui = Nothing
                r.TankaSyuruiNo = If(vm.GetRow_TankaSyurui_From_TankaTable(s, vm._lstTankaSyurui, strTable), s.TankaSyuruiNo, "2")
            End If
            Return r
        End Function

    End Class

End Namespace
