' Stand-in for GrapeCity SpreadGrid for WPF: the reading of a grid layout document (GcSpreadGrid.DocumentUri, an
' .sgxml file). The stand-in reads a plain layout: a root element holding one Column element per grid column, with
' the attributes Name, Header, Binding (the property path of the row's item) and Width, e.g.
' <SpreadGrid><Column Name="名称" Header="名称" Binding="Name" Width="300" /></SpreadGrid>.
' The document is a resource of an assembly ("/Assembly;component/Views/X.sgxml") or a file.
Imports System.Xml.Linq

Namespace GrapeCity.Windows.SpreadGrid

    Friend NotInheritable Class SpreadGridLayoutDocument

        Private Sub New()
        End Sub

        ' Replaces the grid's columns by the layout's columns.
        Public Shared Sub Load(grid As GcSpreadGrid, uri As Uri)
            Dim doc As XDocument
            If uri.IsAbsoluteUri AndAlso uri.IsFile Then
                doc = XDocument.Load(uri.LocalPath)
            Else
                Dim info = Application.GetResourceStream(uri)
                If info Is Nothing Then Return
                Using stream = info.Stream
                    doc = XDocument.Load(stream)
                End Using
            End If
            grid.Columns.SetCount(0)
            For Each el In doc.Root.Elements("Column")
                Dim col As New Column With {.Name = CStr(el.Attribute("Name")), .Header = CStr(el.Attribute("Header"))}
                Dim path = CStr(el.Attribute("Binding"))
                If Not String.IsNullOrEmpty(path) Then col.Binding = New Binding(path)
                Dim width = el.Attribute("Width")
                If width IsNot Nothing Then col.Width = Double.Parse(width.Value, Globalization.CultureInfo.InvariantCulture)
                grid.Columns.Add(col)
            Next
        End Sub

    End Class

End Namespace
