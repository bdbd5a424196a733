' Fills a copy of an Excel report template with one block of rows per page, using the caller's
' Excel instance oXls and working only on the first worksheet. The first page's size comes from
' the end cell of the template's 出力範囲1, and later pages' size from 出力範囲2 (or from 出力範囲1 again when
' 出力範囲2 is empty). Each page's values go into one 2-D array that is written in a single
' assignment, and rows are then resized, hidden or split to fit. Progress events, the shared
' gintEsc cancel flag and the _dic定数 settings tie the export to the window.
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Design
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports SkClasses
Imports System.Windows.Media.Animation

Partial Public Class H2_Insatu
    Inherits System.Windows.Window

    ''' <summary>
    ''' Returns True on success, when fast-output mode is on, or when gintEsc is 2 at a checkpoint;
    ''' it returns False on a failed merge, a sheet-name clash or any exception. dicPageKomoku is
    ''' keyed 1..Count and may gain a trailing "空白" page while the method runs, which is removed
    ''' again before return.
    ''' </summary>
    Public Function Excel_Export(ByVal intNo As Integer, ByVal dicPageKomoku As Generic.Dictionary(Of Integer, String), ByRef recTemplateProperty As TemplateProperty, ByVal strパターンID As String,
                                   ByVal strTemplateExcelFileWorkPath As String, ByRef strFilePath As String, ByRef strFilePathAll As String, ByVal GcSpreadGrid1 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid,
                                   ByVal dicPageData As Generic.Dictionary(Of Integer, String), ByVal dicPageRowHightData As Generic.Dictionary(Of Integer, Double),
                                   ByVal dic帳票 As Generic.Dictionary(Of String, Object), ByRef oXls As Object) As Boolean

        ' Step markers such as "-10-3" are appended here so the catch block can log how far the
        ' page loop got before the failure.
        Dim str追加ログ As String = ""
        Dim int全件数 As Integer
        Dim rng1approx As Object
        Dim Obj1 As Microsoft.Office.Interop.Excel.Range
        Dim objCell1 As Object
        Dim objCell2 As Object
        Dim border As Object
        Dim border2 As Object
        Dim rng As Object
        Dim rngRow As Object
        Dim WkSheet4 As Object
        Dim ObjRange As Object
        Dim strArr As String()

        LogTest("1", strパターンID)
        Dim StrCls As New SkClasses.Common.SkStringMath.SkStringData
        Dim SkCls As New SkClasses.Common.Dictionary
        Dim cls1 As New Innsatu_ViewModel
        _H2_Insatu_ViewModel1.端数処理計算式用変数取得(_dic定数)
        Dim Hyoji As New H2_Insatu_ViewModelHyoji


        Dim runtime As New SkClasses.Common.Runtime.Mershal

        Dim bln1ページに複数の単価表があり As Boolean = False
        Dim bl複数単価表ページ付Ctrl_To_Y As Boolean = False
        Dim dblスキップ行数 As Integer = 0

        ' Switched off so Excel's own prompts cannot block the export; the Finally block switches
        ' it back on whatever the outcome.
        oXls.DisplayAlerts = False

        Dim str出力範囲2 As String

        'テンプレートファイルを複製する
        If Not _H2_Insatu_ViewModel1.TemplateRead_fromField_toFile(strTemplateExcelFileWorkPath, strFilePath, recTemplateProperty.管理区分, strパターンID, recTemplateProperty.テンプレートID, "最小ページ") Then
            MessageBox.Show("エクセルテンプレートファイルの取り出しと保存に失敗しました⇒" & recTemplateProperty.テンプレートID)
        End If

        ' In fast-output mode only the template copy is produced and none of the sheet filling
        ' below runs.
        If _bln高速出力F Then
            Return True
        End If

        System.Threading.Thread.Sleep(100)
        Dim xlookupSheet As New Object
        LogTest("-2", strパターンID)


        Try

            'エクセル統合の時は、ここでテンプレートと統合する
            If Not cls1.Combine_File_2003To2007(strFilePath, dicPageKomoku.Count, recTemplateProperty) Then
                Return False
            End If
            Me.Activate()
            Me.Focus()
            System.Threading.Thread.Sleep(100)
            LogTest("-3", strパターンID)

            Dim clsExcel As New Innsatu_ViewModel_Excel

            Dim wkbook As Object
            Dim wkSheet As Object

            ' With one workbook already open, the template is copied into it as extra sheets; with
            ' none open, the copied file itself is opened.
            If oXls IsNot Nothing AndAlso oXls.Workbooks.count = 1 Then
                'シートを拡張子出力毎に複数作る場合は、エクセルファイルが既に起動されているのに、新しいエクセルファイルにシートを追加する

                'テンプレートをコピー
                wkbook = _H2_Insatu_ViewModel1.ExcelSheetCopy(oXls, strFilePath)

                wkSheet = wkbook.Worksheets
            ElseIf oXls IsNot Nothing AndAlso oXls.Workbooks.count = 0 Then
                'シートを拡張子出力毎に複数作る場合は、エクセルファイルが起動していないので、初めはファイルを起動する
                wkbook = oXls.Workbooks.Open(strFilePath)

                wkSheet = wkbook.Worksheets
            Else
                MessageBox.Show("oXls.Workbooks.count が1以上です。処理できません。oXls.Workbooks.count=" & oXls.Workbooks.count)
            End If

            LogTest("-4", strパターンID)
            oXls.Visible = False

            ' Every later read and write goes to this first worksheet only.
            xlookupSheet = wkSheet(1)
            LogTest("-5", strパターンID)
            wkbook.RemovePersonalInformation = True

            System.Threading.Thread.Sleep(100)
            '複数単価表対応の為修正
            Dim intページ列数 As Integer = 0
            Dim intページ行数 As Integer = 0
            Dim intページ列 As Integer = 0
            Dim wkintページ行数 As Integer = 0

            Dim str出力範囲1 As String = recTemplateProperty.出力範囲1
            ' Fills intページ列 and wkintページ行数 from the end cell of 出力範囲1 (the part after ":"), which
            ' gives the first page's last column and row count.
            _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(str出力範囲1, ":")(1), intページ列, wkintページ行数)

            Dim int出力列W1 As Integer = 0
            Dim int出力行2W_1 As Integer = 0
            Dim Dic出力行2Height As Generic.Dictionary(Of Integer, Integer) = New Generic.Dictionary(Of Integer, Integer)
            Dim dicPage_改ページHight As Generic.Dictionary(Of Integer, Double) = New Generic.Dictionary(Of Integer, Double)
            str出力範囲2 = recTemplateProperty.出力範囲2
            Dim int_シートW1鑑用行 As Integer = 0

            ' A type-2 report with a second output range is treated as having several unit-price
            ' tables on one page, which selects the row-hiding branch after the page loop.
            If recTemplateProperty.帳票種類 = 2 AndAlso Not recTemplateProperty.出力範囲2 = "" Then
                bln1ページに複数の単価表があり = True

            Else
                bln1ページに複数の単価表があり = False

            End If

            LogTest("-6", strパターンID)
            ' For type 1, later pages span from the end of 出力範囲1 to the end of 出力範囲2. For example,
            ' if 出力範囲1 ends at row 40 and 出力範囲2 at row 70, each later page is 70 - 40 = 30 rows.
            If recTemplateProperty.帳票種類 = 1 Then
                _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(str出力範囲2, ":")(1), int出力列W1, int_シートW1鑑用行)
                '1行目は鑑用？
                int出力行2W_1 = int_シートW1鑑用行 - wkintページ行数
            Else
                If str出力範囲2 <> "" Then
                    _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(str出力範囲2, ":")(1), int出力列W1, int_シートW1鑑用行)
                    int出力列W1 = intページ列
                    ' Here wkintページ行数 is overwritten, so the first page gets the same height as
                    ' every later page, taken from 出力範囲2's end row.
                    wkintページ行数 = int_シートW1鑑用行
                    int出力行2W_1 = wkintページ行数
                Else
                    int出力列W1 = intページ列
                    int出力行2W_1 = wkintページ行数
                End If
            End If

            Dim str帳票部名 As String = ""
            LogTest("-7", strパターンID)
            ' Initialises the first-page rows from 1 with a zero offset. str帳票部名 is passed along,
            ' and a non-empty value later replaces the first page's item list.
            For IntCount As Integer = 1 To wkintページ行数
                '２０１９　新システム　２０２１／１１／２２　スタート
                Dim int_Percent1 As Integer = CInt(IntCount / wkintページ行数 * 100)
                RaiseEvent ProgressBaer_changed(int_Percent1, "初期化1:" & IntCount & "/" & wkintページ行数 & " " & int_Percent1 & "%")
                '２０１９　新システム　２０２１／１１／２２　終わり
                If gintEsc = 2 Then
                    Return True
                End If
                _H2_Insatu_ViewModel1.ExcelSheet初期化(xlookupSheet, intページ列, IntCount, str帳票部名, 0)
            Next

            Dim str帳票部名2 As String = ""
            str追加ログ &= "-8"
            LogTest(str追加ログ, strパターンID)
            If recTemplateProperty.帳票種類 = 1 Then
                ' Only type 1 has a distinct later-page block, lying between the end of page one
                ' and the end of 出力範囲2, so only that block is initialised with wkintページ行数 as its
                ' offset.
                For IntCount As Integer = wkintページ行数 + 1 To int_シートW1鑑用行
                    '２０１９　新システム　２０２１／１１／２２　スタート
                    Dim int_Percent1 As Integer = CInt((IntCount - wkintページ行数) / (int_シートW1鑑用行 - wkintページ行数) * 100)
                    RaiseEvent ProgressBaer_changed(int_Percent1, "初期化2:" & (IntCount - wkintページ行数).ToString & "/" & (int_シートW1鑑用行 - wkintページ行数).ToString & " " & int_Percent1 & "%")

                    '２０１９　新システム　２０２１／１１／２２　終わり
                    If gintEsc = 2 Then
                        Return True
                    End If

                    _H2_Insatu_ViewModel1.ExcelSheet初期化(xlookupSheet, int出力列W1, IntCount, str帳票部名2, wkintページ行数)
                Next
            Else
                ' Other types reuse the first page's section name for every later page.
                str帳票部名2 = str帳票部名
            End If



            Trace.WriteLine(Date.Now.ToString("yy-MM-dd HH:mm:ss.fff") & "；型設定開始")

            ' Removing a handler before adding it keeps exactly one subscription, even when this
            ' method runs several times on the same window.
            RemoveHandler Hyoji.ProgressBaer_changed, AddressOf Me.Progress_Change
            AddHandler Hyoji.ProgressBaer_changed, AddressOf Me.Progress_Change
            RemoveHandler Me.ProgressBaer_changed, AddressOf Me.Progress_Change
            AddHandler Me.ProgressBaer_changed, AddressOf Me.Progress_Change

            _H2_Insatu_ViewModel1.ExcelSheet型設定(xlookupSheet, recTemplateProperty, bln1ページに複数の単価表があり, _dic定数)

            LogTest("-9", strパターンID)
            Trace.WriteLine(Date.Now.ToString("yy-MM-dd HH:mm:ss.fff") & "；型設定おわり")
            Dim int_Page_LineStyle As Integer = 1


            RemoveHandler _H2_Insatu_ViewModel1.ProgressBaer_changed, AddressOf Me.Progress_Change

            AddHandler _H2_Insatu_ViewModel1.ProgressBaer_changed, AddressOf Me.Progress_Change


            RemoveHandler Me.ProgressBaer_changed, AddressOf Me.Progress_Change
            AddHandler Me.ProgressBaer_changed, AddressOf Me.Progress_Change

            Dim int改ページ左X As Integer
            Dim int改ページ左Y As Integer
            Dim int改ページ右X As Integer
            Dim int改ページ右Y As Integer
            ' The four 改ページ coordinates are passed in unset and used afterwards as the column span
            ' for page-break borders and as cell-writing limits, so this call must come before the
            ' page loop.
            _H2_Insatu_ViewModel1.Excel枠の作成(xlookupSheet, recTemplateProperty, wkintページ行数, int出力行2W_1, dicPageKomoku, int改ページ左X, int改ページ左Y, int改ページ右X, int改ページ右Y, int_Page_LineStyle)
            Trace.WriteLine(Date.Now.ToString("yy-MM-dd HH:mm:ss.fff") & "；テンプレート複製おわり")


            LogTest("-10", strパターンID)
            Trace.WriteLine(Date.Now.ToString("yy-MM-dd HH:mm:ss.fff") & "；ページ項目出力開始")

            Dim int_Page_Count As Integer = 0
            'dicPageKomoku変わったので後に偶数ページ挿入を再度行う
            oXls.ScreenUpdating = False
            oXls.Calculation = XlCalculation.xlCalculationManual

            Dim WkStr初回終了 As String = ""
            Dim dic項目初回終了 As New Generic.Dictionary(Of String, String)
            dic項目初回終了.Add("初回", "初回")

            '鑑の挿入偶数ページが１ページだけの時に、空白が挿入されないバグ修正 2018/03/15
            If _dic定数.ContainsKey("偶数ページ挿入") AndAlso _dic定数("偶数ページ挿入") = "する" AndAlso dicPageKomoku.Count Mod 2 = 1 Then
                dicPageKomoku.Add(dicPageKomoku.Count + 1, "空白")
            End If
            Dim intオフセット行 As Integer

            ' Pages are walked in the dictionary's insertion order. int_Page_Count counts only
            ' non-blank pages already written, and every row offset is derived from it.
            For Each item1 As KeyValuePair(Of Integer, String) In dicPageKomoku
                Trace.WriteLine(Date.Now.ToString("yy-MM-dd HH:mm:ss.fff") & "；開始")
                str追加ログ &= "-10-1"
                '２０１９　新システム　２０２１／１１／２２　スタート

                Dim int_Page As Integer = CInt(int_Page_Count / dicPageKomoku.Count * 100)
                RaiseEvent ProgressBaer_changed(int_Page, "保存:" & int_Page_Count & "/" & dicPageKomoku.Count & " " & int_Page & "%")
                '２０１９　新システム　２０２１／１１／２２　終わり

                If gintEsc = 2 Then
                    Return True
                End If

                'オフセット行
                intオフセット行 = (int_Page_Count - 1) * int出力行2W_1 + wkintページ行数 + 1

                ' The first page starts at row 1 and uses its own row count. The column count is
                ' one more than the end column because the array and Resize include that column.
                If int_Page_Count = 0 Then
                    str追加ログ &= "-10-2"
                    intオフセット行 = 1
                    intページ行数 = wkintページ行数
                    intページ列数 = intページ列 + 1

                    '鑑用（１頁のみ帳票種類１のみ）
                    If recTemplateProperty.帳票種類 = 1 AndAlso dicPageKomoku.Count = 1 Then
                        Dim intページ列W_1 As Integer
                        Dim int鑑用最終行 As Integer
                        str出力範囲2 = recTemplateProperty.出力範囲2
                        _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(str出力範囲2, ":")(0), intページ列, intページ列W_1)

                        _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(str出力範囲2, ":")(1), int出力列W1, int鑑用最終行)

                        Dim rngタイトル行削除 As Microsoft.Office.Interop.Excel.Range = xlookupSheet.Range("A" & Trim(intページ列W_1))
                        ' Height spans the start to end rows of 出力範囲2 inclusive. For example, rows
                        ' 41 to 70 give 70 - 41 + 1 = 30 rows.
                        rng1approx = rngタイトル行削除.Resize(int鑑用最終行 - intページ列W_1 + 1, int出力列W1 + 1)
                        rng1approx.RowHeight = 0


                        runtime.ReleaseComObject(rngタイトル行削除)
                        runtime.ReleaseComObject(rng1approx)

                    End If
                Else
                    intオフセット行 = (int_Page_Count - 1) * int出力行2W_1 + wkintページ行数 + 1
                    intページ行数 = int出力行2W_1
                    intページ列数 = int出力列W1 + 1

                End If

                ' VB array bounds are upper indexes, so this array is one larger than the row and
                ' column counts in each dimension.
                Dim Val(intページ行数, intページ列数) As Object
                Dim strページキー As String = item1.Value

                '２０１９－２３、帳票３（経費）２０２１／１１／２２
                If item1.Value <> "空白" Then

                    ' A key may carry a header part before "[表題属性]"; only the text after that
                    ' marker is split into items on "[項目]".
                    If Split(strページキー, "[表題属性]").Count > 1 Then
                        strArr = Split(Split(strページキー, "[表題属性]")(1), "[項目]")
                    Else

                        strArr = Split(strページキー, "[項目]")
                    End If

                    If IsNothing(strArr) Then
                        Continue For
                    End If

                    Obj1 = xlookupSheet.Range("A" & Trim(intオフセット行))
                    ' ObjRange is the page block that receives the whole Val array in one
                    ' assignment.
                    ObjRange = Obj1.Resize(intページ行数, intページ列数)
                    runtime.ReleaseComObject(Obj1)
                Else
                    ' A blank page has its rows deleted and re-inserted, which gives fresh rows,
                    ' and every one is set to height 2. The range from the offset to offset+rows
                    ' covers rows+1 rows.
                    Obj1 = xlookupSheet.Range(intオフセット行.ToString & ":" & (intオフセット行 + intページ行数).ToString)
                    Obj1.Delete()
                    Obj1 = xlookupSheet.Range(intオフセット行.ToString & ":" & (intオフセット行 + intページ行数).ToString)
                    Obj1.Insert()
                    runtime.ReleaseComObject(Obj1)
                    For int行Count2 As Integer = intオフセット行 To intオフセット行 + intページ行数
                        xlookupSheet.rows(int行Count2).rowheight = 2
                    Next
                End If
                str追加ログ &= "-10-3"

                ' Called for blank pages as well as filled ones, so Val and the page-break
                ' coordinates are updated before the template items are merged.
                _H2_Insatu_ViewModel1.Excelセル書込(Val, xlookupSheet, recTemplateProperty, int_Page_Count, wkintページ行数, int出力行2W_1, intページ列, int出力列W1, intページ行数, intページ列数, intオフセット行, int改ページ左X, int改ページ右X, int改ページ左Y, int改ページ右Y, ObjRange, strページキー, strArr, WkStr初回終了, _dic定数)
                If item1.Value <> "空白" Then

                    Dim str項目の配列 As String = item1.Value
                    ' A section name captured during initialisation takes precedence over the page
                    ' key as the item list: the first page uses str帳票部名, later pages str帳票部名2.
                    If int_Page_Count = 0 AndAlso Not str帳票部名 = "" Then
                        str項目の配列 = str帳票部名
                    ElseIf int_Page_Count > 0 AndAlso Not str帳票部名2 = "" Then
                        str項目の配列 = str帳票部名2
                    End If

                    Dim strArr2 As String() = Split(str項目の配列, "[項目]")

                    str追加ログ &= "-10-4"

                    _H2_Insatu_ViewModel1.Excelテンプレート項目書込(Val, strArr2)
                    If recTemplateProperty.Is1ページ複数単価表 Then
                        _H2_Insatu_ViewModel1.Excel複数単価表ページ付直(Val, dicPageData, Dic出力行2Height, item1.Key)
                    End If
                    ' One bulk assignment writes the whole page, instead of one COM call per cell.
                    ObjRange.Value = Val

                    str追加ログ &= "-10-5"
                    Trace.WriteLine(Date.Now.ToString("yy-MM-dd HH:mm:ss.fff") & "；Excel数式配置　開始")
                    _H2_Insatu_ViewModel1.Excel数式配置(dicPageKomoku, ObjRange, str項目の配列, strArr2, strArr, dic項目初回終了, WkStr初回終了, recTemplateProperty, int_Page_Count, _dic定数)
                    Trace.WriteLine(Date.Now.ToString("yy-MM-dd HH:mm:ss.fff") & "；Excel数式配置　終了")
                    ' Only written pages advance the counter, so a trailing blank page takes the
                    ' offset that follows the last real page.
                    int_Page_Count += 1
                End If

                runtime.ReleaseComObject(ObjRange)
                runtime.ReleaseComObject(Obj1)
                str追加ログ &= "-10-6"

                Trace.WriteLine(Date.Now.ToString("yy-MM-dd HH:mm:ss.fff") & "；終了")
            Next

            LogTest("-11", strパターンID)
            Trace.WriteLine(Date.Now.ToString("yy-MM-dd HH:mm:ss.fff") & "；ページ項目出力おわり")
            oXls.ScreenUpdating = False
            oXls.Calculation = XlCalculation.xlCalculationManual

            '2020/04/22
            '入力されているデータで単価表の行を調整する。行はつながっており、複数行になっているので、2行以上のものの行数を出す。行数が0の時は削除、2行以上の時は行を入れる
            LogTest("-12", strパターンID)
            ' dicPageRowHightData heights are scaled by 13.5/18 before use. For example, 36
            ' becomes 27 and 900 becomes 675.
            If recTemplateProperty.Is未入力明細非表示 OrElse recTemplateProperty.Is1ページ複数単価表 Then

                For Each item1 As KeyValuePair(Of Integer, Double) In dicPageRowHightData

                    Dim int行ON As Integer = item1.Key
                    int全件数 += 1
                    Dim dbl1行の高さ As Double = item1.Value / 18 * 13.5
                    Try
                        'EXCELのバグではinsertのはずだが、削除されてしまう時がある　20180807
                        rng = xlookupSheet.Rows
                        ' Row numbers beyond the sheet's row count are skipped without error.
                        If Not int行ON > rng.Count Then
                            rngRow = rng(int行ON)
                            ' Excel rows cannot be taller than 409.5 points, so the row is capped
                            ' there. The remainder is kept per row and is later spread over
                            ' inserted rows; for example, 900 leaves 490.5.
                            If dbl1行の高さ > 409.5 Then
                                rngRow.RowHeight = 409.5
                                If dicPage_改ページHight.ContainsKey(int行ON) Then
                                    dicPage_改ページHight(int行ON) = dbl1行の高さ - 409.5
                                Else
                                    dicPage_改ページHight.Add(int行ON, dbl1行の高さ - 409.5)
                                End If

                            Else
                                rngRow.RowHeight = dbl1行の高さ
                            End If
                            runtime.ReleaseComObject(rngRow)
                            rngRow = Nothing
                        End If
                    Catch ex As Exception
                        'EXCELのバグではinsertのはずだが、削除されてしまう時がある　20180807
                        System.Threading.Thread.Sleep(100)

                    Finally
                        runtime.ReleaseComObject(rngRow)
                        runtime.ReleaseComObject(rng)
                    End Try

                    '2021/10/15 ここに追加の遅延処理は無意味なので、戻し、行数などを計算してうまく遅延処理が行われているので、コメントアウトしている処理を毎行復活しない
                    Select Case int全件数 Mod 500
                        Case 0
                            System.Threading.Thread.Sleep(100)
                        Case 100, 200, 300, 400
                            System.Threading.Thread.Sleep(50)

                    End Select
                Next
            ElseIf bln1ページに複数の単価表があり Then
                Dim int複数単価表ページ付Ctrl_To_Y_ben As Integer = 0
                For Each item1 As KeyValuePair(Of Integer, String) In dicPageKomoku

                    bl複数単価表ページ付Ctrl_To_Y = False
                    Dim strページキー As String = item1.Value
                    If strページキー.Contains("[表題属性]") Then
                        WkStr初回終了 = Split(strページキー, "[表題属性]")(0)
                        WkStr初回終了 = StrCls.PrmGet(strページキー, "A001_明細ID")
                        If WkStr初回終了.Trim.ToUpper.StartsWith("B3".ToUpper) Then
                            bl複数単価表ページ付Ctrl_To_Y = True

                        End If
                    End If

                    If bl複数単価表ページ付Ctrl_To_Y Then
                        str出力範囲2 = recTemplateProperty.出力範囲1
                    Else
                        str出力範囲2 = recTemplateProperty.出力範囲2
                    End If

                    Dim int出力列W2 As Integer
                    Dim int出力行2W2 As Integer

                    _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(str出力範囲2, ":")(0), intページ列, int出力列W2)
                    _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(str出力範囲2, ":")(1), int出力列W1, int出力行2W2)

                    Dim rng1 As Microsoft.Office.Interop.Excel.Range = xlookupSheet.Range("A" & Trim(int複数単価表ページ付Ctrl_To_Y_ben + int出力列W2))
                    rng1approx = rng1.Resize(int出力行2W2 - int出力列W2 + 1, int出力列W1 + 1)
                    rng1approx.RowHeight = 0

                    runtime.ReleaseComObject(rng1approx)
                    runtime.ReleaseComObject(rng1)

                    ' The offset moves by the later-page height for every page, whichever range
                    ' was hidden.
                    int複数単価表ページ付Ctrl_To_Y_ben += int出力行2W_1

                Next
            End If
            LogTest("-13", strパターンID)
            ' Two-page breaking is read from the pattern's 定義情報 entry in dic帳票 and is passed on to
            ' both the print-range and margin setup.
            Dim Is２頁ごとに改頁 As Boolean = StrCls.PrmGet(SkCls.valueGet2(dic帳票, strパターンID & ",定義情報", ""), "偶数ページ挿入") = "する_２頁ごとの改頁"
            _H2_Insatu_ViewModel1.Excel出力範囲指定(xlookupSheet, recTemplateProperty, dicPageKomoku, Dic出力行2Height, dblスキップ行数, wkintページ行数, int出力行2W_1, int改ページ左X, int改ページ右X, int_Page_LineStyle, Is２頁ごとに改頁)

            Dim str As String = xlookupSheet.Name

            runtime.ReleaseComObject(xlookupSheet)
            ' If any sheet already has the name this sheet is about to take, the export stops with
            ' a message, sets gintEsc to 2 and returns False, because the rename below could not
            ' succeed.
            For int_wkSheetCount As Integer = 1 To wkSheet.count
                WkSheet4 = wkSheet(int_wkSheetCount)
                Try
                    'D01での書式設定
                    Dim int点在シート番号 As Integer = intNo
                    ' When 点在設計番号 is numeric, the sheet suffix comes from 点在シート番号 instead of
                    ' intNo.
                    If IsNumeric(SkCls.ValueGet(_dic定数, "点在設計番号", "")) Then
                        int点在シート番号 = SkCls.ValueGet(_dic定数, "点在シート番号", "")

                    End If

                    If WkSheet4.Name = recTemplateProperty.テンプレート名 & "_" & int点在シート番号 Then
                        MessageBox.Show("テンプレート名が不正です。処理を中止します。再度実行してください。再度実行しても現象が変わらないときは、Excelのプロセスが不正に残っている可能性があります。Windowsタスクマネージャーを起動して「プロセス」タブでExcel.exeの存在を確認して存在しているときは、このプロセスを終了してみてください。この時、必要な編集中のエクセルファイルは事前に必ず保存しておいてください。")
                        gintEsc = 2
                        Return False
                    End If


                Catch ex As Exception
                    Throw
                Finally
                    runtime.ReleaseComObject(WkSheet4)
                End Try
            Next
            runtime.ReleaseComObject(xlookupSheet)


            xlookupSheet = wkSheet(1)
            xlookupSheet.Activate()

            If IsNumeric(SkCls.ValueGet(_dic定数, "点在設計番号", "")) Then
                xlookupSheet.Name = recTemplateProperty.テンプレート名 & "_" & CInt(_dic定数("点在シート番号"))
            Else
                xlookupSheet.Name = recTemplateProperty.テンプレート名 & "_" & intNo
            End If

            System.Threading.Thread.Sleep(100)
            LogTest("-14", strパターンID)
            'ページで改頁プレビューをすると、印刷範囲の前に画面上部に謎の印刷範囲が入ってくる為入らないようにする
            Dim wkPageSetup As Object = xlookupSheet.PageSetup
            wkPageSetup.PrintGridlines = False
            wkPageSetup.PrintHeadings = False


            Dim wk列 As String = ""
            Dim wk行 As String = ""
            ' wk列 and wk行 receive the end column and row of 出力範囲1; only the column is used.
            _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(recTemplateProperty.出力範囲1, ":")(1), wk列, wk行)
            Dim str出力範囲1W1 As String = Split(recTemplateProperty.出力範囲1, ":")(0)

            ' A two-part Excel出力列 such as "B:K" replaces the print columns: the start cell becomes
            ' "B" plus 出力範囲1's start row, and the end column becomes "K".
            If Not String.IsNullOrWhiteSpace(recTemplateProperty.Excel出力列) AndAlso Split(recTemplateProperty.Excel出力列, ":").Count = 2 Then
                wk列 = Split(recTemplateProperty.Excel出力列, ":")(1)

                Dim wk1 As String = ""
                Dim wk2 As String = ""
                _H2_Insatu_ViewModel1.ExcelColRowBunkatu(str出力範囲1W1, wk1, wk2)
                str出力範囲1W1 = Split(recTemplateProperty.Excel出力列, ":")(0) & wk2
            End If
            ' The last row is the first page plus the later pages. For example, 40 + 30*(3-1) =
            ' 100 gives an area ending at row 100 of the end column; any appended blank page is
            ' still counted here.
            wkPageSetup.PrintArea = str出力範囲1W1 & ":" & wk列 & Trim(CStr(wkintページ行数 + int出力行2W_1 * (dicPageKomoku.Count - 1)))

            ' The blank page added for even page counts is removed again, so the caller's
            ' dictionary ends with its original pages.
            If Not IsNothing(dicPageKomoku) AndAlso dicPageKomoku.Count > 1 AndAlso dicPageKomoku(dicPageKomoku.Count) = "空白" Then
                dicPageKomoku.Remove(dicPageKomoku.Count)
            End If

            If recTemplateProperty.Is未入力明細非表示 OrElse recTemplateProperty.Is1ページ複数単価表 Then
                Dim int挿入行 As Integer = 0
                ' -4121 is Excel's xlShiftDown for Insert, and -4142 is its xlLineStyleNone for
                ' borders.
                Dim intLineStylen = -4121
                Dim intLineStyleo = -4142
                ' Entries are processed in reverse of the order they were recorded. When they were
                ' recorded top to bottom, inserting at a lower row leaves the row numbers of the
                ' rows still to be handled unchanged.
                For Each item1 As KeyValuePair(Of Integer, Double) In dicPage_改ページHight.Reverse
                    Dim int行ON As Integer = item1.Key
                    Dim dbl1行の高さ As Double = item1.Value
                    ' Each pass inserts a new row at int行ON, pushing the capped row down, clears
                    ' its bottom border and draws a page-break top border between the 改ページ
                    ' columns. For example, 490.5 left over gives rows of 409.5 and then 81.
                    Do
                        rng = xlookupSheet.Rows
                        rngRow = rng(int行ON)

                        rngRow.Insert(Shift:=intLineStylen)
                        runtime.ReleaseComObject(rngRow)
                        runtime.ReleaseComObject(rng)


                        rng = xlookupSheet.Rows
                        rngRow = rng(int行ON)
                        border = rngRow.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom)

                        border.LineStyle = intLineStyleo

                        runtime.ReleaseComObject(border)


                        objCell1 = xlookupSheet.Cells(int行ON, int改ページ左X)
                        objCell2 = xlookupSheet.Cells(int行ON, int改ページ右X)
                        Obj1 = xlookupSheet.Range(objCell1, objCell2)


                        border = Obj1.Borders
                        border2 = border(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop)
                        border2.LineStyle = int_Page_LineStyle
                        runtime.ReleaseComObject(border2)
                        runtime.ReleaseComObject(border)
                        runtime.ReleaseComObject(Obj1)
                        runtime.ReleaseComObject(objCell1)
                        runtime.ReleaseComObject(objCell2)


                        If dbl1行の高さ > 409.5 Then
                            rngRow.RowHeight = 409.5
                            dbl1行の高さ -= 409.5
                        Else
                            rngRow.RowHeight = dbl1行の高さ
                            dbl1行の高さ = 0
                        End If

                        ' int挿入行 counts every inserted row across all entries.
                        int挿入行 += 1

                        runtime.ReleaseComObject(rngRow)
                        runtime.ReleaseComObject(rng)

                    Loop While dbl1行の高さ > 0
                Next
            End If

            LogTest("-15", strパターンID)

            System.Threading.Thread.Sleep(500)


            '２０１９　新システム　２０２１／１１／２２　スタート

            oXls.ScreenUpdating = True
            oXls.Calculation = XlCalculation.xlCalculationAutomatic
            ' Automatic calculation is back on before the margins are set; the two-page setting is
            ' passed here as well.
            cls1.Excel_Printer_余白(_dic定数, xlookupSheet, oXls, Is２頁ごとに改頁)
            System.Threading.Thread.Sleep(100)
            LogTest("-16", strパターンID)

            runtime.ReleaseComObject(wkPageSetup)
            runtime.ReleaseComObject(xlookupSheet)
            runtime.ReleaseComObject(wkSheet)
            runtime.ReleaseComObject(wkbook)

            runtime.ReleaseComObject(rng1approx)
            runtime.ReleaseComObject(Obj1)
            runtime.ReleaseComObject(objCell1)
            runtime.ReleaseComObject(objCell2)
            runtime.ReleaseComObject(border)
            runtime.ReleaseComObject(border2)
            runtime.ReleaseComObject(rng)
            runtime.ReleaseComObject(WkSheet4)
            runtime.ReleaseComObject(wkSheet)
            runtime.ReleaseComObject(xlookupSheet)
            runtime.ReleaseComObject(wkbook)


            '２０１９　新システム　２０２１／１１／２２　終わり

            StackPanel_progress.Visibility = System.Windows.Visibility.Collapsed

            System.Threading.Thread.Sleep(500)

            LogTest("-17", strパターンID)

            Return True

        Catch ex As Exception

            ' The message shows the full exception, while both logs record only its message. The
            ' file log also records the step markers, which show how far the export got.
            MessageBox.Show("Excel_Exportに失敗しました。" & vbCrLf & ex.ToString)
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message & ":" & str追加ログ, EventLogEntryType.Warning, 1)
            Return False

        Finally
            '2019-21
            oXls.DisplayAlerts = True

        End Try


    End Function

End Class
