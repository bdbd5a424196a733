Imports System.Windows.Forms
Imports H2.Innsatu.H2_Insatu_Main
Imports H2Classes.ViewModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class h2_innsatu_ExecelOutPut
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit Dispose, not when called from the
            ' finalizer.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' In Finally so the base form is still disposed if disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(h2_innsatu_ExecelOutPut))
        Me.テンプレートの見込 = New System.Windows.Forms.Button()
        Me.帳票の作成 = New System.Windows.Forms.Button()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.PDFに保存 = New System.Windows.Forms.Button()
        Me.プリンターに出力 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.FpSpread1 = New FarPoint.Win.Spread.FpSpread(Global.FarPoint.Win.Spread.LegacyBehaviors.None, resources.GetObject("SplitContainer2.Panel1.Controls"))
        Me.FpSpread1_Sheet1 = Me.FpSpread1.GetSheet(0)
        Me.FpSpread1_Sheet2 = Me.FpSpread1.GetSheet(1)
        Me.FpSpread1_Sheet3 = Me.FpSpread1.GetSheet(2)
        Me.FpSpread2 = New FarPoint.Win.Spread.FpSpread(Global.FarPoint.Win.Spread.LegacyBehaviors.None, resources.GetObject("SplitContainer2.Panel2.Controls"))
        Me.FpSpread2_Sheet1 = Me.FpSpread2.GetSheet(0)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.FpSpread1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FpSpread2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'テンプレートの見込
        '
        Me.テンプレートの見込.Location = New System.Drawing.Point(17, 13)
        Me.テンプレートの見込.Name = "テンプレートの見込"
        Me.テンプレートの見込.Size = New System.Drawing.Size(86, 33)
        Me.テンプレートの見込.TabIndex = 0
        Me.テンプレートの見込.Text = "テンプレートの見込"
        Me.テンプレートの見込.UseVisualStyleBackColor = True
        '
        '帳票の作成
        '
        Me.帳票の作成.Location = New System.Drawing.Point(118, 13)
        Me.帳票の作成.Name = "帳票の作成"
        Me.帳票の作成.Size = New System.Drawing.Size(95, 33)
        Me.帳票の作成.TabIndex = 0
        Me.帳票の作成.Text = "帳票の作成"
        Me.帳票の作成.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.PDFに保存)
        Me.SplitContainer1.Panel1.Controls.Add(Me.プリンターに出力)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.帳票の作成)
        Me.SplitContainer1.Panel1.Controls.Add(Me.テンプレートの見込)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(1083, 596)
        Me.SplitContainer1.SplitterDistance = 131
        Me.SplitContainer1.TabIndex = 2
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(591, 24)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(110, 42)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'PDFに保存
        '
        Me.PDFに保存.Location = New System.Drawing.Point(451, 13)
        Me.PDFに保存.Name = "PDFに保存"
        Me.PDFに保存.Size = New System.Drawing.Size(95, 33)
        Me.PDFに保存.TabIndex = 0
        Me.PDFに保存.Text = "PDFに保存"
        Me.PDFに保存.UseVisualStyleBackColor = True
        '
        'プリンターに出力
        '
        Me.プリンターに出力.Location = New System.Drawing.Point(341, 13)
        Me.プリンターに出力.Name = "プリンターに出力"
        Me.プリンターに出力.Size = New System.Drawing.Size(95, 33)
        Me.プリンターに出力.TabIndex = 0
        Me.プリンターに出力.Text = "プリンターに出力"
        Me.プリンターに出力.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(229, 13)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(95, 33)
        Me.Button2.TabIndex = 0
        Me.Button2.Text = "エクセル形式で保存"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.FpSpread1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.FpSpread2)
        Me.SplitContainer2.Size = New System.Drawing.Size(1083, 461)
        Me.SplitContainer2.SplitterDistance = 499
        Me.SplitContainer2.TabIndex = 0
        '
        'FpSpread1
        '
        Me.FpSpread1.AccessibleDescription = "FpSpread1, Sheet1, Row 0, Column 0"
        Me.FpSpread1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FpSpread1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.0!)
        Me.FpSpread1.Location = New System.Drawing.Point(0, 0)
        Me.FpSpread1.Name = "FpSpread1"
        Me.FpSpread1.Size = New System.Drawing.Size(499, 461)
        Me.FpSpread1.TabIndex = 0
        '
        'FpSpread2
        '
        Me.FpSpread2.AccessibleDescription = "FpSpread2, Sheet1, Row 0, Column 0"
        Me.FpSpread2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FpSpread2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.0!)
        Me.FpSpread2.Location = New System.Drawing.Point(0, 0)
        Me.FpSpread2.Name = "FpSpread2"
        Me.FpSpread2.Size = New System.Drawing.Size(580, 461)
        Me.FpSpread2.TabIndex = 0
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'h2_innsatu_ExecelOutPut
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1083, 596)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "h2_innsatu_ExecelOutPut"
        Me.Text = "h2_innsatu_ExecellOutPut"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.FpSpread1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FpSpread2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents テンプレートの見込 As Button
    Friend WithEvents 帳票の作成 As Button
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents SplitContainer2 As SplitContainer
    Friend WithEvents FpSpread1 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents FpSpread2 As FarPoint.Win.Spread.FpSpread
    ''' <summary>
    ''' The sheet fields come from GetSheet(0), GetSheet(1) and GetSheet(2) on spreads built from
    ''' the resource file, so FpSpread1 must load with at least three sheets and FpSpread2 with at
    ''' least one.
    ''' </summary>
    Friend WithEvents FpSpread1_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents FpSpread2_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents FpSpread1_Sheet2 As FarPoint.Win.Spread.SheetView
    Friend WithEvents FpSpread1_Sheet3 As FarPoint.Win.Spread.SheetView
    Friend WithEvents PDFに保存 As Button
    Friend WithEvents プリンターに出力 As Button
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    ''' <summary>
    ''' Button1 keeps its default caption and sits apart from the row of buttons, at (591, 24) with
    ''' a taller 110 by 42 size.
    ''' </summary>
    Friend WithEvents Button1 As Button
    ''' <summary>
    ''' Button2 has a generic name, but its caption is the label for saving in Excel format.
    ''' </summary>
    Friend WithEvents Button2 As Button

    ''' <summary>
    ''' This is Excel's upper limit on the length of a sheet name.
    ''' </summary>
    Public Const MAX_EXCEL_SHEET_NAME_LENGTH As Integer = 31

#Region "共通エリア"

    ''' <summary>
    ''' The common-area values are plain auto-properties with no initializers, so strings and
    ''' objects start as Nothing and integers as 0 until a caller assigns them.
    ''' </summary>
    Public Property _strMode As String
    Public Property _intPageNo_old As Integer
    Public Property _intTabindex_old As Integer                                                            'コントロールタブのindexold
    Public Property _dic帳票 As Dictionary(Of String, Object)                                           '帳票の項目
    Public Property _パターンID As String                                                               '編礎資料で設定したパターンID
    Public Property _dic定数 As Dictionary(Of String, Object)                                           '辞書（変数）
    Public Property _dic基本項目 As Dictionary(Of String, String)                                        '件名データ
    Public Property _intSakuseiF As Integer
    ''' <summary>
    ''' Both grids are WPF GrapeCity controls held by a WinForms form, and only the references are
    ''' stored here.
    ''' </summary>
    Public Property _gcSS_wpf As GrapeCity.Windows.SpreadGrid.GcSpreadGrid               'スプレッドシート
    Public Property _gcSS_Template_wpf As GrapeCity.Windows.SpreadGrid.GcSpreadGrid      'スプレッドシート
    Public Property _intPageNo As Integer                                                             '現在のセルのページが始まる位置を格納
    Public Property _dicPageKomokuAll As Dictionary(Of String, Object)                   '現在のセルのページ情報を格納
    Public Property _lstTemplateProperty As List(Of TemplateProperty)                    '出力項目のタグ
    Public Property _strFilePathAll_表紙 As String
    Public Property _strFilePathAll_表紙以外 As String
    Public Property _strOutputPath As String
    Public Property _strTemplateExcelFileWorkPath As String
    Public Property _strFileFullpath As String
    ''' <summary>
    ''' Stored beside the integer process ID field, and like it this has no default beyond Nothing
    ''' or 0.
    ''' </summary>
    Public Property _oXls As Microsoft.Office.Interop.Excel.Application                 'エクセル
    Public Property _intProcessID_h2_innsatu As Integer                         'プロセスID
#End Region


#Region "予定処理しないシート(とりあえず見送り。)"
    ''' <summary>
    ''' Kept in its own region apart from the common values, and likewise Nothing until assigned.
    ''' </summary>
    Public Property _dicPageKomokuAll_点在高速化用 As Dictionary(Of String, Object)
