' Stand-in for GrapeCity SpreadGrid for WPF: Column, one grid column with its header, width, cell type and the
' binding that reads and writes the value of its cells from the row's bound item.
Namespace GrapeCity.Windows.SpreadGrid

    Public Class Column
        Inherits SpreadBand

        Friend Owner As GcSpreadGrid

        Public Property Name As String
        Public Property ColumnName As String
        Public Property Header As Object
        Public Property HeaderText As String
        <System.ComponentModel.TypeConverter(GetType(ColumnWidthConverter))>
        Public Property Width As Double = 64
        Public Property MinWidth As Double
        Public Property IsVisible As Boolean = True
        Public Property Visibility As Visibility = Visibility.Visible
        Public Property IsReadOnly As Boolean
        <System.ComponentModel.TypeConverter(GetType(DataFieldConverter))>
        Public Property DataField As DataField
        Public Property CellBinding As BindingBase
        Public Property Binding As BindingBase
        Public Property Focusable As Boolean = True
        Public Property CanUserFilter As Boolean
        Public Property CanUserSort As Boolean = True
        Public Property CanUserResize As Boolean = True
        Public Property CanUserAutoFit As Boolean = True
        Public Property ShowSortIndicator As Boolean = True
        Public Property CellValidator As CellValidator
        Public Property Tag As Object
        Public Property FilterDropDownList As FilterDropDownList
        Public Property MergePolicy As MergePolicy
        Public Property CellOverflow As String
        Public Property PopupEditor As String
        Public ReadOnly Property GroupHeader As New SpreadGridArea(1, 1)
        Public ReadOnly Property GroupFooter As New SpreadGridArea(1, 1)

        Public Shared ReadOnly StyleProperty As DependencyProperty =
            DependencyProperty.Register("Style", GetType(Style), GetType(Column))

        Public Property Style As Style
            Get
                Return CType(GetValue(StyleProperty), Style)
            End Get
            Set(value As Style)
                SetValue(StyleProperty, value)
            End Set
        End Property

        Public ReadOnly Property Index As Integer
            Get
                If Owner Is Nothing Then Return -1
                Return Owner.Columns.IndexOf(Me)
            End Get
        End Property

        Public ReadOnly Property ActualWidth As Double
            Get
                If Not IsVisible OrElse Visibility <> Visibility.Visible Then Return 0
                If Double.IsNaN(Width) Then Return If(Owner Is Nothing, 64, Owner.DefaultColumnWidth)
                Return Width
            End Get
        End Property

        ' The path of the binding that ties this column to a property of the row's item (Nothing when unbound).
        Friend Function BindingPath() As String
            Dim b As BindingBase = If(CellBinding, Binding)
            If b Is Nothing AndAlso TypeOf DataField Is BindingDataField Then b = DirectCast(DataField, BindingDataField).Binding
            If b Is Nothing AndAlso TypeOf DataField Is PropertyDataField Then Return DirectCast(DataField, PropertyDataField).Property
            Dim bb = TryCast(b, System.Windows.Data.Binding)
            If bb Is Nothing OrElse bb.Path Is Nothing Then Return Nothing
            Return bb.Path.Path
        End Function

    End Class

End Namespace
