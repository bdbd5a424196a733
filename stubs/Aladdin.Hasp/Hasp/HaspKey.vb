' Stand-in for Aladdin.Hasp (the HASP4 dongle API): HaspKey.Hasp, the one call into the dongle driver. No dongle
' and no driver exist here: the stand-in finds no key (GetNumOfKeys gives 0 keys) and every other service fails
' with HASP_KEY_NOT_FOUND, so the licence check refuses.
Namespace Aladdin.Hasp

    Public NotInheritable Class HaspKey

        Private Sub New()
        End Sub

        Public Shared Sub Hasp(service As HaspService, seedCode As Integer, lptNum As Integer, password1 As Integer, password2 As Integer,
                               ByRef par1 As Integer, ByRef par2 As Integer, ByRef par3 As Integer, ByRef par4 As Object)
            Select Case service
                Case HaspService.GetNumOfKeys
                    par1 = 0
                    par3 = HaspError.HASP_STATUS_OK
                Case HaspService.AlgorithmID, HaspService.GetHaspInfo
                    par1 = 0
                    par2 = 0
                    par3 = HaspError.HASP_KEY_NOT_FOUND
                Case Else
                    par3 = HaspError.HASP_KEY_NOT_FOUND
            End Select
        End Sub

    End Class

End Namespace