#End Region
    '大本WindowStateが使えない
    Private _WindowState As Microsoft.Office.Interop.Excel.XlWindowState

    '署名で勝手に添付された発注者エクセルファイルを上書き保存するファイル名

#Region "excelに書き込むシート名用"
    ''' <summary>
    ''' Excelファイルに入れるシートの名前をnameから作成する
    ''' </summary>
    ''' <param name="org工事名"></param>
    ''' <param name="maxLength">max文字数指定をする場合</param>
    ''' <returns>シート名として使える工事名</returns>
    Public Shared Function AdjustExcelSheet工事名(ByVal org工事名 As String, Optional ByVal maxLength As Integer = 0) As String
        '不要な文字を削除
        Dim sb As New System.Text.StringBuilder(org工事名)
        ' Removes every occurrence of "本工事費", wherever it appears in the name.
        sb.Replace("本工事費", "")
        ' 本工事費 is removed before the invalid-character pass, so 本工[事費 loses only its bracket and
        ' the phrase stays in the result. A Nothing argument gives an empty builder and so an
        ' empty result. Because the trim comes before the maxLength cut, "AB CD" with maxLength 3
        ' returns "AB " with a trailing space.
        Dim sheet工事名 As String = sb.ToString

        '不許可文字を除去する ':', '\', '/', '?', '*', '[', ']
        sheet工事名 = ExceptInvalidExcelSheetStr(sheet工事名)
        ' Trimming comes after the removal and the 31-character cut. " [A] " becomes "A", but a
        ' cut name can end up shorter than 31.
        sheet工事名 = sheet工事名.Trim()

        '文字数制限
        If maxLength > 0 AndAlso sheet工事名.Length > maxLength Then
            ' Applies only when maxLength is above zero. The default of 0 means no extra limit.
            sheet工事名 = sheet工事名.Substring(0, maxLength)
        End If

        ' The result can be empty when the name holds only removed characters and spaces.
        Return sheet工事名
    End Function
