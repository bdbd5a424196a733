Imports System.Globalization

''' <summary>
''' Icon of the 区分 column of the table list (H2_Insatu_ViewModel.SentakuSyuturyoku): the cell value names the
''' row kind ("アイコン=…" / "明細種類=…", read as by MyConverter_KubunImage) and the icon is that kind's 32 px image,
''' looked up as 006's MyImageConverter does. No value or no image gives Nothing.
''' </summary>
Public Class MyImageConverter
    Implements GrapeCity.Windows.SpreadGrid.IImageSourceConverter

    Public Function GetImageSource(value As Object) As System.Windows.Media.ImageSource Implements GrapeCity.Windows.SpreadGrid.IImageSourceConverter.GetImageSource
        Try
            If value Is Nothing Then Return Nothing
            Dim kind As Object = New MyConverter_KubunImage().Convert(value, GetType(String), Nothing, CultureInfo.CurrentCulture)
            If kind Is Nothing Then Return Nothing
            Dim r As New H2Classes.WPF.Design.ResourceManager()
            Return r.CreateBitmapSource(kind.ToString & "_32px")
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Class
