' Stand-in for FarPoint Spread for Windows Forms: SheetViewCollection, the sheets of an FpSpread.
Imports System.Collections.ObjectModel

Namespace FarPoint.Win.Spread

    Public Class SheetViewCollection
        Inherits Collection(Of SheetView)

        Protected Overrides Sub InsertItem(index As Integer, item As SheetView)
            item.Owner = Me
            MyBase.InsertItem(index, item)
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As SheetView)
            item.Owner = Me
            MyBase.SetItem(index, item)
        End Sub

        Default Public Overloads ReadOnly Property Item(name As String) As SheetView
            Get
                Return Me.Items.FirstOrDefault(Function(s) s.SheetName = name)
            End Get
        End Property

        Default Public Overloads Property Item(index As Integer) As SheetView
            Get
                Return MyBase.Item(index)
            End Get
            Set(value As SheetView)
                MyBase.Item(index) = value
            End Set
        End Property

    End Class

End Namespace
