' Stand-in for GrapeCity SpreadGrid for WPF: FormulaRule, one conditional format rule (formula, style, ranges).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class FormulaRule

        Public Sub New(formula As String, style As StyleInfo, ranges As CellRange())
            Me.Formula = formula
            Me.Style = style
            Me.Ranges = ranges
        End Sub

        Public Property Formula As String
        Public Property Style As StyleInfo
        Public Property Ranges As CellRange()

    End Class

End Namespace
