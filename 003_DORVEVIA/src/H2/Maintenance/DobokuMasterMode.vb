' Defines the master-data mode values: none, 通常 and 社内.
Namespace H2.Maintenance
    Public Enum DobokuMasterMode
        None = 0
        通常 = 1
        社内 = 8
    End Enum
End Namespace
