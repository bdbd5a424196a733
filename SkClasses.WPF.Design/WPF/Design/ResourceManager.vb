Imports System.Reflection
Imports System.Resources

Namespace SkClasses.WPF.Design

    ''' <summary>
    ''' Images of a design library by name: the files the library carries as WPF resources under Images/
    ''' (name.png, .bmp, .ico, .gif or .jpg, the name compared without case). A name the library does not
    ''' carry gives Nothing.
    ''' </summary>
    Public Class ResourceManager

        Private Shared ReadOnly _extensions As String() = {".png", ".bmp", ".ico", ".gif", ".jpg"}

        ''' <summary>The assembly whose images are looked up.</summary>
        Protected Overridable ReadOnly Property ResourceAssembly As Assembly
            Get
                Return GetType(ResourceManager).Assembly
            End Get
        End Property

        Private Function ResourceKeys() As HashSet(Of String)
            Dim keys As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Dim asm = ResourceAssembly
            Using s = asm.GetManifestResourceStream(asm.GetName.Name & ".g.resources")
                If s Is Nothing Then Return keys
                Using r As New ResourceReader(s)
                    For Each entry As DictionaryEntry In r
                        keys.Add(CStr(entry.Key))
                    Next
                End Using
            End Using
            Return keys
        End Function

        Public Function CreateBitmapSource(ByVal strResourceName As String) As ImageSource
            If String.IsNullOrEmpty(strResourceName) Then Return Nothing
            Dim keys = ResourceKeys()
            For Each ext In _extensions
                Dim key As String = "images/" & strResourceName.ToLowerInvariant & ext
                If keys.Contains(key) Then
                    Dim uri As New Uri("pack://application:,,,/" & ResourceAssembly.GetName.Name & ";component/" & key, UriKind.Absolute)
                    Return BitmapFrame.Create(uri)
                End If
            Next
            Return Nothing
        End Function

    End Class

    ''' <summary>The design data source the screens declare in their resources (d:IsDataSource); it holds no data of its own.</summary>
    Public Class XML_WPF_Design
    End Class

End Namespace
