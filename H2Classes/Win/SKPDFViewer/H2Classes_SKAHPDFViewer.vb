Namespace H2Classes.Win.SKPDFViewer

    ''' <summary>The PDF viewer of the H2 programs: SKAHPDFViewer with the program kind and the start mode ("Insatu", "InsatuPrint") it runs for.</summary>
    Public Class H2Classes_SKAHPDFViewer
        Inherits SkClasses.Win.SKAHPDFViewer

        ''' <summary>The program kind (Global_Variable.Program_Kubu) as text.</summary>
        Public Property ProKubun As String = ""
        ''' <summary>What the viewer was opened for: "Insatu" (preview) or "InsatuPrint" (print).</summary>
        Public Property KidoMode As String = ""

    End Class

End Namespace
