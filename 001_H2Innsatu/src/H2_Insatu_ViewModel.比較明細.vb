Imports H2Classes.Model

''' <summary>
''' Members of the design-document comparison that the code calls and no file held:
''' 比較_単位 (called by 比較_発注図書_積算) and 比較_発注図書_積算_明細, the one-row form of
''' 比較_発注図書_積算 that 005 (VB6_Innsatu, 相違明細の検索) calls with one row of the ordered
''' document (PDF) and one row of the estimate in memory.
''' </summary>
Partial Public Class H2_Insatu_ViewModel

    ''' <summary>Units match when they are equal after trimming and widening (so "%" equals "％").</summary>
    Private Function 比較_単位(str単位1 As String, str単位2 As String) As Boolean
        Dim s1 As String = Strings.StrConv(If(str単位1, "").Trim, VbStrConv.Wide)
        Dim s2 As String = Strings.StrConv(If(str単位2, "").Trim, VbStrConv.Wide)
        Return s1 = s2
    End Function

    ''' <summary>
    ''' Compares one ordered-document row with one estimate row by the items listed in
    ''' dicPrm("チェック_比較項目") (名規, 数量, 単位), with the rules of 比較_発注図書_積算: 区分 A counts
    ''' as 1 式, names are compared widened and then through 比較_名規. True when no listed item differs.
    ''' </summary>
    Public Function 比較_発注図書_積算_明細(row_pdf As Row_U000_U040, rowメモリ As Row_U000_U040, ByRef dicPrm As Dictionary(Of String, Object)) As Boolean
        Try
            If row_pdf Is Nothing OrElse rowメモリ Is Nothing Then Return False
            Dim clsData As New SkClasses.Common.SkStringMath.SkStringData
            Dim str比較項目 As String = ""
            If dicPrm IsNot Nothing AndAlso dicPrm.ContainsKey("チェック_比較項目") Then str比較項目 = CStr(dicPrm("チェック_比較項目"))

            Dim str名称 As String = If(row_pdf.U040_A011_名称, "")
            Dim str規格 As String = If(row_pdf.U040_A012_規格, "")
            Dim str単位 As String = If(row_pdf.U040_A014_単位, "")
            Dim decSuryo As Decimal = If(row_pdf.U040_C010_数量, 0D)
            If If(row_pdf.U040_A006_区分, "").Trim = "A" Then
                decSuryo = 1
                str単位 = "式"
            End If

            Dim str名称_rec As String = If(rowメモリ.U040_A011_名称, "")
            Dim str規格_rec As String = If(rowメモリ.U040_A012_規格, "")
            If String.IsNullOrWhiteSpace(str名称_rec) Then
                str名称_rec = clsData.PrmGet(rowメモリ.U040_M032_M_予備1, "A011")
                str規格_rec = clsData.PrmGet(rowメモリ.U040_M032_M_予備1, "A012")
            End If
            Dim str単位_rec As String = If(rowメモリ.U040_A014_単位, "")
            Dim decSuryo_rec As Decimal = If(rowメモリ.U040_C010_数量, 0D)

            If str比較項目.Contains("名規") Then
                If Not (Strings.StrConv(str名称.Trim, VbStrConv.Wide) = Strings.StrConv(str名称_rec.Trim, VbStrConv.Wide) AndAlso
                        Strings.StrConv(str規格.Trim, VbStrConv.Wide) = Strings.StrConv(str規格_rec.Trim, VbStrConv.Wide)) Then
                    If Not 比較_名規(clsData.KeywordHenkanToKey(str名称), clsData.KeywordHenkanToKey(str規格),
                                   clsData.KeywordHenkanToKey(str名称_rec), clsData.KeywordHenkanToKey(str規格_rec), dicPrm) Then Return False
                End If
            End If
            If str比較項目.Contains("単位") AndAlso Not String.IsNullOrWhiteSpace(str単位) Then
                If Not 比較_単位(str単位, str単位_rec) Then Return False
            End If
            If str比較項目.Contains("数量") AndAlso decSuryo <> 0 Then
                If decSuryo <> decSuryo_rec Then Return False
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Marks one differing item of the design-document comparison (H2_Insatu_ViewModel.設計書比較先
    ''' 設計書比較_先_sub): when the two values differ, the row gets "item=×:A⇔B" and strChk "×",
    ''' the way the 明細数 check there writes it.
    ''' </summary>
    Private Sub 設計書比較_先_sub_相違箇所(strMode As String, ByRef recTreeview_00 As TreeView_Model, ByRef oChild_01 As TreeView_Model,
                                      str項目 As String, strValue00 As String, strValue01 As String, ByRef strChk As String)
        If If(strValue00, "").Trim = If(strValue01, "").Trim Then Exit Sub
        Dim oP As New SkClasses.Common.SkStringMath.SkStringData
        recTreeview_00.Item = oP.PrmSet(recTreeview_00.Item, str項目 & "=×:" & strValue00 & "⇔" & strValue01)
        strChk = "×"
    End Sub

End Class
