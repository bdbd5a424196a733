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
                r.TankaSyuruiNo = If(vm.GetRow_TankaSyurui_From_TankaTable(s, vm._lstTankaSyurui, strTable), s.TankaSyuruiNo, 2)
            End If
            Return r
        End Function

        ''' <summary>The unit-price date (yyyyMM) the settings are for.</summary>
        Public Property selected単価適用日 As Integer

        ''' <summary>
        ''' The rule for a unit-price date: each row whose table is named "X_yyyymm_xxRR" takes the newest listed table of
        ''' the same kind X and region xxRR published by int単価適用日 (yyyyMM). With blnUpdate False the rows are only
        ''' checked. A row whose table is not listed and has no such table is marked "_lstTankaNameに無い"; a chosen table
        ''' without permission (権限) is marked "権限の無い単価：" and its name. True when it ran.
        ''' </summary>
        Public Function ルールによる単価詳細設定の更新(ByVal blnUpdate As Boolean,
                                            ByRef clt単価詳細設定_基礎 As System.Collections.ObjectModel.ObservableCollection(Of row_単価詳細設定),
                                            ByRef clt単価詳細設定_損料 As System.Collections.ObjectModel.ObservableCollection(Of row_単価詳細設定),
                                            ByVal int単価適用日 As Integer, ByVal str単価適用日_名称 As String,
                                            ByVal row歩掛年月日 As Row_歩掛年月日, ByVal str単価地区ID As String, ByVal int基準優先順 As Integer) As Boolean
            Dim vm As ViewModel_Tanka = Tanka()
            For Each clt In {clt単価詳細設定_基礎, clt単価詳細設定_損料}
                If clt Is Nothing Then Continue For
                For Each r In clt
                    ルールによる単価(vm, r, blnUpdate, int単価適用日)
                Next
            Next
            Return True
        End Function

        Private Shared Sub ルールによる単価(ByVal vm As ViewModel_Tanka, ByVal r As row_単価詳細設定, ByVal blnUpdate As Boolean, ByVal int単価適用日 As Integer)
            If String.IsNullOrEmpty(r.TankaKijyunTable) Then Return
            Dim parts As String() = r.TankaKijyunTable.Split("_"c)
            If parts.Length < 3 Then Return
            Dim kind As String = parts(0), region As String = parts(2)
            Dim found As Row_TankaName = vm._lstTankaName.Where(Function(n)
                                                                    If n.TankaKijyunTable Is Nothing Then Return False
                                                                    Dim p = n.TankaKijyunTable.Split("_"c)
                                                                    Return p.Length >= 3 AndAlso p(0) = kind AndAlso p(2) = region AndAlso
                                                                           (int単価適用日 <= 0 OrElse n.TableName_年月 <= int単価適用日)
                                                                End Function).OrderByDescending(Function(n) n.TableName_年月).FirstOrDefault()
            If found Is Nothing Then
                If Not vm._lstTankaName.Any(Function(n) n.TankaKijyunTable = r.TankaKijyunTable) Then r.Comments = "_lstTankaNameに無い"
                Return
            End If
            If Not found.権限 Then r.Comments = "権限の無い単価：" & found.TankaName
            If blnUpdate AndAlso found.TankaKijyunTable <> r.TankaKijyunTable Then
                r.TankaKijyunTable = found.TankaKijyunTable
                r.TankaName = found.TankaName
                r.TekiyouNengetu = found.TableName_年月.ToString()
                r.TankaSyuruiNo = found.TankaSyuruiNo
            End If
        End Sub

    End Class

End Namespace
