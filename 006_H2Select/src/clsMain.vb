''' <summary>
''' The product editions the edition filters of Select_ViewModel_Haccyuusya compare protect.ProKubu with. No file
''' of the project gives their numbers, so the names carry the enum's default values.
''' </summary>
Public Class clsMain

    Public Enum emProduct
        H
        M2
        P
        R
        S
        T
    End Enum

End Class
