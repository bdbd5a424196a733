' Matches condition rows of a unit-price table against the Tokyo condition correspondence table,
' which is stored in the settings dictionary under "東京都_条件対応表". Each value in that table is a
' string split on the literal three-character delimiters "[,]" and "[:]", not on patterns.
' Add_Jyoken_東京都土木 writes titles of the form "mark title" into a fixed row for each of three table
' codes. CheckTokyoJyokenTuikaTitle compares such titles back against the table. 東京都対応_条件リスト_追加分
' builds the combo choices from the keys that share the same one-letter mark. The remaining
' functions normalise condition text and build the loss-rate correction list.
Option Explicit On
Imports SkClasses.Common.SkStringMath
Imports SkClasses.Common
Imports H2.Tankahyo.Models
Imports H2.Innsatu
Imports H2.Tankahyo.View

Partial Public Class H2_ViewModelClass


    ''' <summary>
    ''' 東京都の条件対応表から条件明細のタイトルを取得
    ''' </summary>
    ''' <param name="strtitle"></param>
    ''' <param name="intGyo_jyoken"></param>
    ''' <param name="lstJyokenMeisai"></param>
    ''' <returns></returns>
    Public Function get_東京都条件対応_タイトル(ByVal strtitle As String, ByVal intGyo_jyoken As Integer, ByVal lstJyokenMeisai As List(Of Jyoken_Meisai)) As String
        Try
            ' If the table is absent, or is not a string-keyed dictionary, the caller's title is
            ' returned unchanged.
            If Not H2_SP_Yobidashi.gdic設定.ContainsKey("東京都_条件対応表") OrElse Not TypeOf H2_SP_Yobidashi.gdic設定("東京都_条件対応表") Is Dictionary(Of String, Object) Then
                Return strtitle
            End If
            Dim strArray As String()
            Dim dicTokyo As Dictionary(Of String, Object) = CType(H2_SP_Yobidashi.gdic設定("東京都_条件対応表"), Dictionary(Of String, Object))
            Dim strOriginal As String = strtitle
            Dim strMeisaiTitle As String = ""
            ' When the table has entries, matching uses the title of row intGyo_jyoken in
            ' lstJyokenMeisai instead of the strtitle argument.
            If dicTokyo.Count > 0 Then
                strtitle = lstJyokenMeisai(intGyo_jyoken).タイトル
                strMeisaiTitle = strtitle
            Else
                Return strtitle
            End If

            For Each kvp As KeyValuePair(Of String, Object) In dicTokyo
                ' strArray(0) holds "title[:]keywords", and strArray(1) holds a token whose part
                ' after "_" is the mark that is compared with the row title.
                strArray = Split(CStr(kvp.Value), "[,]")
                If strArray.Length > 1 AndAlso Split(strArray(1), "_").Length > 1 Then
                    Dim strMark As String = StrConv(StrConv(Split(strArray(1), "_")(1).Trim, VbStrConv.Uppercase), VbStrConv.Wide)
                    ' Both sides are made uppercase and full-width, and the row title is cut
                    ' before "(実数入力". So a mark "abc" matches a row titled "ＡＢＣ (実数入力...)".
                    Dim strTarget As String = StrConv(StrConv(Split(strtitle, "(実数入力")(0).Trim, VbStrConv.Uppercase), VbStrConv.Wide)
                    If strMark <> strTarget Then
                        Continue For
                    End If
                    Dim blnFound As Boolean = True
                    Dim strJoken As String
                    Dim strKeys As String()
                    Dim intIdx As Integer
                    Dim strKey As String
                    ' If there is a keyword part, every space-separated keyword must occur in the
                    ' first "[,]" part of 選択条件 of at least one row. A single missing keyword
                    ' rejects the entry.
                    If Split(strArray(0), "[:]").Length > 1 Then
                        strJoken = Split(strArray(0), "[:]")(1)
                        blnFound = False
                        strJoken = skData.skReplace(strJoken, "　", " ")
                        strKeys = Split(strJoken, " ")
                        For intIdx = 0 To strKeys.Length - 1
                            strKey = strKeys(intIdx)
                            blnFound = False
                            For Each meisai As Jyoken_Meisai In lstJyokenMeisai
                                If Split(meisai.選択条件, "[,]")(0).Contains(strKey) Then
                                    blnFound = True
                                    Exit For
                                End If
                            Next
                            If Not blnFound Then
                                Exit For
                            End If
                        Next
                    End If
                    If Not blnFound Then
                        Continue For
                    End If
                    ' The display text comes from the entry keyed by the first character of the
                    ' matched key. For key "J3" it is dicTokyo("J"), giving "J " plus the text
                    ' before "[:]". If no one-letter entry exists, the exception path returns the
                    ' row title.
                    Dim strValue As String = CStr(dicTokyo(kvp.Key.Substring(0, 1)))
                    strtitle = kvp.Key.Substring(0, 1) & " " & Split(Split(strValue, "[,]")(0), "[:]")(0)
                    Exit For
                End If
                ' Rent-correction rows whose entry has an empty second part are matched by
                ' comparing the whole first part with the row title.
                If strtitle.Contains("賃料補正") AndAlso strArray.Length > 1 AndAlso String.IsNullOrEmpty(strArray(1)) Then
                    Dim strMark2 As String = StrConv(StrConv(strArray(0), VbStrConv.Uppercase), VbStrConv.Wide)
                    Dim strTarget2 As String = StrConv(StrConv(Split(strtitle, "(実数入力")(0).Trim, VbStrConv.Uppercase), VbStrConv.Wide)
                    If strMark2 = strTarget2 Then
                        Dim strValue2 As String = CStr(dicTokyo(kvp.Key.Substring(0, 1)))
                        strtitle = kvp.Key.Substring(0, 1) & " " & Split(Split(strValue2, "[,]")(0), "[:]")(0)
                        Exit For
                    End If
                End If
            Next

            ' If nothing replaced the row title, the caller's original title is returned instead
            ' of the row title.
            If strMeisaiTitle = strtitle Then
                strtitle = strOriginal
            End If
            Return strtitle
        Catch ex As Exception
            ' A message box is shown only for titles containing "規格". Every failure is logged, and
            ' the title as it stood at that moment is returned.
            If strtitle.Contains("規格") Then
                System.Windows.MessageBox.Show("get_東京都条件対応_タイトル に失敗しました。")
            End If
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return strtitle
        End Try
    End Function

    Protected Function Hantei_TokyoJyokenTuika(ByVal intGyoNo As Integer, ByVal strTankahyoCode As String, ByVal dic設定 As Dictionary(Of String, Object)) As Boolean
        Dim blnTuika As Boolean = False
        Try
            If H2_SP_Yobidashi.gintMode_EH東京土木 <> -1 Then
                Return False
            End If
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function CheckTokyoJyokenTuikaTitle(ByVal intGyoNo As Integer, ByVal strTankahyoCode As String, ByVal strCheckTitle As String, ByVal dic設定 As Dictionary(Of String, Object)) As Boolean
        Dim strTitle As String = Nothing
        Dim strJokenMark As String = Nothing
        Try
            If String.IsNullOrWhiteSpace(strCheckTitle) Then
                Return False
            End If
            Dim dicTokyo As Dictionary(Of String, Object)
            ' Only table code "B3K00010-410510-00" at row 7 has a mark here. Every other code
            ' returns False.
            Select Case strTankahyoCode
                Case "B3K00010-410510-00"
                    If intGyoNo = 7 Then
                        strJokenMark = "J"
                    End If
                Case Else
                    Return False
            End Select

            dicTokyo = CType(dic設定("東京都_条件対応表"), Dictionary(Of String, Object))
            If dicTokyo.ContainsKey(strJokenMark) Then
                ' The base title is the text before the first "[,]" and then before "[:]", cut
                ' before "非使用". This is the same derivation used by Add_Jyoken_東京都土木.
                strTitle = Split(Split(CStr(dicTokyo(strJokenMark)), "[,]")(0), "[:]")(0)
                myFilelog?.Append(String.Format("strTitle={0},strCheckTitle={1}", strTitle, strCheckTitle), EventLogEntryType.Error, 0)
                If strTitle.Contains("非使用") Then
                    strTitle = strTitle.Substring(0, strTitle.IndexOf("非使用")).Trim
                End If
                ' Titles written by Add_Jyoken_東京都土木 start with the mark, so the mark is stripped
                ' before comparing. For example, "J Foo" becomes "Foo".
                If strCheckTitle.StartsWith(strJokenMark) Then
                    strCheckTitle = strCheckTitle.Substring(1).Trim
                End If
                Return strTitle = strCheckTitle
            End If
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 計上見積価格帯工事を対象とする条件を追加
    ''' </summary>
    ''' <param name="intKaishigyo"></param>
    ''' <param name="strTankahyoCode"></param>
    ''' <param name="lstJyokenMeisai"></param>
    ''' <param name="dic設定"></param>
    Protected Sub Add_Jyoken_東京都土木(ByRef intKaishigyo As Integer, ByVal strTankahyoCode As String, ByVal lstJyokenMeisai As List(Of Jyoken_Meisai), dic設定 As Dictionary(Of String, Object))
        Dim jyokenMeisai As Jyoken_Meisai = Nothing
        Dim intCopyGyo As Integer = -1
        Dim strJokenMark As String = Nothing
        Dim dicTokyo As Dictionary(Of String, Object)
        Dim strTitle As String = Nothing
        Try
            ' Each supported table code fixes both the row index to overwrite and the one-letter
            ' mark in the table. Any other code leaves the list untouched.
            Select Case strTankahyoCode
                Case "B3K00010-410510-00"
                    intCopyGyo = 7
                    strJokenMark = "J"
                Case "B3K00004-240010-00"
                    intCopyGyo = 11
                    strJokenMark = "M"
                Case "B3K00004-240210-00"
                    intCopyGyo = 3
                    strJokenMark = "C"
                Case Else
                    Exit Sub
            End Select

            dicTokyo = dic設定("東京都_条件対応表")
            If dicTokyo.ContainsKey(strJokenMark) Then
                ' A value such as "Foo 非使用[:]x[,]y" yields "Foo". Prefixed with mark J, the row
                ' title becomes "J Foo".
                strTitle = Split(Split(dicTokyo(strJokenMark), "[,]")(0), "[:]")(0)
                If strTitle.Contains("非使用") Then
                    strTitle = strTitle.Substring(0, strTitle.IndexOf("非使用")).Trim
                End If
                strTitle = strJokenMark & " " & strTitle
            End If
            ' The row is changed only when the mark exists in the table. It is made visible,
            ' retitled, and its 備考 parameter 補正挿入 is set to 0.
            If intCopyGyo > 0 AndAlso Not String.IsNullOrWhiteSpace(strTitle) Then
                jyokenMeisai = lstJyokenMeisai(intCopyGyo)
                jyokenMeisai.CbxDisp = "Visible"
                jyokenMeisai.タイトル = strTitle
                jyokenMeisai.備考 = skData.PrmSet(jyokenMeisai.備考, "補正挿入=0")
            End If
        Catch ex As Exception
            myFilelog?.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
        End Try
    End Sub

    Private Sub 東京都対応_条件リスト_追加分(ByVal intGyoNo As Integer, ByVal strTankahyoCode As String, ByRef lstCombo As List(Of ListClass), ByVal dicTokyo As Dictionary(Of String, Object))
        Dim strModeTitle As String
        Dim strTitle As String
        Dim intKensu As Integer
        Dim strModeTitle_Jオーダ As String
        Dim strMark As String

        Try
            Select Case strTankahyoCode
                Case "B3K00010-410510-00"
                    ' Each code builds choices only for the same row that Add_Jyoken_東京都土木
                    ' overwrites.
                    If intGyoNo <> 7 Then Exit Sub
                    strModeTitle_Jオーダ = "J"
                Case "B3K00004-240010-00"
                    If intGyoNo <> 11 Then Exit Sub
                    strModeTitle_Jオーダ = "M"
                Case "B3K00004-240210-00"
                    If intGyoNo <> 3 Then Exit Sub
                    strModeTitle_Jオーダ = "C"
                Case Else
                    Exit Sub
            End Select

            ' lstCombo is ByRef, so a list created here is handed back to the caller. An existing
            ' list is emptied before it is refilled.
            If lstCombo Is Nothing Then
                lstCombo = New List(Of ListClass)
                lstCombo.Clear()
            Else
                If lstCombo.Count > 0 Then lstCombo.Clear()
            End If

            For Each kvp As KeyValuePair(Of String, Object) In dicTokyo
                strMark = kvp.Value
                If Not String.IsNullOrWhiteSpace(kvp.Key) Then
                    ' The bare one-letter key holds the row title itself, so only longer keys
                    ' beginning with the mark become choices.
                    If kvp.Key.Length = 1 AndAlso strModeTitle_Jオーダ = kvp.Key Then
                        Continue For
                    End If
                    If String.IsNullOrWhiteSpace(strModeTitle_Jオーダ) Then
                        Continue For
                    Else
                        If kvp.Key.StartsWith(strModeTitle_Jオーダ) = False Then
                            Continue For
                        End If
                    End If
                    strModeTitle = kvp.Key.Substring(1)

                    ' For key "J12", the ID is 12 and Disp is "12:" plus the value text before
                    ' "[,]". A non-numeric suffix such as "Ja" takes the next position in the list
                    ' as its ID.
                    If Integer.TryParse(strModeTitle, intKensu) = False Then
                        intKensu = lstCombo.Count + 1
                    End If
                    strTitle = Split(strMark, "[,]")(0)

                    Dim temp As New ListClass
                    temp.Disp = strModeTitle & ":" & strTitle
                    temp.Name = strModeTitle & ":" & strTitle
                    temp.ID = intKensu
                    lstCombo.Add(temp)
                End If
            Next
        Catch ex As Exception
            myFilelog?.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
        End Try
    End Sub

