' Stand-in for GrapeCity SpreadGrid for WPF: NumberIntegerPartField, the integer part settings of a number format.
Namespace GrapeCity.Windows.SpreadGrid.Editors

    Public Class NumberIntegerPartField

        Public Property MaxDigits As Integer
        Public Property MinDigits As Integer

    End Class

End Namespace
