Namespace H2Classes.Model

    ''' <summary>What a master search looks through (検索対象): one detail with the fields of KensakuTaisyoMeisai_Model, plus the number of its hierarchy in the hierarchy dictionary (dic階層All).</summary>
    <Global.System.Serializable()>
    Partial Public Class 検索対象
        Inherits KensakuTaisyoMeisai_Model

        ''' <summary>The key of 階層名 in dic階層All (Dictionary(Of Integer, String)).</summary>
        Public Property 階層No As Integer

    End Class

End Namespace
