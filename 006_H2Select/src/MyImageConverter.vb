' Gives SpreadGrid cells an icon chosen by the detail category passed to the constructor. Any
' non-Nothing value yields the resource named category & "_32px", so "X" gives "X_32px"; Nothing
' or any error yields no image.
Imports H2Classes.WPF.PyClasses

Friend Class MyImageConverter
    Implements GrapeCity.Windows.SpreadGrid.IImageSourceConverter

    Friend Property _明細区分 As String

    Public Sub New(明細区分 As String)
        _明細区分 = 明細区分
    End Sub

    Public Function GetImageSource(value As Object) As System.Windows.Media.ImageSource Implements GrapeCity.Windows.SpreadGrid.IImageSourceConverter.GetImageSource
        Try
            If value IsNot Nothing Then
                Dim r As New H2Classes.WPF.Design.ResourceManager()
                Return r.CreateBitmapSource(_明細区分 & "_32px")
            End If
        Catch ex As Exception

        End Try

        Return Nothing

    End Function
End Class
