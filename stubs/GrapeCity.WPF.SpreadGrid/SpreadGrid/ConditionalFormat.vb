' Stand-in for GrapeCity SpreadGrid for WPF: ConditionalFormat, the grid's conditional format rules (kept as given).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class ConditionalFormat

        Public ReadOnly Property Rules As New List(Of FormulaRule)

        Public Sub AddFormulaRule(formula As String, style As StyleInfo, ParamArray ranges As CellRange())
            Rules.Add(New FormulaRule(formula, style, ranges))
        End Sub

        Public Sub ClearRules()
            Rules.Clear()
        End Sub

    End Class

End Namespace
