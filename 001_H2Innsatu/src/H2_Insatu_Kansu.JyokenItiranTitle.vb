' Builds the text of condition-list titles and selection lines for printing, from either the
' standard tables (T151, T152, T153) or the user tables (T251, T252, T253). Each function finds
' rows through dictionaries that map a string key to a row index. It then follows numbered link
' rows in T153 or T253, whose keys join a column, a parent ID and a running number, each ended by
' vbCr, and it stops at the first missing number. Each linked variable's value comes from the work
' data (U042 through _dsSagyo) or the design-document data (T042 through _dsSekkeisyo), as chosen
' by Global_Variable.Sekkeisyo_Data. The title functions can measure, pad or cut the result to a
' Shift_JIS byte width carried in the ByRef intByteCount, and every function logs an exception and
' returns False instead of throwing.
Option Strict Off
Option Explicit On
Imports H2Classes.Model.DataSet_Kihon
Imports SkClasses.Utility
Imports H2Classes.Model.DataSet_Hyoujyun
Imports H2Classes.Model
Imports H2Classes.ViewModel.Insatu_ViewModel
Imports H2Classes.ViewModel.Kouji_ViewModel
Imports SkClasses.WPF.Gakusyu
Imports SkClasses.Process
Imports H2Classes.ViewModel
Imports SkClasses.WPF.Utility
Imports SkClasses.Common.SkLog
Imports FarPoint.Win.Spread.CellType
Imports System.Drawing
Imports System.Windows

Partial Public Class H2_Insatu_Kansu
    Implements IDisposable

    'Global変数（印刷）