#Region "共通処理"

    Private Function get_JyokenList_sub(ByVal strMojiretu As String) As String
        Try
            '全角・半角スペースを削除
            strMojiretu = skData.skReplace(strMojiretu, ChrW(12288), "")
            ' Both full-width and half-width spaces are removed before the keyword search.
            strMojiretu = skData.skReplace(strMojiretu, " ", "")

            If IsNothing(strMojiretu) Then strMojiretu = ""

            Dim boolKW As Boolean = False
            '属性取得用KW
            For Each strwk As String In H2_SP_Yobidashi.gstr条件明細属性KeyWordArray

                ' An attribute is present when any configured keyword follows a "[", as in
                ' "AB[KW]".
                If strMojiretu.Contains("[" & strwk.Trim) Then
                    boolKW = True
                End If
            Next

            If boolKW Then
                strMojiretu = StrConv(StrConv(strMojiretu, VbStrConv.Wide), VbStrConv.Uppercase)    '全角 大文字

                ' After the full-width conversion the ASCII "[" has become "［", so the text is cut
                ' at that bracket and the attribute part is dropped.
                If strMojiretu.IndexOf("［") > -1 Then
                    strMojiretu = strMojiretu.Substring(0, strMojiretu.IndexOf("［"))
                End If
            End If
            ' The result is always half-width uppercase. For example, "ab [KW]" with KW configured
            ' gives "AB".
            Return StrConv(StrConv(strMojiretu, VbStrConv.Narrow), VbStrConv.Uppercase) '全角→半角 大文字

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            ' On failure, the partly normalised text is returned.
            Return strMojiretu
        End Try
    End Function


