Namespace H2KihonClass

    ''' <summary>
    ''' Event IDs for log entries (SKEventLog.WriteEntry / SKFileLog.Append). Imported by
    ''' Kihon_View_KeisanSettei_HasuuSyori_Base from H2.Kihon.H2KihonClass, which no file of the first
    ''' commit declares; the neighbouring code logs its unexpected warnings with ID 1.
    ''' </summary>
    Public Enum EventIDEnum As Integer
        EventID_Warning_UnExpected = 1
    End Enum

End Namespace
