' Defines the supported license or protection device types, with None as 0.
Namespace H2.Maintenance
    Public Enum LicenseType
        None = 0
        Hasp4 = 1
        Superpro = 2
        Server = 3
        Pasori = 4
        Cloud = 5
        LockStarPk = 6
    End Enum
End Namespace
