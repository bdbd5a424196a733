Namespace H2Classes.Model

    ''' <summary>One basic-unit-price hit (基礎単価): the prices found and where they come from.</summary>
    <Global.System.Serializable()>
    Public Class Row_Select_検索結果_基礎単価
        Inherits Row_Select_検索結果

        ''' <summary>
        ''' Every price here is nullable, so a hit for which no price was found keeps Nothing and a
        ''' missing price stays distinct from a price of 0.
        ''' </summary>
        Public Property 単価 As Nullable(Of Decimal)
        Public Property 単価2 As Nullable(Of Decimal)
        Public Property 物調単価 As Nullable(Of Decimal)
        Public Property 経調単価 As Nullable(Of Decimal)
        Public Property 単価の差 As String
        Public Property 単価種類 As String
        Public Property 単価年月 As String
        Public Property 単価区分 As String
        Public Property 単価地区 As String
        Public Property 採用単価名 As String
        Public Property 採用単価名2 As String
        Public Property 資料名 As String
        ''' <summary>
        ''' The page fields are text, like the 物調Page and 経調Page keywords of Row_Select_検索キーワード.
        ''' </summary>
        Public Property 物調Page As String
        Public Property 経調Page As String
        Public Property 特殊製品 As String
        Public Property 共通仮設費 As String
        Public Property 現場管理費 As String
        Public Property 一般管理費 As String
        Public Property 諸経費 As String

    End Class

End Namespace
