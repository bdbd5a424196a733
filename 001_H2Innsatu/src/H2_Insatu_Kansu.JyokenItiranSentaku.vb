' Builds the printed text of a condition list for one selection and appends it to the caller's
' strAtai, joining it with "/" when strAtai already holds text. Each function finds child items by
' scanning a T153 or T253 index dictionary for keys that start with a type, a parent ID and a
' 1-based sequence number, separated by vbCr, and then reads each child's row from T152 or T252.
' For the selected item, its type-2 children add "|name=value" parts. Those values come from the
' T042 row when Global_Variable.Sekkeisyo_Data is True and from the U042 row otherwise. Errors are
' logged and reported as False.
Option Strict Off
Option Explicit On

Imports H2Classes.Model
Imports SkClasses.Common
Imports SkClasses.Common.SkLog

Partial Public Class H2_Insatu_Kansu
#Region " 定義 "
    'Windowsイベント

    'グロバール変数

    'データテーブル

#End Region

#Region "項目計算 条件一覧"

    '条件一覧 選択順・複数 選択
    ''' <summary>
    ''' 条件一覧_項目計算 条件一覧 選択順・複数 選択
    ''' </summary>
    ''' <param name="strAtai">規格値</param>
    ''' <param name="strParam">コマンドパラメータ</param>
    ''' <param name="strDelimiter">コマンドパラメータの区切り文字</param>
    ''' <param name="dsUser">画面テーブル</param>
    ''' <param name="dicT251">画面テーブルインデックス</param>
    ''' <param name="dicT252">画面テーブルインデックス</param>
    ''' <param name="dicT253">画面テーブルインデックス</param>
    ''' <param name="intL000">L000</param>
    ''' <param name="intL001">L001</param>
    ''' <param name="intL002">L002</param>
    ''' <param name="intL010">L010</param>
    ''' <param name="intJ010">仮規格ID</param>
    ''' <returns>True=正常 False=エラー</returns>
    ''' <remarks></remarks>
    Private Function 項目計算_条件一覧_選択項目_すべて_ユーザー( _
        ByRef strAtai As String, ByVal strParam As String, ByVal strDelimiter As String, _
        ByVal dmSagyo As DataManager_Sagyo, ByVal dmSekkeisyo As DataManager_Sekkeisyo, _
        ByVal dsUser As DataSet_User, ByVal dicT251 As Dictionary(Of String, Object), ByVal dicT252 As Dictionary(Of String, Object), ByVal dicT253 As Dictionary(Of String, Object), _
        ByVal intL000 As Integer, ByVal intL001 As Integer, ByVal intL002 As Integer, ByVal intJ010 As Integer, ByVal intL010 As Integer) As Boolean

        ' Lists every type-0 child of intJ010 in sequence order, marking each one with "* " unless
        ' its A015 value starts with "0". The child whose ID equals intL010 is wrapped in 【 】 and
        ' followed by the values of its own type-2 children. Example: children A, B (selected, no
        ' detail row found) and C, all marked, give "* A【* B】 * C". An exception leaves strAtai
        ' unchanged, because strAtai is only written in the final step.
        Try
            Dim strParams() As String = strParam.Split(vbCr)
            Dim strType As Short

            Dim strAtai_Sentaku As String = ""
            Dim strDelimiter2 As String = ""
            Dim strAtai_Sentaku2 As String
            Dim strKey As String

            ' Holds the T253 row index of the current child; -1 means no key matched, which ends
            ' the walk.
            Dim intIndex As Integer = -1        'T253のIndex
            Dim intL011 As Integer

            '仮規格（子）の検索
            Dim intJ011 As Integer = 1
            strType = 0
            intIndex = -1
            ' Keys are matched by prefix. The vbCr after the sequence number keeps number 1 from
            ' matching a key whose number is 10 or 11. The scan stops at the first hit, so if
            ' several keys share the prefix, the first one the enumeration returns is used.
            For Each _kvp As KeyValuePair(Of String, Object) In dicT253
                If _kvp.Key.IndexOf(strType & vbCr & intJ010.ToString & vbCr & intJ011.ToString & vbCr) = 0 Then
                    intIndex = CInt(_kvp.Value)
                    Exit For
                End If
            Next
            ' With no first child, nothing is appended and the function still returns True.
            If intIndex <> -1 Then
                ' Children are walked by consecutive sequence numbers, so a gap ends the walk: if
                ' number 3 has no key, numbers 4 and up are never read.
                While intIndex <> -1
                    '仮規格（子）取得
                    intL011 = dsUser.T253(intIndex).L011_子ID

                    ' A child ID with no T252 index entry is skipped without output, but the
                    ' sequence number still advances past it.
                    If dicT252.ContainsKey(intL011.ToString) Then
                        Dim strTitle As String = ""
                        ' The title prefers M011 when it is non-null and non-empty, and otherwise
                        ' falls back to M010.
                        If dsUser.T252(CInt(dicT252(intL011.ToString))).IsM011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7Null = False Then
                            strTitle = dsUser.T252(CInt(dicT252(intL011.ToString))).M011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7
                        End If
                        If strTitle.Length = 0 Then
                            strTitle = dsUser.T252(CInt(dicT252(intL011.ToString))).M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置
                        End If
                        Dim strSentaku As String = "* "
                        If dsUser.T252(CInt(dicT252(intL011.ToString))).IsA015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_ColorNull = False Then
                            ' Appending "0" before taking the first character makes an empty A015
                            ' read as "0". So an empty A015 or one starting with "0" drops the "*
                            ' " marker, while a null A015 keeps it.
                            If (dsUser.T252(CInt(dicT252(intL011.ToString))).A015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_Color + "0").Substring(0, 1) = "0" Then
                                strSentaku = ""
                            End If
                        End If
                        ' For the selected child, 【 is appended directly, with no separator, even
                        ' when earlier children are already in the text.
                        If intL010 = intL011 Then
                            If strAtai_Sentaku.Length = 0 Then
                                strAtai_Sentaku = "【" & strSentaku & strTitle
                            Else
                                strAtai_Sentaku = strAtai_Sentaku & "【" & strSentaku & strTitle
                            End If
                            ' "】 " also serves as the closing bracket. The next non-selected child
                            ' prefixes it, or the check after the outer loop appends it when the
                            ' selected child is last.
                            strDelimiter2 = "】 "

                            Dim intIndex2 As Integer = -1        'T253のIndex
                            Dim intJ011_2 As Integer = 1
                            strAtai_Sentaku2 = ""
                            ' Switches the search to type-2 keys under intL010, numbered again
                            ' from 1. This changes the variable the outer search shares, so it
                            ' must be reset before the next outer lookup.
                            strType = 2
                            intIndex2 = -1
                            For Each _kvp As KeyValuePair(Of String, Object) In dicT253
                                If _kvp.Key.IndexOf(strType & vbCr & intL010.ToString & vbCr & intJ011_2.ToString & vbCr) = 0 Then
                                    intIndex2 = CInt(_kvp.Value)
                                    Exit For
                                End If
                            Next
                            ' Same walk rule as the outer loop: consecutive numbers from 1,
                            ' stopping at the first missing one.
                            While intIndex2 <> -1
                                '仮規格（子）取得
                                intL011 = dsUser.T253(intIndex2).L011_子ID

                                If dicT252.ContainsKey(intL011.ToString) Then
                                    ' Detail titles always come from M010; the M011 fallback
                                    ' applies only to list entries.
                                    strTitle = dsUser.T252(CInt(dicT252(intL011.ToString))).M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置

                                    Dim strAtai_Kijyun As String = ""
                                    ' strSentaku is reused here for the A014 value. It serves as
                                    ' the key into dicT251 and as the name passed to the T042/U042
                                    ' row lookup.
                                    strSentaku = dsUser.T252(CInt(dicT252(intL011.ToString))).A014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_Type
                                    If dicT251.ContainsKey(strSentaku) Then
                                        strAtai_Kijyun = dsUser.T251(CInt(dicT251(strSentaku))).M010_データ4
                                    End If
                                    ' The T251 M010_データ4 text is wrapped in 「」 only when it is
                                    ' non-empty, so a missing or empty base adds nothing after the
                                    ' value.
                                    If strAtai_Kijyun.Length > 0 Then
                                        strAtai_Kijyun = "「" & strAtai_Kijyun & "」"
                                    End If

                                    ' True reads values from the Sekkeisyo data manager's T042
                                    ' table; any other value reads them from the Sagyo data
                                    ' manager's U042 table.
                                    Select Case Global_Variable.Sekkeisyo_Data
                                        Case True    '施工計画

                                            Dim intMax_T042 As Integer = 0
                                            Dim T042Row As DataSet_Sekkeisyo.T042Row = Nothing
                                            ' Looks up the row for intL000, intL001, intL002, 0
                                            ' and the A014 name in the class's _dsSekkeisyo set.
                                            ' When no row is returned, this child adds nothing.
                                            If dmSekkeisyo.GetRow_T042_L000_L001_L002_I000_A001(_dsSekkeisyo, T042Row, intL000, intL001, intL002, 0, strSentaku) = True Then
                                                ' Only titles containing "(", ")" and "#" produce
                                                ' output; other titles add nothing, even when a row
                                                ' exists.
                                                If strTitle.IndexOf("(") >= 0 And strTitle.IndexOf(")") >= 0 And strTitle.IndexOf("#") >= 0 Then
                                                    '数値計算
                                                    Dim strInput As String = 項目計算_数値入力(strTitle)
                                                    Dim strMoji1 As String = ""
                                                    Dim strMoji2 As String = ""
                                                    Dim strMoji3 As String = ""
                                                    項目計算_数値入力フォーマット(strTitle, strInput, strMoji1, strMoji2, strMoji3)
                                                    ' The title is rebuilt from strMoji1, the row's A010
                                                    ' value and strMoji3, as split by 項目計算_数値入力フォーマット
                                                    ' from the title and the result of 項目計算_数値入力. The
                                                    ' row's value takes the place of strMoji2.
                                                    strTitle = strMoji1 & T042Row.A010_データ_変数値_ID_規格値_選択順 & strMoji3
                                                    ' Example: an A001 of "W", a rebuilt title "T" and a
                                                    ' base "「K」" append "|W=T「K」".
                                                    strAtai_Sentaku2 = strAtai_Sentaku2 & "|" & T042Row.A001_Key_変数名_一覧名_規格順序_選択順 & "=" & strTitle & strAtai_Kijyun
                                                End If
                                            End If

                                        Case Else    '作業画面
                                            Dim intMax_U042 As Integer = 0
                                            Dim U042Row As DataSet_Sagyo.U042Row = Nothing
                                            ' Same lookup against U042 in the class's _dsSagyo
                                            ' set, using the same keys and name.
                                            If dmSagyo.GetRow_U042_L000_L001_L002_I000_A001(_dsSagyo, U042Row, intL000, intL001, intL002, 0, strSentaku) = True Then
                                                If strTitle.IndexOf("(") >= 0 And strTitle.IndexOf(")") >= 0 And strTitle.IndexOf("#") >= 0 Then
                                                    '数値計算
                                                    Dim strInput As String = 項目計算_数値入力(strTitle)
                                                    Dim strMoji1 As String = ""
                                                    Dim strMoji2 As String = ""
                                                    Dim strMoji3 As String = ""
                                                    項目計算_数値入力フォーマット(strTitle, strInput, strMoji1, strMoji2, strMoji3)
                                                    ' Same rebuild as the T042 branch, but with the U042
                                                    ' row's A010 and A001 values.
                                                    strTitle = strMoji1 & U042Row.A010_データ_変数値_ID_規格値_選択順 & strMoji3
                                                    strAtai_Sentaku2 = strAtai_Sentaku2 & "|" & U042Row.A001_Key_変数名_一覧名_規格順序_選択順 & "=" & strTitle & strAtai_Kijyun
                                                End If
                                            End If
                                    End Select

                                End If

                                '次の条件項目（子）へ
                                intIndex2 = -1
                                ' Moves on to the next type-2 sequence number; strType still holds
                                ' 2 here.
                                intJ011_2 = intJ011_2 + 1
                                For Each _kvp As KeyValuePair(Of String, Object) In dicT253
                                    If _kvp.Key.IndexOf(strType & vbCr & intL010.ToString & vbCr & intJ011_2.ToString & vbCr) = 0 Then
                                        intIndex2 = CInt(_kvp.Value)
                                        Exit For
                                    End If
                                Next
                            End While
                        Else
                            ' A non-selected child: the first text in the list gets no separator.
                            ' Later text is preceded by strDelimiter2, which is two spaces after a
                            ' non-selected child and "】 " right after the selected one.
                            If strAtai_Sentaku.Length = 0 Then
                                strAtai_Sentaku = strSentaku & strTitle
                            Else
                                strAtai_Sentaku = strAtai_Sentaku & strDelimiter2 & strSentaku & strTitle
                            End If
                            strDelimiter2 = "  "
                            ' Cleared so that the selected child's detail parts are not appended
                            ' again after a later child.
                            strAtai_Sentaku2 = ""
                        End If
                        ' For the selected child this adds its "|name=value" parts inside the
                        ' bracket; for other children it adds an empty string.
                        strAtai_Sentaku = strAtai_Sentaku & strAtai_Sentaku2
                    End If

                    '次の条件項目（子）へ
                    intIndex = -1
                    intJ011 = intJ011 + 1
                    ' Needed because the inner search left strType at 2. Without this reset, the
                    ' next lookup would look for type-2 keys of intJ010 and could end or misdirect
                    ' the outer walk.
                    strType = 0
                    For Each _kvp As KeyValuePair(Of String, Object) In dicT253
                        If _kvp.Key.IndexOf(strType & vbCr & intJ010.ToString & vbCr & intJ011.ToString & vbCr) = 0 Then
                            intIndex = CInt(_kvp.Value)
                            Exit For
                        End If
                    Next
                End While
                ' The delimiter is still "】 " only when the selected child was the last one
                ' listed, so the bracket is closed here.
                If strDelimiter2 = "】 " Then
                    strAtai_Sentaku = strAtai_Sentaku & strDelimiter2
                End If

                ' Entries from successive calls are joined with "/", for example "X" then "Y"
                ' gives "X/Y".
                If strAtai.Length = 0 Then
                    strAtai = strAtai & strAtai_Sentaku
                Else
                    strAtai = strAtai & "/" & strAtai_Sentaku
                End If
            End If
            Return True

        Catch ex As Exception
            ' The message goes to both the event log and the file log as a warning, and the caller
            ' gets False with strAtai unchanged.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    '条件一覧 標準・選択のみ
    ''' <summary>
    ''' 条件一覧_項目計算 条件一覧 標準・選択のみ
    ''' </summary>
    ''' <param name="strAtai">規格値</param>
    ''' <param name="strParam">コマンドパラメータ</param>
    ''' <param name="strDelimiter">コマンドパラメータの区切り文字</param>
    ''' <param name="dsHyoujyun">画面テーブル</param>
    ''' <param name="dicT151">画面テーブルインデックス</param>
    ''' <param name="dicT152">画面テーブルインデックス</param>
    ''' <param name="dicT153">画面テーブルインデックス</param>
    ''' <param name="intL000">L000</param>
    ''' <param name="intL001">L001</param>
    ''' <param name="intL002">L002</param>
    ''' <returns>True=正常 False=エラー</returns>
    ''' <remarks></remarks>
    Private Function 項目計算_条件一覧_選択項目_選択のみ_標準( _
        ByRef strAtai As String, ByVal strParam As String, ByVal strDelimiter As String, _
        ByVal dmSagyo As DataManager_Sagyo, ByVal dmSekkeisyo As DataManager_Sekkeisyo, _
        ByVal dsHyoujyun As DataSet_Hyoujyun, ByVal dicT151 As Dictionary(Of String, Object), ByVal dicT152 As Dictionary(Of String, Object), ByVal dicT153 As Dictionary(Of String, Object), _
        ByVal intL000 As Integer, ByVal intL001 As Integer, ByVal intL002 As Integer, ByVal intL010 As Integer) As Boolean

        ' Writes only the item intL010 from the standard tables T151–T153 of dsHyoujyun: its
        ' marker and title, then the "|name=value" parts of its type-2 children, with no brackets.
        ' Example: a marked title "A" with one child giving "|W=T" produces "* A|W=T". If intL010
        ' has no T152 index entry, strAtai is left as is and True is returned.
        Try

            Dim strParams() As String = strParam.Split(vbCr)
            Dim strType As Short

            Dim strAtai_Sentaku As String

            ' Everything depends on intL010 being in the T152 index; otherwise the function only
            ' returns True.
            If dicT152.ContainsKey(intL010.ToString) Then
                Dim strTitle As String = ""
                ' Same title rule as the list entries: M011 when it is non-null and non-empty,
                ' else M010.
                If dsHyoujyun.T152(CInt(dicT152(intL010.ToString))).IsM011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7Null = False Then
                    strTitle = dsHyoujyun.T152(CInt(dicT152(intL010.ToString))).M011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7
                End If
                If strTitle.Length = 0 Then
                    strTitle = dsHyoujyun.T152(CInt(dicT152(intL010.ToString))).M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置
                End If
                Dim strSentaku As String = "* "
                If dsHyoujyun.T152(CInt(dicT152(intL010.ToString))).IsA015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_ColorNull = False Then
                    ' An empty A015 reads as "0" after the appended "0" and drops the marker; a
                    ' null A015 keeps "* ".
                    If (dsHyoujyun.T152(CInt(dicT152(intL010.ToString))).A015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_Color + "0").Substring(0, 1) = "0" Then
                        strSentaku = ""
                    End If
                End If


                Dim intIndex As Integer = -1        'T153のIndex
                Dim intJ011 As Integer = 1
                strType = 2
                ' The item's own text starts the result, so detail parts follow it with no
                ' separator other than "|".
                strAtai_Sentaku = strSentaku & strTitle
                intIndex = -1
                For Each _kvp As KeyValuePair(Of String, Object) In dicT153
                    ' The prefix match with a trailing vbCr keeps number 1 from matching numbers
                    ' 10 or 11.
                    If _kvp.Key.IndexOf(strType & vbCr & intL010.ToString & vbCr & intJ011.ToString & vbCr) = 0 Then
                        intIndex = CInt(_kvp.Value)
                        Exit For
                    End If
                Next
                ' Stops at the first missing sequence number, so children after a gap are never
                ' read.
                While intIndex <> -1
                    '仮規格（子）取得
                    Dim intL011 As Integer = dsHyoujyun.T153(intIndex).L011_子ID

                    If dicT152.ContainsKey(intL011.ToString) Then
                        ' Child titles use M010 only.
                        strTitle = dsHyoujyun.T152(CInt(dicT152(intL011.ToString))).M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置

                        Dim strAtai_Kijyun As String = ""
                        ' The A014 value is both the dicT151 key for the 「」 base text and the name
                        ' used for the row lookup.
                        strSentaku = dsHyoujyun.T152(CInt(dicT152(intL011.ToString))).A014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_Type
                        If dicT151.ContainsKey(strSentaku) Then
                            strAtai_Kijyun = dsHyoujyun.T151(CInt(dicT151(strSentaku))).M010_データ4
                        End If
                        If strAtai_Kijyun.Length > 0 Then
                            strAtai_Kijyun = "「" & strAtai_Kijyun & "」"
                        End If

                        ' Same source choice as the user-table version: T042 when the flag is
                        ' True, U042 otherwise.
                        Select Case Global_Variable.Sekkeisyo_Data
                            Case True    '施工計画

                                Dim intMax_T042 As Integer = 0
                                Dim T042Row As DataSet_Sekkeisyo.T042Row = Nothing
                                ' No matching T042 row means this child adds nothing.
                                If dmSekkeisyo.GetRow_T042_L000_L001_L002_I000_A001(_dsSekkeisyo, T042Row, intL000, intL001, intL002, 0, strSentaku) = True Then
                                    If strTitle.IndexOf("(") >= 0 And strTitle.IndexOf(")") >= 0 And strTitle.IndexOf("#") >= 0 Then
                                        '数値計算
                                        Dim strInput As String = 項目計算_数値入力(strTitle)
                                        Dim strMoji1 As String = ""
                                        Dim strMoji2 As String = ""
                                        Dim strMoji3 As String = ""
                                        項目計算_数値入力フォーマット(strTitle, strInput, strMoji1, strMoji2, strMoji3)
                                        ' The row's A010 value replaces the middle part of the
                                        ' title split by 項目計算_数値入力フォーマット.
                                        strTitle = strMoji1 & T042Row.A010_データ_変数値_ID_規格値_選択順 & strMoji3
                                        strAtai_Sentaku = strAtai_Sentaku & "|" & T042Row.A001_Key_変数名_一覧名_規格順序_選択順 & "=" & strTitle & strAtai_Kijyun
                                    End If
                                End If

                            Case Else    '作業画面

                                Dim intMax_U042 As Integer = 0
                                Dim U042Row As DataSet_Sagyo.U042Row = Nothing
                                ' No matching U042 row means this child adds nothing.
                                If dmSagyo.GetRow_U042_L000_L001_L002_I000_A001(_dsSagyo, U042Row, intL000, intL001, intL002, 0, strSentaku) = True Then
                                    If strTitle.IndexOf("(") >= 0 And strTitle.IndexOf(")") >= 0 And strTitle.IndexOf("#") >= 0 Then
                                        '数値計算
                                        Dim strInput As String = 項目計算_数値入力(strTitle)
                                        Dim strMoji1 As String = ""
                                        Dim strMoji2 As String = ""
                                        Dim strMoji3 As String = ""
                                        項目計算_数値入力フォーマット(strTitle, strInput, strMoji1, strMoji2, strMoji3)
                                        strTitle = strMoji1 & U042Row.A010_データ_変数値_ID_規格値_選択順 & strMoji3
                                        ' Adds "|" + the A001 name + "=" + rebuilt title +
                                        ' optional 「」 base, for example "|W=T「K」".
                                        strAtai_Sentaku = strAtai_Sentaku & "|" & U042Row.A001_Key_変数名_一覧名_規格順序_選択順 & "=" & strTitle & strAtai_Kijyun
                                    End If
                                End If
                        End Select
                    End If

                    '次の条件項目（子）へ
                    intIndex = -1
                    ' Next sequence number under intL010; strType stays 2 for the whole walk.
                    intJ011 = intJ011 + 1
                    For Each _kvp As KeyValuePair(Of String, Object) In dicT153
                        If _kvp.Key.IndexOf(strType & vbCr & intL010.ToString & vbCr & intJ011.ToString & vbCr) = 0 Then
                            intIndex = CInt(_kvp.Value)
                            Exit For
                        End If
                    Next
                End While

                ' strAtai is written only here, so a failure before this point leaves it
                ' unchanged.
                If strAtai.Length = 0 Then
                    strAtai = strAtai & strAtai_Sentaku
                Else
                    strAtai = strAtai & "/" & strAtai_Sentaku
                End If
            End If
            Return True

        Catch ex As Exception
            ' Logged as a warning to both logs, and False is returned.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    '条件一覧 選択のみ
    ''' <summary>
    ''' 条件一覧_項目計算 条件一覧 選択のみ
    ''' </summary>
    ''' <param name="strAtai">規格値</param>
    ''' <param name="strParam">コマンドパラメータ</param>
    ''' <param name="strDelimiter">コマンドパラメータの区切り文字</param>
    ''' <param name="dsUser">画面テーブル</param>
    ''' <param name="dicT251">画面テーブルインデックス</param>
    ''' <param name="dicT252">画面テーブルインデックス</param>
    ''' <param name="dicT253">画面テーブルインデックス</param>
    ''' <param name="intL000">L000</param>
    ''' <param name="intL001">L001</param>
    ''' <param name="intL002">L002</param>
    ''' <param name="intL010">L010</param>
    ''' <returns>True=正常 False=エラー</returns>
    ''' <remarks></remarks>
    Private Function 項目計算_条件一覧_選択項目_選択のみ_ユーザー( _
        ByRef strAtai As String, ByVal strParam As String, ByVal strDelimiter As String, _
        ByVal dmSagyo As DataManager_Sagyo, ByVal dmSekkeisyo As DataManager_Sekkeisyo, _
        ByVal dsUser As DataSet_User, ByVal dicT251 As Dictionary(Of String, Object), ByVal dicT252 As Dictionary(Of String, Object), ByVal dicT253 As Dictionary(Of String, Object), _
        ByVal intL000 As Integer, ByVal intL001 As Integer, ByVal intL002 As Integer, ByVal intL010 As Integer) As Boolean

        ' Same output as the standard-table version, but read from the user tables T251–T253 of
        ' dsUser. Only intL010's own title and its type-2 children's values are written, without
        ' brackets or other list entries. Example: a title "A" whose A015 starts with "0", with no
        ' detail rows, gives "A".
        Try

            Dim strParams() As String = strParam.Split(vbCr)
            Dim strType As Short

            Dim strAtai_Sentaku As String

            ' An intL010 missing from the T252 index appends nothing and still returns True.
            If dicT252.ContainsKey(intL010.ToString) Then
                Dim strTitle As String = ""
                If dsUser.T252(CInt(dicT252(intL010.ToString))).IsM011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7Null = False Then
                    strTitle = dsUser.T252(CInt(dicT252(intL010.ToString))).M011_0_1_2_選択表示_3_選択表示_4_初期値_5_置換ID_6_出力計算式_7
                End If
                If strTitle.Length = 0 Then
                    strTitle = dsUser.T252(CInt(dicT252(intL010.ToString))).M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置
                End If
                Dim strSentaku As String = "* "
                If dsUser.T252(CInt(dicT252(intL010.ToString))).IsA015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_ColorNull = False Then
                    ' A null A015 keeps "* "; an empty A015 or one starting with "0" removes it.
                    If (dsUser.T252(CInt(dicT252(intL010.ToString))).A015_0_1_2_3_標準Plus出現No_4_複数選択名_5_複数選択名_6_複数選択名_7_Minus1_Color_Minus3_Color + "0").Substring(0, 1) = "0" Then
                        strSentaku = ""
                    End If
                End If


                Dim intIndex As Integer = -1        'T253のIndex
                Dim intJ011 As Integer = 1
                strType = 2
                ' The item's marker and title come first; each detail part is appended after it.
                strAtai_Sentaku = strSentaku & strTitle
                intIndex = -1
                For Each _kvp As KeyValuePair(Of String, Object) In dicT253
                    ' Finds child 1 by key prefix; the vbCr after the number stops 1 from matching
                    ' 10 or 11.
                    If _kvp.Key.IndexOf(strType & vbCr & intL010.ToString & vbCr & intJ011.ToString & vbCr) = 0 Then
                        intIndex = CInt(_kvp.Value)
                        Exit For
                    End If
                Next
                ' Consecutive numbers only: the first missing one ends the walk.
                While intIndex <> -1
                    '仮規格（子）取得
                    Dim intL011 As Integer = dsUser.T253(intIndex).L011_子ID

                    If dicT252.ContainsKey(intL011.ToString) Then
                        strTitle = dsUser.T252(CInt(dicT252(intL011.ToString))).M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置

                        Dim strAtai_Kijyun As String = ""
                        ' strSentaku now holds the A014 name, used for dicT251 and for the row
                        ' lookup.
                        strSentaku = dsUser.T252(CInt(dicT252(intL011.ToString))).A014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_Type
                        If dicT251.ContainsKey(strSentaku) Then
                            strAtai_Kijyun = dsUser.T251(CInt(dicT251(strSentaku))).M010_データ4
                        End If
                        If strAtai_Kijyun.Length > 0 Then
                            strAtai_Kijyun = "「" & strAtai_Kijyun & "」"
                        End If

                        ' Picks T042 from _dsSekkeisyo when the flag is True, otherwise U042 from
                        ' _dsSagyo.
                        Select Case Global_Variable.Sekkeisyo_Data
                            Case True    '施工計画

                                Dim intMax_T042 As Integer = 0
                                Dim T042Row As DataSet_Sekkeisyo.T042Row = Nothing
                                If dmSekkeisyo.GetRow_T042_L000_L001_L002_I000_A001(_dsSekkeisyo, T042Row, intL000, intL001, intL002, 0, strSentaku) = True Then
                                    ' Titles without all of "(", ")" and "#" add no detail part.
                                    If strTitle.IndexOf("(") >= 0 And strTitle.IndexOf(")") >= 0 And strTitle.IndexOf("#") >= 0 Then
                                        '数値計算
                                        Dim strInput As String = 項目計算_数値入力(strTitle)
                                        Dim strMoji1 As String = ""
                                        Dim strMoji2 As String = ""
                                        Dim strMoji3 As String = ""
                                        項目計算_数値入力フォーマット(strTitle, strInput, strMoji1, strMoji2, strMoji3)
                                        ' strMoji1 and strMoji3 frame the row's A010 value.
                                        strTitle = strMoji1 & T042Row.A010_データ_変数値_ID_規格値_選択順 & strMoji3
                                        strAtai_Sentaku = strAtai_Sentaku & "|" & T042Row.A001_Key_変数名_一覧名_規格順序_選択順 & "=" & strTitle & strAtai_Kijyun
                                    End If
                                End If

                            Case Else    '作業画面

                                Dim intMax_U042 As Integer = 0
                                Dim U042Row As DataSet_Sagyo.U042Row = Nothing
                                If dmSagyo.GetRow_U042_L000_L001_L002_I000_A001(_dsSagyo, U042Row, intL000, intL001, intL002, 0, strSentaku) = True Then
                                    If strTitle.IndexOf("(") >= 0 And strTitle.IndexOf(")") >= 0 And strTitle.IndexOf("#") >= 0 Then
                                        '数値計算
                                        Dim strInput As String = 項目計算_数値入力(strTitle)
                                        Dim strMoji1 As String = ""
                                        Dim strMoji2 As String = ""
                                        Dim strMoji3 As String = ""
                                        項目計算_数値入力フォーマット(strTitle, strInput, strMoji1, strMoji2, strMoji3)
                                        strTitle = strMoji1 & U042Row.A010_データ_変数値_ID_規格値_選択順 & strMoji3
                                        ' Adds the U042 name and rebuilt title in the same
                                        ' "|name=value" form as the T042 branch.
                                        strAtai_Sentaku = strAtai_Sentaku & "|" & U042Row.A001_Key_変数名_一覧名_規格順序_選択順 & "=" & strTitle & strAtai_Kijyun
                                    End If
                                End If
                        End Select
                    End If

                    '次の条件項目（子）へ
                    intIndex = -1
                    ' Advances to the next child number under intL010.
                    intJ011 = intJ011 + 1
                    For Each _kvp As KeyValuePair(Of String, Object) In dicT253
                        If _kvp.Key.IndexOf(strType & vbCr & intL010.ToString & vbCr & intJ011.ToString & vbCr) = 0 Then
                            intIndex = CInt(_kvp.Value)
                            Exit For
                        End If
                    Next
                End While

                ' Joined to earlier text with "/" only when strAtai is non-empty.
                If strAtai.Length = 0 Then
                    strAtai = strAtai & strAtai_Sentaku
                Else
                    strAtai = strAtai & "/" & strAtai_Sentaku
                End If
            End If
            Return True

        Catch ex As Exception
            ' Logged as a warning to both logs, and False is returned.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

#End Region

End Class
