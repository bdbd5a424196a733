Namespace SkClasses.Common.Xml

    ''' <summary>
    ''' Lists to XML text and back (Read / Write) and to encrypted files (Load / Save): part 003's
    ''' DORVEVIA.Maintenance.Xml.SkXmlSerializer under the library's name; SkClasses.vbproj compiles that file here.
    ''' </summary>
    Public Class SkXmlSerializer
        Inherits Global.DORVEVIA.Maintenance.Xml.SkXmlSerializer

        Public Sub New(ByVal className As String, ByVal productName As String, ByVal optionName As String)
            MyBase.New(className, productName, optionName)
        End Sub

    End Class

End Namespace
