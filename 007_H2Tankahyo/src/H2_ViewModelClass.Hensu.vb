Option Strict Off
Option Explicit On

Imports H2Classes.Model
Imports SkClasses.Common.SkStringMath

''' <summary>
''' The condition narrowing and the table calculation of H2_ViewModelClass that the condition window calls and no file
''' held. The chosen value of each condition row is kept in strJyoken (row by row, "現在の条件"); a row the program
''' inserted for a correction (備考 補正挿入=1) is no condition level, as get_JyokenName counts them.
''' </summary>
Partial Public Class H2_ViewModelClass

    ''' <summary>The J1..J13 data of a condition set by level (0-based); "" past J13.</summary>
    Private Shared Function 条件データ(ByVal rec As JyokenClass, ByVal intLevel As Integer) As String
        Select Case intLevel
            Case 0 : Return rec.J1_data
            Case 1 : Return rec.J2_data
            Case 2 : Return rec.J3_data
            Case 3 : Return rec.J4_data
            Case 4 : Return rec.J5_data
            Case 5 : Return rec.J6_data
            Case 6 : Return rec.J7_data
            Case 7 : Return rec.J8_data
            Case 8 : Return rec.J9_data
            Case 9 : Return rec.J10_data
            Case 10 : Return rec.J11_data
            Case 11 : Return rec.J12_data
            Case 12 : Return rec.J13_data
        End Select
        Return ""
    End Function

    ''' <summary>The value part of a chosen condition or of condition data: its first "[,]" field, before a "[:]".</summary>
    Private Shared Function 条件値(ByVal str As String) As String
        If str Is Nothing Then Return ""
        Return Split(Split(str, "[,]")(0), "[:]")(0).Trim
    End Function

    ''' <summary>
    ''' True when the condition data of a set is the chosen value: the same text, the same text before a "[_]" suffix (the
    ''' part Jyoken_set compares), or a 実数入力 level, which takes any entered number (実数入力:値(説明)).
    ''' </summary>
    Private Shared Function 条件一致(ByVal strData As String, ByVal strChosen As String) As Boolean
        Dim d As String = 条件値(strData)
        Dim c As String = 条件値(strChosen)
        If d = c Then Return True
        Dim d0 As String = Split(d, "[_]")(0).Trim
        Dim c0 As String = Split(c, "[_]")(0).Trim
        If d0 <> "" AndAlso d0 = c0 Then Return True
        If d.StartsWith("実数入力") AndAlso c.StartsWith("実数入力") Then Return True
        Return False
    End Function

    ''' <summary>True for a row the program inserted for a correction (備考 補正挿入=1).</summary>
    Private Shared Function 補正挿入行(ByVal rec As Jyoken_Meisai) As Boolean
        If rec Is Nothing Then Return False
        Return New SkStringData().PrmGet(rec.備考, "補正挿入") = "1"
    End Function

    ''' <summary>
    ''' The condition sets of lstJyoken that fit the values chosen in rows 0 to intGyo: a set stays when, for every
    ''' condition level chosen so far, its J data is the chosen value (strJyoken, which Jyoken_set fills with the rows'
    ''' 選択条件 (T423 A012), else the row's 選択条件). Rows without a choice do not narrow, so a new table keeps every
    ''' set, and narrowing row by row (Jyoken_set) ends with the same sets as narrowing at once. The list returned is
    ''' new; lstJyoken is not changed.
    ''' </summary>
    Public Function Jyoken_Shiborikomi(ByVal intGyo As Integer, ByVal strJyoken As String(), ByVal lstJyoken As List(Of JyokenClass),
                                       ByVal lstJyokenMeisai As List(Of Jyoken_Meisai), ByVal dic設定 As Dictionary(Of String, Object)) As List(Of JyokenClass)
        Dim lst As New List(Of JyokenClass)
        Try
            If lstJyoken Is Nothing Then Return lst
            ' The chosen value of each condition level up to row intGyo.
            Dim lstChosen As New List(Of String)
            Dim intRows As Integer = Math.Max(If(strJyoken Is Nothing, 0, strJyoken.Length), If(lstJyokenMeisai Is Nothing, 0, lstJyokenMeisai.Count))
            For i As Integer = 0 To Math.Min(intGyo, intRows - 1)
                If lstJyokenMeisai IsNot Nothing AndAlso i < lstJyokenMeisai.Count AndAlso 補正挿入行(lstJyokenMeisai(i)) Then Continue For
                Dim strChosen As String = ""
                If strJyoken IsNot Nothing AndAlso i < strJyoken.Length Then strChosen = strJyoken(i)
                If String.IsNullOrWhiteSpace(strChosen) AndAlso lstJyokenMeisai IsNot Nothing AndAlso i < lstJyokenMeisai.Count Then
                    strChosen = lstJyokenMeisai(i).選択条件
                End If
                lstChosen.Add(strChosen)
            Next
            For Each rec As JyokenClass In lstJyoken
                Dim blnOK As Boolean = True
                For j As Integer = 0 To lstChosen.Count - 1
                    If String.IsNullOrWhiteSpace(lstChosen(j)) Then Continue For
                    If Not 条件一致(条件データ(rec, j), lstChosen(j)) Then
                        blnOK = False
                        Exit For
                    End If
                Next
                If blnOK Then lst.Add(rec)
            Next
            Return lst
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return lst
        End Try
    End Function

    ''' <summary>
    ''' The current conditions after a choice in row intGyo: rows up to intGyo keep the value chosen in them (their
    ''' 選択条件), later rows are cleared. The array has intMaxRow_Jyoken entries (at least as many as strJyoken).
    ''' </summary>
    Public Function strJyokenKoshin(ByVal intGyo As Integer, ByVal strJyoken As String(), ByVal intMaxRow_Jyoken As Integer,
                                    ByVal lstJyoken As List(Of JyokenClass), ByVal lstJyokenMeisai As List(Of Jyoken_Meisai)) As String()
        Dim intCount As Integer = Math.Max(intMaxRow_Jyoken, If(strJyoken Is Nothing, 0, strJyoken.Length))
        Dim strNew(Math.Max(intCount, 1) - 1) As String
        For i As Integer = 0 To strNew.Length - 1
            strNew(i) = ""
            If i > intGyo Then Continue For
            If lstJyokenMeisai IsNot Nothing AndAlso i < lstJyokenMeisai.Count Then
                strNew(i) = If(lstJyokenMeisai(i).選択条件, "")
            ElseIf strJyoken IsNot Nothing AndAlso i < strJyoken.Length Then
                strNew(i) = If(strJyoken(i), "")
            End If
        Next
        Return strNew
    End Function

    ''' <summary>
    ''' The table calculation for the narrowed condition sets: H2_SP_Keisan.HensuKeisan works out the base and local
    ''' prices, the composition and the variables of lstJyoken; lstTankahyouMeisai_Sub then builds the detail rows
    ''' (lstTankahyoMeisai and gdicT040) from them. strMode is the list mode handed on ("新規", "一覧確認", "").
    ''' False when the calculation failed.
    ''' </summary>
    Public Function HensuCal(ByVal strMode As String, ByVal strHacyusya As String, ByVal lstJyoken As List(Of JyokenClass),
                             ByRef lstTankahyoHyodai As List(Of Tankahyou_Hyodai), ByRef lstTankahyoMeisai As List(Of Tankahyou_Meisai),
                             ByRef lstTankahyoShiki As List(Of Tankahyou_Shiki), ByRef lstTankahyoHensu As List(Of Tankahyou_Hensu),
                             ByVal lstKisoTanka As List(Of KisoTanka), ByVal lstJyokenMeisai As List(Of Jyoken_Meisai),
                             ByVal IsEnableItiranSentakuGakysyu As Boolean, ByVal strJyoken As String(), ByVal intMaxRow_Jyoken As Integer,
                             ByRef dicSelectedJoken As Dictionary(Of String, String), ByRef dicHosei As Dictionary(Of String, Decimal),
                             ByRef dicShiki_Hosei_Moji As Dictionary(Of String, String), ByRef dicAtaiKijyun As Dictionary(Of String, Decimal),
                             ByRef dicAtaiTiku As Dictionary(Of String, Decimal), ByVal dic設定 As Dictionary(Of String, Object),
                             ByVal dic発注者別_基準単価 As Dictionary(Of String, String)) As Boolean
        Try
            Dim dicCode As New Dictionary(Of String, String)
            Dim dicCode_Kijyun As New Dictionary(Of String, String)
            Dim dicName As New Dictionary(Of String, String)
            Dim dicKoseiKijyun As New Dictionary(Of String, Decimal)
            Dim dicKoseiHosei As New Dictionary(Of String, String)
            Dim dicMitumoritnkaOrg As New Dictionary(Of String, Decimal)

            Dim objKeisan As New H2_SP_Keisan
            If objKeisan.HensuKeisan(strHacyusya, lstJyoken, lstTankahyoMeisai, lstTankahyoHyodai, lstTankahyoShiki, lstTankahyoHensu,
                                     dicCode, dicCode_Kijyun, dicName, dicKoseiKijyun, dicKoseiHosei, lstKisoTanka, lstJyokenMeisai,
                                     dicMitumoritnkaOrg, dicHosei, dicShiki_Hosei_Moji, dicAtaiKijyun, dicAtaiTiku, dic発注者別_基準単価, dic設定) = False Then
                Return False
            End If

            Dim intSaikeisanF As Integer = 0
            lstTankahyouMeisai_Sub(strMode, intSaikeisanF, H2_SP_Yobidashi.gdicT040, lstTankahyoMeisai, dicCode, dicCode_Kijyun,
                                   dicName, dicKoseiKijyun, dicKoseiHosei, dicMitumoritnkaOrg, lstJyoken,
                                   lstKisoTanka, IsEnableItiranSentakuGakysyu, strJyoken, intMaxRow_Jyoken, lstJyokenMeisai, dicSelectedJoken, dicAtaiKijyun,
                                   dic設定, dic発注者別_基準単価, dicAtaiTiku)
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A detail amount rounded as the calculation settings say (gdicKeisan): keisan_3 (施工パッケージ_明細端数処理) at
    ''' keisan_2 (明細丸め桁) decimal places; a negative amount by keisan_6 (マイナス金額端数処理) when that names a method.
    ''' An unknown method leaves the amount as it is.
    ''' </summary>
    Public Function Meisaikinngaku_Hasuusyori(ByVal dec金額 As Decimal) As Decimal
        Dim dic As Dictionary(Of String, String) = H2_SP_Yobidashi.gdicKeisan
        Dim str端数処理 As String = ""
        Dim int桁 As Integer = 0
        If dic IsNot Nothing Then
            If dic.ContainsKey("keisan_3") Then str端数処理 = dic("keisan_3")
            If dic.ContainsKey("keisan_2") AndAlso IsNumeric(dic("keisan_2")) Then int桁 = CInt(dic("keisan_2"))
            If dec金額 < 0 AndAlso dic.ContainsKey("keisan_6") AndAlso Not String.IsNullOrWhiteSpace(dic("keisan_6")) AndAlso Not IsNumeric(dic("keisan_6")) Then
                str端数処理 = dic("keisan_6")
            End If
        End If
        Return New SkStringMath().HasuSyori(str端数処理, int桁, dec金額)
    End Function

End Class
