''' <summary>
''' get_SeikaFileNameString with the template list, the basic items and the pattern ID, which d
''' (d.7.xaml.vb get_SeikaFileNameString) and h2_innsatu_ExecelOutPut (Kaishi) call and no file held.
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

End Class
