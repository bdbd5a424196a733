' Lays out one page of a report on a FarPoint Spread sheet from a packed item string, and saves
' the workbook either through a save dialog or straight to a given path. dispPage first works out
' the page's row offset and row heights. It then walks each "[項目]" entry and places it at its
' template row and column, shifted by that offset, handling merges, per-type formats, colors and
' formulas. After that it hands the whole item list to the view model to place Excel formulas, and
' fills page numbers. Recalculation is switched off while cells are written and switched back on
' at the end, and the page and tab just drawn are kept in shared fields. Excel形式保存 rejects old
' Excel versions, skips the dialog for printer and PDF output, and otherwise asks for a path
' before calling Excel形式保存_sub.
Option Explicit On

Imports System.Collections.Generic
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports H2.Kihon
Imports SkClasses.WPF
Imports H2.Select

Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Model

Imports System.Windows.Media
Imports SkClasses.Common
Imports System.Drawing
Imports GrapeCity.Documents.Spreadsheet

Imports SkClasses.Common.SkLog
Imports System.Globalization
Imports FarPoint.Win.Spread.CellType
Imports System.ComponentModel.Design.ObjectSelectorEditor
Imports GrapeCity.Documents.Spreadsheet.Layouts
Imports H2Classes.Model.clsLog
Imports GrapeCity.Documents.Spreadsheet.PDF
Imports GrapeCity.Documents.Drawing.Codecs
Imports GrapeCity.Documents.Drawing
Imports System.Windows
Imports GrapeCity.Documents.Text
Imports GrapeCity.Documents.Spreadsheet.Functions
Imports GrapeCity.Spreadsheet.Win.ShapesLayer
Imports DocumentFormat.OpenXml.Drawing
Imports GrapeCity.Documents.Spreadsheet.Rendering
Imports DocumentFormat.OpenXml.Office2013.Excel
Imports GrapeCity.Documents.Excel
Imports GrapeCity.Spreadsheet.Win.FormViewLayer
Imports System.Diagnostics
Imports System.Web.Util
Imports System.Security.AccessControl
Partial Public Class h2_innsatu_ExecelOutPut
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when the page is drawn, or when it is the blank "空白" page, and False when an
    ''' overwrite comparison fails or any exception is caught. Data is written through by reference
    ''' for detail-merged selection items, and dic合計対象セル is handed on by reference to the formula
    ''' placement step. intRowOffset_連続 is added on top of the offset computed for the page.
    ''' </summary>
    Function dispPage(ByVal intPageNo As Integer,
                      ByVal intPage数 As Integer,
                      ByVal intTabindex As Integer,
                      ByVal strKomoku As String,
                      ByVal recTemplateProperty As TemplateProperty,
                      ByVal strPageHenkanData As String,
                      ByVal dicRowHeightData As Dictionary(Of Integer, Double), intPageCount As Integer, str帳票定義名 As String,
                      ByVal dicPageKomoku As Dictionary(Of Integer, String),
                      ByRef dic合計対象セル As Dictionary(Of String, String),
                      ByRef Data(,) As String,
                      ByVal bln偶数ページ挿入_する_２頁ごとの改頁 As Boolean, intRowOffset_連続 As Integer, str読込Path As String) As Boolean

        Try

            Dim clsCheck As New SkStringMath.SkStringMath
            Dim clsCalc As New SkStringMath.SkStringData


            ' clsDictionary is used only to read a decimal-places setting from _dic定数, with a
            ' default when the key is absent.
            Dim clsDictionary As New Dictionary
            Dim mySheetView As New SheetView
            Dim mySheetView_HenkanTable As New SheetView

            ' The conversion table always comes from the first sheet of FpSpread2, while the page
            ' is drawn on the FpSpread1 sheet selected by intTabindex.
            mySheetView_HenkanTable = FpSpread2.Sheets(0)
            mySheetView = FpSpread1.Sheets(intTabindex)
            ' Automatic calculation is off while cells are written one by one, so formulas are not
            ' recalculated after every write.
            mySheetView.AutoCalculation = False

            Dim strExtData As String = ""
            ' Text before "[表題属性]" is heading attribute data, kept in strExtData for the
            ' row-height and formula steps, and text after it is the item list. For example,
            ' "X[表題属性]Y" gives strExtData "X" and strKomoku "Y".
            If strKomoku.Contains("[表題属性]") Then
                strExtData = Split(strKomoku, "[表題属性]")(0)
                strKomoku = Split(strKomoku, "[表題属性]")(1)
            End If

            '該当頁のRowOffsetとマージン加算後のRowOffset   引数ByValのでこの関数内の加算のみ

            Dim intRowOffset As Integer = 0
            Dim intRowOffsetTate As Integer = 0
            Dim intRowOffset_Kaisyu As Integer = 0

            ' RowOffset計算 derives the three offsets from the template, page number and page count.
            ' Only intRowOffset is then shifted by intRowOffset_連続, and every sheet row written
            ' below is intRowOffset + RowTop - 1.
            RowOffset計算(recTemplateProperty, intPageNo, intPage数, intRowOffset, intRowOffsetTate, intRowOffset_Kaisyu)

            intRowOffset = intRowOffset + intRowOffset_連続

            ' Row heights are adjusted before the blank check, so even a "空白" page gets its
            ' heights.
            Dim intTatemonoGyo As Integer = 0
            行の高さ調整(recTemplateProperty, intPageNo, intPage数, intTatemonoGyo, mySheetView, intRowOffset, intRowOffsetTate, strExtData, False)

            If strKomoku.Contains("[表題属性]") Then
                strKomoku = Split(strKomoku, "[表題属性]")(1)
            End If

            ' Each "[項目]" segment describes one cell; empty or whitespace segments, such as those
            ' before a leading marker, are skipped in the loop.
            Dim strKomokuList = Split(strKomoku, "[項目]")

            ' A page whose item text is exactly "空白" is left with only its row heights and still
            ' counts as success.
            If strKomoku = "空白" Then
                Return True 'タブを新規追加してexit
            End If

            For Each strKomokuLine As String In strKomokuList
                If Not (String.IsNullOrWhiteSpace(strKomokuLine)) Then
                    Dim intRow As Integer
                    Dim intRowTop As Integer
                    Dim intCol As Integer
                    ' An entry is used only if Row, RowTop and Col all parse as integers;
                    ' otherwise it is skipped silently. RowTop and Col are one-based template
                    ' positions, so RowTop 3 and Col 2 on a page with offset 40 land on zero-based
                    ' sheet row 42, column 1. Row is used only as the index into Data and in the
                    ' single-row merge test.
                    If Integer.TryParse(clsCalc.PrmGet(strKomokuLine, "Row", "[;]"), intRow) AndAlso
                 Integer.TryParse(clsCalc.PrmGet(strKomokuLine, "RowTop", "[;]"), intRowTop) AndAlso
                 Integer.TryParse(clsCalc.PrmGet(strKomokuLine, "Col", "[;]"), intCol) Then


                        ' strValue starts as the entry's 値 and is what the type handling below
                        ' writes, after any selection-condition replacement.
                        Dim strValue As String = clsCalc.PrmGet(strKomokuLine, "値", "[;]")
                        '201026
                        If recTemplateProperty.帳票種類 = 2 Then
                            Dim strKeisiki = clsCalc.PrmGet(strKomokuLine, "Is選択条件", "[;]")
                            Dim strIsMeisai = clsCalc.PrmGet(strKomokuLine, "Is明細範囲結合", "[;]")
                            If strKeisiki = "True" Then
                                strValue = clsCalc.PrmGet(strKomokuLine, "条件計算式等", "[;]")
                                '改行コードのEnterの対応
                                strValue = strValue.Replace(vbCrLf, vbLf)
                                strValue = strValue.Replace(vbCr, vbLf)
                                If strIsMeisai = "True" Then
                                    Data(intRow - 1, intCol - 1) = strValue
                                End If

                            End If

                        End If

                        Dim blnMerge As Boolean = False

                        '結合セルの処理　（RowとColとの組み合わせで処理）

                        Dim strMergeRowTop = clsCalc.PrmGet(strKomokuLine, "MergeRowTop", "[;]")
                        Dim strMergeCol = clsCalc.PrmGet(strKomokuLine, "MergeCol", "[;]")
                        ' Merging happens only when both MergeRowTop and MergeCol are present and
                        ' numeric; they are the one-based bottom row and right column of the
                        ' block.
                        If strMergeRowTop.Length > 0 And strMergeCol.Length > 0 Then
                            Dim intMergeRow As Integer
                            Dim intMergeCol As Integer
                            If Integer.TryParse(strMergeRowTop, intMergeRow) AndAlso Integer.TryParse(strMergeCol, intMergeCol) Then
                                '既存の Merge Cell を解除する 

                                For Row As Integer = intRowOffset + intRowTop - 1 To intRowOffset + intMergeRow - 1

                                    For Col As Integer = intCol - 1 To (intMergeCol - 1)

                                        mySheetView.RemoveSpanCell(Row, Col)

                                    Next

                                Next

                                '上端Rowと左端Colのセルの結合処理
                                If (intMergeRow - intRowTop) >= 1 Then
                                    ' The example above gives a RowSpan of 5 - 3 + 1 = 3 anchored
                                    ' at row 42, column 1, and the anchor's outer border is
                                    ' redrawn.
                                    mySheetView.Cells(intRowOffset + intRowTop - 1, intCol - 1).RowSpan = intMergeRow - intRowTop + 1 '縦結合

                                    _H2_Insatu1.SetAncherCellBorder(mySheetView, mySheetView.Cells(intRowOffset + intRowTop - 1, intCol - 1))
                                    blnMerge = True '新たに結合されたか？
                                ElseIf (intMergeRow - intRow) = 0 Then
                                    '上下が同一行で、左右が複数スパンの場合はスパンを解除する
                                    Dim Row As Integer = intRowOffset + intRowTop - 1
                                    Dim Col As Integer = intCol - 1
                                    mySheetView.Cells(Row, Col).RowSpan = 1
                                    blnMerge = True
                                End If

                                ' MergeCol 4 with Col 2 gives a ColumnSpan of 3; a MergeCol equal
                                ' to Col leaves the column span untouched.
                                If (intMergeCol - intCol) >= 1 Then
                                    mySheetView.Cells(intRowOffset + intRowTop - 1, intCol - 1).ColumnSpan = intMergeCol - intCol + 1 '横結合
                                    blnMerge = True
                                End If
                                ' Whatever cell type the anchor had is replaced here, so a merged
                                ' anchor starts as wrapping multiline text before the
                                ' type-specific handling below runs.
                                Dim celltype As New TextCellType
                                celltype.Multiline = True '2024/05/30 項目の内容にて改行が実行されているが、Spread上、改行が反映されていないため、ここで明示してやっている
                                celltype.WordWrap = True '2024/05/30　 Pdfにすると、項目内容（テキスト）が折り返されれず、欄からはみ出してしまう
                                'この対処はWordWrap　となるが、現状（～2023/05/29までしている対処）でも影響はないはず
                                mySheetView.Cells(intRowOffset + intRowTop - 1, intCol - 1).CellType = celltype
                                '外枠罫線(随意)
                                _H2_Insatu1.SetAncherCellBorder(mySheetView, mySheetView.Cells(intRowOffset + intRowTop - 1, intCol - 1))
                            End If
                        End If

                        'レベル別指定項目
                        If Not blnMerge Then
                            ' Level-specific cells are merged by dispPage_KoshuBetsuLevel only
                            ' when no span was set above, the entry is flagged IsLevel, and the
                            ' template's "レベル指定セルのマージ" setting is not "しない".
                            If clsCalc.PrmGet(strKomokuLine, "IsLevel", "[;]") = "True" AndAlso clsCalc.PrmGet(recTemplateProperty.定義情報, "レベル指定セルのマージ") <> "しない" Then
                                _H2_Insatu1.dispPage_KoshuBetsuLevel(mySheetView, mySheetView_HenkanTable, intRowOffset, intRowTop - 1, intCol - 1, strKomokuLine)
                            End If
                            blnMerge = True
                        End If

                        '選択可能項目
                        Dim strKeisiki_2 = clsCalc.PrmGet(strKomokuLine, "Is選択条件", "[;]")
                        Dim strIsMeisai_2 = clsCalc.PrmGet(strKomokuLine, "Is明細範囲結合", "[;]")
                        ' Selection-condition entries are drawn by dispPage_SentakuJouken and then
                        ' receive the raw "条件計算式等" text, top-left aligned in a wrapping text cell.
                        ' They skip the type, color and formula handling of the other branch.
                        If strKeisiki_2 = "True" Then
                            Dim intTatemonoGyo2 As Integer = 0
                            Dim intTatemonoRetu2 As Integer = 0
                            _H2_Insatu1.dispPage_SentakuJouken(mySheetView, strKomokuLine, recTemplateProperty, intTatemonoGyo2, intTatemonoRetu2, intRowTop, intRowOffset)
                            Dim strKeisikiTukaiwake = clsCalc.PrmGet(strKomokuLine, "条件計算式等", "[;]")
                            Dim strKeisikiTukaiwake2 As String '加工後
                            strKeisikiTukaiwake2 = Replace(strValue, vbCr, vbCrLf) '改行
                            If strIsMeisai_2 = "True" Then
                                ' For detail-merged entries the target is the position held in
                                ' intTatemonoGyo2 and intTatemonoRetu2, still shifted by the page
                                ' offset; while either is zero nothing is written.
                                If intTatemonoGyo2 > 0 AndAlso intTatemonoRetu2 > 0 Then
                                    Dim ct2 As TextCellType = New TextCellType
                                    ct2.Multiline = True '2024/05/30 項目の内容にて改行が実行されているが、Spread上、改行が反映されていないため、ここで明示してやっている
                                    ct2.WordWrap = True '2024/05/30　 Pdfにすると、項目内容（テキスト）が折り返されれず、欄からはみ出してしまう
                                    'この対処はWordWrap　となるが、現状（～2023/05/29までしている対処）でも影響はないはず

                                    With mySheetView.Cells(intRowOffset + intTatemonoGyo2 - 1, intTatemonoRetu2 - 1)
                                        .CellType = ct2
                                        .VerticalAlignment = CellVerticalAlignment.Top
                                        .HorizontalAlignment = CellHorizontalAlignment.Left
                                        .Value = strKeisikiTukaiwake
                                    End With
                                End If
                            Else
                                ' Other selection entries go to their own RowTop and Col, and the
                                ' guard keeps a negative index from being used.
                                If intRowOffset + intRowTop - 1 >= 0 AndAlso intCol - 1 >= 0 Then
                                    Dim ct2 As TextCellType = New TextCellType
                                    ct2.Multiline = True '2024/05/30 項目の内容にて改行が実行されているが、Spread上、改行が反映されていないため、ここで明示してやっている
                                    ct2.WordWrap = True '2024/05/30　 Pdfにすると、項目内容（テキスト）が折り返されれず、欄からはみ出してしまう
                                    'この対処はWordWrap　となるが、現状（～2023/05/29までしている対処）でも影響はないはず

                                    With mySheetView.Cells(intRowOffset + intRowTop - 1, intCol - 1)
                                        .CellType = ct2
                                        .VerticalAlignment = CellVerticalAlignment.Top
                                        .HorizontalAlignment = CellHorizontalAlignment.Left
                                        .Value = strKeisikiTukaiwake
                                    End With
                                End If
                            End If
                            blnMerge = False
                        Else

                            ' 型 chooses the formatting below by its part before the first
                            ' underscore, so "日付文字型_X" takes the 日付文字型 case with "X" as its check
                            ' argument. When 型 is blank, names containing 名称 or 規格 fall back to
                            ' 文字型, and any other blank type ends in Case Else.
                            Dim strKomkuName1 As String = clsCalc.PrmGet(strKomokuLine, "型", "[;]")

                            Dim celltype As New TextCellType


                            ' intColumn holds the zero-based sheet row and intCellCol the
                            ' zero-based column for the rest of this entry.
                            Dim intColumn As Integer = intRowOffset + intRowTop - 1 '
                            Dim intCellCol As Integer = intCol - 1

                            Dim strItemName As String = clsCalc.PrmGet(strKomokuLine, "項目名", "[;]")

                            If String.IsNullOrWhiteSpace(strKomkuName1) AndAlso Not String.IsNullOrWhiteSpace(strItemName) Then
                                If strItemName.Contains("名称") OrElse
                                strItemName.Contains("規格") Then
                                    strKomkuName1 = "文字型"

                                End If

                            End If

                            '2023-10-05
                            '発注者エクセルに上書きの特殊な様式については、提出用のエクセル書き込み時に項目の比較を行う
                            '比較を行う項目は、名称・規格・単位・数量とする。
                            '元になる発注者から与えられたエクセル名称・規格・単位・数量　の項目名に含まれるもの
                            '数量は金額項目を含む
                            'ヘッダーの項目内容と、エクセルシートの項目内容が異なる場合はエラーメッセージを発出し、
                            '提出用エクセルシートへの計上は行わない
                            Dim TokushuYoushiki As String = clsCalc.PrmGet(recTemplateProperty.定義情報, "特殊な様式")
                            Dim KoumokuMei_uti As String = clsCalc.PrmGet(strKomokuLine, "項目名", "[;]")
                            ' In "発注者エクセルに上書き" mode only entries whose name contains 名称, 規格, 単位 or
                            ' 数量 are compared; other entries are written normally.
                            If TokushuYoushiki.Trim = "発注者エクセルに上書き" Then
                                Dim bln比較する As Boolean = False
                                Dim hikakuKoumoku() As String = Split("名称,規格,単位,数量", ",")
                                For Each hikakuKoumokuMei_uti In hikakuKoumoku
                                    Dim 対象項目名_uti As String = hikakuKoumokuMei_uti
                                    If Not String.IsNullOrWhiteSpace(strItemName) Then
                                        If KoumokuMei_uti.Contains(対象項目名_uti.Trim) Then
                                            bln比較する = True
                                            Exit For
                                        End If
                                    End If
                                Next
                                If bln比較する Then
                                    Dim Naiyaku_Excle_uti As String = ""
                                    Dim i As Integer = 0
                                    ' The heading is looked for in the target cell and up to six
                                    ' cells to its right, seven in all, stopping at the first
                                    ' non-blank one. For an entry named exactly 名称, numeric cells
                                    ' are passed over so that a number column in front of the name
                                    ' is not taken as its heading.
                                    Do
                                        Naiyaku_Excle_uti = mySheetView.Cells(intColumn, intCellCol + i).Value
                                        If Not (String.IsNullOrWhiteSpace(Naiyaku_Excle_uti)) Then
                                            If KoumokuMei_uti = "名称" AndAlso IsNumeric(Naiyaku_Excle_uti) Then
                                            Else
                                                Exit Do
                                            End If
                                        End If
                                        i = i + 1
                                    Loop While (i <= 6)
                                    ' When all seven cells are blank the entry is not written at
                                    ' all, and Continue For moves the outer loop on to the next
                                    ' entry.
                                    If String.IsNullOrWhiteSpace(Naiyaku_Excle_uti) Then Continue For

                                    ' Both texts are trimmed, widened and uppercased, "工事価格計" is
                                    ' treated as "工事価格", and anything containing スクラップ or 現場発生品
                                    ' becomes スクラップ. So a sheet cell "現場発生品" matches a system
                                    ' value "スクラップ材".
                                    Dim 項目Header_henkan_uti As String = StrConv(StrConv(Naiyaku_Excle_uti.Trim, VbStrConv.Wide), VbStrConv.Uppercase)
                                    Dim 項目Naiyo_henkan_uti As String = StrConv(StrConv(strValue.Trim, VbStrConv.Wide), VbStrConv.Uppercase)
                                    項目Naiyo_henkan_uti = clsCalc.skReplace(項目Naiyo_henkan_uti, "工事価格計", "工事価格")
                                    項目Header_henkan_uti = clsCalc.skReplace(項目Header_henkan_uti, "工事価格計", "工事価格")
                                    If 項目Naiyo_henkan_uti.Contains("スクラップ") Then 項目Naiyo_henkan_uti = "スクラップ"
                                    If 項目Naiyo_henkan_uti.Contains("現場発生品") Then 項目Naiyo_henkan_uti = "スクラップ"
                                    If 項目Header_henkan_uti.Contains("スクラップ") Then 項目Header_henkan_uti = "スクラップ"
                                    If 項目Header_henkan_uti.Contains("現場発生品") Then 項目Header_henkan_uti = "スクラップ"
                                    ' A match leaves the sheet cell as it was read and moves on to
                                    ' the next entry, so compared entries are never written in
                                    ' this mode. A mismatch shows both texts and the path read,
                                    ' sets H2_Insatu.gintEsc to 2 and abandons the page with
                                    ' False.
                                    If 項目Header_henkan_uti = 項目Naiyo_henkan_uti Then
                                        Continue For
                                    Else
                                        System.Windows.MessageBox.Show(
                                            "書き出し項目と、発注図書（内訳書）の項目が対応していません。" &
                                            "提出用エクセルファイルへの書き込みを中止しました。" & vbCrLf &
                                            "お手数をおかけいたしますが、お客様ご自身で積算結果の提出用エクセルシートへの転記をお願いいたします。" & vbCrLf & vbCrLf &
                                            "読み込んだ提出用内訳書:" & str読込Path & vbCrLf &
                                            "比較した項目名：内訳書[" & Naiyaku_Excle_uti & "]　　システム[" & strValue.Trim & "]"
                                            )
                                        H2_Insatu.gintEsc = 2 '2023-10-23
                                        Return False
                                    End If
                                End If
                            End If


                            Select Case Split(strKomkuName1, "_")(0)

                                Case "文字型"
                                    ' The cell's existing text type is reused so its template
                                    ' formatting is kept, with Multiline forced on when it already
                                    ' wraps. If the cell had a wrapping general type, a fresh
                                    ' multiline, wrapping text type is used; otherwise a plain new
                                    ' text type is used.
                                    Dim oldcelltype As TextCellType = TryCast(mySheetView.Cells(intColumn, intCellCol).CellType, TextCellType)
                                    Dim oldcelltype_General As GeneralCellType = TryCast(mySheetView.Cells(intColumn, intCellCol).CellType, GeneralCellType)
                                    If Not IsNothing(oldcelltype) Then
                                        If oldcelltype.WordWrap Then
                                            oldcelltype.Multiline = True '2024/05/30 項目の内容にて改行が実行されているが、Spread上、改行が反映されていないため、ここで明示してやっている
                                        End If
                                        celltype = CType(oldcelltype, TextCellType)
                                    End If

                                    If Not IsNothing(oldcelltype_General) Then
                                        If oldcelltype_General.WordWrap Then
                                            celltype.Multiline = True '2024/05/30 項目の内容にて改行が実行されているが、Spread上、改行が反映されていないため、ここで明示してやっている
                                            celltype.WordWrap = True '2024/05/30　 Pdfにすると、項目内容（テキスト）が折り返されれず、欄からはみ出してしまう
                                            'この対処はWordWrap　となるが、現状（～2023/05/29までしている対処）でも影響はないはず

                                        End If
                                    End If
                                    mySheetView.Cells(intColumn, intCellCol).CellType = celltype
                                    mySheetView.Cells(intColumn, intCellCol).Value = strValue '

                                Case "数値文字型"
                                    ' Numeric text is stored as text, right aligned, unwrapped and
                                    ' unindented, so it lines up like a number without being one.
                                    celltype.WordWrap = False
                                    mySheetView.Cells(intColumn, intCellCol).TextIndent = 0
                                    mySheetView.Cells(intColumn, intCellCol).HorizontalAlignment = CellHorizontalAlignment.Right
                                    mySheetView.Cells(intColumn, intCellCol).CellType = celltype
                                    mySheetView.Cells(intColumn, intCellCol).Value = strValue

                                Case "日付型" 'インボイス対応で追加（10/16）
                                    ' The value is first normalized by Date_Time. Only a result
                                    ' that IsDate accepts is stored as a DateTime in a date cell
                                    ' with a Japanese era format; any other result is written as
                                    ' text in the cell's existing type.
                                    strValue = clsCheck.Date_Time("日付型", strValue)
                                    If IsDate(strValue) Then
                                        Dim dt As DateTime = CDate(strValue)

                                        Dim celltype_3 As DateTimeCellType = New DateTimeCellType()
                                        celltype_3.UserDefinedFormat = "gg yy年M月d日"
                                        celltype_3.DropDownButton = True

                                        mySheetView.Cells(intColumn, intCellCol).CellType = celltype_3
                                        mySheetView.Cells(intColumn, intCellCol).Value = dt

                                        '↓一番外側のEndIfまでジャンプする
                                        Exit Select
                                    End If

                                    mySheetView.Cells(intColumn, intCellCol).Value = strValue

                                Case "日付文字型"
                                    ' With a suffix, the value is passed to 日付文字列 together with
                                    ' that suffix. Without one, text that parses as a date is
                                    ' rewritten in the era form "ggy年M月d日", using a ja-JP culture
                                    ' on the Japanese calendar, and stored in a plain text cell;
                                    ' text that does not parse is stored unchanged.
                                    If Split(strKomkuName1, "_").Count > 1 Then
                                        '2024/02/22 確認　
                                        '確認中のケースでは特段問題なさそうで、項目に対して日付としての"入力チェック"が行われている。
                                        Dim 確認 As String = Split(strKomkuName1, "_")(1)

                                        clsCalc.日付文字列(確認, strValue)
                                        mySheetView.Cells(intColumn, intCellCol).Value = strValue
                                    Else
                                        Dim d_date As DateTime
                                        Dim c As New CultureInfo("ja-JP")
                                        c.DateTimeFormat.Calendar = New JapaneseCalendar()
                                        If DateTime.TryParse(strValue, d_date) Then
                                            strValue = d_date.ToString("ggy年M月d日", c)
                                        End If
                                        mySheetView.Cells(intColumn, intCellCol).CellType = New TextCellType()
                                        mySheetView.Cells(intColumn, intCellCol).Value = strValue


                                    End If
                                    mySheetView.Cells(intColumn, intCellCol).Value = strValue


                                Case "数値型", "通貨型"
                                    'エクセルでは計算式にする項目として抽出
                                    If IsNumeric(strValue) Then
                                        Dim dcmValue As Decimal = CDec(strValue)

                                        Dim celltype_2 As New GeneralCellType
                                        Dim str通貨表示 As String = ""
                                        If Split(strKomkuName1, "_")(0) = "通貨型" Then
                                            str通貨表示 = "\\"
                                        End If
                                        ' The rounding rule passed to 数値項目_小数桁合わせ is picked from
                                        ' the item name. 表題 names containing 桁指定 use their own
                                        ' title rules, names containing 単価, 金額 or 計 use the amount
                                        ' rule, and everything else uses the quantity rule.
                                        Dim H2_Insatu_Kansu1 = New H2_Insatu_Kansu(_dic定数, 0, "") '定数などの数値を取得するときに使用する　
                                        Dim str定数小数桁数 As String

                                        strItemName = clsCalc.PrmGet(strKomokuLine, "項目名", "[;]")
                                        Dim recTemplateKomokuProperty As New TemplateKomokuProperty With {
                                            .項目名 = strItemName,
                                            .型 = Split(strKomkuName1, "_")(0)
                                            }

                                        If Not String.IsNullOrWhiteSpace(recTemplateKomokuProperty.項目名) AndAlso
                                            recTemplateKomokuProperty.項目名.StartsWith("表題") AndAlso
                                            recTemplateKomokuProperty.項目名.Contains("桁指定") Then
                                            If recTemplateKomokuProperty.項目名 = "表題合計_桁指定" Then
                                                strValue = H2_Insatu_Kansu1.数値項目_小数桁合わせ("表題合計_桁指定", strValue, recTemplateKomokuProperty)
                                            Else
                                                strValue = H2_Insatu_Kansu1.数値項目_小数桁合わせ("表題数量_桁指定", strValue, recTemplateKomokuProperty)
                                            End If
                                        ElseIf strItemName.Contains("単価") Or
                                            strItemName.Contains("金額") Or
                                            strItemName.Contains("計") Then
                                            strValue = H2_Insatu_Kansu1.数値項目_小数桁合わせ("金額", strValue, recTemplateKomokuProperty)
                                        Else

                                            strValue = H2_Insatu_Kansu1.数値項目_小数桁合わせ("数量", strValue, recTemplateKomokuProperty)

                                        End If

                                        ' A 書式 entry inside the "[区切]"-separated エクセル計算式 text
                                        ' overrides the display format outright.
                                        Dim strExcelKansiki As String = clsCalc.PrmGet(strKomokuLine, "エクセル計算式", "[;]")
                                        If Not String.IsNullOrWhiteSpace(strExcelKansiki) AndAlso Not String.IsNullOrWhiteSpace(clsCalc.PrmGet(strExcelKansiki, "書式", "[区切]")) Then
                                            celltype_2.FormatString = clsCalc.PrmGet(strExcelKansiki, "書式", "[区切]")
                                        Else
                                            ' Otherwise the format depends on whether the value
                                            ' before rounding has a decimal point. "表題合計", and
                                            ' names containing both 金額 and 計 (AndAlso binds
                                            ' tighter than OrElse), look up the 金額 digits. For
                                            ' example, 1234.5 with "金額欄小数桁" set to 2 gives
                                            ' "#,##0.##", while a missing or non-numeric setting
                                            ' becomes "0" and gives "#,##0". 通貨型 prefixes the
                                            ' format with an escaped backslash.
                                            If dcmValue.ToString.Contains(".") Then '小数点がある場合
                                                If strItemName = "表題合計" OrElse strItemName.Contains("金額") AndAlso strItemName.Contains("計") Then
                                                    strItemName = "金額"
                                                End If

                                                str定数小数桁数 = clsDictionary.ValueGet(_dic定数, strItemName & "欄小数桁", "0")
                                                If Not IsNumeric(str定数小数桁数) Then str定数小数桁数 = "0"      '（小数桁数が数値でない場合はエラーになってしまうのを防ぐため）
                                                Dim shosuketa_Format As String = New String("#"c, CInt(str定数小数桁数))
                                                If CInt(str定数小数桁数) = 0 Then
                                                    celltype_2.FormatString = str通貨表示 & "#,##0"
                                                Else
                                                    celltype_2.FormatString = str通貨表示 & "#,##0." & shosuketa_Format
                                                End If
                                            Else
                                                celltype_2.FormatString = str通貨表示 & "#,##0"
                                            End If
                                        End If

                                        ' The alignment is read before the cell type is swapped
                                        ' and written back afterwards, so the template's alignment
                                        ' stays on the number cell.
                                        Dim 水平位置 As Integer = mySheetView.Cells(intColumn, intCellCol).HorizontalAlignment
                                        Dim 垂直位置 As Integer = mySheetView.Cells(intColumn, intCellCol).VerticalAlignment

                                        '2023/10/12
                                        '画面プレビューは文字列として表示される
                                        '編集結果の Excel 出力では、セルの書式設定は数値と書式設定になるようにします。
                                        mySheetView.Cells(intColumn, intCellCol).CellType = celltype_2
                                        ' The rounded value is checked again: a numeric result is
                                        ' stored as a Decimal so Excel output holds a real number,
                                        ' and a text result is stored as text.
                                        If IsNumeric(strValue) Then
                                            dcmValue = CDec(strValue)
                                            mySheetView.Cells(intColumn, intCellCol).Value = dcmValue
                                        Else
                                            mySheetView.Cells(intColumn, intCellCol).Value = strValue
                                        End If

                                        mySheetView.Cells(intColumn, intCellCol).HorizontalAlignment = CType(水平位置, CellHorizontalAlignment)
                                        mySheetView.Cells(intColumn, intCellCol).VerticalAlignment = CType(垂直位置, CellVerticalAlignment)
                                    Else

                                        mySheetView.Cells(intColumn, intCellCol).Value = strValue
                                    End If

                                Case Else

                                    ' Untyped numeric text is stored as a Decimal. For other text,
                                    ' a leading apostrophe is dropped when a half-width or
                                    ' full-width space follows it, or when the rest is numeric. So
                                    ' "'123" becomes "123" and "' A" becomes " A", while "'A" is
                                    ' left as it is.
                                    If IsNumeric(strValue) Then

                                        mySheetView.Cells(intColumn, intCellCol).Value = CDec(strValue)
                                    Else
                                        '2023/10/13

                                        '文字列で、一文字めが半角か全角のスペース、アーポストロフィである場合は
                                        'テキストと半角スペース等?を取り除く
                                        If strValue.StartsWith("' ") OrElse
                                            strValue.StartsWith("'　") OrElse
                                            (strValue.Length > 1 AndAlso
                                            strValue.StartsWith("'") AndAlso
                                            IsNumeric(strValue.Substring(1))) Then

                                            strValue = strValue.Substring(1)
                                        End If


                                        mySheetView.Cells(intColumn, intCellCol).Value = strValue
                                    End If

                            End Select


                            ' Color and formula settings share the "[区切]"-separated エクセル計算式 value
                            ' with 書式. A color is applied fully opaque, and only when RGB_変数変換
                            ' reports success.
                            Dim str文字色 As String = clsCalc.PrmGet(clsCalc.PrmGet(strKomokuLine, "エクセル計算式", "[;]"), "文字色", "[区切]")
                            Dim str背景色 As String = clsCalc.PrmGet(clsCalc.PrmGet(strKomokuLine, "エクセル計算式", "[;]"), "背景色", "[区切]")
                            Dim str計算式 As String = clsCalc.PrmGet(clsCalc.PrmGet(strKomokuLine, "エクセル計算式", "[;]"), "計算式", "[区切]")
                            '2023/11/02
                            Dim myR As Integer = 0
                            Dim myG As Integer = 0
                            Dim myB As Integer = 0

                            If Not String.IsNullOrWhiteSpace(str文字色) Then '
                                If RGB_変数変換(str文字色, myR, myG, myB) Then
                                    mySheetView.Cells(intColumn, intCellCol).ForeColor = System.Drawing.Color.FromArgb(255, myR, myG, myB)
                                End If
                            End If
                            If Not String.IsNullOrWhiteSpace(str背景色) Then '
                                If RGB_変数変換(str背景色, myR, myG, myB) Then
                                    mySheetView.Cells(intColumn, intCellCol).BackColor = System.Drawing.Color.FromArgb(255, myR, myG, myB)
                                End If
                            End If
                            If Not String.IsNullOrWhiteSpace(str計算式) Then
                                Try

                                    ' Formulas are set only for reports whose definition name is
                                    ' blank or lacks "【計算式】". When Spread rejects a formula, a
                                    ' message shows the expected R[-1]C[-1] style, the value
                                    ' written above stays, and processing goes on.
                                    If String.IsNullOrWhiteSpace(str帳票定義名) OrElse
                                        Not str帳票定義名.Contains("【計算式】") Then
                                        '計算式の出力対象帳票を限定した
                                        mySheetView.Cells(intColumn, intCellCol).Formula = str計算式
                                    End If

                                Catch ex As Exception
                                    System.Windows.MessageBox.Show("指定された計算式が不正です。" & _
                                                    "　計算式は相対座標 R[-1]C[-1] のような形式で指定してください。" & _
                                                                              " 現在の設定→" & str計算式 & vbCrLf & ex.Message)
                                End Try
                            End If
                            blnMerge = False

                        End If

                    End If

                End If

            Next

            Trace.WriteLine(DateTime.Now.ToString("yy-MM-dd HH:mm:ss.fff") & "；Excel数式配置　開始")
            ' Once every entry is written, Excel数式配置_高速化 places the page's Excel formulas from the
            ' full item list, heading data and constants; the Trace lines time this step.
            _H2_Insatu_ViewModel1.Excel数式配置_高速化(dicPageKomoku, mySheetView, strKomokuList, dic合計対象セル, strExtData, recTemplateProperty, intPageNo, _dic定数)
            Trace.WriteLine(DateTime.Now.ToString("yy-MM-dd HH:mm:ss.fff") & "；Excel数式配置　終了")
            ' A second pass fills page numbers for detail-merged entries. Each non-empty page
            ' number goes to the cell given by its own Row and Col keys, shifted by the page
            ' offset, and is skipped when either key is not numeric.
            For Each strKomokuLine As String In strKomokuList
                If clsCalc.PrmGet(strKomokuLine, "Is明細範囲結合", "[;]") = "True" Then
                    Dim strSentakuJoukenPageNo As String = clsCalc.PrmGet(strKomokuLine, "選択条件ページ番号", "[;]")
                    Dim strSentakuJoukenPageNo_Naitei As String = clsCalc.PrmGet(strKomokuLine, "選択条件表内ページ番号", "[;]")
                    Dim インデックス_Row As Integer = -1
                    Dim インデックス_Col As Integer = -1
                    If strSentakuJoukenPageNo <> "" Then
                        If IsNumeric(clsCalc.PrmGet(strKomokuLine, "選択条件ページ番号Row", "[;]")) AndAlso
                        IsNumeric(clsCalc.PrmGet(strKomokuLine, "選択条件ページ番号Col", "[;]")) Then
                            インデックス_Row = CInt(clsCalc.PrmGet(strKomokuLine, "選択条件ページ番号Row", "[;]"))
                            インデックス_Col = CInt(clsCalc.PrmGet(strKomokuLine, "選択条件ページ番号Col", "[;]"))

                            mySheetView.Cells(intRowOffset + インデックス_Row - 1, インデックス_Col - 1).Value = strSentakuJoukenPageNo
                        End If

                    End If

                    If strSentakuJoukenPageNo_Naitei <> "" Then
                        If IsNumeric(clsCalc.PrmGet(strKomokuLine, "選択条件表内ページ番号Row", "[;]")) AndAlso
                        IsNumeric(clsCalc.PrmGet(strKomokuLine, "選択条件表内ページ番号Col", "[;]")) Then
                            インデックス_Row = CInt(clsCalc.PrmGet(strKomokuLine, "選択条件表内ページ番号Row", "[;]"))
                            インデックス_Col = CInt(clsCalc.PrmGet(strKomokuLine, "選択条件表内ページ番号Col", "[;]"))
                            mySheetView.Cells(intRowOffset + インデックス_Row - 1, インデックス_Col - 1).Value = strSentakuJoukenPageNo_Naitei
                        End If
                    End If
                End If
            Next
            ' The page and tab just drawn are kept in shared fields for later calls.
            _intPageNo_old = intPageNo
            _intTabindex_old = intTabindex

            ' Recalculation is switched back on here, after every cell and formula is in place.
            mySheetView.AutoCalculation = True
            Return True

        Catch ex As Exception

            'データベースへのログ追加
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            ' On any exception the message goes to the event log and the file log as a warning
            ' with id 1, and the page reports False.
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Opens a fixed workbook and sets its first sheet to print the cell range with rows and
    ''' columns 1 through 20 in landscape. It then saves a copy with "_1" added to the name, in
    ''' OOXML format.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        FpSpread1.OpenExcel("C:\Users\sampleuser\Documents\上水道管路整備測量設計業務(一次分)（Ｂブロック）.xlsx")
        Dim Pinfo As New PrintInfo
        Pinfo.ColEnd = 20
        Pinfo.ColStart = 1
        Pinfo.RowStart = 1
        Pinfo.RowEnd = 20
        Pinfo.PrintType = PrintType.CellRange
        Pinfo.Orientation = PrintOrientation.Landscape
        FpSpread1.Sheets(0).PrintInfo = Pinfo
        FpSpread1.SaveExcel("C:\Users\sampleuser\Documents\上水道管路整備測量設計業務(一次分)（Ｂブロック）_1.xlsx", FarPoint.Excel.ExcelSaveFlags.UseOOXMLFormat)
    End Sub

    ''' <summary>
    ''' Saves through the dialog in Excel mode, suggesting OutputFileName(".xlsx"); the path chosen
    ''' is not used afterwards.
    ''' </summary>
    Private Sub エクセル形式で保存_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim str保存先Path As String = ""
        Excel形式保存("Excel", OutputFileName(".xlsx"), str保存先Path, "")

    End Sub

    ''' <summary>
    ''' Returns True with str保存先Path set to the written file, or False with it cleared. Excel
    ''' versions below 12 are rejected before anything is saved.
    ''' </summary>
    Private Function Excel形式保存(ByVal strMode As String, ByVal str指定保存先Path As String, ByRef str保存先Path As String, ByVal str特殊な様式 As String) As Boolean

        Try
            If Global_Variable.Excel_Version < 12 Then
                System.Windows.MessageBox.Show("サポート対象外の旧バージョンのエクセルがインストールされています。xls形式には対応していません。")
                Return False
            End If

            ' Printer and PDF output write straight to the given path without showing a dialog.
            If strMode = "Printer" OrElse strMode = "PDF" Then

                If Excel形式保存_sub(str指定保存先Path, str特殊な様式) = True Then

                    str保存先Path = str指定保存先Path
                    Return True

                Else

                    str保存先Path = ""
                    Return False
                End If
            End If

            ' Other modes ask for the path first; if the dialog fails or is cancelled, the method
            ' returns False without saving.
            If ダイアログ表示_Save(strMode, str指定保存先Path, str保存先Path) = False Then
                str指定保存先Path = "" '指定された保存先パスは不正なので解除
                Return False
            End If

            If Excel形式保存_sub(str保存先Path, str特殊な様式) = True Then
                Return True
            Else
                str保存先Path = ""
                Return False
            End If

        Catch ex As Exception

            'データベースへのログ追加
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            ' Exceptions are logged as warnings and reported as False, leaving str保存先Path as it
            ' was at that point.
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try


    End Function

End Class
