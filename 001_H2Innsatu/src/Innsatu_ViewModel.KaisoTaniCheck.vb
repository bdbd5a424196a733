' Supports report output in three ways. It checks whether a paged report fits an older Excel
' sheet, and otherwise hands the files to a conversion dialog. It applies margin and zoom settings
' either to a FarPoint Spread sheet or to an Excel PageSetup object. It also checks light-oil rows
' across two hierarchy trees. Both margin methods read the same keys from the constants dictionary
' and fall back to 画面拡大率による帳票縮尺の計算 when no zoom is configured; kaishi_階層単位チェック fills the check
' flags, builds an order-document tree and an estimation-result tree, walks both through a
' level-keyed dictionary shared by the two recursive helpers, and writes findings into dicPrm
' under 広島県軽油チェック.
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel.XlCellType
Imports Microsoft.Office.Interop.Excel.XlPageBreak
Imports Microsoft.Office.Interop.Excel.XlPageOrientation
Imports Microsoft.Office.Interop.Excel.XlPrintLocation
Imports Microsoft.Win32
Imports System.IO
Imports System.Windows
Imports System.Windows.Documents
Imports System.Windows.Controls
Imports System.Printing

Imports H2Classes.Model
Imports H2Classes.Model.Global_Variable
Imports H2Classes.ViewModel.UcCommand
Imports H2Classes.WPF.Design
Imports SkClasses.WPF
Imports SkClasses.Common
Imports SkClasses.Common.Excel
Imports SkClasses.Common.RefectionControl
Imports SkClasses.Common.SkStringMath
Imports SkClasses.Protection
Imports SkClasses.Win.Common
Imports SkClasses.Win.SkGcSpread
Imports SkClasses.WPF.Common
Imports SkClasses.WPF.Common.SkBindings
Imports SkClasses.WPF.ControlExtensions
Imports System.Windows.Threading
Imports H2Classes.Model.Status
Imports SkClasses.WPF.Gakusyu
Imports H2.Select

