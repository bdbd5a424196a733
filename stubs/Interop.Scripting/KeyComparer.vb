' Part of the Scripting Runtime stand-in: compares Dictionary keys (strings by the compare mode, others by value).
Namespace Scripting

    Friend Class KeyComparer
        Implements IEqualityComparer(Of Object)

        Private ReadOnly _text As Boolean

        Public Sub New(mode As CompareMethod)
            _text = mode <> CompareMethod.BinaryCompare
        End Sub

        Public Overloads Function Equals(x As Object, y As Object) As Boolean Implements IEqualityComparer(Of Object).Equals
            If TypeOf x Is String AndAlso TypeOf y Is String Then
                Return String.Equals(CStr(x), CStr(y), If(_text, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal))
            End If
            Return Object.Equals(x, y)
        End Function

        Public Overloads Function GetHashCode(obj As Object) As Integer Implements IEqualityComparer(Of Object).GetHashCode
            If obj Is Nothing Then Return 0
            If _text AndAlso TypeOf obj Is String Then Return StringComparer.OrdinalIgnoreCase.GetHashCode(CStr(obj))
            Return obj.GetHashCode()
        End Function

    End Class

End Namespace
