' Part of the GrapeCity SpreadGrid stand-in: compares bound items by reference (to find the row of an item).
Imports System.Runtime.CompilerServices

Namespace GrapeCity.Windows.SpreadGrid

    Friend Class ReferenceComparer
        Implements IEqualityComparer(Of Object)

        Public Overloads Function Equals(x As Object, y As Object) As Boolean Implements IEqualityComparer(Of Object).Equals
            Return x Is y
        End Function

        Public Overloads Function GetHashCode(obj As Object) As Integer Implements IEqualityComparer(Of Object).GetHashCode
            Return RuntimeHelpers.GetHashCode(obj)
        End Function

    End Class

End Namespace
