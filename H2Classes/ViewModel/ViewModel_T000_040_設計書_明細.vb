Imports SkClasses.Common.SkStringMath

Namespace H2Classes.ViewModel

    ''' <summary>
    ''' Rules on one line (T000/T040, U000/U040) of a design document that the printing part applies to its names.
    ''' </summary>
    Public Class ViewModel_T000_040_設計書_明細

        ''' <summary>
        ''' The text added behind a line's name when the estimate applies a five-day-week correction (週休２日の補正):
        ''' the estimate's 週休補正区分 in brackets, for labour lines (区分 D) and for lines the estimate names in its
        ''' market-price correction factors (str週休補正係数_市場単価 holds an entry for the line's 明細ID in M900); ""
        ''' when the estimate has no correction ("" or 補正なし), the line's 週休補正処理 is しない, or the line is of
        ''' another kind.
        ''' </summary>
        Public Function Get_MeiBack(ByVal str区分 As String, ByVal str週休補正区分 As String, ByVal str週休補正係数_市場単価 As String,
                                    ByVal strM900 As String, ByVal str週休補正処理 As String) As String
            If String.IsNullOrWhiteSpace(str週休補正区分) OrElse str週休補正区分.Trim = "補正なし" Then Return ""
            If If(str週休補正処理, "").Trim = "しない" Then Return ""
            Dim blnTarget As Boolean = If(str区分, "").Trim = "D"
            If Not blnTarget AndAlso Not String.IsNullOrWhiteSpace(str週休補正係数_市場単価) Then
                Dim sd As New SkStringData
                Dim strID As String = sd.PrmGet(If(strM900, ""), "明細ID")
                If strID <> "" AndAlso str週休補正係数_市場単価.Contains("週休補正係数_市場単価" & strID) Then blnTarget = True
            End If
            If Not blnTarget Then Return ""
            Return "（" & str週休補正区分.Trim & "）"
        End Function

    End Class

End Namespace
