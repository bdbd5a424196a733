' Computes, for templates that hide unfilled detail rows or pack several fixed-row price tables
' onto one page, a table of row-height overrides and a map from source page to output page. It
' then builds page-number output data and rewrites list entries to match that map.
' HukusuTankahyo_PDF measures header, detail, spacer and footer heights from the template grid. It
' walks the pages of dicPageKomoku in key order and decides, page by page, whether the next table
' continues on the same output page. It calls GetPDFdataFromPageKomoku when the layout must follow
' a loaded PDF, and finishes with GetPageZahyo and GetPageData to produce the page-number items.
' ItiranAll表示ページ振替 takes a page map shaped like the dicPageHenkanNo output and rewrites the
' display and cumulative page numbers in the stored list lines.
Option Strict Off
Option Explicit On

Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Data
Imports GrapeCity.Windows.SpreadGrid.Data.Foundation
Partial Public Class H2_Insatu_ViewModelHyoji
    Implements IDisposable
    Implements System.ComponentModel.INotifyPropertyChanged


    ''' <summary>行数固定の複数単価表の場合ページ分の高さ取得を行う</summary>
    ''' <param name="intRuisekiPageNo">累積ページ番号</param>
    ''' <param name="strTemplateID">対象のテンプレートID</param>
    ''' <param name="intSheetNo">シート番号</param>
    ''' <param name="GcSpTemplate">テンプレートを書き込んだspread</param>
    ''' <param name="GcSp">複写書き込み用のspread</param>
    ''' <param name="recTemplateProperty">テンプレートが持つ値</param>
    ''' <param name="lstTemplateKomokuProperty">固定項目が持つ値</param>
    ''' <param name="intRecCntPageGyo">一覧表１行目の開始位置から折返し位置までの行数</param>
    ''' <param name="dicItiran">一覧表（行No,[;]Key=KeyStr[;]...[項目]Key=KeyStr...）</param>
    ''' <param name="dicPageKomoku">dicItiranのデータをページ切り換えで分割してページ数分の項目にしたもの</param>
    ''' <param name="dicPageHenkanData">振替情報</param>
    ''' <returns>
    ''' メソッドの結果
    ''' </returns>
    Public Function HukusuTankahyo_PDF(ByVal intRuisekiPageNo As Integer, ByVal strTemplateID As String,
    ByVal intSheetNo As Integer, ByVal GcSpTemplate As GrapeCity.Windows.SpreadGrid.GcSpreadGrid,
    ByRef GcSp As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ByVal recTemplateProperty As TemplateProperty,
    ByVal lstTemplateKomokuProperty As List(Of TemplateKomokuProperty), ByRef intRecCntPageGyo As Integer,
    ByRef dicItiran As Dictionary(Of Decimal, String),
    ByRef dicPageKomoku As Dictionary(Of Integer, String),
    ByRef dicPageHenkanData As Dictionary(Of Integer, String),
    ByRef dicPageHenkanNo As Dictionary(Of Integer, Integer),
    ByRef dicRowHeightData As Dictionary(Of Integer, Double)) As Boolean
        Dim cDisp As New SkClasses.Common.SkStringMath.SkStringData
        Dim vm As New H2_Insatu_ViewModel
        Dim i未入力明細非表示 As Boolean
        Dim i行数固定1ページ複数単価表 As Boolean
        Dim i標準行数 As Integer
        Dim dic振替 As New Dictionary(Of Integer, Integer)
        Dim d行テンプレートの高さの累計 As New Dictionary(Of Integer, Double)
        Dim str出力範囲 As String
        Dim str明細範囲 As String
        Dim dou明細行高さ初期値 As Double
        Dim dic項目固定行 As New Dictionary(Of Integer, Integer)
        Dim dic項目明細行 As New Dictionary(Of Integer, Integer)
        Dim dic振替No As New Dictionary(Of Integer, Integer)
        ' Starts at -1, so the first page's pdfsheetNo is always treated as a new sheet, even when
        ' it was unreadable and defaulted to 0.
        Dim int最大累積ページ番号 As Integer = -1
        Dim i明細当行数 As Integer
        Dim i1行目開始行からの固定行数 As Integer
        Dim i明細の1ページ目開始行番号 As Integer
        Dim i開始レコード As Integer
        Dim i終了レコード As Integer
        Dim i明細レコード数 As Integer
        Dim i座標の行数 As Integer
        Dim i出力範囲開始行 As Integer
        Dim i出力範囲開始列 As Integer
        Dim i出力範囲終了行 As Integer
        Dim i出力範囲終了列 As Integer
        Dim i明細開始行 As Integer
        Dim i明細開始列 As Integer
        Dim i明細終了行 As Integer
        Dim i明細終了列 As Integer
        Dim i項目行数 As Integer
        Dim i項目終了行 As Integer
        Dim i項目明細の出力上限 As Integer
        Dim d項目の高さ合計未入力込み As Double
        Dim d項目の高さ合計表示行数 As Double
        Dim d項目の高さ合計 As Double
        Dim d項目固定行開始行の高さ As Double
        Dim d全ての行高さの累計 As Double
        Dim d１ページの行の高さの累計 As Double
        Dim i出力行の高さ As Double
        Dim dic行高さ As Dictionary(Of Integer, Double)
        Dim bl次ページ出力 As Boolean
        Dim i開始ページ As Integer

        Dim i単価行数 As Integer

        Dim dic読込PDF情報 As Dictionary(Of String, Integer)
        Dim i次ページ明細数 As Integer
        Dim i次ページ標準行数 As Integer
        Dim d必要行の高さ合計 As Double
        Dim d未入力の高さ As Double
        ' Despite its name, this is an integer row offset that grows by one page height per
        ' processed page. It keeps each page's row keys in their own band.
        Dim dic行移動分 As Integer
        Dim lng最大出力ページ数 As Integer
        Dim str前の項目値 As String
        Dim is表示に合わせる As Boolean

        Try
            i未入力明細非表示 = recTemplateProperty.Is未入力明細非表示
            i行数固定1ページ複数単価表 = recTemplateProperty.Is1ページ複数単価表
            is表示に合わせる = recTemplateProperty.IsPDF読込の表に合わせる
            dou明細行高さ初期値 = recTemplateProperty.明細行高さ初期値
            i標準行数 = recTemplateProperty.明細行標準行数
            If is表示に合わせる Then
                '読込に合わせる場合は未入力明細を削る。
                i未入力明細非表示 = True
            End If

            '未入力明細非表示でなく、1ページ複数単価表でない場合
            If Not i未入力明細非表示 AndAlso Not i行数固定1ページ複数単価表 Then
                ' Neither mode applies, so the method returns empty height and page-text
                ' dictionaries and an empty map, and reports success with nothing to override.
                dicRowHeightData = New Dictionary(Of Integer, Double)
                dicPageHenkanData = New Dictionary(Of Integer, String)
                dicPageHenkanNo = dic振替No
                Return True
            End If

            'データがない場合は、処理しない
            If dicPageKomoku Is Nothing OrElse dicPageKomoku.Count = 0 Then
                ' No page data: the result is the same empty set of outputs as above, still
                ' reported as success.
                dicRowHeightData = New Dictionary(Of Integer, Double)
                dicPageHenkanData = New Dictionary(Of Integer, String)
                dicPageHenkanNo = dic振替No
                Return True
            End If

            ' Definition keys carry the sheet number as a suffix, for example "明細範囲1" for sheet 1.
            str出力範囲 = cDisp.PrmGet(recTemplateProperty.定義情報, "出力範囲" & intSheetNo)
            str明細範囲 = cDisp.PrmGet(recTemplateProperty.定義情報, "明細範囲" & intSheetNo)
            If String.IsNullOrWhiteSpace(str明細範囲) Then
                str明細範囲 = "B6:Z47"
            End If
            ' 明細当行数 rows form one detail record; an unreadable or missing value means one row per
            ' record.
            If Not Integer.TryParse(cDisp.PrmGet(recTemplateProperty.定義情報, "明細当行数" & intSheetNo), i明細当行数) Then
                i明細当行数 = 1
            End If
            If Not Integer.TryParse(cDisp.PrmGet(recTemplateProperty.定義情報, "開始レコード" & intSheetNo), i開始レコード) Then
                i開始レコード = 1
            End If
            ' A missing end record defaults to the start record, which gives a single record.
            If Not Integer.TryParse(cDisp.PrmGet(recTemplateProperty.定義情報, "終了レコード" & intSheetNo), i終了レコード) Then
                i終了レコード = i開始レコード
            End If
            i明細レコード数 = i終了レコード - i開始レコード + 1
            ' TemplateSize fills in the output range bounds; if it fails, the exception reaches
            ' the outer handler, which logs it and returns False.
            If Not vm.TemplateSize(intSheetNo, recTemplateProperty, i出力範囲開始行, i出力範囲開始列, i出力範囲終了行, i出力範囲終了列) Then
                Throw New ArgumentException("出力範囲の設定が不正です。")
            End If
            ' Height of one page in rows; for example, output rows 1 to 50 give 50. It is used as
            ' the per-page key offset and in GetPageData.
            i座標の行数 = i出力範囲終了行 - i出力範囲開始行 + 1
            ''項目の範囲を分解する
            Try
                ' Splits a range such as "B6:Z47" into the column and row of each corner. Any
                ' failure is rethrown as one ArgumentException and ends in the outer handler.
                If str明細範囲.Contains(":") Then
                    vm.ExcelColRowBunkatu(Split(str明細範囲, ":")(0), i明細開始列, i明細開始行)
                    vm.ExcelColRowBunkatu(Split(str明細範囲, ":")(1), i明細終了列, i明細終了行)
                Else
                    Throw New ArgumentException("明細範囲の書式が不正です。")
                End If

            Catch ex As Exception
                Throw New ArgumentException("明細範囲の設定が不正です。")
            End Try
            i1行目開始行からの固定行数 = 0
            i1行目開始行からの固定行数 = i明細終了行 + 1
            i明細の1ページ目開始行番号 = i明細開始行 - 1


            'ページごとのデータ行数を求める


            Dim sb As New System.Text.StringBuilder
            str前の項目値 = ""
            Dim i明細行数 As Integer = 1
            ' Counts the detail records each page uses. With detail start 6 and 2 rows per record,
            ' an item at RowTop 9 lies in record Int(3/2)+1 = 2.
            For Each pagekey In dicPageKomoku
                Dim 項目切り出し As String()
                項目切り出し = Split(pagekey.Value, "[項目]")

                i明細行数 = 0
                For Each strItem In 項目切り出し
                    Dim i項目行Top As Integer
                    ' CInt throws on a missing or non-numeric RowTop, which makes the whole method
                    ' return False.
                    i項目行Top = CInt(cDisp.PrmGet(strItem, "RowTop", "[;]"))
                    ' Only items inside the detail rows count, and the highest record number seen
                    ' is kept.
                    If i項目行Top >= i明細開始行 AndAlso
                         i項目行Top <= i明細終了行 AndAlso
                         i明細行数 < Int((i項目行Top - i明細開始行) / i明細当行数) + 1 Then
                        i明細行数 = Int((i項目行Top - i明細開始行) / i明細当行数) + 1
                    End If
                Next
                ' dic振替 maps each page key to the number of detail records that page uses.
                dic振替.Add(pagekey.Key, i明細行数)
            Next


            '入力があるテンプレートのPageの高さを記録する。
            For g As Integer = i出力範囲開始行 To i出力範囲終了行
                ' Hidden template rows contribute zero height.
                If Not GcSpTemplate.Rows(g - 1).IsVisible Then
                    i出力行の高さ = 0
                Else
                    i出力行の高さ = GcSpTemplate.Rows(g - 1).Height
                End If
                ' Rows above the detail range add to the header height.
                If g < i明細開始行 Then
                    '明細枠より上の場合
                    d項目の高さ合計 = d項目の高さ合計 + i出力行の高さ
                ElseIf g = i明細終了行 + 1 Then
                    ' The first row after the detail range is the spacer row, kept apart because
                    ' it is later stretched to pad the page.
                    d項目固定行開始行の高さ = i出力行の高さ
                ElseIf g > i明細終了行 Then
                    '固定枠の場合
                    d項目の高さ合計未入力込み = d項目の高さ合計未入力込み + i出力行の高さ
                Else
                    'データ行の場合

                    If ((g - i明細開始行) Mod i明細当行数) + 1 > i標準行数 Then
                        i出力行の高さ = 0
                    End If

                    d項目の高さ合計表示行数 = d項目の高さ合計表示行数 + i出力行の高さ
                End If

                d行テンプレートの高さの累計.Add(g, i出力行の高さ)

                ' Total height of the output range under the rules above.
                d全ての行高さの累計 = d全ての行高さの累計 + i出力行の高さ
            Next


            '１ページの行の高さをまず求める
            For g As Integer = 0 To i標準行数 - 1

                ' Sums the standard rows of the first record to get the height of one record. Rows
                ' is zero-based, hence the -1.
                If Not GcSpTemplate.Rows(g + i明細開始行 - 1).IsVisible Then
                    i出力行の高さ = 0
                Else
                    i出力行の高さ = GcSpTemplate.Rows(g + i明細開始行 - 1).Height
                End If

                d１ページの行の高さの累計 = d１ページの行の高さの累計 + i出力行の高さ

            Next

            dic行高さ = New Dictionary(Of Integer, Double)
            bl次ページ出力 = True
            ' The largest key marks the last page. The output page counter starts from the
            ' smallest key.
            lng最大出力ページ数 = dicPageKomoku.Keys.Max()
            sb.Clear()
            Dim sb前ページ用 As New Text.StringBuilder
            i開始ページ = dicPageKomoku.Keys.Min()
            ' Space available for header plus details: everything except the spacer row and the
            ' footer rows below it.
            d必要行の高さ合計 = d全ての行高さの累計 - (d項目の高さ合計未入力込み + d項目固定行開始行の高さ)
            ' Always true here, because the earlier returns already handled the case where neither
            ' mode applies.
            If i未入力明細非表示 OrElse i行数固定1ページ複数単価表 Then
                For Each pagekey In dicPageKomoku
                    If is表示に合わせる Then

                        If GetPDFdataFromPageKomoku(pagekey.Value, dic読込PDF情報) Then
                            i次ページ明細数 = dic読込PDF情報("明細数")
                            i次ページ標準行数 = dic読込PDF情報("標準行数")

                            ' A new pdfsheetNo starts a new output page; a repeated one marks this
                            ' page as continuing the current output page.
                            If int最大累積ページ番号 <> dic読込PDF情報("pdfsheetNo") Then
                                int最大累積ページ番号 = dic読込PDF情報("pdfsheetNo")
                            Else
                                bl次ページ出力 = True
                            End If
                        Else
                            Throw New ArgumentException("読込PDFの表示に合わせるデータがありません。")
                        End If
                    End If


                    ' The flag left by the previous iteration (initially True) means this page
                    ' shares the current output page; otherwise the output page number advances.
                    ' The first page therefore keeps the smallest key.
                    If Not bl次ページ出力 Then

                        i開始ページ += 1

                    End If
                    ' Outside fixed multi-table mode, every page starts from a full page of space.
                    ' In that mode, the space left over by the previous page is carried over from
                    ' the step at 345.
                    If Not i行数固定1ページ複数単価表 Then

                        d必要行の高さ合計 = d全ての行高さの累計 - (d項目の高さ合計未入力込み + d項目固定行開始行の高さ)
                    End If

                    i項目行数 = dic振替(pagekey.Key)
                    ' Leftover space on the page. For example, available 500, header 100, record
                    ' height 20 and 3 records give 500 - (100 + 60) = 340.
                    d未入力の高さ = d必要行の高さ合計 - (d項目の高さ合計 + d１ページの行の高さの累計 * CDec(i項目行数))

                    If is表示に合わせる Then

                        ' For each record of the loaded PDF, rows beyond the standard count are
                        ' shown at the initial height up to the larger of 行_j and 最大データ行_j, and
                        ' hidden after that. Each shown row uses up leftover space.
                        For j As Integer = 1 To i次ページ明細数

                            i項目終了行 = dic読込PDF情報("行_" & j)
                            i項目明細の出力上限 = dic読込PDF情報("最大データ行_" & j)
                            If i項目明細の出力上限 > i項目終了行 Then
                                i項目終了行 = i項目明細の出力上限
                            End If

                            For k As Integer = i次ページ標準行数 + 1 To i明細当行数
                                If k > i項目終了行 Then
                                    ' Row key for record j, row k. With start 6, 3 rows per
                                    ' record, j = 2 and k = 2, the key is 6 + 3 + 1 = 10, plus the
                                    ' page offset.
                                    If dic行高さ.ContainsKey(i明細開始行 + (j - 1) * i明細当行数 + k - 1 + dic行移動分) Then
                                        dic行高さ(i明細開始行 + (j - 1) * i明細当行数 + k - 1 + dic行移動分) = 0
                                    Else
                                        dic行高さ.Add(i明細開始行 + (j - 1) * i明細当行数 + k - 1 + dic行移動分, 0)
                                    End If
                                Else
                                    If dic行高さ.ContainsKey(i明細開始行 + (j - 1) * i明細当行数 + k - 1 + dic行移動分) Then
                                        dic行高さ(i明細開始行 + (j - 1) * i明細当行数 + k - 1 + dic行移動分) = dou明細行高さ初期値
                                    Else
                                        dic行高さ.Add(i明細開始行 + (j - 1) * i明細当行数 + k - 1 + dic行移動分, dou明細行高さ初期値)
                                    End If

                                    d未入力の高さ = d未入力の高さ - dou明細行高さ初期値
                                End If

                            Next


                        Next
                    End If

                    ' Every row after the last used record, up to the detail end, gets zero
                    ' height. With start 6, 3 records and 2 rows per record, this covers row 12
                    ' onward.
                    For j As Integer = i明細開始行 + (i項目行数) * i明細当行数 To i明細終了行
                        If dic行高さ.ContainsKey(j + dic行移動分) Then
                            dic行高さ(j + dic行移動分) = 0
                        Else
                            dic行高さ.Add(j + dic行移動分, 0)
                        End If

                    Next


                    bl次ページ出力 = False

                    If is表示に合わせる Then

                        ' Looks ahead at the next page's PDF data: the same pdfsheetNo means it
                        ' continues here. The lookup of key+1 needs consecutive page keys; a
                        ' missing key throws, and the method returns False.
                        If pagekey.Key < lng最大出力ページ数 Then

                            If Not GetPDFdataFromPageKomoku(dicPageKomoku(pagekey.Key + 1), dic読込PDF情報) Then
                                Throw New ArgumentException("読込PDFの表示に合わせるデータがありません。")
                            End If

                            i次ページ明細数 = dic読込PDF情報("明細数")
                            i次ページ標準行数 = dic読込PDF情報("標準行数")

                            If int最大累積ページ番号 = dic読込PDF情報("pdfsheetNo") Then
                                bl次ページ出力 = True
                            End If
                        End If
                    ElseIf i行数固定1ページ複数単価表 Then

                        ' Number of further records that fit in the leftover space after reserving
                        ' another header. For example, (340 - 100) / 20 gives 12.
                        i単価行数 = Int((d未入力の高さ - d項目の高さ合計) / d１ページの行の高さの累計)

                        ' The next table goes onto this output page only if its record count fits
                        ' in that space.
                        If pagekey.Key < lng最大出力ページ数 AndAlso
                            dic振替(pagekey.Key + 1) <= i単価行数 Then

                            bl次ページ出力 = True

                        End If

                    End If

                    If bl次ページ出力 Then
                        ' When continuing, the spacer and footer rows of this page are zeroed so
                        ' the next table follows directly. The leftover space becomes the next
                        ' page's available space.
                        For j As Integer = i明細終了行 + 1 To i出力範囲終了行
                            If dic行高さ.ContainsKey(j + dic行移動分) Then
                                dic行高さ(j + dic行移動分) = 0
                            Else
                                dic行高さ.Add(j + dic行移動分, 0)
                            End If
                        Next


                        d必要行の高さ合計 = d未入力の高さ
                    Else
                        ' When not continuing, the spacer row absorbs the leftover space so the
                        ' footer sits at the bottom of the page. A negative leftover (overflow)
                        ' keeps the spacer at its template height.
                        If dic行高さ.ContainsKey(i明細終了行 + 1 + dic行移動分) Then
                            If d未入力の高さ < 0 Then
                                dic行高さ(i明細終了行 + 1 + dic行移動分) = d項目固定行開始行の高さ
                            Else
                                dic行高さ(i明細終了行 + 1 + dic行移動分) = d未入力の高さ + d項目固定行開始行の高さ

                            End If
                        Else
                            If d未入力の高さ < 0 Then
                                dic行高さ.Add(i明細終了行 + 1 + dic行移動分, d項目固定行開始行の高さ)
                            Else
                                dic行高さ.Add(i明細終了行 + 1 + dic行移動分, d未入力の高さ + d項目固定行開始行の高さ)
                            End If
                        End If


                        ' The next page starts again from a full page of space.
                        d必要行の高さ合計 = d全ての行高さの累計 - (d項目の高さ合計未入力込み + d項目固定行開始行の高さ)

                    End If

                    ' Records the output page this source page lands on.
                    If Not dic振替No.ContainsKey(0) Then
                        dic振替No.Add(pagekey.Key, i開始ページ)
                    Else
                        dic振替No(pagekey.Key) = i開始ページ

                    End If

                    ' The next page's rows are keyed one page height further on; with 50 rows per
                    ' page, row 6 of the second page becomes key 56.
                    dic行移動分 = dic行移動分 + i座標の行数

                Next
            End If

            ' The ByRef outputs are assigned only here, so on failure they keep the values the
            ' caller passed in.
            dicRowHeightData = dic行高さ
            dicPageHenkanData = GetPageData(intRuisekiPageNo, dic振替No, GetPageZahyo(recTemplateProperty), i座標の行数)
            dicPageHenkanNo = dic振替No

        Catch ex As Exception
            ' Any failure is logged as a warning and reported as False.
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 20)
            Return False
        End Try


        Return True
    End Function
    ''' <summary>
    ''' 次のPDFを読み込む情報を返す。
    ''' </summary>
    ''' <param name="strPageKomokuValue"></param>
    ''' <param name="dicPDFdata"></param>
    ''' <returns></returns>
    Public Function GetPDFdataFromPageKomoku(ByVal strPageKomokuValue As String, ByRef dicPDFdata As Dictionary(Of String, Integer)) As Boolean
        Dim cDisp As New SkClasses.Common.SkStringMath.SkStringData
        Dim i行数 As Integer
        Dim i最大データ行 As Integer
        Dim i標準行数 As Integer
        Try


            ' The dictionary is created when Nothing and cleared otherwise, so a reused dictionary
            ' holds only this page's entries.
            If dicPDFdata Is Nothing Then
                dicPDFdata = New Dictionary(Of String, Integer)
            End If
            dicPDFdata.Clear()
            If strPageKomokuValue.Contains("[pdfデータ]") Then
                ' Takes the text after the first "[pdfデータ]" marker, up to a second marker if one
                ' exists.
                Dim strPDFdata As String = Split(strPageKomokuValue, "[pdfデータ]")(1)
                Dim pdfsheetNo As Integer
                ' Unreadable header values default to 0.
                If Not Integer.TryParse(cDisp.PrmGet(strPDFdata, "pdfsheetNo", "[;]"), pdfsheetNo) Then
                    pdfsheetNo = 0
                End If
                dicPDFdata.Add("pdfsheetNo", pdfsheetNo)
                If Not Integer.TryParse(cDisp.PrmGet(strPDFdata, "明細数", "[;]"), i行数) Then
                    i行数 = 0
                End If
                dicPDFdata.Add("明細数", i行数)
                If Not Integer.TryParse(cDisp.PrmGet(strPDFdata, "標準行数", "[;]"), i標準行数) Then
                    i標準行数 = 0
                End If
                dicPDFdata.Add("標準行数", i標準行数)
                ' Adds one 行_i and one 最大データ行_i entry per record, each defaulting to the standard
                ' row count. When 明細数 is 0, no per-record entries are added.
                For i = 1 To i行数
                    If Not Integer.TryParse(cDisp.PrmGet(strPDFdata, "行_" & i, "[;]"), i最大データ行) Then
                        i最大データ行 = i標準行数
                    End If
                    dicPDFdata.Add("行_" & i, i最大データ行)
                    If Not Integer.TryParse(cDisp.PrmGet(strPDFdata, "最大データ行_" & i, "[;]"), i最大データ行) Then
                        i最大データ行 = i標準行数
                    End If
                    dicPDFdata.Add("最大データ行_" & i, i最大データ行)

                Next
            Else

                ' Without the marker there is no PDF data; HukusuTankahyo_PDF throws when it sees
                ' False.
                Return False
            End If

            Return True

        Catch ex As Exception
            ' Any parsing failure is rethrown as an ArgumentException that wraps the original.
            Throw New ArgumentException("読込pdfのデータが不正です。", ex)
        End Try

    End Function
    ''' <summary>
    ''' 改頁用の座標を取得する。
    ''' </summary>
    ''' <param name="recTemplateProperty"></param>
    ''' <returns></returns>
    Public Function GetPageZahyo(ByVal recTemplateProperty As TemplateProperty) As List(Of System.Windows.Point)
        Dim cDisp As New SkClasses.Common.SkStringMath.SkStringData
        Dim lstRet As New List(Of System.Windows.Point)
        Dim strZahyo As String
        Dim i行 As Integer
        Dim i列 As Integer
        ' An empty settings string yields an empty list.
        If String.IsNullOrWhiteSpace(recTemplateProperty.設定情報) Then
            strZahyo = ""
        Else
            ' Splitting on "[" gives one segment per setting entry.
            Dim vstr As String() = recTemplateProperty.設定情報.Split("[")
            For Each strItem In vstr

                strZahyo = cDisp.PrmGet(strItem, "項目計算式")

                ' Only the title-page item supplies page-number coordinates.
                If cDisp.PrmGet(strItem, "項目計算式") = "標準_表題ページ" Then

                    strZahyo = cDisp.PrmGet(strItem, "座標")
                    ' The item is skipped when its output condition is tied to the page-number
                    ' constant and that constant disables it.
                    If cDisp.PrmGet(strItem, "出力条件") = "ページ番号出力指定" AndAlso
                        _dic定数.ContainsKey("ページ番号出力指定") AndAlso
                        _dic定数("ページ番号出力指定") = "無効にする" Then

                    Else
                        ' Only the first coordinate of a comma-separated list is used.
                        If strZahyo.Contains(",") Then
                            strZahyo = strZahyo.Split(",")(0)
                        End If

                        ' "a:b" becomes Point(a, b), so the first number is X and the second is Y.
                        ' GetPageData reads Y as the row and X as the column. Malformed
                        ' coordinates are skipped without error.
                        If strZahyo.Contains(":") AndAlso
                            Integer.TryParse(strZahyo.Split(":")(0), i行) AndAlso
                            Integer.TryParse(strZahyo.Split(":")(1), i列) Then

                            lstRet.Add(New System.Windows.Point(i行, i列))
                        End If
                    End If
                End If
            Next
        End If
        Return lstRet
    End Function
    ''' <summary>
    ''' ページごとのページ番号出力データを作成する。
    ''' </summary>
    ''' <param name="intRuisekiPageNo"></param>
    ''' <param name="dicPageData"></param>
    ''' <param name="lstPagePonit"></param>
    ''' <param name="intRowCountByPage"></param>
    ''' <returns></returns>
    Private Function GetPageData(ByVal intRuisekiPageNo As Integer,
        ByVal dicPageData As Dictionary(Of Integer, Integer),
         ByVal lstPagePonit As List(Of System.Windows.Point),
         ByVal intRowCountByPage As Integer) As Dictionary(Of Integer, String)
        Dim dicPageHenkanData As New Dictionary(Of Integer, String)
        Dim sb As New System.Text.StringBuilder
        Dim row As Integer
        ' Builds one entry per mapped page, in map iteration order, with result keys 1, 2, 3 and
        ' so on.
        For Each strItem In dicPageData
            sb.Clear()
            For Each ts In lstPagePonit
                sb.Append("Row=")
                ' Absolute row in the concatenated pages. Page key 3, 50 rows per page and Y = 2
                ' give 2 * 50 + 2 = 102.
                row = (strItem.Key - 1) * intRowCountByPage + Int(ts.Y)
                sb.Append(row)
                sb.Append("[;]RowTop=")
                sb.Append(Int(ts.Y))
                sb.Append("[;]Col=")
                sb.Append(Int(ts.X))
                sb.Append("[;]値=")
                ' The printed page number is the output page plus the cumulative offset; for
                ' example, 2 + 10 gives 12.
                sb.Append(strItem.Value + intRuisekiPageNo)
                sb.Append("[項目]")
            Next
            ' With no coordinates, a single value-only item is written so that every page still
            ' gets an entry.
            If sb.Length = 0 Then
                sb.Append("[;]値=")
                sb.Append(strItem.Value + intRuisekiPageNo)
                sb.Append("[項目]")

            End If
            dicPageHenkanData.Add(dicPageHenkanData.Count + 1, sb.ToString)


        Next

        Return dicPageHenkanData
    End Function


    ''' <summary>
    ''' すべてのItiranの表示ページが違う場合、振替データに合わせる
    ''' </summary>
    ''' <param name="dicItiranAll"></param>
    ''' <param name="dicPageNoHenkan"></param>
    ''' <returns></returns>
    Public Function ItiranAll表示ページ振替(
                ByVal intRuisekiPageNo As Integer,
                ByVal recTemplateProperty As TemplateProperty,
                ByRef dicItiranAll As Dictionary(Of String, Object),
                ByVal dicPageNoHenkan As Dictionary(Of Integer, Integer)) As Boolean
        Dim cDisp As New SkClasses.Common.SkStringMath.SkStringData
        Dim strLine As String
        Dim dic_item As Dictionary(Of Integer, String)
        Dim i行番号 As Integer
        Dim i座標 As Integer
        Dim i累積座標 As Integer
        Dim dic振替予定 As New Dictionary(Of Integer, String)
        Try
            ' A template with no list entry is left untouched, and the method reports success.
            If dicItiranAll.ContainsKey(recTemplateProperty.テンプレートID) Then
                dic_item = TryCast(dicItiranAll(recTemplateProperty.テンプレートID), Dictionary(Of Integer, String))
                ' An entry that is not an integer-keyed string dictionary makes the method report
                ' failure.
                If dic_item Is Nothing Then
                    Return False
                End If
                For Each strItem In dic_item
                    ' Lines without a parsable 表示ページ番号 are left unchanged.
                    If Integer.TryParse(cDisp.PrmGet(strItem.Value, "表示ページ番号"), i行番号) Then
                        If dicPageNoHenkan.ContainsKey(i行番号) Then
                            i座標 = dicPageNoHenkan(i行番号)
                            ' A missing cumulative number defaults to the target value, so such a
                            ' line is not rewritten.
                            If Not Integer.TryParse(cDisp.PrmGet(strItem.Value, "累積ページ番号"), i累積座標) Then
                                i累積座標 = intRuisekiPageNo + i座標
                            End If

                            ' Rewrites only lines whose cumulative number differs. With offset 10
                            ' and page 2 mapped to 3, the line becomes 表示ページ番号=3 and 累積ページ番号=13.
                            If i累積座標 <> intRuisekiPageNo + i座標 Then
                                strLine = cDisp.PrmSet(strItem.Value, "表示ページ番号=" & i座標 & ";累積ページ番号=" & intRuisekiPageNo + i座標)
                                If dic振替予定.ContainsKey(strItem.Key) Then
                                    dic振替予定(strItem.Key) = strLine
                                Else
                                    dic振替予定.Add(strItem.Key, strLine)
                                End If

                            End If

                        Else
                            ' A display page missing from the map ends with False, and any
                            ' rewrites collected so far are dropped.
                            Return False
                        End If

                    End If


                Next
                ' Rewrites are applied only after enumeration, so the dictionary is not modified
                ' while it is being iterated.
                For Each strHenkan In dic振替予定
                    dic_item(strHenkan.Key) = strHenkan.Value
                Next
            End If

        Catch ex As Exception
            ' Any exception is reported as False, and rewrites are applied only if the loop
            ' completed.
            Return False
        End Try

        Return True
    End Function

End Class
