Namespace H2Classes.ViewModel

    ''' <summary>Makes the view model of a design document by its number.</summary>
    Public Class ViewModel_設計書

        Public Function create設計書(ByVal int設計書No As Integer) As ViewModel_T030_設計書
            Return New ViewModel_T030_設計書(int設計書No)
        End Function

    End Class

End Namespace
