Imports H2Classes.Model

Partial Public Class H2_Insatu_Kansu

    ''' <summary>
    ''' True for a line the price-movement table (価格移動表) leaves out of its site-agent (現場代理人) correction: an
    ''' aggregate line (U040_I011_集計 set), whose amount is a sum of other lines. エスティマ集計行有無 looks among these
    ''' for the line of the same カウントID and 明細ID.
    ''' </summary>
    Private Function 価格移動表が行っている現場代理人補正処理を施してはいけない行(ByVal rec As Row_U000_U040) As Boolean
        Return rec IsNot Nothing AndAlso rec.U040_I011_集計.GetValueOrDefault <> 0
    End Function

End Class
