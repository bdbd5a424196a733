' Value converters for WPF bindings turn byte counts into kilobyte text and ten-character version
' strings into dates, and a module turns seconds into minute and second text in Japanese units.
Imports System.Windows.Data
Imports System.Globalization

Namespace DORVEVIA.Maintenance
''' <summary>
''' 整数をファイルサイズ表記の文字列へ変更する
''' </summary>
Public Class FileSizeConverter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        ' The value is late-bound and divided by 1000, not 1024, then rounded up, so 1234567
        ' becomes 1235 and shows as "1,235kB".
        Return Format(Math.Ceiling(value / 1000), "#,#") + "kB"
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Throw New NotImplementedException
    End Function
End Class

''' <summary>
''' AttoMarkVersionを日付表記の文字列へ変更する
''' </summary>
Public Class AttoMarkVersionToDateConverter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        Dim Result As Object
        ' Only values whose text is ten characters long are converted, and the first eight
        ' characters are read as yyyyMMdd; anything else returns Nothing.
        If (value IsNot Nothing AndAlso value.ToString.Length = 10) Then
            Dim strDate As String
            ' A day of "00" is replaced with "01", so "2015030012" gives "20150301".
            If (value.Substring(6, 2) = "00") Then
                strDate = value.Substring(0, 6) & "01"
            Else
                strDate = value.Substring(0, 8)
            End If
            ' The eight digits are formatted as "2015/03/01" and parsed only if IsDate accepts
            ' them, so an impossible date leaves Result as Nothing.
            If IsDate(Format(CInt(strDate), "0000/00/00")) Then
                Result = Date.Parse(Format(CInt(strDate), "0000/00/00"))
            End If
        End If

        Return Result
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Throw New NotImplementedException
    End Function
End Class


''' <summary>
''' 値を文字列へ変換するメソッド
''' </summary>
Module stringConverter
    Public Function convNumericToTime(ByVal value As Double) As Object
        Dim dblMinute As Integer
        Dim dblSecond As Integer

        Try
            dblMinute = Math.Floor(value / 60)
            ' Assigning the Double remainder to an Integer rounds it, so 119.7 seconds gives 59.7,
            ' which rounds to 60.
            dblSecond = (value Mod 60)
            ' A rounded 60 is carried into the minutes, so 119.7 seconds becomes 2分0秒 instead of
            ' 1分60秒.
            If dblSecond = 60 Then
                dblMinute += 1
                dblSecond = 0
            End If
        Catch ex As Exception
            ' A failed conversion, such as a value too large for Integer, falls through to the
            ' empty result.
            dblMinute = 0
            dblSecond = 0
        End Try

        ' When both parts are zero or negative, the result is an empty string.
        If dblMinute > 0 Then
            Return CStr(dblMinute) & "分" & CStr(dblSecond) & "秒"
        ElseIf dblSecond > 0 Then
            Return CStr(dblSecond) & "秒"
        Else
            Return ""
        End If
    End Function

End Module
End Namespace
