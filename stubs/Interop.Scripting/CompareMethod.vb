' Stand-in for the Microsoft Scripting Runtime (Interop.Scripting): CompareMethod, how Dictionary compares string keys.
Namespace Scripting

    Public Enum CompareMethod
        BinaryCompare = 0
        TextCompare = 1
        DatabaseCompare = 2
    End Enum

End Namespace
