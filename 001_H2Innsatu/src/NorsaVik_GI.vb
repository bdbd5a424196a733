Namespace Global.NorsaVik.NorsaVik

    ''' <summary>
    ''' The protection object under the name H2_Insatu_ViewModelHyoji.4 reads it as
    ''' (TryCast(Application.Current.Properties("protect"), NorsaVik_GI), field Gloval_Protect,
    ''' which no member of this part uses). No assembly this part references holds the class
    ''' (003 keeps its own copy), so it is declared here with no members: the cast of the host's
    ''' protection object gives Nothing, as it would for any other type. Name left as it stands.
    ''' </summary>
    Public Class NorsaVik_GI
    End Class

End Namespace
