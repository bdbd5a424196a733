Namespace DORVEVIA.Maintenance
    ''' <summary>
    ''' Event IDs of the application log entries written while the protection file is fetched
    ''' (H2_ProtectFile.Download/Set_Structure/AddNew_File).
    ''' </summary>
    Public Enum APL_Log As Integer
        e1101Protect = 1101
        e1102Protect = 1102
        e1103Protect = 1103
        e1104Protect = 1104
    End Enum
End Namespace
