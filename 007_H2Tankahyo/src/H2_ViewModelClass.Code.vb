Option Strict Off
Option Explicit On

Imports H2Classes.Model

''' <summary>
''' Code helpers of H2_ViewModelClass that its callers use and no file held. A unit-price code is a three-character
''' prefix (区分, ユーザー, タイプ; an empty part is a space, see MakeKisoCode) followed by the code A001.
''' </summary>
Partial Public Class H2_ViewModelClass

    ''' <summary>The code without its three-character prefix; "" when the code is not longer than the prefix.</summary>
    Public Function コード_先頭3バイト削除(ByVal strCode As String) As String
        If String.IsNullOrEmpty(strCode) OrElse strCode.Length <= 3 Then Return ""
        Return strCode.Substring(3)
    End Function

    ''' <summary>
    ''' The code with the three-character prefix the program builds for it: the given 区分/タイプ letter and "0 "
    ''' (as H2_ViewModelClass.JyokenItiranDisp and ViewModel_SP_KijunTanka do: "K5678" with "K" gives "K0 K5678"). A code
    ''' that already carries a prefix (third character a space, the test MakeKisoCode uses) is returned unchanged.
    ''' </summary>
    Public Function コード_先頭3バイト付加(ByVal strタイプ区分 As String, ByVal strCode As String) As String
        If strCode Is Nothing Then strCode = ""
        If strCode.Length > 3 AndAlso strCode.Substring(2, 1) = " " Then Return strCode
        Return Left(strタイプ区分, 1) & "0 " & strCode
    End Function

    ''' <summary>
    ''' The replacement code for strCode from a replacement table such as gdicT041 (values holding A001 = code
    ''' replaced and A011 = code to use, tab-separated): the A011 of the first entry whose A001 is the same code
    ''' (prefix ignored, see CompareKisoCode). A code with no entry is returned unchanged.
    ''' </summary>
    Public Function CodeOkikae(ByVal dic As Dictionary(Of String, String), ByVal strCode As String) As String
        If dic Is Nothing OrElse String.IsNullOrEmpty(strCode) Then Return strCode
        Dim sk As New SkClasses.Common.SkStringMath.SkStringData
        For Each kvp As KeyValuePair(Of String, String) In dic
            If CompareKisoCode(strCode, sk.PrmGet(kvp.Value, "A001", vbTab)) Then
                Dim strA011 As String = sk.PrmGet(kvp.Value, "A011", vbTab)
                If Not String.IsNullOrWhiteSpace(strA011) Then Return strA011
            End If
        Next
        Return strCode
    End Function

    ''' <summary>
    ''' The form of 割増_損耗費引継ぎ its window callers use (no list mode, no 地区 values): runs 割増_損耗費引継ぎ with
    ''' strItiranMode "" and a 地区 value dictionary of its own.
    ''' </summary>
    Public Function 割増_損耗費引継ぎ_sub(ByRef dicHosei As Dictionary(Of String, Decimal), ByVal strHacyusya As String, ByVal lstJyoken As List(Of JyokenClass),
                                ByRef lstTankahyoShiki As List(Of Tankahyou_Shiki), ByRef lstTankahyoHyodai As List(Of Tankahyou_Hyodai), ByRef lstTankahyoMeisai As List(Of Tankahyou_Meisai),
                                ByRef lstTnkahyoHensu As List(Of Tankahyou_Hensu), ByVal lstKisoTanka As List(Of KisoTanka), ByVal lstJyokenMeisai As List(Of Jyoken_Meisai),
                                ByVal IsEnableItiranSentakuGakysyu As Boolean, ByVal strJyoken() As String, ByVal intMaxRow_Jyoken As Integer,
                                ByRef dicSelectedJoken As Dictionary(Of String, String), ByRef dicShiki_Hosei_Moji As Dictionary(Of String, String),
                                ByRef dicAtaiKijyun As Dictionary(Of String, Decimal), ByVal dic設定 As Dictionary(Of String, Object),
                                ByVal dic発注者別_基準単価 As Dictionary(Of String, String)) As Boolean
        Dim dicAtaiTiku As New Dictionary(Of String, Decimal)
        Return 割増_損耗費引継ぎ("", dicHosei, strHacyusya, lstJyoken, lstTankahyoShiki, lstTankahyoHyodai, lstTankahyoMeisai, lstTnkahyoHensu, lstKisoTanka, lstJyokenMeisai,
                             IsEnableItiranSentakuGakysyu, strJyoken, intMaxRow_Jyoken, dicSelectedJoken, dicShiki_Hosei_Moji, dicAtaiKijyun, dicAtaiTiku, dic設定, dic発注者別_基準単価)
    End Function

End Class
