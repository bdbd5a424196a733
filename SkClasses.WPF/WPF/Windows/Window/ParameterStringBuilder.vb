Namespace SkClasses.WPF.Windows.Window

    ''' <summary>
    ''' A window in which a parameter string is put together; ParameterString is the string being built,
    ''' 初期値 the one it started from (so a closing handler can tell whether anything changed).
    ''' </summary>
    Public Class ParameterStringBuilder
        Inherits System.Windows.Window

        Public Property ParameterString As String = ""
        Public Property 初期値 As String = ""

    End Class

End Namespace
