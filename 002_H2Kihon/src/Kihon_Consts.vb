''' <summary>
''' Program kinds (製品区分, SkProtection_GI.ProKubu) the basic settings tell apart. Written from its user
''' (Kihon_ViewModel.JidoYomikomi update表示設定: the kind whose display setting becomes "IPH土木" / "IPH建築"),
''' numbered as H2Classes ViewModel_Path.getsystem_OEM_name names the kinds (10 = IPH積算システム).
''' </summary>
Friend Enum PK As Integer
    KIHONPACK_民間土木 = 10
End Enum

''' <summary>
''' The unit-price kinds (単価種類No, Row_TankaSyurui.TankaSyuruiNo) the basic settings look for among an
''' estimate's ranked tables, found by name in the kind list Application.Current.Properties("lst_tankasyurui"):
''' 基礎 the basic unit prices (基本単価, as 006 names the kind), 共通仮設 the kind named for common temporary
''' works. -1 (no kind, as in an unset row) when the list has no such kind. Written from its users (Kihon_ViewModel.JidoYomikomi get単価適用日 / get地区名 /
''' get単価適用日文字_労務単価名取得).
''' </summary>
Friend Module TankaSyuruiNo

    Private Function 種類No(ByVal match As Func(Of H2Classes.Model.Row_TankaSyurui, Boolean)) As Integer
        Dim r As H2Classes.Model.Row_TankaSyurui = New H2Classes.ViewModel.ViewModel_Tanka()._lstTankaSyurui.FirstOrDefault(match)
        Return If(r Is Nothing, -1, r.TankaSyuruiNo)
    End Function

    Friend ReadOnly Property 基礎 As Integer
        Get
            Return 種類No(Function(s) s.TankaSyuruiName = "基本単価")
        End Get
    End Property

    Friend ReadOnly Property 共通仮設 As Integer
        Get
            Return 種類No(Function(s) s.TankaSyuruiName IsNot Nothing AndAlso s.TankaSyuruiName.Contains("共通仮設"))
        End Get
    End Property

End Module
