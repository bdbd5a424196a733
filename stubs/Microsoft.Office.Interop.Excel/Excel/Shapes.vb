' Stand-in for Microsoft.Office.Interop.Excel (Excel is a host program not present here): Shapes, a sheet's shapes.
Namespace Microsoft.Office.Interop.Excel

    Public Class Shapes

        Public ReadOnly Property Count As Integer
            Get
                Return 0
            End Get
        End Property

    End Class

End Namespace
