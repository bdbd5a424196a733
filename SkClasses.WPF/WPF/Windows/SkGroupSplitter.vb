Imports System.Collections.ObjectModel
Imports System.Windows.Markup

Namespace SkClasses.WPF

    ''' <summary>One part of an SkGroupSplitter: its content, its share of the room (GroupSize) and its least size.</summary>
    Public Class SkGroupPanel
        Inherits ContentControl

        ''' <summary>
        ''' GroupSize is the star weight of the panel's track, and Build treats 0 or less as 1. For
        ''' example, sizes 1 and 3 give the panels a quarter and three quarters of the room left
        ''' after the splitters.
        ''' </summary>
        Public Property GroupSize As Double = 1
        ''' <summary>
        ''' MinSize becomes the MinWidth or MinHeight of the panel's column or row.
        ''' </summary>
        Public Property MinSize As Double
    End Class

    ''' <summary>
    ''' Lays its GroupPanels side by side (ResizeDirection Columns) or one above the other (Rows), sized by their
    ''' GroupSize shares, with a splitter between neighbours to move the border.
    ''' </summary>
    <ContentProperty("GroupPanels")>
    Public Class SkGroupSplitter
        Inherits ContentControl

        Private ReadOnly _grid As New Grid
        Private ReadOnly _border As New Border

        ''' <summary>
        ''' Panels written in XAML go here, since this is the ContentProperty. Each change to the
        ''' collection rebuilds the layout, but later changes to a panel's GroupSize or MinSize do
        ''' not.
        ''' </summary>
        Public ReadOnly Property GroupPanels As New ObservableCollection(Of SkGroupPanel)

        ''' <summary>
        ''' Setting the direction rebuilds the layout, even when the value is unchanged.
        ''' </summary>
        Public Property ResizeDirection As GridResizeDirection
            Get
                Return _direction
            End Get
            Set(value As GridResizeDirection)
                _direction = value
                Build()
            End Set
        End Property
        ''' <summary>
        ''' Any value other than Rows lays the panels out as columns.
        ''' </summary>
        Private _direction As GridResizeDirection = GridResizeDirection.Columns

        Public Sub New()
            _border.Child = _grid
            ' With Source set to Me, the border follows this control's own BorderBrush and
            ' BorderThickness rather than its DataContext.
            _border.SetBinding(Border.BorderBrushProperty, New Binding("BorderBrush") With {.Source = Me})
            _border.SetBinding(Border.BorderThicknessProperty, New Binding("BorderThickness") With {.Source = Me})
            Content = _border
            AddHandler GroupPanels.CollectionChanged, Sub() Build()
        End Sub

        Private Sub Build()
            ' Clearing the children detaches the panels from _grid, so the Parent check below sees
            ' Nothing and adds them again.
            _grid.Children.Clear()
            _grid.ColumnDefinitions.Clear()
            _grid.RowDefinitions.Clear()
            Dim columns As Boolean = _direction <> GridResizeDirection.Rows
            ' index counts tracks, splitters included, so panel i lands in track 2i. With three
            ' panels, tracks 0, 2 and 4 hold panels, and tracks 1 and 3 hold splitters.
            Dim index As Integer = 0
            For i As Integer = 0 To GroupPanels.Count - 1
                Dim p = GroupPanels(i)
                If i > 0 Then
                    Dim splitter As New GridSplitter With {.ResizeDirection = If(columns, GridResizeDirection.Columns, GridResizeDirection.Rows),
                                                           .HorizontalAlignment = HorizontalAlignment.Stretch, .VerticalAlignment = VerticalAlignment.Stretch,
                                                           .Background = Brushes.LightGray}
                    If columns Then
                        ' Each splitter gets its own fixed 4-unit track, and dragging it resizes
                        ' the panel tracks on either side.
                        _grid.ColumnDefinitions.Add(New ColumnDefinition With {.Width = New GridLength(4)})
                        Grid.SetColumn(splitter, index)
                    Else
                        _grid.RowDefinitions.Add(New RowDefinition With {.Height = New GridLength(4)})
                        Grid.SetRow(splitter, index)
                    End If
                    _grid.Children.Add(splitter)
                    index += 1
                End If
                Dim size As New GridLength(If(p.GroupSize > 0, p.GroupSize, 1), GridUnitType.Star)
                If columns Then
                    _grid.ColumnDefinitions.Add(New ColumnDefinition With {.Width = size, .MinWidth = p.MinSize})
                    Grid.SetColumn(p, index)
                Else
                    _grid.RowDefinitions.Add(New RowDefinition With {.Height = size, .MinHeight = p.MinSize})
                    Grid.SetRow(p, index)
                End If
                ' A panel that already has another parent still gets its track but is not added,
                ' since an element can have only one parent.
                If p.Parent Is Nothing Then _grid.Children.Add(p)
                index += 1
            Next
        End Sub

    End Class

End Namespace
