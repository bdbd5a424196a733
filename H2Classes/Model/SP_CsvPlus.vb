Namespace H2Classes.Model

    ''' <summary>One extra CSV item of a construction-package condition (施工パッケージ CsvPlus).</summary>
    <Global.System.Serializable()>
    Partial Public Class SP_CsvPlus

        Public Property 単価表コード As String
        Public Property 単価表名 As String
        Public Property 表示順 As String
        ''' <summary>
        ''' List順 is Object while 表示順 is a String, so ordering by either needs a conversion, and the
        ''' runtime type of List順 is whatever its filler stored.
        ''' </summary>
        Public Property List順 As Object
        Public Property 基準項目名 As String
        Public Property 基準項目名パス As String
        Public Property 条件番号 As String
        ''' <summary>
        ''' 判定式 and パラメータ are held as text only; nothing here evaluates them.
        ''' </summary>
        Public Property 判定式 As String
        Public Property パラメータ As String
        Public Property 表示項目名 As String
        Public Property No As String
        Public Property 基準明細コード As String
        Public Property 置換明細コード As String
        Public Property 一覧定義 As String
        Public Property 一覧定義_選択列 As String

    End Class

End Namespace
