' Works out, for each record sent to the estimate and breakdown printouts, which template sheet,
' page and row it falls on, and copies template header cells when a page break needs them. The
' caller passes its running record count, sheet, page and construction-number state by reference.
' The first function rewrites these in place, so a forced page break carries into the next call.
' It returns -1 for a record before the sheet's first data row, the 1-based row within the page
' otherwise, and 0 after an exception. The second function hands the cell copy to a new
' H2_Insatu_ViewModel and turns its Boolean result into -1 or 0.
Option Strict Off
Imports H2.Innsatu
Imports System.ComponentModel
Imports System.Windows
Imports DORVEVIA.Innsatu.Common.H2_CommonCode
Imports GrapeCity.Windows.SpreadGrid
Imports DORVEVIA.Innsatu.Common
Imports DORVEVIA.Innsatu.Select
Imports DORVEVIA.Innsatu.Kihon
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.Collections
Imports GrapeCity.Documents.Excel
Imports GrapeCity.Spreadsheet.Data
Imports GrapeCity.Documents.Drawing
Imports FarPoint.Excel
Imports FarPoint.Win.Spread
Imports GrapeCity.Windows.SpreadGrid.Excel
Imports GrapeCity.Windows.SpreadGrid.Design
Imports GrapeCity.Windows.SpreadGrid.Properties
Imports GrapeCity.Windows.SpreadGrid.Base
Imports GrapeCity.Windows.SpreadGrid.Printing
Imports DORVEVIA.Innsatu.Select.H2_CommonCode_Select
Imports SkClasses.WPF.Gakusyu

