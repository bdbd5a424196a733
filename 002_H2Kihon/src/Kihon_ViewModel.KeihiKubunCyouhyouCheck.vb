' Checks whether a selected 経費区分 row or 帳票パターン row agrees with the values stored on a 発注者 master
' record. The record is read from the standard data set (T131) when the orderer's standard-user
' code is "0", or from the user data set (T231) when it is "Z". Each check clears a ByRef message
' and appends one line for every problem it finds. It also sets a ByRef Visibility to Visible when
' there is anything to show, and returns False only after logging an exception. Smaller helpers
' turn a year-plus-month-or-day string into a Date, match a district name, copy six output
' settings into T330 learning-data rows, and supply a check-box cell command for a spread grid.
Imports System.Windows.Input
Imports GrapeCity.Windows.SpreadGrid
Imports SkClasses
Imports H2Classes.Model


Partial Public Class Kihon_ViewModel
    Implements IDisposable

    ''' <summary>
    ''' 発注者マスター、経費区分の整合性チェック
    ''' </summary>
    ''' <param name="rowKeihiKubun"></param>
    ''' <param name="intHaccyuusyaID"></param>
    ''' <param name="strHaccyuusyaHyoujyunUser"></param>
    ''' <param name="strMessage"></param>
    ''' <param name="Visibility_Keihikubun"></param>
    ''' <returns></returns>
    Friend Function Check_発注者マスター_And_経費区分(ByRef rowKeihiKubun As Row_KeihikubunMaster, intHaccyuusyaID As Integer, strHaccyuusyaHyoujyunUser As String, ByRef strMessage As String,
                                    ByRef Visibility_Keihikubun As Windows.Visibility) As Boolean
        ' Returns True whenever no exception occurs, whether or not differences were found, so
        ' callers learn the outcome only from strMessage and Visibility_Keihikubun. Any exception
        ' is written to both the event log and the file log and gives False.
        Try
            ' Only the message is reset here. Visibility_Keihikubun is never set back to a hidden
            ' state, so it keeps the caller's value unless some check below sets it to Visible.
            strMessage = ""
            ' The orderer ID is the key for the T131/T231 row lookup, and intV is passed as 0
            ' alongside it.
            Dim intBukkenID As Integer = intHaccyuusyaID
            Dim intV As Integer = 0

            ' Only "0" (DataManager_Hyoujyun, T131) and "Z" (DataManager_User, T231) are handled.
            ' Any other code skips every check, leaves the message empty and the visibility
            ' untouched, and still returns True.
            Select Case strHaccyuusyaHyoujyunUser
                Case "0"
                    Dim dm As New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)
                    Dim rowT131 As H2Classes.Model.DataSet_Hyoujyun.T131Row = Nothing
                    ' On success rowT131 holds the orderer row; when the lookup fails, the Else
                    ' branch reports that the orderer master is missing and no field is compared.
                    If dm.GetRow_T131_L000_L001(_dsHyoujyun, rowT131, intBukkenID, intV) Then
                        ' This chain reports at most one general state, tested in this order: a
                        ' non-empty Rule only makes the area visible (its Comments are appended at
                        ' the end instead); Comments without a Rule are appended; a null in any of
                        ' the four 経費区分 columns is reported; finally a null hierarchy column A035
                        ' is reported.
                        If rowKeihiKubun.Rule <> "" Then
                            Visibility_Keihikubun = Windows.Visibility.Visible
                        ElseIf rowKeihiKubun.Comments <> "" Then
                            ' Every appended line starts with vbCrLf, so a non-empty message
                            ' always begins with a line break.
                            strMessage = strMessage & vbCrLf & rowKeihiKubun.Comments
                            Visibility_Keihikubun = Windows.Visibility.Visible
                        ElseIf rowT131.IsA001_経費区分IDNull Or rowT131.IsA006_経費区分区分Null Or rowT131.IsA007_経費区分標準ユーザーNull Or rowT131.IsA008_経費区分TypeNull Then
                            strMessage = strMessage & vbCrLf & "発注者マスターに、経費区分マスターが登録されていません。"
                            Visibility_Keihikubun = Windows.Visibility.Visible
                        ElseIf rowT131.IsA035_A_予備2Null Then
                            strMessage = strMessage & vbCrLf & "発注者マスターに、経費区分マスター階層が登録されていません。"
                            Visibility_Keihikubun = Windows.Visibility.Visible
                        End If
                        ' The comparisons below run independently of the chain above, so one call
                        ' can append several lines. Each comparison is skipped when its column is
                        ' null; the chain reports such a null only when Rule and Comments are both
                        ' empty.
                        If Not rowT131.IsA001_経費区分IDNull AndAlso rowKeihiKubun.ID <> rowT131.A001_経費区分ID Then
                            strMessage = strMessage & vbCrLf & "発注者マスターの経費区分マスターと違います。"
                            Visibility_Keihikubun = Windows.Visibility.Visible
                        End If
                        ' PadRight(1) turns an empty stored value into one space, so a stored ""
                        ' is compared as " " against Kubun. Longer values are compared unchanged.
                        If Not rowT131.IsA006_経費区分区分Null AndAlso rowKeihiKubun.Kubun <> rowT131.A006_経費区分区分.PadRight(1) Then
                            strMessage = strMessage & vbCrLf & "発注者マスターの経費区分マスター区分と違います。"
                            Visibility_Keihikubun = Windows.Visibility.Visible
                        End If
                        If Not rowT131.IsA007_経費区分標準ユーザーNull AndAlso rowKeihiKubun.HyoujyunUser <> rowT131.A007_経費区分標準ユーザー.PadRight(1) Then
                            strMessage = strMessage & vbCrLf & "発注者マスターの経費区分マスター標準ユーザーと違います。"
                            Visibility_Keihikubun = Windows.Visibility.Visible
                        End If
                        If Not rowT131.IsA008_経費区分TypeNull AndAlso rowKeihiKubun.Type <> rowT131.A008_経費区分Type.PadRight(1) Then
                            strMessage = strMessage & vbCrLf & "発注者マスターの経費区分マスタータイプと違います。"
                            Visibility_Keihikubun = Windows.Visibility.Visible
                        End If
                        ' A035 packs the hierarchy: its first character is the hierarchy standard
                        ' user and the rest is the hierarchy ID. For example, "Z12" is compared as
                        ' user "Z" and ID 12.
                        If Not rowT131.IsA035_A_予備2Null Then
                            Dim strKaisou_HyoujyunUser As String = rowT131.A035_A_予備2
                            ' Padding an empty value to " " keeps Substring(0, 1) and Substring(1)
                            ' in range. The ID text is then "", so the row is compared against ID
                            ' 0 and user " ".
                            If strKaisou_HyoujyunUser.Length < 1 Then strKaisou_HyoujyunUser = strKaisou_HyoujyunUser.PadRight(1)
                            Dim intKaisou_ID As Integer
                            ' TryParse leaves intKaisou_ID at 0 when the text after the first
                            ' character is empty or not a whole number, so "0" and "Zab" both
                            ' compare Kaisou_ID against 0.
                            Integer.TryParse(strKaisou_HyoujyunUser.Substring(1), intKaisou_ID)
                            If rowKeihiKubun.Kaisou_ID <> intKaisou_ID Then
                                strMessage = strMessage & vbCrLf & "発注者マスターの経費区分マスター階層と違います。"
                                Visibility_Keihikubun = Windows.Visibility.Visible
                            End If
                            If rowKeihiKubun.Kaisou_HyoujyunUser <> strKaisou_HyoujyunUser.Substring(0, 1) Then
                                strMessage = strMessage & vbCrLf & "発注者マスターの経費区分マスター階層標準ユーザーと違います。"
                                Visibility_Keihikubun = Windows.Visibility.Visible
                            End If
                        End If
                        ' Comments of a row that has a Rule are appended last, after any mismatch
                        ' lines. Comments of a row without a Rule were already appended first, by
                        ' the chain above.
                        If rowKeihiKubun.Rule <> "" AndAlso rowKeihiKubun.Comments <> "" Then
                            strMessage = strMessage & vbCrLf & rowKeihiKubun.Comments
                            Visibility_Keihikubun = Windows.Visibility.Visible
                        End If
                    Else
                        strMessage = strMessage & vbCrLf & "発注者マスターがありません。"
                        Visibility_Keihikubun = Windows.Visibility.Visible
                    End If
                ' Runs the same sequence of checks as the "0" branch, against the T231 row read
                ' from _dsUser through DataManager_User.
                Case "Z"
                    Dim dm As New DataManager_User(Global_Variable.CS_User)
                    Dim rowT131 As H2Classes.Model.DataSet_User.T231Row = Nothing
                    ' A failed lookup here also adds only the missing-orderer line and makes the
                    ' area visible.
                    If dm.GetRow_T231_L000_L001(_dsUser, rowT131, intBukkenID, intV) Then
                        If rowKeihiKubun.Rule <> "" Then
                            Visibility_Keihikubun = Windows.Visibility.Visible
                        ElseIf rowKeihiKubun.Comments <> "" Then
                            strMessage = strMessage & vbCrLf & rowKeihiKubun.Comments
                            Visibility_Keihikubun = Windows.Visibility.Visible
                        ElseIf rowT131.IsA001_経費区分IDNull Or rowT131.IsA006_経費区分区分Null Or rowT131.IsA007_経費区分標準ユーザーNull Or rowT131.IsA008_経費区分TypeNull Then
                            strMessage = strMessage & vbCrLf & "発注者マスターに、経費区分マスターが登録されていません。"
                            Visibility_Keihikubun = Windows.Visibility.Visible
                        ElseIf rowT131.IsA035_A_予備2Null Then
                            strMessage = strMessage & vbCrLf & "発注者マスターに、経費区分マスター階層が登録されていません。"
                            Visibility_Keihikubun = Windows.Visibility.Visible
                        End If
                        If Not rowT131.IsA001_経費区分IDNull AndAlso rowKeihiKubun.ID <> rowT131.A001_経費区分ID Then
                            strMessage = strMessage & vbCrLf & "発注者マスターの経費区分マスターと違います。"
                            Visibility_Keihikubun = Windows.Visibility.Visible
                        End If
                        If Not rowT131.IsA006_経費区分区分Null AndAlso rowKeihiKubun.Kubun <> rowT131.A006_経費区分区分.PadRight(1) Then
                            strMessage = strMessage & vbCrLf & "発注者マスターの経費区分マスター区分と違います。"
                            Visibility_Keihikubun = Windows.Visibility.Visible
                        End If
                        If Not rowT131.IsA007_経費区分標準ユーザーNull AndAlso rowKeihiKubun.HyoujyunUser <> rowT131.A007_経費区分標準ユーザー.PadRight(1) Then
                            strMessage = strMessage & vbCrLf & "発注者マスターの経費区分マスター標準ユーザーと違います。"
                            Visibility_Keihikubun = Windows.Visibility.Visible
                        End If
                        If Not rowT131.IsA008_経費区分TypeNull AndAlso rowKeihiKubun.Type <> rowT131.A008_経費区分Type.PadRight(1) Then
                            strMessage = strMessage & vbCrLf & "発注者マスターの経費区分マスタータイプと違います。"
                            Visibility_Keihikubun = Windows.Visibility.Visible
                        End If
                        If Not rowT131.IsA035_A_予備2Null Then
                            Dim strKaisou_HyoujyunUser As String = rowT131.A035_A_予備2
                            If strKaisou_HyoujyunUser.Length < 1 Then strKaisou_HyoujyunUser = strKaisou_HyoujyunUser.PadRight(1)
                            Dim intKaisou_ID As Integer
                            Integer.TryParse(strKaisou_HyoujyunUser.Substring(1), intKaisou_ID)
                            If rowKeihiKubun.Kaisou_ID <> intKaisou_ID Then
                                strMessage = strMessage & vbCrLf & "発注者マスターの経費区分マスター階層と違います。"
                                Visibility_Keihikubun = Windows.Visibility.Visible
                            End If
                            If rowKeihiKubun.Kaisou_HyoujyunUser <> strKaisou_HyoujyunUser.Substring(0, 1) Then
                                strMessage = strMessage & vbCrLf & "発注者マスターの経費区分マスター階層標準ユーザーと違います。"
                                Visibility_Keihikubun = Windows.Visibility.Visible
                            End If
                        End If
                        If rowKeihiKubun.Rule <> "" AndAlso rowKeihiKubun.Comments <> "" Then
                            strMessage = strMessage & vbCrLf & rowKeihiKubun.Comments
                            Visibility_Keihikubun = Windows.Visibility.Visible
                        End If
                    Else
                        strMessage = strMessage & vbCrLf & "発注者マスターがありません。"
                        Visibility_Keihikubun = Windows.Visibility.Visible
                    End If
            End Select

            ' Reached after any branch, including an unhandled code, so True means only that
            ' nothing threw.
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 発注者マスター、帳票パターンの整合性チェック
    ''' </summary>
    ''' <param name="rowCyouhyouPattern"></param>
    ''' <param name="intHaccyuusyaID"></param>
    ''' <param name="strHaccyuusyaHyoujyunUser"></param>
    ''' <param name="strMessage"></param>
    ''' <param name="Visibility_CyouhyouPattern"></param>
    ''' <returns></returns>
    Friend Function Check_発注者マスター_And_帳票パターン(ByRef rowCyouhyouPattern As Row_CyouhyouPatternMaster, intHaccyuusyaID As Integer, strHaccyuusyaHyoujyunUser As String, ByRef strMessage As String,
                                    ByRef Visibility_CyouhyouPattern As Windows.Visibility) As Boolean
        ' Follows the same contract as the 経費区分 check: True unless an exception is logged, only
        ' the message is cleared, the visibility changes only to Visible, and codes other than "0"
        ' and "Z" do nothing.
        Try
            strMessage = ""
            Dim intBukkenID As Integer = intHaccyuusyaID
            Dim intV As Integer = 0

            ' The "0" branch reads T131 from _dsHyoujyun; the "Z" branch reads T231 from _dsUser.
            Select Case strHaccyuusyaHyoujyunUser
                Case "0"
                    Dim dm As New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)
                    Dim rowT131 As H2Classes.Model.DataSet_Hyoujyun.T131Row = Nothing
                    If dm.GetRow_T131_L000_L001(_dsHyoujyun, rowT131, intBukkenID, intV) Then
                        ' At most one general state is reported, in this order: Rule present
                        ' (visible only), Comments without a Rule (appended), pattern column A042
                        ' null, then hierarchy column A043 null.
                        If rowCyouhyouPattern.Rule <> "" Then
                            Visibility_CyouhyouPattern = Windows.Visibility.Visible
                        ElseIf rowCyouhyouPattern.Comments <> "" Then
                            strMessage = strMessage & vbCrLf & rowCyouhyouPattern.Comments
                            Visibility_CyouhyouPattern = Windows.Visibility.Visible
                        ElseIf rowT131.IsA042_A_予備9Null Then
                            strMessage = strMessage & vbCrLf & "発注者マスターに、帳票パターンが登録されていません。"
                            Visibility_CyouhyouPattern = Windows.Visibility.Visible
                        ElseIf rowT131.IsA043_A_予備10Null Then
                            strMessage = strMessage & vbCrLf & "発注者マスターに、帳票パターン階層が登録されていません。"
                            Visibility_CyouhyouPattern = Windows.Visibility.Visible
                        End If
                        ' A042 is read by position: the second character is the pattern's standard
                        ' user and everything from the third character on is the pattern ID. The
                        ' first character is not compared, so "x0123" gives standard user "0" and
                        ' ID text "123".
                        If Not rowT131.IsA042_A_予備9Null Then
                            Dim strKeihiKubun As String = rowT131.A042_A_予備9
                            ' Padding to three characters keeps Substring(2) and Substring(1, 1)
                            ' in range. For example, "ab" becomes "ab " and is compared as ID " "
                            ' and standard user "b".
                            If strKeihiKubun.Length < 3 Then strKeihiKubun = strKeihiKubun.PadRight(3)
                            If rowCyouhyouPattern.ID <> strKeihiKubun.Substring(2) Then
                                strMessage = strMessage & vbCrLf & "発注者マスターの帳票パターンと違います。"
                                Visibility_CyouhyouPattern = Windows.Visibility.Visible
                            End If
                            If rowCyouhyouPattern.HyoujyunUser <> strKeihiKubun.Substring(1, 1) Then
                                strMessage = strMessage & vbCrLf & "発注者マスターの帳票パターン標準ユーザーと違います。"
                                Visibility_CyouhyouPattern = Windows.Visibility.Visible
                            End If
                        End If
                        ' A043 uses the same layout as A035 in the 経費区分 check. The first character
                        ' is the hierarchy standard user, and the rest parses to the hierarchy ID,
                        ' giving 0 when empty or not numeric.
                        If Not rowT131.IsA043_A_予備10Null Then
                            Dim strKaisou_HyoujyunUser As String = rowT131.A043_A_予備10
                            If strKaisou_HyoujyunUser.Length < 1 Then strKaisou_HyoujyunUser = strKaisou_HyoujyunUser.PadRight(1)
                            Dim intKaisou_ID As Integer
                            Integer.TryParse(strKaisou_HyoujyunUser.Substring(1), intKaisou_ID)
                            If rowCyouhyouPattern.Kaisou_ID <> intKaisou_ID Then
                                strMessage = strMessage & vbCrLf & "発注者マスターの帳票パターン階層と違います。"
                                Visibility_CyouhyouPattern = Windows.Visibility.Visible
                            End If
                            If rowCyouhyouPattern.Kaisou_HyoujyunUser <> strKaisou_HyoujyunUser.Substring(0, 1) Then
                                strMessage = strMessage & vbCrLf & "発注者マスターの帳票パターン階層標準ユーザーと違います。"
                                Visibility_CyouhyouPattern = Windows.Visibility.Visible
                            End If
                        End If
                        ' As in the 経費区分 check, Comments of a row with a Rule go at the end of the
                        ' message, after any mismatch lines.
                        If rowCyouhyouPattern.Rule <> "" AndAlso rowCyouhyouPattern.Comments <> "" Then
                            strMessage = strMessage & vbCrLf & rowCyouhyouPattern.Comments
                            Visibility_CyouhyouPattern = Windows.Visibility.Visible
                        End If
                    Else
                        strMessage = strMessage & vbCrLf & "発注者マスターがありません。"
                        Visibility_CyouhyouPattern = Windows.Visibility.Visible
                    End If
                ' Repeats the "0" branch against the T231 row of the user data set.
                Case "Z"
                    Dim dm As New DataManager_User(Global_Variable.CS_User)
                    Dim rowT131 As H2Classes.Model.DataSet_User.T231Row = Nothing
                    If dm.GetRow_T231_L000_L001(_dsUser, rowT131, intBukkenID, intV) Then
                        If rowCyouhyouPattern.Rule <> "" Then
                            Visibility_CyouhyouPattern = Windows.Visibility.Visible
                        ElseIf rowCyouhyouPattern.Comments <> "" Then
                            strMessage = strMessage & vbCrLf & rowCyouhyouPattern.Comments
                            Visibility_CyouhyouPattern = Windows.Visibility.Visible
                        ElseIf rowT131.IsA042_A_予備9Null Then
                            strMessage = strMessage & vbCrLf & "発注者マスターに、帳票パターンが登録されていません。"
                            Visibility_CyouhyouPattern = Windows.Visibility.Visible
                        ElseIf rowT131.IsA043_A_予備10Null Then
                            strMessage = strMessage & vbCrLf & "発注者マスターに、帳票パターン階層が登録されていません。"
                            Visibility_CyouhyouPattern = Windows.Visibility.Visible
                        End If
                        If Not rowT131.IsA042_A_予備9Null Then
                            Dim strKeihiKubun As String = rowT131.A042_A_予備9
                            If strKeihiKubun.Length < 3 Then strKeihiKubun = strKeihiKubun.PadRight(3)
                            If rowCyouhyouPattern.ID <> strKeihiKubun.Substring(2) Then
                                strMessage = strMessage & vbCrLf & "発注者マスターの帳票パターンと違います。"
                                Visibility_CyouhyouPattern = Windows.Visibility.Visible
                            End If
                            If rowCyouhyouPattern.HyoujyunUser <> strKeihiKubun.Substring(1, 1) Then
                                strMessage = strMessage & vbCrLf & "発注者マスターの帳票パターン標準ユーザーと違います。"
                                Visibility_CyouhyouPattern = Windows.Visibility.Visible
                            End If
                        End If
                        If Not rowT131.IsA043_A_予備10Null Then
                            Dim strKaisou_HyoujyunUser As String = rowT131.A043_A_予備10
                            If strKaisou_HyoujyunUser.Length < 1 Then strKaisou_HyoujyunUser = strKaisou_HyoujyunUser.PadRight(1)
                            Dim intKaisou_ID As Integer
                            Integer.TryParse(strKaisou_HyoujyunUser.Substring(1), intKaisou_ID)
                            If rowCyouhyouPattern.Kaisou_ID <> intKaisou_ID Then
                                strMessage = strMessage & vbCrLf & "発注者マスターの帳票パターン階層と違います。"
                                Visibility_CyouhyouPattern = Windows.Visibility.Visible
                            End If
                            If rowCyouhyouPattern.Kaisou_HyoujyunUser <> strKaisou_HyoujyunUser.Substring(0, 1) Then
                                strMessage = strMessage & vbCrLf & "発注者マスターの帳票パターン階層標準ユーザーと違います。"
                                Visibility_CyouhyouPattern = Windows.Visibility.Visible
                            End If
                        End If
                        If rowCyouhyouPattern.Rule <> "" AndAlso rowCyouhyouPattern.Comments <> "" Then
                            strMessage = strMessage & vbCrLf & rowCyouhyouPattern.Comments
                            Visibility_CyouhyouPattern = Windows.Visibility.Visible
                        End If
                    Else
                        strMessage = strMessage & vbCrLf & "発注者マスターがありません。"
                        Visibility_CyouhyouPattern = Windows.Visibility.Visible
                    End If
            End Select

            ' True is returned for every handled or unhandled code once the checks finish without
            ' throwing.
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 文字列(年4桁＋月または日)を日付に変換する(202101 -> 2021年1月1日、202112 -> 2021年12月1日、202115 -> 2021年3月15日、"0" -> 既定値　となります。)
    ''' </summary>
    ''' <param name="strItem"></param>
    ''' <returns></returns>
    Friend Function Convert_BugakariNengetu_To_DateValue(strItem As String) As Date
        ' The first four characters are the year and the remainder selects a month or a day in
        ' March. When TryParse fails, monthDay keeps the Date default.
        Try
            Dim monthDay As Date
            ' For "0", monthDay is never assigned, so the Date default (January 1 of year 1) is
            ' returned.
            If strItem <> "0" Then
                ' The suffix is compared as text, not as a number. "01" to "03" are read as
                ' months, "13" to "31" as a day in March, and everything else, such as "04" to
                ' "12", as a month. For example, "202100" fails to parse and returns the Date
                ' default.
                If strItem.Substring(4) <= "03" Then   '1月～3月
                    If Date.TryParse(strItem.Substring(0, 4) & "/" & strItem.Substring(4) & "/01", monthDay) Then
                    Else
                    End If
                ElseIf strItem.Substring(4) >= "13" And strItem.Substring(4) <= "31" Then
                    ' For example, "202115" becomes "2021/03/15", which parses to March 15, 2021.
                    If Date.TryParse(strItem.Substring(0, 4) & "/03/" & strItem.Substring(4), monthDay) Then
                    Else
                    End If
                Else
                    ' For example, "202112" fails both tests ("12" is above "03" and below "13")
                    ' and becomes "2021/12/01".
                    Date.TryParse(strItem.Substring(0, 4) & "/" & strItem.Substring(4) & "/01", monthDay)
                End If
            End If
            Return monthDay
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' An input shorter than four characters makes Substring throw, so the Catch logs it
            ' and returns today's date instead.
            Return Date.Today
        End Try
    End Function

    ''' <summary>
    ''' 地区名が指定の地区と一致するかチェックする(地区が空欄または画面指定の場合は一致とする)
    ''' </summary>
    ''' <param name="strChikuName"></param>
    ''' <param name="Chiku"></param>
    ''' <returns></returns>
    Private Function Check_TableName_KisoTanka_Chiku(strChikuName As String, Chiku As String) As Boolean
        Try
            ' An empty district or 画面指定 matches every name. Any other value matches only when
            ' strChikuName equals Chiku.
            Select Case Chiku
                Case ""
                    Return True
                Case "画面指定"
                    Return True
                Case Else
                    Return strChikuName = Chiku
            End Select
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 出力設定(電話、ファックス、会社名、住所、氏名、先パス)を学習データに反映する
    ''' </summary>
    ''' <param name="ds_Gakusyu"></param>
    ''' <param name="gdicPrm"></param>
    ''' <returns></returns>
    Friend Function Update_T330_表示幅(ds_Gakusyu As DataSet_Gakusyu, gdicPrm As Dictionary(Of String, Object)) As Boolean
        Dim dic As SkClasses.Common.Dictionary
        Dim i As Integer
        ' True means all six keys were processed. On an exception it logs and returns False, and
        ' rows already updated in ds_Gakusyu keep their new values.
        Try
            dic = New SkClasses.Common.Dictionary()
            ' Choose picks the i-th item of each list, pairing each parameter key with a T330 key
            ' name. 出力電話 pairs with 出力TEL and 出力ファックス with 出力FAX; the other four use the same name
            ' on both sides.
            For i = 1 To 6
                Dim strPrmKey As String = "出力" & Choose(i, "電話", "ファックス", "会社名", "住所", "氏名", "先パス")
                Dim strKeyName As String = "出力" & Choose(i, "TEL", "FAX", "会社名", "住所", "氏名", "先パス")
                ' Selects rows of area 2 in form INI at index -1 whose key name matches. Because
                ' And does not short-circuit, all four conditions are evaluated for each row.
                Dim rows = ds_Gakusyu.T330.Where(Function(r) r.L000_領域区分 = 2 And r.A000_Form = "INI" And r.I000_Index = -1 And r.A001_KeyName = strKeyName)
                ' Only the first matching row is updated. When no row matches, that setting is
                ' skipped and no row is added.
                If rows.Count > 0 Then
                    ' The parameter value is read through dic.ValueGet with "" as its third
                    ' argument, then converted with CStr before it is stored in M010_値.
                    rows.First.M010_値 = CStr(dic.ValueGet(gdicPrm, strPrmKey, ""))
                End If
            Next
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' ICommand for check-box cells of the 工事情報 spread grid. It keeps the grid it was created for,
    ''' and CanExecute returns True for any parameter, so the command is always enabled.
    ''' </summary>
    Public Class GcSpreadGrid_工事情報_ChkBoxCellCmdImpl
        Implements ICommand

        Public Event CanExecuteChanged(sender As Object, e As EventArgs) Implements System.Windows.Input.ICommand.CanExecuteChanged
        Private _GcSpreadGrid As GcSpreadGrid

        Sub New(GcSpreadGrid As GcSpreadGrid)
            _GcSpreadGrid = GcSpreadGrid
        End Sub

        Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
            Return True
        End Function

        Public Sub Execute(parameter As Object) Implements ICommand.Execute
            ' The parameter is cast with CType, so anything other than a CellCommandParameter
            ' raises InvalidCastException.
            Dim cmdParam = CType(parameter, CellCommandParameter)
            Dim xx As Integer = cmdParam.ColumnPosition - 1
            Dim yy As Integer = cmdParam.RowPosition - 1

        End Sub
    End Class

End Class
