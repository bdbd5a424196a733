Imports System.Globalization

Namespace SkClasses.WPF.Windows.SpreadGrid

    ''' <summary>A border line style by name (e.g. "Thin") to the grid's BorderLineStyle and back.</summary>
    Public Class BorderStyleConverter
        Implements IValueConverter

        ''' <summary>
        ''' The name is parsed ignoring case, so "thin" gives Thin; a numeric text also parses.
        ''' Nothing or an unknown name returns UnsetValue, so the target keeps its default.
        ''' </summary>
        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            If value Is Nothing Then Return DependencyProperty.UnsetValue
            Dim style As GrapeCity.Windows.SpreadGrid.BorderLineStyle
            If [Enum].TryParse(value.ToString, True, style) Then Return style
            Return DependencyProperty.UnsetValue
        End Function

        ''' <summary>
        ''' Writes back the enum's name as text, or Nothing.
        ''' </summary>
        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Return If(value Is Nothing, Nothing, value.ToString)
        End Function
    End Class

    ''' <summary>A combo box cell's value to the text it shows and back (Nothing and DBNull show as "").</summary>
    Public Class ComboBoxValueConverter
        Implements IValueConverter

        ''' <summary>
        ''' DBNull from data rows shows as an empty cell, the same as Nothing.
        ''' </summary>
        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            If value Is Nothing OrElse IsDBNull(value) Then Return ""
            Return value.ToString
        End Function

        ''' <summary>
        ''' An empty value goes back as "" rather than Nothing.
        ''' </summary>
        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            If value Is Nothing Then Return ""
            Return value.ToString
        End Function
    End Class

    ''' <summary>Merge mode to "all rows" (True) for a radio button, and back.</summary>
    Public Class MergeModeAllRowsConverter
        Implements IValueConverter

        ''' <summary>
        ''' The merge-mode text is compared exactly, with case counted.
        ''' </summary>
        Public Const AllRows As String = "AllRows"

        ''' <summary>
        ''' Returns True only when the value's text equals "AllRows", so any other mode leaves this
        ''' radio button unchecked.
        ''' </summary>
        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            Return value IsNot Nothing AndAlso value.ToString = AllRows
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            ' Only a checked button (True) writes "AllRows" back; unchecking returns DoNothing, so
            ' the source keeps the mode set by the button that was checked.
            If TypeOf value Is Boolean AndAlso CBool(value) Then Return AllRows
            Return Binding.DoNothing
        End Function
    End Class

    ''' <summary>Merge mode to "selected rows" (True) for a radio button, and back.</summary>
    Public Class MergeModeSelectedRowsConverter
        Implements IValueConverter

        Public Const SelectedRows As String = "SelectedRows"

        ''' <summary>
        ''' Returns True only when the value's text equals "SelectedRows".
        ''' </summary>
        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            Return value IsNot Nothing AndAlso value.ToString = SelectedRows
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            ' As with AllRows, unchecking leaves the source untouched, and only the checked button
            ' writes its mode.
            If TypeOf value Is Boolean AndAlso CBool(value) Then Return SelectedRows
            Return Binding.DoNothing
        End Function
    End Class

End Namespace
