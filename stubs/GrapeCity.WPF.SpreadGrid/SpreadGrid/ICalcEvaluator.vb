' Stand-in for GrapeCity SpreadGrid for WPF: ICalcEvaluator, the formula context handed to validators and conditions.
Namespace GrapeCity.Windows.SpreadGrid

    Public Interface ICalcEvaluator

        ReadOnly Property Owner As GcSpreadGrid

    End Interface

End Namespace
