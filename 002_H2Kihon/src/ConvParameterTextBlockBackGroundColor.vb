Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows.Media

''' <summary>
''' The background of a ParameterStringBuilder setting's cell text (Kihon_View_SekoPackageSettei_UC
''' ParameterStringBuilderDataTemplate, bound to 設定値_BackGroundColor): a colour, or a colour name, as a brush;
''' no background for anything else.
''' </summary>
Public Class ConvParameterTextBlockBackGroundColor
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If TypeOf value Is Color Then Return New SolidColorBrush(DirectCast(value, Color))
        If TypeOf value Is String AndAlso Not String.IsNullOrWhiteSpace(CStr(value)) Then Return New BrushConverter().ConvertFromString(CStr(value))
        Return Nothing
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Binding.DoNothing
    End Function

End Class
