' Stand-in for GrapeCity SpreadGrid for WPF: RowType (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum RowType
        Data
        Multiline
        TextWrapping
        NewRow
    End Enum

End Namespace
