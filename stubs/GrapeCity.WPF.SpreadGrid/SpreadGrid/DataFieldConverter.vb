' Part of the GrapeCity SpreadGrid stand-in: turns DataField="Name" in XAML into a PropertyDataField.
Imports System.ComponentModel
Imports System.Globalization

Namespace GrapeCity.Windows.SpreadGrid

    Public Class DataFieldConverter
        Inherits TypeConverter

        Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean
            Return sourceType Is GetType(String) OrElse MyBase.CanConvertFrom(context, sourceType)
        End Function

        Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As CultureInfo, value As Object) As Object
            If TypeOf value Is String Then Return New PropertyDataField(CStr(value))
            Return MyBase.ConvertFrom(context, culture, value)
        End Function

    End Class

End Namespace
