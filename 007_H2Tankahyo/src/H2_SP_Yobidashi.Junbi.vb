Option Strict Off
Option Explicit On

Imports H2Classes.Model

Partial Public Class H2_SP_Yobidashi

    ''' <summary>
    ''' Renkei, normal table run: prepares the table's editing after the table data has been read (gdicT040, the
    ''' condition sets glstsp_Keisu, the additional data _strCSV追加) and before Renkei_実行 opens the condition window.
    ''' - glst_Model_CSVData gets the additional-data rows (ViewModel_Hosyu_Jyoken.Get_Parameter).
    ''' - dic発注者別_基準単価_施工_残置 gets the ordering party's base prices (gdic発注者別_基準単価) that a detail row of this
    '''   table uses (its A001 or SPKijyun_Code, with or without the 3-byte prefix), under "発注者別_基準単価_" &amp; code; Renkei
    '''   hands them back to the outside program with the table.
    ''' - dic歩掛 is left as it is: Renkei hands in a new, empty dictionary, so its rows add nothing to the answer (dicKomoku);
    '''   the table's own rows go back through gdicT040/T041/T420.
    ''' strMasterDB_Name (the applied base-price master) is stored in the settings as 適用基準単価 when they hold none.
    ''' </summary>
    Private Sub Renkei_単価表編集準備(ByRef dic歩掛 As Dictionary(Of String, String),
                                 ByRef dic発注者別_基準単価_施工_残置 As Dictionary(Of String, String),
                                 ByRef glst_Model_CSVData As List(Of SP_CsvPlus),
                                 ByVal strMasterDB_Name As String, ByVal dic設定 As Dictionary(Of String, Object))
        If glst_Model_CSVData Is Nothing Then glst_Model_CSVData = New List(Of SP_CsvPlus)
        Dim vmJyoken As New ViewModel_Hosyu_Jyoken
        Dim lst条件 As New List(Of Sp_JyokenClass)
        Dim lst構成費 As New List(Of SP_KoseihiClass)
        Dim lst一覧定義 As New List(Of SP_ItiranClass)
        vmJyoken.Get_Parameter(glstsp_Keisu, lst条件, lst構成費, lst一覧定義, glst_Model_CSVData, _strCSV, _strCSV追加, "", dic設定)

        If dic発注者別_基準単価_施工_残置 Is Nothing Then dic発注者別_基準単価_施工_残置 = New Dictionary(Of String, String)
        Dim vm As New H2_ViewModelClass
        Dim lstUsed As New List(Of String)
        For Each kvp In gdicT040
            Dim strM900 As String = skData.PrmGet(kvp.Value, "M900", vbTab)
            For Each c In New String() {skData.PrmGet(kvp.Value, "A001", vbTab), skData.PrmGet(strM900, "SPKijyun_Code")}
                If String.IsNullOrWhiteSpace(c) Then Continue For
                If Not lstUsed.Contains(c) Then lstUsed.Add(c)
                Dim cs As String = vm.コード_先頭3バイト削除(c)
                If Not lstUsed.Contains(cs) Then lstUsed.Add(cs)
            Next
        Next
        For Each kvp In gdic発注者別_基準単価
            If lstUsed.Contains(kvp.Key) OrElse lstUsed.Contains(vm.コード_先頭3バイト削除(kvp.Key)) Then
                dic発注者別_基準単価_施工_残置("発注者別_基準単価_" & kvp.Key) = kvp.Value
            End If
        Next

        If dic設定 IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(strMasterDB_Name) AndAlso
           (Not dic設定.ContainsKey("適用基準単価") OrElse String.IsNullOrWhiteSpace(CStr(If(dic設定("適用基準単価"), "")))) Then
            dic設定("適用基準単価") = strMasterDB_Name
        End If
    End Sub

End Class
