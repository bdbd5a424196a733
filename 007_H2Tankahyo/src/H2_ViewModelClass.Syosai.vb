Option Strict Off
Option Explicit On

Imports SkClasses.Common.SkStringMath

''' <summary>
''' Condition-window helpers of H2_ViewModelClass that H2_JyokeSentaku.SyosaiShitei/.JyokenNext/.TabControl and H2_JyokeSentaku.MeisaiCheck call and no file
''' held: the detail (詳細な指定) choice of a row, whether its list needs showing, the list rows ("…の一覧") of the
''' table's list-priced details and the condition-combo entries (T055) of the details.
''' </summary>
Partial Public Class H2_ViewModelClass

    ''' <summary>
    ''' Whether the detail list (lstItiran, filled by 詳細な指定_ComboBoxList) must be shown: "何もしない" when it is
    ''' empty, "表示しない" when one entry is left or the learned value names one of them (it is applied without
    ''' asking), "表示する" otherwise.
    ''' </summary>
    Public Function DispItiran_Hantei_詳細(ByVal str条件一覧_Disp As String, ByVal strPDF条件 As String, ByVal lstItiran As List(Of ListClass),
                                         ByVal lstJyokenMeisai As List(Of Jyoken_Meisai), ByVal intGyo As Integer,
                                         ByVal dic設定 As Dictionary(Of String, Object), ByVal lstKisoTanka As List(Of KisoTanka),
                                         ByVal strGakusyuvalue As String) As String
        If lstItiran Is Nothing OrElse lstItiran.Count = 0 Then Return "何もしない"
        If lstItiran.Count = 1 Then Return "表示しない"
        If Not String.IsNullOrWhiteSpace(strGakusyuvalue) AndAlso
           lstItiran.Any(Function(x) x.Name = strGakusyuvalue OrElse x.Disp = strGakusyuvalue) Then Return "表示しない"
        Return "表示する"
    End Function

    ''' <summary>
    ''' The detail choice made in row intGyo's combo: the row keeps its name (詳細な指定) and display; a direct price
    ''' entry (直接単価入力) sets bln直接計算F and asks for the conditions to be set again (int条件再設定F = 1).
    ''' </summary>
    Public Sub ComboBox_詳細な指定Sub(ByVal lstJyokenMeisai As List(Of Jyoken_Meisai), ByVal lstTankahyoMeisai As List(Of Tankahyou_Meisai),
                                   ByVal strName As String, ByVal strDisp As String, ByRef intGyo As Integer, ByRef int条件再設定F As Integer,
                                   ByVal dic設定 As Dictionary(Of String, Object), ByRef bln直接計算F As Boolean, ByVal lstKisoTanka As List(Of KisoTanka))
        If lstJyokenMeisai Is Nothing OrElse intGyo < 0 OrElse intGyo >= lstJyokenMeisai.Count Then Exit Sub
        lstJyokenMeisai(intGyo).詳細な指定 = If(strName, "")
        lstJyokenMeisai(intGyo).CbxDisp = If(strDisp, "")
        If If(strDisp, "").Contains("直接単価入力") OrElse If(strName, "").Contains("直接単価入力") Then
            bln直接計算F = True
            int条件再設定F = 1
        End If
    End Sub

    ''' <summary>
    ''' Adds a list row ("&lt;name&gt;の一覧") to the conditions for each detail whose price comes from a list definition
    ''' (一覧定義) and has none yet, in the first empty condition row. intSyasai >= 0 limits it to that detail row.
    ''' </summary>
    Public Sub JyokenMeiasi_Itiran追加(ByVal lstJyoken As List(Of H2Classes.Model.JyokenClass), ByVal intSyasai As Integer,
                                     ByVal lstJyokenMeisai As List(Of Jyoken_Meisai), ByVal lstTankahyoMeisai As List(Of Tankahyou_Meisai),
                                     ByVal lstTankahyoHyodai As List(Of Tankahyou_Hyodai), ByVal lstKisoTanka As List(Of KisoTanka),
                                     ByVal dic設定 As Dictionary(Of String, Object), ByVal str条件_発注者 As String)
        If lstJyokenMeisai Is Nothing OrElse lstTankahyoMeisai Is Nothing Then Exit Sub
        For i As Integer = 0 To lstTankahyoMeisai.Count - 1
            If intSyasai >= 0 AndAlso i <> intSyasai Then Continue For
            Dim m = lstTankahyoMeisai(i)
            If String.IsNullOrWhiteSpace(m.一覧定義) OrElse String.IsNullOrWhiteSpace(m.名称) Then Continue For
            Dim strTitle As String = m.名称 & "の一覧"
            If lstJyokenMeisai.Any(Function(x) x.タイトル = strTitle) Then Continue For
            Dim row = lstJyokenMeisai.FirstOrDefault(Function(x) String.IsNullOrWhiteSpace(x.タイトル))
            If row Is Nothing Then Exit For
            row.タイトル = strTitle
            row.選択条件 = ""
            row.CbxDisp = "Visible"
        Next
    End Sub

    ''' <summary>
    ''' Gives every detail with a code a condition-combo entry in T055 when it has none: key "T055_" &amp; code &amp; "_000",
    ''' value the code, name and spec (A001, A011, A012) as the combo entries carry them.
    ''' </summary>
    Public Sub Make_MeisaiToT055(ByVal lstTankahyoMeisai As List(Of Tankahyou_Meisai), ByRef dicT055 As Dictionary(Of String, String),
                                 ByVal dicT010 As Dictionary(Of String, String), ByVal lstJyokenMeisai As List(Of Jyoken_Meisai),
                                 ByVal lstKisoTanka As List(Of KisoTanka), ByVal dic設定 As Dictionary(Of String, Object))
        If lstTankahyoMeisai Is Nothing Then Exit Sub
        If dicT055 Is Nothing Then dicT055 = New Dictionary(Of String, String)
        Dim sd As New SkStringData
        For Each m In lstTankahyoMeisai
            If String.IsNullOrWhiteSpace(m.A001) Then Continue For
            Dim strCode As String = コード_先頭3バイト削除(m.A001)
            If dicT055.Keys.Any(Function(k) k.StartsWith("T055_" & strCode & "_")) Then Continue For
            Dim v As String = ""
            v = sd.PrmSet(v, "A001=" & strCode)
            v = sd.PrmSet(v, "A011=" & sd.KeywordHenkanToKey(m.名称))
            v = sd.PrmSet(v, "A012=" & sd.KeywordHenkanToKey(m.規格))
            dicT055.Add("T055_" & strCode & "_000", v)
        Next
    End Sub

End Class
