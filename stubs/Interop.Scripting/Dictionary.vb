' Stand-in for the Microsoft Scripting Runtime (Interop.Scripting): Scripting.Dictionary, a real keyed collection
' with the members the project calls. Keys keep their order of adding; reading a missing key adds it with an empty
' value, as the Scripting Runtime does.
Imports System.Collections
Imports System.Runtime.InteropServices

Namespace Scripting

    <ComVisible(True)>
    Public Class Dictionary
        Implements IEnumerable

        Private ReadOnly _keys As New List(Of Object)
        Private _map As New Dictionary(Of Object, Object)(New KeyComparer(CompareMethod.BinaryCompare))
        Private _compareMode As CompareMethod = CompareMethod.BinaryCompare

        Public Sub Add(key As Object, item As Object)
            _map.Add(key, item)
            _keys.Add(key)
        End Sub

        Default Public Property Item(key As Object) As Object
            Get
                Dim v As Object = Nothing
                If _map.TryGetValue(key, v) Then Return v
                Add(key, Nothing)
                Return Nothing
            End Get
            Set(value As Object)
                If _map.ContainsKey(key) Then
                    _map(key) = value
                Else
                    Add(key, value)
                End If
            End Set
        End Property

        Public Function Exists(key As Object) As Boolean
            Return _map.ContainsKey(key)
        End Function

        Public Function Keys() As Object()
            Return _keys.ToArray()
        End Function

        Public Function Items() As Object()
            Return _keys.Select(Function(k) _map(k)).ToArray()
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return _keys.Count
            End Get
        End Property

        Public Sub Remove(key As Object)
            If Not _map.ContainsKey(key) Then Throw New ArgumentException("Element not found", NameOf(key))
            Dim cmp = DirectCast(_map.Comparer, KeyComparer)
            _keys.RemoveAt(_keys.FindIndex(Function(k) cmp.Equals(k, key)))
            _map.Remove(key)
        End Sub

        Public Sub RemoveAll()
            _keys.Clear()
            _map.Clear()
        End Sub

        ' Binary or text (case-insensitive) comparison of string keys; settable only while the dictionary is empty.
        Public Property CompareMode As CompareMethod
            Get
                Return _compareMode
            End Get
            Set(value As CompareMethod)
                If _keys.Count > 0 Then Throw New InvalidOperationException("CompareMode can only be set on an empty dictionary.")
                _compareMode = value
                _map = New Dictionary(Of Object, Object)(New KeyComparer(value))
            End Set
        End Property

        ' For Each over the dictionary goes through its keys.
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _keys.ToArray().GetEnumerator()
        End Function

    End Class

End Namespace
