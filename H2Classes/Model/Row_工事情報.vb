Namespace H2Classes.Model

    ''' <summary>One item of the construction information (工事情報) of a design document.</summary>
    <Global.System.Serializable()>
    Partial Public Class Row_工事情報

        ''' <summary>
        ''' Every field is a String, 項目値 included, whatever 工事情報_DataType names. Turning the value
        ''' into a number or date is left to the caller, and 座標 is kept unparsed as well.
        ''' </summary>
        Public Property 工事情報_項目名 As String
        Public Property 工事情報_項目値 As String
        Public Property 工事情報_項目分類 As String
        Public Property 工事情報_フィールド名 As String
        Public Property 工事情報_表示 As String
        Public Property 工事情報_座標 As String
        Public Property 工事情報_項目_パターンID As String
        Public Property 工事情報_項目_定義ID As String
        Public Property 工事情報_DataType As String

    End Class

End Namespace
