' Stand-in for GrapeCity SpreadGrid for WPF: FilterDropDownList, the filter list of a column (kept as given).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class FilterDropDownList

        Public Property Converter As IValueConverter

    End Class

End Namespace
