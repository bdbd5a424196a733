Namespace Global.H2.PDFConv

    ''' <summary>
    ''' Stand-in for the converter of the larger program that reads ordering documents (PDF) into the basic
    ''' settings; no file of this repository holds it. The basic-settings window only asks it for the message
    ''' of an automatic-read error. It holds no read definitions, so it has no message to give: GetErrorMessage
    ''' returns "" and the callers show their own default prompt, as their code does for an empty text.
    ''' </summary>
    Public Class KihonDataConverter

        ''' <summary>The message read definition strDefinitionID gives for the error kind strErrorKind ("" when none).</summary>
        Public Function GetErrorMessage(ByVal strDefinitionID As String, ByVal strErrorKind As String) As String
            Return ""
        End Function

    End Class

End Namespace
