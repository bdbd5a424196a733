''' <summary>
''' get_SeikaFileNameString with the template list, the basic items and the pattern ID, which d
''' (H2_Insatu.CyohyoButton.vb get_SeikaFileNameString) and h2_innsatu_ExecelOutPut (Kaishi) call and no file held; and which report a
''' work book handed to the writer belongs to (TemplateNoOfFile, for the writer's page build).
''' </summary>
Partial Public Class H2_Insatu_ViewModel

    ''' <summary>
    ''' The name of an output file (without folder and extension): the construction name 工事名1 of
    ''' the basic items, or the pattern ID when it is empty; for one template (intNo 0 or more) its
    ''' template name is appended. intNo = -1 names the output of the whole pattern.
    ''' </summary>
    Public Function get_SeikaFileNameString(intNo As Integer, lstTemplateProperty As List(Of TemplateProperty), dic基本項目 As Dictionary(Of String, String), strパターンID As String) As String
        Dim str工事名 As String = ""
        If dic基本項目 IsNot Nothing AndAlso dic基本項目.ContainsKey("工事名1") Then
            ' The item is stored as "項目値=…;属性=…;タイプ=…": its 項目値 is the name, as the window title takes it.
            Dim sd As New SkClasses.Common.SkStringMath.SkStringData
            str工事名 = Replace(sd.KeywordHenkanToKey(sd.PrmGet(dic基本項目("工事名1"), "項目値")), vbCrLf, " ")
        End If
        Dim strName As String = If(String.IsNullOrWhiteSpace(str工事名), If(strパターンID, ""), str工事名.Trim)
        If intNo >= 0 AndAlso lstTemplateProperty IsNot Nothing AndAlso intNo < lstTemplateProperty.Count Then
            Dim strTemplate As String = lstTemplateProperty(intNo).テンプレート名
            If Not String.IsNullOrWhiteSpace(strTemplate) Then strName &= "_" & strTemplate.Trim
        End If
        Return strName
    End Function

    ''' <summary>
    ''' Index in lstTemplateProperty of the report a work book belongs to, by the name d saved it under: a template
    ''' book "パターンID_テンプレートID" and its size digit (TemplateRead_fromField_toFile), a cover book (blnCover)
    ''' "パターン名_テンプレートID成果", in split-site output with "_<sheet no.>" (Disp_Preview_Hyoshi; パターン名 of the
    ''' pattern in dic帳票). The whole name is compared, so T1's book "P_T10" is not taken for T10's; -1 when none fits.
    ''' </summary>
    Public Function TemplateNoOfFile(strFile As String, blnCover As Boolean, strパターンID As String, dic帳票 As Dictionary(Of String, Object),
                                     lstTemplateProperty As List(Of TemplateProperty)) As Integer
        Dim strName As String = System.IO.Path.GetFileNameWithoutExtension(strFile)
        Dim strHead As String = strパターンID
        If blnCover Then
            Dim clsDic As New SkClasses.Common.Dictionary
            strHead = CStr(clsDic.ValueGet(clsDic.ValueGet(dic帳票, strパターンID, New Dictionary(Of String, Object)), "パターン名", ""))
        End If
        If lstTemplateProperty Is Nothing Then Return -1
        For i As Integer = 0 To lstTemplateProperty.Count - 1
            Dim strKey As String = strHead & "_" & lstTemplateProperty(i).テンプレートID
            If blnCover Then
                If strName = strKey & "成果" OrElse strName.StartsWith(strKey & "成果_", StringComparison.Ordinal) Then Return i
            ElseIf strName.Length = strKey.Length + 1 AndAlso strName.StartsWith(strKey, StringComparison.Ordinal) AndAlso "012".Contains(strName.Last) Then
                Return i
            End If
        Next
        Return -1
    End Function

End Class
