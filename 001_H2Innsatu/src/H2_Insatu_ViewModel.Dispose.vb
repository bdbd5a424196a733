''' <summary>
''' IDisposable of H2_Insatu_ViewModel: the class declares it (and the disposedValue flag of the
''' usual pattern) but no file held the methods. Callers: d (_H2_Insatu_ViewModel1.Dispose()) and
''' the windows that create the view model.
''' </summary>
Partial Public Class H2_Insatu_ViewModel

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            disposedValue = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
