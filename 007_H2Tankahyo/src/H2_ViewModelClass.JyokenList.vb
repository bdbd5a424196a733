Option Strict Off
Option Explicit On

''' <summary>
''' The choice list of a condition row as the condition window (H2_JyokeSentaku.JyokenNext/.JissuNyuryoku) and the order-document check
''' (H2_SP_JyokenJIdo) ask for it; no file held these two entry points.
''' </summary>
Partial Public Class H2_ViewModelClass

    ''' <summary>
    ''' The choices of condition row intGyo over the narrowed condition sets (get_JyokenList_sub); intSentaku gets the
    ''' index of the row's current choice among them (-1 when it is not there).
    ''' </summary>
    Public Function get_JyokenList(ByVal intGyo As Integer, ByVal lstJyokenMeisai As List(Of Jyoken_Meisai), ByVal strHacyusya As String,
                                   ByVal lstJyoken As List(Of H2Classes.Model.JyokenClass), ByVal lstTankahyoShiki As List(Of Tankahyou_Shiki),
                                   ByVal lstTankahyoHyodai As List(Of Tankahyou_Hyodai), ByVal lstTankahyoMeisai As List(Of Tankahyou_Meisai),
                                   ByVal lstTankahyoHensu As List(Of Tankahyou_Hensu), ByVal lstKisoTanka As List(Of KisoTanka),
                                   ByVal lstJyokenMeisai2 As List(Of Jyoken_Meisai), ByVal IsEnableItiranSentakuGakysyu As Boolean,
                                   ByVal strJyoken As String(), ByVal intMaxRow_Jyoken As Integer, ByVal dicSelectedJoken As Dictionary(Of String, String),
                                   ByRef intSentaku As Integer, ByVal dic設定 As Dictionary(Of String, Object)) As List(Of ListClass)
        Dim lst As New List(Of ListClass)
        lst = get_JyokenList_sub(intGyo, lstJyoken, lst, lstJyokenMeisai)
        If lst Is Nothing Then lst = New List(Of ListClass)
        intSentaku = -1
        If lstJyokenMeisai IsNot Nothing AndAlso intGyo >= 0 AndAlso intGyo < lstJyokenMeisai.Count Then
            Dim strNow As String = Split(Split(If(lstJyokenMeisai(intGyo).選択条件, ""), "[,]")(0), "[_]")(0).Trim
            For i As Integer = 0 To lst.Count - 1
                If strNow <> "" AndAlso If(lst(i).Disp, "").Trim = strNow Then
                    intSentaku = i
                    Exit For
                End If
            Next
        End If
        Return lst
    End Function

    ''' <summary>The same list under the name H2_JyokeSentaku.JissuNyuryoku uses.</summary>
    Public Function JyokenList(ByVal intGyo As Integer, ByVal lstJyokenMeisai As List(Of Jyoken_Meisai), ByVal strHacyusya As String,
                               ByVal lstJyoken As List(Of H2Classes.Model.JyokenClass), ByVal lstTankahyoShiki As List(Of Tankahyou_Shiki),
                               ByVal lstTankahyoHyodai As List(Of Tankahyou_Hyodai), ByVal lstTankahyoMeisai As List(Of Tankahyou_Meisai),
                               ByVal lstTankahyoHensu As List(Of Tankahyou_Hensu), ByVal lstKisoTanka As List(Of KisoTanka),
                               ByVal lstJyokenMeisai2 As List(Of Jyoken_Meisai), ByVal IsEnableItiranSentakuGakysyu As Boolean,
                               ByVal strJyoken As String(), ByVal intMaxRow_Jyoken As Integer, ByVal dicSelectedJoken As Dictionary(Of String, String),
                               ByRef intSentaku As Integer, ByVal dic設定 As Dictionary(Of String, Object)) As List(Of ListClass)
        Return get_JyokenList(intGyo, lstJyokenMeisai, strHacyusya, lstJyoken, lstTankahyoShiki, lstTankahyoHyodai, lstTankahyoMeisai,
                              lstTankahyoHensu, lstKisoTanka, lstJyokenMeisai2, IsEnableItiranSentakuGakysyu, strJyoken, intMaxRow_Jyoken,
                              dicSelectedJoken, intSentaku, dic設定)
    End Function

End Class
