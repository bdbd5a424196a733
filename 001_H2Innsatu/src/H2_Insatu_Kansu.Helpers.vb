' Builds the printed text for report items from a pair of detail records, one for print frame 1
' and one for frame 2, as helpers of the partial class H2_Insatu_Kansu. Most functions return a
' Boolean and hand their text back through the ByRef strAtai argument. On an exception they write
' the message to both the event log and the file log and return False or an empty string. Values
' mostly come from skdata.PrmGet on U040_M900_M_予備2, either directly or through M900から値の取り出し with
' a fallback key. The two 基準枠による分岐 functions choose which frame's value is printed from 印刷変数_枠,
' 印刷定数_基準枠 and the frame's 積算 number. 定数 and 数値項目_小数桁合わせ both read the shared _dic定数 dictionary,
' and 定数 fills some of its entries on first use.
Option Explicit On
Imports System.Drawing
Imports SkClasses.Common.SkStringMath
Imports SkClasses.Common
Imports SkClasses.Common.Excel
Imports H2.Kihon
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2.Innsatu.Templates
Imports H2.Select
Imports SkClasses.Common.SkLog

Partial Public Class H2_Insatu_Kansu
    Implements IDisposable
#Region "メンバー"

    '定数を、辞書にする
#End Region

    ''' <summary>
    ''' 項目計算_条件一覧文字列_条件のみを計算し、戻り値を返す
    ''' </summary>
    ''' <param name="rec">枠の明細1のレコード</param>
    ''' <param name="rec_2">枠の明細2のレコード</param>
    Public Function 項目計算_標準_選択条件一覧文字列_条件のみ(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        Try
            ' 入力中の項目の値を計算
            Dim strWork As String = ""
            Dim intLineLenMax As Integer = 50
            ' The options are joined with vbCr, the same separator passed as the next argument,
            ' and 50 is the line width. A False result is turned into an exception so that the
            ' catch below logs it and the function returns False.
            If 項目計算_条件一覧(strWork, "選択のみ" & vbCr & "指定間隔" & vbCr & "[]取る" & vbCr & "先頭がＪでない場合スペース", vbCr, rec, strValue, intLineLenMax, 3) = False Then
                Throw New ApplicationException("選択のみ 取得エラー")
            End If

            Dim strMidashi As String
            Dim allLen As Integer = intLineLenMax
            If Not String.IsNullOrEmpty(strWork) Then
                ' The name header is padded to allLen - 8 characters, so with the width of 50 the
                ' value header starts at column 42. When strWork is empty, strAtai is not assigned
                ' and keeps the caller's value.
                strMidashi = " 　　　　条　　件　　名　　称".PadRight(allLen - 8) & "条　　件　　値" & vbCr
                strAtai = strMidashi & strWork
            End If

            ' Returns True even when no condition text was produced.
            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 項目計算_標準_積算地区単価計算式文字列を計算し、戻り値を返す
    ''' </summary>
    ''' <param name="rec">枠の明細1のレコード</param>
    ''' <param name="rec_2">枠の明細2のレコード</param>
    Public Function 項目計算_標準_積算地区単価計算式文字列(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        Try
            strAtai = skdata.PrmGet(rec.U040_M900_M_予備2, "積算地区単価計算式").Replace("÷", "/").Replace("[カンマ]", ",").Replace("[改行]", vbCr & "　　").Replace("｛", vbCr & "　　｛").Replace("｝", "｝" & vbCr & "　　")
            ' The heading is added only to non-empty text, so a missing parameter prints nothing.
            If Not String.IsNullOrEmpty(strAtai) Then
                strAtai = "【計算式】" & vbCr & strAtai
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 項目計算_標準_PDF条件詳細文字列を計算し、戻り値を返す
    ''' </summary>
    ''' <param name="rec">枠の明細1のレコード</param>
    ''' <param name="rec_2">枠の明細2のレコード</param>
    Public Function 項目計算_標準_PDF条件詳細文字列(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        Try
            ' Trimmed so that a parameter holding only spaces counts as empty and gets no header.
            strAtai = skdata.PrmGet(rec.U040_M900_M_予備2, "pdf条件詳細").Trim
            If strAtai <> "" Then
                ' Each [改行] becomes a line break plus one space, which matches the single space
                ' put before the first line, so every row lines up under the header. [イコール]
                ' becomes "=".
                strAtai = " 　　条　　件　　名　　称　　　　                　　 入　力　値　　　　　　条　　件　　値" & vbCr & " " & strAtai.Replace("[改行]", vbCr & " ").Replace("[イコール]", "=")
            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Looks up a named constant in _dic定数 and returns "登録がありません⇒" plus the name when there is no
    ''' entry, or "" on an exception.
    ''' </summary>
    Friend Function 定数(str関数名 As String) As String
        Try
            ' Only the 積算1 date key is checked, and it serves as the marker that the per-積算 dates
            ' and areas were loaded. _dic定数 must already hold "設計書No", otherwise the lookup throws
            ' and the function returns "".
            If (str関数名.EndsWith("単価適用日") Or str関数名.EndsWith("単価地区")) AndAlso (Not _dic定数.ContainsKey("定数_積算1単価適用日")) Then
                Dim Vm As ViewModel_設計書 = New ViewModel_設計書
                Dim vms設計書 As ViewModel_T030_設計書 = Vm.create設計書(_dic定数("設計書No"))
                ' When filling the 設計書 fails, nothing is stored, so the load is tried again on the
                ' next matching call and the lookup below reports the key as not registered.
                If vms設計書.Fill_And_SetInstance = True Then
                    Dim kvm As New Kihon_ViewModel(vms設計書)
                    Dim dc As New Dictionary
                    ' For i from 1 to 4, _dic定数 is passed to ValueSet with the keys 定数_積算1 to
                    ' 定数_積算4, together with the values kvm returns for the zero-based index i - 1.
                    ' 積算1 therefore takes index 0.
                    For i As Integer = 1 To 4
                        dc.ValueSet(_dic定数, "定数_積算" & i.ToString & "単価適用日", kvm.get単価適用日(i - 1))
                        dc.ValueSet(_dic定数, "定数_積算" & i.ToString & "単価地区", kvm.get地区名(i - 1))
                    Next
                End If
            End If

            Dim intKakukomoku_積算枠 As Integer
            Dim str As String
            ' Generic 設計書 names are redirected to the 積算 used by the current print frame. For
            ' example, "定数_設計書単価地区" printed in frame 1 with 印刷定数_枠１積算 = 2 becomes the key
            ' "定数_積算2設計書単価地区". Any frame value other than 1 uses 枠２積算.
            If str関数名.Contains("定数_設計書") Then
                str関数名 = Replace(str関数名, "定数_", "")
                Select Case 印刷変数_枠()
                    Case 1
                        intKakukomoku_積算枠 = 印刷定数_枠１積算()
                    Case Else
                        intKakukomoku_積算枠 = 印刷定数_枠２積算()
                End Select
                str = "定数_積算" & intKakukomoku_積算枠 & str関数名
            Else
                str = str関数名
            End If

            If _dic定数.ContainsKey(str) Then
                定数 = _dic定数(str)
            Else
                ' The message shows the name after "定数_" was removed, not the key that was looked
                ' up.
                Return "登録がありません⇒" & str関数名
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' 数値項目の小数点を設定
    ''' </summary>
    ''' <param name="strMode">数量、単価、金額（表題の場合、表題数量、表題単位当、表題合計）</param>
    ''' <param name="strAtai">計算後処理の文字列</param>
    ''' <param name="RecTemplateKomokuProperty">入力中の項目</param>
    Public Function 数値項目_小数桁合わせ(ByVal strMode As String, ByRef strAtai As String, ByVal RecTemplateKomokuProperty As TemplateKomokuProperty) As String
        Try
            Dim intAtaiLen As Integer = 0
            Dim intShosuLen As Integer = 0
            Dim intShosuLen_大 As Integer = 0
            Dim intOpeLen As Integer = 0
            If Not String.IsNullOrWhiteSpace(RecTemplateKomokuProperty.セクション) Then
                ' In sections starting with 表末, the _桁指定 title modes fall back to the plain modes
                ' and so use the plain decimal setting.
                If RecTemplateKomokuProperty.セクション.StartsWith("表末") Then
                    Select Case strMode
                        Case "表題数量_桁指定"
                            strMode = "数量"
                        Case "表題単位当_桁指定"
                            strMode = "単価"
                        Case "表題合計_桁指定"
                            strMode = "金額"
                    End Select
                End If
            End If
            Select Case strMode
                Case "表題数量"
                    strMode = "数量"
                Case "表題単位当"
                    strMode = "単価"
                Case "表題合計"
                    strMode = "金額"
            End Select

            ' The key is built after the mode has been normalised, e.g. "数量欄小数桁". Outside 表末,
            ' "表題数量_桁指定" keeps its own key, "表題数量_桁指定欄小数桁".
            Dim strRec値 As String = strMode & "欄小数桁"
            ' Each mode sets the total width, the maximum decimals and the default number of
            ' decimals shown: 15/12/3 for 数量, 17/14/2 for 単価 and 17/15/2 for 金額. The _桁指定 modes
            ' use the same numbers. The third value is replaced by the dictionary entry only when
            ' that entry is numeric.
            Select Case strMode
                Case "数量"
                    intAtaiLen = 15
                    intShosuLen = 12
                    intShosuLen_大 = 3
                    If _dic定数.ContainsKey(strRec値) Then
                        If IsNumeric(_dic定数(strRec値)) Then
                            intShosuLen_大 = _dic定数(strRec値)
                        End If
                    End If
                Case "単価"
                    intAtaiLen = 17
                    intShosuLen = 14
                    intShosuLen_大 = 2
                    If _dic定数.ContainsKey(strRec値) Then
                        If IsNumeric(_dic定数(strRec値)) Then
                            intShosuLen_大 = _dic定数(strRec値)
                        End If
                    End If
                Case "金額"
                    intAtaiLen = 17
                    intShosuLen = 15
                    intShosuLen_大 = 2
                    If _dic定数.ContainsKey(strRec値) Then
                        If IsNumeric(_dic定数(strRec値)) Then
                            intShosuLen_大 = _dic定数(strRec値)
                        End If
                    End If
                Case "表題数量_桁指定"
                    intAtaiLen = 15
                    intShosuLen = 12
                    intShosuLen_大 = 3
                    If _dic定数.ContainsKey(strRec値) Then
                        If IsNumeric(_dic定数(strRec値)) Then
                            intShosuLen_大 = _dic定数(strRec値)
                        End If
                    End If
                Case "表題単位当_桁指定"
                    intAtaiLen = 17
                    intShosuLen = 14
                    intShosuLen_大 = 2
                    If _dic定数.ContainsKey(strRec値) Then
                        If IsNumeric(_dic定数(strRec値)) Then
                            intShosuLen_大 = _dic定数(strRec値)
                        End If
                    End If
                Case "表題合計_桁指定"
                    intAtaiLen = 17
                    intShosuLen = 15
                    intShosuLen_大 = 2
                    If _dic定数.ContainsKey(strRec値) Then
                        If IsNumeric(_dic定数(strRec値)) Then
                            intShosuLen_大 = _dic定数(strRec値)
                        End If
                    End If
                ' The rate modes always show 5 decimals and have no dictionary override.
                Case "数量率", "単価率"
                    intAtaiLen = 17
                    intShosuLen = 14
                    intShosuLen_大 = 5
                Case Else
                    ' An unknown mode is reported in a message box, and the function returns ""
                    ' while strAtai is left unformatted.
                    System.Windows.MessageBox.Show("小数桁合わせのモードが不正です。⇒" & strMode)
                    Return ""
            End Select

            '型を取得
            If RecTemplateKomokuProperty.型.Contains("数値文字型") AndAlso
                            RecTemplateKomokuProperty.型.Contains("カッコ") Then
                ' For a parenthesised number type, the third "_"-separated part of 型 gives the
                ' width inside the parentheses. If that part is not numeric, the conversion throws
                ' and the function returns "".
                If Split(RecTemplateKomokuProperty.型, "_").Count > 2 Then
                    intOpeLen = Split(RecTemplateKomokuProperty.型, "_")(2)
                End If
            End If

            Dim objSkSm = New SkStringMath
            strAtai = objSkSm.SyosyKetaHyoji(strAtai, intAtaiLen, intShosuLen, intShosuLen_大)
            ' Leading padding from SyosyKetaHyoji is removed here, so the only left padding is
            ' what the parenthesis step adds.
            strAtai = LTrim(strAtai)
            ' Parentheses are added only to non-blank text that has none yet. For example, "12.50"
            ' with width 8 becomes "(   12.50)". Text longer than the width is wrapped without
            ' padding.
            If intOpeLen > 0 AndAlso Not strAtai.Contains("(") AndAlso Not strAtai.Contains(")") AndAlso Not String.IsNullOrWhiteSpace(strAtai) Then
                If intOpeLen < strAtai.Length Then
                    strAtai = "(" & strAtai & ")"
                Else
                    strAtai = "(" & Space(intOpeLen - strAtai.Length) & strAtai & ")"
                End If
            End If

            Return strAtai
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Returns the field as text, or "" when the record, the field value or a DBNull is given. The
    ''' record is only checked for Nothing and is not read.
    ''' </summary>
    Private Function DBフィールドから値の取り出し(rec1_or_2 As Row_U000_U040, fieldValue As Object) As String
        Try
            Dim res As String = ""
            If Not rec1_or_2 Is Nothing AndAlso Not fieldValue Is Nothing AndAlso Not IsDBNull(fieldValue) Then
                res = fieldValue.ToString
            End If
            Return res
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try
    End Function

    Friend Function M900から値の取り出し(rec1_or_2 As Row_U000_U040, 項目名 As String, Optional 項目名2 As String = "") As String
        Dim res As String = ""
        Dim tgt内容 As String = ""
        Try
            ' A value is returned only when the record's 区分 is non-empty and PrmGet gives a
            ' non-empty result for the first key.
            If Not 項目名 = "" Then
                tgt内容 = 項目名
                If Not String.IsNullOrEmpty(rec1_or_2.U040_A006_区分) AndAlso
                        skdata.PrmGet(rec1_or_2.U040_M900_M_予備2, tgt内容) <> "" Then
                    res = skdata.PrmGet(rec1_or_2.U040_M900_M_予備2, tgt内容)
                    Return res
                End If
            End If

            ' The second key is a fallback, tried only when the first key is blank or found
            ' nothing.
            If Not 項目名2 = "" And res = "" Then
                tgt内容 = 項目名2
                If Not rec1_or_2 Is Nothing AndAlso Not String.IsNullOrEmpty(rec1_or_2.U040_A006_区分) AndAlso
                        skdata.PrmGet(rec1_or_2.U040_M900_M_予備2, tgt内容) <> "" Then
                    res = skdata.PrmGet(rec1_or_2.U040_M900_M_予備2, tgt内容)
                End If
            End If

            Return res
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' With no 区分 argument the code comes from ｺｰﾄﾞ_編集, then ｺｰﾄﾞ, then the user ID. With a 区分
    ''' argument it is the user ID directly. A Nothing record gives "".
    ''' </summary>
    Private Function getコード(rec1_or_2 As Row_U000_U040, Optional strKubun As String = "")
        Dim strAtai = ""
        If Not rec1_or_2 Is Nothing Then
            If strKubun = "" Then
                strAtai = M900から値の取り出し(rec1_or_2, "ｺｰﾄﾞ_編集", "ｺｰﾄﾞ")
            End If
            If strAtai = "" Then
                strAtai = rec1_or_2.U040_A004_ユーザーID
            End If
        End If
        Return strAtai
    End Function

    '--------------------------------------------------------------------------------
    ''' <summary>
    ''' 枠１枠２のどちらの値を出力するか分岐 数値項目用
    ''' </summary>
    ''' <param name="recString">レコード1の入力されている値</param>
    ''' <param name="rec2String">レコード2の入力されている値</param>
    ''' <param name="rec">枠の明細1のレコード</param>
    ''' <param name="rec_2">枠の明細2のレコード</param>
    ''' <param name="枠1と枠2が異なる時のみ出力する">Trueの場合、枠1と枠2が同じデータならば空を返す</param>
    ''' <returns>説明の条件に沿った戻り値（必ず枠1枠2共通の文字同の比較で使用してください）</returns>
    '''<remarks>レコード1の値とレコード２の値が異なる場合にレコード2が空なのか、チェックするのか、を選択可能</remarks>
    '--------------------------------------------------------------------------------
    Private Function 基準枠による分岐_数値(recString As String, rec2String As String, rec As Row_U000_U040, rec_2 As Row_U000_U040, 枠1と枠2が異なる時のみ出力する As Boolean) As String
        Dim res As String = ""
        If 印刷変数_枠() = 1 AndAlso 印刷定数_枠１積算() = 0 Then
            Return ""
        End If
        If 印刷変数_枠() = 2 AndAlso 印刷定数_枠２積算() = 0 Then
            Return ""
        End If

        If 印刷定数_基準枠() = 1 Then
            If 印刷変数_枠() = 1 Then
                res = recString
            ElseIf 印刷変数_枠() = 2 Then
                If Trim(rec_2.U040_A000_カウントID) <> "" OrElse rec_2.U040_A011_名称 <> "" OrElse rec_2.U040_I000_条件完了_経費明細_積上区分 Then
                    ' With the flag set, a frame-2 value equal to frame 1's is suppressed. For
                    ' example, coefficients 0.8 and 0.8 print in frame 1 and leave frame 2 blank.
                    If 枠1と枠2が異なる時のみ出力する AndAlso rec2String = recString Then
                        res = ""
                    Else
                        res = rec2String
                    End If
                Else
                    res = ""
                End If
            End If
        ElseIf 印刷定数_基準枠() = 2 Then
            If 印刷変数_枠() = 2 Then
                res = recString
            ElseIf 印刷変数_枠() = 1 Then
                If Trim(rec.U040_A000_カウントID) <> "" OrElse rec.U040_A011_名称 <> "" OrElse rec.U040_I000_条件完了_経費明細_積上区分 Then
                    If 枠1と枠2が異なる時のみ出力する AndAlso rec2String = recString Then
                        res = ""
                    Else
                        res = recString
                    End If
                Else
                    res = ""
                End If
            End If
        End If
        Return res
    End Function

    ''' <summary>
    ''' 枠１枠２のどちらの値を出力するか分岐 文字項目用
    ''' </summary>
    ''' <param name="recString">レコード1の入力されている値</param>
    ''' <param name="rec2String">レコード2の入力されている値</param>
    ''' <returns>説明の条件に沿った戻り値（必ず枠１枠２共通の文字同の比較で使用してください）</returns>
    Private Function 基準枠による分岐_文字(recString As String, rec2String As String) As String
        Dim res As String = ""
        If 印刷変数_枠() = 1 AndAlso 印刷定数_枠１積算() = 0 Then
            Return ""
        End If
        If 印刷変数_枠() = 2 AndAlso 印刷定数_枠２積算() = 0 Then
            Return ""
        End If

        If 印刷定数_基準枠() = 1 Then
            If 印刷変数_枠() = 1 Then
                res = recString
            ElseIf 印刷変数_枠() = 2 Then
                res = rec2String
            Else
                res = recString
            End If
        ElseIf 印刷定数_基準枠() = 2 Then
            If 印刷変数_枠() = 2 Then
                res = recString
            ElseIf 印刷変数_枠() = 1 Then
                res = recString
            Else
                res = recString
            End If
        End If
        Return res
    End Function

    ''' <summary>
    ''' Takes the code from ｺｰﾄﾞ_編集 or ｺｰﾄﾞ, and otherwise from the user ID. A frame whose count ID
    ''' is Nothing contributes "".
    ''' </summary>
    Private Function 明細コード_枠(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        Try
            Dim strWork As String = ""
            If Not rec.U040_A000_カウントID Is Nothing Then
                strWork = M900から値の取り出し(rec, "ｺｰﾄﾞ_編集", "ｺｰﾄﾞ")
                If strWork = "" Then
                    If Not String.IsNullOrEmpty(rec.U040_A004_ユーザーID) Then
                        ' User IDs starting with D, H, J or B are dropped, except a D ID on a
                        ' record with 区分 "B". So "H12" gives "", "D12" with 区分 B gives "D12" and
                        ' "X9" gives "X9".
                        If "DHJB".Contains(rec.U040_A004_ユーザーID.Substring(0, 1)) Then
                            If rec.U040_A006_区分 = "B" And rec.U040_A004_ユーザーID.Substring(0, 1) = "D" Then
                                strWork = rec.U040_A004_ユーザーID
                            End If
                        Else
                            strWork = rec.U040_A004_ユーザーID
                        End If
                    End If
                End If
            End If

            Dim str2Work As String = ""
            If Not rec_2.U040_A000_カウントID Is Nothing Then
                str2Work = M900から値の取り出し(rec_2, "ｺｰﾄﾞ_編集", "ｺｰﾄﾞ")
                If str2Work = "" Then
                    If Not String.IsNullOrEmpty(rec_2.U040_A004_ユーザーID) Then
                        If "DHJB".Contains(rec_2.U040_A004_ユーザーID.Substring(0, 1)) Then
                            If rec_2.U040_A006_区分 = "B" And rec_2.U040_A004_ユーザーID.Substring(0, 1) = "D" Then
                                str2Work = rec_2.U040_A004_ユーザーID
                            End If
                        Else
                            str2Work = rec_2.U040_A004_ユーザーID
                        End If
                    End If
                End If
            End If
            ' "直接工事費" is removed from whichever frame's text is chosen.
            strAtai = 基準枠による分岐_文字(strWork, str2Work).Replace("直接工事費", "")
            Return True
        Catch ex As Exception
            ' On an exception the caller's original value is passed back unchanged.
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    '----------
    ''' <summary>
    ''' コードの文字を取得する（指定区分の場合、指定区分のコード）
    ''' </summary>
    ''' <param name="strKubun">区分</param>
    ''' <param name="rec">レコード１</param>
    ''' <param name="rec_2">レコード２</param>
    ''' <param name="strValue">実際の値</param>
    ''' <param name="strAtai">戻り値</param>
    Private Function 明細コード_枠(strKubun As String, rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        Try
            Dim strWork As String = ""
            If Not rec.U040_A000_カウントID Is Nothing Then
                If strKubun = "" Then
                    strWork = getコード(rec)
                Else
                    If Not rec.U040_A000_カウントID Is Nothing AndAlso strKubun.Contains(rec.U040_A006_区分) Then
                        strWork = getコード(rec)
                    End If
                End If
            End If

            Dim str2Work As String = ""
            If Not rec_2.U040_A000_カウントID Is Nothing Then
                If strKubun = "" Then
                    str2Work = getコード(rec_2)
                Else
                    If Not rec_2.U040_A000_カウントID Is Nothing AndAlso strKubun.Contains(rec_2.U040_A006_区分) Then
                        str2Work = getコード(rec_2)
                    End If
                End If
            End If

            strAtai = 基準枠による分岐_文字(strWork, str2Work).Replace("直接工事費", "") 'Replaceは念のため
            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 係数の値を得る
    ''' </summary>
    ''' <param name="rec">枠1に対応するレコード</param>
    ''' <param name="rec_2">枠2に対応するレコード</param>
    ''' <param name="strAtai">戻り値</param>
    Private Function 係数_枠1_枠2(rec As Row_U000_U040, rec_2 As Row_U000_U040, ByRef strAtai As String) As Boolean
        Try
            Dim wrec As String = ""
            If rec.U040_C020_係数 <> 0 Then
                wrec = rec.U040_C020_係数
            End If
            Dim wrec_2 As String = ""
            If rec_2.U040_C020_係数 <> 0 Then
                wrec_2 = rec_2.U040_C020_係数
            End If

            strAtai = 基準枠による分岐_数値(wrec, wrec_2, rec, rec_2, True)
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Empty parameter text gives "". With no 区分 argument, the page comes from 資料_編集 and falls back
    ''' to 資料. With a 区分 argument, 資料 is a fallback only for records whose 区分 is in strKubun, and
    ''' other records use 資料_編集 alone.
    ''' </summary>
    Private Function get資料ページ(rec As H2Classes.Model.Row_U000_U040, strKubun As String, ByRef strAtai As String) As Boolean
        Try
            If Not String.IsNullOrEmpty(rec.U040_M900_M_予備2) Then
                If strKubun = "" Then
                    strAtai = M900から値の取り出し(rec, "資料_編集", "資料")
                Else
                    If strKubun.Contains(rec.U040_A006_区分) Then
                        strAtai = M900から値の取り出し(rec, "資料_編集", "資料")
                    Else
                        strAtai = M900から値の取り出し(rec, "資料_編集", "")
                    End If
                End If
            Else
                strAtai = ""
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


End Class
