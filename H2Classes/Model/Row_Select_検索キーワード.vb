Namespace H2Classes.Model

    ''' <summary>
    ''' The keywords of one master search (検索キーワード): name/spec, code and unit as entered and as converted, the master
    ''' kind, level, labour-estimate date and the search mode. Name/spec, code and unit and their originals (_元) start
    ''' empty, not Nothing: the search (H2.Select.Select_ViewModel_Kensaku) trims and compares them as they come.
    ''' </summary>
    <Global.System.Serializable()>
    Partial Public Class Row_Select_検索キーワード

        Public Property コード As String = ""
        Public Property マスター区分 As String
        Public Property 物調Page As String
        Public Property 名称_規格 As String = ""
        Public Property 物調検索キーワード As String
        Public Property 経調Page As String
        Public Property 経調検索キーワード As String
        Public Property 発注者名 As String
        Public Property 単位 As String = ""
        Public Property 一覧定義名 As String
        Public Property 歩掛年月日 As Date
        Public Property 表示設定 As String
        Public Property M900 As String
        Public Property 検索モード As String
        Public Property 階層 As String
        Public Property 名称 As String
        Public Property 規格 As String
        Public Property 名称_規格_元 As String = ""
        Public Property コード_元 As String = ""
        Public Property 名称_規格_変換前 As String
        Public Property 名称_規格_検索使用文字列 As String
        ''' <summary>The price given with the keywords; Nothing when none was given (a price of 0 is a price).</summary>
        Public Property 単価 As Decimal?
        Public Property 単位_元 As String = ""
        Public Property ユーザー優先 As String

    End Class

End Namespace
