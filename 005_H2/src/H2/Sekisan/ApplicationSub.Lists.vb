Imports System.Collections
Imports H2Classes.Model

Namespace H2.Sekisan
    Partial Public Class ApplicationSub
        ''' <summary>
        ''' The lists of unit-price kinds and unit-price names every window shares (Sekisan_ViewModel and the
        ''' search read them); made once, kept on later (COM) calls.
        ''' </summary>
        Private Sub Application_Startup_Lists(ByVal properties As IDictionary)
            If properties("lst_tankasyurui") Is Nothing Then properties("lst_tankasyurui") = New List(Of Row_TankaSyurui)
            If properties("lst_tankaname") Is Nothing Then properties("lst_tankaname") = New List(Of Row_TankaName)
        End Sub
    End Class
End Namespace