#Region "条件一覧タイトル_基本の変数検索文字列の一般名称を置き換える"

    ''' <summary>
    ''' Builds the title for condition intL003 from the standard tables and writes it to strAtai,
    ''' leaving strAtai unchanged when dicT152 has no row for intL003. The title is the row's M011
    ''' text, or its M010 text when M011 is null or empty. It is followed by one "|key=value「data」"
    ''' segment for each linked variable whose text holds a numeric-input pattern. Returns True on
    ''' success, including the no-row case, and False after logging an exception.
    ''' </summary>
    Private Function 項目計算_条件一覧_タイトル_標準(ByRef strAtai As String _
                                             , ByVal strParam As String _
                                             , ByVal strDelimiter As String _
                                             , ByVal dmSagyo As H2Classes.Model.DataManager_Sagyo _
                                             , ByVal dmSekkeisyo As H2Classes.Model.DataManager_Sekkeisyo _
                                             , ByVal dsHyoujyun As H2Classes.Model.DataSet_Hyoujyun _
                                             , ByVal dicT151 As Dictionary(Of String, Object) _
                                             , ByVal dicT152 As Dictionary(Of String, Object) _
                                             , ByVal dicT153 As Dictionary(Of String, Object) _
                                             , ByVal intL000 As Integer _
                                             , ByVal intL001 As Integer _
                                             , ByVal intL002 As Integer _
                                             , ByVal intL003 As Integer _
                                             , ByRef intByteCount As Integer _
                                             ) As Boolean

        Try

            ' The option words from strParam are compared whole against the fixed Japanese
            ' keywords below, so an entry only takes effect when it matches exactly.
            Dim arrParam() As String = strParam.Split(vbCrLf)

            ' dicT152 maps an ID, as text, to a T152 row index, and the same lookup is repeated
            ' for each field read below.
            If dicT152.ContainsKey(intL003.ToString) = True Then
                Dim strAtaiCode As String = ""
                If dsHyoujyun.T152(dicT152(intL003.ToString)).IsM011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7Null = False Then
                    strAtaiCode = dsHyoujyun.T152(dicT152(intL003.ToString)).M011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7
                End If
                ' Falls back to M010 when M011 is null or empty, so a blank M011 behaves like a
                ' missing one.
                If strAtaiCode.Length = 0 Then
                    strAtaiCode = dsHyoujyun.T152(dicT152(intL003.ToString)).M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置
                End If

                Dim strTemp As String = ""
                Dim intL011 As Integer, strVariableName As String
                Dim intCol As Short
                Dim intRow As Integer
                Dim intVariableNumber1 As Integer

                ' Link rows are read with column 2 and running numbers starting at 1; intRow = -1
                ' means no row was found.
                intRow = -1
                intVariableNumber1 = 1
                intCol = 2

                ' Finds the entry by a prefix test at position 0. For column 2, parent 5 and
                ' number 1 it looks for "2" & vbCr & "5" & vbCr & "1" & vbCr, and the trailing
                ' vbCr keeps number 1 from also matching 10. Each number scans the whole
                ' dictionary.
                For Each item In dicT153
                    If item.Key.IndexOf(intCol.ToString + vbCr + intL003.ToString + vbCr + intVariableNumber1.ToString + vbCr) = 0 Then
                        intRow = item.Value
                        Exit For
                    End If
                Next
                ' Walks the running numbers 1, 2, 3 and so on, and stops at the first number with
                ' no entry, so entries after a gap are never visited.
                While intRow <> -1
                    intL011 = dsHyoujyun.T153(intRow).L011_子ID
                    ' A child ID without a T152 row adds nothing but still advances the running
                    ' number.
                    If dicT152.ContainsKey(intL011.ToString) = True Then
                        strTemp = dsHyoujyun.T152(dicT152(intL011.ToString)).M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置
                        Dim strAtaiTemp As String = ""
                        strVariableName = dsHyoujyun.T152(dicT152(intL011.ToString)).A014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_Type
                        ' dicT151 is keyed by variable name. When the name is found, its M010_データ4
                        ' text follows the value in corner brackets, so data "mm" becomes 「mm」.
                        ' Nothing is added when that text is empty or the name is absent.
                        If dicT151.ContainsKey(strVariableName) = True Then
                            strAtaiTemp = dsHyoujyun.T151(dicT151(strVariableName)).M010_データ4
                        End If
                        If strAtaiTemp.Length > 0 Then
                            strAtaiTemp = "「" + strAtaiTemp + "」"
                        End If

                        ' False reads the U042 row from the class-level _dsSagyo and True reads
                        ' the T042 row from _dsSekkeisyo; both are found by intL000, intL001,
                        ' intL002, 0 and the variable name.
                        Select Case Global_Variable.Sekkeisyo_Data
                            Case False

                                Dim dr_A042 As H2Classes.Model.DataSet_Sagyo.U042Row = Nothing
                                ' No segment is added when the variable has no value row for these
                                ' keys.
                                If dmSagyo.GetRow_U042_L000_L001_L002_I000_A001(_dsSagyo, dr_A042, intL000, intL001, intL002, 0, strVariableName) = True Then

                                    ' Only child text containing "(", ")" and "#" is treated as a
                                    ' numeric-input template, so other children add nothing to the
                                    ' title even when a value row exists.
                                    If strTemp.IndexOf("(") >= 0 And strTemp.IndexOf(")") >= 0 And strTemp.IndexOf("#") >= 0 Then
                                        Dim strSuchiInput As String = 項目計算_数値入力(strTemp)
                                        Dim strSuchiInputTop As String = ""
                                        Dim strSuchiInputAtai As String = ""
                                        Dim strSuchiInputBottom As String = ""
                                        Call 項目計算_数値入力フォーマット(strTemp, strSuchiInput, strSuchiInputTop, strSuchiInputAtai, strSuchiInputBottom)
                                        ' 項目計算_数値入力フォーマット splits the template into the text before
                                        ' and after its input part, and the stored value A010 is
                                        ' placed between those two parts.
                                        strTemp = strSuchiInputTop & dr_A042.A010_データ_変数値_ID_規格値_選択順 & strSuchiInputBottom

                                        ' Each segment is "|" + the row's A001 key + "=" + the
                                        ' filled template + the optional 「data」 text, appended in
                                        ' running-number order.
                                        strAtaiCode += "|" + dr_A042.A001_Key_変数名_一覧名_規格順序_選択順 + "=" + strTemp + strAtaiTemp
                                    End If

                                End If


                            Case True

                                Dim dr_T042 As H2Classes.Model.DataSet_Sekkeisyo.T042Row = Nothing
                                If dmSekkeisyo.GetRow_T042_L000_L001_L002_I000_A001(_dsSekkeisyo, dr_T042, intL000, intL001, intL002, 0, strVariableName) = True Then

                                    If strTemp.IndexOf("(") >= 0 And strTemp.IndexOf(")") >= 0 And strTemp.IndexOf("#") >= 0 Then
                                        Dim strSuchiInput As String = 項目計算_数値入力(strTemp)
                                        Dim strSuchiInputTop As String = ""
                                        Dim strSuchiInputAtai As String = ""
                                        Dim strSuchiInputBottom As String = ""
                                        Call 項目計算_数値入力フォーマット(strTemp, strSuchiInput, strSuchiInputTop, strSuchiInputAtai, strSuchiInputBottom)
                                        strTemp = strSuchiInputTop & dr_T042.A010_データ_変数値_ID_規格値_選択順 & strSuchiInputBottom

                                        strAtaiCode += "|" + dr_T042.A001_Key_変数名_一覧名_規格順序_選択順 + "=" + strTemp + strAtaiTemp
                                    End If

                                End If
                        End Select

                    End If
                    ' Resets intRow before the next lookup so that the loop ends when the next
                    ' running number has no entry.
                    intRow = -1
                    intVariableNumber1 += 1
                    For Each item In dicT153
                        If item.Key.IndexOf(intCol.ToString + vbCr + intL003.ToString + vbCr + intVariableNumber1.ToString + vbCr) = 0 Then
                            intRow = item.Value
                            Exit For
                        End If
                    Next
                End While

                ' Indents a title that does not start with "J" by four half-width spaces; this
                ' runs before the width handling, so those spaces count toward the byte width.
                If Linq.Enumerable.Contains(arrParam, "先頭がＪでない場合スペース") = True Then
                    If strAtaiCode.StartsWith("J") = False Then
                        strAtaiCode = Space(4) + strAtaiCode
                    End If
                End If

                ' 間隔取得 only measures. intByteCount rises to the largest Shift_JIS byte count seen
                ' and is never lowered, so a series of calls can record the widest title for a
                ' later padding call. The title itself is still returned unpadded.
                If Linq.Enumerable.Contains(arrParam, "間隔取得") Then
                    If intByteCount < System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(strAtaiCode) Then
                        intByteCount = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(strAtaiCode)
                    End If
                Else
                    ' 指定間隔 brings the title to exactly intByteCount bytes where possible, by
                    ' cutting characters from the end until it fits and then filling with
                    ' half-width spaces. With a limit of 5, "ab" plus two double-byte characters
                    ' (6 bytes) loses its last character to reach 4 bytes, then gains one space to
                    ' make 5. A limit of 0 leaves an empty string; a negative limit makes
                    ' Substring fail on the empty string, and the function returns False.
                    If Linq.Enumerable.Contains(arrParam, "指定間隔") = True Then
                        Do While System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(strAtaiCode) > intByteCount
                            strAtaiCode = strAtaiCode.Substring(0, strAtaiCode.Length - 1)
                        Loop
                        Do While System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(strAtaiCode) < intByteCount
                            strAtaiCode += Space(1)
                        Loop
                    ElseIf Linq.Enumerable.Contains(arrParam, "等間隔") = True Then
                        ' 等間隔 only pads with spaces up to intByteCount and never shortens a longer
                        ' title.
                        Do While System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(strAtaiCode) < intByteCount
                            strAtaiCode += Space(1)
                        Loop
                    End If
                End If

                ' The title builders replace strAtai rather than appending to it.
                strAtai = strAtaiCode

            End If

            Return True
        Catch ex As Exception
            '失敗したとき
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            ' Each error is written to both the event log and the file log with warning type and
            ' event ID 1 before the function returns False.
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

#End Region

#Region "条件一覧タイトル_ユーザーの変数検索文字列の一般名称を置き換える"

    ''' <summary>
    ''' Same steps as 項目計算_条件一覧_タイトル_標準, but the condition rows, links and variable data come from
    ''' the user data set dsUser through dicT251, dicT252 and dicT253. The value rows still come
    ''' from _dsSagyo or _dsSekkeisyo, as chosen by Global_Variable.Sekkeisyo_Data.
    ''' </summary>
    Private Function 項目計算_条件一覧_タイトル_ユーザー(ByRef strAtai As String _
                                             , ByVal strParam As String _
                                             , ByVal strDelimiter As String _
                                             , ByVal dmSagyo As H2Classes.Model.DataManager_Sagyo _
                                             , ByVal dmSekkeisyo As H2Classes.Model.DataManager_Sekkeisyo _
                                             , ByVal dsUser As H2Classes.Model.DataSet_User _
                                             , ByVal dicT251 As Dictionary(Of String, Object) _
                                             , ByVal dicT252 As Dictionary(Of String, Object) _
                                             , ByVal dicT253 As Dictionary(Of String, Object) _
                                             , ByVal intL000 As Integer _
                                             , ByVal intL001 As Integer _
                                             , ByVal intL002 As Integer _
                                             , ByVal intL003 As Integer _
                                             , ByRef intByteCount As Integer _
                                             ) As Boolean

        Try

            Dim arrParam() As String = strParam.Split(vbCrLf)

            ' No output is written when the user table has no row for intL003, and the call still
            ' returns True.
            If dicT252.ContainsKey(intL003.ToString) = True Then
                Dim strAtaiCode As String = ""
                If dsUser.T252(dicT252(intL003.ToString)).IsM011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7Null = False Then
                    strAtaiCode = dsUser.T252(dicT252(intL003.ToString)).M011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7
                End If
                If strAtaiCode.Length = 0 Then
                    strAtaiCode = dsUser.T252(dicT252(intL003.ToString)).M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置
                End If

                Dim strTemp As String = ""
                Dim intL011 As Integer, strVariableName As String
                Dim intCol As Short
                Dim intRow As Integer
                Dim intVariableNumber1 As Integer

                intRow = -1
                intVariableNumber1 = 1
                intCol = 2

                ' Link entries use the same key layout as the standard table: column 2, parent ID
                ' intL003 and the running number, each closed by vbCr.
                For Each item In dicT253
                    If item.Key.IndexOf(intCol.ToString + vbCr + intL003.ToString + vbCr + intVariableNumber1.ToString + vbCr) = 0 Then
                        intRow = item.Value
                        Exit For
                    End If
                Next
                While intRow <> -1
                    intL011 = dsUser.T253(intRow).L011_子ID
                    If dicT252.ContainsKey(intL011.ToString) = True Then
                        strTemp = dsUser.T252(dicT252(intL011.ToString)).M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置
                        Dim strAtaiTemp As String = ""
                        strVariableName = dsUser.T252(dicT252(intL011.ToString)).A014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_Type
                        If dicT251.ContainsKey(strVariableName) = True Then
                            strAtaiTemp = dsUser.T251(dicT251(strVariableName)).M010_データ4
                        End If
                        If strAtaiTemp.Length > 0 Then
                            strAtaiTemp = "「" + strAtaiTemp + "」"
                        End If

                        ' The value lookup matches the standard builder; only the template text
                        ' and the variable name come from the user tables.
                        Select Case Global_Variable.Sekkeisyo_Data
                            Case False

                                Dim dr_A042 As H2Classes.Model.DataSet_Sagyo.U042Row = Nothing
                                If dmSagyo.GetRow_U042_L000_L001_L002_I000_A001(_dsSagyo, dr_A042, intL000, intL001, intL002, 0, strVariableName) = True Then

                                    If strTemp.IndexOf("(") >= 0 And strTemp.IndexOf(")") >= 0 And strTemp.IndexOf("#") >= 0 Then
                                        Dim strSuchiInput As String = 項目計算_数値入力(strTemp)
                                        Dim strSuchiInputTop As String = ""
                                        Dim strSuchiInputAtai As String = ""
                                        Dim strSuchiInputBottom As String = ""
                                        Call 項目計算_数値入力フォーマット(strTemp, strSuchiInput, strSuchiInputTop, strSuchiInputAtai, strSuchiInputBottom)
                                        strTemp = strSuchiInputTop & dr_A042.A010_データ_変数値_ID_規格値_選択順 & strSuchiInputBottom

                                        strAtaiCode += "|" + dr_A042.A001_Key_変数名_一覧名_規格順序_選択順 + "=" + strTemp + strAtaiTemp
                                    End If

                                End If


                            Case True

                                Dim dr_T042 As H2Classes.Model.DataSet_Sekkeisyo.T042Row = Nothing
                                If dmSekkeisyo.GetRow_T042_L000_L001_L002_I000_A001(_dsSekkeisyo, dr_T042, intL000, intL001, intL002, 0, strVariableName) = True Then

                                    If strTemp.IndexOf("(") >= 0 And strTemp.IndexOf(")") >= 0 And strTemp.IndexOf("#") >= 0 Then
                                        Dim strSuchiInput As String = 項目計算_数値入力(strTemp)
                                        Dim strSuchiInputTop As String = ""
                                        Dim strSuchiInputAtai As String = ""
                                        Dim strSuchiInputBottom As String = ""
                                        Call 項目計算_数値入力フォーマット(strTemp, strSuchiInput, strSuchiInputTop, strSuchiInputAtai, strSuchiInputBottom)
                                        strTemp = strSuchiInputTop & dr_T042.A010_データ_変数値_ID_規格値_選択順 & strSuchiInputBottom

                                        strAtaiCode += "|" + dr_T042.A001_Key_変数名_一覧名_規格順序_選択順 + "=" + strTemp + strAtaiTemp
                                    End If

                                End If
                        End Select

                    End If
                    intRow = -1
                    intVariableNumber1 += 1
                    For Each item In dicT253
                        If item.Key.IndexOf(intCol.ToString + vbCr + intL003.ToString + vbCr + intVariableNumber1.ToString + vbCr) = 0 Then
                            intRow = item.Value
                            Exit For
                        End If
                    Next
                End While

                ' Indentation and width options behave as in the standard builder, with widths
                ' measured in Shift_JIS bytes.
                If Linq.Enumerable.Contains(arrParam, "先頭がＪでない場合スペース") = True Then
                    If strAtaiCode.StartsWith("J") = False Then
                        strAtaiCode = Space(4) + strAtaiCode
                    End If
                End If

                ' In measuring mode intByteCount only rises, so it can carry the widest width
                ' across several calls.
                If Linq.Enumerable.Contains(arrParam, "間隔取得") Then
                    If intByteCount < System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(strAtaiCode) Then
                        intByteCount = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(strAtaiCode)
                    End If
                Else
                    If Linq.Enumerable.Contains(arrParam, "指定間隔") = True Then
                        Do While System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(strAtaiCode) > intByteCount
                            strAtaiCode = strAtaiCode.Substring(0, strAtaiCode.Length - 1)
                        Loop
                        Do While System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(strAtaiCode) < intByteCount
                            strAtaiCode += Space(1)
                        Loop
                    ElseIf Linq.Enumerable.Contains(arrParam, "等間隔") = True Then
                        Do While System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(strAtaiCode) < intByteCount
                            strAtaiCode += Space(1)
                        Loop
                    End If
                End If

                ' strAtai is overwritten with the finished title.
                strAtai = strAtaiCode

            End If

            Return True
        Catch ex As Exception
            '失敗したとき
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

