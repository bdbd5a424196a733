''' <summary>Pattern captions of the print window that H2_Insatu_ViewModel gives and no file held.</summary>
Partial Public Class H2_Insatu_ViewModel

    ''' <summary>
    ''' Shows the chosen report pattern (dic帳票パターン: パターン名, 備考) and the code re-assignment pattern in use
    ''' (dicコード付替パターン, Nothing when none) in the window's captions; the re-assignment caption keeps its label
    ''' "コード付替パターン:".
    ''' </summary>
    Public Sub chyohyoPaternmei(ByVal TextBlock_CodeTukekaePatern As TextBlock, ByVal TextBlock_ChyohyoPatern As TextBlock,
                                ByVal TextBlock_ChyohyoPaternMei As TextBlock, ByVal TextBlock_ChyohyoPaternBiko As TextBlock,
                                ByVal dic帳票パターン As Dictionary(Of String, Object), ByVal dicコード付替パターン As Dictionary(Of String, Object))
        Dim dic As New SkClasses.Common.Dictionary
        Dim strパターン名 As String = ""
        Dim str備考 As String = ""
        If dic帳票パターン IsNot Nothing Then
            strパターン名 = CStr(dic.ValueGet(dic帳票パターン, "パターン名", ""))
            str備考 = CStr(dic.ValueGet(dic帳票パターン, "備考", ""))
        End If
        If TextBlock_ChyohyoPatern IsNot Nothing Then TextBlock_ChyohyoPatern.Text = strパターン名
        If TextBlock_ChyohyoPaternMei IsNot Nothing Then TextBlock_ChyohyoPaternMei.Text = strパターン名
        If TextBlock_ChyohyoPaternBiko IsNot Nothing Then TextBlock_ChyohyoPaternBiko.Text = str備考
        If TextBlock_CodeTukekaePatern IsNot Nothing Then
            Dim strコード付替 As String = ""
            If dicコード付替パターン IsNot Nothing Then strコード付替 = CStr(dic.ValueGet(dicコード付替パターン, "パターン名", ""))
            TextBlock_CodeTukekaePatern.Text = "コード付替パターン:" & strコード付替
        End If
    End Sub

    ''' <summary>
    ''' The code re-assignment pattern the report pattern strパターンID names in its 定義情報 (item コード付替パターンID, the
    ''' settings row with the コード付替 button) goes to strコード付替パターンID; "" when the pattern names none or one that
    ''' dicコード付替 does not hold. False only when the lookup fails.
    ''' </summary>
    Public Function CodeTuekekaePatern_Set(ByVal strパターンID As String, ByRef strコード付替パターンID As String,
                                           ByVal dic帳票 As Dictionary(Of String, Object),
                                           ByVal dicコード付替 As Dictionary(Of String, Object)) As Boolean
        Try
            Dim dic As New SkClasses.Common.Dictionary
            Dim sd As New SkClasses.Common.SkStringMath.SkStringData
            strコード付替パターンID = ""
            If dic帳票 Is Nothing OrElse strパターンID Is Nothing OrElse Not dic帳票.ContainsKey(strパターンID) Then Return True
            Dim dicパターン = TryCast(dic帳票(strパターンID), Dictionary(Of String, Object))
            If dicパターン Is Nothing Then Return True
            Dim strID As String = Trim(sd.PrmGet(dic.ValueGet(dicパターン, "定義情報", ""), "コード付替パターンID"))
            If strID <> "" AndAlso dicコード付替 IsNot Nothing AndAlso dicコード付替.ContainsKey(strID) Then strコード付替パターンID = strID
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the template list of a report pattern: one TemplateProperty per template entry (dictionary value) of
    ''' dic帳票パターン, in its order, filled by set帳票パターン同期, as H2_Insatu_ViewModelPatern does for its list; their
    ''' IDs go to strTemplateID (strTemplateID_Set). Text entries (パターン名, 定義情報 ...) are not templates.
    ''' </summary>
    Public Sub lstTemplateproperty_Set(ByVal dic帳票パターン As Dictionary(Of String, Object), ByRef strTemplateID() As String,
                                       ByRef lstTemplateProperty As List(Of TemplateProperty), ByVal Ribbon As Object,
                                       ByVal dicPageKomokuAll As Dictionary(Of String, Object))
        If lstTemplateProperty Is Nothing Then lstTemplateProperty = New List(Of TemplateProperty)
        lstTemplateProperty.Clear()
        If dic帳票パターン Is Nothing Then Exit Sub
        For Each element As KeyValuePair(Of String, Object) In dic帳票パターン
            Dim dic単票定義 = TryCast(element.Value, Dictionary(Of String, Object))
            If dic単票定義 Is Nothing Then Continue For
            Dim recTemplateProperty As New TemplateProperty
            If set帳票パターン同期(dic単票定義, recTemplateProperty) = False Then
                MessageBox.Show(" dic定義 とTemplatePropertyの同期に失敗しました")
            End If
            lstTemplateProperty.Add(recTemplateProperty)
        Next
        strTemplateID_Set(strTemplateID, lstTemplateProperty)
    End Sub

    ''' <summary>
    ''' The template IDs of lstTemplateProperty into strTemplateID, in the same order (at least 11 slots); the other
    ''' slots hold "0", the empty-slot mark the output loop (H2_Insatu.DispPreview Disp_Preview) skips.
    ''' </summary>
    Public Sub strTemplateID_Set(ByRef strTemplateID() As String, ByVal lstTemplateProperty As List(Of TemplateProperty))
        If strTemplateID Is Nothing OrElse strTemplateID.Length < lstTemplateProperty.Count Then ReDim Preserve strTemplateID(Math.Max(10, lstTemplateProperty.Count - 1))
        For i As Integer = 0 To strTemplateID.Length - 1
            strTemplateID(i) = If(i < lstTemplateProperty.Count, lstTemplateProperty(i).テンプレートID, "0")
        Next
    End Sub

    ''' <summary>
    ''' The tables a 内訳表_単価表形式 template prints, read from the tick boxes of its row in the template list (columns 6 to
    ''' 9: 内訳表, 標準単価表, 特別単価表, 機械運転単価表, as H2_Insatu_ViewModelPatern lays them out), in the 対象表 text form
    ''' of H2_Insatu_ViewModelSettei: each ticked name with a leading space (" 内訳表 機械運転単価表").
    ''' </summary>
    Public Sub gcSSteigiHyoGet(ByVal intRowIndex As Integer, ByRef strTaisyoHyo As String, ByVal GcSSTeigi As GrapeCity.Windows.SpreadGrid.GcSpreadGrid)
        Dim strKubunName() As String = Split("内訳表,標準単価表,特別単価表,機械運転単価表", ",")
        strTaisyoHyo = ""
        For ii As Integer = 0 To strKubunName.Length - 1
            Dim v As Object = GcSSTeigi(intRowIndex, 6 + ii).Value
            If v IsNot Nothing AndAlso CStr(v).Trim.ToLower = "true" Then strTaisyoHyo &= " " & strKubunName(ii)
        Next
    End Sub

    ''' <summary>Stores the template's 対象表 both in its TemplateProperty and in its entry of the report pattern.</summary>
    Public Sub TaisyoHyocheckUpdate(ByVal intRowIndex As Integer, ByVal strTaisyoHyo As String,
                                    ByRef recTemplateProperty As TemplateProperty, ByRef dic単票定義 As Dictionary(Of String, Object))
        recTemplateProperty.対象表 = strTaisyoHyo
        If dic単票定義 IsNot Nothing Then dic単票定義("対象表") = strTaisyoHyo
    End Sub

End Class
