Namespace Global.NorsaVik.NorsaVik

    ''' <summary>
    ''' The protection object under the name H2_Insatu_ViewModelHyoji.PDFPage reads it as
    ''' (TryCast(Application.Current.Properties("protect"), NorsaVik_GI), field Gloval_Protect,
    ''' which no member of this part uses). 003's class of this name is compiled in SkProtection, which
    ''' this part references, but under 003's namespace DORVEVIA.Maintenance.NorsaVik, not the
    ''' NorsaVik.NorsaVik this part imports; and the programs store SkProtection_GI under "protect".
    ''' So it is declared here with no members: the cast of the stored protection object gives
    ''' Nothing, as it would for any other type. Name left as it stands.
    ''' </summary>
    Public Class NorsaVik_GI
    End Class

End Namespace
