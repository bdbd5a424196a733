''' <summary>
''' Members of H2_Insatu_ViewModel that the print window d calls and no file held.
''' </summary>
Partial Public Class H2_Insatu_ViewModel

    ''' <summary>Enables or disables the window's working areas while a long job runs (d.4 Disp_Preview, d.9 code re-assignment).</summary>
    Public Sub GamenIsEnable(bln As Boolean, ParamArray controls() As UIElement)
        For Each c As UIElement In controls
            If c IsNot Nothing Then c.IsEnabled = bln
        Next
    End Sub

    ''' <summary>
    ''' One of the four output buttons (プレビュー, 印刷, Excel, PDF) for the output run of d.8
    ''' RibbonButton_Syuturyokusaki_Click: the button whose Tag carries the "*" marker is the chosen
    ''' one, and its output mode ("Preview", "Printer", "Excel", "PDF", from its name) is handed back
    ''' for Disp_Preview.
    ''' </summary>
    Public Sub RibbonButtonAllClick(str出力機能ボタン_大 As String, ByRef strOutMode As String, rbn As Microsoft.Windows.Controls.Ribbon.RibbonButton)
        If rbn Is Nothing OrElse Not CStr(If(rbn.Tag, "")).StartsWith("*") Then Exit Sub
        Select Case rbn.Name
            Case "RibbonButton_Preview" : strOutMode = "Preview"
            Case "RibbonButton_Printer" : strOutMode = "Printer"
            Case "RibbonButton_Excel" : strOutMode = "Excel"
            Case "RibbonButton_PDF" : strOutMode = "PDF"
        End Select
    End Sub

End Class
