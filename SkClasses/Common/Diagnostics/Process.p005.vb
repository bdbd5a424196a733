Namespace SkClasses.Common.Diagnostics

    Partial Public Class Process

        ''' <summary>
        ''' Gives memory back after a large job (005 VB6_Innsatu.Show_Innsatu calls it at the end): a full garbage
        ''' collection that also runs the pending finalizers.
        ''' </summary>
        Public Shared Sub ReleaseMemory()
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
        End Sub

    End Class

End Namespace
