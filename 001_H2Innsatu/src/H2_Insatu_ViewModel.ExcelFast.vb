Imports SkClasses.Common.SkStringMath

''' <summary>
''' The FarPoint form of Excel数式配置 for the writer form (h2_innsatu_ExecelOutPut.dispPage, fast output): after the
''' items of a page are written into the output sheet, the item formulas of the エクセル計算式 (表題単位当り金額(…) and
''' 明細金額(…) with the rounding of 端数処理計算式, other formulas as given) go into their cells, and the 合計(項目) cells
''' get the sum of the collected detail cells, as Excel数式配置 does for the Excel book. Number formats and colours
''' were set by dispPage already. The page's first row on the sheet is the one dispPage writes it at (出力範囲1 pages
''' one under the other; for 帳票種類 1 the pages after the first in the rows of 出力範囲2).
''' </summary>
Partial Public Class H2_Insatu_ViewModel

    ''' <summary>
    ''' Returns True when every formula is written and False after any exception. dic合計対象セル carries
    ''' total fields and collected detail cells from one call to the next, so pages must be passed
    ''' in order with the same dictionary.
    ''' </summary>
    Public Function Excel数式配置_高速化(ByVal dicPageKomoku As Dictionary(Of Integer, String), ByRef sheet As FarPoint.Win.Spread.SheetView,
                                   ByVal strKomokuArray As String(), ByRef dic合計対象セル As Dictionary(Of String, String), ByVal str表題属性 As String,
                                   ByVal recTemplateProperty As TemplateProperty, ByVal intPageNo As Integer, ByVal dic定数 As Dictionary(Of String, Object)) As Boolean
        ' Holds the formula being written so the Catch block can show it; it is empty at every
        ' other point.
        Dim str計算式 As String = ""
        Try
            Dim Dictionary As New SkClasses.Common.Dictionary
            Dim st As New SkStringData

            ' The row offset is added only when a cell is written. Row values stored in dic合計対象セル
            ' stay template rows.
            Dim intRowOffset As Integer = ページ先頭行_高速化(recTemplateProperty, intPageNo, st)

            '合計対象セルの取得　金額の合計（Excel数式配置と同じく、1件だけのときに明細IDの続く先頭ページから作り直す）
            Dim str合計対象項目座標 As String = ""
            ' The dictionary is rebuilt only when it holds exactly one entry. The scan reads the
            ' leading run of page entries that share one A001_明細ID and stops at the first entry
            ' without [表題属性], without an ID, or with a different ID.
            If dic合計対象セル.Count = 1 Then
                dic合計対象セル.Clear()
                Dim str明細部ID As String = ""
                For Each kvp As KeyValuePair(Of Integer, String) In dicPageKomoku
                    If Split(kvp.Value, "[表題属性]").Count = 1 Then Exit For
                    Dim strID As String = st.PrmGet(Split(kvp.Value, "[表題属性]")(0), "A001_明細ID")
                    If String.IsNullOrWhiteSpace(strID) Then Exit For
                    If Not String.IsNullOrWhiteSpace(str明細部ID) AndAlso strID <> str明細部ID Then Exit For
                    str明細部ID = strID
                    For Each strKomoku As String In Split(Split(kvp.Value, "[表題属性]")(1), "[項目]")
                        Dim str項目計算式 As String = st.PrmGet(st.PrmGet(strKomoku, "エクセル計算式", "[;]"), "計算式", "[区切]")
                        ' Example: "合計(金額)" becomes 金額, with 金額_合計セル座標 holding its template
                        ' coordinates. No "出力" marker is set here, so these entries alone write no
                        ' totals.
                        If str項目計算式.StartsWith("合計(") AndAlso str項目計算式.IndexOf(")") > -1 Then
                            Dim str項目名 As String = Replace(Replace(Replace(str項目計算式, "合計(", ""), ")", ""), "=", "")
                            Dictionary.ValueSet(dic合計対象セル, str項目名 & "_合計セル座標", "Row=" & st.PrmGet(strKomoku, "Row", "[;]") & "[;]RowTop=" & st.PrmGet(strKomoku, "RowTop", "[;]") & "[;]Col=" & st.PrmGet(strKomoku, "Col", "[;]"))
                            If Not dic合計対象セル.ContainsKey(str項目名) Then Dictionary.ValueSet(dic合計対象セル, str項目名, "")
                        End If
                    Next
                Next
            End If

            '項目の計算式
            For Each strKomoku As String In strKomokuArray
                Dim intRow As Integer
                Dim intRowTop As Integer
                Dim intCol As Integer
                ' Items whose Row, RowTop or Col is not an integer are skipped whole and collect
                ' no detail cell.
                If Not (Integer.TryParse(st.PrmGet(strKomoku, "Row", "[;]"), intRow) AndAlso Integer.TryParse(st.PrmGet(strKomoku, "RowTop", "[;]"), intRowTop) AndAlso
                        Integer.TryParse(st.PrmGet(strKomoku, "Col", "[;]"), intCol)) Then Continue For
                ' Sheet indexes are 0-based and template coordinates are 1-based. With offset 40,
                ' RowTop 5 and Col 3, the cell is (44, 2). Negative rows and columns below 1 are
                ' skipped.
                If intRowOffset + intRowTop - 1 < 0 OrElse intCol < 1 Then Continue For
                Dim strFieldName As String = st.PrmGet(strKomoku, "フィールド名", "[;]")
                Dim str項目計算式 As String = st.PrmGet(st.PrmGet(strKomoku, "エクセル計算式", "[;]"), "計算式", "[区切]")
                str項目計算式 = str項目計算式.Replace("[EQ]", "=").Replace("[QUOT]", """").Replace("[COMMA]", ",")

                If Not String.IsNullOrWhiteSpace(str項目計算式) Then
                    ' A formula that starts with "合計" but lacks "合計(" or ")" is neither written
                    ' nor registered.
                    If str項目計算式.StartsWith("合計") Then
                        If str項目計算式.IndexOf("合計(") > -1 AndAlso str項目計算式.IndexOf(")") > -1 Then
                            Dim str項目名 As String = Replace(Replace(Replace(str項目計算式, "合計(", ""), ")", ""), "=", "")
                            ' Only totals found in this loop set the "出力" marker that writes the
                            ' sums below.
                            Dictionary.ValueSet(dic合計対象セル, str項目名 & "_合計セル座標", "Row=" & intRow & "[;]RowTop=" & intRowTop & "[;]Col=" & intCol)
                            If Not dic合計対象セル.ContainsKey(str項目名) Then Dictionary.ValueSet(dic合計対象セル, str項目名, "")
                            Dictionary.ValueSet(dic合計対象セル, "出力", "対象")
                        End If
                    Else
                        Dim str明細種別 As String = st.PrmGet(str表題属性, "明細種別")
                        Dim str親明細区分 As String = st.PrmGet(str表題属性, "親明細区分")
                        For Each strKind As String In {"表題単位当り金額(", "明細金額("}
                            If str項目計算式.StartsWith(strKind) Then
                                ' The wrapper and its last ")" are removed, so
                                ' "明細金額(RC[-1]*RC[-2])" becomes "=RC[-1]*RC[-2]", and the value
                                ' 端数処理計算式 leaves is written. 階層の深さ must parse as an integer;
                                ' otherwise the conversion throws before any message text is set,
                                ' and the failure is only logged.
                                Dim str端数処理計算式 As String = "=" & Replace(str項目計算式, strKind, "")
                                If str端数処理計算式.LastIndexOf(")") > -1 Then str端数処理計算式 = str端数処理計算式.Substring(0, str端数処理計算式.LastIndexOf(")"))
                                端数処理計算式(If(strKind = "明細金額(", "明細金額", "算定単位当たり"), str明細種別, str親明細区分, CType(st.PrmGet(str表題属性, "階層の深さ"), Integer), str端数処理計算式)
                                str項目計算式 = str端数処理計算式
                                Exit For
                            End If
                        Next
                        str計算式 = "計算式に誤りがあります。➡" & str項目計算式
                        ' "=" is prepended unless the trimmed text already starts with it. The
                        ' untrimmed text is what gets written.
                        sheet.Cells(intRowOffset + intRowTop - 1, intCol - 1).Formula = If(str項目計算式.Trim.StartsWith("="), str項目計算式, "=" & str項目計算式)
                        str計算式 = ""
                    End If
                End If

                '明細金額、金額、消費税の場合は、値の行を蓄積する
                If dic合計対象セル.ContainsKey(strFieldName) Then
                    ' Detail cells are joined with "[改行]" and recorded with template Row and Col,
                    ' even for items without a formula.
                    If Not String.IsNullOrWhiteSpace(dic合計対象セル(strFieldName)) Then dic合計対象セル(strFieldName) &= "[改行]"
                    dic合計対象セル(strFieldName) &= "Row=" & intRow & "[;]Col=" & intCol
                End If
            Next

            '合計セルの計算式（相対参照で明細セルを足す）
            If dic合計対象セル.ContainsKey("出力") AndAlso dic合計対象セル("出力") = "対象" Then
                ' The marker is removed before the copy so the loop below does not treat it as a
                ' field.
                dic合計対象セル.Remove("出力")
                Dim dic As New Dictionary(Of String, String)
                ' The loop writes into dic合計対象セル, so it enumerates this copy instead.
                Dictionary.dicCopy(dic, dic合計対象セル)
                For Each kvp2 As KeyValuePair(Of String, String) In dic
                    ' Coordinate keys, and fields that have no coordinate key, are skipped.
                    If kvp2.Key.Contains("_合計セル座標") OrElse Not dic合計対象セル.ContainsKey(kvp2.Key & "_合計セル座標") Then Continue For
                    str合計対象項目座標 = dic合計対象セル(kvp2.Key & "_合計セル座標")
                    If String.IsNullOrWhiteSpace(str合計対象項目座標) Then Continue For
                    Dim Row As Integer = CInt(st.PrmGet(str合計対象項目座標, "Row", "[;]"))
                    Dim RowTop As Integer = CInt(st.PrmGet(str合計対象項目座標, "RowTop", "[;]"))
                    Dim Col As Integer = CInt(st.PrmGet(str合計対象項目座標, "Col", "[;]"))
                    Dim str合計計算式 As String = ""
                    ' Offsets are taken against the total's Row and Col. Both are template
                    ' coordinates, so the page offset cancels out. Example: Row=10, Col=5 with
                    ' details Row=7[;]Col=5 and Row=8[;]Col=6 gives "=R[-3]+R[-2]C[1]".
                    For Each str明細部 As String In Split(kvp2.Value, "[改行]")
                        If String.IsNullOrWhiteSpace(str明細部) Then Continue For
                        str合計計算式 &= If(str合計計算式 = "", "=", "+")
                        If IsNumeric(st.PrmGet(str明細部, "Row", "[;]")) Then
                            str合計計算式 &= "R[" & (CInt(st.PrmGet(str明細部, "Row", "[;]")) - Row).ToString() & "]"
                            If Col <> CInt(st.PrmGet(str明細部, "Col", "[;]")) Then
                                str合計計算式 &= "C[" & (CInt(st.PrmGet(str明細部, "Col", "[;]")) - Col).ToString() & "]"
                            End If
                        End If
                    Next
                    str計算式 = "合計計算式 ➡" & str合計計算式
                    ' The total lands on its RowTop row. When no detail cells were collected, an
                    ' empty formula is written.
                    sheet.Cells(intRowOffset + RowTop - 1, Col - 1).Formula = str合計計算式
                    str計算式 = ""
                    ' The keys are kept with empty values, so the field keeps collecting on later
                    ' calls, and the Count = 1 rebuild does not run.
                    dic合計対象セル(kvp2.Key) = ""
                    dic合計対象セル(kvp2.Key & "_合計セル座標") = ""
                Next
            End If

            Return True
        Catch ex As Exception
            ' The message appears only when an exception interrupted a formula write.
            If Not String.IsNullOrWhiteSpace(str計算式) Then MessageBox.Show(str計算式)
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, EventIdentifier.OtherError)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, EventIdentifier.OtherError)
            Return False
        End Try
    End Function

    ''' <summary>First row (0-based) of page intPageNo on the writer's sheet, as the writer lays the pages out.</summary>
    Private Function ページ先頭行_高速化(recTemplateProperty As TemplateProperty, intPageNo As Integer, st As SkStringData) As Integer
        ' These receive the row parts as text from ExcelColRowBunkatu; strCol is discarded.
        Dim intS As String = ""
        Dim intE As String = ""
        Dim strCol As String = ""
        ' Report type 1 pages after the first are stacked in 出力範囲2 rows, starting at that range's
        ' top row.
        If recTemplateProperty.帳票種類 = 1 AndAlso intPageNo > 1 Then
            ' Appending ":" keeps index 1 valid when the range has no colon. The end row is then
            ' empty, and Val gives 0.
            ExcelColRowBunkatu(Split(recTemplateProperty.出力範囲2 & ":", ":")(0), strCol, intS)
            ExcelColRowBunkatu(Split(recTemplateProperty.出力範囲2 & ":", ":")(1), strCol, intE)
            ' Example: 出力範囲2 "A5:H20" and page 3 give 4 + 16 × 1 = 20; page 2 gives 4.
            Return CInt(Val(intS)) - 1 + (CInt(Val(intE)) - CInt(Val(intS)) + 1) * (intPageNo - 2)
        End If
        ExcelColRowBunkatu(Split(recTemplateProperty.出力範囲1 & ":", ":")(0), strCol, intS)
        ExcelColRowBunkatu(Split(recTemplateProperty.出力範囲1 & ":", ":")(1), strCol, intE)
        ' With a 施工パッケージ output condition, the page height runs from the start of 出力範囲1 to the end
        ' row of 出力範囲2.
        If recTemplateProperty.出力範囲2 <> "" AndAlso st.PrmGet(recTemplateProperty.定義情報, "出力範囲2の出力条件").Contains("施工パッケージ") AndAlso recTemplateProperty.帳票種類 <> 1 Then
            ExcelColRowBunkatu(Split(recTemplateProperty.出力範囲2 & ":", ":")(1), strCol, intE)
        End If
        ' Example: "A1:H40" and page 3 give 40 × 2 = 80. Page 1 always starts at row 0 here.
        Return (CInt(Val(intE)) - CInt(Val(intS)) + 1) * (intPageNo - 1)
    End Function

End Class