#End Region

#Region "ExcelSheetNameに不許可な文字の処理"
    ''' <summary>
    ''' オリジナルの文字列をエクセルシート名として使えるよう不許可文字を除去する
    ''' </summary>
    ''' <param name="orgSheetName">オリジナル文字列</param>
    ''' <returns>エクセルシート名として使える文字列</returns>
    Public Shared Function ExceptInvalidExcelSheetStr(ByVal orgSheetName As String) As String
        ' Every method call below edits this builder in place, so the returned values are not
        ' needed.
        Dim disAllowStr As New System.Text.StringBuilder(orgSheetName)

        '不許可文字を除去する
        disAllowStr.Replace(":", "")
        ' Full-width forms are removed as well as the ASCII ones, because Japanese input often
        ' carries the full-width forms.
        disAllowStr.Replace("：", "")
        ' VB string literals have no escape sequences, so "\" is one backslash character.
        disAllowStr.Replace("\", "")
        disAllowStr.Replace("/", "")
        ' Each ASCII character is paired with its full-width form, and the order of these
        ' replacements does not change the result because every one replaces with empty text.
        disAllowStr.Replace("／", "")
        disAllowStr.Replace("?", "")
        disAllowStr.Replace("？", "")
        disAllowStr.Replace("*", "")
        disAllowStr.Replace("＊", "")
        ' Brackets are removed one at a time, not as matched pairs, so both "[A" and "A]" become
        ' "A".
        disAllowStr.Replace("[", "")
        disAllowStr.Replace("［", "")
        disAllowStr.Replace("]", "")
        disAllowStr.Replace("］", "")

        '文字数制限

        If disAllowStr.Length > MAX_EXCEL_SHEET_NAME_LENGTH Then
            ' Keeps the first 31 characters and drops the rest. A 40-character name becomes
            ' Remove(31, 9), leaving 31.
            disAllowStr.Remove(MAX_EXCEL_SHEET_NAME_LENGTH, disAllowStr.Length - MAX_EXCEL_SHEET_NAME_LENGTH)
        End If

        ' The result is at most 31 characters long and can be empty, for example when the input is
        ' only "?*[]" or Nothing, and an empty string is returned as it is.
        Return disAllowStr.ToString
    End Function
#End Region

#Region "PageBreakに関する定数、フィールド"
    ''' <summary>PageBreak最大数</summary>
    Private Const c_ExcelPageBreakMax As Integer = 1024
#End Region

End Class
