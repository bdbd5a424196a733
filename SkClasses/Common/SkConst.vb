Namespace SkClasses.Common

    ''' <summary>Results the load and call functions report (read unqualified where SkClasses.Common is imported).</summary>
    Public Module SkConst
        Public Const SKLOADOK As Boolean = True
        Public Const SKLOADNG As Boolean = False
    End Module

End Namespace
