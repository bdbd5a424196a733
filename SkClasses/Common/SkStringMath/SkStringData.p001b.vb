Namespace SkClasses.Common.SkStringMath

    ''' <summary>The text helper part 001 (H2.Innsatu) calls on SkStringData when it prints calculation formulas.</summary>
    Partial Public Class SkStringData

        ''' <summary>
        ''' Removes from str the part that starts at strMarker and ends with strEndMark (included; to the end of
        ''' the text when no end mark follows). The same rule as SkStringMath.Function_String("取り消し", ...).
        ''' </summary>
        Public Function 取り消し(ByVal str As String, ByVal strMarker As String, ByVal strEndMark As String) As String
            Return New SkStringMath().Function_String("取り消し", New String() {str, strMarker, strEndMark})
        End Function

    End Class

End Namespace
