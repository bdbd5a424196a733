' Defines the master-data version values: none and Ver5.
Namespace H2.Maintenance
    Public Enum DobokuMasterVersion
        None = 0
        Ver5 = 1
    End Enum
End Namespace
