Option Strict Off
Option Explicit On

Partial Public Class H2_SP_JyokenJIdo

    ''' <summary>
    ''' The comparison with the order document's detail list for 枚方市 (called by 発注図書明細との比較, H2_SP_JyokenJIdo.発注図書明細との比較).
    ''' 枚方市 lies in 大阪府 and its detail list carries the same items (SP区分 and 基準構成比 per row) as 大阪府's, so
    ''' its rows are checked by the 大阪府 rule.
    ''' </summary>
    Public Function 発注図書明細との比較_枚方市(Dic施工P明細 As Dictionary(Of String, String), ByVal dic設定 As Dictionary(Of String, Object),
                                           ByRef str未対応コード As String, ByVal blnリストチェックF As Boolean) As Boolean
        Return 発注図書明細との比較_大阪府(Dic施工P明細, dic設定, str未対応コード, blnリストチェックF)
    End Function

End Class
