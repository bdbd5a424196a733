' Writes formulas, number formats, font and fill colours and running sum formulas into one page of
' an Excel worksheet through a late-bound range object, which is why Option Strict is off. The
' vertical band is read from the template property's output range. Formula items are placed first.
' The sum-target dictionary may then be rebuilt from the page items, after which each item is
' formatted, and cells belonging to a summed field are recorded. Finally any pending sum formulas
' are written as relative R1C1 references. The ByRef dictionary carries recorded cells from one
' call to the next until a sum formula consumes them.
Option Strict Off
Imports System.Runtime.InteropServices.Marshal
Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.Common.EnumControl
Imports SkClasses.Common.Extensions
Imports SkClasses.Common.Extensions.DbData
Imports SkClasses.Common.Runtime.Mershal
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF
Imports SkClasses.WPF.Extensions
Imports SkClasses.WPF.SkGcSpread
Imports System.Windows
Imports H2Classes.Model.EnumControl
Imports H2Classes.Model.WORD
Imports H2Classes.Model.EXCEL
Imports H2Classes.ViewModel.Commons

Partial Public Class H2_Insatu_ViewModel
    Implements System.ComponentModel.INotifyPropertyChanged, System.IDisposable

    ''' <summary>
    ''' Returns True when every cell was written. On any exception it shows the formula being set at
    ''' that moment, if there was one, logs the message and returns False. Range is indexed as
    ''' Range(row, column), and each cell object taken from it is released after use.
    ''' </summary>
    Public Function Excel数式配置(ByVal dicPageKomoku As Dictionary(Of Integer, String), ByRef Range As Object, ByVal strKomokuTemplate As String, ByVal strTemplateTextArray As String(),
                              ByVal strKomokuArray As String(), ByRef dic合計対象セル As Dictionary(Of String, String), ByVal str表題属性 As String, ByVal recTemplateProperty As TemplateProperty,
                                  intRowPage As Integer, dic定数 As Dictionary(Of String, Object)) As Boolean

        ' Helper used to release every COM cell object taken from Range, so the Excel process is
        ' not held open by stray references.
        Dim mershal As New SkClasses.Common.Runtime.Mershal
        ' Holds the current cell. It lives outside the Try so the Finally block can release it
        ' even after a failure.
        Dim ra As Object = Nothing
        ' Set to an error message just before a formula is assigned and cleared right after. The
        ' Catch block therefore shows a message only when the formula assignment itself failed.
        Dim str計算式 As String = ""
        Try
            Dim Dictionary As New SkClasses.Common.Dictionary
            Dim st As New SkStringData

            '======================================
            '   明細部配置時の明細部出力範囲行指定がある場合
            '======================================

            Dim strOutputRange As String = recTemplateProperty.出力範囲1
            Dim intRowTop As Integer = 0
            Dim intRowBottom As Integer = 0
            Dim intColLeft As Integer = 0
            Dim intColRight As Integer = 0
            ' The output range must be an "A1:B2" style address. Without a ":" the (1) index
            ' throws, and the function returns False. Each half is passed with the variables for
            ' its column and row.
            Call ExcelColRowBunkatu(Split(strOutputRange, ":")(0), intColLeft, intRowTop)
            Call ExcelColRowBunkatu(Split(strOutputRange, ":")(1), intColRight, intRowBottom)

            ' PrmGet reads a named value out of a parameter string, here the heading attributes.
            Dim str定型受注ID As String = st.PrmGet(str表題属性, "A001_明細ID")

            ' The second output range is used only when it is set and either the detail ID is
            ' longer than three characters and starts with "B3" in any case (for example "b3x1"),
            ' or the page row is positive and the form kind is 1.
            If Not String.IsNullOrWhiteSpace(recTemplateProperty.出力範囲2) Then
                If ((str定型受注ID.Length > 3 AndAlso str定型受注ID.Substring(0, 2).ToUpper = "B3") OrElse
                      (Not intRowPage <= 0 AndAlso recTemplateProperty.帳票種類 = 1)) Then
                    strOutputRange = recTemplateProperty.出力範囲2
                    Call ExcelColRowBunkatu(Split(strOutputRange, ":")(0), intColLeft, intRowTop)
                    Call ExcelColRowBunkatu(Split(strOutputRange, ":")(1), intColRight, intRowBottom)
                End If
            End If
            '======================================
            '   項目数式配置
            '======================================
            If strKomokuTemplate.Contains("IsFormula=True") Then
                ' Runs only when the item template contains a formula item. Each template item is
                ' a "key=value" list joined by "[;]".
                For Each strTemplateKomoku In strTemplateTextArray
                    ' c holds the Row value and r holds the Col value, and formulas here are
                    ' placed at Range(c, r).
                    Dim c As Integer = st.PrmGet(strTemplateKomoku, "Row", "[;]")
                    Dim cT As Integer = st.PrmGet(strTemplateKomoku, "RowTop", "[;]")
                    Dim r As Integer = st.PrmGet(strTemplateKomoku, "Col", "[;]")

                    Dim st1 As String = st.PrmGet(strTemplateKomoku, "IsFormula", "[;]")
                    Dim st2 As String = st.PrmGet(strTemplateKomoku, "値", "[;]")
                    ' With form kind 2, items above the band's top are skipped. For every kind,
                    ' items below the band's bottom are skipped, so kind 2 writes only rows
                    ' intRowTop through intRowBottom.
                    If recTemplateProperty.帳票種類 = 2 AndAlso (cT < intRowTop) Then
                    Else
                        If (cT <= intRowBottom) Then '2024.9.11 Mod
                            If st1 = "True" Then
                                ' Escaped tokens are decoded, so a stored "[EQ]SUM(R[-3]C:R[-1]C)"
                                ' becomes "=SUM(R[-3]C:R[-1]C)".
                                st2 = st2.Replace("[EQ]", "=")
                                st2 = st2.Replace("[QUOT]", """")
                                st2 = st2.Replace("[COMMA]", ",")
                                ra = Range(c, r)
                                str計算式 = "計算式に誤りがあります。➡" & st2
                                ' The cell is reset to the General format (Japanese-locale name)
                                ' before the formula goes in, because a cell already formatted as
                                ' text would keep the formula as literal text.
                                ra.NumberFormatLocal = "G/標準"
                                ra.FormulaR1C1 = st2 'スペース対策
                                str計算式 = ""
                                Call mershal.ReleaseComObject(ra)   '2024.5.22
                            End If
                        End If
                    End If
                Next
            End If
            '======================================
            '   合計対象セルの取得　金額の合計
            '======================================
            Dim str合計対象項目座標 As String = ""
            ' A dictionary holding exactly one entry is treated as a request to rebuild the sum
            ' targets from the page items. Any other count is used as passed in.
            If dic合計対象セル.Count = 1 Then
                dic合計対象セル.Clear()
                Dim str明細部ID As String = ""

                ' Each page value has the form "attributes[表題属性]items joined by [項目]". The scan
                ' stops at the first value that lacks the separator, lacks a detail ID, or has a
                ' detail ID different from the first one. Only the leading run with one detail ID
                ' is read.
                For Each kvp As KeyValuePair(Of Integer, String) In dicPageKomoku
                    If Split(kvp.Value, "[表題属性]").Count = 1 Then
                        Exit For
                    End If
                    If (String.IsNullOrWhiteSpace(st.PrmGet(Split(kvp.Value, "[表題属性]")(0), "A001_明細ID"))) Then
                        Exit For
                    End If
                    If Not String.IsNullOrWhiteSpace(str明細部ID) Then
                        If st.PrmGet(Split(kvp.Value, "[表題属性]")(0), "A001_明細ID") <> str明細部ID Then
                            Exit For
                        End If
                    End If
                    str明細部ID = st.PrmGet(Split(kvp.Value, "[表題属性]")(0), "A001_明細ID")
                    ' The strKomokuTemplate parameter is reused as the loop variable, so its
                    ' passed-in value is overwritten here.
                    For Each strKomokuTemplate In Split(Split(kvp.Value, "[表題属性]")(1), "[項目]")
                        Dim strFieldName As String = st.PrmGet(strKomokuTemplate, "フィールド名", "[;]")
                        Dim strExcelkeisan As String = st.PrmGet(strKomokuTemplate, "エクセル計算式", "[;]")

                        Dim c As Integer = st.PrmGet(strKomokuTemplate, "Row", "[;]")
                        Dim cT As Integer = st.PrmGet(strKomokuTemplate, "RowTop", "[;]")
                        Dim r As Integer = st.PrmGet(strKomokuTemplate, "Col", "[;]")
                        ' The Excel-formula value is itself a list of sub-parameters joined by
                        ' "[区切]", such as 計算式, 文字色 and 背景色.
                        If Not String.IsNullOrWhiteSpace(st.PrmGet(strExcelkeisan, "計算式", "[区切]")) Then
                            Dim str項目計算式 As String = st.PrmGet(strExcelkeisan, "計算式", "[区切]")
                            If Not String.IsNullOrWhiteSpace(str項目計算式) Then
                                Dim str階層の深さ As String = st.PrmGet(str表題属性, "階層の深さ")
                                Dim str明細種別 As String = st.PrmGet(str表題属性, "明細種別")
                                Dim str親明細区分 As String = st.PrmGet(str表題属性, "親明細区分")
                                ' A formula starting with "合計" marks the cell that will receive a
                                ' sum. Its Row, RowTop and Col are saved as a coordinate string.
                                If str項目計算式.StartsWith("合計") Then
                                    '　対象金額の保存
                                    str合計対象項目座標 = "Row=" & c.ToString & "[;]RowTop=" & cT.ToString & "[;]Col=" & r.ToString
                                    If str項目計算式.IndexOf("合計(") > -1 AndAlso str項目計算式.IndexOf(")") > -1 Then
                                        ' For example, "合計(金額)" yields "金額". The key "金額_合計セル座標"
                                        ' gets the coordinates, and "金額" is added empty so that
                                        ' detail cells can be collected under it later.
                                        Dim str項目名 As String = Replace(str項目計算式, "合計(", "")
                                        str項目名 = Replace(str項目名, ")", "")
                                        str項目名 = Replace(str項目名, "=", "")
                                        Dictionary.ValueSet(dic合計対象セル, str項目名 & "_合計セル座標", str合計対象項目座標)
                                        If Not dic合計対象セル.ContainsKey(str項目名) Then
                                            Dictionary.ValueSet(dic合計対象セル, str項目名, "")
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                Next

            End If

            '   項目項目プロパティ設定
            '======================================
            '   項目項目プロパティ設定
            '======================================
            For Each strKomokuTemplate In strKomokuArray
                ' Second pass over the current page's items, applying formats, colours and
                ' formulas to each.
                Dim strFieldName As String = st.PrmGet(strKomokuTemplate, "フィールド名", "[;]")
                Dim strExcelkeisan As String = st.PrmGet(strKomokuTemplate, "エクセル計算式", "[;]")

                Dim c As Integer = st.PrmGet(strKomokuTemplate, "Row", "[;]")
                Dim cT As Integer = st.PrmGet(strKomokuTemplate, "RowTop", "[;]")
                Dim r As Integer = st.PrmGet(strKomokuTemplate, "Col", "[;]")
                ' Form kind 2 skips items whose RowTop lies outside the band on either side.
                If recTemplateProperty.帳票種類 = 2 AndAlso (cT < intRowTop OrElse cT > intRowBottom) Then
                Else
                    ' This pass addresses the cell by RowTop, not by Row as the formula pass does.
                    ra = Range(cT, r)
                    If Not String.IsNullOrWhiteSpace(st.PrmGet(strKomokuTemplate, "型", "[;]")) Then
                        ' The test is a substring search, so any type text that occurs inside "数値型
                        ' 通貨型" matches, not only the two whole words.
                        If "数値型 通貨型".Contains(st.PrmGet(strKomokuTemplate, "型", "[;]")) Then

                            Dim strKahei As String = ""
                            If st.PrmGet(strKomokuTemplate, "型", "[;]") = "通貨型" Then
                                ' The currency type gets a backslash prefix in the format string.
                                strKahei = "\"
                            End If
                            ' Only numeric cell values are formatted. A "." in the value's text
                            ' selects the decimal format.
                            If IsNumeric(ra.value) Then
                                If (ra.value.ToString.Contains(".")) Then
                                    Dim str項目名 As String = st.PrmGet(strKomokuTemplate, "項目名", "[;]")
                                    ' Heading totals and any name containing both 金額 and 計 share
                                    ' the 金額 decimal-places constant.
                                    If str項目名 = "表題合計" OrElse (str項目名.Contains("金額") AndAlso str項目名.Contains("計")) Then
                                        str項目名 = "金額"
                                    End If

                                    ' The decimal-place count comes from the constant
                                    ' "<name>欄小数桁", defaulting to "0". For example, "2" makes st3
                                    ' "##" and the format "#,##0.##" (with the backslash first for
                                    ' currency).
                                    Dim strKetasu As String = Dictionary.ValueGet(dic定数, str項目名 & "欄小数桁", "0")
                                    If Not IsNumeric(strKetasu) Then strKetasu = "0"

                                    ' A numeric but negative count makes this constructor throw,
                                    ' which ends the call with False.
                                    Dim st3 As String = New String(CType("#", Char), CType(CInt(strKetasu), Integer))

                                    If CInt(strKetasu) = 0 Then

                                        ra.NumberFormatLocal = strKahei & "#,##0"
                                    Else

                                        ra.NumberFormatLocal = strKahei & "#,##0." & st3
                                    End If
                                Else
                                    ra.NumberFormatLocal = strKahei & "#,##0"
                                End If
                            End If
                        End If
                    End If

                    ' The same escape tokens as in the formula pass are decoded before the
                    ' sub-parameters are read.
                    If Not String.IsNullOrWhiteSpace(strExcelkeisan) Then
                        strExcelkeisan = strExcelkeisan.Replace("[EQ]", "=")
                        strExcelkeisan = strExcelkeisan.Replace("[QUOT]", """")
                        strExcelkeisan = strExcelkeisan.Replace("[COMMA]", ",")

                        Dim intR As Integer = 0
                        Dim intG As Integer = 0
                        Dim intB As Integer = 0

                        If Not String.IsNullOrWhiteSpace(st.PrmGet(strExcelkeisan, "文字色", "[区切]")) Then
                            Dim str文字色 As String = st.PrmGet(strExcelkeisan, "文字色", "[区切]")
                            ' When RGB_変数変換 reports success, the three components go through RGB.
                            ' Otherwise a plain number is used directly as Excel's colour value,
                            ' and any other text leaves the colour unchanged.
                            If RGB_変数変換(str文字色, intR, intG, intB) = True Then
                                ra.Font.Color = RGB(intR, intG, intB)
                            ElseIf IsNumeric(str文字色) Then
                                ra.Font.Color = CType(str文字色, Integer)
                            End If

                        End If
                        ' The background colour follows the same rules as the font colour, reusing
                        ' the same component variables.
                        If Not String.IsNullOrWhiteSpace(st.PrmGet(strExcelkeisan, "背景色", "[区切]")) Then
                            Dim str背景色 As String = st.PrmGet(strExcelkeisan, "背景色", "[区切]")
                            If RGB_変数変換(str背景色, intR, intG, intB) = True Then
                                ra.Interior.Color = RGB(intR, intG, intB)
                            ElseIf IsNumeric(str背景色) Then
                                ra.Interior.Color = CType(str背景色, Integer)
                            End If
                        End If

                        If Not String.IsNullOrWhiteSpace(st.PrmGet(strExcelkeisan, "計算式", "[区切]")) Then
                            Dim str項目計算式 As String = st.PrmGet(strExcelkeisan, "計算式", "[区切]")
                            If Not String.IsNullOrWhiteSpace(str項目計算式) Then
                                Dim str階層の深さ As String = st.PrmGet(str表題属性, "階層の深さ")
                                Dim str明細種別 As String = st.PrmGet(str表題属性, "明細種別")
                                Dim str親明細区分 As String = st.PrmGet(str表題属性, "親明細区分")
                                ' Same sum-target recording as the rebuild pass, plus the "出力"
                                ' flag. Only this flag causes sum formulas to be written at the
                                ' end of this call.
                                If str項目計算式.StartsWith("合計") Then
                                    '　対象金額の保存
                                    str合計対象項目座標 = "Row=" & c.ToString & "[;]RowTop=" & cT.ToString & "[;]Col=" & r.ToString
                                    If str項目計算式.IndexOf("合計(") > -1 AndAlso str項目計算式.IndexOf(")") > -1 Then
                                        Dim str項目名 As String = Replace(str項目計算式, "合計(", "")
                                        str項目名 = Replace(str項目名, ")", "")
                                        str項目名 = Replace(str項目名, "=", "")
                                        Dictionary.ValueSet(dic合計対象セル, str項目名 & "_合計セル座標", str合計対象項目座標)
                                        If Not dic合計対象セル.ContainsKey(str項目名) Then
                                            Dictionary.ValueSet(dic合計対象セル, str項目名, "")
                                        End If
                                        Dictionary.ValueSet(dic合計対象セル, "出力", "対象")
                                    End If
                                Else
                                    ' "表題単位当り金額(expr)" becomes "=expr" with the last ")" removed.
                                    ' It is passed with the detail kind, parent class and depth,
                                    ' and the text left in the variable becomes the formula. An
                                    ' empty or non-numeric depth throws here.
                                    If str項目計算式.StartsWith("表題単位当り金額(") Then
                                        Dim str端数処理計算式 As String = "=" & Replace(str項目計算式, "表題単位当り金額(", "")
                                        If str端数処理計算式.LastIndexOf(")") > -1 Then
                                            str端数処理計算式 = str端数処理計算式.Substring(0, str端数処理計算式.LastIndexOf(")"))
                                        End If
                                        Call 端数処理計算式("算定単位当たり", str明細種別, str親明細区分, CType(str階層の深さ, Integer), str端数処理計算式)
                                        str項目計算式 = str端数処理計算式
                                    ElseIf str項目計算式.StartsWith("明細金額(") Then
                                        ' For example, "明細金額(RC[-2]*RC[-1])" becomes
                                        ' "=RC[-2]*RC[-1]" before the rounding rewrite.
                                        Dim str端数処理計算式 As String = "=" & Replace(str項目計算式, "明細金額(", "")
                                        If str端数処理計算式.LastIndexOf(")") > -1 Then
                                            str端数処理計算式 = str端数処理計算式.Substring(0, str端数処理計算式.LastIndexOf(")"))
                                        End If
                                        Call 端数処理計算式("明細金額", str明細種別, str親明細区分, CType(str階層の深さ, Integer), str端数処理計算式)
                                        str項目計算式 = str端数処理計算式
                                    End If
                                    str計算式 = "計算式に誤りがあります。➡" & str項目計算式
                                    ' A missing leading "=" is added, so "RC[-1]*2" is written as
                                    ' "=RC[-1]*2".
                                    If str項目計算式.Trim.Substring(0, 1) = "=" Then
                                        ra.FormulaR1C1 = str項目計算式     'スペース対策
                                    Else
                                        ra.FormulaR1C1 = "=" & str項目計算式     'スペース対策
                                    End If
                                    str計算式 = ""
                                End If
                            End If
                        End If
                    End If
                    ' Applied after any formula or numeric format, so a date-string type always
                    ' ends as text format "@". Only the part before the first "_" is compared.
                    If Split(st.PrmGet(strKomokuTemplate, "型", "[;]"), "_")(0) = "日付文字型" Then
                        ra.NumberFormatLocal = "@"
                    End If
                    ' Date type gets the Japanese era date format, again overriding earlier
                    ' formats.
                    If st.PrmGet(strKomokuTemplate, "型", "[;]") = "日付型" Then
                        ra.NumberFormatLocal = "ggge年M月d日"
                    End If

                    '   明細金額、金額、消費税の場合は、値を蓄積する
                    If dic合計対象セル.ContainsKey(strFieldName) Then
                        If Not String.IsNullOrWhiteSpace(dic合計対象セル(strFieldName)) Then
                            dic合計対象セル(strFieldName) = dic合計対象セル(strFieldName) & "[改行]"
                        End If
                        dic合計対象セル(strFieldName) = dic合計対象セル(strFieldName) & "Row=" & c.ToString & "[;]Col=" & r.ToString
                    End If

                    Call mershal.ReleaseComObject(ra)   '2024.5.22
                End If
            Next
            ' Sum formulas are emitted only when this call's items contained a "合計(...)" formula.
            If dic合計対象セル.ContainsKey("出力") Then
                If dic合計対象セル("出力") = "対象" Then
                    dic合計対象セル.Remove("出力")

                    ' The loop runs over a copy so that entries of the original can be blanked
                    ' inside it.
                    Dim dic As New Dictionary(Of String, String)   '   無限ループ防止のため暫定退避
                    Call Dictionary.dicCopy(dic, dic合計対象セル)

                    For Each kvp2 As KeyValuePair(Of String, String) In dic
                        If Not kvp2.Key.Contains("_合計セル座標") Then

                            ' Every field key is added together with its "_合計セル座標" key, so this
                            ' lookup finds a value.
                            str合計対象項目座標 = dic合計対象セル(kvp2.Key & "_合計セル座標")
                            Dim strPrams As String = kvp2.Value
                            Dim str合計計算式 As String = ""
                            ' An empty coordinate means this sum was already written, so the field
                            ' is skipped.
                            If Not String.IsNullOrWhiteSpace(str合計対象項目座標) Then
                                Dim Row As Integer = st.PrmGet(str合計対象項目座標, "Row", "[;]")
                                Dim RowTop As Integer = st.PrmGet(str合計対象項目座標, "RowTop", "[;]")
                                Dim Col As Integer = st.PrmGet(str合計対象項目座標, "Col", "[;]")
                                'マイナスの計算を行なう

                                Dim arrayStr明細部 As String() = Split(strPrams, "[改行]")
                                For Each str明細部 As String In arrayStr明細部

                                    If Not String.IsNullOrWhiteSpace(str明細部) Then
                                        ' The text starts with "=" and then joins one term per
                                        ' recorded cell with "+".
                                        If String.IsNullOrWhiteSpace(str合計計算式) Then
                                            str合計計算式 = "="
                                        Else
                                            str合計計算式 = str合計計算式 & "+"
                                        End If
                                        If IsNumeric(st.PrmGet(str明細部, "Row", "[;]")) Then
                                            ' Offsets are relative to the sum cell's Row and Col.
                                            ' With the sum at Row 20, Col 5 and cells at (10,5)
                                            ' and (11,6), the text is "=R[-10]+R[-9]C[1]". The
                                            ' column part is left out when the column matches.
                                            str合計計算式 = str合計計算式 &
                                                       "R[" & (CType(st.PrmGet(str明細部, "Row", "[;]"), Integer) - Row).ToString() & "]"

                                            If Not Col = CInt(st.PrmGet(str明細部, "Col", "[;]")) Then
                                                str合計計算式 = str合計計算式 &
                                                           "C[" & (CType(st.PrmGet(str明細部, "Col", "[;]"), Integer) - Col).ToString() & "]"
                                            End If
                                        End If
                                    End If
                                Next
                                ' The sum formula is placed at RowTop, while the offsets above
                                ' were taken from Row.
                                ra = Range(RowTop, Col)
                                str計算式 = "合計計算式 ➡" & str合計計算式
                                ra.FormulaR1C1 = str合計計算式
                                ' Both entries are blanked. Recording then starts afresh, and this
                                ' sum is not written again by later calls.
                                dic合計対象セル(kvp2.Key) = ""
                                dic合計対象セル(kvp2.Key & "_合計セル座標") = ""
                                str計算式 = ""
                                Call mershal.ReleaseComObject(ra)   '2024.5.22
                                strPrams = ""

                            End If
                        End If
                    Next

                End If
            End If

            Return True
        Catch ex As Exception
            ' A message box appears only when the failure occurred while a formula was being
            ' assigned.
            If Not String.IsNullOrWhiteSpace(str計算式) Then
                MessageBox.Show(str計算式)
            End If
            ' The same warning is written to both the event log and the file log.
            myEventlog.WriteEntry(ex.Message,
                                EventLogEntryType.Warning,
                                EventIdentifier.OtherError)
            myFilelog.Append(ex.Message,
                       EventLogEntryType.Warning,
                       EventIdentifier.OtherError)
            Return False
        Finally
            ' Releases whatever cell ra last referred to, on both the success and error paths.
            Call mershal.ReleaseComObject(ra)
        End Try
    End Function


End Class
