' Turns rounding settings stored in a settings dictionary into either a rounded Decimal or a
' rounding mode with a digit position, and also pulls tagged values out of condition strings.
' CalHasuSyoriFromParameterCenter and GetHasuSyoriFromPrameterCenter read the setting under a
' caller-given key and resolve it with GetHasusyoriForRobanzai, using the item code and the 歩掛年月
' date from GetBukaNen. They then map the resolved text by keyword. GetYukoHasuSyori maps the raw
' setting directly, and it also reports significant-digit counts and yen units. Global tables in
' H2_SP_Yobidashi are read, and exceptions are written to myFilelog when it is set.
Imports System.Linq
Imports H2.H2_SP_Yobidashi
Imports System.Data.OleDb
Imports System.Collections.Concurrent
Imports SkClasses.WPF.ComboBox.SkMultiColumnComboBox
Imports SkClasses
Imports SkClasses.File_IO.SkFileIO

Partial Public Class H2_SP_Keisan

    ''' <summary>
    ''' Resolves the setting for strSetteiKey and code strA001, then rounds decValue with
    ''' SkStringMath.HasuSyori. Any path that cannot find a usable mode or digit returns decValue
    ''' unchanged, and an exception is logged as Error instead of being rethrown.
    ''' </summary>
    Public Function CalHasuSyoriFromParameterCenter(dicSettei As Dictionary(Of String, Object), strSetteiKey As String, strA001 As String, decValue As Decimal) As Decimal
        Dim strHasuSyori As String = String.Empty

        Try

            Dim strHasu As String = ""
            ' The empty branches leave strHasu as "", so a missing dictionary, key or value is
            ' handled by the "" case below.
            If dicSettei Is Nothing Then
            ElseIf dicSettei.ContainsKey(strSetteiKey) = False Then
            ElseIf dicSettei(strSetteiKey) Is Nothing Then
            Else
                '系統内換算端数処理時に文字列直接比較していて、弱者canbo対応が外れてしまっていた為
                strHasu = GetHasusyoriForRobanzai(dicSettei(strSetteiKey), strA001, GetBukaNen(dicSettei))
            End If
            Dim SMath As SkClasses.Common.SkStringMath.SkStringMath = New SkClasses.Common.SkStringMath.SkStringMath
            ''200527.202005メンテ
            Select Case strHasu
                ' An explicit "do not process" setting returns the value untouched.
                Case "処理しない"
                    Return decValue
                ' Only one combination rounds when nothing resolved: key 実数入力換算端数処理, a code
                ' starting with B3K and containing 222850, and a global 適用基準単価 of 東京都, 神奈川県 or
                ' 横浜市. Wrapping the name in brackets stops partial names from matching. For
                ' example, "東京" becomes "[東京]", which is not in the list. A missing 適用基準単価 key
                ' throws and ends in the Catch.
                Case "", String.Empty
                    '処理しない場合は計算式で生成されたそのままの値で係数を作成
                    If strSetteiKey = "実数入力換算端数処理" AndAlso strA001.StartsWith("B3K") AndAlso strA001.Contains("222850") Then
                        If "[東京都][神奈川県][横浜市]".Contains("[" & H2_SP_Yobidashi.gdic設定("適用基準単価").trim & "]") Then
                            decValue = SMath.HasuSyori("四捨五入", 3, decValue)
                        Else
                            Return decValue
                        End If
                    Else
                        Return decValue
                    End If
                ' Legacy names map to a fixed mode and digit. The digit passed is the named
                ' decimal place minus one, so 小数第3位切り捨て truncates with 2.
                Case "小数第3位切り捨て", "小数第３位切り捨て", "小数3位切り捨て", "小数３位切り捨て", "広島県農林"
                    '廃止以降設定を残す為の特定条件１
                    decValue = SMath.HasuSyori("切り捨て", 2, decValue)
                Case "小数第1位四捨五入", "小数第1位四捨五入", "小数1位四捨五入", "小数1位四捨五入"
                    '廃止以降設定を残す為の特定条件２ 
                    decValue = SMath.HasuSyori("四捨五入", 0, decValue)
                Case "小数第1位切り捨て", "小数第1位切り捨て", "小数1位切り捨て", "小数1位切り捨て"
                    '廃止以降設定を残す為の特定条件３
                    decValue = SMath.HasuSyori("切り捨て", 0, decValue)
                ' The mode is taken from the first keyword found, checked in the order 切り捨て, 四捨五入,
                ' 切り上げ. Text containing both 切り捨て and 四捨五入 therefore truncates.
                Case Else
                    strHasuSyori = ""
                    If strHasu.Contains("切り捨て") Then
                        strHasuSyori = "切り捨て"
                    ElseIf strHasu.Contains("四捨五入") Then
                        strHasuSyori = "四捨五入"
                    ElseIf strHasu.Contains("切り上げ") Then
                        strHasuSyori = "切り上げ"
                    Else
                        ''200527.202005メンテ
                        Return decValue
                    End If
                    ' 有効 selects significant-digit rounding through the four-argument HasuSyori
                    ' overload. The count comes from the first N桁 (half or full width) matched, in
                    ' the order 4, 3, 2, 5, 6, 1.
                    If strHasu.Contains("有効") Then
                        Dim intKeta As Integer
                        If strHasu.Contains("4桁") OrElse strHasu.Contains("４桁") Then
                            intKeta = 4
                        ElseIf strHasu.Contains("3桁") OrElse strHasu.Contains("３桁") Then
                            intKeta = 3
                        ElseIf strHasu.Contains("2桁") OrElse strHasu.Contains("２桁") Then
                            intKeta = 2
                        ElseIf strHasu.Contains("5桁") OrElse strHasu.Contains("５桁") Then
                            intKeta = 5
                        ElseIf strHasu.Contains("6桁") OrElse strHasu.Contains("６桁") Then
                            intKeta = 6
                        ElseIf strHasu.Contains("1桁") OrElse strHasu.Contains("１桁") Then
                            intKeta = 1
                        Else
                            Return decValue
                        End If
                        decValue = SMath.HasuSyori("", strHasuSyori, intKeta, decValue)
                    Else
                        ' The decimal place N位 maps to N-1. For example, 小数第2位四捨五入 becomes 四捨五入
                        ' with 1. Text with no recognised place is returned unrounded.
                        Dim intKeta As Integer
                        If strHasu.Contains("1位") OrElse strHasu.Contains("１位") Then
                            intKeta = 0
                        ElseIf strHasu.Contains("3位") OrElse strHasu.Contains("３位") Then
                            intKeta = 2
                        ElseIf strHasu.Contains("2位") OrElse strHasu.Contains("２位") Then
                            intKeta = 1
                        ElseIf strHasu.Contains("4位") OrElse strHasu.Contains("４位") Then
                            intKeta = 3
                        ElseIf strHasu.Contains("5位") OrElse strHasu.Contains("５位") Then
                            intKeta = 4
                        ElseIf strHasu.Contains("6位") OrElse strHasu.Contains("６位") Then
                            intKeta = 5
                        Else
                            Return decValue
                        End If
                        decValue = SMath.HasuSyori(strHasuSyori, intKeta, decValue)
                    End If
            End Select

            Return decValue

        Catch ex As Exception
            ' The returned decValue is whatever it held when the exception occurred, so a throw
            ' inside HasuSyori leaves it unrounded.
            If Me.myFilelog IsNot Nothing Then
                Me.myFilelog.Append(ex.Message, EventLogEntryType.Error, 0)
            End If
            Return decValue
        End Try

    End Function

    ''' <summary>
    ''' Resolves the setting the same way as CalHasuSyoriFromParameterCenter but hands back the mode
    ''' and digit through ByRef instead of rounding. It returns True only when both are found. Only
    ''' the places 1位 to 3位 are recognised and 有効 forms are not handled. For example, "有効3桁切り捨て"
    ''' sets strHasu to 切り捨て and then returns False, so ByRef outputs may change even on a False
    ''' result.
    ''' </summary>
    Public Function GetHasuSyoriFromPrameterCenter(dicSettei As Dictionary(Of String, Object), strSetteiKey As String, strA001 As String, ByRef strHasu As String, ByRef intKeta As Integer) As Boolean
        Try

            Dim strHasuSettei As String
            ' A missing dictionary, key or value returns False without touching strHasu or
            ' intKeta.
            If dicSettei Is Nothing Then
                Return False
            ElseIf dicSettei.ContainsKey(strSetteiKey) = False Then
                Return False
            ElseIf dicSettei(strSetteiKey) Is Nothing Then
                Return False
            Else
                ' The Object value is converted to String here. A value that cannot convert
                ' throws, is logged as Warning, and gives False.
                strHasuSettei = dicSettei(strSetteiKey)
            End If

            '20200527.202005メンテ
            ' 文字列による直接比較だったが　上記の再算出や手動ｘＸ行でロードした際に最終【コード】条件が無いものがnothingで比較されて何にもヒットしない（端数処理がされない）の恐れがあったので　関数化して間接参照するように変更
            Dim strHasu1 As String = GetHasusyoriForRobanzai(strHasuSettei, strA001, GetBukaNen(dicSettei))

            ''200527.202005メンテ
            Select Case strHasu1
                ' An empty resolution means no entry matched the code and date, so there is
                ' nothing to report.
                Case ""
                    Return False
                Case "小数第3位切り捨て", "小数第３位切り捨て", "小数3位切り捨て", "小数３位切り捨て", "広島県農林"
                    '廃止以降設定を残す為の特定条件１
                    intKeta = 2
                    strHasu = "切り捨て"
                Case "小数第1位四捨五入", "小数第1位四捨五入", "小数1位四捨五入", "小数1位四捨五入"
                    '廃止以降設定を残す為の特定条件２ 
                    intKeta = 0
                    strHasu = "四捨五入"
                Case "小数第1位切り捨て", "小数第1位切り捨て", "小数1位切り捨て", "小数1位切り捨て"
                    '廃止以降設定を残す為の特定条件３
                    intKeta = 0
                    strHasu = "切り捨て"
                ' "処理しない" also lands here and returns False, because it contains none of the three
                ' mode words.
                Case Else
                    If strHasu1.Contains("切り捨て") Then
                        strHasu = "切り捨て"
                    ElseIf strHasu1.Contains("四捨五入") Then
                        strHasu = "四捨五入"
                    ElseIf strHasu1.Contains("切り上げ") Then
                        strHasu = "切り上げ"
                    Else
                        ''200527.202005メンテ
                        Return False
                    End If
                    ' Uses the same place-minus-one mapping as the rounding method, for example
                    ' 小数第3位 gives 2.
                    If strHasu1.Contains("1位") OrElse strHasu1.Contains("１位") Then
                        intKeta = 0
                    ElseIf strHasu1.Contains("3位") OrElse strHasu1.Contains("３位") Then
                        intKeta = 2
                    ElseIf strHasu1.Contains("2位") OrElse strHasu1.Contains("２位") Then
                        intKeta = 1
                    Else
                        ''200527.202005メンテ
                        Return False
                    End If
            End Select

            Return True

        Catch ex As Exception
            If Me.myFilelog IsNot Nothing Then
                Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            End If
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Reads the raw setting without GetHasusyoriForRobanzai, so no code or date filtering applies.
    ''' It reports the mode, the decimal digit, and a significant-digit count that is 0 when unused.
    ''' Legacy names also report 0 significant digits.
    ''' </summary>
    Friend Function GetYukoHasuSyori(dicSettei As Dictionary(Of String, Object), strSetteiKey As String, ByRef strHasu As String, ByRef intKeta As Integer, ByRef intYukoKeta As Integer) As Boolean
        Dim strHasuSetteiNew As String = Nothing
        Try

            If dicSettei Is Nothing Then
                Return False
            ElseIf dicSettei.ContainsKey(strSetteiKey) = False Then
                Return False
            ElseIf String.IsNullOrWhiteSpace(dicSettei(strSetteiKey)) Then
                Return False
            Else
                strHasuSetteiNew = dicSettei(strSetteiKey)
            End If

            ' Reset first, so every True result carries 0 significant digits unless the 有効 path
            ' sets a count.
            intYukoKeta = 0
            Select Case strHasuSetteiNew
                Case "処理しない"
                    Return False
                Case "小数第3位切り捨て", "小数第３位切り捨て", "小数3位切り捨て", "小数３位切り捨て", "広島県農林"
                    '廃止以降設定を残す為の特定条件１
                    intYukoKeta = 0
                    intKeta = 2
                    strHasu = "切り捨て"
                Case "小数第1位四捨五入", "小数第1位四捨五入", "小数1位四捨五入", "小数1位四捨五入"
                    '廃止以降設定を残す為の特定条件２ 
                    intYukoKeta = 0
                    intKeta = 0
                    strHasu = "四捨五入"
                Case "小数第1位切り捨て", "小数第1位切り捨て", "小数1位切り捨て", "小数1位切り捨て"
                    '廃止以降設定を残す為の特定条件３
                    intYukoKeta = 0
                    intKeta = 0
                    strHasu = "切り捨て"
                Case Else
                    ' strHasu is cleared before matching. If no mode word is found it stays "",
                    ' yet a valid digit part still returns True.
                    strHasu = ""
                    If strHasuSetteiNew.Contains("切り捨て") Then
                        strHasu = "切り捨て"
                    ElseIf strHasuSetteiNew.Contains("四捨五入") Then
                        strHasu = "四捨五入"
                    ElseIf strHasuSetteiNew.Contains("切り上げ") Then
                        strHasu = "切り上げ"
                    End If
                    ' For 有効 settings the decimal digit is fixed at 0 and the count comes from N桁.
                    ' A missing count returns False.
                    If strHasuSetteiNew.Contains("有効") Then
                        intKeta = 0
                        If strHasuSetteiNew.Contains("4桁") OrElse strHasuSetteiNew.Contains("４桁") Then
                            intYukoKeta = 4
                        ElseIf strHasuSetteiNew.Contains("3桁") OrElse strHasuSetteiNew.Contains("３桁") Then
                            intYukoKeta = 3
                        ElseIf strHasuSetteiNew.Contains("2桁") OrElse strHasuSetteiNew.Contains("２桁") Then
                            intYukoKeta = 2
                        ElseIf strHasuSetteiNew.Contains("5桁") OrElse strHasuSetteiNew.Contains("５桁") Then
                            intYukoKeta = 5
                        ElseIf strHasuSetteiNew.Contains("6桁") OrElse strHasuSetteiNew.Contains("６桁") Then
                            intYukoKeta = 6
                        ElseIf strHasuSetteiNew.Contains("1桁") OrElse strHasuSetteiNew.Contains("１桁") Then
                            intYukoKeta = 1
                        Else
                            Return False
                        End If
                    Else
                        If strHasuSetteiNew.Contains("1位") OrElse strHasuSetteiNew.Contains("１位") Then
                            intKeta = 0
                        ElseIf strHasuSetteiNew.Contains("3位") OrElse strHasuSetteiNew.Contains("３位") Then
                            intKeta = 2
                        ElseIf strHasuSetteiNew.Contains("2位") OrElse strHasuSetteiNew.Contains("２位") Then
                            intKeta = 1
                        ElseIf strHasuSetteiNew.Contains("4位") OrElse strHasuSetteiNew.Contains("４位") Then
                            intKeta = 3
                        ElseIf strHasuSetteiNew.Contains("5位") OrElse strHasuSetteiNew.Contains("５位") Then
                            intKeta = 4
                        ElseIf strHasuSetteiNew.Contains("6位") OrElse strHasuSetteiNew.Contains("６位") Then
                            intKeta = 5
                        ElseIf strHasuSetteiNew.Contains("10円") OrElse strHasuSetteiNew.Contains("１０円") OrElse strHasuSetteiNew.Contains("十円未満") Then
                            intKeta = -1
                        ElseIf strHasuSetteiNew.Contains("100円") OrElse strHasuSetteiNew.Contains("１００円") OrElse strHasuSetteiNew.Contains("百円未満") Then
                            intKeta = -2
                        ElseIf strHasuSetteiNew.Contains("1000円") OrElse strHasuSetteiNew.Contains("１０００円") OrElse strHasuSetteiNew.Contains("千円未満") Then
                            intKeta = -3
                        ElseIf strHasuSetteiNew.Contains("10000円") OrElse strHasuSetteiNew.Contains("１００００円") OrElse strHasuSetteiNew.Contains("万円未満") Then
                            intKeta = -4
                        Else
                            Return False
                        End If
                    End If
            End Select


            Return True

        Catch ex As Exception
            If Me.myFilelog IsNot Nothing Then
                Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            End If
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 弱者canbokoの端数処理機能
    ''' </summary>
    ''' <param name="strHasuSettei"></param>
    ''' <param name="strA001"></param>
    ''' <param name="intBukanen"></param>
    ''' <returns></returns>
    Private Function GetHasusyoriForRobanzai(strHasuSettei As String, strA001 As String, intBukanen As Integer) As String
        ' The culture uses ja-JP without user overrides and with a Gregorian calendar, so date
        ' text in the start and end fields is read with Western years.
        Dim myciFormat As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("ja-JP", False)
        myciFormat.DateTimeFormat.Calendar = New System.Globalization.GregorianCalendar()

        Dim strCode1 As String = String.Empty

        Try

            Dim strHasusyori As String = ""
            ' Returns "" for an empty setting and for the two header-only template strings. It
            ' also returns "" when intBukanen is below 20181001, which includes the 0 that
            ' GetBukaNen gives when no date is set.
            If Not String.IsNullOrEmpty(strHasuSettei) Then
                If strHasuSettei <> "端数処理[コード][開始年月日][終了年月日][設定値][備考]" AndAlso
                    strHasuSettei <> "単価表[コード][開始年月日][終了年月日][設定値][備考]" Then
                    ' キャノボ弱者
                    If 20181001 <= intBukanen Then
                        Dim strArray1() As String
                        ' Entries are separated by "|" and carry bracket tags, for example
                        ' "[コード]X1[開始年月日]20190401[終了年月日][設定値]小数第3位切り捨て[備考]".
                        strArray1 = strHasuSettei.Split("|"c)
                        For i As Integer = 0 To strArray1.Length - 1
                            Dim strHasu1 As String = strArray1(i)
                            If String.IsNullOrWhiteSpace(strHasu1) = False Then
                                Dim intStartKey As Integer
                                Dim intEndKey As Integer

                                ' An empty end field means open-ended (21001231). Otherwise the
                                ' text between the 7-character tag and the next "[" is read as a
                                ' yyyymmdd integer or as a date, so "2020/03/31" gives 20200331.
                                ' Unreadable text falls back to 21001231.
                                If strHasu1.Contains("[終了年月日][") Then
                                    intEndKey = 21001231
                                ElseIf strHasu1.Contains("[終了年月日]") Then
                                    Dim intLeft As Integer = strHasu1.IndexOf("[終了年月日]")
                                    Dim strTemp As String = strHasu1.Substring(intLeft + 7, strHasu1.IndexOf("[", intLeft + 7) - intLeft - 7)
                                    If Integer.TryParse(strTemp, intEndKey) = False Then
                                        Dim 作業日付 As DateTime
                                        If DateTime.TryParse(strTemp, myciFormat, System.Globalization.DateTimeStyles.AssumeLocal, 作業日付) Then
                                            intEndKey = 作業日付.Year * 10000 + 作業日付.Month * 100 + 作業日付.Day
                                        Else
                                            intEndKey = 21001231
                                        End If

                                    End If
                                Else
                                    intEndKey = 21001231
                                End If

                                ' The start date follows the same rules, defaulting to 19000101
                                ' when empty, absent or unreadable.
                                If strHasu1.Contains("[開始年月日][") Then
                                    intStartKey = 19000101
                                ElseIf strHasu1.Contains("[開始年月日]") Then
                                    Dim intLeft As Integer = strHasu1.IndexOf("[開始年月日]")
                                    Dim strTemp As String = strHasu1.Substring(intLeft + 7, strHasu1.IndexOf("[", intLeft + 7) - intLeft - 7)
                                    If Integer.TryParse(strTemp, intStartKey) = False Then
                                        Dim 作業日付 As DateTime
                                        If DateTime.TryParse(strTemp, myciFormat, System.Globalization.DateTimeStyles.AssumeLocal, 作業日付) Then
                                            intStartKey = 作業日付.Year * 10000 + 作業日付.Month * 100 + 作業日付.Day
                                        Else
                                            intStartKey = 19000101
                                        End If

                                    End If
                                Else
                                    intStartKey = 19000101
                                End If

                                ' An empty code marks a generic entry for every code. A non-empty
                                ' code is cut from after the 5-character tag up to the next "[".
                                ' With no strA001, coded entries are skipped; otherwise entries
                                ' for other codes are skipped. A tag without a following "["
                                ' throws, and the whole lookup returns "".
                                If strHasu1.Contains("[コード][") Then
                                    strCode1 = ""
                                Else
                                    Dim intLeft As Integer = strHasu1.IndexOf("[コード]")
                                    strCode1 = strHasu1.Substring(intLeft + 5, strHasu1.IndexOf("[", intLeft + 5) - intLeft - 5).Trim()
                                    If String.IsNullOrWhiteSpace(strA001) Then
                                        If String.IsNullOrWhiteSpace(strCode1) = False Then
                                            Continue For
                                        End If
                                    Else
                                        If strA001 <> strCode1 Then
                                            Continue For
                                        End If
                                    End If
                                End If

                                ' The date range is inclusive at both ends. An empty 設定値 field
                                ' keeps any value found earlier.
                                If intStartKey <= intBukanen AndAlso
                                    intBukanen <= intEndKey Then
                                    If strHasu1.Contains("[設定値]") AndAlso strHasu1.Contains("[設定値][") = False Then
                                        Dim intLeft As Integer = strHasu1.IndexOf("[設定値]")
                                        strHasusyori = strHasu1.Substring(intLeft + 5, strHasu1.IndexOf("[", intLeft + 5) - intLeft - 5)
                                    End If
                                    ' An exact code match, or any match when no code was given,
                                    ' ends the search. A generic match for a coded request is kept
                                    ' while the search continues, so a later in-range entry
                                    ' overwrites it. For example, with code X1 and a generic "A"
                                    ' followed by X1's "B", the result is "B"; in the reverse
                                    ' order X1 matches first and exits with "B".
                                    If String.IsNullOrWhiteSpace(strA001) OrElse strA001 = strCode1 Then
                                        Exit For
                                    End If
                                    If String.IsNullOrWhiteSpace(strCode1) = False Then
                                        Continue For
                                    End If
                                End If
                            End If
                        Next

                    End If
                End If
            End If


            Return strHasusyori

        Catch ex As Exception
            ' Any failure while slicing entries makes callers see an empty setting.
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Turns 歩掛年月 into a yyyymmdd integer by removing "/" once IsDate accepts it, so "2019/04/01"
    ''' gives 20190401. "2019/4/1" gives 201941, and a "-"-separated date fails TryParse and gives
    ''' 0. A missing or blank value also gives 0. The dictionary must not be Nothing, and both
    ''' callers check that first.
    ''' </summary>
    Private Function GetBukaNen(dic設定 As Dictionary(Of String, Object)) As Integer
        Dim strBukanen As String = Nothing
        Dim intBukanen As Integer = 0
        If dic設定.ContainsKey("歩掛年月") Then
            strBukanen = dic設定("歩掛年月")
        End If
        If Not String.IsNullOrWhiteSpace(strBukanen) Then
            If IsDate(strBukanen) Then
                Integer.TryParse(strBukanen.Replace("/", ""), intBukanen)
            End If
        End If
        Return intBukanen
    End Function

    ''' <summary>
    ''' 文字列に記載された定型による検索語をデータ抽出する
    ''' </summary>
    ''' <param name="str補正キーワード">定型キーワード 例 [寸法]</param>
    ''' <param name="str対象文字列">検索したい項目が含まれた文字列</param>
    ''' <returns></returns>
    ''' 
    Public Function get_選択項目パラメータ(str補正キーワード As String, str対象文字列 As String) As String

        Dim ret_str As String = ""
        ' Only the text before the first "[,]" is searched.
        str対象文字列 = Split(str対象文字列, "[,]")(0)

        ' The keyword is matched with "[" added in front. If it is absent the result is "".
        If str対象文字列.Contains("[" & str補正キーワード) = True Then

            '学習項目テーブルに定義があるか？
            If H2_SP_Yobidashi.gdicGakusyu.ContainsKey(str補正キーワード) = True Then
                Dim str2 As String = str対象文字列.Substring(str対象文字列.IndexOf("[" & str補正キーワード) + ("[" & str補正キーワード).Length)
                ' A keyword defined in the learning table returns the stored value, regardless of
                ' what the text holds.
                ret_str = H2_SP_Yobidashi.gdicGakusyu.Item(str補正キーワード)
            Else

                '対象文字列から置換文字列を取得
                '2020/05/18 末尾の空白を除去
                Dim str2 As String = str対象文字列.Substring(str対象文字列.IndexOf("[" & str補正キーワード) + ("[" & str補正キーワード).Length).Trim()

                ''！【材種】[工種][工種1][細別]D13 打設 v
                ''【寸法福ト】の福ト等、項目の末尾が予約語を含む場合、予約語はそのままデータとして残す。

                Dim b_kouho As Boolean = False
                ' For a keyword not in the table, the value is the text after the tag, cut at the
                ' next attribute tag.
                Dim str_kouho As String = "" 'EX】例【単位】【工種】 str2=単位 【工種】

                '2020/05/09 全てのSPフィールドの予約語（前方）を取得するように変更
                For Each str項目 As String In H2_SP_Yobidashi.gstr条件明細属性KeyWordArray
                    ' Tags are tried in array order, not by position in the text. The cut happens
                    ' at the first listed attribute present, which may not be the nearest tag.
                    If str2.Contains("[" & str項目.Trim()) Then
                        b_kouho = True
                        str_kouho = str項目.Trim()
                        Exit For
                    End If
                Next

                If b_kouho = True Then
                    str2 = str2.Substring(0, str2.IndexOf("[" & str_kouho))
                End If

                '2020/05/18 末尾が]ならば除去する
                str2 = str2.Trim()
                ' One trailing "]" is dropped when more than one character remains. For example,
                ' "[寸法100x200][単位m]" with keyword 寸法 and 単位 listed gives "100x200]", which becomes
                ' "100x200".
                If str2.Length > 1 AndAlso str2.Substring(str2.Length - 1, 1) = "]" Then
                    str2 = str2.Substring(0, str2.Length - 1)
                End If

                ret_str = str2

            End If

        End If
        ' Returns "" when the keyword was not found.
        Return ret_str
    End Function


End Class
