' Stand-in for GrapeCity SpreadGrid for WPF: ColumnCollection, the grid's columns (XAML fills it; by index or name).
Imports System.Collections.ObjectModel

Namespace GrapeCity.Windows.SpreadGrid

    Public Class ColumnCollection
        Inherits Collection(Of Column)

        Private ReadOnly _owner As GcSpreadGrid

        Friend Sub New(owner As GcSpreadGrid)
            _owner = owner
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As Column)
            item.Owner = _owner
            MyBase.InsertItem(index, item)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Me.Items(index).Owner = Nothing
            MyBase.RemoveItem(index)
        End Sub

        Friend Sub SetCount(value As Integer)
            While Count < value
                InsertItem(Count, New Column())
            End While
            While Count > value AndAlso Count > 0
                RemoveItem(Count - 1)
            End While
        End Sub

        Default Public Overloads ReadOnly Property Item(name As String) As Column
            Get
                For Each c In Me.Items
                    If c.Name = name OrElse c.ColumnName = name Then Return c
                Next
                Return Nothing
            End Get
        End Property

        Default Public Overloads Property Item(index As Integer) As Column
            Get
                Return MyBase.Item(index)
            End Get
            Set(value As Column)
                MyBase.Item(index) = value
            End Set
        End Property

        Public Overloads Sub Add(count As Integer)
            Insert(Me.Count, count)
        End Sub

        Public Overloads Sub Insert(index As Integer, count As Integer)
            For i = 0 To count - 1
                InsertItem(index + i, New Column())
            Next
        End Sub

        Public Overloads Sub Remove(index As Integer, count As Integer)
            For i = 1 To count
                If index < Me.Count Then RemoveItem(index)
            Next
        End Sub

    End Class

End Namespace
