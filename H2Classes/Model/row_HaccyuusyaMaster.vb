Namespace H2Classes.Model

    ''' <summary>One orderer master (発注者マスター): the orderer and the rules it gives (labour-estimate year, calculation settings, overhead classification, unit-price tables, report pattern).</summary>
    <Global.System.Serializable()>
    Partial Public Class row_HaccyuusyaMaster
        Inherits Row_Select_Base

        Public Property KeisanSetteiRule As String
        Public Property パラメータセンタ設定 As String
        Public Property KeihiKubunRule As String
        Public Property 帳票パターン_ルール As String
        Public Property 表示設定 As String
        Public Property 施工パッケージ設定 As String
        Public Property KeisanSetteiHyoujyunUser As String
        Public Property Comments_KeisanSettei As String
        Public Property 表示設定_ルール As String
        Public Property 歩掛年度 As String
        Public Property 歩掛年度ルール As String
        Public Property 歩掛年月ルール As String
        Public Property Comments_BugakariNengetu As String
        Public Property Comments_KeihiKubun As String
        Public Property Comments_CyouhyouPattern As String
        Public Property Comments_TankaSyousaiSettei As String
        Public Property 部局名 As String
        Public Property 単価パターン名称_設計書保存用 As String
        Public Property 単価パターン更新日_設計書保存用 As Date
        Public Property 発注者名_施工Ｐ様式 As String
        Public Property 発注者名_施工Ｐ計算 As String
        Public Property 発注者名_発注データ As String
        Public Property 工事情報_発注者名 As String
        Public Property PDF読込定義_標準ユーザー As String
        Public Property PDF読込定義_名称 As String
        Public Property PDF読込定義_ID As String
        Public Property 事業区分_L023 As String
        Public Property 事業区分_L024 As String
        Public Property 地区コード As String
        Public Property 基準優先順 As String
        Public Property 表示するフラグ As String
        Public Property 経費区分_絞込キーワード_ルール As String
        Public Property 基準_単価名 As String
        Public Property Kiso01TankaKijyunTable As String
        Public Property Kiso01TankaName As String
        Public Property Kiso02TankaKijyunTable As String
        Public Property Kiso02TankaName As String
        Public Property Kiso03TankaKijyunTable As String
        Public Property Kiso03TankaName As String
        Public Property Kiso04TankaKijyunTable As String
        Public Property Kiso04TankaName As String
        Public Property Kiso05TankaKijyunTable As String
        Public Property Kiso05TankaName As String
        Public Property Kiso06TankaKijyunTable As String
        Public Property Kiso06TankaName As String
        Public Property Kiso07TankaKijyunTable As String
        Public Property Kiso07TankaName As String
        Public Property Kiso08TankaKijyunTable As String
        Public Property Kiso08TankaName As String
        Public Property Kiso09TankaKijyunTable As String
        Public Property Kiso09TankaName As String
        Public Property Kiso10TankaKijyunTable As String
        Public Property Kiso10TankaName As String
        Public Property Kiso11TankaKijyunTable As String
        Public Property Kiso11TankaName As String
        Public Property Kiso12TankaKijyunTable As String
        Public Property Kiso12TankaName As String
        Public Property Kiso13TankaKijyunTable As String
        Public Property Kiso13TankaName As String
        Public Property Kiso14TankaKijyunTable As String
        Public Property Kiso14TankaName As String
        Public Property Kiso15TankaKijyunTable As String
        Public Property Kiso15TankaName As String
        Public Property Kiso16TankaKijyunTable As String
        Public Property Kiso16TankaName As String
        Public Property Kiso17TankaKijyunTable As String
        Public Property Kiso17TankaName As String
        Public Property Kiso18TankaKijyunTable As String
        Public Property Kiso18TankaName As String
        Public Property Kiso19TankaKijyunTable As String
        Public Property Kiso19TankaName As String
        Public Property Kiso20TankaKijyunTable As String
        Public Property Kiso20TankaName As String
        Public Property Sonryou01TankaKijyunTable As String
        Public Property Sonryou01TankaName As String
        Public Property Sonryou02TankaKijyunTable As String
        Public Property Sonryou02TankaName As String
        Public Property Sonryou03TankaKijyunTable As String
        Public Property Sonryou03TankaName As String
        Public Property Sonryou04TankaKijyunTable As String
        Public Property Sonryou04TankaName As String
        Public Property Sonryou05TankaKijyunTable As String
        Public Property Sonryou05TankaName As String
        Public Property Sonryou06TankaKijyunTable As String
        Public Property Sonryou06TankaName As String
        Public Property Sonryou07TankaKijyunTable As String
        Public Property Sonryou07TankaName As String
        Public Property Sonryou08TankaKijyunTable As String
        Public Property Sonryou08TankaName As String
        Public Property Sonryou09TankaKijyunTable As String
        Public Property Sonryou09TankaName As String
        Public Property Sonryou10TankaKijyunTable As String
        Public Property Sonryou10TankaName As String
        Public Property 単価パターンID As String
        Public Property TankaChikuName1 As String
        Public Property TankaChikuName2 As String
        Public Property 明細表示する As String
        Public Property KeisanSetteiID As String
        Public Property KeisanSetteiName As String
        Public Property KeihiKubunKaisouHyoujyunUser As String
        Public Property KeihiKubunKaisouID As String
        Public Property KeihiKubunKubun As String
        Public Property KeihiKubunHyoujyunUser As String
        Public Property KeihiKubunType As String
        Public Property KeihiKubunName As String
        Public Property KeihiKubunID As String
        Public Property 帳票パターン_標準ユーザー As String
        Public Property 帳票パターン_ID As String
        Public Property 帳票パターン_名称 As String
        Public Property 地区_マスター表示用文字 As String

        ''' <summary>The calculation-settings master chosen for the orderer (KeisanSetteiID ...), with its rule (keywords that narrow the picker).</summary>
        Public Function get計算設定() As Row_KeisanSetteiMaster
            Return New Row_KeisanSetteiMaster With {.ID = KeisanSetteiID, .Name = KeisanSetteiName, .HyoujyunUser = KeisanSetteiHyoujyunUser, .Rule = KeisanSetteiRule, .Comments = Comments_KeisanSettei}
        End Function

        ''' <summary>The overhead-classification master chosen for the orderer (KeihiKubunID ...), with its rule (keywords that narrow the picker).</summary>
        Public Function get経費区分() As Row_KeihikubunMaster
            Return New Row_KeihikubunMaster With {.Kaisou_HyoujyunUser = KeihiKubunKaisouHyoujyunUser, .Kaisou_ID = KeihiKubunKaisouID, .Kubun = KeihiKubunKubun,
                                                  .HyoujyunUser = KeihiKubunHyoujyunUser, .Type = KeihiKubunType, .Name = KeihiKubunName, .ID = KeihiKubunID,
                                                  .Rule = KeihiKubunRule, .KeyWord = 経費区分_絞込キーワード_ルール, .Comments = Comments_KeihiKubun}
        End Function

        ''' <summary>The report pattern chosen for the orderer (帳票パターン_ID ...), with its rule.</summary>
        Public Function get帳票パターン() As Row_CyouhyouPatternMaster
            Return New Row_CyouhyouPatternMaster With {.ID = 帳票パターン_ID, .Name = 帳票パターン_名称, .HyoujyunUser = 帳票パターン_標準ユーザー, .Rule = 帳票パターン_ルール, .Comments = Comments_CyouhyouPattern}
        End Function

        ''' <summary>The unit-price name of the reference rank (基準優先順, 1-20), or 基準_単価名 when no rank is set.</summary>
        Public Function get基準_単価名() As String
            Dim rank As Integer
            If Integer.TryParse(基準優先順, rank) AndAlso rank >= 1 AndAlso rank <= 20 Then
                Return CStr(CallByName(Me, "Kiso" & rank.ToString("00") & "TankaName", CallType.Get))
            End If
            Return 基準_単価名
        End Function

        ''' <summary>The price tables of the orderer by rank, as "基準テーブル:単価名" (basic prices 1-20).</summary>
        Public Function Get基礎単価設定() As Dictionary(Of Integer, String)
            Dim dic As New Dictionary(Of Integer, String)
            For i As Integer = 1 To 20
                Dim t As String = CStr(CallByName(Me, "Kiso" & i.ToString("00") & "TankaKijyunTable", CallType.Get))
                Dim n As String = CStr(CallByName(Me, "Kiso" & i.ToString("00") & "TankaName", CallType.Get))
                dic(i) = If(String.IsNullOrEmpty(t) AndAlso String.IsNullOrEmpty(n), "", t & ":" & n)
            Next
            Return dic
        End Function

        ''' <summary>The 基準テーブル of the basic prices of the reference rank (基準優先順 1-20, else rank 1).</summary>
        Public Function get基準_TankaKijyunTable() As String
            Dim rank As Integer
            If Not Integer.TryParse(基準優先順, rank) OrElse rank < 1 OrElse rank > 20 Then rank = 1
            Return CStr(CallByName(Me, "Kiso" & rank.ToString("00") & "TankaKijyunTable", CallType.Get))
        End Function

        ''' <summary>
        ''' The unit-price kind (単価種類No) of the unit-price table of the reference rank (基準優先順, else rank 1) in the list of
        ''' unit-price names; 0 when the rank names no table in the list. 002's and 004's region pickers list that kind's regions.
        ''' </summary>
        Public Function get基準_単価種類No() As Integer
            Dim table As String = get基準_TankaKijyunTable()
            Dim hit As Row_TankaName = New H2Classes.ViewModel.ViewModel_Tanka()._lstTankaName.FirstOrDefault(Function(n) Not String.IsNullOrEmpty(table) AndAlso n.TankaKijyunTable = table)
            Return If(hit Is Nothing, 0, hit.TankaSyuruiNo)
        End Function

        ''' <summary>
        ''' The price class (単価区分, e.g. 土木) of the unit-price table of the reference rank (基準優先順) at the unit-price
        ''' month (yyyyMM): of the tables of the list of unit-price names with that 基準テーブル, the one of that month,
        ''' else the newest before it, else the newest. "" when the rank names no table in the list.
        ''' </summary>
        Public Function get基準_採用単価区分(ByVal int単価適用日 As Integer) As String
            Dim table As String = get基準_TankaKijyunTable()
            If String.IsNullOrEmpty(table) Then Return ""
            Dim lst = New H2Classes.ViewModel.ViewModel_Tanka()._lstTankaName.Where(Function(n) n.TankaKijyunTable = table).ToList()
            Dim hit As Row_TankaName = lst.FirstOrDefault(Function(n) n.TableName_年月 = int単価適用日)
            If hit Is Nothing Then hit = lst.Where(Function(n) n.TableName_年月 <= int単価適用日).OrderByDescending(Function(n) n.TableName_年月).FirstOrDefault()
            If hit Is Nothing Then hit = lst.OrderByDescending(Function(n) n.TableName_年月).FirstOrDefault()
            Return If(hit Is Nothing, "", If(hit.TableName_単価区分_文字, ""))
        End Function

    End Class

End Namespace
