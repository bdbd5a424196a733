' Builds, for one detail record being printed, a delimited text of the variable entries stored for
' its design-document row. Entries are either raw condition ID and user 歩掛 pairs, or variable name
' and value entries formatted from standard or user definition tables. The public entry point
' reads detail rows from the design-document data set or the work data set, depending on
' Global_Variable.Sekkeisyo_Data, and fills shared lookup dictionaries in Innsatu_Global_Data when
' all of them are empty. Each entry goes to the standard or user helper, which finds its
' definition row through a dictionary mapping a key to a row index and appends to the same ByRef
' result string. Two private string helpers mask ｢...｣ spans and split a format template around
' its parentheses so a value can be placed inside them. Every method logs exceptions to the event
' log and the file log and does not rethrow them.
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports SkClasses
Imports H2Classes
Imports H2Classes.Model
Imports SkClasses.Common.SkLog

Imports System.Windows
Imports H2Classes.Win

Partial Public Class H2_Insatu_Kansu : Implements IDisposable

#Region "項目計算_変数一覧"
    '一覧 ①
    Public Function 項目計算_変数一覧(ByRef strAtai As String, strMode As String, strDelimiter As String, rec As Row_U000_U040, strValue As String _
                                      ) As Boolean

        ' The result is reset here and built up by appending, with strDelimiter placed before
        ' every entry except the first. The method returns True even when nothing was written. It
        ' returns False only after an exception, and in that case strAtai is replaced by strValue.
        Try
            strAtai = ""
            ' When the detail kind is 3, the method leaves at once with an empty result and
            ' returns True.
            If 印刷変数_明細種別() = 3 Then
                Exit Try
            End If

            Dim strA006_区分 As String = rec.U040_A006_区分
            ' Only 区分 "B" produces output; any other value ends with an empty result and True.
            Select Case strA006_区分
                Case "B"
                    ' Both data managers are created for every "B" record; below, m_sekkei is used
                    ' when Sekkeisyo_Data is True and m_agyo when it is False.
                    Dim m_agyo As New DataManager_Sagyo(Global_Variable.CS_Sagyo)
                    Dim m_sekkei As New DataManager_Sekkeisyo(Global_Variable.CS_Sekkeisyo)

                    Dim intL000_設計書No As Integer = rec.U000_L000_設計書No
                    Dim intL001_設計書階層積算No As Integer = rec.U000_L001_設計書階層積算No
                    Dim intL002_設計書階層カウントNo As Integer = rec.U000_L002_設計書階層カウントNo
                    Dim dtD005_対象年月日 As Date = rec.U040_D000_対象年月日
                    Dim strA001_明細ID As String = rec.U040_A001_明細ID
                    Dim strA007_標準ユーザー As String = rec.U040_A007_標準ユーザー

                    ' The detail table is filled only while it is empty, so rows loaded by an
                    ' earlier call stay in use for later calls.
                    Select Case Global_Variable.Sekkeisyo_Data
                        Case True
                            If _dsSekkeisyo.T042.Count = 0 Then
                                m_sekkei.T042_FillBy_L000(_dsSekkeisyo, intL000_設計書No)
                            End If
                        Case False
                            If _dsSagyo.U042.Count = 0 Then
                                If m_agyo.U042_FillBy_L000(_dsSagyo, intL000_設計書No) = True Then Exit Select
                            End If
                    End Select

                    ' The three H dictionaries are built only when all three are empty, and later
                    ' calls reuse them while they stay filled. Each maps a key to the row's
                    ' position in the matching _dsHyoujyun table, and later lookups index that
                    ' table with it. The same -1 and sort key are passed to every Fill.
                    If Innsatu_Global_Data._dicH151.Count = 0 And Innsatu_Global_Data._dicH152.Count = 0 And Innsatu_Global_Data._dicH153.Count = 0 Then
                        Dim strT154_ソート As String = "B0 " & New String("0"c, 20)      '20桁  Ａ－１ＣＤ（２０：ｿｰﾄ）
                        Dim m_hyo = New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)
                        m_hyo.T154_Fill_L000_A000(_dsHyoujyun, -1, strT154_ソート)
                        If m_hyo.T151_FillBy_L000_A000_L003_I000_I001(_dsHyoujyun, -1, strT154_ソート, 0, gcnT150_11_変数設定, gcnT150_0_標準) = True Then
                            Dim intCount As Integer = 0
                            For Each row In _dsHyoujyun.T151
                                ' Only the first row with a given A001_Key1 is kept. intCount
                                ' still advances for skipped duplicates, so each stored value
                                ' stays equal to the row's index in T151.
                                If Innsatu_Global_Data._dicH151.ContainsKey(row.A001_Key1) = False Then Innsatu_Global_Data._dicH151.Add(row.A001_Key1, intCount)
                                intCount += 1
                            Next
                        End If
                        If m_hyo.T152_Fill_L000_A000(_dsHyoujyun, -1, strT154_ソート) = True Then
                            Dim intCount As Integer = 0
                            For Each row In _dsHyoujyun.T152
                                ' Unlike T151, Add is used here without a key check. A repeated
                                ' L003 value therefore throws, and the whole call ends in the
                                ' catch block with strAtai set to strValue.
                                Innsatu_Global_Data._dicH152.Add(row.L003_条件表カウントID.ToString, intCount)
                                intCount += 1
                            Next
                        End If
                        If m_hyo.T153_Fill_L000_A000(_dsHyoujyun, -1, strT154_ソート) = True Then
                            Dim intCount As Integer = 0
                            For Each row In _dsHyoujyun.T153
                                ' The key joins four columns with carriage returns; for example,
                                ' I000 1, parent 5, row 2 and child 7 give "1", CR, "5", CR, "2",
                                ' CR, "7". The same repeated-key rule as for T152 applies.
                                Innsatu_Global_Data._dicH153.Add($"{row.I000_区分_0_次の条件_1_次の絞込_2_値の確定_3_値の絞込_4_説明範囲_5_再選択_6_計算式順位_20_29_ユーザー歩掛り_50_一覧複数_51_一覧階層_52_一覧範囲_53_一覧単位}{vbCr}{row.L010_親ID}{vbCr}{row.L003_行}{vbCr}{row.L011_子ID}", intCount)
                                intCount += 1
                            Next
                        End If
                    End If

                    ' Get_Tankahyou must succeed for the given 標準ユーザー, 明細ID and date. Otherwise no
                    ' entries are built, and the method still returns True with an empty result.
                    If Get_Tankahyou(strA007_標準ユーザー, strA001_明細ID, dtD005_対象年月日) = True Then
                        ' For 明細ID starting with "B3", each row contributes its raw condition ID
                        ' and user 歩掛 as "ID=歩掛". The other branch resolves the condition ID
                        ' against definition tables instead. Both branches read the rows of this
                        ' design-document level through the GetList call, with the L010 count
                        ' passed as 0.
                        If strA001_明細ID.StartsWith("B3") Then  'B3（計算項目）
                            Select Case Global_Variable.Sekkeisyo_Data
                                Case False : Dim list_Sagyo As New List(Of DataSet_Sagyo.U042Row)
                                    Dim intL010_BCnt As Int16 = 0
                                    If m_agyo.GetList_U042_L000_L001_L002_I000_ORDERBY_A001(_dsSagyo, list_Sagyo, intL000_設計書No, intL001_設計書階層積算No, intL002_設計書階層カウントNo, intL010_BCnt) = True Then
                                        For Each row In list_Sagyo
                                            '変数項目の編集
                                            Dim strCdKeyID As String = row.A011_データ_条件ID
                                            ' A null 歩掛 is treated as empty so the concatenation
                                            ' below still works.
                                            Dim strA012_ユーザー歩掛 As String
                                            If row.IsA012_データ_ユーザー歩掛Null() = False Then
                                                strA012_ユーザー歩掛 = row.A012_データ_ユーザー歩掛
                                            Else
                                                strA012_ユーザー歩掛 = ""
                                            End If
                                            ' A row is skipped only when both parts are empty; if
                                            ' just one is empty, the entry keeps its "=". For
                                            ' example, rows ("10","1.5") and ("","2") with
                                            ' delimiter "," give "10=1.5,=2".
                                            If String.IsNullOrEmpty(strCdKeyID) = False Or String.IsNullOrEmpty(strA012_ユーザー歩掛) = False Then
                                                If strAtai.Length = 0 Then
                                                    strAtai = strCdKeyID & "=" & strA012_ユーザー歩掛
                                                Else
                                                    strAtai = strAtai & strDelimiter
                                                    strAtai = strAtai & strCdKeyID & "=" & strA012_ユーザー歩掛
                                                End If
                                            End If
                                        Next
                                    End If
                                ' Same logic as the work data branch, reading T042 rows from the
                                ' design-document data set.
                                Case True : Dim list_Sekkei As New List(Of DataSet_Sekkeisyo.T042Row)
                                    Dim intL010_Bcnt As Int16 = 0
                                    If m_sekkei.GetList_T042_L000_L001_L002_I000_ORDERBY_A001(_dsSekkeisyo, list_Sekkei, intL000_設計書No, intL001_設計書階層積算No, intL002_設計書階層カウントNo, intL010_Bcnt) = True Then
                                        For Each row In list_Sekkei
                                            Dim strCdKeyID As String = row.A011_データ_条件ID
                                            Dim strA012_ユーザー歩掛 As String
                                            If row.IsA012_データ_ユーザー歩掛Null() = False Then
                                                strA012_ユーザー歩掛 = row.A012_データ_ユーザー歩掛
                                            Else
                                                strA012_ユーザー歩掛 = ""
                                            End If
                                            If String.IsNullOrEmpty(strCdKeyID) = False Or String.IsNullOrEmpty(strA012_ユーザー歩掛) = False Then
                                                If strAtai.Length = 0 Then
                                                    strAtai = strCdKeyID & "=" & strA012_ユーザー歩掛
                                                Else
                                                    strAtai = strAtai & strDelimiter
                                                    strAtai = strAtai & strCdKeyID & "=" & strA012_ユーザー歩掛
                                                End If
                                            End If
                                        Next
                                    End If
                            End Select
                        Else
                            ' Here the condition ID is read as a signed number. Positive IDs are
                            ' looked up in the standard or user definitions chosen by 標準ユーザー.
                            ' Negative IDs are looked up by their absolute value in the H151/H152
                            ' dictionaries built above. Zero and non-numeric IDs add nothing.
                            Select Case Global_Variable.Sekkeisyo_Data
                                Case False : Dim list_Sagyo As New List(Of DataSet_Sagyo.U042Row)
                                    Dim intL010_Bcnt As Int16 = 0
                                    If m_agyo.GetList_U042_L000_L001_L002_I000_ORDERBY_A001(_dsSagyo, list_Sagyo, intL000_設計書No, intL001_設計書階層積算No, intL002_設計書階層カウントNo, intL010_Bcnt) = True Then
                                        For Each row In list_Sagyo
                                            Dim strCdKeyID As String = row.A011_データ_条件ID
                                            ' TryParse guards the CInt below, so a non-numeric ID
                                            ' is skipped instead of throwing.
                                            If String.IsNullOrEmpty(strCdKeyID) = False AndAlso Integer.TryParse(strCdKeyID, Nothing) = True Then
                                                Dim strA001Key変数名_一覧名_規格順序_選択順 As String = row.A001_Key_変数名_一覧名_規格順序_選択順
                                                Dim strA010 As String = row.A010_データ_変数値_ID_規格値_選択順
                                                Dim intA002 As Integer = CInt(strCdKeyID)
                                                Select Case intA002
                                                    Case Is > 0
                                                        '基準"区分
                                                        Select Case strA007_標準ユーザー
                                                            ' With 標準ユーザー "0", positive IDs use the shared
                                                            ' standard data set with its _dicT151/_dicT152
                                                            ' indexes. The helper's False result is not acted
                                                            ' on, so a failed row only loses its own entry.
                                                            Case "0"
                                                                '標準
                                                                If 項目計算_変数一覧_標準(strAtai, strMode, strDelimiter, Innsatu_Global_Data._dsHyoujyun, Innsatu_Global_Data._dicT151, Innsatu_Global_Data._dicT152, intA002, strA001Key変数名_一覧名_規格順序_選択順, strA010) = False Then
                                                                End If
                                                            ' Only "0" and "Z" are handled; any other 標準ユーザー
                                                            ' value adds nothing for positive IDs.
                                                            Case "Z"
                                                                'ユーザー
                                                                If 項目計算_変数一覧_ユーザー(strAtai, strMode, strDelimiter, Innsatu_Global_Data._dsUser, Innsatu_Global_Data._dicT251, Innsatu_Global_Data._dicT252, intA002, strA001Key変数名_一覧名_規格順序_選択順, strA010) = False Then
                                                                End If
                                                        End Select
                                                    ' Negative IDs pair the instance _dsHyoujyun with
                                                    ' the H151/H152 dictionaries, because those
                                                    ' dictionaries hold row positions in that data set;
                                                    ' for example, -12 is looked up as key "12".
                                                    Case Is < 0
                                                        '一覧下段
                                                        intA002 = Math.Abs(intA002)
                                                        項目計算_変数一覧_標準(strAtai, strMode, strDelimiter, _dsHyoujyun, Innsatu_Global_Data._dicH151, Innsatu_Global_Data._dicH152, intA002, strA001Key変数名_一覧名_規格順序_選択順, strA010)
                                                End Select
                                            End If
                                        Next
                                    End If
                                ' Mirrors the work data branch above, for design-document T042
                                ' rows.
                                Case True : Dim list_Sekkei As New List(Of DataSet_Sekkeisyo.T042Row)
                                    Dim intL010_Bcnt As Int16 = 0
                                    If m_sekkei.GetList_T042_L000_L001_L002_I000_ORDERBY_A001(_dsSekkeisyo, list_Sekkei, intL000_設計書No, intL001_設計書階層積算No, intL002_設計書階層カウントNo, intL010_Bcnt) = True Then
                                        For Each row In list_Sekkei
                                            Dim strCdKeyID As String = row.A011_データ_条件ID
                                            If String.IsNullOrEmpty(strCdKeyID) = False AndAlso Integer.TryParse(strCdKeyID, Nothing) = True Then
                                                Dim strA001Key変数名_一覧名_規格順序_選択順 As String = row.A001_Key_変数名_一覧名_規格順序_選択順
                                                Dim strA010 As String = row.A010_データ_変数値_ID_規格値_選択順
                                                Dim intA002 As Integer = CInt(strCdKeyID)
                                                Select Case intA002
                                                    Case Is > 0
                                                        '基準"区分
                                                        Select Case strA007_標準ユーザー
                                                            Case "0"
                                                                '標準
                                                                If 項目計算_変数一覧_標準(strAtai, strMode, strDelimiter, Innsatu_Global_Data._dsHyoujyun, Innsatu_Global_Data._dicT151, Innsatu_Global_Data._dicT152, intA002, strA001Key変数名_一覧名_規格順序_選択順, strA010) = False Then
                                                                End If
                                                            Case "Z"
                                                                'ユーザー
                                                                If 項目計算_変数一覧_ユーザー(strAtai, strMode, strDelimiter, Innsatu_Global_Data._dsUser, Innsatu_Global_Data._dicT251, Innsatu_Global_Data._dicT252, intA002, strA001Key変数名_一覧名_規格順序_選択順, strA010) = False Then
                                                                End If
                                                        End Select
                                                    Case Is < 0
                                                        '一覧下段
                                                        intA002 = Math.Abs(intA002)
                                                        項目計算_変数一覧_標準(strAtai, strMode, strDelimiter, _dsHyoujyun, Innsatu_Global_Data._dicH151, Innsatu_Global_Data._dicH152, intA002, strA001Key変数名_一覧名_規格順序_選択順, strA010)
                                                End Select
                                            End If
                                        Next
                                    End If
                            End Select
                        End If
                    End If
            End Select

        Catch ex As Exception
            ' On any exception, including a repeated dictionary key, the message is logged to both
            ' logs. The caller then gets strValue back as the result, together with False.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            strAtai = strValue
            Return False
        End Try

        ' Also reached when 区分 is not "B", when Get_Tankahyou fails, or when no row yields an
        ' entry; in those cases strAtai is empty.
        Return True

    End Function
    '項目計算_数値入力 
    Private Function 項目計算_数値入力(strText As String) As String
        ' Returns a copy of strText of the same length in which each closed ｢...｣ span is blanked.
        ' 項目計算_数値入力フォーマット then searches that copy for parentheses and applies the positions to the
        ' unmasked text. On an exception this returns an empty string, which the formatter treats
        ' as text with no parentheses.
        Try
            Dim strText1 As String = ""
            Dim intIndex1 As Integer
            Dim intIndex2 As Integer

            ' Masks each ｢...｣ span so parentheses inside it are not found by the caller. Each
            ' pass removes one ｢ and replaces it, with the text up to the next ｣, by CR and
            ' spaces, keeping the length. The ｣ itself stays. Example: "ab｢(x)｣c" becomes
            ' "ab", CR, three spaces, "｣c". An ｢ with no ｣ after it ends the loop and is left
            ' as is.
            Do While strText.IndexOf("｢") >= 0
                intIndex1 = strText.IndexOf("｢")
                strText1 = strText.Substring(strText.IndexOf("｢"))
                If strText1.IndexOf("｣") < 0 Then Exit Do
                intIndex2 = strText1.IndexOf("｣")
                ' The length is kept because the removed span, from ｢ up to but not including ｣,
                ' is intIndex2 characters long, and the replacement is one CR plus intIndex2 - 1
                ' spaces.
                strText = strText.Substring(0, intIndex1) & vbCr &
                          StrDup(intIndex2 - 1, " ") &
                          strText1.Substring(intIndex2)
            Loop

            Return strText
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try

    End Function
    '項目計算_数値入力フォーマット
    Private Sub 項目計算_数値入力フォーマット(strText As String, strWork As String, ByRef strText1 As String, ByRef strText2 As String, ByRef strText3 As String)

        ' Splits strText into three parts: the text up to and including the first "(", the text
        ' between it and the next ")", and the rest starting at that ")". Positions come from
        ' strWork, the masked copy, and are applied to strText, which works because both have the
        ' same length. Example: "長さ｢(m)｣(#.#)" masks to "長さ", CR, three spaces, "｣(#.#)", so the
        ' first "(" is at 7 and the parts are "長さ｢(m)｣(", "#.#" and ")".
        Try
            ' Both characters must appear somewhere in strWork. When they do not, the whole text
            ' goes to strText2 and the outer parts are empty.
            If strWork.IndexOf("(") >= 0 And strWork.IndexOf(")") >= 0 Then

                strText1 = strText.Substring(0, strWork.IndexOf("(") + 1)

                Dim strWork1 = strText.Substring(strWork.IndexOf("(") + 1)
                Dim strWork2 = strWork.Substring(strWork.IndexOf("(") + 1)

                ' strWork2 starts right after the "(", so its index of ")" is the length of the
                ' inner part. If no ")" follows the "(", that index is -1 and Substring throws.
                ' The catch then leaves strText1 as already set and the other two parts as the
                ' caller passed them.
                strText2 = strWork1.Substring(0, strWork2.IndexOf(")"))
                strText3 = strWork1.Substring(strWork2.IndexOf(")"))

            Else
                strText1 = ""
                strText2 = strText
                strText3 = ""
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub
    '標準
    Private Function 項目計算_変数一覧_標準(ByRef strAtai As String, strMode As String, strDelimiter As String, dsHyoujyun As DataSet_Hyoujyun _
                                          , dicT151 As Dictionary(Of String, Object), dicT152 As Dictionary(Of String, Object), intL003 As Integer _
                                          , strA001 As String, strA010 As String _
                                          ) As Boolean
        ' Appends one entry for definition ID intL003, chosen by the T152 row's attribute and by
        ' strMode: value items only in mode "項目値", formulas only in mode "計算式". Any other
        ' combination, or an ID not in dicT152, adds nothing and returns True. dicT152 and dicT151
        ' must hold row indexes into the T152 and T151 tables of dsHyoujyun.
        Try
            If dicT152.ContainsKey(intL003.ToString) = True Then
                ' The dictionary value is an Object holding the row index, converted with CInt on
                ' each access.
                Select Case dsHyoujyun.T152(CInt(dicT152(intL003.ToString))).I011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置
                    ' Attribute gcnT152_FUNCTION_3 leaves without appending and still returns
                    ' True.
                    Case gcnT152_FUNCTION_3 : Exit Try
                    Case gcnT152_VALUE_4    '項目値
                        If strMode = "項目値" Then
                            Dim strM010 As String = dsHyoujyun.T152(CInt(dicT152(intL003.ToString))).M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置
                            Dim strA006 As String = ""
                            ' A014 of the T152 row is the key into dicT151. When found, that T151
                            ' row's M010_データ4 is appended in 「」 brackets; when it is missing or
                            ' empty, no suffix is added.
                            Dim strA004 As String = dsHyoujyun.T152(CInt(dicT152(intL003.ToString))).A014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_Type
                            If dicT151.ContainsKey(strA004) = True Then
                                strA006 = dsHyoujyun.T151(CInt(dicT151(strA004))).M010_データ4
                            End If
                            If strA006.Length > 0 Then
                                strA006 = "「" & strA006 & "」"
                            End If
                            ' A text containing "(", ")" and "#" is used as a template, and the
                            ' value is placed between its parentheses; otherwise only the raw
                            ' value is written. Example: strA001 "W", M010 "幅(###)mm", strA010
                            ' "300" and データ4 "m" give "W=幅(300)mm「m」".
                            If strM010.IndexOf("(") >= 0 And strM010.IndexOf(")") >= 0 And strM010.IndexOf("#") >= 0 Then
                                Dim strWork As String = 項目計算_数値入力(strM010)
                                Dim strText1 As String = ""
                                Dim strText2 As String = ""
                                Dim strText3 As String = ""
                                項目計算_数値入力フォーマット(strM010, strWork, strText1, strText2, strText3)
                                ' strText2, the placeholder between the parentheses, is dropped
                                ' and replaced by strA010.
                                strM010 = strText1 & strA010 & strText3
                                If strAtai.Length = 0 Then
                                    strAtai = strA001 & "=" & strM010 & strA006
                                Else
                                    strAtai = strAtai & strDelimiter
                                    strAtai = strAtai & strA001 & "=" & strM010 & strA006
                                End If
                            Else
                                If strAtai.Length = 0 Then
                                    strAtai = strA001 & "=" & strA010 & strA006
                                Else
                                    strAtai = strAtai & strDelimiter
                                    strAtai = strAtai & strA001 & "=" & strA010 & strA006
                                End If
                            End If
                        End If
                    ' A formula entry holds the name, the value and the formula text. For example,
                    ' strA001 "X", strA010 "5", M010 "X*2" and データ4 "m" give "X=5=X*2「m」".
                    Case gcnT152_CALC_6     '計算式
                        If strMode = "計算式" Then
                            Dim strM010 As String = dsHyoujyun.T152(CInt(dicT152(intL003.ToString))).M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置
                            Dim strA006 As String = ""
                            Dim strA004 As String = dsHyoujyun.T152(CInt(dicT152(intL003.ToString))).A014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_Type
                            If dicT151.ContainsKey(strA004) = True Then
                                strA006 = dsHyoujyun.T151(CInt(dicT151(strA004))).M010_データ4
                            End If
                            If strA006.Length > 0 Then
                                strA006 = "「" & strA006 & "」"
                            End If
                            If strAtai.Length = 0 Then
                                strAtai = strA001 & "=" & strA010 & "=" & strM010 & strA006
                            Else
                                strAtai = strAtai & strDelimiter
                                strAtai = strAtai & strA001 & "=" & strA010 & "=" & strM010 & strA006
                            End If
                        End If
                End Select
            End If

        Catch ex As Exception
            ' Errors are logged and reported as False, which the caller does not check; strAtai
            ' keeps whatever was appended before the failure.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

        Return True

    End Function
    'ユーザー
    Private Function 項目計算_変数一覧_ユーザー(ByRef strAtai As String, strMode As String, strDelimiter As String, dsUser As DataSet_User _
                                          , dicT251 As Dictionary(Of String, Object), dicT252 As Dictionary(Of String, Object), intL003 As Integer _
                                          , strA001 As String, strA010 As String _
                                          ) As Boolean
        ' Same rules as the standard helper, but reading the user tables T252 and T251 of dsUser
        ' through dicT252 and dicT251. The T252 attribute is compared with the same gcnT152
        ' constants used for T152.
        Try
            If dicT252.ContainsKey(intL003.ToString) = True Then
                Select Case dsUser.T252(CInt(dicT252(intL003.ToString))).I011_属性_0_シート名_1_メモ_2_タイトル_3_選択項目_4_項目値_5_一覧選択_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置
                    Case gcnT152_FUNCTION_3 : Exit Try
                    Case gcnT152_VALUE_4    '項目値
                        If strMode = "項目値" Then
                            Dim strM010 As String = dsUser.T252(CInt(dicT252(intL003.ToString))).M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置
                            Dim strA006 As String = ""
                            Dim strA004 As String = dsUser.T252(CInt(dicT252(intL003.ToString))).A014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_Type
                            If dicT251.ContainsKey(strA004) = True Then
                                strA006 = dsUser.T251(CInt(dicT251(strA004))).M010_データ4
                            End If
                            If strA006.Length > 0 Then
                                strA006 = "「" & strA006 & "」"
                            End If
                            ' Same template rule as the standard helper: "(", ")" and "#" must all
                            ' be present for strA010 to be placed inside the parentheses.
                            If strM010.IndexOf("(") >= 0 And strM010.IndexOf(")") >= 0 And strM010.IndexOf("#") >= 0 Then
                                Dim strWork As String = 項目計算_数値入力(strM010)
                                Dim strText1 As String = ""
                                Dim strText2 As String = ""
                                Dim strText3 As String = ""
                                項目計算_数値入力フォーマット(strM010, strWork, strText1, strText2, strText3)
                                strM010 = strText1 & strA010 & strText3
                                If strAtai.Length = 0 Then
                                    strAtai = strA001 & "=" & strM010 & strA006
                                Else
                                    strAtai = strAtai & strDelimiter
                                    strAtai = strAtai & strA001 & "=" & strM010 & strA006
                                End If
                            Else
                                If strAtai.Length = 0 Then
                                    strAtai = strA001 & "=" & strA010 & strA006
                                Else
                                    strAtai = strAtai & strDelimiter
                                    strAtai = strAtai & strA001 & "=" & strA010 & strA006
                                End If
                            End If
                        End If
                    ' Formula entries take the form strA001=strA010=M010, followed by the
                    ' bracketed データ4 suffix when one is found.
                    Case gcnT152_CALC_6     '計算式
                        If strMode = "計算式" Then
                            Dim strM010 As String = dsUser.T252(CInt(dicT252(intL003.ToString))).M010_0_シート名_1_メモ_2_条件名_3_条件名_4_項目値_5_一覧選択名_6_計算式_7_特記_Minus1_罫線_Minus2_SS_Minus3_表示位置
                            Dim strA006 As String = ""
                            Dim strA004 As String = dsUser.T252(CInt(dicT252(intL003.ToString))).A014_0_1_2_3_出現条件名_4_変数名_5_基準ID_6_変数名_7_Minus1_Type_Minus3_Type
                            If dicT251.ContainsKey(strA004) = True Then
                                strA006 = dsUser.T251(CInt(dicT251(strA004))).M010_データ4
                            End If
                            If strA006.Length > 0 Then
                                strA006 = "「" & strA006 & "」"
                            End If
                            If strAtai.Length = 0 Then
                                strAtai = strA001 & "=" & strA010 & "=" & strM010 & strA006
                            Else
                                strAtai = strAtai & strDelimiter
                                strAtai = strAtai & strA001 & "=" & strA010 & "=" & strM010 & strA006
                            End If
                        End If
                End Select
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' Logged and reported as False, which the caller does not check.
            Return False
        End Try

        Return True

    End Function
#End Region


End Class
