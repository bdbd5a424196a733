Imports H2Classes.Model

''' <summary>
''' Constants and the look-up key the H2_Insatu_Kansu pieces use and no file declared, written from their
''' callers (H2_Insatu_Kansu.Kenchiku / .HensuItiran).
''' </summary>
Partial Public Class H2_Insatu_Kansu

    ' T152 attribute kinds, the numbers of column I011_属性 (0 シート名, 1 メモ, 2 タイトル, 3 選択項目,
    ' 4 項目値, 5 一覧選択, 6 計算式, 7 特記): H2_Insatu_Kansu.HensuItiran 項目計算_変数一覧_*.
    Friend Const gcnT152_FUNCTION_3 As Short = 3
    Friend Const gcnT152_VALUE_4 As Short = 4
    Friend Const gcnT152_CALC_6 As Short = 6

    ''' <summary>
    ''' The key of one parts row (T042 of a design document / U042 of a work copy): design document number,
    ''' variable name, estimate number and hierarchy ID (H2_Insatu_Kansu.Kenchiku 項目計算_標準_部材集計_sub).
    ''' </summary>
    Public Class 設計書と変数で部材取得キー
        Public Property 設計書No As Integer
        Public Property 変数名 As String
        Public Property 積算ID As Integer
        Public Property 階層ID As Integer

        ''' <summary>True for the T042 row of this design document, estimate, hierarchy and variable name.</summary>
        Public Function キー_設計書と変数名で部材_積算ID_階層ID_Selector(row As DataSet_Sekkeisyo.T042Row) As Boolean
            If row.IsL000_設計書NoNull OrElse row.IsL001_積算NoNull OrElse row.IsL002_階層IDNull OrElse row.IsA001_Key_変数名_一覧名_規格順序_選択順Null Then Return False
            Return row.L000_設計書No = 設計書No AndAlso row.L001_積算No = 積算ID AndAlso row.L002_階層ID = 階層ID AndAlso
                   row.A001_Key_変数名_一覧名_規格順序_選択順 = 変数名
        End Function

        ''' <summary>The same test on the U042 row of a work copy.</summary>
        Public Function キー_設計書と変数名で部材_積算ID_階層ID_Selector(row As DataSet_Sagyo.U042Row) As Boolean
            If row.IsL000_設計書NoNull OrElse row.IsL001_積算NoNull OrElse row.IsL002_階層IDNull OrElse row.IsA001_Key_変数名_一覧名_規格順序_選択順Null Then Return False
            Return row.L000_設計書No = 設計書No AndAlso row.L001_積算No = 積算ID AndAlso row.L002_階層ID = 階層ID AndAlso
                   row.A001_Key_変数名_一覧名_規格順序_選択順 = 変数名
        End Function
    End Class

End Class
