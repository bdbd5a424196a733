Namespace H2Classes.Model.Data_その他

    ''' <summary>
    ''' The list definitions (一覧定義) of an ordering party, read from the その他 database's list-data table T400
    ''' (DataManager_Sonota, connection Global_Variable.CS_Sonota): the rows whose 名称_区分 (A000) is "一覧定義" and whose
    ''' セクション (A001) is the ordering party or blank (shared by all). Part 007 (H2_SP_Yobidashi.ModeShori, 一覧定義読込) stores
    ''' the result in its settings as "dic一覧定義" (read as "一覧定義_" &amp; code) and the whole text as "一覧定義".
    ''' </summary>
    Public Class data_一覧定義

        Public Const 区分_一覧定義 As String = "一覧定義"

        ''' <summary>
        ''' The definitions by key "一覧定義_" &amp; リストID (value: リストデータ), the party's own row winning over a shared one;
        ''' str一覧定義_全 gets every definition's text, one per line, in row order. Empty when the database gives none.
        ''' </summary>
        Public Function 一覧定義(ByVal str発注者コード As String, ByRef str一覧定義_全 As String) As Dictionary(Of String, String)
            Dim dic As New Dictionary(Of String, String)
            str一覧定義_全 = ""
            Dim ds As New DataSet_Sonota
            Dim dm As New DataManager_Sonota(Global_Variable.CS_Sonota)
            If Not dm.T400_FillBy_LIKE_A000(ds, 区分_一覧定義) Then Return dic
            Dim rows = (From r As DataSet_Sonota.T400Row In ds.T400
                        Where r.RowState <> DataRowState.Deleted AndAlso Not r.IsA010_リストIDNull AndAlso Not r.IsA010_リストデータNull
                        Let sec = If(r.IsA001_セクションNull, "", r.A001_セクション.Trim)
                        Where sec = "" OrElse sec = If(str発注者コード, "").Trim
                        Order By If(sec = "", 0, 1), If(r.IsL003_行Null, 0, r.L003_行)
                        Select r).ToList
            Dim lst全 As New List(Of String)
            For Each r In rows
                dic("一覧定義_" & r.A010_リストID.Trim) = r.A010_リストデータ
            Next
            For Each kvp In dic
                lst全.Add(kvp.Value)
            Next
            str一覧定義_全 = String.Join(vbCrLf, lst全)
            Return dic
        End Function

    End Class

End Namespace
