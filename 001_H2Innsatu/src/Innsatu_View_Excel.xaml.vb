' Runs a WPF dialog that drives one Excel instance through COM to edit, preview, print, save as
' Excel, export to PDF, or convert to xlsx a workbook built from the files in strFiles.
' Window_Initialized starts a hidden Excel and records its process ID. Window_Loaded has the view
' model combine the files into BooksExcel, BookExcel and SheetExcel, reorders and renames the
' sheets, and then starts a one-shot timer. Action_Timer_Tick does the work for the current
' strMode, sets DialogResult, and in most modes closes the books and quits Excel. Workbook events
' and a second timer close the dialog when the user shuts the workbook, and Window_Closed releases
' whatever COM objects are still held.
Option Strict Off
Imports System
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Shapes
Imports System.Xml.XPath
Imports SkClasses
Imports SkClasses.Common.Runtime
Imports SkClasses.Common.Diagnostics
Imports SkClasses.Common.Dictionary
Imports SkClasses.Win.Win32
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports SkClasses.Common.SkLog
Imports System.IO.Compression

''' <summary>
''' Modal window whose public fields (strMode, strFiles, strFileName, strOutputPath, strMode_org,
''' lstTemplateProperty, intProcessID_h2_innsatu) are read during Loaded and the timer tick, so they
''' must be set before the window is shown. Callers read the outcome from DialogResult, blnFileOut
''' and strFilePath.
''' </summary>
Public Class Innsatu_View_Excel
    Inherits System.Windows.Window
    Implements IDisposable

    ''' <summary>
    ''' Starts empty. The PDF branch replaces it with H2_Insatu.gdic定数 only when that dictionary has
    ''' entries, and then looks up the PDF printer setting in it.
    ''' </summary>
    Public _gdic定数 As New System.Collections.Generic.Dictionary(Of String, Object)
    Public Sub New()

        Try
            InitializeComponent()
            ' Both timers are created disabled with a one-second interval, and each tick handler
            ' stops its own timer first, so every start produces exactly one tick. Deferring the
            ' work to a tick lets Loaded return and the window render before Excel is shown or
            ' closed.
            _Action_Timer = New System.Windows.Threading.DispatcherTimer(System.Windows.Threading.DispatcherPriority.Normal)
            '		作成したメソッド処理を追加
            _Action_Timer.IsEnabled = False '		タイマーイベントの処理の最初にFalseに設定する(タイマー1回起動）
            _Action_Timer.Interval = New TimeSpan(0, 0, 1) '		タイマーの間隔を指定する
            AddHandler _Action_Timer.Tick, AddressOf Action_Timer_Tick
            ' Enabled by the workbook events, never by Loaded. Its tick sets DialogResult, which
            ' closes the dialog outside the Excel event callback that requested it.
            _Close_Timer = New System.Windows.Threading.DispatcherTimer(System.Windows.Threading.DispatcherPriority.Normal)
            '		作成したメソッド処理を追加
            _Close_Timer.IsEnabled = False '		タイマーイベントの処理の最初にFalseに設定する(タイマー1回起動）
            _Close_Timer.Interval = New TimeSpan(0, 0, 1) '		タイマーの間隔を指定する
            AddHandler _Close_Timer.Tick, AddressOf Close_Timer_Tick
        Catch ex As Exception
            ' A failure here is only logged. The window still initializes, but any timer left
            ' Nothing will make later Start or Enabled calls fail.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

    End Sub
    ''' <summary>
    ''' Template definitions that Window_Loaded uses to decide sheet order numbers and the 点在 naming
    ''' of sheets.
    ''' </summary>
    Public Property lstTemplateProperty As New List(Of TemplateProperty)
    ''' <summary>
    ''' Process ID of the calling application. Any value of -1 or lower means no ID, so focus is
    ''' never returned to it.
    ''' </summary>
    Public Property intProcessID_h2_innsatu As Integer = -1
    Private _Innsatu_ViewModel_Excel As New Innsatu_ViewModel_Excel
    ''' <summary>
    ''' The logs and global settings come from Application.Current.Properties. TryCast leaves a
    ''' field Nothing when its key is absent or holds another type.
    ''' </summary>
    Private myEventlog As SkClasses.Common.SkLog.SKEventLog = TryCast(Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)
    Private myFilelog As SkClasses.Common.SkLog.SKFileLog = TryCast(Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)
    Private Global_Variable As H2Classes.Model.Global_Variable = TryCast(Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)

    'Excelの宣言 
    Private WithEvents AppExcel As Microsoft.Office.Interop.Excel.Application   'MS-Excel
    ''' <summary>
    ''' These three are filled ByRef by Combine_File in Window_Loaded. They are released in
    ''' Action_Timer_Tick or Window_Closed, depending on the mode.
    ''' </summary>
    Private BooksExcel As Object   '帳票テンプレート束ファイル用ブックスオブジェクト
    Private BookExcel As Object '帳票テンプレートファイル用ブックオブジェクト
    Private SheetExcel As Object  '現在のシートオブジェクト
    'Public 
    Public intDisplayAlerts As Integer
    ''' <summary>
    ''' strMode picks the branch: "Edit", "Preview", "Printer", "Excel", "PDF" or "2003To2007".
    ''' strFilePath receives the chosen output path, or the text "False" when the save dialog is
    ''' cancelled.
    ''' </summary>
    Public strMode, strMode_org, strFiles, strFileName, strFilePath, strOutputPath As String
    ''' <summary>
    ''' Set True only by a branch that actually wrote a file.
    ''' </summary>
    Public blnFileOut As Boolean
    'Private 
    Private _intProcessID As Integer
    ''' <summary>ウィンドウの状態を一時的に記録するもの（ウィンドウ最小化を戻すため)</summary>
    Private _WindowState As Excel.XlWindowState
    Private _intChange As Integer
    ''' <summary>
    ''' Set by WorkbookBeforeClose. In Edit mode a deactivation starts the close timer only when
    ''' this flag shows that a close has already begun, so merely switching workbooks does not end
    ''' the dialog.
    ''' </summary>
    Private _blnBeforeClose As Boolean
    Private _Action_Timer As System.Windows.Threading.DispatcherTimer
    Private _Close_Timer As System.Windows.Threading.DispatcherTimer
    ''' <summary>
    ''' Every mode records that a close has begun. All non-Edit modes also mark the workbook Saved,
    ''' which stops Excel from asking to save the generated workbook. Edit leaves Saved alone so the
    ''' user can still be asked to save changes.
    ''' </summary>
    Private Sub AppExcel_WorkbookBeforeClose(Workbook As Object, ByRef Cancel As Boolean) Handles AppExcel.WorkbookBeforeClose
        Try
            Select Case strMode
                Case "Edit"
                    _blnBeforeClose = True
                Case "Preview"
                    _blnBeforeClose = True
                    Workbook.Saved = True
                    ' In Preview, closing the workbook ends the session at once, so the close
                    ' timer starts here instead of waiting for a deactivation.
                    _Close_Timer.IsEnabled = True
                Case "Printer"
                    _blnBeforeClose = True
                    Workbook.Saved = True
                Case "Excel"
                    _blnBeforeClose = True
                    Workbook.Saved = True
                Case "PDF"
                    _blnBeforeClose = True
                    Workbook.Saved = True
                Case "2003To2007"
                    _blnBeforeClose = True
                    Workbook.Saved = True
            End Select
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub
    ''' <summary>
    ''' Only Edit reacts to deactivation. A deactivation after BeforeClose starts the close timer,
    ''' which then ends the dialog with DialogResult True.
    ''' </summary>
    Private Sub AppExcel_WorkbookDeactivate(Workbook As Object) Handles AppExcel.WorkbookDeactivate
        Try
            Select Case strMode
                Case "Edit"
                    If _blnBeforeClose Then
                        _Close_Timer.IsEnabled = True
                    End If
                Case "Preview"
                Case "Printer"
                Case "Excel"
                Case "PDF"
                Case "2003To2007"
            End Select
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Records that some sheet was edited. The handler writes the flag and nothing else.
    ''' </summary>
    Private Sub AppExcel_SheetChange(Sh As Object, Target As Excel.Range) Handles AppExcel.SheetChange
        Try
            _intChange = -1
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    Private Sub Action_Timer_Tick(sender As Object, e As System.EventArgs)
        Dim Obj, objBook As Object 'Object
        Dim MarsExcel As New SkClasses.Common.Runtime.Mershal
        Dim m_Dictionary As New SkClasses.Common.Dictionary
        Dim m_StringData As New SkClasses.Common.SkStringMath.SkStringData
        Dim intCount As Integer
        Try
            ' Stopped first so this body runs once per Start, even if it takes longer than the
            ' one-second interval.
            _Action_Timer.Stop()
            _WindowState = AppExcel.WindowState
            ' Edit, Preview and Printer keep Excel's window as it is because the user works in it.
            ' Every other mode minimizes Excel before making it visible, so the automated save or
            ' export is not shown.
            Select Case strMode
                Case "Edit", "Preview", "Printer"

                Case Else
                    AppExcel.WindowState = Excel.XlWindowState.xlMinimized
            End Select
            AppExcel.Visible = True

            ' Brings the Excel process to the foreground in every mode except conversion, which
            ' runs without showing Excel.
            If strMode <> "2003To2007" Then
                AppActivate(_intProcessID)
            End If
            Select Case strMode
                Case "Edit"
                Case "Preview"
                    Dim intView As Integer
                    ' Opens print preview for all sheets (the fourth PrintOut argument is
                    ' Preview). The view is read before each preview and compared after it, so if
                    ' the user changes the window's view while previewing, the preview opens
                    ' again. The loop ends once a preview closes with the view unchanged.
                    Do
                        intView = CInt(AppExcel.Windows.Item(1).View)
                        Obj = BookExcel.Sheets
                        Obj.PrintOut(, , , True)
                        MarsExcel.ReleaseComObject(Obj)
                    Loop Until intView = AppExcel.Windows.Item(1).View
                Case "Printer"
                    '印刷実行
                    Obj = BookExcel.Sheets
                    Obj.Select()
                    MarsExcel.ReleaseComObject(Obj)
                    AppExcel.Dialogs(Excel.XlBuiltInDialog.xlDialogPrint).Show()
                    Me.DialogResult = True
                Case "Excel"
                    'Excelファイルの場合
                    Dim msc_Excel_Extension As String
                    ' Excel version 12 or later gets ".xlsx", and earlier versions get ".xls". The
                    ' same test picks the SaveAs format below, so the file format always matches
                    ' the extension.
                    If Global_Variable.Excel_Version >= 12 Then
                        msc_Excel_Extension = ".xlsx"
                    Else
                        msc_Excel_Extension = ".xls"
                    End If

                    ' Runs only while strFilePath is empty, so a path already set by the caller
                    ' skips the dialog. GetSaveAsFilename yields "False" on cancel, which ends the
                    ' loop. Declining an overwrite clears the path and reopens the dialog.
                    Do Until strFilePath <> ""
                        strFilePath = AppExcel.GetSaveAsFilename((strOutputPath & "\" & strFileName & msc_Excel_Extension), "Excel,*" & msc_Excel_Extension)
                        If strFilePath <> "False" Then
                            If File.Exists(strFilePath) Then
                                ' Activates the calling application so the confirmation box
                                ' appears in front of Excel, then switches back to Excel when the
                                ' user declines.
                                If intProcessID_h2_innsatu > -1 Then
                                    AppActivate(intProcessID_h2_innsatu)
                                End If
                                If MessageBox.Show(Me, strFilePath & " は既に存在します。" & vbCrLf & "上書きしますか?", "保存の確認", System.Windows.MessageBoxButton.YesNo, MessageBoxImage.Exclamation) <> MessageBoxResult.Yes Then
                                    AppActivate(_intProcessID)
                                    strFilePath = ""
                                End If
                            End If
                        End If
                    Loop
                    ' On cancel nothing is saved, yet DialogResult still becomes True. Callers
                    ' tell the two cases apart by blnFileOut.
                    If strFilePath <> "False" Then
                        Obj = BookExcel.Sheets
                        ' Selecting only the first sheet ends any multi-sheet selection before the
                        ' workbook is saved.
                        objBook = Obj(1)
                        objBook.Select()
                        MarsExcel.ReleaseComObject(objBook)
                        MarsExcel.ReleaseComObject(Obj)

                        ' Clearing Author and setting RemovePersonalInformation keeps personal
                        ' document properties out of the saved file.
                        BookExcel.Author = ""
                        BookExcel.RemovePersonalInformation = True

                        If Global_Variable.Excel_Version >= 12 Then
                            BookExcel.SaveAs(strFilePath, Excel.XlFileFormat.xlOpenXMLWorkbook)
                        Else
                            BookExcel.SaveAs(strFilePath, Excel.XlFileFormat.xlExcel9795)
                        End If
                        blnFileOut = True
                    End If
                    Me.DialogResult = True
                Case "PDF"
                    'PDFファイル作成の場合
                    Do Until strFilePath <> ""
                        ' When the original mode was Printer and the output-format parameter says
                        ' PDF, the path comes from the workbook itself. Text from the last ".xls"
                        ' onward becomes ".pdf", so "C:\out\a.xlsx" gives "C:\out\a.pdf". An
                        ' existing file there is deleted without asking, and the dialog is
                        ' skipped.
                        If strMode_org = "Printer" Then
                            'レイアウト印刷の場合、順序を入れ替えて、パラメータのPDFのファイル名での出力を優先する
                            Dim m_vstrValue As String = ""
                            ' The looked-up value is trimmed and upper-cased before the
                            ' comparison, so "pdf" or " Pdf " also match.
                            If m_Dictionary.valueGet2(H2_Insatu.gdic定数, "パラメータセンタ設定_優先順,印刷等出力機能設定,印刷対象のファイル形式指定", m_vstrValue).Trim.ToUpper = "PDF" Then
                                strFilePath = BookExcel.Path & "\" & BookExcel.name
                                If strFilePath.LastIndexOf(".xls") > -1 Then
                                    strFilePath = strFilePath.Substring(0, strFilePath.LastIndexOf(".xls")) & ".pdf"
                                End If
                                If File.Exists(strFilePath) Then
                                    File.Delete(strFilePath)
                                End If
                                Exit Do
                            End If
                        End If
                        strFilePath = AppExcel.GetSaveAsFilename((strOutputPath & "\" & strFileName & ".pdf"), "PDF,*.pdf")
                        If strFilePath <> "False" Then
                            If File.Exists(strFilePath) Then
                                If intProcessID_h2_innsatu > -1 Then
                                    AppActivate(intProcessID_h2_innsatu)
                                End If
                                If MessageBox.Show(Me, strFilePath & " は既に存在します。" & vbCrLf & "上書きしますか?", "保存の確認", System.Windows.MessageBoxButton.YesNo, MessageBoxImage.Exclamation) <> MessageBoxResult.Yes Then
                                    AppActivate(_intProcessID)
                                    strFilePath = ""
                                End If
                            End If
                        End If
                    Loop
                    ' After a cancel the method returns with DialogResult False, but the Finally
                    ' block still runs and closes the books and Excel.
                    If strFilePath = "False" Then
                        Me.DialogResult = False
                        Exit Sub
                    Else

                        Obj = BookExcel.Sheets
                        Obj.Select()
                        MarsExcel.ReleaseComObject(Obj)

                        BookExcel.Author = ""
                        BookExcel.RemovePersonalInformation = True

                        Dim msc_PrinterPDF As String = ""

                        ' An empty H2_Insatu.gdic定数 leaves this window's own dictionary in place
                        ' for the printer lookup.
                        If H2_Insatu.gdic定数.Count > 0 Then
                            _gdic定数 = H2_Insatu.gdic定数
                        End If


                        Dim msc_PDFPrinter = m_Dictionary.valueGet2(_gdic定数, "パラメータセンタ設定_優先順, 印刷等出力機能設定,PDF出力時のプリンターの指定", msc_PrinterPDF)
                        If String.IsNullOrWhiteSpace(msc_PrinterPDF) = False Then

                            MessageBox.Show(msc_PrinterPDF)
                        End If

                        '2018.02.07一覧賞状作成 ver6.30
                        'パラメータで"Microsoft Print to PDF"と設定されている時は、無条件でそのプリンター設定を使用するのを見直し、
                        'プリンター名のチェックを追加
                        'プリンターの存在確認
                        Dim msb_PrinterExists As Boolean = False
                        ' Scans the installed printers for an exact match on "Microsoft Print to
                        ' PDF".
                        For Each strItem In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                            If strItem = "Microsoft Print to PDF" Then
                                msb_PrinterExists = True
                                Exit For
                            End If
                        Next strItem

                        ' The printer route is used only when that printer is installed and is
                        ' also the configured PDF printer. PrintOut prints to file at strFilePath,
                        ' then the books are closed and Excel is quit here. AppExcel becomes
                        ' Nothing, so the Finally block skips its own Quit.
                        If msb_PrinterExists AndAlso msc_PDFPrinter = "Microsoft Print to PDF" Then
                            AppExcel.Sheets.PrintOut(, , , , "Microsoft Print to PDF", "True", , strFilePath)
                            blnFileOut = True
                            Obj = BookExcel.Sheets
                            Obj.Select()
                            MarsExcel.ReleaseComObject(Obj)
                            If Not BookExcel Is Nothing Then
                                Try
                                    BookExcel.Close()
                                Catch ex As Exception
                                    myFilelog.Append(ex.Message, EventLogEntryType.Warning, 4)
                                Finally
                                    MarsExcel.ReleaseComObject(BookExcel)
                                End Try
                            End If
                            If Not BooksExcel Is Nothing Then
                                Try
                                    BooksExcel.Close()
                                Catch ex As Exception
                                    myFilelog.Append(ex.Message, EventLogEntryType.Warning, 4)
                                Finally
                                    MarsExcel.ReleaseComObject(BooksExcel)
                                End Try
                            End If
                            Dim prcs As New Process
                            Try
                                AppExcel.WindowState = _WindowState
                                AppExcel.Quit()
                                AppExcel = Nothing
                            Catch ex As Exception
                                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 4)
                                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 4)
                            Finally
                                prcs.During_Terminate("Excel", _intProcessID)
                            End Try
                        ElseIf msc_PDFPrinter = "独自のPDF出力機能" Then
                            blnFileOut = False
                        Else
                            'AppExcelのPDF出力
                            If Global_Variable.Excel_Version >= 12 Then
                                Try
                                    BookExcel.ExportAsFixedFormat(Type:=Excel.XlFixedFormatType.xlTypePDF, Filename:=strFilePath, Quality:=Excel.XlFixedFormatQuality.xlQualityMinimum, IncludeDocProperties:=True, IgnorePrintAreas:=False, OpenAfterPublish:=False)
                                    blnFileOut = True
                                Catch ex As Exception
                                    If myFilelog IsNot Nothing Then
                                        myFilelog.Append("[ExcelのPDF出力エラー]" & ex.Message, EventLogEntryType.Error, 0)
                                    End If
                                    blnFileOut = False
                                End Try
                            End If

                        End If

                        '2018.02.07一覧賞状作成 ver6.30
                        If Not blnFileOut Then
                            Dim gcSpread As New GrapeCity.Windows.SpreadGrid.GcSpreadGrid
                            ' A comma in strFiles means a list of files. Each existing file is
                            ' loaded into a GcSpreadGrid and saved as its own numbered PDF. With
                            ' strFilePath "C:\o\r.pdf", the first and second existing files become
                            ' "C:\o\r1.pdf" and "C:\o\r2.pdf", and files that are missing do not
                            ' advance the count.
                            If strFiles.IndexOf(",") >= 0 Then
                                For Each strItem In strFiles.Split(",")
                                    If strItem.Length > 0 AndAlso System.IO.File.Exists(strItem) Then

                                        gcSpread.OpenExcel(strItem)
                                        intCount += 1
                                        Dim strPdfFilePath As String = Replace(strFilePath, ".pdf", intCount.ToString & ".pdf")

                                        ' Page settings are copied from the grid's own print
                                        ' settings, with every margin forced to zero.
                                        Dim printSettiongPDF As New GrapeCity.Windows.SpreadGrid.PrintPdfSettings
                                        printSettiongPDF.Centering = gcSpread.PrintSettings.Centering
                                        printSettiongPDF.EndPage = gcSpread.PrintSettings.EndPage
                                        printSettiongPDF.FirstPageNumber = gcSpread.PrintSettings.FirstPageNumber
                                        printSettiongPDF.FitPagesTall = gcSpread.PrintSettings.FitPagesTall
                                        printSettiongPDF.FitPagesWide = gcSpread.PrintSettings.FitPagesWide
                                        printSettiongPDF.Footer = gcSpread.PrintSettings.Footer
                                        printSettiongPDF.FooterMargin = 0.0
                                        printSettiongPDF.Header = gcSpread.PrintSettings.Header
                                        printSettiongPDF.HeaderMargin = 0.0
                                        Dim mobj As New System.Windows.Thickness
                                        mobj.Top = 0.0
                                        mobj.Bottom = 0.0
                                        mobj.Left = 0.0
                                        mobj.Right = 0.0
                                        printSettiongPDF.Margin = mobj
                                        printSettiongPDF.OutlineColor = New System.Windows.Media.Color
                                        printSettiongPDF.OutlineThickness = New System.Windows.Thickness
                                        printSettiongPDF.PageOrientation = gcSpread.PrintSettings.PageOrientation
                                        printSettiongPDF.PaperSize = gcSpread.PrintSettings.PaperSize
                                        printSettiongPDF.PrintArea = 2
                                        printSettiongPDF.PrintColumnHeader = 2
                                        printSettiongPDF.PrintRowHeader = 2

                                        ' The gridline setting comes from the worksheet at the
                                        ' same position as the file's count, so the nth existing
                                        ' file uses the nth worksheet of the combined workbook.
                                        printSettiongPDF.ShowGridline = BookExcel.WorkSheets(intCount).PageSetup.PrintGridlines
                                        printSettiongPDF.StartPage = gcSpread.PrintSettings.StartPage
                                        printSettiongPDF.ZoomFactor = gcSpread.PrintSettings.ZoomFactor

                                        gcSpread.SavePdf(strPdfFilePath, printSettiongPDF)
                                        blnFileOut = True
                                    End If
                                Next
                                ' Afterwards strFilePath names the last PDF written. With three
                                ' files it ends in "r3.pdf", and with none it ends in "r0.pdf".
                                strFilePath = Replace(strFilePath, ".pdf", intCount.ToString & ".pdf")
                            ElseIf System.IO.File.Exists(strFiles) Then
                                '2018.02.07一覧賞状作成 ver6.30
                                'SKGcSpreadPDFPrintを適用した場合、PDFのページ数に誤りが生じる場合があるため、
                                'その対策として、出力前にxlReturnLandscapeの場合タテに変更し、出力後 xlLandScape戻すことによって対応し、2018.02.07変更
                                If Not myFilelog Is Nothing Then
                                    myFilelog.Append("SkClasses.Win.SkGcSpread.SKGcSpreadPDFPrint適用", EventLogEntryType.Error, 0)
                                End If
                                Obj = BookExcel.Sheets
                                Dim arrReturnLandscape As New List(Of Boolean)
                                For intCount = 1 To Obj.Count
                                    objBook = Obj(intCount)
                                    Dim objPageSetup = objBook.PageSetup
                                    If IsNothing(objPageSetup) Then
                                        arrReturnLandscape.Add(False)
                                    Else
                                        arrReturnLandscape.Add(objPageSetup.Orientation = Excel.XlPageOrientation.xlLandscape)
                                    End If
                                    MarsExcel.ReleaseComObject(objPageSetup)
                                    MarsExcel.ReleaseComObject(objBook)
                                Next
                                MarsExcel.ReleaseComObject(Obj)
                                If Global_Variable.Excel_Version >= 12 Then
                                    ' Saving over strFiles first means the converter reads the
                                    ' combined and reordered workbook rather than the original
                                    ' input file.
                                    BookExcel.SaveAs(strFiles, Excel.XlFileFormat.xlOpenXMLWorkbook)
                                Else
                                    BookExcel.SaveAs(strFiles, Excel.XlFileFormat.xlExcel9795)
                                End If
                                Dim miPage As New SkClasses.Win.SkGcSpread.SKGcSpreadPDFPrint
                                Dim intZoom As Integer = 95
                                Call miPage.PDFPrintFromExcel(strFiles, strFilePath, intZoom, arrReturnLandscape)
                                blnFileOut = True
                                If (Not arrReturnLandscape Is Nothing) Then Call arrReturnLandscape.Clear()
                            End If
                        End If
                        ' blnFileOut is True here only when a PDF route wrote a file.
                        Me.DialogResult = True
                    End If
                Case "2003To2007"
                    'XLS -> XLSXに変換する
                    strFileName = System.IO.Path.GetFileName(strFiles)
                    strFileName = Replace(strFileName, ".xls", ".xlsx")
                    strFilePath = strOutputPath & "\" & strFileName

                    Obj = BookExcel.Sheets
                    Obj.Select()
                    MarsExcel.ReleaseComObject(Obj)

                    BookExcel.Author = ""
                    BookExcel.RemovePersonalInformation = True

                    ' The conversion needs Excel 12 or later. On older versions nothing is saved
                    ' and the dialog returns False.
                    If Global_Variable.Excel_Version >= 12 Then
                        BookExcel.SaveAs(strFilePath, Excel.XlFileFormat.xlOpenXMLWorkbook)
                        blnFileOut = True
                        Me.DialogResult = True
                    Else
                        Me.DialogResult = False
                    End If
            End Select
            ' Hands focus back to the calling application once the mode's work is done.
            If intProcessID_h2_innsatu > -1 Then
                AppActivate(intProcessID_h2_innsatu)
            End If
        Catch ex As Exception
            ' Only Printer, Excel and PDF show a failure message. Every mode logs the error and
            ' returns DialogResult False.
            Select Case strMode
                Case "Edit"
                Case "Preview"
                Case "Printer"
                    MessageBox.Show("印刷できませんでした。" & vbCr & ex.Message, "確認", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Case "Excel"
                    MessageBox.Show("エクセルファイルを保存できませんでした。" & vbCr & ex.Message, "確認", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Case "PDF"
                    MessageBox.Show("PDFファイルを保存できませんでした。" & vbCr & ex.Message, "確認", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Case "2003To2007"
            End Select
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Me.DialogResult = False
        Finally
            ' Releases the local COM references in all outcomes, including the early exit after a
            ' cancelled PDF dialog.
            Call MarsExcel.ReleaseComObject(objBook)
            Call MarsExcel.ReleaseComObject(Obj)
            Select Case strMode
                ' In Edit mode Excel stays open for the user. It is closed later through the
                ' workbook events and Window_Closed.
                Case "Edit"
                Case "Preview", "Printer", "Excel", "PDF"
                    If Not BookExcel Is Nothing Then
                        Try
                            BookExcel.Close()
                        Catch ex As Exception
                            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 4)
                        Finally
                            MarsExcel.ReleaseComObject(BookExcel)
                        End Try
                    End If
                    If Not BooksExcel Is Nothing Then
                        Try
                            BooksExcel.Close()
                        Catch ex As Exception
                            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 4)
                        Finally
                            MarsExcel.ReleaseComObject(BooksExcel)
                        End Try
                    End If
                    ' Restores the window state saved at the start of the tick, quits Excel, and
                    ' then calls During_Terminate with the recorded process ID, whether or not
                    ' Quit succeeded.
                    If Not AppExcel Is Nothing Then
                        Dim Process As New Process
                        Try
                            AppExcel.WindowState = _WindowState

                            AppExcel.Quit()
                            AppExcel = Nothing
                        Catch ex As Exception
                            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 4)
                            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 4)
                        Finally
                            Process.During_Terminate("Excel", _intProcessID)
                        End Try
                    End If
                ' Conversion mode quits Excel through the workbook's own Application object.
                ' Errors are ignored.
                Case "2003To2007"
                    If BookExcel IsNot Nothing Then
                        Try
                            Dim eBook As Excel.Application = BookExcel.Application
                            BookExcel.Close()
                            MarsExcel.ReleaseComObject(BookExcel)
                            eBook.Quit()
                        Catch ex As Exception

                        End Try
                    End If
            End Select
        End Try
    End Sub
    Private Sub Close_Timer_Tick(sender As Object, e As System.EventArgs)

        Try
            _Close_Timer.Stop()
            ' Setting DialogResult on the modal window closes it, and that triggers Window_Closed.
            Me.DialogResult = True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

    End Sub


    Private Sub Button_Close_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' The close button ends the dialog with False, and Window_Closed still releases Excel.
            Me.DialogResult = False

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

    End Sub

    Private Sub Window_Activated(sender As Object, e As System.EventArgs)

        Try


        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

    End Sub

    ''' <summary>
    ''' Final cleanup for every mode, and the path that shuts Excel in Edit mode. The book is closed
    ''' without saving, the books object is closed, and Excel is quit with its window state
    ''' restored. Each step has its own Try, so one failing step does not skip the rest.
    ''' </summary>
    Private Sub Window_Closed(sender As System.Object, e As System.EventArgs)
        Dim Mars As New SkClasses.Common.Runtime.Mershal

        Try
            Dim prcs As New Process
            ' SheetExcel is only released, never closed, because it belongs to BookExcel.
            If SheetExcel IsNot Nothing Then
                Try

                Finally
                    Mars.ReleaseComObject(SheetExcel)
                End Try
            End If
            If BookExcel IsNot Nothing Then
                Try
                    BookExcel.Close(False)
                Catch ex As Exception
                    myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 2)
                    myFilelog.Append(ex.Message, EventLogEntryType.Warning, 2)
                Finally
                    Mars.ReleaseComObject(BookExcel)
                End Try
            End If
            If BooksExcel IsNot Nothing Then
                Try
                    BooksExcel.Close()
                Catch ex As Exception
                    myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 3)
                    myFilelog.Append(ex.Message, EventLogEntryType.Warning, 3)
                Finally
                    Mars.ReleaseComObject(BooksExcel)
                End Try
            End If
            If AppExcel IsNot Nothing Then
                Try
                    AppExcel.WindowState = _WindowState
                    AppExcel.Quit()
                    AppExcel = Nothing
                Catch ex As Exception
                    myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 4)
                    myFilelog.Append(ex.Message, EventLogEntryType.Warning, 4)
                Finally
                    prcs.During_Terminate("Excel", _intProcessID)
                End Try
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 5)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 5)
        End Try

    End Sub

    Private Sub Window_ContentRendered(sender As Object, e As System.EventArgs)
        Try
            ' IsEnabled False is the failure signal from Window_Initialized or Window_Loaded. The
            ' dialog closes with False once it has rendered.
            If Me.IsEnabled = False Then
                Me.DialogResult = False
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

    End Sub

    Private Sub Window_Initialized(sender As Object, e As System.EventArgs)
        Try
            Dim prcs As New Process
            ' The time taken before Excel is created is passed with the name "Excel" to
            ' Get_Process_ID. The ID it returns is what later AppActivate and During_Terminate
            ' calls target.
            Dim dtmInnsatuStart As DateTime = DateAndTime.Now
            If AppExcel Is Nothing Then
                ' Excel starts hidden with screen updating off, so the combining and reordering in
                ' Window_Loaded are not drawn. Loaded turns updating back on, and the timer tick
                ' makes Excel visible.
                AppExcel = New Microsoft.Office.Interop.Excel.Application
                AppExcel.ScreenUpdating = False
                AppExcel.Visible = False
            End If

            _intProcessID = prcs.Get_Process_ID("Excel", dtmInnsatuStart)
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' Disabling the window makes Window_ContentRendered close the dialog with False.
            Me.IsEnabled = False
        End Try
    End Sub

    Private Sub Window_KeyDown(sender As System.Object, e As System.Windows.Input.KeyEventArgs)
    End Sub


    Private Sub Window_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Dim Obj As Object 'Object
        Dim BookExcel1, SheetExcel2 As Excel.Worksheet
        Dim MarsExcel As New SkClasses.Common.Runtime.Mershal
        Dim m_Dictionary As New SkClasses.Common.Dictionary
        Dim m_StringData As New SkClasses.Common.SkStringMath.SkStringData

        Try
            ' Combine_File fills the Excel fields ByRef from strMode and strFiles. A False result
            ' disables the window, so the dialog closes without starting the timer.
            If _Innsatu_ViewModel_Excel.Combine_File(AppExcel, BooksExcel, BookExcel, SheetExcel, strMode, strFiles) Then
                ' The mode is lower-cased and converted to full-width on both sides, so any mode
                ' containing "edit", in half- or full-width letters, skips the sheet selection and
                ' reordering.
                If Not StrConv(LCase(strMode), VbStrConv.Wide).Contains(StrConv(LCase("edit"), VbStrConv.Wide)) Then
                    Obj = BookExcel.Worksheets
                    ' Every sheet whose name contains "Sheet" is selected in turn. Each Select
                    ' replaces the selection, so the last such sheet ends up selected.
                    For intCount As Integer = 1 To Obj.Count
                        BookExcel1 = Obj(intCount)

                        If BookExcel1.Name.Contains("Sheet") Then
                            BookExcel1.Select()
                        End If

                        MarsExcel.ReleaseComObject(BookExcel1)
                    Next

                    '***** ソート機能追加 2019/04/18 * STR *************************************************************************************************************************************

                    ''シート名のソート

                    If Obj.count > 1 Then


                        ' sdSortDic maps an order number to an adjusted sheet name. Keys are
                        ' passed as strings and converted to Integer under Option Strict Off, so
                        ' "10" sorts after "9". dddic maps each adjusted name back to the sheet's
                        ' real name.
                        Dim sdSortDic As New SortedDictionary(Of Integer, String)

                        Dim dddic As New Dictionary(Of String, String)

                        For index As Integer = 0 To Obj.Count - 1

                            '取得したシートから保存したシート名をすべて取得
                            BookExcel1 = Obj(index + 1)
                            Dim name As String = BookExcel1.Name
                            ' Only sheet names containing an underscore take part in the ordering.
                            If Split(name, "_").Count() <> 1 Then

                                ' A template matches when its name equals the sheet name before
                                ' the last underscore and the first segment of its ID is "出力順"
                                ' followed by a number. For template "A" with an ID starting
                                ' "出力順5", sheet "A_1" becomes "A_5", while "A_x" becomes "A_x_5".
                                For Each tyo In _lstTemplateProperty

                                    Dim dir As String = Split(tyo.テンプレートID, "_")(0)
                                    If name.Substring(0, name.LastIndexOf("_")) = tyo.テンプレート名 AndAlso dir.Contains("出力順") And IsNumeric(Replace(dir, "出力順", " ")) Then
                                        If IsNumeric(name.Substring(name.LastIndexOf("_") + 1)) Then
                                            name = name.Substring(0, name.LastIndexOf("_")) & "_" & Replace(dir, "出力順", "")
                                        Else
                                            name = name & "_" & Replace(dir, "出力順", "")
                                        End If
                                        Exit For
                                    End If
                                Next


                                ' Add throws if two sheets end up with the same adjusted name.
                                ' Window_Loaded then logs the error and disables the window.
                                dddic.Add(name, BookExcel1.Name)


                                If name.Contains("_") Then
                                    If IsNumeric(name.Substring(name.LastIndexOf("_") + 1)) Then
                                        ' A duplicate order number is reported to the user, and
                                        ' that sheet is left out of the sort, so it is never
                                        ' moved.
                                        If sdSortDic.ContainsKey(name.Substring(name.LastIndexOf("_") + 1)) Then
                                            MessageBox.Show("帳票定義の出力順の番号が重複しています。➡" + name)
                                        Else
                                            sdSortDic.Add(name.Substring(name.LastIndexOf("_") + 1), name)
                                        End If
                                    End If
                                End If

                                MarsExcel.ReleaseComObject(BookExcel1)

                            End If
                        Next

                        Dim div As New Dictionary(Of String, String)


                        '***** 工事点在分割印刷機能追加 2019/04/16 * STR *************************************************************************************************************************************

                        '設計番号を取得する（名前の判断につかう）
                        Dim intBunkatuNo As Integer = 0
                        Dim z As New Dictionary(Of String, Integer)

                        ' When 点在設計番号 is numeric, every template name starts a counter at that
                        ' number. Add throws if two templates share a name.
                        If IsNumeric(m_Dictionary.ValueGet(H2_Insatu.gdic定数, "点在設計番号", "")) Then

                            intBunkatuNo = CInt(m_Dictionary.ValueGet(H2_Insatu.gdic定数, "点在設計番号", ""))

                            For Each item As TemplateProperty In lstTemplateProperty

                                z.Add(item.テンプレート名, intBunkatuNo)

                            Next
                        End If

                        ' Walks the order numbers from highest to lowest and moves each sheet to
                        ' the front. For orders 1, 2 and 3, sheet 3 moves first and sheet 1 last,
                        ' leaving 1, 2, 3 at the front.
                        For intCount = sdSortDic.Count - 1 To 0 Step -1
                            ' Worksheets are looked up by their real names, which dddic recovers
                            ' from the adjusted names.
                            BookExcel1 = Obj(dddic.Item(sdSortDic.Values(intCount)))

                            Dim strBookName As String
                            strBookName = BookExcel1.Name


                            '***** 工事点在分割印刷機能追加 2019/04/16 * STR *************************************************************************************************************************************

                            If IsNumeric(m_Dictionary.ValueGet(H2_Insatu.gdic定数, "点在設計番号", "")) Then

                                For Each item As TemplateProperty In lstTemplateProperty

                                    ' A template marked "全体" cuts the sheet name down to the part
                                    ' before the first underscore. One marked "点在" also adds 【工事n】
                                    ' from its counter. Because sheets are visited from the
                                    ' highest order down, with 点在設計番号 3 the highest-ordered sheet
                                    ' gets 3, the next 2, and so on.
                                    If m_StringData.PrmGet(item.定義情報, "工事の点在") = "全体" AndAlso Split(BookExcel1.Name, "_")(0) = item.テンプレート名 Then
                                        BookExcel1.Name = Split(BookExcel1.Name, "_")(0)
                                        Exit For

                                    ElseIf m_StringData.PrmGet(item.定義情報, "工事の点在") = "点在" AndAlso Split(BookExcel1.Name, "_")(0) = item.テンプレート名 Then
                                        BookExcel1.Name = Split(BookExcel1.Name, "_")(0) & "【工事" & z.Item(item.テンプレート名) & "】"
                                        z(item.テンプレート名) -= 1
                                        Exit For
                                    End If


                                Next

                                BookExcel1.Name = BookExcel1.Name

                            Else
                                ' Without 点在設計番号, the suffix after the last underscore is dropped
                                ' unless another sheet already took that shorter name. "AB_1"
                                ' becomes "AB", then "AB_2" keeps its full name. An underscore at
                                ' position 0 or 1 is never stripped.
                                If BookExcel1.Name.LastIndexOf("_") > 1 AndAlso Not div.ContainsKey(BookExcel1.Name.Substring(0, BookExcel1.Name.LastIndexOf("_"))) Then
                                    BookExcel1.Name = BookExcel1.Name.Substring(0, BookExcel1.Name.LastIndexOf("_"))
                                Else
                                    BookExcel1.Name = BookExcel1.Name
                                End If

                            End If
                            ' div records each final name. A repeated name throws here and sends
                            ' control to the Catch.
                            div.Add(BookExcel1.Name, "")

                            '***** 工事点在分割印刷機能追加 2019/04/16 * END *************************************************************************************************************************************

                            'マクロが記載されているシートをコピー元とするため、一番後ろに移動した印刷用シートを一番前に移動する
                            SheetExcel2 = Obj(1)
                            BookExcel1.Select()
                            ' Move with a sheet argument places the sheet before the current first
                            ' sheet.
                            BookExcel1.Move(SheetExcel2)

                            MarsExcel.ReleaseComObject(BookExcel1)
                            MarsExcel.ReleaseComObject(SheetExcel2)


                        Next


                    End If
                    '***** ソート機能追加 2019/04/18 * END ************************************************************************************************************************************
                    MarsExcel.ReleaseComObject(Obj)

                End If

                '********************************** 2022/03/03 ****************************************
                If strMode = "Excel" AndAlso TypeOf Me.Owner Is H2_Insatu Then
                    Dim innsatu_win As H2_Insatu = DirectCast(Me.Owner, H2_Insatu)
                    If Not IsNothing(innsatu_win.dic帳票) Then
                        Dim strnnnn As Object = m_Dictionary.ValueGet(H2_Insatu.gdic定数, "パターンID", "")
                        If Not String.IsNullOrEmpty(strnnnn) Then
                            Dim objTyouyou = m_Dictionary.ValueGet(innsatu_win.dic帳票, strnnnn, "")
                            If TypeOf objTyouyou Is Dictionary(Of String, Object) Then
                                Dim strteigi As String = m_Dictionary.ValueGet(objTyouyou, "定義情報", "")
                                If Not String.IsNullOrWhiteSpace(strteigi) AndAlso m_StringData.PrmGet(strteigi, "工事の点在") = "する" Then
                                    If m_StringData.PrmGet(strteigi, "工事の点在Excelシート名") = "工事名" Then
                                        Set工事名ToExcelSheetName()
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                '********************************** ここまで ****************************************

                AppExcel.ScreenUpdating = True

                '2022/04/27 次ページ帳票印刷されない不具合修正
                _Action_Timer.Start()
            Else
                Me.IsEnabled = False
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Me.IsEnabled = False
        Finally
            ' Releases the locals on every exit path. On the reordering path they may already have
            ' been released in the loops.
            Call MarsExcel.ReleaseComObject(SheetExcel2)
            Call MarsExcel.ReleaseComObject(BookExcel1)
            Call MarsExcel.ReleaseComObject(Obj)
            MarsExcel = Nothing
        End Try

    End Sub


#Region " IDisposable Support "

    ''' <summary>
    ''' Dispose only sets the flag. COM cleanup happens in Action_Timer_Tick and Window_Closed.
    ''' </summary>
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region " 一覧賞09月号対応 "

    ''' <summary>
    ''' 工事名にExcelシート名を設定する
    ''' </summary>
    ''' <remarks>
    ''' 工事名にExcelシート名を設定する
    ''' 
    ''' 2021/11/11　Start
    ''' </remarks>
    Private Sub Set工事名ToExcelSheetName()
        If Not IsNothing(BookExcel) Then
            Dim sheetsExcel = BookExcel.Worksheets
            Dim excelSheetsList = New List(Of Excel.Worksheet)
            Dim excelSheetNameList = New List(Of String)

            For index As Integer = 1 To sheetsExcel.Count
                Dim excelSheet As Excel.Worksheet = sheetsExcel(index)
                Dim excelSheetName As String = excelSheet.Name
                ' Excel WorkSheetのシート名を取得する
                excelSheetNameList.Add(excelSheetName)
                ' Excel WorkSheetのインデックス
                excelSheetsList.Add(excelSheet)
            Next

            ' An empty map leaves every sheet name unchanged, but the collected references are
            ' still released below.
            Dim check_dic = h2_innsatu_ExecelOutPut.CheckAndCreate工事名ExcelSheetNameDictionary(excelSheetNameList, H2_Insatu.gdic定数)
            If check_dic.Count > 0 Then
                For Each excelSheet In excelSheetsList
                    Dim keyName = excelSheet.Name
                    If check_dic.ContainsKey(keyName) Then
                        Dim valName As String = check_dic(keyName)
                        excelSheet.Name = valName
                    End If
                Next
            End If

            Dim MarsExcel As New SkClasses.Common.Runtime.Mershal
            For Each excelSheet In excelSheetsList
                MarsExcel.ReleaseComObject(excelSheet)
            Next
            MarsExcel.ReleaseComObject(sheetsExcel)
            MarsExcel = Nothing
        End If
    End Sub

#End Region

End Class
