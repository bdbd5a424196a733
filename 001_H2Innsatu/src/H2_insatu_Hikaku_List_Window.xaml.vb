' Builds a ribbon window that sends a list to an output dialog for printing or export. Icons and
' theme colours are set once when the window initializes; afterwards the ribbon toggle and the
' print button drive the work. The print button calls OutProcess, which picks the Excel file
' format and opens Innsatu_View_Excel modally. After the dialog closes, OutProcess offers to open
' the saved file for Excel or PDF output. Shared objects (logs, protection, global variables,
' datasets) are read from Application.Current.Properties when the window is created and kept in
' fields.
Imports H2Classes.Model
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Imports SkProtection.SkProtection
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Partial Public Class H2_insatu_Hikaku_List_Window
    Inherits Global.Microsoft.Windows.Controls.Ribbon.RibbonWindow
    Implements IDisposable

    ''' <summary>
    ''' Each field below is filled once at construction; TryCast yields Nothing when the key is
    ''' absent or holds another type, so later code sees Nothing rather than an exception here.
    ''' </summary>
    Private _Innsatu_ViewModel As New Innsatu_ViewModel
    Private myEventlog As SKEventLog = TryCast(Application.Current.Properties("eventlog"), SKEventLog)
    Private myFilelog As SKFileLog = TryCast(Application.Current.Properties("filelog"), SKFileLog)
    Private Global_Protect As SkProtection_GI = TryCast(Application.Current.Properties("protect"), SkProtection_GI)
    Private Global_Variable As Global_Variable = TryCast(Application.Current.Properties("variable"), Global_Variable)
    Private Global_CultureInfo As System.Globalization.CultureInfo = TryCast(Application.Current.Properties("ci"), System.Globalization.CultureInfo)

    Dim _dsSys As H2Classes.Model.DataSet_Sys = TryCast(Application.Current.Properties("dataset_sys"), H2Classes.Model.DataSet_Sys)
    Public _dsSekkeisyo As H2Classes.Model.DataSet_Sekkeisyo = TryCast(Application.Current.Properties("dataset_sekkeisyo"), H2Classes.Model.DataSet_Sekkeisyo)

    Public _dsSagyo As H2Classes.Model.DataSet_Sagyo = TryCast(Application.Current.Properties("dataset_sagyo"), H2Classes.Model.DataSet_Sagyo)
    Dim _dsHyoujyun As H2Classes.Model.DataSet_Hyoujyun = TryCast(Application.Current.Properties("dataset_hyoujyun"), H2Classes.Model.DataSet_Hyoujyun)
    Dim _dsUser As DataSet_User = TryCast(Application.Current.Properties("dataset_user"), DataSet_User)

    Dim _dsGakusyu As DataSet_Gakusyu = TryCast(Application.Current.Properties("dataset_gakusyu"), DataSet_Gakusyu)
    Dim _dsSonota As DataSet_Sonota = TryCast(Application.Current.Properties("dataset_sonota"), DataSet_Sonota)


    Public Sub New(ByRef dic定数 As Dictionary(Of String, Object))
        InitializeComponent()

        ' Sizes the window to 90% of the primary screen's working area, e.g. a 1920x1040 area
        ' gives 1728x936.
        Me.Width = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width * 0.9
        Me.Height = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height * 0.9

    End Sub
    Public Sub New()
        InitializeComponent()

    End Sub
    Private Sub H2_Insatu_Hikaku_List_GotFocus(sender As Object, e As RoutedEventArgs)

    End Sub

    ''' <summary>
    ''' Every step sits in one Try whose Catch does nothing, so an exception while loading an image
    ''' skips all later icon and colour steps without any message.
    ''' </summary>
    Private Sub H2_Insatu_Hikaku_List_Initialized(sender As Object, e As EventArgs)
        Try

            Dim resMgr As New H2Classes.WPF.Design.ResourceManager

            Dim resMgr_H2 As New ResourceManager

            Me.Icon = resMgr_H2.CreateBitmapSource("Printer_32px_1")
            Me.RibbonToggleButton_RibbonMini.SmallImageSource = resMgr_H2.CreateBitmapSource("Ribbon_Saisyoka_16px_1")
            Me.Group01_00.LargeImageSource = resMgr_H2.CreateBitmapSource("Close_32px")
            Me.Group01_00.SmallImageSource = resMgr_H2.CreateBitmapSource("Close_16px")
            Me.RibbonButton_Syuryo.LargeImageSource = resMgr_H2.CreateBitmapSource("Close_32px")

            Me.RibbonButton_Printer.LargeImageSource = resMgr_H2.CreateBitmapSource("Printer_32px_1")
            Me.RibbonButton_Printer.SmallImageSource = resMgr_H2.CreateBitmapSource("Printer_16px_1")

            Me.RibbonButton_Excel.LargeImageSource = resMgr_H2.CreateBitmapSource("Excel_32px_1")
            Me.RibbonButton_Excel.SmallImageSource = resMgr_H2.CreateBitmapSource("Excel_16px_1")
            Me.RibbonButton_PDF.LargeImageSource = resMgr_H2.CreateBitmapSource("Pdf_32px_1")
            Me.RibbonButton_PDF.SmallImageSource = resMgr_H2.CreateBitmapSource("Pdf_16px_1")

            ' A protection level of 1 enables the per-program colour scheme when the global flag
            ' is set. Any other level, or a missing protection object, falls to the fixed
            ' light-blue ribbon background.
            If Global_Protect IsNot Nothing AndAlso Global_Protect.ProKihon = 1 Then
                '全ての画面のタイトルバーの色をプログラム区分別に設定している時
                If Global_Variable IsNot Nothing AndAlso Global_Variable.Isプログラム区分別色設定有り Then
                    'タイトルバーの文字色
                    Dim shohinFore As System.Windows.Media.Brush = CType(New System.Windows.Media.BrushConverter().ConvertFromString(Global_Variable.ForegroundColor_WindowBase), System.Windows.Media.Brush)
                    'タイトルバーの背景色
                    Dim shohinBack As System.Windows.Media.Brush = CType(New System.Windows.Media.BrushConverter().ConvertFromString(Global_Variable.BackgroundColor_WindowBase), System.Windows.Media.Brush)

                    'アンカー1  スタイルシートから「TabItemSelectedBackground」を探し色を設定
                    Dim tabSelectedBrush As SolidColorBrush = DirectCast(TryFindResource("TabItemSelectedBackground"), SolidColorBrush)
                    ' Setting Color on the brush returned by TryFindResource changes that shared
                    ' resource instance, so every element that uses it picks up the new colour.
                    If tabSelectedBrush IsNot Nothing AndAlso TypeOf tabSelectedBrush Is SolidColorBrush Then
                        Dim scb As SolidColorBrush = tabSelectedBrush
                        scb.Color = CType(System.Windows.Media.ColorConverter.ConvertFromString(Global_Variable.BackgroundColor_SelectedTabItem), System.Windows.Media.Color)
                    End If
                End If
            Else
                DirectCast(Ribbon, Control).Background = CType(New System.Windows.Media.BrushConverter().ConvertFromString("#FFDFE9F5"), System.Windows.Media.Brush)
            End If

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Chooses the state from IsChecked rather than from the event, so one handler serves both
    ''' checking and unchecking. Image suffix _2 marks the minimized state, and _1 matches the
    ''' default set in Initialized.
    ''' </summary>
    Private Sub RibbonToggleButton_RibbonMini_Checked(sender As Object, e As RoutedEventArgs)
        Dim resMgr As New ResourceManager
        If RibbonToggleButton_RibbonMini.IsChecked = True Then
            Me.Ribbon.IsMinimized = True
            Me.RibbonToggleButton_RibbonMini.SmallImageSource = resMgr.CreateBitmapSource("Ribbon_Saisyoka_16px_2")
            Me.RibbonToggleButton_RibbonMini.ToolTipTitle = "リボンの展開"
            Me.RibbonToggleButton_RibbonMini.ToolTipDescription = "コマンドをクリックした後も常に展開した状態になるようにリボンを表示します。"
        Else
            Me.Ribbon.IsMinimized = False
            Me.RibbonToggleButton_RibbonMini.SmallImageSource = resMgr.CreateBitmapSource("Ribbon_Saisyoka_16px_1")
            Me.RibbonToggleButton_RibbonMini.ToolTipTitle = "リボンの最小化"
            Me.RibbonToggleButton_RibbonMini.ToolTipDescription = "リボンにタブ名のみを表示します。"
        End If
    End Sub

    Private Sub RibbonButton_Syuryo_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' The settings dictionary stays empty, so OutProcess finds no "出力先パス" key and uses
    ''' Global_Variable.Temp_Path as the output folder. The file name passed is empty as well.
    ''' </summary>
    Private Sub RibbonButton_Printer_Click(sender As Object, e As RoutedEventArgs)

        Dim dic定数 As New Dictionary(Of String, Object)

        Dim dlg As New Innsatu_View_Keihi(dic定数)

        Dim str出力先 As String = ""


        ' Arguments map by position: "Printer" becomes the output target, "" the mode, and the
        ' empty str出力先 the file name.
        OutProcess("Printer", "", str出力先, dic定数, New List(Of TemplateProperty)())
    End Sub

    Private Sub RibbonButton_Excel_Click(sender As Object, e As RoutedEventArgs)

    End Sub
    Private Sub RibbonButton_PDF_Click(sender As Object, e As RoutedEventArgs)

    End Sub
    Private Sub Ribbon_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
    End Sub
    Private Sub Ribbon_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs)

    End Sub

    Private Sub GcSS_00_Sorted(sender As Object, e As EventArgs)


    End Sub


    ''' <summary>
    ''' Returns no value on any path, so callers get Nothing. The first parameter selects the
    ''' behaviour after the dialog closes, and strMode names the temporary file and forms the suffix
    ''' of the suggested file name.
    ''' </summary>
    Private Function OutProcess(ByVal str出力先 As String, ByVal strMode As String, ByVal strFileName As String, ByVal dic設定 As Dictionary(Of String, Object), ByVal lstTemplateProperty As List(Of TemplateProperty)) As Object
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor        'マウスカーソルを”待機中”にする

            Dim stringData As New SkStringData
            Dim cDictionary As New SkClasses.Common.Dictionary

            Dim ExcelSaveSettings As New GrapeCity.Windows.SpreadGrid.ExcelSaveSettings()
            ' The Excel instance is created only to read its version, which decides between xlsx
            ' and xls.
            Dim excelApp As Microsoft.Office.Interop.Excel.Application = New Microsoft.Office.Interop.Excel.Application()

            ' For example, a Temp_Path of C:\Tmp and a strMode of "X" give C:\Tmp\X, then
            ' C:\Tmp\X.xlsx when the installed Excel reports version 12 or later.
            Dim strFiles As String = System.IO.Path.Combine(Global_Variable.Temp_Path, strMode)
            If excelApp.Version >= 12 Then
                ExcelSaveSettings.FileFormat = GrapeCity.Windows.SpreadGrid.ExcelFileFormat.ExcelXml      'ExcelXml：xlsx形式　　Binary：xls形式
                strFiles = strFiles & ".xlsx"
            Else
                ExcelSaveSettings.FileFormat = GrapeCity.Windows.SpreadGrid.ExcelFileFormat.Binary      'ExcelXml：xlsx形式　　Binary：xls形式
                strFiles = strFiles & ".xls"
            End If

            Dim _view As New Innsatu_View_Excel
            _view.lstTemplateProperty = lstTemplateProperty
            _view.strMode = str出力先
            _view.Owner = Me
            _view.strFiles = strFiles
            ' ValueGet returns the third argument when the key is missing, so an empty settings
            ' dictionary yields Temp_Path.
            _view.strOutputPath = CStr(cDictionary.ValueGet(dic設定, "出力先パス", Global_Variable.Temp_Path))
            ' The name is passed through the class's forbidden-character handling before it
            ' becomes part of the suggested file name.
            strFileName = stringData.ファイル名禁則文字処理(strFileName)
            ' The mode word "印刷" is removed from the suffix; e.g. a file name of "A" with mode
            ' "比較印刷" becomes "A 比較".
            _view.strFileName = strFileName & " " & strMode.Replace("印刷", "")
            ' ShowDialog returns a nullable Boolean, so only an explicit True passes. The dialog
            ' must also report that it wrote a file.
            If _view.ShowDialog = True AndAlso _view.blnFileOut = True Then
                ' Edit, Preview and Printer need no follow-up here, since the dialog has already
                ' done the work. Only Excel and PDF ask whether to open the result.
                Select Case str出力先
                    Case "Edit"
                        'なにもしない
                    Case "Preview"
                        'なにもしない
                    Case "Printer"
                        'なにもしない
                    Case "Excel"        'Excel出力
                        If _view.blnFileOut Then     'ダイアログの結果が「OK」だったとき
                            Dim strOutFile As String = System.IO.Path.GetFileName(_view.strFilePath)
                            If MessageBox.Show("エクセルファイル" & vbCr & "（" & strOutFile & "）" & vbCr & "を保存しました。表示して確認しますか？", "確認", MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
                                ' Process.Start with a file path opens it in the application
                                ' associated with its extension.
                                System.Diagnostics.Process.Start(_view.strFilePath, "")
                            End If
                        End If
                    Case "PDF" 'PDF出力
                        If _view.blnFileOut Then     'ダイアログの結果が「OK」だったとき
                            Dim strOutFile As String = System.IO.Path.GetFileName(_view.strFilePath)
                            If MessageBox.Show("PDFファイル" & vbCr & "（" & strOutFile & "）" & vbCr & "を保存しました。表示して確認しますか？", "確認", MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
                                System.Diagnostics.Process.Start(_view.strFilePath, "")
                            End If
                        End If
                    Case Else
                End Select
            End If
            ' The dialog is disposed on both the accepted and the cancelled path, but an exception
            ' earlier in the Try skips this step.
            _view.Dispose()
            _view = Nothing
        Catch ex As Exception
            ' Errors are not rethrown; the message is logged as a warning with event id 1 to both
            ' the event log and the file log.
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        Finally
            ' Finally restores the arrow cursor whether the dialog completed or an exception was
            ' logged.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow             'マウスカーソルを元に戻す
        End Try
    End Function

#Region " IDisposable Support "
    ' 重複する呼び出しを検出する
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The flag makes repeated Dispose calls harmless; no resources are released in either
        ' branch.
        If Not Me.disposedValue Then
        End If
        disposedValue = True
    End Sub

    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Suppresses finalization because disposal has already run through Dispose(True).
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