Namespace Global.H2.Innsatu
    Partial Public Class H2_Insatu_ViewModelHyoji
        Implements IDisposable, INotifyPropertyChanged

        '2024/5/7 DORVEVIA No30783_【V_1-501】新しいフォルダーを使用した場合の記憶について検討_20240416

        ''' <summary>
        ''' 見積書・内訳書 出力用　データ出力判定(計算)メソッド
        ''' </summary>
        ''' <param name="intPrintType">1:見積書、2:内訳書</param>
        ''' <param name="intSheetNo">シート番号</param>
        ''' <param name="intPage">ページ番号</param>
        ''' <param name="intPageDataNo">ページ毎レコード番号</param>
        ''' <param name="intRecCnt">レコードカウント</param>
        ''' <param name="recTemplateProperty">テンプレート属性</param>
        ''' <returns>データ出力判定</returns>
        ''' <remarks>見積書,内訳書、予算書、計算書で使用</remarks>
        Private Function G2_GetAtaiData_Komoku_SyuturyokuHantei(ByVal intPrintType As Integer _
                                   , ByRef intSheetNo As Integer _
                                   , ByRef intPage As Integer _
                                   , ByRef intPageDataNo As Integer _
                                   , ByRef intRecCnt As Integer _
                                   , ByRef recTemplateProperty As TemplateProperty _
                                   , ByVal intSekkeiNo As Integer _
                                   , ByRef intSekkeiNoOld As Integer _
                                   , ByVal intPageOffset As Integer _
                                   , ByRef intKojiPageOffset As Integer _
                                   , ByVal strkomoku As String _
                                   , ByVal bln前ページの続き As Boolean _
                                   , ByVal DicPageKomoku As Dictionary(Of Integer, String)) As Integer
            Try

                ' wSS reads a named parameter out of the template's definition text, and wk reads
                ' the page-break limit from _dic定数.
                Dim wSS As New SkClasses.Common.SkStringMath.SkStringData
                Dim wk As New SkClasses.Common.Dictionary

                Select Case intSheetNo
                    Case 1 '1シート目
                        ' A non-numeric template value only raises a message box, and processing
                        ' continues.
                        If IsNumeric(recTemplateProperty.開始レコード1) = False Then
                            MessageBox.Show("このテンプレートの開始レコード1が正しくありません。⇒" & recTemplateProperty.開始レコード1)
                        End If
                        ' A record before sheet 1's first data row returns -1 with no ByRef value
                        ' changed, so the caller can skip it.
                        If intRecCnt < recTemplateProperty.開始レコード1 Then Return -1
                        If intPrintType = 1 Then '見積書は開始レコード2まで処理する
                            If IsNumeric(recTemplateProperty.開始レコード2) = False Then
                                MessageBox.Show("このテンプレートの開始レコード2が正しくありません。⇒" & recTemplateProperty.開始レコード2)
                            End If
                            ' The third start row is checked only when the template defines a
                            ' third output range.
                            If String.IsNullOrWhiteSpace(recTemplateProperty.出力範囲3) = False Then
                                If IsNumeric(recTemplateProperty.開始レコード3) = False Then
                                    MessageBox.Show("このテンプレートの開始レコード3が正しくありません。⇒" & recTemplateProperty.開始レコード3)
                                End If
                            End If
                            ' Only print type 1 moves records past sheet 1's last row to sheet 2.
                            ' Other types keep computing pages on sheet 1.
                            If intRecCnt > recTemplateProperty.終了レコード1 Then intSheetNo = 2
                        End If
                    Case 2 '2シート目
                        ' Sheet 2 also answers -1 for records before its first data row.
                        If intRecCnt < recTemplateProperty.開始レコード2 Then Return -1 'その他見出、工事、大項目、中項目
                    Case 3
                        MessageBox.Show("要修正　2024/06/04 Yamada No30827 出力範囲3　追加")

                End Select
                ' Sheet 2 and 3 bounds stay 0 when the template value is not numeric. Sheet 1
                ' bounds are taken as they are.
                Dim intStartRecCnt1 As Integer = 0
                Dim intEndRecCnt1 As Integer = 0
                Dim intStartRecCnt2 As Integer = 0
                Dim intEndRecCnt2 As Integer = 0
                Dim intStartRecCnt3 As Integer = 0
                Dim intEndRecCnt3 As Integer = 0
                ' The caller's page is kept so that a construction-number break is forced only
                ' when the record would otherwise stay on the same page.
                Dim intPageSave As Integer = intPage
                intStartRecCnt1 = recTemplateProperty.開始レコード1
                intEndRecCnt1 = recTemplateProperty.終了レコード1
                If IsNumeric(recTemplateProperty.開始レコード2) = True Then
                    intStartRecCnt2 = recTemplateProperty.開始レコード2
                End If
                If IsNumeric(recTemplateProperty.終了レコード2) = True Then
                    intEndRecCnt2 = recTemplateProperty.終了レコード2
                End If
                If IsNumeric(recTemplateProperty.開始レコード3) = True Then
                    intStartRecCnt3 = recTemplateProperty.開始レコード3
                End If
                If IsNumeric(recTemplateProperty.終了レコード3) = True Then
                    intEndRecCnt3 = recTemplateProperty.終了レコード3
                End If
                '開始レコードと終了レコードの中間であればレコードを出力する
                Select Case intSheetNo
                    Case 1 '１シート目

                        ' Sheet 1 pages are zero-based. For example, with rows 10 to 29 (20 per
                        ' page) and record 45, the page is 35 \ 20 = 1 and the row is 45 - 10 - 20
                        ' + 1 = 16.
                        intPage = (intRecCnt - intStartRecCnt1) \ (intEndRecCnt1 - intStartRecCnt1 + 1)
                        intPageDataNo = intRecCnt - intStartRecCnt1 - (intEndRecCnt1 - intStartRecCnt1 + 1) * intPage + 1

                        ' The break applies only to report kind 1 with per-construction paging
                        ' switched on.
                        If intPageSave = intPage And recTemplateProperty.帳票種類 = 1 Then
                            If recTemplateProperty.工事費単位で改ページする = True Then
                                '工事番号が変わったら改ページする
                                If intSekkeiNo <> intSekkeiNoOld And intSekkeiNo <= CType(wk.ValueGet(_dic定数, "最大工事番号", "10"), Integer) Then
                                    ' Storing the new number stops the next record of the same
                                    ' construction from breaking again.
                                    intSekkeiNoOld = intSekkeiNo
                                    '改ページとしてワークをセット
                                    intPage += 1
                                    intKojiPageOffset = intPage + intPageOffset
                                    intPageDataNo = 1
                                    ' The count is moved to the start of the new page, for example
                                    ' 1 + 2 * 20 = 41, so the caller continues from there. The
                                    ' sheet switches to 2 for the next call.
                                    intRecCnt = 1 + (intPage * (intEndRecCnt1 - intStartRecCnt1 + 1))
                                    intSheetNo = 2
                                End If
                            End If
                        End If

                        '直接工事費のページ

                        If IsNumeric(wSS.PrmGet(recTemplateProperty.定義情報, "直接工事費で改ページするレベル")) And
                                           recTemplateProperty.帳票種類 = 1 And
                                           String.IsNullOrWhiteSpace(strkomoku) Then
                            ' A record with no item name that continues the previous page is
                            ' placed at row 1 of the page numbered by the count of DicPageKomoku.
                            ' This only applies when the definition text gives a numeric
                            ' 直接工事費で改ページするレベル.
                            If bln前ページの続き = True Then

                                intPage = DicPageKomoku.Count
                                intPageDataNo = 1
                                intRecCnt = 1 + (intPage * (intEndRecCnt1 - intStartRecCnt1 + 1))

                            End If
                        End If

                    Case 2 '２シート目
                        ' Sheet 2 pages are 1-based. For example, with rows 5 to 34 (30 per page)
                        ' and record 70, the page is (65 \ 30) + 1 = 3 and the row is 70 - 5 - 60
                        ' + 1 = 6.
                        intPage = ((intRecCnt - intStartRecCnt2) \ (intEndRecCnt2 - intStartRecCnt2 + 1)) + 1
                        intPageDataNo = intRecCnt - intStartRecCnt2 - ((intEndRecCnt2 - intStartRecCnt2 + 1) * (intPage - 1)) + 1

                        If recTemplateProperty.帳票種類 = 1 Then
                            If recTemplateProperty.工事費単位で改ページする = True Then
                                '工事番号が変わったら改ページする
                                If intSekkeiNo <> intSekkeiNoOld And intSekkeiNo <= CType(wk.ValueGet(_dic定数, "最大工事番号", "10"), Integer) Then
                                    ' The old construction number is updated even when no break
                                    ' follows.
                                    intSekkeiNoOld = intSekkeiNo
                                    '改ページとしてワークをセット
                                    If intPageDataNo > 1 Then
                                        ' No break is forced if the record already sits on row 1,
                                        ' so no empty page is produced.
                                        intPage += 1
                                        intKojiPageOffset = intPage + intPageOffset
                                        intPageDataNo = 1
                                        ' The count becomes sheet 1's row count plus the rows of
                                        ' the earlier sheet 2 pages plus 1. For example, 20 + 2 *
                                        ' 30 + 1 = 81 for page 3.
                                        intRecCnt = intEndRecCnt1 - intStartRecCnt1 + 1 + ((intPage - 1) * (intEndRecCnt2 - intStartRecCnt2 + 1)) + 1
                                    End If
                                End If
                            End If
                        End If
                        ' Unlike sheet 1, this continued-item rule does not depend on the
                        ' 直接工事費で改ページするレベル parameter.
                        If recTemplateProperty.帳票種類 = 1 Then
                            If String.IsNullOrWhiteSpace(strkomoku) Then
                                If bln前ページの続き = True Then
                                    intPage = DicPageKomoku.Count
                                    intPageDataNo = 1
                                    intRecCnt = intEndRecCnt1 - intStartRecCnt1 + 1 + ((intPage - 1) * (intEndRecCnt2 - intStartRecCnt2 + 1)) + 1
                                End If
                            End If
                        End If

                    Case Else
                        ' Any sheet number other than 1 or 2 ends here, including 3, and the
                        ' function returns intPageDataNo as the caller passed it.
                        MessageBox.Show("シート番号が不正です。⇒" & intSheetNo)
                End Select

                ' On success the result is at least 1, which keeps it apart from -1 (skip) and 0
                ' (error).
                Return intPageDataNo
            Catch ex As Exception
                ' The error is shown, logged to both the event log and the file log, and answered
                ' with 0.
                MessageBox.Show("データ出力判定の計算に失敗しました。")
                '2024/5/7 DORVEVIA No30783_【V_1-501】新しいフォルダーを使用した場合の記憶について検討_20240416
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                Return 0
            End Try
        End Function
        ''' <summary>
        ''' 見積書・内訳書 出力用　項目コピー＆項目別改ページ
        ''' </summary>
        ''' <param name="intSheetNo">シート番号</param>
        ''' <param name="intPage">ページ番号</param>
        ''' <param name="GcSpTemplate">テンプレートシート</param>
        ''' <param name="GcSp">出力シート</param>
        ''' <returns>-1:コピーした</returns>
        ''' <remarks>0:コピー失敗</remarks>
        Private Function G2_GetAtaiData_Kaipage(ByVal intSheetNo As Integer,
                                                ByVal recTemplateProperty As TemplateProperty,
                                                ByRef intPage As Integer,
                                                ByRef GcSpTemplate As GcSpreadGrid,
                                                ByRef GcSp As GcSpreadGrid) As Integer
            ' A separate H2_Insatu_ViewModel instance performs the copy. The pass-in offset is 0.
            Dim vm As New H2_Insatu_ViewModel

            Try
                '1.項目コピー
                '改ページ処理は見出01～10をコピー 直接工事費で改ページする場合１～９だけ
                If vm.G2_SS_CellCopy(intSheetNo,
                                        recTemplateProperty,
                                        GcSpTemplate,
                                        GcSp,
                                        intPage,
                                        0) = False Then
                    ' The failure is raised as an exception so that it goes through the same
                    ' logging path as any other error.
                    Throw New Exception("改ページ処理のためのSS項目コピーに失敗しました。")
                Else
                    ' -1 tells the caller the header cells were copied for the new page.
                    Return -1 'コピーした
                End If
            Catch ex As Exception
                '2024/5/7 DORVEVIA No30783_【V_1-501】新しいフォルダーを使用した場合の記憶について検討_20240416
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                ' 0 tells the caller the copy failed, and the reason has already been written to
                ' both logs.
                Return 0
            End Try
        End Function
    End Class
End Namespace