Partial Public Class Innsatu_ViewModel

    ''' <summary>
    ''' Works out how many sheet rows one page of the template uses, taking each row number from the
    ''' third argument that ExcelColRowBunkatu fills for each end of a range. For Excel versions
    ''' before 12, output is refused when pages times rows exceed 65536, the row ceiling of the
    ''' older sheet format. Version 12 and later go straight to the conversion dialog overload.
    ''' </summary>
    Public Function Combine_File_2003To2007(ByRef strFiles As String, intPagesu As Integer, recTemplateProperty As TemplateProperty) As Boolean
        Try
            Dim h2Insatu As New H2_Insatu_ViewModel
            Dim curRowStartExcel As Integer = 0
            Dim curRowEndExcel As Integer = 0
            Dim curRowsuExcel As Integer = 0
            Dim curRange As String = ""
            ' For report type 1 only 出力範囲2 counts; for every other type 出力範囲1 is added to 出力範囲2
            ' when the latter is set. Example: if the helper yields rows 5 and 44, the range
            ' contributes 44 - 5 + 1 = 40 rows.
            If recTemplateProperty.帳票種類 = 1 Then
                curRange = recTemplateProperty.出力範囲2
                ' A range without a colon makes the (1) index fail; the exception is logged and
                ' the method returns False.
                h2Insatu.ExcelColRowBunkatu(Split(curRange, ":")(0), 0, curRowStartExcel)
                h2Insatu.ExcelColRowBunkatu(Split(curRange, ":")(1), 0, curRowEndExcel)
                curRowsuExcel = curRowEndExcel - curRowStartExcel + 1
            Else
                If Not String.IsNullOrWhiteSpace(recTemplateProperty.出力範囲2) Then
                    curRange = recTemplateProperty.出力範囲2
                    h2Insatu.ExcelColRowBunkatu(Split(curRange, ":")(0), 0, curRowStartExcel)
                    h2Insatu.ExcelColRowBunkatu(Split(curRange, ":")(1), 0, curRowEndExcel)
                    curRowsuExcel = curRowEndExcel - curRowStartExcel + 1
                End If
                curRange = recTemplateProperty.出力範囲1
                h2Insatu.ExcelColRowBunkatu(Split(curRange, ":")(0), 0, curRowStartExcel)
                h2Insatu.ExcelColRowBunkatu(Split(curRange, ":")(1), 0, curRowEndExcel)
                curRowsuExcel += curRowEndExcel - curRowStartExcel + 1
            End If
            ' The row total is computed even on this path, so a malformed range fails before the
            ' dialog opens. An empty template list is passed, so the dialog gets no template
            ' properties from this overload.
            If Global_Variable.Excel_Version >= 12 Then
                Return Combine_File_2003To2007(strFiles, New List(Of TemplateProperty))
            Else
                ' Example: 1700 pages of 40 rows need 68000 rows, over 65536, so the user is
                ' warned and False is returned. 1600 pages need 64000 and pass with True, leaving
                ' strFiles unchanged.
                If intPagesu * curRowsuExcel > 65536 Then
                    Beep()
                    MessageBox.Show("このバージョンのエクセルで、作成できる最大明細数をオーバーしています。出力できません。", "注意", MessageBoxButton.OK)
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Opens the Innsatu_View_Excel dialog in "2003To2007" mode with the given files, their
    ''' directory as output path and an empty file name. strFiles is ByRef and is replaced with the
    ''' dialog's strFilePath only when ShowDialog is true. A cancelled dialog leaves it unchanged
    ''' and still returns True; only an exception returns False.
    ''' </summary>
    Public Function Combine_File_2003To2007(ByRef strFiles As String, lstTemplateProperty As List(Of TemplateProperty)) As Boolean
        Try
            Dim viewExcel As Innsatu_View_Excel = New Innsatu_View_Excel
            viewExcel.lstTemplateProperty = lstTemplateProperty
            viewExcel.Owner = Nothing
            viewExcel.strMode = "2003To2007"
            viewExcel.strFiles = strFiles
            viewExcel.strOutputPath = IO.Path.GetDirectoryName(strFiles)
            viewExcel.strFileName = ""
            If viewExcel.ShowDialog Then
                strFiles = viewExcel.strFilePath
            End If
            ' Disposal comes after strFilePath has been read out of the dialog.
            viewExcel.Dispose()
            viewExcel = Nothing
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Applies margins, zoom, cell range and fixed print options to the Spread sheet's PrintInfo.
    ''' Column and row bounds arrive 1-based and are stored 0-based, so intRowStart 1 becomes
    ''' RowStart 0. Any exception returns False without logging.
    ''' </summary>
    Public Function Excel_Printer_余白_高速化(dic定数 As Dictionary(Of String, Object), ByRef gcSS As FarPoint.Win.Spread.SheetView, bln偶数ページ挿入_する_２頁ごとの改頁 As Boolean, intColStart As Integer, intColEnd As Integer, intRowStart As Integer, intRowEnd As Integer) As Boolean
        Try
            ' -1 marks a margin as unset; a missing key leaves it at -1.
            Dim prmExcelPrinterYohaku_Top As Double = -1
            Dim prmExcelPrinterYohaku_Bottom As Double = -1
            Dim prmExcelPrinterYohaku_Left As Double = -1
            Dim prmExcelPrinterYohaku_Right As Double = -1
            Dim prmZoom As Double = 0
            ' TryParse writes 0 when it fails, so the value is reset to -1 to keep a bad entry
            ' from becoming a zero margin.
            If dic定数.ContainsKey("プリンター_余白上") AndAlso Double.TryParse(dic定数("プリンター_余白上"), prmExcelPrinterYohaku_Top) = False Then
                prmExcelPrinterYohaku_Top = -1
            End If
            If dic定数.ContainsKey("プリンター_余白下") AndAlso Double.TryParse(dic定数("プリンター_余白下"), prmExcelPrinterYohaku_Bottom) = False Then
                prmExcelPrinterYohaku_Bottom = -1
            End If
            If dic定数.ContainsKey("プリンター_余白左") AndAlso Double.TryParse(dic定数("プリンター_余白左"), prmExcelPrinterYohaku_Left) = False Then
                prmExcelPrinterYohaku_Left = -1
            End If
            If dic定数.ContainsKey("プリンター_余白右") AndAlso Double.TryParse(dic定数("プリンター_余白右"), prmExcelPrinterYohaku_Right) = False Then
                prmExcelPrinterYohaku_Right = -1
            End If
            ' A non-blank プリンター_縮小率 entry wins for zoom, and an unparsable one gives 0. Otherwise
            ' the parameter-centre setting is read through valueGet2. Only when that does not
            ' parse, including its "" default, is the screen-scale value used.
            If dic定数.ContainsKey("プリンター_縮小率") AndAlso Not String.IsNullOrWhiteSpace(dic定数("プリンター_縮小率")) Then
                If Double.TryParse(dic定数("プリンター_縮小率"), prmZoom) = False Then
                    prmZoom = 0
                End If
            Else
                If Double.TryParse(New Dictionary().valueGet2(dic定数, "パラメータセンタ設定_優先順[,]印刷等出力機能設定[,]プリンタ縮小率指定機能", ""), prmZoom) = False Then
                    prmZoom = 画面拡大率による帳票縮尺の計算()
                End If
            End If
            ' 印刷関連設定
            Dim ppi As New FarPoint.Win.Spread.PrintInfo
            ppi = gcSS.PrintInfo() ' 印刷関連設定
            ppi.PrintType = FarPoint.Win.Spread.PrintType.CellRange ' 印刷タイプ（セル範囲）
            Dim pmg As New FarPoint.Win.Spread.PrintMargin
            pmg = gcSS.PrintInfo.Margin
            ' Only positive values replace the sheet's current margin, so 0 and -1 both keep it;
            ' the Excel method below also applies 0.
            If prmExcelPrinterYohaku_Left > 0 Then
                pmg.Left = prmExcelPrinterYohaku_Left
            End If
            If prmExcelPrinterYohaku_Right > 0 Then
                pmg.Right = prmExcelPrinterYohaku_Right
            End If
            If prmExcelPrinterYohaku_Top > 0 Then
                pmg.Top = prmExcelPrinterYohaku_Top
            End If
            If prmExcelPrinterYohaku_Bottom > 0 Then
                pmg.Bottom = prmExcelPrinterYohaku_Bottom
            End If
            ppi.ColStart = intColStart - 1
            ppi.ColEnd = intColEnd - 1
            ppi.RowStart = intRowStart - 1
            ppi.RowEnd = intRowEnd - 1
            ppi.Centering = FarPoint.Win.Spread.Centering.Both
            ppi.FirstPageNumber = 1
            ppi.Margin = pmg
            ppi.Opacity = 100
            ppi.Orientation = gcSS.PrintInfo.Orientation
            ppi.ShowBorder = False
            ppi.ShowColor = True
            ppi.ShowColumnHeader = FarPoint.Win.Spread.PrintHeader.UseSpreadDefault
            ppi.ShowRowHeader = FarPoint.Win.Spread.PrintHeader.UseSpreadDefault
            ppi.ShowGrid = False
            ppi.ShowShadows = False
            ' Zoom is a percentage turned into a fraction: 90 becomes 0.9. Values outside 10–400,
            ' including the 0 from the fallback, keep the sheet's existing ZoomFactor.
            If prmZoom >= 10 AndAlso prmZoom <= 400 Then
                ppi.ZoomFactor = prmZoom / 100
            Else
                ppi.ZoomFactor = gcSS.PrintInfo.ZoomFactor
            End If
            ppi.EnhancePreview = False
            ppi.ShowPrintDialog = False
            ppi.AbortMessage = "出力をキャンセルしますか?"
            ppi.Preview = False

            ' --- [印刷プレビューの改頁を表示（偶数頁）を表示する]を「する」にした場合に横方向を排除する 20190802 ---
            If bln偶数ページ挿入_する_２頁ごとの改頁 Then
                ppi.Orientation = FarPoint.Win.Spread.PrintOrientation.Portrait
            End If

            gcSS.PrintInfo = ppi
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 帳票シートの縮尺を画面拡大率に合わせて自動調整する値を取得
    ''' </summary>
    Public Function 画面拡大率による帳票縮尺の計算() As Double
        ' Returns a zoom percentage. With the IH flag, the scales 1.25, 1.5 and 1.75 all give 90;
        ' without it they give 97, 96 and 95. Any other scale gives 0, which both margin methods
        ' treat as out of range, leaving zoom unchanged. Matching uses exact Double equality, so
        ' 1.2500001 falls to Case Else. Example: scale 1.5 without the flag gives 96, a Spread
        ' ZoomFactor of 0.96.
        Try
            Dim dblReturn As Double = 0
            If H2_Insatu.gblnIH版 Then
                Select Case H2_Insatu.gdbl拡大率
                    Case 1.25
                        dblReturn = 90
                    Case 1.5
                        dblReturn = 90
                    Case 1.75
                        dblReturn = 90
                    Case Else '標準の拡大率が100%
                        dblReturn = 0
                End Select
            Else
                Select Case H2_Insatu.gdbl拡大率
                    Case 1.25
                        dblReturn = 97
                    Case 1.5
                        dblReturn = 96
                    Case 1.75
                        dblReturn = 95
                    Case Else '標準の拡大率が125%
                        dblReturn = 0
                End Select
            End If
            Return dblReturn
        Catch ex As Exception
            ' Exceptions go back to the caller rather than being logged here.
            Throw ex
        End Try
    End Function

