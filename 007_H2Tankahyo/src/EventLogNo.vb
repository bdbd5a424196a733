Option Strict Off
Option Explicit On

''' <summary>
''' Event numbers the condition window writes its exceptions under (H2_JyokeSentaku.PopupMenu): SySal is the exception entry
''' of the shared event log (SkClasses.Common.SkLog.EventID.Exception).
''' </summary>
Friend Enum EventLogNo As Integer
    SySal = SkClasses.Common.SkLog.EventID.Exception
End Enum
