Imports System.Globalization
Imports System.Windows.Data

''' <summary>
''' The text a ParameterStringBuilder setting shows in its cell (Kihon_View_SekoPackageSettei_UC
''' ParameterStringBuilderDataTemplate, bound to the row's 設定値): the value as it stands, "" for none.
''' </summary>
Public Class ConvHostParameterTextBlockString
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If value Is Nothing Then Return ""
        Return value.ToString()
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Binding.DoNothing
    End Function

End Class
