''' <summary>
''' The product editions the edition filters of Select_ViewModel_Haccyuusya compare protect.ProKubu with. No file
''' of the project gives their numbers: they carry values that no program kind takes (ProKubu is 0 to 19, see
''' 003's H2Maintenance), so a guess lets no edition past the prefecture limit of the unit-price rights.
''' </summary>
Public Class clsMain

    Public Enum emProduct
        H = -1
        M2 = -2
        P = -3
        R = -4
        S = -5
        T = -6
    End Enum

End Class
