Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.ComponentModel

Namespace SkClasses.WPF.Collections

    ''' <summary>A property change of one item of an ItemPropertyChangedObservableCollection: the item and the property name.</summary>
    Public Class ItemPropertyChangedEventArgs
        Inherits PropertyChangedEventArgs

        ''' <summary>
        ''' The object whose PropertyChanged fired; it is the sender passed to Item_PropertyChanged.
        ''' </summary>
        Public ReadOnly Property Item As Object

        Public Sub New(ByVal item As Object, ByVal propertyName As String)
            MyBase.New(propertyName)
            Me.Item = item
        End Sub
    End Class

    ''' <summary>
    ''' An ObservableCollection that also reports the property changes of its items (those that implement
    ''' INotifyPropertyChanged) through ItemPropertyChanged, for as long as they are in the collection.
    ''' </summary>
    Public Class ItemPropertyChangedObservableCollection(Of T)
        Inherits ObservableCollection(Of T)

        ''' <summary>
        ''' The sender is always the collection; the changed element is in args.Item and the
        ''' property in args.PropertyName.
        ''' </summary>
        Public Event ItemPropertyChanged(ByVal sender As Object, ByVal args As ItemPropertyChangedEventArgs)

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Items the base constructor takes in are hooked up here, so they report changes like
        ''' items added later.
        ''' </summary>
        Public Sub New(ByVal collection As IEnumerable(Of T))
            MyBase.New(collection)
            For Each x As T In Me
                Attach(x)
            Next
        End Sub

        Public Sub New(ByVal list As List(Of T))
            ' The cast selects the IEnumerable overload, so this forwards to it instead of calling
            ' itself.
            Me.New(DirectCast(list, IEnumerable(Of T)))
        End Sub

        Private Sub Attach(ByVal x As T)
            Dim npc = TryCast(x, INotifyPropertyChanged)
            If npc IsNot Nothing Then
                ' Removing first keeps one handler per item, so attaching an item again does not
                ' make a single change raise ItemPropertyChanged twice.
                RemoveHandler npc.PropertyChanged, AddressOf Item_PropertyChanged
                AddHandler npc.PropertyChanged, AddressOf Item_PropertyChanged
            End If
        End Sub

        Private Sub Detach(ByVal x As T)
            Dim npc = TryCast(x, INotifyPropertyChanged)
            If npc IsNot Nothing Then RemoveHandler npc.PropertyChanged, AddressOf Item_PropertyChanged
        End Sub

        Private Sub Item_PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
            RaiseEvent ItemPropertyChanged(Me, New ItemPropertyChangedEventArgs(sender, e.PropertyName))
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal x As T)
            MyBase.InsertItem(index, x)
            Attach(x)
        End Sub

        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal x As T)
            ' The outgoing item is detached before it is replaced, so it stops reporting once it
            ' has left the collection.
            Detach(Me(index))
            MyBase.SetItem(index, x)
            Attach(x)
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Detach(Me(index))
            MyBase.RemoveItem(index)
        End Sub

        Protected Overrides Sub ClearItems()
            ' Every item is detached while still reachable; after the base clear the collection no
            ' longer holds them.
            For Each x As T In Me
                Detach(x)
            Next
            MyBase.ClearItems()
        End Sub

    End Class

End Namespace
