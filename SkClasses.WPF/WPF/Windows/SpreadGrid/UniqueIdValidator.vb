Imports GrapeCity.Windows.SpreadGrid

Namespace SkClasses.WPF.Windows.SpreadGrid

    ''' <summary>
    ''' A column validator: a value no other row of the column holds (compared as trimmed text); a repeat
    ''' gives the caller's message. Blank cells are left alone.
    ''' </summary>
    Public Class UniqueIdValidator
        Inherits CellValidator

        Private ReadOnly _spread As GcSpreadGrid
        Private ReadOnly _message As String

        Public Sub New(ByVal spread As GcSpreadGrid, ByVal message As String)
            _spread = spread
            _message = message
        End Sub

        Public Overrides Function IsValid(ByVal evaluator As ICalcEvaluator, ByVal rowIndex As Integer, ByVal columnIndex As Integer, ByVal actualValue As IActualValue) As Boolean
            Dim value As Object = If(actualValue Is Nothing, Nothing, actualValue.GetValue)
            Dim text As String = If(value Is Nothing, "", value.ToString.Trim)
            If text = "" Then Return True
            For i As Integer = 0 To _spread.RowCount - 1
                If i = rowIndex Then Continue For
                Dim other As Object = _spread.Cells(i, columnIndex).Value
                If other IsNot Nothing AndAlso other.ToString.Trim = text Then
                    ErrorMessage = _message
                    Return False
                End If
            Next
            Return True
        End Function

    End Class

End Namespace
