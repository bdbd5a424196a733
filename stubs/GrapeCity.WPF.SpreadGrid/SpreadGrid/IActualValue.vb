' Stand-in for GrapeCity SpreadGrid for WPF: IActualValue, the value of the cell a validator or condition checks.
Namespace GrapeCity.Windows.SpreadGrid

    Public Interface IActualValue

        Function GetValue() As Object
        Function GetText() As String

    End Interface

End Namespace
