Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Public Class TextCutConverter
    Implements IValueConverter


    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' The default maximum length is 100 characters, used when no usable parameter is given.
        Const len_ As Integer = 100
        Dim len As Integer = len_
        Dim step1 As String = Nothing

        Try
            If TypeOf value Is String Then
                step1 = CType(value, String)

                ' The parameter may be an Integer or a numeric string, as ConverterParameter
                ' usually supplies. For example, "20" gives a limit of 20, while an unparsable
                ' string keeps the limit at 100.
                If parameter IsNot Nothing Then
                    If TypeOf parameter Is Integer Then
                        len = CInt(parameter)
                    ElseIf TypeOf parameter Is String Then
                        Dim len2 As Integer
                        If Integer.TryParse(CType(parameter, String), len2) Then
                            len = len2
                        End If
                    End If
                End If

                ' Null or blank strings are returned unchanged.
                If String.IsNullOrWhiteSpace(step1) Then Return value

                ' A 150-character text with a limit of 100 returns its first 100 characters, and a
                ' text of exactly 100 returns the original. A negative limit makes Substring
                ' throw, and the catch then returns the original value.
                If step1.Length > len Then
                    Return step1.Substring(0, len)
                Else
                    Return value
                End If
            End If
            ' Values that are not strings pass through unchanged.
            Return value
        Catch ex As Exception
            Return value
        End Try

    End Function


    Public Function ConvertBack( ByVal value As Object,
                                 ByVal targetType As System.Type,
                                 ByVal parameter As Object,
                                 ByVal culture As System.Globalization.CultureInfo) As Object _
                                                           Implements IValueConverter.ConvertBack
        ' Because ConvertBack throws, the converter only works for one-way bindings.
        Throw New NotImplementedException
    End Function
End Class
