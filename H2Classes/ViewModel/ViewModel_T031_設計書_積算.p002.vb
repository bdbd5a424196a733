Imports H2Classes.Model

Namespace H2Classes.ViewModel

    Partial Public Class ViewModel_T031_設計書_積算

        ''' <summary>The estimates (積算ID) an edit has marked for recalculation (Update_再計算フラグ).</summary>
        Public ReadOnly Property lst再計算積算ID As New List(Of Integer)

        ''' <summary>
        ''' Marks the estimate as needing recalculation after an edit of its basic settings (002 Kihon_ViewModel
        ''' Update_active_設計書_積算 calls it when a changed setting affects the amounts). False when there is no
        ''' such estimate.
        ''' </summary>
        Public Function Update_再計算フラグ(ByVal int積算ID As Integer) As Boolean
            If Not lstT031_設計書_積算.Any(Function(x) x.T031_L001_積算ID = int積算ID) Then Return False
            If Not lst再計算積算ID.Contains(int積算ID) Then lst再計算積算ID.Add(int積算ID)
            Return True
        End Function

        ''' <summary>
        ''' Whether the design document holds multiple-document (複数設計書) title or detail lines; checked after
        ''' the estimates are saved (002 Kihon_ViewModel save設計書).
        ''' </summary>
        Public Function 複数設計書チェック() As Boolean
            Return lstT031_複数設計書_表題.Count > 0 OrElse lstT031_複数設計書_明細.Count > 0
        End Function

        ''' <summary>
        ''' Adds the multiple-document (複数設計書) records of construction-cost section int工事費番号 (0 on): its title
        ''' record (積算ID 130000 + 番号 × 10) and one detail record per estimate of the document (積算ID 130000 +
        ''' 番号 × 10 + the estimate's 積算ID), all with the section's values from the screen (002 Kihon_View_複数設計書).
        ''' The detail of estimate 0 has the title's 積算ID, so it is the title record itself (one T031 row).
        ''' </summary>
        Public Function insert_複数設計書レコード(ByVal int工事費番号 As Integer, ByVal row As Row_複数設計書) As Boolean
            Dim title As New Row_T031_設計書_積算 With {.T031_L001_積算ID = 130000 + int工事費番号 * 10}
            Set複数設計書(title, row)
            lstT031_複数設計書_表題.Add(title)
            For Each t In lstT031_設計書_積算
                Dim m As Row_T031_設計書_積算 = If(t.T031_L001_積算ID = 0, title, New Row_T031_設計書_積算 With {.T031_L001_積算ID = 130000 + int工事費番号 * 10 + t.T031_L001_積算ID})
                Set複数設計書(m, row)
                lstT031_複数設計書_明細.Add(m)
            Next
            Return True
        End Function

        ''' <summary>The title record of section int工事費番号 takes the section's values from the screen; False when it has none.</summary>
        Public Function update_複数設計書レコード(ByVal int工事費番号 As Integer, ByVal row As Row_複数設計書) As Boolean
            Dim title As Row_T031_設計書_積算 = lstT031_複数設計書_表題.FirstOrDefault(Function(x) x.T031_L001_積算ID = 130000 + int工事費番号 * 10)
            If title Is Nothing Then Return False
            Set複数設計書(title, row)
            Return True
        End Function

        ''' <summary>
        ''' Removes the title and detail records of the sections from int工事費数 on (the sections the screen no longer
        ''' has); 0, as for a document of a single section, removes them all.
        ''' </summary>
        Public Function delete_複数設計書レコード(ByVal int工事費数 As Integer) As Boolean
            Dim past As Func(Of Row_T031_設計書_積算, Boolean) = Function(x) (x.T031_L001_積算ID - 130000) \ 10 >= int工事費数
            lstT031_複数設計書_表題.RemoveAll(Function(x) past(x))
            lstT031_複数設計書_明細.RemoveAll(Function(x) past(x))
            Return True
        End Function

        Private Shared Sub Set複数設計書(ByVal t As Row_T031_設計書_積算, ByVal row As Row_複数設計書)
            t.T031_A010_工事費番号 = row.工事費番号
            t.T031_A017_工事費名 = row.工事費名
            t.T031_A030_グループ名 = row.グループ名
            t.T031_A044_経費区分マスター_階層標準ユーザー = row.経費区分_階層標準ユーザー
            t.T031_A044_経費区分マスター_階層ID = row.経費区分_階層ID
            t.T031_A006_経費区分マスター_区分 = row.経費区分_区分
            t.T031_A008_経費区分マスター_タイプ = row.経費区分_タイプ
            t.T031_A007_経費区分マスター_標準ユーザー = row.経費区分_標準ユーザー
            t.T031_A001_経費区分マスター_ID = row.経費区分_ID
            t.T031_D001_経費区分マスター_対象年月日 = row.経費区分マスター_対象年月日
            t.T031_D010_経費区分マスター_更新日 = row.経費区分マスター_更新日
            If Not String.IsNullOrEmpty(row.経費区分マスター_更新番号) Then t.T031_I050_経費区分マスター_更新番号 = CInt(row.経費区分マスター_更新番号)
            t.T031_A042_計算設定マスター_標準ユーザー = row.計算設定_標準ユーザー
            t.T031_A042_計算設定マスター_ID = row.計算設定_ID
        End Sub

    End Class

End Namespace
