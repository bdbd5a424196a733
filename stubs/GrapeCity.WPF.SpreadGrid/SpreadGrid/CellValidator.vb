' Stand-in for GrapeCity SpreadGrid for WPF: CellValidator, the base of a column's cell validation; IsValid decides,
' ErrorMessage says why.
Namespace GrapeCity.Windows.SpreadGrid

    Public MustInherit Class CellValidator

        Public Property IgnoreBlank As Boolean = True
        Public Property ErrorMessage As String

        Public MustOverride Function IsValid(evaluator As ICalcEvaluator, rowIndex As Integer, columnIndex As Integer, actualValue As IActualValue) As Boolean

    End Class

End Namespace
