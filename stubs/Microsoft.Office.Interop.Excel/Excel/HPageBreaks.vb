' Stand-in for Microsoft.Office.Interop.Excel (Excel is a host program not present here): HPageBreaks, a sheet's
' manual page breaks (kept as the ranges given).
Namespace Microsoft.Office.Interop.Excel

    Public Class HPageBreaks

        Private ReadOnly _breaks As New List(Of Range)

        Public ReadOnly Property Count As Integer
            Get
                Return _breaks.Count
            End Get
        End Property

        Public Function Add(before As Object) As Object
            _breaks.Add(TryCast(before, Range))
            Return before
        End Function

    End Class

End Namespace
