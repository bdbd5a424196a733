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

Partial Public Class H2_Insatu_ViewModel

    ''' <summary>
    ''' One entry of the page dictionary (_dicPageKomokuAll: item key → its per-page dictionary),
    ''' or the caller's dictionary when the key is missing or holds another kind.
    ''' </summary>
    Public Function dicPageKomokuAll_get(Of TKey, TValue)(dicPageKomokuAll As Dictionary(Of String, Object), strKey As String, dicDefault As Dictionary(Of TKey, TValue)) As Dictionary(Of TKey, TValue)
        If dicPageKomokuAll IsNot Nothing AndAlso strKey IsNot Nothing AndAlso dicPageKomokuAll.ContainsKey(strKey) Then
            Dim found = TryCast(dicPageKomokuAll(strKey), Dictionary(Of TKey, TValue))
            If found IsNot Nothing Then Return found
        End If
        Return dicDefault
    End Function

    ''' <summary>
    ''' The in-house (社内) options are offered only in Program_Mode 1; in every other mode the
    ''' check box is hidden and cleared.
    ''' </summary>
    Public Sub KengenCheck(intProgram_Mode As Integer, chk As CheckBox)
        If chk Is Nothing Then Exit Sub
        If intProgram_Mode = 1 Then
            chk.Visibility = Visibility.Visible
        Else
            chk.IsChecked = False
            chk.Visibility = Visibility.Collapsed
        End If
    End Sub

End Class
