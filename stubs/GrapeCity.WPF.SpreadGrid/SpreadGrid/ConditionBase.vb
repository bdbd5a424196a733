' Stand-in for GrapeCity SpreadGrid for WPF: ConditionBase, the base of a condition that Evaluate decides for a cell.
Namespace GrapeCity.Windows.SpreadGrid

    Public MustInherit Class ConditionBase

        Protected Sub New()
        End Sub

        Protected Sub New(expected As Object, formula As String)
            Me.ExpectedValue = expected
            Me.Formula = formula
        End Sub

        Public Property ExpectedValue As Object
        Public Property Formula As String

        Public MustOverride Function Evaluate(evaluator As ICalcEvaluator, baseRow As Integer, baseColumn As Integer, actual As IActualValue) As Boolean

    End Class

End Namespace
