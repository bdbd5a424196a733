Partial Public Class H2_insatu_Hikaku
    Inherits System.Windows.Window

    ''' <summary>
    ''' Handlers receive a percentage and a text, as ProgressBaer_changedEventHandler's do.
    ''' </summary>
    Public Delegate Sub 検索_ClosedEventHandler(ByVal valuePercent As Integer, ByVal ValueText As String)

End Class
