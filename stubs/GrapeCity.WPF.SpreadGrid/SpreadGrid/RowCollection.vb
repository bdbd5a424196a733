' Stand-in for GrapeCity SpreadGrid for WPF: RowCollection, the grid's rows (Add/Insert/Remove by index and count).
Imports System.Collections
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized

Namespace GrapeCity.Windows.SpreadGrid

    Public Class RowCollection
        Inherits Collection(Of Row)

        Private ReadOnly _owner As GcSpreadGrid

        Friend Sub New(owner As GcSpreadGrid)
            _owner = owner
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As Row)
            item.Owner = _owner
            MyBase.InsertItem(index, item)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Me.Items(index).Owner = Nothing
            MyBase.RemoveItem(index)
        End Sub

        Friend Sub ClearRows()
            For Each r In Me.Items
                r.Owner = Nothing
            Next
            MyBase.ClearItems()
        End Sub

        Friend Sub Reorder(order As List(Of Row))
            Me.Items.Clear()
            For Each r In order
                Me.Items.Add(r)
            Next
        End Sub

        Friend Sub SetCount(value As Integer)
            While Count < value
                MyBase.InsertItem(Count, New Row() With {.Owner = _owner})
            End While
            While Count > value AndAlso Count > 0
                MyBase.RemoveItem(Count - 1)
            End While
        End Sub

        ' Adds count empty rows at the end.
        Public Overloads Sub Add(count As Integer)
            Insert(Me.Count, count)
        End Sub

        ' Inserts count empty rows at index.
        Public Overloads Sub Insert(index As Integer, count As Integer)
            For i = 0 To count - 1
                MyBase.InsertItem(index + i, New Row() With {.Owner = _owner})
            Next
            _owner.OnRowsChanged(NotifyCollectionChangedAction.Add)
        End Sub

        ' Removes count rows from index.
        Public Overloads Sub Remove(index As Integer, count As Integer)
            For i = 1 To count
                If index < Me.Count Then RemoveItem(index)
            Next
            _owner.OnRowsChanged(NotifyCollectionChangedAction.Remove)
        End Sub

        ' Adds a row: a new item of the bound list when the grid is bound (the item type's parameterless constructor),
        ' else an empty row. Returns the new row's index.
        Public Function AddNew() As Integer
            Dim list = TryCast(_owner.ItemsSource, IList)
            If list IsNot Nothing AndAlso Not list.IsFixedSize Then
                Dim itemType = list.GetType().GetGenericArguments().FirstOrDefault()
                If itemType IsNot Nothing AndAlso itemType.GetConstructor(Type.EmptyTypes) IsNot Nothing Then
                    Dim item = Activator.CreateInstance(itemType)
                    Dim args As New InitializingNewItemEventArgs(New CellPosition(Count, -1)) With {.NewItem = item}
                    _owner.OnInitializingNewItem(args)
                    list.Add(item)
                    If TypeOf list Is System.Collections.Specialized.INotifyCollectionChanged Then Return Count - 1
                    _owner.BindItems()
                    Return Count - 1
                End If
            End If
            Add(1)
            Return Count - 1
        End Function

        ' Inserts count rows that belong to no bound item at index.
        Public Sub InsertUnboundRow(index As Integer, Optional count As Integer = 1)
            Insert(index, count)
        End Sub

        ' Adds count rows that belong to no bound item.
        Public Sub AddUnboundRow(Optional count As Integer = 1)
            Add(count)
        End Sub

        Public Overloads Sub RemoveAt(index As Integer, count As Integer)
            Remove(index, count)
        End Sub

    End Class

End Namespace
