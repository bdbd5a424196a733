' Works out per-row print heights for a spread-grid template that is repeated once per page of
' item data, so that unused detail rows shrink to zero and, when allowed, several short tables
' share one printed page. HukusuTankahyo first reads the template definition (detail range, rows
' per detail, record range, special layouts) and counts the filled details on each page from its
' item string. It then totals the template's row heights, taken from GetTemplateRowHeightData or,
' failing that, from the template grid. Finally it walks the pages in key order, carrying a
' running row offset and the remaining page space. Its results go back through ByRef dictionaries
' of row heights, page mapping and page text.
Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF
Imports SkClasses.Model
Imports SkClasses.WPF.Controls
Imports SkClasses.WPF.Behaviors.Spread

Imports H2.Kihon
Imports H2Classes
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2Classes.Win
Imports System.ComponentModel
Imports GrapeCity.Windows.SpreadGrid

Partial Public Class H2_Insatu_ViewModelHyoji
    Implements IDisposable, INotifyPropertyChanged
    '要修正
    Public _blnPDFCyohyoError As Boolean


    'このモジュールで使用するデータセット

    '汎用系

    Public Event ProgressBaer_changed As ProgressBaer_changedEventHandler
    Private _Progressbar_Value As String
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Private disposedValue As Boolean

#Region "frame読込"
    ''' <summary>
    ''' 帳票テンプレートの行高さの情報を取得する
    ''' </summary>
    ''' <param name="recTemplateProperty"></param>
    ''' <returns>行番号と行高さ(取得できない場合はNothing)</returns>
    Private Function GetTemplateRowHeightData(recTemplateProperty As TemplateProperty) As Dictionary(Of Integer, Double)
        ' Any failure, including the two deliberate throws for missing data, ends in the Catch and
        ' returns Nothing rather than propagating, so a caller must treat Nothing as "no stored
        ' heights".
        Try
            If IsNothing(recTemplateProperty) OrElse IsNothing(recTemplateProperty.その他) Then
                Throw New ArgumentException("帳票テンプレートの行高さの情報がありません。")
            End If

            Dim rtnDic As Dictionary(Of Integer, Double) = New Dictionary(Of Integer, Double)
            Dim ds As SkStringData = New SkStringData
            ' The value is a colon-separated list of row_height pairs, e.g. "5_12.5:6_:x_3:5_20"
            ' yields {5: 12.5, 6: 0}; "x" is dropped as a non-integer row and the second 5 is
            ' ignored.
            Dim strRowHeightData As String = ds.PrmGet(recTemplateProperty.その他, "行高")
            If String.IsNullOrWhiteSpace(strRowHeightData) Then
                Throw New ArgumentException("帳票テンプレートの行高さの情報がありません。")
            End If

            Dim key As String
            Dim value As String

            Dim row As Integer
            Dim height As Double

            For Each strData In strRowHeightData.Split(":"c)
                If Not String.IsNullOrWhiteSpace(strData) Then
                    ' Only the first two underscore-separated pieces are used, so "5_1_2" reads as
                    ' row 5 with height "1".
                    If strData.Contains("_") Then
                        key = strData.Split("_"c)(0)
                        value = strData.Split("_"c)(1)
                    Else
                        key = strData
                        value = ""
                    End If

                    ' Entries whose key is not an integer are skipped entirely, while an
                    ' unreadable or missing height still adds the row with height 0.
                    If Integer.TryParse(key, row) Then
                        If IsNumeric(value) Then
                            height = CType(value, Double)
                        Else
                            height = 0#
                        End If

                        ' When a row repeats, the first height wins.
                        If Not rtnDic.ContainsKey(row) Then
                            rtnDic.Add(row, height)
                        End If
                    End If
                End If
            Next

            Return rtnDic

        Catch ex As Exception
            Return Nothing

        End Try

    End Function




    ''' <summary>
    ''' 単行複行表を作成します(シートごとの処理)
    ''' </summary>
    ''' <param name="strTemplateID">テンプレートID </param>
    ''' <param name="intSheetNo">シート位置</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function HukusuTankahyo(intRuisekiPageNo As Integer, strTemplateID As String, intSheetNo As Integer,
                               GcSpTemplate As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ByRef GcSp As GrapeCity.Windows.SpreadGrid.GcSpreadGrid,
                               recTemplateProperty As TemplateProperty,
                               lstTemplateKomokuProperty As List(Of TemplateKomokuProperty),
                               ByRef intRecCntPageGyo As Integer,
                               ByRef dicItiran As Dictionary(Of System.Decimal, String),
                               ByRef dicPageKomoku As Dictionary(Of Integer, String),
                               ByRef dicPageHenkanData As Dictionary(Of Integer, String),
                               ByRef dicPageHenkanNo As Dictionary(Of Integer, Integer),
                               ByRef dicRowHeightData As Dictionary(Of Integer, Double)) As Boolean
        ' Templates flagged to follow the PDF-read table are handed off entirely to
        ' HukusuTankahyo_PDF, and none of the logic below runs for them.
        If recTemplateProperty.IsPDF読込の表に合わせる Then
            Dim blnPDFRtn As Boolean = HukusuTankahyo_PDF(intRuisekiPageNo, strTemplateID, intSheetNo, GcSpTemplate, GcSp,
                               recTemplateProperty,
                               lstTemplateKomokuProperty,
                               intRecCntPageGyo,
                               dicItiran,
                               dicPageKomoku,
                               dicPageHenkanData,
                               dicPageHenkanNo,
                               dicRowHeightData)
            ' On failure the ByRef outputs are given empty dictionaries where they are Nothing, so
            ' callers can read them without a null check.
            If blnPDFRtn = False Then
                If IsNothing(dicPageHenkanData) Then dicPageHenkanData = New Dictionary(Of Integer, String)
                If IsNothing(dicPageHenkanNo) Then dicPageHenkanNo = New Dictionary(Of Integer, Integer)
                If IsNothing(dicRowHeightData) Then dicRowHeightData = New Dictionary(Of Integer, Double)
            End If
            Return blnPDFRtn
        End If

        '初期処理
        Dim ds As SkStringData = New SkStringData
        Dim blnIs未入力明細非表示 As Boolean
        Dim blnIs1ページ複数単価表 As Boolean

        Dim H2_Insatu_ViewModel As New H2_Insatu_ViewModel
        Dim dic明細数 As New Dictionary(Of Integer, Integer)
        Dim intPage明細数 As Integer
        Dim dic開始ROWS As Dictionary(Of Integer, Double)

        Dim I As Integer
        Dim t As Integer
        Dim j As Integer
        Dim pageRowsMaxCnt As Integer

        Dim r As Integer
        Dim strKomokuValue As String
        Dim rowStart As Integer
        Dim columnStart As Integer

        Dim intMaxPageNo As Integer
        Dim intPage_StartRow As Integer

        Dim strPageKomoku As String

        Dim templetaTopMergintHeight As Double = 0
        Dim explTopMergintHeight As Double = 0
        Dim templateMiddleTotalHeight As Double = 0
        Dim explTmpRowHeight As Double = 0
        Dim templateBottomTotalHeight As Double = 0
        Dim templateMiddleExc1to5Height As Double = 0

        Dim decPageRows合計値 As Double
        Dim decPage改頁スペースRows合計値 As Double
        Dim intBodyCntPerPage As Integer

        Dim dic工事費Noカウント As New Dictionary(Of Integer, Integer)
        Dim dic次の工事費の開始行 As New Dictionary(Of Integer, Integer)
        Dim blnSpecialNote As Boolean = False
        Dim blnSpecial川崎市 As Boolean = False
        Dim intSpecial2段形式明細数 As Integer = 4 'デフォルトは4行

        ' The two special layouts are detected by literal substrings of the definition text; the
        ' first layout fixes the per-stage detail count at 4, while the second reads it from
        ' 表1段当り明細数 and falls back to 4 if that is not an integer.
        If recTemplateProperty.定義情報.Contains("特殊な様式=川崎市;") Then
            blnSpecialNote = True
            blnSpecial川崎市 = True
            intSpecial2段形式明細数 = 4
        ElseIf recTemplateProperty.定義情報.Contains("特殊な様式=2段形式;") Then
            blnSpecialNote = True
            blnSpecial川崎市 = False
            If Not Integer.TryParse(ds.PrmGet(recTemplateProperty.定義情報, "表1段当り明細数"), intSpecial2段形式明細数) Then
                intSpecial2段形式明細数 = 4
            End If
        End If

        Try
            blnIs未入力明細非表示 = recTemplateProperty.Is未入力明細非表示
            blnIs1ページ複数単価表 = recTemplateProperty.Is1ページ複数単価表
            ' With neither hiding of empty details nor several tables per page enabled, no row
            ' needs resizing, so empty results are returned as success.
            If blnIs未入力明細非表示 = False _
                AndAlso blnIs1ページ複数単価表 = False Then
                dicRowHeightData = New Dictionary(Of Integer, Double)
                dicPageHenkanData = New Dictionary(Of Integer, String)
                dicPageHenkanNo = dic工事費Noカウント
                Return True
            End If

            ' No page data means nothing to lay out; the same empty results are returned as
            ' success.
            If (IsNothing(dicPageKomoku) = True) OrElse (dicPageKomoku.Count = 0) Then
                dicRowHeightData = New Dictionary(Of Integer, Double)
                dicPageHenkanData = New Dictionary(Of Integer, String)
                dicPageHenkanNo = dic工事費Noカウント
                Return True
            End If

            Dim strSheet_PrintArea As String = ds.PrmGet(recTemplateProperty.定義情報, "出力範囲" & intSheetNo)
            Dim strSheet_Meisai As String = ds.PrmGet(recTemplateProperty.定義情報, "明細範囲" & intSheetNo)
            ' A missing detail range falls back to B6:Z47, i.e. detail rows 6 through 47.
            If String.IsNullOrWhiteSpace(strSheet_Meisai) Then
                strSheet_Meisai = "B6:Z47"
            End If

            Dim intMeisaiGyou As Integer
            ' Rows per detail defaults to 1 and start record to 1; a missing end record equals the
            ' start, giving one detail.
            If Integer.TryParse(ds.PrmGet(recTemplateProperty.定義情報, "明細当行数" & intSheetNo), intMeisaiGyou) = False Then
                'エラー
                intMeisaiGyou = 1
            End If
            Dim intMeisaiSRowKeisan As Integer
            If Integer.TryParse(ds.PrmGet(recTemplateProperty.定義情報, "開始レコード" & intSheetNo), intMeisaiSRowKeisan) = False Then
                'エラー
                intMeisaiSRowKeisan = 1
            End If

            Dim intMeisaiERowKeisan As Integer
            If Integer.TryParse(ds.PrmGet(recTemplateProperty.定義情報, "終了レコード" & intSheetNo), intMeisaiERowKeisan) = False Then
                'エラー
                intMeisaiERowKeisan = intMeisaiSRowKeisan 'エラーの場合は、明細1行と解釈
            End If

            ' For example, records 3 to 22 give 20 detail slots; this full count is what the
            ' special layouts switch to.
            Dim intMeisai明細数 As Integer = intMeisaiERowKeisan - intMeisaiSRowKeisan + 1


            If H2_Insatu_ViewModel.TemplateSize(intSheetNo, recTemplateProperty, t, j, pageRowsMaxCnt, I) = False Then
                Throw New ArgumentException("出力範囲の設定が不正です。")
            End If

            ' The template grid is grown so every page row can be indexed when heights are read
            ' from it below.
            If pageRowsMaxCnt > GcSpTemplate.RowCount Then
                GcSpTemplate.RowCount = pageRowsMaxCnt
            End If

            ' Rows occupied by one page; e.g. t = 1 and pageRowsMaxCnt = 50 give 50, and this is
            ' the stride added to the row offset for each page.
            Dim intPage単位表示行数 As Integer = pageRowsMaxCnt - t + 1

            '明細開始行,明細終了行
            Dim intMeisai開始列 As Integer
            Dim intMeisai開始行 As Integer
            Dim intMeisai終了列 As Integer
            Dim intMeisai終了行 As Integer
            ' Any parse problem with the detail range is rethrown as one ArgumentException, which
            ' the outer Catch logs before returning False.
            Try
                If strSheet_Meisai.Contains(":") = True Then
                    H2_Insatu_ViewModel.ExcelColRowBunkatu(Split(strSheet_Meisai, ":")(0), intMeisai開始列, intMeisai開始行)
                    H2_Insatu_ViewModel.ExcelColRowBunkatu(Split(strSheet_Meisai, ":")(1), intMeisai終了列, intMeisai終了行)
                Else
                    Throw New ArgumentException("明細範囲の書式が不正です。")
                End If

            Catch ex As Exception
                Throw New ArgumentException("明細範囲の設定が不正です。")
            End Try

            ' The first row after the detail range acts as the filler row: it is either stretched
            ' to push the next table onto a new page or zeroed to let it follow directly.
            Dim intMeisai開始行1Kome As Integer = intMeisai終了行 + 1

            Dim intPageValue As Integer = 1
            Dim int工事費No As Integer
            Dim strPage_Value As String = ""
            Dim strPage_Value_Previous As String = ""

            ' Each page value is a list of items split by "[項目]", each carrying Row, RowTop, col
            ' and 値 parameters separated by "[;]".
            For Each kvp In dicPageKomoku
                strPageKomoku = kvp.Value
                Dim arrKomoku() As String
                arrKomoku = Split(strPageKomoku, "[項目]")

                Dim arrSurou(pageRowsMaxCnt, I) As String

                strPage_Value = ""
                ' The special layouts compare the A001_明細ID from the title part of consecutive
                ' pages to decide whether a page continues the previous one.
                If blnSpecialNote = True AndAlso strPageKomoku.Contains("[表題属性]") Then
                    strPage_Value = ds.PrmGet(Split(strPageKomoku, "[表題属性]")(0), "A001_明細ID")
                End If

                intPageValue = 0
                For Each strKomoku In arrKomoku
                    r = ds.PrmGet(strKomoku, "Row", "[;]")
                    rowStart = ds.PrmGet(strKomoku, "RowTop", "[;]")
                    columnStart = ds.PrmGet(strKomoku, "col", "[;]")
                    strKomokuValue = ds.PrmGet(strKomoku, "値", "[;]")
                    arrSurou(rowStart - 1, columnStart - 1) = strKomokuValue

                    '明細範囲内の行から明細数を求める
                    If rowStart >= intMeisai開始行 Then
                        If rowStart <= intMeisai終了行 Then
                            ' The detail slot of a row is its offset from the detail start divided
                            ' by rows per detail, plus one; e.g. start 6, 2 rows per detail and
                            ' RowTop 11 give Int(5 / 2) + 1 = 3, and the page keeps the highest
                            ' slot seen.
                            If intPageValue < Int((rowStart - intMeisai開始行) / intMeisaiGyou) + 1 Then
                                intPageValue = CInt(Int((rowStart - intMeisai開始行) / intMeisaiGyou) + 1)
                            End If
                        End If
                    End If
                Next

                ' With 4 details per stage and 20 slots, a page using 3 slots is counted as 4 and
                ' one using 6 as 20. The first special layout also uses all 20 when the page
                ' repeats the previous page's ID.
                If blnSpecialNote = True Then
                    If intPageValue > intSpecial2段形式明細数 Then
                        intPageValue = intMeisai明細数
                    Else
                        If blnSpecial川崎市 = True AndAlso strPage_Value_Previous = strPage_Value Then
                            intPageValue = intMeisai明細数
                        Else
                            intPageValue = intSpecial2段形式明細数
                        End If
                    End If
                    strPage_Value_Previous = strPage_Value
                End If

                dic明細数.Add(kvp.Key, intPageValue)
                ' The 工事費No of each page is stored only when tables share pages and break by
                ' 工事費No; pages without a readable value get 0.
                If blnIs1ページ複数単価表 Then
                    If recTemplateProperty.工事費単位で改ページする Then
                        If Integer.TryParse(ds.PrmGet(kvp.Value, "工事費No", "[;]"), int工事費No) = False Then
                            int工事費No = 0
                        End If
                        dic次の工事費の開始行.Add(kvp.Key, int工事費No)
                    End If
                End If
            Next

            ' Stored heights are keyed by zero-based row, hence rowCounter - 1 below; grid heights
            ' are the fallback, with hidden rows counted as 0.
            Dim dic_templateRow_Height As Dictionary(Of Integer, Double) = GetTemplateRowHeightData(recTemplateProperty)
            Dim dbl_templateRow_Height As Double

            If Not dic_templateRow_Height Is Nothing Then
                ' Every row of the page is split into four sums, top rows before the detail range,
                ' detail rows, the filler row, and rows after it, while templateBottomTotalHeight
                ' keeps the total. The filler test comes before the "after the range" test, so the
                ' filler row is excluded from the bottom sum.
                For rowCounter As Integer = t To pageRowsMaxCnt
                    If dic_templateRow_Height.ContainsKey(rowCounter - 1) Then
                        dbl_templateRow_Height = dic_templateRow_Height(rowCounter - 1)
                    Else
                        dbl_templateRow_Height = 0
                    End If
                    templateBottomTotalHeight = templateBottomTotalHeight + dbl_templateRow_Height
                    If rowCounter < intMeisai開始行 Then
                        templetaTopMergintHeight = templetaTopMergintHeight + dbl_templateRow_Height
                    ElseIf rowCounter = intMeisai開始行1Kome Then
                        explTmpRowHeight = dbl_templateRow_Height
                    ElseIf rowCounter > intMeisai終了行 Then
                        explTopMergintHeight = explTopMergintHeight + dbl_templateRow_Height
                    Else
                        templateMiddleTotalHeight = templateMiddleTotalHeight + dbl_templateRow_Height
                    End If
                Next

                ' Height of a single detail, summed over the rows-per-detail rows starting at the
                ' detail start row.
                For rowCounter As Integer = 0 To intMeisaiGyou - 1
                    If dic_templateRow_Height.ContainsKey(rowCounter + intMeisai開始行 - 1) Then
                        dbl_templateRow_Height = dic_templateRow_Height(rowCounter + intMeisai開始行 - 1)
                    Else
                        dbl_templateRow_Height = 0
                    End If
                    templateMiddleExc1to5Height = templateMiddleExc1to5Height + dbl_templateRow_Height
                Next
                dic_templateRow_Height.Clear()
                dic_templateRow_Height = Nothing
            Else
                For rowCounter As Integer = t To pageRowsMaxCnt
                    If rowCounter > GcSpTemplate.RowCount Then
                        dbl_templateRow_Height = 0
                    ElseIf GcSpTemplate.Rows(rowCounter - 1).IsVisible = False Then
                        dbl_templateRow_Height = 0
                    Else
                        dbl_templateRow_Height = GcSpTemplate.Rows(rowCounter - 1).Height
                    End If
                    templateBottomTotalHeight = templateBottomTotalHeight + dbl_templateRow_Height
                    If rowCounter < intMeisai開始行 Then
                        templetaTopMergintHeight = templetaTopMergintHeight + dbl_templateRow_Height
                    ElseIf rowCounter = intMeisai開始行1Kome Then
                        explTmpRowHeight = dbl_templateRow_Height
                    ElseIf rowCounter > intMeisai終了行 Then
                        explTopMergintHeight = explTopMergintHeight + dbl_templateRow_Height
                    Else
                        templateMiddleTotalHeight = templateMiddleTotalHeight + dbl_templateRow_Height
                    End If
                Next

                For rowCounter As Integer = 0 To intMeisaiGyou - 1
                    ' Unlike the loop above, this reads the grid without a RowCount check.
                    If GcSpTemplate.Rows(rowCounter + intMeisai開始行 - 1).IsVisible = False Then
                        dbl_templateRow_Height = 0
                    Else
                        dbl_templateRow_Height = GcSpTemplate.Rows(rowCounter + intMeisai開始行 - 1).Height
                    End If
                    templateMiddleExc1to5Height = templateMiddleExc1to5Height + dbl_templateRow_Height '明細1件分の行高さの合計
                Next
            End If

            dic開始ROWS = New Dictionary(Of Integer, Double)
            Dim booL次の工事費の開始行 As Boolean = True
            ' The running page number starts at the smallest page key and advances only when a
            ' table ends its printed page.
            intMaxPageNo = dicPageKomoku.Keys.Max
            Dim int工事費Noカウント_Work As Integer = dicPageKomoku.Keys.Min
            ' Space available for header and details on a page: total minus bottom rows and
            ' filler; e.g. 500 - (60 + 20) = 420.
            decPage改頁スペースRows合計値 = templateBottomTotalHeight - (explTopMergintHeight + explTmpRowHeight)
            int工事費No = 1
            Dim int工事費Noカウント1 As Integer = 1

            ' When only several-tables-per-page is set, this loop is skipped and both result
            ' dictionaries stay empty.
            If blnIs未入力明細非表示 Then
                For Each kvp In dicPageKomoku
                    ' Looks ahead to the next page's 工事費No, which the break test below compares
                    ' against the last one seen.
                    If blnIs1ページ複数単価表 AndAlso recTemplateProperty.工事費単位で改ページする AndAlso dic次の工事費の開始行.ContainsKey(kvp.Key + 1) Then
                        int工事費No = dic次の工事費の開始行(kvp.Key + 1)
                    End If

                    ' The previous page did not continue onto the same sheet page, so this table
                    ' starts a new printed page.
                    If booL次の工事費の開始行 = False Then
                        int工事費Noカウント_Work = int工事費Noカウント_Work + 1
                    End If

                    If blnIs1ページ複数単価表 = False Then
                        decPage改頁スペースRows合計値 = templateBottomTotalHeight - (explTopMergintHeight + explTmpRowHeight)
                    End If

                    '登録明細数
                    intPage明細数 = dic明細数(kvp.Key)
                    ' Space left after this table; e.g. 420 - (100 + 20 × 3 details) = 260.
                    decPageRows合計値 = decPage改頁スペースRows合計値 - (templetaTopMergintHeight + templateMiddleExc1to5Height * CDec(intPage明細数))

                    '未入力の明細行の高さを0にする
                    For rowCounter As Integer = intMeisai開始行 + intPage明細数 * intMeisaiGyou To intMeisai終了行
                        ' Keys are template row numbers plus the page's row offset in the output,
                        ' so each page's rows stay distinct; e.g. with start 6, 3 details and 2
                        ' rows per detail, rows 12 to the detail end are zeroed.
                        If dic開始ROWS.ContainsKey(rowCounter + intPage_StartRow) Then
                            dic開始ROWS(rowCounter + intPage_StartRow) = 0
                        Else
                            dic開始ROWS.Add(rowCounter + intPage_StartRow, 0)
                        End If
                    Next

                    booL次の工事費の開始行 = False
                    If blnIs1ページ複数単価表 Then
                        ' How many details a following table could fit after its own header in the
                        ' remaining space; e.g. (260 - 100) / 20 = 8. A zero detail height makes
                        ' the quotient infinite, CInt throws, and the method returns False.
                        intBodyCntPerPage = CInt(Int((decPageRows合計値 - templetaTopMergintHeight) / templateMiddleExc1to5Height))
                        If kvp.Key < intMaxPageNo Then
                            If recTemplateProperty.工事費単位で改ページする AndAlso int工事費No > 0 AndAlso int工事費No > int工事費Noカウント1 Then
                                '工事費No単位で改ページする
                                int工事費Noカウント1 = int工事費No
                            ElseIf dic明細数(kvp.Key + 1) <= intBodyCntPerPage Then
                                ' The last page never continues, and a rise in 工事費No forces a new
                                ' page by leaving the flag False; otherwise the next table joins
                                ' this page only if its detail count fits.
                                booL次の工事費の開始行 = True
                            End If
                        End If
                    End If

                    ' The flag set here is read on the next iteration, both to decide whether the
                    ' page number advances and, through the carried remaining space, how much room
                    ' that table has.
                    If booL次の工事費の開始行 Then
                        '次の表を同じページに続けるため、明細以降の行の高さを0にする
                        For rowCounter As Integer = intMeisai開始行1Kome To pageRowsMaxCnt
                            If dic開始ROWS.ContainsKey(rowCounter + intPage_StartRow) Then
                                dic開始ROWS(rowCounter + intPage_StartRow) = 0
                            Else
                                dic開始ROWS.Add(rowCounter + intPage_StartRow, 0)
                            End If
                        Next
                        ' The next table starts with whatever space this one left.
                        decPage改頁スペースRows合計値 = decPageRows合計値
                    Else
                        '改ページ位置の行で残りの高さを埋める
                        If dic開始ROWS.ContainsKey(intMeisai開始行1Kome + intPage_StartRow) Then
                            ' The filler row absorbs the leftover space plus its own height, e.g.
                            ' 260 + 20 = 280, pushing the next table onto a new printed page.
                            dic開始ROWS(intMeisai開始行1Kome + intPage_StartRow) = decPageRows合計値 + explTmpRowHeight
                        Else
                            dic開始ROWS.Add(intMeisai開始行1Kome + intPage_StartRow, decPageRows合計値 + explTmpRowHeight)
                        End If
                        decPage改頁スペースRows合計値 = templateBottomTotalHeight - (explTopMergintHeight + explTmpRowHeight)
                    End If

                    ' Each page key ends up mapped to the printed page number it falls on.
                    If dic工事費Noカウント.ContainsKey(0) Then
                        dic工事費Noカウント(kvp.Key) = int工事費Noカウント_Work
                    Else
                        dic工事費Noカウント.Add(kvp.Key, int工事費Noカウント_Work)
                    End If

                    ' Every page, joined or not, occupies a full block of template rows, so
                    ' offsets grow as 0, 50, 100 for a 50-row page.
                    intPage_StartRow = intPage_StartRow + intPage単位表示行数
                Next
            End If

            ' The row-height overrides and page mapping are returned; the page text is built by
            ' GetPageData from the starting page number, this mapping, the template's page
            ' position and the page stride.
            dicRowHeightData = dic開始ROWS
            dicPageHenkanData = GetPageData(intRuisekiPageNo, dic工事費Noカウント, GetPageZahyo(recTemplateProperty), intPage単位表示行数)
            dicPageHenkanNo = dic工事費Noカウント

        Catch ex As Exception
            ' Errors are logged as warnings and reported as False, leaving the ByRef outputs as
            ' they were when the error occurred.
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, SKFileLog.MsgNum.BugCode)
            Return False
        Finally
            ' The lookahead dictionary is local to the call and is cleared on every exit path.
            dic次の工事費の開始行.Clear()
            dic次の工事費の開始行 = Nothing

        End Try

        Return True

    End Function

#End Region
End Class
