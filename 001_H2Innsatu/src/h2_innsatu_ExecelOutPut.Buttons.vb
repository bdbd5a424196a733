Imports System.Windows.Forms

''' <summary>
''' The buttons of the writer form that nothing joined: PDFに保存, プリンターに出力 and テンプレートの見込.
''' They output the sheets the form holds now (after 帳票の作成), the same way the PDF and printer
''' branches of Kaishi do.
''' </summary>
Partial Public Class h2_innsatu_ExecelOutPut

    ''' <summary>The window that opened this form (H2_Insatu.Current), or a new one for its helpers.</summary>
    Private Function OwnerInsatu() As H2_Insatu
        If H2_Insatu.Current IsNot Nothing Then Return H2_Insatu.Current
        Return _H2_Insatu1
    End Function

    Private Function OutputFileName(strExt As String) As String
        Dim cls_String As New SkClasses.Common.SkStringMath.SkStringData
        Dim strFilename As String = New H2_Insatu_ViewModel().get_SeikaFileNameString(-1, Me._lstTemplateProperty, Me._dic基本項目, _パターンID)
        strFilename = cls_String.ファイル名禁則文字処理(strFilename)
        Return _strOutputPath & "\" & strFilename & strExt
    End Function

    Private Sub PDFに保存_Click(sender As Object, e As EventArgs) Handles PDFに保存.Click
        Dim cls_Dictionary As New SkClasses.Common.Dictionary
        Dim strPrinterSpread As String = cls_Dictionary.valueGet2(Me._dic定数, "パラメータセンタ設定_優先順, 印刷等出力機能設定,PDF出力時のプリンターの指定", "")
        Dim strFilename As String = OutputFileName(".PDF")
        Dim strPDFファイル As String = ""
        Dim blnIsComplete As Boolean = False
        If strPrinterSpread = "独自のPDF出力機能" Then
            blnIsComplete = PDF形式出力_GCSS(strFilename, strPDFファイル)
        Else
            Dim strWorkExcel As String = ""
            If Excel形式保存("PDF", System.IO.Path.Combine(_strTemplateExcelFileWorkPath, System.IO.Path.GetFileNameWithoutExtension(strFilename) + ".xlsx"), strWorkExcel, "") Then
                If PDF形式出力_Excel(strFilename, strWorkExcel, strPrinterSpread) Then
                    strPDFファイル = strFilename
                    blnIsComplete = True
                End If
            End If
        End If
        OwnerInsatu().表示確認("PDF", blnIsComplete, strPDFファイル, "")
    End Sub

    Private Sub プリンターに出力_Click(sender As Object, e As EventArgs) Handles プリンターに出力.Click
        Dim strFilename As String = OutputFileName(".xlsx")
        Dim strWorkExcel As String = ""
        If Excel形式保存("Printer", System.IO.Path.Combine(_strTemplateExcelFileWorkPath, System.IO.Path.GetFileNameWithoutExtension(strFilename) + ".xlsx"), strWorkExcel, "") Then
            Printer出力_Excel(strWorkExcel)
        End If
    End Sub

    ''' <summary>Reads a template workbook chosen by the user into the first spread.</summary>
    Private Sub テンプレートの見込_Click(sender As Object, e As EventArgs) Handles テンプレートの見込.Click
        Dim str読込Path As String = ""
        If File指定読込("Excel", "", str読込Path, "") AndAlso Not String.IsNullOrWhiteSpace(str読込Path) Then
            FpSpread1.OpenExcel(str読込Path)
        End If
    End Sub

End Class
