Namespace SkClasses.Common.Runtime

    ''' <summary>Releases COM objects (Excel workbooks, sheets, ranges) the programs hand back.</summary>
    Public Class Mershal

        ''' <summary>Releases the COM object fully and sets the reference to Nothing; other objects are only let go.</summary>
        Public Sub ReleaseComObject(Of T As Class)(ByRef obj As T)
            Try
                If obj IsNot Nothing AndAlso Global.System.Runtime.InteropServices.Marshal.IsComObject(obj) Then
                    Global.System.Runtime.InteropServices.Marshal.FinalReleaseComObject(obj)
                End If
            Catch ex As ArgumentException
            Finally
                obj = Nothing
            End Try
        End Sub

    End Class

End Namespace
