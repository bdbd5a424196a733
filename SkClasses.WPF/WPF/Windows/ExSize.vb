Imports System.Globalization

Namespace SkClasses.WPF.Windows

    ''' <summary>Sizes and positions for placing windows and text.</summary>
    Public Class ExSize

        ''' <summary>The size a text takes in the given font (device-independent units).</summary>
        Public Function MeasureString(ByVal text As String, ByVal fontSize As Double, ByVal fontFamilyName As String) As Size
            Dim ft As New FormattedText(If(text, ""), CultureInfo.CurrentUICulture, FlowDirection.LeftToRight,
                                        New Typeface(New FontFamily(fontFamilyName), FontStyles.Normal, FontWeights.Normal, FontStretches.Normal),
                                        fontSize, Brushes.Black)
            Return New Size(ft.WidthIncludingTrailingWhitespace, ft.Height)
        End Function

        ''' <summary>The centre of the owner's rectangle (its top-left corner when it has no size).</summary>
        Public Shared Function GetOwnerCenter(ByVal ownerLeft As Double, ByVal ownerTop As Double, ByVal ownerWidth As Double, ByVal ownerHeight As Double) As Point
            Return New Point(ownerLeft + ownerWidth / 2, ownerTop + ownerHeight / 2)
        End Function

    End Class

End Namespace
