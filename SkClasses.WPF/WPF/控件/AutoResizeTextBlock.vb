Imports System.Globalization

Namespace SkClasses.WPF.控件

    ''' <summary>
    ''' A TextBlock whose font shrinks (down to MinFontSize) so that its text fits the width it is given;
    ''' it grows back to the font size it was set with when there is room.
    ''' </summary>
    Public Class AutoResizeTextBlock
        Inherits TextBlock

        Public Property MinFontSize As Double = 6

        Private _baseFontSize As Double = Double.NaN

        Protected Overrides Sub OnRenderSizeChanged(ByVal sizeInfo As SizeChangedInfo)
            MyBase.OnRenderSizeChanged(sizeInfo)
            Fit(sizeInfo.NewSize.Width)
        End Sub

        Private Sub Fit(ByVal width As Double)
            If Double.IsNaN(_baseFontSize) Then _baseFontSize = FontSize
            If width <= 0 OrElse Double.IsInfinity(width) OrElse String.IsNullOrEmpty(Text) Then Return
            Dim size As Double = _baseFontSize
            Do While size > MinFontSize AndAlso TextWidth(size) > width
                size -= 0.5
            Loop
            If Math.Abs(size - FontSize) > 0.01 Then FontSize = size
        End Sub

        Private Function TextWidth(ByVal size As Double) As Double
            Dim ft As New FormattedText(Text, CultureInfo.CurrentUICulture, FlowDirection,
                                        New Typeface(FontFamily, FontStyle, FontWeight, FontStretch), size, Brushes.Black)
            Return ft.WidthIncludingTrailingWhitespace + Padding.Left + Padding.Right
        End Function

    End Class

End Namespace
