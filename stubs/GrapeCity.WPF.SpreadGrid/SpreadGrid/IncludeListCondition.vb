' Stand-in for GrapeCity SpreadGrid for WPF: IncludeListCondition, true when the cell's value is one of Values.
Namespace GrapeCity.Windows.SpreadGrid

    Public Class IncludeListCondition
        Inherits ConditionBase

        Public Sub New()
        End Sub

        Public Sub New(values As IEnumerable)
            For Each v In values
                Me.Values.Add(v)
            Next
        End Sub

        Public ReadOnly Property Values As New List(Of Object)

        Public Overrides Function Evaluate(evaluator As ICalcEvaluator, baseRow As Integer, baseColumn As Integer, actual As IActualValue) As Boolean
            Dim v = actual.GetValue()
            For Each x In Values
                If Object.Equals(x, v) OrElse (x IsNot Nothing AndAlso v IsNot Nothing AndAlso x.ToString() = v.ToString()) Then Return True
            Next
            Return False
        End Function

    End Class

End Namespace
