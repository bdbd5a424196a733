' Stand-in for GrapeCity SpreadGrid for WPF: CellType, the base of the cell types a column or cell shows. The shared
' members give a fresh cell type of each kind (XAML of the older version writes {x:Static CellType.TextCellType}).
Namespace GrapeCity.Windows.SpreadGrid

    Public MustInherit Class CellType
        Inherits DependencyObject

        Public Property IsReadOnly As Boolean
        Public Property UpdateSourceTrigger As SpreadUpdateSourceTrigger

        Public Shared ReadOnly Property TextCellType As Global.GrapeCity.Windows.SpreadGrid.TextCellType
            Get
                Return New Global.GrapeCity.Windows.SpreadGrid.TextCellType()
            End Get
        End Property

        Public Shared ReadOnly Property ComboBoxCellType As Global.GrapeCity.Windows.SpreadGrid.ComboBoxCellType
            Get
                Return New Global.GrapeCity.Windows.SpreadGrid.ComboBoxCellType()
            End Get
        End Property

        Public Shared ReadOnly Property NumberCellType As Global.GrapeCity.Windows.SpreadGrid.NumberCellType
            Get
                Return New Global.GrapeCity.Windows.SpreadGrid.NumberCellType()
            End Get
        End Property

    End Class

End Namespace
