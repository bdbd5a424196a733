Option Strict Off
Option Explicit On

Imports System.Text.RegularExpressions

''' <summary>
''' Variable and composition helpers of H2_ViewModelClass that the condition window (H2_JyokeSentaku.Kaishi, H2_JyokenSentaku)
''' and the maintenance window (View_Hosyu_Jyoken.CsvPlusEdit) call and no file held. The composition variables are named by
''' letter, number and "r" as H2_SP_Keisan builds them ("Z1r" = Z1_Percentage of the condition set): K 機械, R 労務,
''' Z 材料, S 市場単価.
''' </summary>
Partial Public Class H2_ViewModelClass

    Private Shared ReadOnly 構成比変数 As New Regex("^([KRZS])(\d+)r$")

    ''' <summary>
    ''' After the conditions changed: when one condition set is left, every composition variable takes that set's
    ''' percentage (K1r = K1_Percentage ...). Other variables and several remaining sets leave the values as they are.
    ''' </summary>
    Public Sub Henko_Hensu(ByVal lstTankahyoHensu As List(Of Tankahyou_Hensu), ByVal lstJyoken As List(Of H2Classes.Model.JyokenClass))
        If lstTankahyoHensu Is Nothing OrElse lstJyoken Is Nothing OrElse lstJyoken.Count <> 1 Then Exit Sub
        For Each h In lstTankahyoHensu
            Dim m = 構成比変数.Match(If(h.変数, "").Trim)
            If Not m.Success Then Continue For
            Try
                Dim v As Object = CallByName(lstJyoken(0), m.Groups(1).Value & m.Groups(2).Value & "_Percentage", CallType.Get)
                If v IsNot Nothing AndAlso IsNumeric(v) Then h.値 = CDec(v)
            Catch ex As MissingMemberException
                ' A number the condition set has no percentage for keeps its value.
            End Try
        Next
    End Sub

    ''' <summary>The table's composition ratios: the sums of its K/R/Z/S composition variables (機械, 労務, 材料, 市場単価).</summary>
    Public Sub set_構成比_FromTankahyou_Meisai(ByVal lstTankahyoHensu As List(Of Tankahyou_Hensu), ByRef dec機械 As Decimal, ByRef dec労務 As Decimal,
                                            ByRef dec材料 As Decimal, ByRef dec市場単価 As Decimal)
        dec機械 = 0 : dec労務 = 0 : dec材料 = 0 : dec市場単価 = 0
        If lstTankahyoHensu Is Nothing Then Exit Sub
        For Each h In lstTankahyoHensu
            Dim m = 構成比変数.Match(If(h.変数, "").Trim)
            If Not m.Success Then Continue For
            Select Case m.Groups(1).Value
                Case "K" : dec機械 += h.値
                Case "R" : dec労務 += h.値
                Case "Z" : dec材料 += h.値
                Case "S" : dec市場単価 += h.値
            End Select
        Next
    End Sub

    ''' <summary>
    ''' After a drag-fill in a grid: the text of the dragged cells' row (intRow) is copied into every cell of the filled
    ''' range, column by column.
    ''' </summary>
    Public Sub DragFillMoji(ByVal spread As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ByVal e As GrapeCity.Windows.SpreadGrid.DragEventArgs, ByVal intRow As Integer)
        If spread Is Nothing OrElse e Is Nothing OrElse e.ToRange Is Nothing OrElse intRow < 0 Then Exit Sub
        Dim r = e.ToRange
        For row As Integer = r.Row To r.Row + r.RowCount - 1
            If row = intRow Then Continue For
            For col As Integer = r.Column To r.Column + r.ColumnCount - 1
                spread.Cells(row, col).Value = spread.Cells(intRow, col).Value
            Next
        Next
    End Sub

End Class
