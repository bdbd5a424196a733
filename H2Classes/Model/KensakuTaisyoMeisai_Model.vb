Namespace H2Classes.Model

    ''' <summary>One detail that a master search looks through (検索対象明細): its hierarchy numbers, codes A001-A014, name, spec, unit, price and the PDF-side values it is compared with.</summary>
    <Global.System.Serializable()>
    Partial Public Class KensakuTaisyoMeisai_Model

        Public Property A010 As String
        Public Property A001 As String
        Public Property M900 As String
        Public Property A006 As String
        Public Property A007 As String
        Public Property A008 As String
        Public Property DicItiran As String
        Public Property A011 As String
        Public Property A014 As String
        Public Property L002 As Integer
        Public Property pdfコード As String
        Public Property L001 As Integer
        Public Property 階層名 As String
        Public Property 名称 As String
        Public Property 規格 As String
        Public Property 単位 As String
        Public Property システムコード As String
        Public Property 備考 As String
        Public Property 発注者コード As String
        Public Property pdf名称 As String
        Public Property pdf規格 As String
        Public Property pdf単位 As String
        Public Property 単位_org As String
        Public Property 単価 As Decimal
        Public Property ポイント As String
        Public Property L003 As Integer
        Public Property 条件 As String
        Public Property L000 As Integer

    End Class

End Namespace
