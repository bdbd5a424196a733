Option Strict Off
Option Explicit On

''' <summary>
''' Display steps of the condition window that its other pieces (H2_JyokeSentaku.Kaishi/.JyokenNext, H2_JyokeSentaku.AtaiGotFocus)
''' call and no file held.
''' </summary>
Partial Public Class H2_JyokeSentaku

    ''' <summary>
    ''' Shows the order document's conditions (gstrPDF条件, lines joined by "[改行]") in the 発注者条件 boxes of the
    ''' condition and detail tabs.
    ''' </summary>
    Private Sub PDF条件表示設定()
        Dim str As String = Replace(If(H2_SP_Yobidashi.gstrPDF条件, ""), H2_SP_Yobidashi.strCellReturn, vbCrLf)
        TextBox_pdf条件.Text = str
        TextBox_pdf条件_明細.Text = str
    End Sub

    ''' <summary>The deferred first condition step (queued at SystemIdle so it runs once the window has rendered).</summary>
    Private Sub jyokenKoushin表示()
        JyokenNext(_strHacyusya, 0, 0)
    End Sub

    ''' <summary>The deferred refresh of the grids after the conditions were set.</summary>
    Private Sub jyokenKoushin()
        Disp_dgr()
    End Sub

    ''' <summary>Opens the value combo's list on the earlier choice (queued after the drop-down has opened).</summary>
    Private Sub Atai_cbx_GotFocusOpen(ByVal sender As Object, ByVal intSelIndex As Integer)
        Dim cbx = TryCast(sender, ComboBox)
        If cbx Is Nothing Then Exit Sub
        If intSelIndex >= 0 AndAlso intSelIndex < cbx.Items.Count Then cbx.SelectedIndex = intSelIndex
        cbx.IsDropDownOpen = True
    End Sub

End Class
