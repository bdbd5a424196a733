Namespace H2Classes.Model

    ''' <summary>A report-pattern master (帳票パターン, T180/T280).</summary>
    <Global.System.Serializable()>
    Public Class Row_CyouhyouPatternMaster
        Inherits Row_Select_Base


    End Class

End Namespace
