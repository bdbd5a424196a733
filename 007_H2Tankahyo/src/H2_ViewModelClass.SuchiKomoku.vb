' Rewrites a condition-selection display name for numeric items by spacing out fixed bracketed
' prefixes, dropping "変数_", and relabelling the 厚み補正 part.
Imports SkClasses.Common
Imports SkClasses.CommonDatum
Imports System.Windows

Partial Public Class H2_ViewModelClass

#Region "条件選択名数値項目編集"
    ''' <summary>
    ''' 条件選択名数値項目編集
    ''' </summary>
    ''' <param name="strDisp"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function 条件選択名数値項目編集(strDisp) As String
        '一旦スペースを入れた項目を設定して抜き出し	
        strDisp = skData.skReplace(strDisp, "[締固め密度国", "[締固め密度 国")
        strDisp = skData.skReplace(strDisp, "[厚み補正国", "[厚み補正 国")

        strDisp = skData.skReplace(strDisp, "変数_", "")

        ' Only the text after the first 厚み補正 is rewritten; the part before it is kept as is.
        If strDisp.Contains("厚み補正") = True Then
            Dim strBase As String = Split(strDisp, "厚み補正", 2)(1)
            ' Replace with start 1 and count 1 changes only the first 国 and the first 都 after
            ' 厚み補正, so later occurrences stay unchanged.
            strBase = Replace(strBase, "国", "基準計算厚", 1, 1)
            strBase = Replace(strBase, "都", "入力値", 1, 1)
            strDisp = Split(strDisp, "厚み補正")(0) + "厚み補正 " + strBase
        End If
        条件選択名数値項目編集 = strDisp
    End Function
#End Region

End Class