#End Region


    ''' <summary>
    ''' 損率補正のリスト
    ''' </summary>
    ''' <param name="lstCombo"></param>
    ''' <param name="dic設定"></param>
    ''' <returns></returns>
    Public Function Set_損率補正List(ByVal lstCombo As List(Of ListClass), dic設定 As Dictionary(Of String, Object)) As Boolean
        Try
            Dim skx As New SkClasses.Common.SkStringMath.SkStringData

            ' The rate list is read from the global settings, while the city check uses the dic設定
            ' argument. The list is expected in the form "title=factor;title=factor".
            Dim strそんりつ As String = H2_SP_Yobidashi.gdic設定("損率")

            Dim Is広島市 As Boolean = False
            ' For 広島市, the third argument of each entry carries size or usage notes that other
            ' cities do not show.
            If dic設定("適用基準単価") = "広島市" Then Is広島市 = True

            If Is広島市 Then    '広島市
                lstCombo.Add(New ListClass(1, "補正しない:1", "補正しない:1 (300mm越)"))
            Else    '広島市以外
                lstCombo.Add(New ListClass(1, "補正しない:1", "補正しない:1"))
            End If

            ' Entries that lack exactly one "=" or have a non-numeric factor are skipped. "A=0.85"
            ' becomes "A:0.85(85%)".
            For Each cin As String In Split(strそんりつ, ";")
                If Split(cin, "=").Count = 2 Then
                    Dim strTempTitle As String = Split(cin, "=")(0) & ":"
                    Dim strTempFactor As String = Split(cin, "=")(1)
                    If IsNumeric(strTempFactor) Then
                        If Is広島市 Then    '広島市
                            lstCombo.Add(New ListClass(1, strTempTitle & strTempFactor & "(" & CInt(CDbl(strTempFactor) * 100) & "%)", strTempTitle & strTempFactor & "(" & CInt(CDbl(strTempFactor) * 100) & "%) (300mm以下)"))
                        Else    '広島市以外
                            lstCombo.Add(New ListClass(1, strTempTitle & strTempFactor & "(" & CInt(CDbl(strTempFactor) * 100) & "%)", strTempTitle & strTempFactor & "(" & CInt(CDbl(strTempFactor) * 100) & "%)"))
                        End If
                    End If
                End If
            Next

            If Is広島市 Then    '広島市
                ' "実数入力" is always appended last, after the fixed "補正しない:1" first entry and the
                ' configured rates.
                lstCombo.Add(New ListClass(1, "実数入力", "実数入力 (摘要欄の損料)"))
            Else    '広島市以外
                lstCombo.Add(New ListClass(1, "実数入力", "実数入力"))
            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' Entries added before an exception stay in lstCombo even though False is returned.
            Return False
        End Try
    End Function

End Class
