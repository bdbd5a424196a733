' Stand-in for FarPoint Spread for Windows Forms: Serializer, copies objects through XML text. The stand-in copies a
' SheetView's cells, rows and columns through an XML document of its own.
Imports System.Xml.Linq

Namespace FarPoint.Win

    Public NotInheritable Class Serializer

        Private Sub New()
        End Sub

        Public Shared Function GetObjectXml(obj As Object, name As String) As String
            Dim sv = TryCast(obj, FarPoint.Win.Spread.SheetView)
            If sv Is Nothing Then Return Nothing
            Return FarPoint.Win.Spread.SheetXml.Write(sv, name).ToString()
        End Function

        Public Shared Function LoadObjectXml(type As Type, xml As String, name As String) As Object
            If xml Is Nothing OrElse type IsNot GetType(FarPoint.Win.Spread.SheetView) Then Return Nothing
            Return FarPoint.Win.Spread.SheetXml.Read(XElement.Parse(xml))
        End Function

    End Class

End Namespace
