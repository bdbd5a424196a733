Namespace SkClasses.WPF

    ''' <summary>The screens' holder of a web PDF viewer (kept as a field; the viewer itself is not provided here).</summary>
    Public Class PDFViewerManeger
    End Class

End Namespace
