Namespace SkClasses.Common.SkUtil

    ''' <summary>
    ''' Category numbers passed with event log and file log entries (SKEventLog.WriteEntry /
    ''' SKFileLog.Append third argument): where in the program the entry was written.
    ''' Written from its callers (002 Kihon_View.xaml.vb).
    ''' </summary>
    Public Enum SkEventlogCategory As Integer
        ''' <summary>Window (form) code.</summary>
        フォームTable = 1
        ''' <summary>Reading of PDF ordering documents.</summary>
        PDF読込 = 2
    End Enum

End Namespace
