' These members turn template items into report cells on a GcSpreadGrid, export the grid, and
' maintain the 任意登録項目 setting text. G2_SS_DispAtai works out each item's sheet row and column from
' its 座標, its section and the page record number, and appends a [;]-delimited description to a
' growing strKomoku string. G2_SS_CellKetugo sets cell spans from the same coordinates, or by
' scanning for a left border. G2_SS_ToExcel and gcSS_PDF save the grid. Image01_Setdata updates or
' adds one item in the [改行]-separated item list, and MergeBikouItems keeps 備考_表紙 in step with the
' note items named in _BikouItemNameAndTitleDictionary.
Imports SkClasses
Imports H2Classes.Model
Imports FarPoint.Win.Spread
Imports SkClasses.Common.SkStringMath
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Data
Imports H2Classes
Imports H2Classes.ViewModel.SK_H02_4_HyoYou_ViewModel
Imports H2Classes.Win
Imports System.ComponentModel
Imports System.Windows
Imports System.Runtime.CompilerServices
Imports System.IO
Imports H2.Kihon
Imports H2.Innsatu.GcSpreadShori

Imports H2.Innsatu.H2_Insatu_ViewModel.Direction
Imports H2Classes.Win.SKPDFViewer
Imports GrapeCity.Spreadsheet.Api
Imports SkClasses.When1

Imports GrapeCity.Windows.SpreadGrid.Excel
Imports if1 = FarPoint.Excel
Imports if2 = FarPoint.Win.Spread
Imports System.Runtime.InteropServices
Imports System.Windows.Threading
Imports GrapeCity.Windows.SpreadGrid.Input

Imports SkClasses.Win.SkGcSpread
Imports H2Classes.ViewModel
Imports System.Text.RegularExpressions