#Region "Excel_Printer_余白"
    ''' <summary>
    ''' Applies the same settings as the Spread method, through late binding, to an Excel
    ''' worksheet's PageSetup, with oXls used for unit conversion. Returns False on any exception.
    ''' </summary>
    Public Function Excel_Printer_余白(dic定数 As Dictionary(Of String, Object), ByRef FromSheet As Object, oXls As Object, bln偶数ページ挿入_する_２頁ごとの改頁 As Boolean) As Boolean
        Dim PageSetUp As Object

        Try
            Dim prmExcelPrinterYohaku_Top As Double = -1
            Dim prmExcelPrinterYohaku_Bottom As Double = -1
            Dim prmExcelPrinterYohaku_Left As Double = -1
            Dim prmExcelPrinterYohaku_Right As Double = -1
            Dim prmZoom As Double = 0
            If dic定数.ContainsKey("プリンター_余白上") AndAlso Double.TryParse(dic定数("プリンター_余白上"), prmExcelPrinterYohaku_Top) = False Then
                prmExcelPrinterYohaku_Top = -1
            End If
            If dic定数.ContainsKey("プリンター_余白下") AndAlso Double.TryParse(dic定数("プリンター_余白下"), prmExcelPrinterYohaku_Bottom) = False Then
                prmExcelPrinterYohaku_Bottom = -1
            End If
            If dic定数.ContainsKey("プリンター_余白左") AndAlso Double.TryParse(dic定数("プリンター_余白左"), prmExcelPrinterYohaku_Left) = False Then
                prmExcelPrinterYohaku_Left = -1
            End If
            If dic定数.ContainsKey("プリンター_余白右") AndAlso Double.TryParse(dic定数("プリンター_余白右"), prmExcelPrinterYohaku_Right) = False Then
                prmExcelPrinterYohaku_Right = -1
            End If
            If dic定数.ContainsKey("プリンター_縮小率") AndAlso Not String.IsNullOrWhiteSpace(dic定数("プリンター_縮小率")) Then
                If Double.TryParse(dic定数("プリンター_縮小率"), prmZoom) = False Then
                    prmZoom = 0
                End If
            Else
                If Double.TryParse(New Dictionary().valueGet2(dic定数, "パラメータセンタ設定_優先順[,]印刷等出力機能設定[,]プリンタ縮小率指定機能", ""), prmZoom) = False Then
                    prmZoom = 画面拡大率による帳票縮尺の計算()
                End If
            End If

            PageSetUp = FromSheet.PageSetUp
            With PageSetUp
                ' Margin values are treated as millimetres: divided by 10 to centimetres, then
                ' converted to points, so 15 becomes 1.5 cm. Here 0 is applied; only the -1 unset
                ' marker is skipped.
                If prmExcelPrinterYohaku_Top >= 0 Then .TopMargin = oXls.CentimetersToPoints(prmExcelPrinterYohaku_Top / 10)
                If prmExcelPrinterYohaku_Left >= 0 Then .LeftMargin = oXls.CentimetersToPoints(prmExcelPrinterYohaku_Left / 10)
                If prmExcelPrinterYohaku_Right >= 0 Then .RightMargin = oXls.CentimetersToPoints(prmExcelPrinterYohaku_Right / 10)
                If prmExcelPrinterYohaku_Bottom >= 0 Then .BottomMargin = oXls.CentimetersToPoints(prmExcelPrinterYohaku_Bottom / 10)
                ' Excel's Zoom takes the percentage itself, unlike Spread's fraction; out-of-range
                ' values, including 0, leave the current zoom.
                If prmZoom >= 10 AndAlso prmZoom <= 400 Then
                    .Zoom = prmZoom
                End If
            End With

            ' --- [印刷プレビューの改頁を表示（偶数頁）を表示する]を「する」にした場合に横方向を排除する 20190802 ---
            If bln偶数ページ挿入_する_２頁ごとの改頁 Then
                PageSetUp.Orientation = Microsoft.Office.Interop.Excel.XlPageOrientation.xlPortrait
            End If

            Return True
        Catch ex As Exception
            Return False
        Finally
            ' Runs after both the return and the exception paths, releasing the COM PageSetup
            ' reference taken from the sheet.
            Call New SkClasses.Common.Runtime.Mershal().ReleaseComObject(PageSetUp)
            PageSetUp = Nothing
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Sets 14 check flags in dicPrm to the string "True" through ValueSet: nine in the 積上 group
    ''' and five in the 発注 group. kaishi_階層単位チェック calls this before building its trees. Errors are
    ''' logged and also shown to the user.
    ''' </summary>
    Public Sub チェック項目準備(dicPrm As Dictionary(Of String, Object))
        Try
            Dim dic As New Dictionary()
            dic.ValueSet(dicPrm, "チェック_積上_名規", "True")
            dic.ValueSet(dicPrm, "チェック_積上_数量", "True")
            dic.ValueSet(dicPrm, "チェック_積上_単位", "True")
            dic.ValueSet(dicPrm, "チェック_積上_単価", "True")
            dic.ValueSet(dicPrm, "チェック_積上_金額", "True")
            dic.ValueSet(dicPrm, "チェック_積上_共通仮設費_明細", "True")
            dic.ValueSet(dicPrm, "チェック_積上_現場管理費_明細", "True")
            dic.ValueSet(dicPrm, "チェック_積上_一般管理費_明細", "True")
            dic.ValueSet(dicPrm, "チェック_積上_明細ユーザー集計", "True")

            dic.ValueSet(dicPrm, "チェック_発注_名規", "True")
            dic.ValueSet(dicPrm, "チェック_発注_数量", "True")
            dic.ValueSet(dicPrm, "チェック_発注_単位", "True")
            dic.ValueSet(dicPrm, "チェック_発注_施工P条件", "True")
            dic.ValueSet(dicPrm, "チェック_発注_明細", "True")
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds two hierarchy trees and looks for light-oil rows whose スタンド/パトロール kinds conflict,
    ''' recording the outcome in dicPrm under 広島県軽油チェック. Returns True on completion, or False after
    ''' logging if anything throws, for example when dicPrm has no 明細 key.
    ''' </summary>
    Public Function kaishi_階層単位チェック(ByRef dicPrm As Dictionary(Of String, Object))
        Try
            Dim dicTemp As New Dictionary(Of String, Object)
            Dim [Lib] As New SkClasses.Common.SkStringMath.SkStringData
            Dim dic As New Dictionary()
            ' dicTemp carries 最大工事番号 = "10" into both G2_SS_MakeHyoList calls.
            dic.ValueSet(dicTemp, "最大工事番号", "10")
            ' For a unit-price generation earlier than the cut-off date the old check runs first,
            ' and execution then continues into the current check as well.
            If dicPrm.ContainsKey("単価世代") AndAlso IsDate(dicPrm("単価世代")) AndAlso CDate(dicPrm("単価世代")) < CDate("2016/12/01") Then
                kaishi_階層単位チェック_Old(dicPrm, dicTemp)
            End If
            チェック項目準備(dicPrm)

            Dim lstZenhyoListDefault As New List(Of ZenhyoList)
            Dim lstZenhyoListSaiyo As New List(Of ZenhyoList)
            Dim lstMainDataMorotoDefault As New List(Of Row_U000_U040)
            Dim lstMainDataMorotoSaiyo As New List(Of Row_U000_U040)
            Dim lstTreeView_ModelMorotoDefault As New List(Of TreeView_Model)
            Dim lstTreeView_ModelMorotoSaiyo = New List(Of TreeView_Model)

            ' Pdf明細 is added as "" when absent so the direct read below cannot throw.
            If dicPrm.ContainsKey("Pdf明細") = False Then dicPrm.Add("Pdf明細", "")

            Dim sストリングPdf明細 As String = dicPrm("Pdf明細")
            Dim dicPrmPdf明細 As New Dictionary(Of String, Object)
            ' The serialized order-document detail string is turned back into a dictionary, which
            ' feeds the "Default" tree; the 明細 string below feeds the "Saiyo" tree.
            dic.dicserializeReverce(0, dicPrmPdf明細, sストリングPdf明細)
            Dim viewH2Innsatu As New H2_Insatu_ViewModel
            lstMainDataMorotoDefault = viewH2Innsatu.階層単位チェックデータ準備_発注図書(dicPrmPdf明細, lstMainDataMorotoDefault)

            Dim dicTitleLabel発注 As New Dictionary(Of String, Object)
            Dim dicTitleLabel内訳 As New Dictionary(Of String, Object)
            ' A failed list or tree build only shows a message; processing continues with whatever
            ' the lists hold.
            If viewH2Innsatu.G2_SS_MakeHyoList(True, Nothing, lstZenhyoListDefault, lstMainDataMorotoDefault, "コード:名称/規格", dicTitleLabel発注, dicTemp) = False Then
                MessageBox.Show("表の一覧作成に失敗しました。")
            End If

            Dim dicSetTreeMode As New Dictionary(Of Integer, Boolean)
            Dim dicReturn As New Dictionary(Of Integer, Boolean)
            Dim gtv As New System.Windows.Controls.TreeView
            Dim newTreeViewModelDefault As IEnumerable(Of TreeView_Model)
            Dim newTreeViewModelSaiyo As IEnumerable(Of TreeView_Model)
            ' dicSetTreeMode, dicReturn and gtv are shared by both TreeView_Make calls.
            If TreeView_Make("コード:名称/規格", 0, lstZenhyoListDefault, 1, newTreeViewModelDefault, dicSetTreeMode, dicReturn, gtv) = False Then
                MessageBox.Show("表の一覧から階層ツリーの作成に失敗しました。")
            End If

            Dim ストリング明細 As String = dicPrm("明細")
            lstMainDataMorotoSaiyo = viewH2Innsatu.階層単位チェックデータ準備_積算結果(ストリング明細, lstMainDataMorotoSaiyo)

            If viewH2Innsatu.G2_SS_MakeHyoList(True, Nothing, lstZenhyoListSaiyo, lstMainDataMorotoSaiyo, "コード:名称/規格", dicTitleLabel内訳, dicTemp) = False Then
                MessageBox.Show("表の一覧作成に失敗しました。")
            End If

            If TreeView_Make("コード:名称/規格", 0, lstZenhyoListSaiyo, 1, newTreeViewModelSaiyo, dicSetTreeMode, dicReturn, gtv) = False Then
                MessageBox.Show("表の一覧から階層ツリーの作成に失敗しました。")
            End If

            ' If a tree build left its output unset, ToList raises here and the method returns
            ' False after logging.
            lstTreeView_ModelMorotoDefault = newTreeViewModelDefault.ToList()
            lstTreeView_ModelMorotoSaiyo = newTreeViewModelSaiyo.ToList()

            '広島県固有の「原油」が「スタンド」で存在して 「パトロール」は管理規則で任意に追加するもの（ほとんどの場合 存在しない）なので、課題 104472 の処理を追加。2018.02.22
            'マージされる子単価表のツリー階層に関連付けて任意に追加した「軽油」もチェック対象に含める 20191022
            Dim dic軽油 As New Dictionary(Of String, String)
            Dim intセグメント As Integer = 0
            Dim str結果 As String = ""
            ' In the first pass over the order-document tree, dic軽油 records the text of each スタンド
            ' and パトロール row keyed by tree level, e.g. "3_スタンド". str結果 receives the advisory
            ' message when both kinds appear at one level. Top-level rows are compared without the
            ' full-width conversion the helper applies.
            For Each item In lstTreeView_ModelMorotoDefault
                ' intセグメント counts the top-level items that have children.
                If item.Children.Count > 0 Then
                    intセグメント += 1
                    レベル単位の軽油チェック(str結果, item, intセグメント, dic軽油)
                End If

                If item.Text.Contains("スタンド") Then
                    If dic軽油.ContainsKey(item.Level.ToString() & "_" & "スタンド") Then
                        dic軽油(item.Level.ToString() & "_" & "スタンド") = item.Text
                    Else
                        dic軽油.Add(item.Level.ToString() & "_" & "スタンド", item.Text)
                    End If
                End If
            Next

            '子単価表の発注図書の「軽油」と積算結果の「軽油」のどちらがスタンドで どちらがパトロールなのか判断がつかないため
            '積算結果の行しかない場合にチェックする 20191023
            intセグメント = 0
            ' The second pass runs only when the first found no mixture, so a stored result is
            ' either the advisory message or replacement lines, never both.
            If String.IsNullOrWhiteSpace(str結果) Then
                '親単価表も子単価表も発注図書が「原油」でパトロールがないデフォルトの場合
                For Each item In lstTreeView_ModelMorotoSaiyo
                    If item.Children.Count > 0 Then
                        intセグメント += 1
                        レベル単位の軽油チェック_積算結果(str結果, item, intセグメント, dic軽油)
                    End If

                    ' A top-level estimation row containing スタンド whose level was recorded from the
                    ' order document adds a line in the form L002=ID;名称規格=text;置換先=スタンド. Its ID is
                    ' read from item.Item through PrmGet.
                    If item.Text.Contains("スタンド") Then
                        If dic軽油.ContainsKey(item.Level.ToString() & "_" & "スタンド") Then
                            If Not String.IsNullOrWhiteSpace(str結果) Then str結果 &= vbCrLf
                            str結果 &= "L002=" & [Lib].PrmGet(item.Item, "ID") & ";名称規格=" & item.Text & ";置換先=スタンド"
                        End If
                    End If
                Next
            End If

            ' The new result comes first and any earlier 広島県軽油チェック value follows after a line
            ' break.
            If Not String.IsNullOrWhiteSpace(str結果) Then
                If Not String.IsNullOrWhiteSpace(dic.ValueGet(dicPrm, "広島県軽油チェック", "")) Then
                    str結果 &= vbCrLf & dic.ValueGet(dicPrm, "広島県軽油チェック", "")
                End If
                dic.ValueSet(dicPrm, "広島県軽油チェック", str結果)
            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Walks a node's children recursively, descending into each child's own children before
    ''' examining the child itself. Text is widened with StrConv so half-width katakana such as
    ''' ｽﾀﾝﾄﾞ match スタンド. Rows mentioning ガソリン without 軽油 are skipped, but only after their children
    ''' have been visited.
    ''' </summary>
    Private Function レベル単位の軽油チェック(ByRef str結果 As String, lstTreeView_Model As TreeView_Model, intKaisoNo As Integer, ByRef dic軽油 As Dictionary(Of String, String)) As Boolean
        Try
            Dim str結果作成 As String = "対象の単価表の発注図書の明細の軽油にはスタンドとパトロールが混在して存在します。 " & vbCrLf &
            "システムでは、自動で軽油の種類を設定できないため、お手数をおかけしますが、" & vbCrLf &
            "お客様自身で確認の上、明細の軽油の選択を行ってください。" & vbCrLf &
            "軽油の指定は、「置換」タブで、軽油行を選択し、続けて「関連明細へ置換」ボタンをクリックして、" & vbCrLf &
            "目的の軽油を選択できます。" & vbCrLf &
            "※子単価表が機械運転単価表の時など、「置換」タブがないことがあります" & vbCrLf &
            "その場合は、お手数ですが特別単価表に変換して置き換えてください。"
            For Each item In lstTreeView_Model.Children
                If item.Children.Count > 0 Then
                    intKaisoNo += 1
                    レベル単位の軽油チェック(str結果, item, intKaisoNo, dic軽油)
                End If

                If (StrConv(item.Text, VbStrConv.Wide, 0).Contains(StrConv("ガソリン", VbStrConv.Wide, 0))) AndAlso Not (item.Text.Contains("軽油")) Then Continue For

                ' A スタンド row at a level that already has a パトロール entry sets the advisory message.
                ' Otherwise its text is recorded, and the latest text wins for that key.
                If StrConv(item.Text, VbStrConv.Wide, 0).Contains("スタンド") Then
                    If dic軽油.ContainsKey(item.Level.ToString() & "_" & "パトロール") Then
                        ' str結果 is overwritten, not appended, so repeated mixtures still yield one
                        ' message.
                        str結果 = str結果作成
                    Else
                        If dic軽油.ContainsKey(item.Level.ToString() & "_" & "スタンド") Then
                            dic軽油(item.Level.ToString() & "_" & "スタンド") = item.Text
                        Else
                            dic軽油.Add(item.Level.ToString() & "_" & "スタンド", item.Text)
                        End If
                    End If

                End If

                ' A パトロール row is always recorded and sets the message if its level already holds a
                ' スタンド entry, so the mix is found whichever kind comes first.
                If StrConv(item.Text, VbStrConv.Wide, 0).Contains("パトロール") Then
                    If dic軽油.ContainsKey(item.Level.ToString() & "_" & "パトロール") Then
                        dic軽油(item.Level.ToString() & "_" & "パトロール") = item.Text
                    Else
                        dic軽油.Add(item.Level.ToString() & "_" & "パトロール", item.Text)
                    End If

                    If dic軽油.ContainsKey(item.Level.ToString() & "_" & "スタンド") Then
                        str結果 = str結果作成
                    End If
                End If
            Next
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Counterpart for the estimation result: each パトロール row at a level where dicPDF軽油 holds an
    ''' order-document スタンド entry appends a replacement line, with line breaks between lines.
    ''' Example: an order row with スタンド at level 3 and estimation row ID 123 "軽油 パトロール" at level 3
    ''' give L002=123;名称規格=軽油 パトロール;置換先=スタンド. The dictionary is only read here.
    ''' </summary>
    Private Function レベル単位の軽油チェック_積算結果(ByRef str結果 As String, lstTreeView_Model As TreeView_Model, intKaisoNo As Integer, ByRef dicPDF軽油 As Dictionary(Of String, String)) As Boolean
        Try
            For Each item In lstTreeView_Model.Children
                If item.Children.Count > 0 Then
                    intKaisoNo += 1
                    レベル単位の軽油チェック_積算結果(str結果, item, intKaisoNo, dicPDF軽油)
                End If

                If (StrConv(item.Text, VbStrConv.Wide, 0).Contains(StrConv("ガソリン", VbStrConv.Wide, 0))) AndAlso Not (item.Text.Contains("軽油")) Then Continue For

                If StrConv(item.Text, VbStrConv.Wide, 0).Contains("パトロール") Then
                    If dicPDF軽油.ContainsKey(item.Level.ToString() & "_" & "スタンド") Then
                        If Not String.IsNullOrWhiteSpace(str結果) Then str結果 &= vbCrLf
                        str結果 &= "L002=" & item.ID & ";名称規格=" & item.Text & ";置換先=スタンド"
                    End If
                End If
            Next
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
End Class
