' Stand-in for GrapeCity SpreadGrid for WPF: GcSpreadGrid, the grid control. It keeps rows, columns and cell values
' (own values or values read from and written to the bound ItemsSource items); drawing stays plain (a bare Control).
Imports System.Collections
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Windows.Markup

Namespace GrapeCity.Windows.SpreadGrid

    <ContentProperty("Columns")>
    Public Class GcSpreadGrid
        Inherits Control

        Private ReadOnly _rows As RowCollection
        Private ReadOnly _columns As ColumnCollection
        Private ReadOnly _cells As CellCollection
        Private _activeRow As Integer = -1
        Private _activeColumn As Integer = -1
        Private _observed As INotifyCollectionChanged

        Public Sub New()
            _rows = New RowCollection(Me)
            _columns = New ColumnCollection(Me)
            _cells = New CellCollection(Me)
        End Sub

        Public ReadOnly Property Rows As RowCollection
            Get
                Return _rows
            End Get
        End Property

        Public ReadOnly Property Columns As ColumnCollection
            Get
                Return _columns
            End Get
        End Property

        Public ReadOnly Property Cells As CellCollection
            Get
                Return _cells
            End Get
        End Property

        Public Property RowCount As Integer
            Get
                Return _rows.Count
            End Get
            Set(value As Integer)
                _rows.SetCount(value)
            End Set
        End Property

        Public Property ColumnCount As Integer
            Get
                Return _columns.Count
            End Get
            Set(value As Integer)
                _columns.SetCount(value)
            End Set
        End Property

        Public Property ActiveRowIndex As Integer
            Get
                If _activeRow >= _rows.Count Then Return _rows.Count - 1
                Return _activeRow
            End Get
            Set(value As Integer)
                _activeRow = value
            End Set
        End Property

        Public Property ActiveColumnIndex As Integer
            Get
                If _activeColumn >= _columns.Count Then Return _columns.Count - 1
                Return _activeColumn
            End Get
            Set(value As Integer)
                _activeColumn = value
            End Set
        End Property

        Public ReadOnly Property ActiveCell As Cell
            Get
                If ActiveRowIndex < 0 OrElse ActiveColumnIndex < 0 Then Return Nothing
                Return _cells(ActiveRowIndex, ActiveColumnIndex)
            End Get
        End Property

        Public ReadOnly Property ActiveRow As Row
            Get
                If ActiveRowIndex < 0 Then Return Nothing
                Return _rows(ActiveRowIndex)
            End Get
        End Property

        Public ReadOnly Property ActiveColumn As Column
            Get
                If ActiveColumnIndex < 0 Then Return Nothing
                Return _columns(ActiveColumnIndex)
            End Get
        End Property

        Public Shared ReadOnly ItemsSourceProperty As DependencyProperty =
            DependencyProperty.Register("ItemsSource", GetType(IEnumerable), GetType(GcSpreadGrid),
                                        New PropertyMetadata(Nothing, AddressOf OnItemsSourceChanged))

        Public Property ItemsSource As IEnumerable
            Get
                Return CType(GetValue(ItemsSourceProperty), IEnumerable)
            End Get
            Set(value As IEnumerable)
                SetValue(ItemsSourceProperty, value)
            End Set
        End Property

        Private Shared Sub OnItemsSourceChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            DirectCast(d, GcSpreadGrid).BindItems()
        End Sub

        Public Property AutoGenerateColumns As Boolean = True

        ' Rebuilds the rows from the bound items (one row per item).
        Friend Sub BindItems()
            If _observed IsNot Nothing Then RemoveHandler _observed.CollectionChanged, AddressOf OnSourceCollectionChanged
            _observed = TryCast(ItemsSource, INotifyCollectionChanged)
            If _observed IsNot Nothing Then AddHandler _observed.CollectionChanged, AddressOf OnSourceCollectionChanged
            _rows.ClearRows()
            If ItemsSource Is Nothing Then Return
            Dim items As New List(Of Object)
            For Each item In ItemsSource
                items.Add(item)
            Next
            If AutoGenerateColumns AndAlso _columns.Count = 0 AndAlso items.Count > 0 Then
                For Each pd As PropertyDescriptor In TypeDescriptor.GetProperties(items(0))
                    Dim col As New Column() With {.Name = pd.Name, .Header = pd.Name}
                    col.Binding = New Binding(pd.Name)
                    _columns.Add(col)
                Next
            End If
            For Each item In items
                _rows.Add(New Row() With {.DataItem = item})
            Next
        End Sub

        Private Sub OnSourceCollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs)
            BindItems()
            RaiseEvent RowCollectionChanged(Me, New SpreadCollectionChangedEventArgs(e.Action))
        End Sub

        Friend Sub OnRowsChanged(action As NotifyCollectionChangedAction)
            RaiseEvent RowCollectionChanged(Me, New SpreadCollectionChangedEventArgs(action))
        End Sub

        Friend Sub OnCellValueChanged(cell As Cell)
            RaiseEvent CellValueChanged(Me, New CellValueChangedEventArgs(cell.RowIndex, cell.ColumnIndex))
        End Sub

        Public Event RowCollectionChanged As EventHandler(Of SpreadCollectionChangedEventArgs)
        Public Event CellValueChanged As EventHandler(Of CellValueChangedEventArgs)
        Public Event CellEditEnded As EventHandler(Of SpreadCellEditEndedEventArgs)
        Public Event CellEditEnding As EventHandler(Of SpreadCellEditEndingEventArgs)
        Public Event CellBeginEdit As EventHandler(Of SpreadCellBeginEditEventArgs)
        Public Event CellEnter As EventHandler(Of SpreadCellEnterEventArgs)
        Public Event CellLeave As EventHandler(Of SpreadCellLeaveEventArgs)
        Public Event EditElementShowing As EventHandler(Of EditElementShowingEventArgs)
        Public Event SelectionChanged As EventHandler
        Public Event ItemPropertyChanged As EventHandler(Of ItemPropertyChangedEventArgs)
        Public Event InitializingNewItem As EventHandler(Of InitializingNewItemEventArgs)

    End Class

End Namespace