Partial Public Class H2_Insatu_ViewModel
    Implements INotifyPropertyChanged, IDisposable

    ''' <summary>
    ''' Writes nothing to the grid; its result is the text appended to strKomoku. That string is
    ''' only ever added to, so one string can collect many items, each introduced by [項目]. Returns
    ''' False only when an exception is caught, for example a non-numeric coordinate or a section
    ''' name too short for the digit it is expected to hold.
    ''' </summary>
    Public Function G2_SS_DispAtai(
             ByVal recTemplateKomokuProperty As TemplateKomokuProperty,
             ByVal intTop As Integer，
             ByVal intTopOffset As Integer，
             ByVal intPageDataNo As Integer，
             ByVal GcSpread1 As GcSpreadGrid，
             ByVal strAtai As String，
             ByVal intClear As Integer，
             ByRef strKomoku As String，
             dic定数 As Dictionary(Of String, Object)
             ) As Boolean

        Dim SS As New SkClasses.Common.SkStringMath.SkStringData
        Dim dic As New SkClasses.Common.Dictionary
        Dim intColNo As Integer = 0
        Dim intRowNo As Integer = 0
        Dim intMergeColNo As Integer = 0
        Dim intMergeRowNo As Integer = 0
        Dim strZahyo(1) As String


        Try

            ' An empty value with no clear request skips the item. The type 日付文字型_和暦年月日２ is the
            ' exception and is still processed when empty. Because this returns early, such
            ' skipped items also never receive the Is選択条件 marker below.
            If strAtai = "" And intClear = 0 And recTemplateKomokuProperty.型 <> "日付文字型_和暦年月日２" Then
                Return True
            End If

            ' 明細当行数 is the number of sheet rows one record occupies. When it is not numeric it
            ' falls back to 1, and the later CInt calls convert it back to a number.
            Dim strMeisaiTougyouSuu As String = recTemplateKomokuProperty.明細当行数
            If IsNumeric(strMeisaiTougyouSuu) = False Then
                strMeisaiTougyouSuu = 1
            End If

            ' 座標 is "col:row", or "col:row,col:row" for a start and end cell. Items whose 座標 has
            ' no colon get no cell fields, and only the 項目計算式 check further down applies to them.
            If recTemplateKomokuProperty.座標.Contains(":") Then
                If recTemplateKomokuProperty.座標.Contains(",") Then
                    strZahyo(0) = Split(recTemplateKomokuProperty.座標, ",")(0)
                    strZahyo(1) = Split(recTemplateKomokuProperty.座標, ",")(1)
                Else
                    strZahyo(0) = recTemplateKomokuProperty.座標
                    strZahyo(1) = ""
                End If

                ' Each field ends with [;], and a new item is separated from the previous one by
                ' [項目].
                If strKomoku <> "" Then strKomoku = strKomoku & "[項目]"
                strKomoku = strKomoku & "項目名=" & recTemplateKomokuProperty.項目名 & "[;]"

                If strZahyo(0).Contains(":") Then
                    intColNo = CInt(Split(strZahyo(0), ":")(0))
                    ' Turns the template row into a sheet row. For example, 座標 "3:12" with
                    ' intTopOffset 5, intTop 40, intPageDataNo 3 and 明細当行数 2 gives 12-4=8, then
                    ' +39=47, then +2*2=51, so Col=3 and Row=51.
                    intRowNo = CDbl(Split(strZahyo(0), ":")(1)) - (intTopOffset - 1)
                    intRowNo = intRowNo + (intTop - 1)
                    intRowNo = intRowNo + (intPageDataNo - 1) * CInt(strMeisaiTougyouSuu) '明細の繰り返し数を反映

                    Dim intHyoudaiMeisaigyousuu As Integer = dic.ValueGet(dic定数, "表題明細行数", 0)

                    ' For a section such as "表題明細2", the character at index 4 ("2") says how many
                    ' record heights to move up. One record height is then added back, so with
                    ' 明細当行数 2 the net change is -4+2 = -2.
                    If recTemplateKomokuProperty.セクション.Contains("表題明細") = True Then
                        intRowNo = intRowNo - CInt(strMeisaiTougyouSuu) * CInt(recTemplateKomokuProperty.セクション.Substring(4, 1))
                        intRowNo = intRowNo + CInt(strMeisaiTougyouSuu) * 1
                    End If

                    ' Only a section named exactly 明細 is shifted up by the 表題明細行数 header-detail
                    ' rows taken from dic定数.
                    If recTemplateKomokuProperty.セクション = "明細" Then
                        intRowNo = intRowNo - CInt(strMeisaiTougyouSuu) * intHyoudaiMeisaigyousuu
                    End If

                    ' For a section such as "表末1", the character at index 2 gives a record count.
                    ' The row moves up by that many record heights, and also by the header-detail
                    ' rows.
                    If recTemplateKomokuProperty.セクション.Contains("表末") = True Then
                        intRowNo = intRowNo - CInt(strMeisaiTougyouSuu) * CInt(recTemplateKomokuProperty.セクション.Substring(2, 1))
                        intRowNo = intRowNo - CInt(strMeisaiTougyouSuu) * intHyoudaiMeisaigyousuu
                    End If

                    strKomoku = strKomoku & "フィールド名=" & recTemplateKomokuProperty.フィールド名 & "[;]"
                    strKomoku = strKomoku & "Col=" & intColNo & "[;]"
                    strKomoku = strKomoku & "Row=" & intRowNo & "[;]"
                    ' RowTop is the row counted from intTop starting at 1. In the example above it
                    ' is 51-40+1 = 12.
                    strKomoku = strKomoku & "RowTop=" & intRowNo - intTop + 1 & "[;]"
                    strKomoku = strKomoku & "型=" & recTemplateKomokuProperty.型 & "[;]"
                    strKomoku = strKomoku & "エクセル計算式=" & recTemplateKomokuProperty.エクセル計算式 & "[;]"
                    strKomoku = strKomoku & "ページ内レコード番号=" & CStr(intPageDataNo) & "[;]"

                End If

                ' strZahyo(1) is empty when 座標 has no comma, so no Merge fields are written. The
                ' end row gets the same base arithmetic and the 表末 digit shift, but not the 表題明細
                ' or 表題明細行数 shifts applied to the start row.
                If strZahyo(1).Contains(":") Then
                    intMergeColNo = CInt(Split(strZahyo(1), ":")(0))
                    intMergeRowNo = CDbl(Split(strZahyo(1), ":")(1)) - (intTopOffset - 1)
                    intMergeRowNo = intMergeRowNo + (intTop - 1)
                    intMergeRowNo = intMergeRowNo + (intPageDataNo - 1) * CInt(strMeisaiTougyouSuu)

                    If recTemplateKomokuProperty.セクション.Contains("表末") = True Then
                        intMergeRowNo = intMergeRowNo - CInt(strMeisaiTougyouSuu) * CInt(recTemplateKomokuProperty.セクション.Substring(2, 1))
                    End If

                    strKomoku = strKomoku & "MergeCol=" & intMergeColNo & "[;]"
                    strKomoku = strKomoku & "MergeRow=" & intMergeRowNo & "[;]"
                    strKomoku = strKomoku & "MergeRowTop=" & intMergeRowNo - intTop + 1 & "[;]"
                End If

                'SS反映時の追加処理
                Dim strLevel As String = recTemplateKomokuProperty.出力条件
                Dim intLevel As Integer

                ' Matches 出力条件 values such as "レベル2" or "レベル1_3". When an underscore splits the
                ' rest into two parts, the second part is used ("1_3" gives 3). Narrow conversion
                ' lets full-width digits parse, and only a parsable number adds IsLevel=True.
                If Regex.IsMatch(strLevel.Trim, "レベル\d{1}") = True Then
                    strLevel = strLevel.Replace("レベル", "")
                    Dim strShouhinLevel As String = strLevel
                    If Split(strLevel, "_").Count = 2 Then
                        strShouhinLevel = Split(strLevel, "_")(1)
                    End If

                    If Integer.TryParse(StrConv(strShouhinLevel, VbStrConv.Narrow), intLevel) = True Then
                        strKomoku = strKomoku & "IsLevel=True[;]"
                    End If
                End If

                ' 値 is written last and has no trailing [;].
                strKomoku = strKomoku & "値=" & strAtai
            End If

            '追加欄に「標準_選択条件一覧文字列」「標準_積算地区単価計算式文字列」「標準_PDF条件詳細文字列」が含まれている場合の処理を追記
            If recTemplateKomokuProperty.項目計算式.Contains("標準_選択条件一覧文字列") Or
               recTemplateKomokuProperty.項目計算式.Contains("標準_積算地区単価計算式文字列") Or
               recTemplateKomokuProperty.項目計算式.Contains("標準_PDF条件詳細文字列") Then

                ' This marker starts with [;] and is appended even when the 座標 block above added
                ' nothing for this item.
                strKomoku = strKomoku & "[;]Is選択条件=True"
                Return True
            End If

        Catch ex As Exception
            ' strKomoku is ByRef and is appended to step by step, so on failure it may already
            ' contain part of this item's description.
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' The loop counts from intCol in the direction given by intDir. It returns the first column
    ''' from intCol in that direction whose cell has a left border, or intCol when none is found or
    ''' on error.
    ''' </summary>
    Public Function G2_SS_CellBorderDetection(ByVal gcsp As GrapeCity.Windows.SpreadGrid.GcSpreadGrid，ByRef intRow As Integer，ByRef intCol As Integer，ByRef intDir As Direction) As Integer

        Try
            Dim intColSearchEnd As Integer
            Dim intStep As Integer = 1
            ' For any direction other than Left or Right, the end stays 0 with step +1. The loop
            ' then runs only when intCol is 0, and otherwise intCol is returned unchanged.
            Select Case intDir
                Case Direction.Left
                    intColSearchEnd = 0
                    intStep = -1
                Case Direction.Right
                    intColSearchEnd = gcsp.ColumnCount - 1
            End Select

            ' The start column itself is tested first, so a left border on intCol returns intCol.
            For ii As Integer = intCol To intColSearchEnd Step intStep
                If gcsp(intRow, ii).BorderLeft IsNot Nothing Then
                    Return ii
                End If
            Next

            Return intCol

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return intCol
        End Try

    End Function


    ''' <summary>
    ''' Sets ColumnSpan and RowSpan on the cell at intRow, intCol. When strZahyo holds an end
    ''' coordinate, the spans come from it; otherwise, for level items, the span is found from cell
    ''' borders. Returns False only when an exception is caught and logged.
    ''' </summary>
    Private Function G2_SS_CellKetugo(ByVal intRow As Integer，
                                      ByVal intCol As Integer，
                                      ByVal strZahyo() As String，
                                      recTemplateKomokuProperty As TemplateKomokuProperty，
                              ByRef gcSS As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
                              ) As Boolean

        Try
            ' Spans are end minus start plus one. For example, "2:5" to "4:6" gives ColumnSpan 3
            ' and RowSpan 2.
            If strZahyo.Count > 1 Then
                    ' A reversed range only shows a message, and the span assignments below still
                    ' run with the computed values.
                    If CDbl(Split(strZahyo(1), ":")(0)) - CDbl(Split(strZahyo(0), ":")(0)) + 1 < 1 Or CDbl(Split(strZahyo(1), ":")(1)) - CDbl(Split(strZahyo(0), ":")(1)) + 1 < 1 Then
                        MessageBox.Show("座標の指定が正しくありません→" & recTemplateKomokuProperty.フィールド名 & "  座標:" & recTemplateKomokuProperty.座標)
                    End If
                gcSS(intRow, intCol).ColumnSpan = CDbl(Split(strZahyo(1), ":")(0)) - CDbl(Split(strZahyo(0), ":")(0)) + 1
                    gcSS(intRow, intCol).RowSpan = CDbl(Split(strZahyo(1), ":")(1)) - CDbl(Split(strZahyo(0), ":")(1)) + 1
                    Return True
                End If

            'strレベル01、strレベル234結合対応
            If recTemplateKomokuProperty.出力条件.Contains("レベル") Then
                Select Case True
                    Case Else
                        For ii As Integer = intCol To gcSS.ColumnCount - 1
                            If gcSS.Cells(intRow, ii).BorderLeft IsNot Nothing Then
                                If ii - intCol < 1 Then
                                    gcSS(intRow, intCol).ColumnSpan = 1
                                Else
                                    gcSS(intRow, intCol).ColumnSpan = ii - intCol
                                End If
                                Exit Select
                            End If
                        Next
                End Select
            End If
        ' True is also returned when no span was changed.
        Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Only paths containing .xlsx, compared ignoring case, are saved as Xlsx; any other path is
    ''' saved as Xls. Every failure shows the file-in-use message.
    ''' </summary>
    Public Function G2_SS_ToExcel(ByVal GcSp As GrapeCity.Windows.SpreadGrid.GcSpreadGrid，
                            ByVal strWorkExeclFileFullPath As String) As Boolean
        Try
            Dim SpreadSave As New GrapeCity.Windows.SpreadGrid.ExcelSaveSettings
            If strWorkExeclFileFullPath.IndexOf(".xlsx", StringComparison.OrdinalIgnoreCase) >= 0 Then
                SpreadSave.FileFormat = GrapeCity.Windows.SpreadGrid.ExcelFileFormat.Xlsx
            Else
                SpreadSave.FileFormat = GrapeCity.Windows.SpreadGrid.ExcelFileFormat.Xls
            End If
            GcSp.SaveExcel(strWorkExeclFileFullPath, SpreadSave)
            Return True
        Catch ex As Exception
            MessageBox.Show("保存対象のエクセルが使用中の可能性があります。保存できません。⇒" & strWorkExeclFileFullPath)
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Saves the grid as a PDF, through a dialog when the folder or the name is empty, or otherwise
    ''' straight to strPath\strFileName. On success the chosen folder and name are written back into
    ''' the ByRef arguments, so a later call with them skips the dialog. Returns False when the
    ''' dialog is cancelled or an error occurs.
    ''' </summary>
    Public Function gcSS_PDF(ByVal gcSS As GrapeCity.Windows.SpreadGrid.GcSpreadGrid，ByRef strFileName As String，ByRef strPath As String) As Boolean
        Try

            Dim sfdPDFsave As New Microsoft.Win32.SaveFileDialog
            sfdPDFsave.Filter = "PDFファイル (*.PDF)|*.PDF|すべてのファイル (*.*)|*.*"
            ' When the name is empty the dialog suggests 新しいファイル.pdf. A fixed starting folder, and
            ' the given name, are set only when the path is empty; with a path but no name the
            ' path is not used.
            If strPath = "" Or strFileName = "" Then

                If strFileName = "" Then sfdPDFsave.FileName = "新しいファイル.pdf"
                If strPath = "" Then
                    sfdPDFsave.InitialDirectory = "C:\w"
                    If strFileName <> "" Then sfdPDFsave.FileName = strFileName
                End If

                If Not sfdPDFsave.ShowDialog().GetValueOrDefault() Then Return False

            Else
                sfdPDFsave.FileName = strPath & "\" & strFileName
                ' No dialog is shown in this branch; OpenFile below opens the combined path
                ' directly.
                sfdPDFsave.OverwritePrompt = False
            End If


            ' The Using block closes the stream after SavePdf has written to it.
            Using strm As Stream = sfdPDFsave.OpenFile()
                ' 必要に応じてファイルに書き込む
                sfdPDFsave.Filter.EndsWith(".pdf")
                ' The output has no row or column headers and no gridlines, header and footer
                ' margins of 10, A4 rotated paper and automatic orientation.
                Dim prt As New GrapeCity.Windows.SpreadGrid.PrintPdfSettings()
                prt.PrintRowHeader = GrapeCity.Windows.SpreadGrid.PrintHeader.Hide
                prt.PrintColumnHeader = GrapeCity.Windows.SpreadGrid.PrintHeader.Hide
                prt.ShowGridline = False
                prt.HeaderMargin = 10
                prt.FooterMargin = 10
                prt.PageOrientation = GrapeCity.Windows.SpreadGrid.PrintPageOrientation.Auto

                '用紙サイズの設定
                Dim ps As New GrapeCity.Windows.SpreadGrid.PaperSize
                ps.Kind = System.Drawing.Printing.PaperKind.A4Rotated
                prt.PaperSize = ps

                gcSS.SavePdf(strm, prt)

            End Using

            ' Splits the final path back into folder and name. For example, "D:\out\rep\a.pdf"
            ' gives strPath "D:\out\rep" and strFileName "a.pdf".
            Dim strFiles As String() = Split(sfdPDFsave.FileName, "\")
            strPath = strFiles(0)
            For ii As Integer = 1 To strFiles.Count - 2
                strPath = strPath & "\" & strFiles(ii)
            Next
            strFileName = strFiles(strFiles.Count - 1)

            Return True

        Catch ex As Exception
            MessageBox.Show("保存失敗：" & ex.Message)
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Sets the value of the item named strKomokumei inside _dic設定値("任意登録項目"), adding the item when
    ''' it is not found. It then applies the 備考 merge rules and writes the rebuilt list back into
    ''' the dictionary.
    ''' </summary>
    Public Sub Image01_Setdata(ByVal strValue As String，ByVal strKomokumei As String， _
                                ByRef _dic設定値 As Dictionary(Of String， Object))

        Try
            Dim SS As New SkClasses.Common.SkStringMath.SkStringData

            ' Only a [改行] directly before フィールド名 is marked as an item boundary, so a [改行] inside a
            ' value, such as multi-line 備考 text, stays within its item.
            Dim strKoumoku As String = Replace(_dic設定値.Item("任意登録項目"), "[改行]フィールド名", "[[改行]]フィールド名", 1, -1, vbBinaryCompare)
            Dim strarKoumoku() As String = Split(strKoumoku, "[[改行]]")

            Dim Masterstr() As String = Split(strKoumoku, "[[改行]]")
            Dim intControlSuu As Integer = 0
            Dim kk As Integer = 0

            ' The incoming value is keyword-converted before it is stored or merged.
            strValue = SS.KeywordHenkanToWord(strValue)  '旧「キーワード」を排除、変換する
            ' Items are matched by 項目名, ignoring case and outer spaces. Every item scanned that
            ' has no 項目名 gets its フィールド名 written in as 項目名, so later lookups find it by name.
            For kk = 0 To strarKoumoku.Count - 1
                Dim str項目名 As String = SS.PrmGet(strarKoumoku(kk)， "項目名")
                If str項目名 = "" Then
                    str項目名 = SS.PrmGet(strarKoumoku(kk)， "フィールド名")
                    strarKoumoku(kk) = SS.PrmSet(strarKoumoku(kk)， "項目名=" & str項目名)
                End If
                If Trim(LCase(str項目名)) = Trim(LCase(strKomokumei)) Then
                    ' Only datetime-typed items whose value is not already a date are converted,
                    ' and only 事業年度 among them.
                    If SS.PrmGet(strarKoumoku(kk)， "タイプ") = "datetime" AndAlso Not IsDate(strValue) Then
                        Dim strフィールド名 As String = SS.PrmGet(strarKoumoku(kk)， "フィールド名")
                        Select Case strフィールド名
                            Case "事業年度"  '和暦の変換は複雑なので対象項目を事業年度に限定
                                ' Each replacement works on the narrowed text. Era years become
                                ' fixed dates, and a plain "2021年度" becomes "2021/04/01", the
                                ' start of that business year.
                                If IsDate(SS.skReplace(strValue， "年度"， "年04月01日")) Then
                                    '2020.10.29　和暦の判定は、「年度」の場合と「年」の場合を判定し切り替えること
                                    'この処理は先の処理では対応できない
                                    strValue = SS.skReplace(StrConv(strValue， VbStrConv.Narrow) _
                                                                            ， "令和元年度"， "2019/04/01")  '2019年4月1日元号が変わった日
                                    strValue = SS.skReplace(StrConv(strValue， VbStrConv.Narrow) _
                                                                            ， "令和1年度"， "2019/04/02")
                                    strValue = SS.skReplace(StrConv(strValue， VbStrConv.Narrow) _
                                                                            ， "平成31年度"， "2019/04/10")  '平成は31までしかないのでこれははずれる
                                    strValue = SS.skReplace(StrConv(strValue， VbStrConv.Narrow) _
                                                                            ， "年度"， "/04/01")  '年度は4月１日スタートなのでそれを補正する
                                    strValue = SS.skReplace(StrConv(strValue， VbStrConv.Narrow) _
                                                                            ， "令和元年"， "2019/04/01")  '2019年4月1日元号が変わった日
                                    strValue = SS.skReplace(StrConv(strValue， VbStrConv.Narrow) _
                                                                            ， "令和1年"， "2019/04/02")
                                    strValue = SS.skReplace(StrConv(strValue， VbStrConv.Narrow) _
                                                                            ， "平成31年"， "2019/04/10")  '平成は31までしかないのでこれははずれる
                                    strValue = SS.skReplace(StrConv(strValue， VbStrConv.Narrow) _
                                                                            ， "年"， "/04/01")  '年度は4月１日スタートなのでそれを補正する
                                End If
                            ' Function-type items have no フィールド名 and keep their value unchanged.
                            Case "" '関数型の場合　フィールド名がない
                        End Select
                    End If
                    '項目が既存の場合任意登録項目内を置き換え
                    strarKoumoku(kk) = SS.PrmSet(strarKoumoku(kk)， "項目値=" & strValue)
                    ' Leaving here keeps kk at the matched index, so the check below can tell a
                    ' match from a full pass.
                    Exit For
                End If
            Next kk

            Dim strnamae As String = ""
            ' kk equals the item count only when the loop ran through without a match. The new
            ' item is then placed first in the rebuilt list.
            If kk = strarKoumoku.Count Then
                strnamae = GenerateNewKoumoku(strKomokumei, strValue)
            End If
            ' Proccess Bikou item (備考) logic
            Dim mergedBikou As String = MergeBikouItems(strKomokumei, strValue, strarKoumoku)
            ' The merge runs after the loop, so it sees the item already updated above, including
            ' a just-updated 備考_表紙. New 備考 items follow the new item, and all existing items
            ' follow in their original order.
            If Not String.IsNullOrEmpty(mergedBikou) Then
                If Not String.IsNullOrEmpty(strnamae) Then strnamae += "[改行]"
                strnamae += mergedBikou
            End If

            ' Result string need return to UI
            For Each ele In strarKoumoku
                ' Rejoins items with [改行]; a boundary is added only when something precedes.
                If strnamae <> "" Then strnamae = strnamae + "[改行]"
                strnamae = strnamae + ele
            Next

            ' This is the only write to the dictionary, so an exception earlier leaves 任意登録項目
            ' unchanged.
            _dic設定値.Item("任意登録項目") = strnamae  ' 任意登録項目更新

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Image01_Setdata")
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Builds an item string with ";"-separated fields, trimming and lower-casing the name for both
    ''' フィールド名 and 項目名. For example, "Bikou_A" with "x" gives
    ''' "フィールド名=bikou_a;項目名=bikou_a;項目値=x;属性=追加項目".
    ''' </summary>
    Private Function GenerateNewKoumoku(strKomokumei As String, strValue As String) As String
        Dim SS As New SkClasses.Common.SkStringMath.SkStringData
        '項目が存在しない場合は追加
        Return "フィールド名=" & Trim(LCase(strKomokumei)) & ";項目名=" & Trim(LCase(strKomokumei)) & ";項目値=" & strValue & ";属性=追加項目"
    End Function

    ''' <summary>
    ''' Works in two directions. A note item listed in _BikouItemNameAndTitleDictionary writes
    ''' "title[value]" into the 備考_表紙 text, and 備考_表紙 itself is split back into the note items.
    ''' Existing entries in strArray are changed in place, and text for items to add is returned, or
    ''' "" when there are none.
    ''' </summary>
    Private Function MergeBikouItems(strKomokumei As String, strValue As String, ByRef strArray As String()) As String
        Dim newBikouItem As String = ""
        Dim SS As New SkClasses.Common.SkStringMath.SkStringData

        Dim newItemTitle As String = ""
        If _BikouItemNameAndTitleDictionary.ContainsKey(strKomokumei) Then
            newItemTitle = _BikouItemNameAndTitleDictionary(strKomokumei)
        End If

        Dim strBikou As String = "備考_表紙"

        ' Uses the same conversion as the stored 備考 text below, so that titles and brackets are
        ' compared in one form.
        Dim newItemValue As String = SS.KeywordHenkanToKey(strValue)

        ' It is 備考 item
        If Not String.IsNullOrEmpty(newItemTitle) Then
            Dim strValue2 As String = ""
            Dim ostrValueatai As String = ""
            Dim bexist As Boolean = False
            Dim i2 As Integer = 0

            ' Looks up 備考_表紙 by 項目名 only. i2 keeps the found index, which is used for the in-place
            ' update further down.
            For i2 = 0 To strArray.Count - 1
                Dim strItem As String = strArray(i2)
                If SS.PrmGet(strItem, "項目名") = strBikou Then
                    ostrValueatai = SS.PrmGet(strItem, "項目値")
                    bexist = True
                    Exit For
                End If
            Next

            ' When the list has no 備考_表紙, the existing text is taken from
            ' H2_Insatu.Current.dic基本項目 if it is there.
            If Not bexist Then
                If Not IsNothing(H2_Insatu.Current) AndAlso Not IsNothing(H2_Insatu.Current.dic基本項目) Then
                    Dim dic基本 As Dictionary(Of String, String) = H2_Insatu.Current.dic基本項目
                    If dic基本.Keys.Contains(strBikou) Then
                        Dim bikouItem As String = dic基本(strBikou)
                        ostrValueatai = SS.PrmGet(bikouItem, "項目値")
                    End If
                End If
            End If

            Dim ostrValueatai2 As String = SS.KeywordHenkanToKey(ostrValueatai)
            If ostrValueatai2.Contains(newItemTitle) Then
                ' bikouIndex points just past the first occurrence of the title, which must be
                ' "[", and keyIndex points to the next "]". The bracketed part is replaced, so
                ' "A[1][改行]B[2]" with title B and value 9 becomes "A[1][改行]B[9]".
                Dim bikouIndex As Integer = ostrValueatai2.IndexOf(newItemTitle) + newItemTitle.Length
                Dim keyIndex As Integer = ostrValueatai2.IndexOf("]", bikouIndex)
                If keyIndex < 0 OrElse ostrValueatai2(bikouIndex) <> "[" Then
                    '同じtitleかつ新項目はstring.emptyの場合、何も返却せず
                    Return ""
                End If

                Dim str As String = ostrValueatai2.Substring(0, bikouIndex + 1)
                str += newItemValue
                str += ostrValueatai2.Substring(keyIndex)
                strValue2 = SS.KeywordHenkanToWord(str)
            Else
                ' A title not yet present is appended on a new line as title[value], using the
                ' unconverted value.
                strValue2 = ostrValueatai
                If Not String.IsNullOrEmpty(strValue2) Then strValue2 = strValue2 + "[改行]"
                strValue2 = strValue2 + String.Format("{0}[{1}]", newItemTitle, strValue)
            End If

            ' An existing 備考_表紙 is changed in the caller's array; otherwise a new 備考_表紙 item is
            ' returned for the caller to add.
            If bexist Then
                strArray(i2) = SS.PrmSet(strArray(i2), "項目値=" & strValue2)
            Else
                newBikouItem = GenerateNewKoumoku(strBikou, strValue2)
            End If
            Return newBikouItem
        End If


        'for備考に対応
        If strKomokumei = strBikou Then
            For Each itemTitle In _BikouItemNameAndTitleDictionary.Values
                Dim newItemTitle2 As String = itemTitle
                Dim ostrValueatai2 As String = newItemValue
                Dim newVal As String
                If ostrValueatai2.Contains(newItemTitle2) Then
                    Dim bikouIndex As Integer = ostrValueatai2.IndexOf(newItemTitle2) + newItemTitle2.Length
                    Dim keyIndex As Integer = ostrValueatai2.IndexOf("]", bikouIndex)
                    ' A malformed entry returns "" at once, so later titles are skipped. Items
                    ' updated earlier in this loop keep their new values.
                    If keyIndex < 0 OrElse ostrValueatai2(bikouIndex) <> "[" Then
                        '同じtitleかつ新項目はstring.emptyの場合、何も返却せず
                        Return ""
                    End If

                    Dim s As String = ostrValueatai2.Substring(bikouIndex + 1, keyIndex - (bikouIndex + 1))
                    newVal = SS.KeywordHenkanToWord(s)
                Else
                    'ostrValueatai2に、該当するtitleがなければ空文字を代入
                    newVal = ""
                End If

                ' The item name is the first dictionary key whose title equals itemTitle.
                Dim newName As String = _BikouItemNameAndTitleDictionary.FirstOrDefault(Function(dic) dic.Value = itemTitle).Key
                Dim bexist As Boolean = False
                For n = 0 To strArray.Count - 1
                    Dim str As String = strArray(n)
                    ' The item is matched by its 項目名, or フィールド名 when 項目名 is empty, after
                    ' trimming and lower-casing.
                    Dim strName As String = SS.PrmGet(str, "項目名")
                    If strName = "" Then strName = SS.PrmGet(str, "フィールド名")
                    If Trim(LCase(strName)) = Trim(LCase(newName)) Then
                        strArray(n) = SS.PrmSet(str, "項目値=" & newVal)
                        bexist = True
                        Exit For
                    End If
                Next
                ' Note items missing from the list are generated, joined with [改行], and returned
                ' to the caller to add.
                If Not bexist Then
                    If Not String.IsNullOrEmpty(newBikouItem) Then newBikouItem += "[改行]"
                    newBikouItem += GenerateNewKoumoku(newName, newVal)
                End If
            Next
        End If
        Return newBikouItem
    End Function
End Class
