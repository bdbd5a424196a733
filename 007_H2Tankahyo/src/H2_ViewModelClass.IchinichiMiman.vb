' Filters a dictionary of T040 entries, keeping or dropping each one by the first letter of the
' SPKubun value in its M900 block and by the 規格 text of the first table header. The key T040_0 is
' always kept, and the filtered copy replaces the caller's dictionary.
Imports SkClasses.Common.SkStringMath
Imports H2Classes.Model
Imports H2Classes.ViewModel

Partial Public Class H2_ViewModelClass

#Region "当工事該当単価表,単価表の汎用措置・補正行"

#Region "１日未満の施工単価の補正行の削除"
    ''' <summary>
    ''' 単位時間当たり作業量(T040)が１日未満の施工単価の個別補正の表(T900)の明細行を削除します
    ''' </summary>
    ''' <param name="dicT040"></param>
    ''' <remarks>2020.4.8 長さ(ｍ)などの単位を間違えるため機能を削除</remarks>
    Public Sub T040_１日未満補正明細削除(ByRef dicT040 As Dictionary(Of String, String), lstTankahyoHyodai As List(Of Tankahyou_Hyodai)) ' 2022/04/11 lstTankahyoHyodai追加
        Dim skStringMath As New SkStringData
        Dim dicRet As New Dictionary(Of String, String)

        For Each kvP In dicT040
            Dim m900str As String = skStringMath.PrmGet(kvP.Value, "M900", vbTab)

            Dim SPKubun As String = skStringMath.PrmGet(m900str, "SPKubun")
            ' Both sides are made full-width so half-width and full-width spellings of the phrase
            ' match; lstTankahyoHyodai needs at least one item once a key other than T040_0 is
            ' reached.
            If kvP.Key <> "T040_0" AndAlso StrConv(lstTankahyoHyodai(0).規格, VbStrConv.Wide).Contains(StrConv("機械費､労務費のみ", VbStrConv.Wide)) Then
                ' 2022/04/11 規格=「機械費、労務費のみ」の集計表の場合は、集計項目=「材料費」のループを行わない
                If SPKubun.StartsWith("K") Or SPKubun.StartsWith("R") Or SPKubun.StartsWith("X") Then
                    dicRet.Add(kvP.Key, dicT040(kvP.Key))
                End If
            Else
                ' Checked only when the first 規格 test fails, so a 規格 containing both phrases
                ' follows the K/R/X rule.
                If kvP.Key <> "T040_0" AndAlso StrConv(lstTankahyoHyodai(0).規格, VbStrConv.Wide).Contains(StrConv("材料費のみ", VbStrConv.Wide)) Then
                    ' 2022/04/11 規格=「材料費のみ」の集計表の場合は、集計項目=「機械費」と「労務費」のループを行わない
                    If SPKubun.StartsWith("Z") Or SPKubun.StartsWith("X") Then
                        dicRet.Add(kvP.Key, dicT040(kvP.Key))
                    End If
                Else
                    ' Any other 規格 keeps every entry.
                    dicRet.Add(kvP.Key, dicT040(kvP.Key))
                End If
            End If
        Next
        ' Because dicT040 is ByRef, the caller's variable now refers to the new filtered
        ' dictionary.
        dicT040 = dicRet

    End Sub
#End Region

#End Region


End Class
