' Helper functions of H2_Insatu_Kansu that turn stored records into display strings. The Friend
' functions look up a row by L000 (and L001) in one of two datasets: the Sekkeisyo dataset when
' Global_Variable.Sekkeisyo_Data is True, otherwise the Sagyo dataset. They then return a column
' or a parameter read with SkStringData.PrmGet. The private 項目計算 functions take two Row_U000_U040
' rows, read the same field from each, and let 基準枠による分岐_文字 pick the text. They hand the result
' back through ByRef strAtai with True, or on an exception put the caller's strValue there and
' return False. The composite versions call the 名称 and 規格 versions and join their outputs.
Imports System.Windows
Imports FarPoint.Win.FpSpread
Imports GrapeCity.Documents.Excel
Imports H2.Innsatu.PrintOutConst
Imports H2.Kihon
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SKCommon = SkClasses.Common
Imports SKWin = SkClasses.Win.SkGcSpread
Imports SKWPF = SkClasses.WPF

Partial Public Class H2_Insatu_Kansu
    Implements IDisposable

    ''' <summary>
    ''' Passes each of the twenty 基礎単価 slots and then the ten 損料単価 slots, in rank order, to
    ''' get単価詳細設定文字, threading the same r and r1 through every call. It then returns r for mode
    ''' "単価の種類", r1 for "単価名", and "" for any other mode.
    ''' </summary>
    Friend Function 標準_表紙_単価詳細設定_積算(L000 As Integer, L001 As Integer, mode As String) As String
        Try

            Dim r As String = ""
            Dim r1 As String = ""
            If Global_Variable.Sekkeisyo_Data = True Then
                Dim rec As DataSet_Sekkeisyo.T031Row = Nothing
                Dim dataman As New DataManager_Sekkeisyo(Global_Variable.CS_Sekkeisyo)
                ' The Sekkeisyo path needs both a successful lookup and a non-Nothing row; if
                ' either fails, r and r1 stay "".
                If dataman.GetRow_T031_L000_L001(_dsSekkeisyo, rec, L000, L001) AndAlso IsNothing(rec) = False Then
                    get単価詳細設定文字(rec.M100_基礎単価01位, r, r1)
                    get単価詳細設定文字(rec.M101_基礎単価02位, r, r1)
                    get単価詳細設定文字(rec.M102_基礎単価03位, r, r1)
                    get単価詳細設定文字(rec.M103_基礎単価04位, r, r1)
                    get単価詳細設定文字(rec.M104_基礎単価05位, r, r1)
                    get単価詳細設定文字(rec.M105_基礎単価06位, r, r1)
                    get単価詳細設定文字(rec.M106_基礎単価07位, r, r1)
                    get単価詳細設定文字(rec.M107_基礎単価08位, r, r1)
                    get単価詳細設定文字(rec.M108_基礎単価09位, r, r1)
                    get単価詳細設定文字(rec.M109_基礎単価10位, r, r1)
                    get単価詳細設定文字(rec.M110_基礎単価11位, r, r1)
                    get単価詳細設定文字(rec.M111_基礎単価12位, r, r1)
                    get単価詳細設定文字(rec.M112_基礎単価13位, r, r1)
                    get単価詳細設定文字(rec.M113_基礎単価14位, r, r1)
                    get単価詳細設定文字(rec.M114_基礎単価15位, r, r1)
                    get単価詳細設定文字(rec.M115_基礎単価16位, r, r1)
                    get単価詳細設定文字(rec.M116_基礎単価17位, r, r1)
                    get単価詳細設定文字(rec.M117_基礎単価18位, r, r1)
                    get単価詳細設定文字(rec.M118_基礎単価19位, r, r1)
                    get単価詳細設定文字(rec.M119_基礎単価20位, r, r1)

                    get単価詳細設定文字(rec.M150_損料単価01位, r, r1)
                    get単価詳細設定文字(rec.M151_損料単価02位, r, r1)
                    get単価詳細設定文字(rec.M152_損料単価03位, r, r1)
                    get単価詳細設定文字(rec.M153_損料単価04位, r, r1)
                    get単価詳細設定文字(rec.M154_損料単価05位, r, r1)
                    get単価詳細設定文字(rec.M155_損料単価06位, r, r1)
                    get単価詳細設定文字(rec.M156_損料単価07位, r, r1)
                    get単価詳細設定文字(rec.M157_損料単価08位, r, r1)
                    get単価詳細設定文字(rec.M158_損料単価09位, r, r1)
                    get単価詳細設定文字(rec.M159_損料単価10位, r, r1)
                End If


            Else
                Dim dataman As New DataManager_Sagyo(Global_Variable.CS_Sagyo)

                Dim lstU031 As New List(Of DataSet_Sagyo.U031Row)
                ' Only the first U031 row is read. If the call returns True with an empty list,
                ' First throws, and the Catch below returns "".
                If dataman.GetList_U031_L000_L001(_dsSagyo, lstU031, L000, L001) Then
                    get単価詳細設定文字(lstU031.First.M100_基礎単価01位, r, r1)
                    get単価詳細設定文字(lstU031.First.M101_基礎単価02位, r, r1)
                    get単価詳細設定文字(lstU031.First.M102_基礎単価03位, r, r1)
                    get単価詳細設定文字(lstU031.First.M103_基礎単価04位, r, r1)
                    get単価詳細設定文字(lstU031.First.M104_基礎単価05位, r, r1)
                    get単価詳細設定文字(lstU031.First.M105_基礎単価06位, r, r1)
                    get単価詳細設定文字(lstU031.First.M106_基礎単価07位, r, r1)
                    get単価詳細設定文字(lstU031.First.M107_基礎単価08位, r, r1)
                    get単価詳細設定文字(lstU031.First.M108_基礎単価09位, r, r1)
                    get単価詳細設定文字(lstU031.First.M109_基礎単価10位, r, r1)
                    get単価詳細設定文字(lstU031.First.M110_基礎単価11位, r, r1)
                    get単価詳細設定文字(lstU031.First.M111_基礎単価12位, r, r1)
                    get単価詳細設定文字(lstU031.First.M112_基礎単価13位, r, r1)
                    get単価詳細設定文字(lstU031.First.M113_基礎単価14位, r, r1)
                    get単価詳細設定文字(lstU031.First.M114_基礎単価15位, r, r1)
                    get単価詳細設定文字(lstU031.First.M115_基礎単価16位, r, r1)
                    get単価詳細設定文字(lstU031.First.M116_基礎単価17位, r, r1)
                    get単価詳細設定文字(lstU031.First.M117_基礎単価18位, r, r1)
                    get単価詳細設定文字(lstU031.First.M118_基礎単価19位, r, r1)
                    get単価詳細設定文字(lstU031.First.M119_基礎単価20位, r, r1)

                    get単価詳細設定文字(lstU031.First.M150_損料単価01位, r, r1)
                    get単価詳細設定文字(lstU031.First.M151_損料単価02位, r, r1)
                    get単価詳細設定文字(lstU031.First.M152_損料単価03位, r, r1)
                    get単価詳細設定文字(lstU031.First.M153_損料単価04位, r, r1)
                    get単価詳細設定文字(lstU031.First.M154_損料単価05位, r, r1)
                    get単価詳細設定文字(lstU031.First.M155_損料単価06位, r, r1)
                    get単価詳細設定文字(lstU031.First.M156_損料単価07位, r, r1)
                    get単価詳細設定文字(lstU031.First.M157_損料単価08位, r, r1)
                    get単価詳細設定文字(lstU031.First.M158_損料単価09位, r, r1)
                    get単価詳細設定文字(lstU031.First.M159_損料単価10位, r, r1)
                End If


            End If

            ' Both strings are always built before mode is checked, so an unknown mode still pays
            ' for all thirty calls.
            Select Case mode
                Case "単価の種類"
                    Return r
                Case "単価名"
                    Return r1
                Case Else
                    Return ""
            End Select

        Catch ex As Exception
            ' Every failure is written to both the event log and the file log as a Warning with id
            ' 1, and the caller only sees "".
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Returns the A011 column of the T031 or U031 row for the pair L000/L001. It gives "" when no
    ''' row is found or when an exception is logged.
    ''' </summary>
    Friend Function 標準_表紙_経費区分名_積算(L000 As Integer, L001 As Integer) As String

        Try

            If Global_Variable.Sekkeisyo_Data = True Then
                Dim rec As DataSet_Sekkeisyo.T031Row = Nothing
                Dim dataman As New DataManager_Sekkeisyo(Global_Variable.CS_Sekkeisyo)
                If dataman.GetRow_T031_L000_L001(_dsSekkeisyo, rec, L000, L001) AndAlso IsNothing(rec) = False Then
                    Return rec.A011_経費区分名称_子設計書基本情報_事業名称タイトル
                End If
            Else
                Dim row As DataSet_Sagyo.U031Row = Nothing
                Dim dataman As New DataManager_Sagyo(Global_Variable.CS_Sagyo)
                If dataman.GetRow_U031_L000_L001(_dsSagyo, row, L000, L001) AndAlso IsNothing(row) = False Then
                    Return row.A011_経費区分名称_子設計書基本情報_事業名称タイトル
                End If
            End If
            Return ""
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Reads the "表示設定" parameter from the parent row's M900_M_予備2 field. If the parameter is
    ''' non-blank, it resolves a name from it and the 歩掛年月日 date through Kihon_ViewModel. Unlike the
    ''' other functions here it has no Try, so exceptions from the lookups reach the caller.
    ''' </summary>
    Friend Function 標準_表紙_施工パッケージ基準名_積算(L000 As Integer, L001 As Integer) As String
        Dim r1 As String = ""
        Dim skdata As New SkClasses.Common.SkStringMath.SkStringData
        If Global_Variable.Sekkeisyo_Data = True Then
            Dim rec As DataSet_Sekkeisyo.T030Row = Nothing
            Dim dataman As New DataManager_Sekkeisyo(Global_Variable.CS_Sekkeisyo)
            ' T030/U030 rows are keyed by L000 alone; L001 is used only for the date lookup
            ' further down.
            If dataman.GetRow_T030_L000(_dsSekkeisyo, rec, L000) AndAlso IsNothing(rec) = False Then
                r1 = skdata.PrmGet(rec.M900_M_予備2, "表示設定")
            End If
        Else
            Dim row As DataSet_Sagyo.U030Row = Nothing
            Dim dataman As New DataManager_Sagyo(Global_Variable.CS_Sagyo)
            If dataman.GetRow_U030_L000(_dsSagyo, row, L000) AndAlso IsNothing(row) = False Then
                r1 = skdata.PrmGet(row.M900_M_予備2, "表示設定")
            End If
        End If
        If String.IsNullOrWhiteSpace(r1) = False Then

            Dim dt As Date = get歩掛年月日(L000, L001)
            ' Comparing a Date with Nothing tests for the default value (midnight, January 1 of
            ' year 1). That case is treated as "no date" and yields "" rather than a lookup with a
            ' meaningless date.
            If dt = Nothing Then
                Return ""
            End If

            ' A new Kihon_ViewModel is created on each call; the third argument is passed as "".
            Return New H2Classes.ViewModel.Kihon_ViewModel().get施工パッケージ基準名(r1, dt, "")
        Else
            Return ""

        End If

    End Function

    ''' <summary>
    ''' Returns the "週休補正区分" parameter held in the M900_M_予備8 field of the T031 or U031 row. It
    ''' gives "" when the row is missing or when an exception is logged.
    ''' </summary>
    Friend Function 標準_表紙_週休２日の補正_積算(L000 As Integer, L001 As Integer) As String

        Try
            Dim skdata As New SkClasses.Common.SkStringMath.SkStringData
            If Global_Variable.Sekkeisyo_Data = True Then
                Dim rec As DataSet_Sekkeisyo.T031Row = Nothing
                Dim dataman As New DataManager_Sekkeisyo(Global_Variable.CS_Sekkeisyo)
                If dataman.GetRow_T031_L000_L001(_dsSekkeisyo, rec, L000, L001) AndAlso IsNothing(rec) = False Then
                    Return skdata.PrmGet(rec.M900_M_予備8, "週休補正区分")
                End If
            Else
                Dim row As DataSet_Sagyo.U031Row = Nothing
                Dim dataman As New DataManager_Sagyo(Global_Variable.CS_Sagyo)
                If dataman.GetRow_U031_L000_L001(_dsSagyo, row, L000, L001) AndAlso IsNothing(row) = False Then
                    Return skdata.PrmGet(row.M900_M_予備8, "週休補正区分")
                End If
            End If
            Return ""
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' プロパティ定義ファイルで使用される関数
    ''' </summary>
    Friend Function 標準_表紙_週休補正係数_市場単価_積算(L000 As Integer, L001 As Integer) As String
        ' Collects every entry of M900_M_予備8 whose text starts with "週休補正係数_市場単価", keeping each
        ' whole entry and its ";" terminator. Other entries in the same field, such as 週休補正区分, are
        ' left out.
        Try
            Dim skdata As New SkClasses.Common.SkStringMath.SkStringData
            Dim strAtai As String = ""

            If Global_Variable.Sekkeisyo_Data = True Then
                Dim rec As DataSet_Sekkeisyo.T031Row = Nothing
                Dim dataman As New DataManager_Sekkeisyo(Global_Variable.CS_Sekkeisyo)
                If dataman.GetRow_T031_L000_L001(_dsSekkeisyo, rec, L000, L001) AndAlso IsNothing(rec) = False AndAlso String.IsNullOrWhiteSpace(rec.M900_M_予備8) = False Then
                    ' Example: "週休補正区分=1;週休補正係数_市場単価A=1.02;;週休補正係数_市場単価B=1.04" yields
                    ' "週休補正係数_市場単価A=1.02;週休補正係数_市場単価B=1.04;". The empty and non-matching pieces
                    ' are skipped.
                    Dim aryItem() As String = Split(rec.M900_M_予備8, ";")

                    For Each strItem As String In aryItem
                        If String.IsNullOrWhiteSpace(strItem) = False Then
                            If strItem.StartsWith("週休補正係数_市場単価") = True Then
                                ' Entries keep their original order and every kept entry ends with
                                ' ";", so the result is "" only when nothing matched.
                                strAtai = strAtai & strItem & ";"
                            End If
                        End If
                    Next
                End If
            Else
                Dim row As DataSet_Sagyo.U031Row = Nothing
                Dim dataman As New DataManager_Sagyo(Global_Variable.CS_Sagyo)
                If dataman.GetRow_U031_L000_L001(_dsSagyo, row, L000, L001) AndAlso IsNothing(row) = False AndAlso String.IsNullOrWhiteSpace(row.M900_M_予備8) = False Then
                    Dim aryItem() As String = Split(row.M900_M_予備8, ";")

                    For Each strItem As String In aryItem
                        If String.IsNullOrWhiteSpace(strItem) = False Then
                            If strItem.StartsWith("週休補正係数_市場単価") = True Then
                                strAtai = strAtai & strItem & ";"
                            End If
                        End If
                    Next
                End If
            End If

            Return strAtai
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Reads U040_A011_名称 from both rows through DBフィールドから値の取り出し and lets 基準枠による分岐_文字 decide which
    ''' text, or which combination, becomes strAtai.
    ''' </summary>
    Private Function 項目計算_標準_表題名称_枠(ByVal rec As Row_U000_U040, ByVal rec_2 As Row_U000_U040, ByVal strValue As String, ByRef strAtai As String) As Boolean

        Try
            Dim strValue_rec As String = DBフィールドから値の取り出し(rec, rec.U040_A011_名称)
            Dim strValue_rec_2 As String = DBフィールドから値の取り出し(rec_2, rec_2.U040_A011_名称)

            strAtai = 基準枠による分岐_文字(strValue_rec, strValue_rec_2)
            Return True
        Catch ex As Exception
            ' On failure the caller-supplied strValue becomes the result, so callers always get
            ' some text in strAtai even when False is returned.
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Builds "name_spec" from the 名称 and 規格 results. Before fetching the spec, it replaces
    ''' strValue with a "置換_" marker according to the 明細種別 and 規格編集 parameters in strRecValue and
    ''' the template's 定義情報.
    ''' </summary>
    Private Function 項目計算_標準_表題名称規格_枠(ByVal RecTemplateProperty As TemplateProperty, ByVal rec As Row_U000_U040, ByVal rec_2 As Row_U000_U040, ByVal strRecValue As String, ByVal strValue As String, ByRef strAtai As String) As Boolean

        Try

            ' The Boolean from the name call is ignored; on failure strValue_rec simply holds
            ' strValue.
            Dim strValue_rec As String = ""
            項目計算_標準_表題名称_枠(rec, rec_2, strValue, strValue_rec)

            Dim strValue_rec_kikaku As String = ""

            ' Uses the class-level skdata. Because And is used instead of AndAlso, both PrmGet
            ' calls always run. The "false" comparison is case-insensitive, so "False" and "FALSE"
            ' also select the bare "置換_" marker.
            If skdata.PrmGet(strRecValue, "明細種別") = "経費明細" And LCase(skdata.PrmGet(RecTemplateProperty.定義情報, "経費率式を出力する")) = LCase("false") Then
                strValue = "置換_"
            Else
                Dim strRecValue_kikaku_hensyu As String = skdata.PrmGet(strRecValue, "規格編集")
                ' A blank 規格編集 leaves strValue as passed. A value of "-" gives the bare "置換_". Any
                ' other value gives "置換_" followed by that value, e.g. "置換_BH0.8".
                If Trim(strRecValue_kikaku_hensyu) <> "" Then
                    If Trim(strRecValue_kikaku_hensyu) = "-" Then
                        strValue = "置換_"
                    Else
                        strValue = "置換_" & strRecValue_kikaku_hensyu
                    End If
                End If
            End If
            項目計算_標準_表題規格_枠(rec, rec_2, strValue, strValue_rec_kikaku)

            ' If the spec is blank, only the name is returned, so no trailing "_" appears.
            ' Example: name "掘削" and spec "BH0.8" give "掘削_BH0.8".
            If strValue_rec_kikaku.Trim.Length = 0 Then
                strAtai = strValue_rec
            Else
                strAtai = strValue_rec & "_" & strValue_rec_kikaku
            End If

            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns the name, and appends a parenthesised label when the spec begins with one of the
    ''' values listed under the "規格_労務（夜間等）補正" constant. The spec itself is never part of the
    ''' result.
    ''' </summary>
    Private Function 項目計算_標準_表題名称_労務補正付き(ByVal rec As Row_U000_U040, ByVal rec_2 As Row_U000_U040, ByVal strValue As String, ByRef strAtai As String) As Boolean

        Try

            項目計算_標準_表題名称_枠(rec, rec_2, strValue, strAtai)

            ' The spec goes into a local variable because it is used only for matching; strAtai
            ' already holds the name from the previous call.
            Dim strValue_rec_kikaku As String = ""
            項目計算_標準_表題規格_枠(rec, rec_2, strValue, strValue_rec_kikaku)

            ' The constant is read as "key=value;key=value". Pieces that do not split into exactly
            ' two parts are skipped.
            If _dic定数.ContainsKey("規格_労務（夜間等）補正") = True Then
                Dim わく As String() = _dic定数("規格_労務（夜間等）補正").ToString.Split(";"c)
                For Each Item As String In わく
                    Dim 要素 As String() = Item.Split("="c)
                    If 要素.Length = 2 Then
                        If strValue_rec_kikaku.StartsWith(要素(1)) = True Then
                            strAtai = strAtai & "　" & "(" & 要素(1).Replace("：", "") & ")"
                            Exit For
                        End If
                    End If
                Next

            End If

            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Same as the 名称 version, but reads the U040_A012_規格 column of both rows.
    ''' </summary>
    Private Function 項目計算_標準_表題規格_枠(ByVal rec As Row_U000_U040, ByVal rec_2 As Row_U000_U040, ByVal strValue As String, ByRef strAtai As String) As Boolean

        Try
            Dim strValue_rec As String = DBフィールドから値の取り出し(rec, rec.U040_A012_規格)
            Dim strValue_rec_2 As String = DBフィールドから値の取り出し(rec_2, rec_2.U040_A012_規格)

            strAtai = 基準枠による分岐_文字(strValue_rec, strValue_rec_2)
            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Takes the code of each row from getコード (empty second argument) and converts it with CStr
    ''' before the two-row choice, so the result is always text.
    ''' </summary>
    Private Function 項目計算_標準_表題コード_枠(ByVal rec As Row_U000_U040, ByVal rec_2 As Row_U000_U040, ByVal strValue As String, ByRef strAtai As String) As Boolean

        Try

            Dim strValue_rec As String = CStr(getコード(rec, ""))
            Dim strValue_rec_2 As String = CStr(getコード(rec_2, ""))

            strAtai = 基準枠による分岐_文字(strValue_rec, strValue_rec_2)
            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

End Class
