' Drives one output run of the sheets in FpSpread1, chosen by _strMode as Excel, PDF or Printer.
' Kaishi first builds all pages with dispPage_All, resets each sheet's print settings and reorders
' the sheets, then picks the target file name and extension. It dispatches to the matching save,
' PDF or print routine and passes the outcome to the owning H2_Insatu's 表示確認. Logs, settings and
' data sets come from Application.Current.Properties, and the mode, paths and dictionaries are
' fields held elsewhere in this partial class.
Imports System.Runtime.InteropServices
Imports SkClasses.Common.SkStringMath
Imports Microsoft.Office

Imports SkClasses.Win
Imports SkClasses.WPF
Imports SkClasses
Imports System.IO
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports System.Globalization
Imports System.Windows

Imports H2.Innsatu.H2_Insatu
Imports FarPoint.Win.Spread
Imports SkClasses.Common.SkStringMath.SkStringData
Imports SkClasses.Common.Dictionary
Partial Public Class h2_innsatu_ExecelOutPut
    Inherits System.Windows.Forms.Form

    Private _Innsatu_ViewModel As New Innsatu_ViewModel

    ''' <summary>
    ''' TryCast yields Nothing when the property is missing or of another type, so the Catch block
    ''' in Kaishi needs both logs present to record a failure.
    ''' </summary>
    Dim myEventlog As SKEventLog = TryCast(Application.Current.Properties("eventlog"), SKEventLog)
    Dim myFilelog As SKFileLog = TryCast(Application.Current.Properties("filelog"), SKFileLog)

    Private Global_Protect As SkProtection.SkProtection.SkProtection_GI = TryCast(Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)
    Private Global_Variable As Global_Variable = TryCast(Application.Current.Properties("variable"), Global_Variable)

    Private Global_CultureInfo As CultureInfo = TryCast(Application.Current.Properties("ci"), CultureInfo)

    Private _dsSys As DataSet_Sys = TryCast(Application.Current.Properties("dataset_sys"), DataSet_Sys)

    Public _dsSekkeisyo As DataSet_Sekkeisyo = TryCast(Application.Current.Properties("dataset_sekkeisyo"), DataSet_Sekkeisyo)
    Public _dsSagyo As DataSet_Sagyo = TryCast(Application.Current.Properties("dataset_sagyo"), DataSet_Sagyo)
    Private _dsHyoujyun As DataSet_Hyoujyun = TryCast(Application.Current.Properties("dataset_hyoujyun"), DataSet_Hyoujyun)
    Private _dsUser As DataSet_User = TryCast(Application.Current.Properties("dataset_user"), DataSet_User)
    Private _dsGakusyu As DataSet_Gakusyu = TryCast(Application.Current.Properties("dataset_gakusyu"), DataSet_Gakusyu)
    Private _dsSonota As DataSet_Sonota = TryCast(Application.Current.Properties("dataset_sonota"), DataSet_Sonota)

    ''' <summary>
    ''' When non-blank, Kaishi writes next to this workbook under a derived name instead of building
    ''' a name from the template properties.
    ''' </summary>
    Private _str発注者エクセルに上書きPath As String = ""


    Private _H2_Insatu_ViewModel1 As New H2_Insatu_ViewModel
    Private _H2_Insatu1 As New H2.Innsatu.H2_Insatu

    Private _str特殊な様式 As String = ""

    ''' <summary>
    ''' Held as Object but created as a dictionary keyed by sheet, so a count or list of positions
    ''' can be kept for each SheetView.
    ''' </summary>
    Private _PageBreakCountDic As Object = New System.Collections.Generic.Dictionary(Of FarPoint.Win.Spread.SheetView, Integer)
    Private _OverPageBreakPositionListDic As Object = New System.Collections.Generic.Dictionary(Of FarPoint.Win.Spread.SheetView, System.Collections.Generic.List(Of Integer))


    Public Sub New()

        ' この呼び出しは、デザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Private Sub h2_innsatu_ExecellOutPut_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' シグマを開始
    ''' </summary>
    ''' <returns></returns>
    ''' 
    Public Function Kaishi() As Boolean
        Try

            Dim cls_String As New SkStringData

            Dim cls_Dictionary As New SkClasses.Common.Dictionary

            Dim cls_H2_Insatu_ViewModel As New H2_Insatu_ViewModel

            dispPage_All()

            ' When dispPage_All leaves gintEsc at 2, Kaishi stops here and returns False, and
            ' nothing is written or reported.
            If gintEsc = 2 Then
                Return False
            End If

            ' Every sheet loses its Print_Area name and is set to horizontal centering with a
            ' border before output.
            For intSheetCnt = 0 To FpSpread1.Sheets.Count - 1

                FpSpread1.Sheets(intSheetCnt).RemoveCustomName("Print_Area")

                Dim pinfo As New PrintInfo
                pinfo = FpSpread1.Sheets(intSheetCnt).PrintInfo


                pinfo.Centering = Centering.Horizontal
                pinfo.ShowBorder = True

            Next

            シートの並替(_lstTemplateProperty)


            Dim strDefinitionPattern As String

            If _strMode = "Excel" Then

                ' Two-level lookup: the pattern ID from _dic定数 selects an entry in _dic帳票, and
                ' that entry's 定義情報 is read; any missing step yields an empty string.
                strDefinitionPattern = cls_Dictionary.ValueGet(cls_Dictionary.ValueGet(Me._dic帳票, CStr(cls_Dictionary.ValueGet(Me._dic定数, "パターンID", "")), ""), "定義情報", "")

                If Not (String.IsNullOrWhiteSpace(strDefinitionPattern)) Then
                    ' Sheets are renamed after the work name only when the definition has 工事の点在
                    ' set to する and 工事の点在Excelシート名 set to 工事名, and only in Excel mode.
                    If cls_String.PrmGet(strDefinitionPattern, "工事の点在") = "する" Then
                        If cls_String.PrmGet(strDefinitionPattern, "工事の点在Excelシート名") = "工事名" Then
                            Set工事名ToExcelSheetName()
                        End If
                    End If
                End If

            End If

            ' The key holds several comma-separated names; the result selects the in-house Printer
            ' or PDF routine below, and any other value uses the Excel-based route.
            Dim strPrinterSpread As String = cls_Dictionary.valueGet2(Me._dic定数, "パラメータセンタ設定_優先順, 印刷等出力機能設定,PDF出力時のプリンターの指定", "")


            Dim strFilename As String = ""
            Dim strFileExt As String = ".xls"

            If Not String.IsNullOrWhiteSpace(_str発注者エクセルに上書きPath) Then 'パターン情報の発注者タグから呼ばれる場合

                strFilename = _str発注者エクセルに上書きPath

                ' Keeps the folder and extension and adds a suffix, so dir\a.xls becomes
                ' dir\a_提出用.xls.
                strFilename = Path.GetDirectoryName(strFilename) & "\" &
                              Path.GetFileNameWithoutExtension(strFilename) & "_提出用" & Path.GetExtension(strFilename)

            Else


                strFilename = cls_H2_Insatu_ViewModel.get_SeikaFileNameString(-1, Me._lstTemplateProperty, Me._dic基本項目, _パターンID)

                If _strMode = "Excel" Then
                    ' An Excel version of 12 or above gives .xlsx, otherwise the .xls default
                    ' stays.
                    If Global_Variable.Excel_Version >= 12 Then
                        strFileExt = ".xlsx"
                    End If
                ElseIf _strMode = "PDF" Then
                    strFileExt = ".PDF"

                ElseIf _strMode = "Printer" Then
                    strFileExt = ".xlsx"

                Else
                    ' The message does not stop the run, so the .xls default is used for an
                    ' unknown mode.
                    MessageBox.Show("モードが不正です=>" & _strMode)
                End If


                strFilename = cls_String.ファイル名禁則文字処理(strFilename)

                ' Forbidden characters are stripped first, then the name is placed in
                ' _strOutputPath with the chosen extension.
                strFilename = _strOutputPath & "\" & strFilename & strFileExt

            End If


            Dim blnIsComplete As Boolean = False

            Dim strPDFファイル As String = ""

            If _strMode = "Printer" Then


                If strPrinterSpread = "独自のPrinter出力機能" Then

                    Printer出力_GCss(
                        strFilename,
                        _strMode)

                Else



                    Dim strSave_Excel上の値を残す_Fileに上書き As String = ""
                    ' The workbook is first saved as .xlsx in the template work folder under the
                    ' output name's base, and the variable filled here is handed to
                    ' Printer出力_Excel; if saving fails, Kaishi returns True without calling 表示確認.
                    If Not Excel形式保存(_strMode, System.IO.Path.Combine(_strTemplateExcelFileWorkPath, System.IO.Path.GetFileNameWithoutExtension(strFilename) + ".xlsx"), strSave_Excel上の値を残す_Fileに上書き, "") Then Return True

                    If Printer出力_Excel(strSave_Excel上の値を残す_Fileに上書き) = True Then

                    Else
                    End If
                End If

            ElseIf _strMode = "Excel" Then

                If Excel形式保存(_strMode, strFilename, strPDFファイル, _str特殊な様式) = True Then
                    blnIsComplete = True
                End If

            ElseIf _strMode = "PDF" Then


                If strPrinterSpread = "独自のPDF出力機能" Then

                    If PDF形式出力_GCSS(strFilename, strPDFファイル) = True Then
                        blnIsComplete = True
                    End If

                Else

                    Dim strSave_Excel上の値を残す_Fileに上書き As String = ""
                    ' Same intermediate .xlsx save as the Printer path; the PDF is then produced
                    ' from that saved workbook.
                    If Not Excel形式保存(_strMode, System.IO.Path.Combine(_strTemplateExcelFileWorkPath, System.IO.Path.GetFileNameWithoutExtension(strFilename) + ".xlsx"), strSave_Excel上の値を残す_Fileに上書き, "") Then Return True


                    If PDF形式出力_Excel(strFilename, strSave_Excel上の値を残す_Fileに上書き, strPrinterSpread) Then
                        ' On success the reported PDF path is the computed output name itself.
                        strPDFファイル = strFilename
                        blnIsComplete = True
                    End If

                End If

            Else
                System.Windows.MessageBox.Show("出力モードが不正です。->" + _strMode)
            End If


            Dim cls_H2_Insatu As H2_Insatu = OwnerInsatu()
            Dim strExcelPath As String = ""

            ' The Excel install path is looked up only after a successful Excel save, by creating
            ' the COM object for that class ID and reading Path from it as an Excel Application;
            ' any failure leaves it empty.
            If blnIsComplete = True AndAlso _strMode = "Excel" Then
                Try

                    strExcelPath = CType(
                        Activator.CreateInstance(Marshal.GetTypeFromCLSID(New Guid("00024500-0000-0000-C000-000000000046"))), Microsoft.Office.Interop.Excel.Application).Path

                Catch ex As Exception
                    strExcelPath = ""
                End Try
            End If

            ' The owner receives the mode, the success flag, the PDF path (empty unless a PDF
            ' routine set it) and the Excel path.
            cls_H2_Insatu.表示確認(_strMode, blnIsComplete, strPDFファイル, strExcelPath)

            Return True

        Catch ex As Exception
            ' Any exception is written as a warning with event ID 1 to both logs, and Kaishi
            ' returns False.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    Private Sub 帳票の作成_Click(sender As Object, e As EventArgs) Handles 帳票の作成.Click

        ' Only rebuilds the pages; no file is saved and no print or PDF output is made.
        dispPage_All()


    End Sub


End Class
