' Part of the GrapeCity SpreadGrid stand-in: reads a column Width from XAML ("120", or "*" / "Auto", kept as NaN).
Imports System.ComponentModel
Imports System.Globalization

Namespace GrapeCity.Windows.SpreadGrid

    Public Class ColumnWidthConverter
        Inherits TypeConverter

        Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean
            Return sourceType Is GetType(String) OrElse MyBase.CanConvertFrom(context, sourceType)
        End Function

        Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As CultureInfo, value As Object) As Object
            Dim s = TryCast(value, String)
            If s IsNot Nothing Then
                s = s.Trim()
                If s.EndsWith("*") OrElse String.Equals(s, "Auto", StringComparison.OrdinalIgnoreCase) Then Return Double.NaN
                Return Double.Parse(s, CultureInfo.InvariantCulture)
            End If
            Return MyBase.ConvertFrom(context, culture, value)
        End Function

    End Class

End Namespace
