' Stand-in for Microsoft.Office.Interop.Excel: Dialog, one of Excel's built-in dialogs; none is shown here, so Show
' reports that the user cancelled.
Namespace Microsoft.Office.Interop.Excel

    Public Class Dialog

        Public Function Show(ParamArray args As Object()) As Boolean
            Return False
        End Function

    End Class

End Namespace
