Namespace H2Classes.Model

    ''' <summary>One revision record of a list definition (一覧定義履歴).</summary>
    <Global.System.Serializable()>
    Partial Public Class Row_一覧定義履歴

        ''' <summary>
        ''' Every field, 改訂年度 and 資料頁 included, is a String, so sorting or comparing them is
        ''' textual: "10" orders before "9".
        ''' </summary>
        Public Property 改訂年度 As String
        Public Property 改訂区分 As String
        Public Property 改定内容_社内 As String
        Public Property 改定内容_社外 As String
        Public Property 担当者 As String
        Public Property 資料名 As String
        Public Property 資料頁 As String
        Public Property 備考 As String
        Public Property 備考_社内 As String

    End Class

End Namespace