#End Region

#Region "条件一覧 選択項目_すべて_標準"
    ''' <summary>
    ''' Lists every child of condition intJ010 (link column 0) and appends the list to strAtai,
    ''' marking the child whose ID equals intL010 as the chosen one. Each child shows its M011 or
    ''' M010 text, prefixed with "* " unless its A015 text starts with "0". The chosen child is
    ''' wrapped in 【 】 and followed by its own "|key=value" segments, read through column-2 links. A
    ''' new list is joined to earlier text with "/", and nothing is appended when there is no entry
    ''' for the first child.
    ''' </summary>
    Private Function 項目計算_条件一覧_選択項目_すべて_標準(ByRef strAtai As String _
                                           , ByVal strParam As String _
                                           , ByVal strDelimiter As String _
                                           , ByVal dmSagyo As H2Classes.Model.DataManager_Sagyo _
                                           , ByVal dmSekkeisyo As H2Classes.Model.DataManager_Sekkeisyo _
                                           , ByVal dsHyoujyun As H2Classes.Model.DataSet_Hyoujyun _
                                           , ByVal dicT151 As Dictionary(Of String, Object) _
                                           , ByVal dicT152 As Dictionary(Of String, Object) _
                                           , ByVal dicT153 As Dictionary(Of String, Object) _
                                           , ByVal intL000 As Integer _
                                           , ByVal intL001 As Integer _
                                           , ByVal intL002 As Integer _
                                           , ByVal intJ010 As Integer _
                                           , ByVal intL010 As Integer _
                                           ) As Boolean

        Try

            ' strBefore holds the separator for the next child: "  " after an ordinary child, and
            ' "】 " after the chosen one, which closes its bracket.
            Dim arrParam() As String = strParam.Split(vbCrLf)
            Dim strAtaiTemp As String = ""
            Dim strBefore As String = ""
            Dim strAtaiTemp_sub As String

            Dim intL011 As Integer, strVariableName As String
            Dim intCol As Short
            Dim intRow As Integer
            Dim intVariableNumber1 As Integer

            intRow = -1
            intVariableNumber1 = 1
            ' Column 0 lists the children of intJ010. Column 2 is used only while the chosen
            ' child's variables are read, and intCol is set back to 0 before each next lookup.
            intCol = 0

            For Each item In dicT153
                If item.Key.IndexOf(intCol.ToString + vbCr + intJ010.ToString + vbCr + intVariableNumber1.ToString + vbCr) = 0 Then
                    intRow = item.Value
                    Exit For
                End If
            Next
            ' When there is no entry for running number 1, strAtai is left untouched and the
            ' function returns True.
            If intRow <> -1 Then
                While intRow <> -1

                    intL011 = dsHyoujyun.T153(intRow).L011_子ID
                    If dicT152.ContainsKey(intL011.ToString) = True Then
                        Dim strAtaiCode As String = ""
                        If dsHyoujyun.T152(dicT152(intL011.ToString)).IsM011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7Null = False Then
                            strAtaiCode = dsHyoujyun.T152(dicT152(intL011.ToString)).M011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7
                        End If
                        If strAtaiCode.Length = 0 Then
                            strAtaiCode = dsHyoujyun.T152(dicT152(intL011.ToString)).M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置
                        End If

                        ' The prefix stays "* " when A015 is null.
                        Dim strHead As String = "* "
                        If (dsHyoujyun.T152(dicT152(intL011.ToString)).IsA015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_ColorNull = False) Then
                            ' Appending "0" before taking the first character keeps Substring
                            ' valid on an empty A015, which also drops the prefix. For example,
                            ' A015 "0..." or "" gives no prefix, while "1..." keeps "* ".
                            If (dsHyoujyun.T152(dicT152(intL011.ToString)).A015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_Color + "0").Substring(0, 1) = "0" Then
                                strHead = ""
                            End If
                        End If

                        ' Only the child whose ID equals intL010 is bracketed and expanded with
                        ' its variable values.
                        If intL010 = intL011 Then
                            If strAtaiTemp.Length = 0 Then
                                strAtaiTemp = "【" + strHead + strAtaiCode
                            Else
                                ' The opening bracket is added without strBefore, so after an
                                ' ordinary child "* A" the text reads "* A【* B".
                                strAtaiTemp += "【" + strHead + strAtaiCode
                            End If

                            ' Set so that the next child, or the end of the list, closes the
                            ' bracket.
                            strBefore = "】 "

                            Dim intRow_sub As Integer
                            Dim intVariableNumber1_sub As Integer

                            intRow_sub = -1
                            intVariableNumber1_sub = 1
                            strAtaiTemp_sub = ""
                            ' The chosen child's variables are read through column-2 links under
                            ' intL010, with running numbers starting again at 1. intL011 and
                            ' strAtaiCode are reused inside this loop.
                            intCol = 2

                            For Each item_sub In dicT153
                                If item_sub.Key.IndexOf(intCol.ToString + vbCr + intL010.ToString + vbCr + intVariableNumber1_sub.ToString + vbCr) = 0 Then
                                    intRow_sub = item_sub.Value
                                    Exit For
                                End If
                            Next
                            If intRow_sub <> -1 Then
                                While intRow_sub <> -1
                                    intL011 = dsHyoujyun.T153(intRow_sub).L011_子ID
                                    If dicT152.ContainsKey(intL011.ToString) = True Then
                                        strAtaiCode = dsHyoujyun.T152(dicT152(intL011.ToString)).M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置
                                        Dim strAtaiTemp_item As String = ""
                                        strVariableName = dsHyoujyun.T152(dicT152(intL011.ToString)).A014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_Type
                                        If dicT151.ContainsKey(strVariableName) = True Then
                                            strAtaiTemp_item = dsHyoujyun.T151(dicT151(strVariableName)).M010_データ4
                                        End If
                                        If strAtaiTemp_item.Length > 0 Then
                                            strAtaiTemp_item = "「" + strAtaiTemp_item + "」"
                                        End If

                                        Select Case Global_Variable.Sekkeisyo_Data
                                            Case False

                                                Dim dr_A042 As H2Classes.Model.DataSet_Sagyo.U042Row = Nothing
                                                If dmSagyo.GetRow_U042_L000_L001_L002_I000_A001(_dsSagyo, dr_A042, intL000, intL001, intL002, 0, strVariableName) = True Then

                                                    ' As in the title builders, only variable text
                                                    ' holding "(", ")" and "#" yields a segment, built
                                                    ' from the stored value A010 and the row's A001 key.
                                                    If strAtaiCode.IndexOf("(") >= 0 And strAtaiCode.IndexOf(")") >= 0 And strAtaiCode.IndexOf("#") >= 0 Then
                                                        Dim strSuchiInput As String = 項目計算_数値入力(strAtaiCode)
                                                        Dim strSuchiInputTop As String = ""
                                                        Dim strSuchiInputAtai As String = ""
                                                        Dim strSuchiInputBottom As String = ""
                                                        Call 項目計算_数値入力フォーマット(strAtaiCode, strSuchiInput, strSuchiInputTop, strSuchiInputAtai, strSuchiInputBottom)
                                                        strAtaiCode = strSuchiInputTop & dr_A042.A010_データ_変数値_ID_規格値_選択順 & strSuchiInputBottom

                                                        ' Segments collect in strAtaiTemp_sub and are added
                                                        ' right after the chosen child's text.
                                                        strAtaiTemp_sub += "|" + dr_A042.A001_Key_変数名_一覧名_規格順序_選択順 + "=" + strAtaiCode + strAtaiTemp_item
                                                    End If

                                                End If


                                            Case True

                                                Dim dr_T042 As H2Classes.Model.DataSet_Sekkeisyo.T042Row = Nothing
                                                If dmSekkeisyo.GetRow_T042_L000_L001_L002_I000_A001(_dsSekkeisyo, dr_T042, intL000, intL001, intL002, 0, strVariableName) = True Then

                                                    If strAtaiCode.IndexOf("(") >= 0 And strAtaiCode.IndexOf(")") >= 0 And strAtaiCode.IndexOf("#") >= 0 Then
                                                        Dim strSuchiInput As String = 項目計算_数値入力(strAtaiCode)
                                                        Dim strSuchiInputTop As String = ""
                                                        Dim strSuchiInputAtai As String = ""
                                                        Dim strSuchiInputBottom As String = ""
                                                        Call 項目計算_数値入力フォーマット(strAtaiCode, strSuchiInput, strSuchiInputTop, strSuchiInputAtai, strSuchiInputBottom)
                                                        strAtaiCode = strSuchiInputTop & dr_T042.A010_データ_変数値_ID_規格値_選択順 & strSuchiInputBottom

                                                        strAtaiTemp_sub += "|" + dr_T042.A001_Key_変数名_一覧名_規格順序_選択順 + "=" + strAtaiCode + strAtaiTemp_item
                                                    End If

                                                End If
                                        End Select

                                    End If

                                    intRow_sub = -1
                                    intVariableNumber1_sub += 1
                                    For Each item_sub In dicT153
                                        If item_sub.Key.IndexOf(intCol.ToString + vbCr + intL010.ToString + vbCr + intVariableNumber1_sub.ToString + vbCr) = 0 Then
                                            intRow_sub = item_sub.Value
                                            Exit For
                                        End If
                                    Next
                                End While
                            End If

                        Else

                            ' The first ordinary child gets no separator; later ones get
                            ' strBefore, which is "】 " right after the chosen child.
                            If strAtaiTemp.Length = 0 Then
                                strAtaiTemp = strHead + strAtaiCode
                            Else
                                strAtaiTemp += strBefore + strHead + strAtaiCode
                            End If
                            ' Clearing strAtaiTemp_sub stops the chosen child's segments from
                            ' being added again after an ordinary child.
                            strBefore = "  "
                            strAtaiTemp_sub = ""

                        End If

                        ' With children A, B (chosen, with one variable segment) and C, the text
                        ' grows from "* A" to "* A【* B|key=..." and then to "* A【* B|key=...】 *
                        ' C".
                        strAtaiTemp += strAtaiTemp_sub

                    End If

                    intRow = -1
                    ' intCol goes back to 0 because the chosen child's inner loop set it to 2.
                    intCol = 0
                    intVariableNumber1 += 1
                    For Each item In dicT153
                        If item.Key.IndexOf(intCol.ToString + vbCr + intJ010.ToString + vbCr + intVariableNumber1.ToString + vbCr) = 0 Then
                            intRow = item.Value
                            Exit For
                        End If
                    Next
                End While

                ' Closes the bracket when the chosen child was the last one listed, since no later
                ' child added "】 ".
                If strBefore = "】 " Then
                    strAtaiTemp += strBefore
                End If

                ' The list is appended to whatever strAtai already holds, with "/" in between when
                ' strAtai is not empty.
                If strAtai.Length = 0 Then
                    strAtai += strAtaiTemp
                Else
                    strAtai += "/" + strAtaiTemp
                End If

            End If

            ' Also reached when no list was built; only an exception returns False.
            Return True

        Catch ex As Exception
            '失敗したとき
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function
#End Region

End Class
