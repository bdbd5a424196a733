Namespace H2Classes.Model

    ''' <summary>
    ''' A design document's title record (T030) as the settings screens and the master lists use it:
    ''' its design number (設計書No), the estimate in focus (積算ID) and the T030 fields under T030_* names.
    ''' </summary>
    <Global.System.Serializable()>
    Public Class Row_T030_設計書
        Inherits Row_Select_Base

        ''' <summary>
        ''' 設計書No is an Integer kept beside the inherited String ID; nothing in this class copies
        ''' one into the other, so a caller that needs both must set both.
        ''' </summary>
        Public Property 設計書No As Integer
        Public Property 積算ID As Integer
        Public Property 更新日 As Date
        Public Property T030_A008_初期値名称 As String
        Public Property T030_A020_事業名 As String
        Public Property T030_A021_工事名1 As String
        Public Property T030_A022_工事名2 As String
        Public Property T030_A023_工事場所1 As String
        Public Property T030_A024_工事場所2 As String
        Public Property T030_A025_発注者名 As String
        Public Property T030_A026_事業者名 As String
        Public Property T030_A027_暗証番号_データ読込 As String
        Public Property T030_A028_暗証番号_データ更新 As String
        Public Property T030_A029_設計者名 As String
        Public Property T030_A030_設計書番号 As String
        Public Property T030_A031_工事区分 As String
        Public Property T030_A032_路線名 As String
        Public Property T030_A033_代理人 As String
        Public Property T030_A035_積算表示 As String
        ''' <summary>
        ''' These dates are not nullable, so a date never set reads as the default Date value
        ''' (Date.MinValue), not Nothing; check for that value to tell an empty date.
        ''' </summary>
        Public Property T030_D010_事業年度 As Date
        Public Property T030_D011_起工年度 As Date
        Public Property T030_D012_工期開始 As Date
        Public Property T030_D013_工期終了 As Date
        Public Property T030_D014_設計日 As Date
        Public Property T030_D018_入札日 As Date
        Public Property T030_I012_入力支援モード As Integer
        Public Property T030_I014_経費算定方法 As Integer
        Public Property T030_L001_初期値設定_元設計書No As Integer
        Public Property T030_L013_ﾘﾝｸ設計書ID As Integer
        Public Property T030_M010_備考_表紙 As String
        Public Property T030_M011_備考 As String
        Public Property T030_M014_リンク設計書path As String
        Public Property T030_M015_HoukokuSumi As String
        ''' <summary>
        ''' Starts as an empty dictionary, so items can be added at once; no code in this class
        ''' fills it from the raw T030_M015 text or writes it back.
        ''' </summary>
        Public Property T030_M015_dic追加項目 As New Dictionary(Of String, String)
        Public Property T030_M015_帳票パターン_ID As String
        Public Property T030_M015_発注者名_施工Ｐ様式 As String
        Public Property T030_M015_発注者名_施工Ｐ計算 As String
        Public Property T030_M015_発注者名_発注データ As String
        Public Property T030_M900_PDF読込定義ID As String
        Public Property T030_M900_PDF読込定義_標準ユーザー As String
        Public Property T030_M900_PDF読込定義名称 As String
        Public Property T030_M900_パラメータセンタ設定 As String
        Public Property T030_M900_事業区分_L023 As String
        Public Property T030_M900_事業区分_L024 As String
        Public Property T030_M900_絞込キーワード As String
        Public Property T030_M900_自動読込ファイル_自動 As String
        Public Property T030_M900_自動読込基本情報 As String
        Public Property T030_M900_自動読込定義ID_自動 As String
        Public Property T030_M900_自動読込歩掛年月 As String
        Public Property T030_M900_表示設定 As String
        Public Property T030_M900_表示設定_手動更新 As String
        ''' <summary>
        ''' A Decimal that defaults to 0, so an unset value cannot be told from a value of 0.
        ''' </summary>
        Public Property T030_O020_単価詳細設定_週休補正 As Decimal

        ''' <summary>The raw M015 text (its items are the T030_M015_* properties).</summary>
        Public Property T030_M015 As String

        ''' <summary>The titles of the estimates by index (0-3).</summary>
        Public Property 積算タイトル As New Dictionary(Of Integer, String)

        ''' <summary>
        ''' Checks for the key first, so an index never stored, such as 4 or -1, gives "" instead of
        ''' the KeyNotFoundException the Dictionary indexer throws; with titles stored only at 0 and
        ''' 1, get積算タイトル(2) returns "".
        ''' </summary>
        Public Function get積算タイトル(ByVal index As Integer) As String
            Return If(積算タイトル.ContainsKey(index), 積算タイトル(index), "")
        End Function

        ''' <summary>The report pattern the document names (M015 帳票パターン_ID).</summary>
        Public Function get帳票パターン() As Row_CyouhyouPatternMaster
            ' Each call builds a new object holding only the ID from the M015 item; the name,
            ' hierarchy and every other inherited field keep their defaults, and a Nothing ID
            ' gives a pattern whose ID is Nothing.
            Return New Row_CyouhyouPatternMaster With {.ID = T030_M015_帳票パターン_ID}
        End Function

    End Class

End Namespace
