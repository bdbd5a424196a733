Namespace SkClasses.WPF.Windows.Controls

    ''' <summary>The DataGrid the screens use for their lists (XAML: skc:ExDataGrid).</summary>
    Public Class ExDataGrid
        Inherits DataGrid
    End Class

End Namespace
