''' <summary>
''' Members of H2_Insatu_ViewModel that the print window H2_Insatu calls and no file held.
''' </summary>
Partial Public Class H2_Insatu_ViewModel

    ''' <summary>Enables or disables the window's working areas while a long job runs (H2_Insatu.DispPreview Disp_Preview, H2_Insatu.CodeTukekae code re-assignment).</summary>
    Public Sub GamenIsEnable(bln As Boolean, ParamArray controls() As UIElement)
        For Each c As UIElement In controls
            If c IsNot Nothing Then c.IsEnabled = bln
        Next
    End Sub

    ''' <summary>
    ''' One of the four output buttons (プレビュー, 印刷, Excel, PDF) for the output run of H2_Insatu.Syuturyokusaki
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

Partial Public Class H2_Insatu_ViewModel

    ''' <summary>
    ''' A saved subcontractor (下請負人) text of the new-form breakdown, kept in the learning table
    ''' T330 under its key name (S005_キー名 / M010_値, as Innsatu_ViewModel.Update_T330_表示幅 keeps the
    ''' output settings); "" when there is none.
    ''' </summary>
    Public Function Get下請負人データ(ds_Gakusyu As H2Classes.Model.DataSet_Gakusyu, strKey As String) As String
        If ds_Gakusyu Is Nothing Then Return ""
        Dim query = From row As H2Classes.Model.DataSet_Gakusyu.T330Row In ds_Gakusyu.T330
                    Where row.S005_キー名 = strKey
        If query.Count > 0 Then Return CStr(query.First.M010_値)
        Return ""
    End Function

    ''' <summary>Stores a subcontractor text under its key name in T330 (saved with DataManager_Gakusyu.T330_Update).</summary>
    Public Function Update下請負人データ(ds_Gakusyu As H2Classes.Model.DataSet_Gakusyu, strValue As String, strKey As String) As Boolean
        If ds_Gakusyu Is Nothing Then Return False
        Dim query = From row As H2Classes.Model.DataSet_Gakusyu.T330Row In ds_Gakusyu.T330
                    Where row.S005_キー名 = strKey
        If query.Count > 0 Then
            query.First.M010_値 = strValue
        Else
            Dim newRow = ds_Gakusyu.T330.NewT330Row()
            newRow.S005_キー名 = strKey
            newRow.M010_値 = strValue
            ds_Gakusyu.T330.AddT330Row(newRow)
        End If
        Return True
    End Function

End Class

Partial Public Class H2_Insatu_ViewModel

    ''' <summary>
    ''' 帳票定義を変更する (RibbonCheckBox_PaternHenkoCheck, H2_Insatu.PaternHosyu GcSSTeigi): while it is ticked the
    ''' definition list can be edited and the Option設定 group is offered; otherwise the list is locked.
    ''' </summary>
    Public Sub CheckBox_TeigiHenkoChecked(chk As CheckBox, GcSSTeigi As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, Group01_16 As Microsoft.Windows.Controls.Ribbon.RibbonGroup)
        Dim blnHenko As Boolean = (chk IsNot Nothing AndAlso chk.IsChecked = True)
        If GcSSTeigi IsNot Nothing Then GcSSTeigi.Locked = Not blnHenko
        If Group01_16 IsNot Nothing Then Group01_16.Visibility = If(blnHenko, Visibility.Visible, Visibility.Collapsed)
    End Sub

End Class
