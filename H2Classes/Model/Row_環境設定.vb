Namespace H2Classes.Model

    ''' <summary>
    ''' The environment settings (環境設定) of the program: INI-style values kept in T330 (DataSet_Gakusyu) as rows
    ''' of 領域区分 2, Form "INI", one per key (A001_KeyName = the property name, M010_値 = the value).
    ''' </summary>
    <Global.System.Serializable()>
    Public Class Row_環境設定

        ' Written on estimate forms (出力 = the company answering).
        Public Property 出力会社名 As String = ""
        Public Property 出力住所 As String = ""
        Public Property 出力氏名 As String = ""
        Public Property 出力TEL As String = ""
        Public Property 出力FAX As String = ""
        Public Property 出力回答者氏名 As String = ""
        ''' <summary>The settings of the automatic estimate reading (a 施工パッケージ設定 save value).</summary>
        Public Property 設計書自動読込設定 As String = ""
        ''' <summary>The system-level parameter-centre settings (JSON).</summary>
        Public Property パラメータセンタ設定 As String = ""
        Public Property IH_PDFYomikomiValueVisble As String = ""
        Public Property 自動読込後自動経費遷移 As String = ""
        Public Property 基本入力設計書読込表示 As String = ""
        ''' <summary>The address of the maker's user page (マイページ): a format with {0} = page number, {1} = sub page.</summary>
        Public Property MyPageアドレス As String = ""

    End Class

End Namespace
