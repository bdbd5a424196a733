' Produces report output for the window. A ribbon report button either flips the output flag of
' one template or runs that pattern. A run reloads the design data, picks preview, printer, Excel
' or PDF from whichever output button's Tag holds a '*', asks for confirmation, renders through
' Disp_Preview_sub and, for the non-preview modes, finishes through 最終エクセル出力. Tree items mirror
' rows of GcSS_00, and checking one updates _lstZenhyoList and pushes the state down the tree.
' _bln高速出力F may be forced off for a run and is put back afterwards.
#Region "Imports"

Imports H2.Kihon.H2Kihon
Imports H2.Innsatu.H2Innsatu
Imports System.Windows.Controls
Imports System.Windows
Imports GrapeCity.Windows.SpreadGrid
Imports System.Windows.Documents
Imports System.Windows.Controls.Primitives
Imports System.Diagnostics

Imports SkClasses
Imports Microsoft.Office.Interop
Imports DataTable = System.Data.DataTable
Imports System.Data.OleDb
Imports System.Linq
Imports System.Windows.Threading
Imports GrapeCity.Windows.SpreadGrid.Data
Imports GrapeCity.Windows.SpreadGrid.Designer
Imports Microsoft.Windows.Controls
Imports H2Innsatu


#End Region

Partial Public Class H2_Insatu
    Inherits System.Windows.Window

#Region "コントロール"

#End Region

#Region "クラス変数"

    '初期表示時全件作成する辞書

    '積算辞書基準用
    '積算辞書明細分類シートＮＯソート後出力順ソート対象
    '積算辞書設計書

    '小規模設計書判定フラグ

#End Region


#Region "メソッド"


    ''' <summary>
    ''' Returns the GcSS_00 row whose レコードID, read as the first comma-separated number and used as
    ''' an index into lstU000_U040_Kijyun, points to an entry whose U000_L002_設計書階層カウントNo equals
    ''' intID. For example, レコードID "12,3" checks lstU000_U040_Kijyun(12). Rows with an empty レコードID
    ''' are skipped. The result is -1 when no row matches.
    ''' </summary>
    Private Function GetRootGyo(gcSS As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, intID As String, lstU000_U040_Kijyun As List(Of H2Classes.Model.Row_U000_U040), lstU000_U040_Taisyo As List(Of H2Classes.Model.Row_U000_U040)) As Integer
        Dim intRowCnt As Integer
        Try
            For intRowCnt = 0 To GcSS_00.RowCount - 1
                If Not GcSS_00(intRowCnt, "レコードID").Value Is Nothing Then
                    If lstU000_U040_Kijyun(CInt(Split(CStr(GcSS_00(intRowCnt, "レコードID").Value), ",")(0))).U000_L002_設計書階層カウントNo = CDbl(intID) Then
                        Return intRowCnt
                    End If
                End If
            Next

            Return -1
        Catch ex As Exception
            ' A non-numeric ID or an index past the end of the list is logged to both logs and
            ' treated as not found.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return -1
        End Try
    End Function


    ''' <summary>
    ''' Rebuilds the list and the tree when CheckBox_KisotankaHyoji is checked. Nothing is done
    ''' while _intKisotankaHyojiF is 1, while TabControl1 does not exist yet, or while no reference
    ''' rows are loaded.
    ''' </summary>
    Private Sub CheckBox_KisotankaHyoji_Checked(sender As Object, e As RoutedEventArgs)
        If _intKisotankaHyojiF = 1 Then Exit Sub
        If IsNothing(TabControl1) Then Exit Sub
        If _lstU000_U040_Kijyun.Count = 0 Then Exit Sub


        ' Tabs 1 to 10 map to _lstTemplateProperty entries 0 to 9, so SelectedIndex 3 passes
        ' _lstTemplateProperty(2). Tab 0 and tabs 11 and up pass Nothing.
        If TabControl1.SelectedIndex > 0 And TabControl1.SelectedIndex < 11 Then
            MakeZenhyolist(CheckBox_KisotankaHyoji.IsChecked, _lstTemplateProperty(TabControl1.SelectedIndex - 1))
        Else
            MakeZenhyolist(CheckBox_KisotankaHyoji.IsChecked, Nothing)
        End If

        Dim intCheckF As Integer
        ' The tree is rebuilt after the list, so it is built from the refreshed entries.
        TreeView_Make_All(intCheckF)

    End Sub


    ''' <summary>
    ''' Builds Item1's header from row intGyo of the given grid: a checkbox, an icon and the レコードID
    ''' text. It returns the same item, with its Tag also set to the レコードID.
    ''' </summary>
    Private Function treeView_Make_item(ByRef Item1 As TreeViewItem, strHederPage As String, strHederKubun As String, intGyo As Integer, GcSS_00 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, intPrintType As Integer) As TreeViewItem
        Try

            Dim Panal1 As StackPanel = New StackPanel
            Dim checkbox1 As CheckBox = New CheckBox
            Dim Image1 As Image = New Image
            Dim TextBlock1 As TextBlock = New TextBlock

            Panal1.Orientation = Orientation.Horizontal
            Panal1.Margin = New Thickness(2)
            checkbox1.Height = 16
            checkbox1.Width = 16
            checkbox1.Content = ""

            ' The checkbox starts from the row's 出力 value and keeps the レコードID in its Tag.
            checkbox1.IsChecked = GcSS_00.Cells(intGyo, "出力").Value
            checkbox1.Tag = GcSS_00.Cells(intGyo, "レコードID").Value
            ' Checkboxes on 経費明細 rows are hidden unless intPrintType is 1.
            If intPrintType <> 1 And GcSS_00.Cells(intGyo, "明細種別").Value = "経費明細" Then
                checkbox1.Visibility = Visibility.Collapsed
            End If
            AddHandler checkbox1.Click, AddressOf Treeview_CheckBox1_Click

            Panal1.Children.Add(checkbox1)

            Dim resourceManager As ResourceManager
            resourceManager = New ResourceManager
            Dim str As String
            ' The icon name is the 区分 cell with every "32" turned into "16" and ".png" removed, so
            ' "icon32.png" becomes "icon16" before it is loaded as a bitmap.
            str = Replace(GcSS_00.Cells(intGyo, "区分").Value, "32", "16")
            str = str.Replace(".png", "")
            Image1.Source = resourceManager.CreateBitmapSource(str)

            Image1.Width = 16
            Image1.Height = 16

            Panal1.Children.Add(Image1)
            MessageBox.Show("使用しない")

            TextBlock1.Text = GcSS_00.Cells(intGyo, "レコードID").Value
            ' Each panel gets its own NameScope, so every item can register the same name
            ' Treeview_TextBloc_RecNo without a clash. The click handler later finds the text
            ' block by that name through the checkbox's parent.
            NameScope.SetNameScope(Panal1, New NameScope)
            Panal1.RegisterName("Treeview_TextBloc_RecNo", TextBlock1)
            Panal1.Children.Add(TextBlock1)


            Item1.Header = Panal1
            Item1.Tag = GcSS_00.Cells(intGyo, "レコードID").Value
            Return Item1
        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            ' After logging, the exception is rethrown, so the caller stops building the tree.
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Reads the record number from the text block beside the clicked checkbox and updates that
    ''' entry in _lstZenhyoList. It then finds the matching node in _lstTreeView_Model and passes
    ''' the new checked state down from it.
    ''' </summary>
    Private Sub Treeview_CheckBox1_Click(sender As Object, e As RoutedEventArgs)
        Dim clsViewModel As New H2_Insatu_ViewModel
        ' CInt needs the text block to hold a whole number.
        Dim intRowNo As Integer = CInt(TryCast(sender.parent.findname("Treeview_TextBloc_RecNo"), TextBlock).Text)
        Dim bln初期値 As Boolean = CType(sender, CheckBox).IsChecked
        Call clsViewModel.lstZenhyoList_Check(intRowNo, bln初期値, _lstZenhyoList)
        ' Sorting again puts the list back in 行番号 order before it is handed to TreeViewItem_Down.
        _lstZenhyoList = _lstZenhyoList.OrderBy(Function(n As ZenhyoList) n.行番号).ToList

        Dim mcls_TreeView As New TreeView_Model
        mcls_TreeView = clsViewModel.TreeViewItem_Serch(_lstTreeView_Model, intRowNo)
        Call clsViewModel.TreeViewItem_Down(mcls_TreeView, CType(sender, CheckBox).IsChecked, _lstZenhyoList)
    End Sub


    Private Sub RibbonButton_Cyohyo_Click(sender As Object, e As RoutedEventArgs)
        Dim objApp1 As Excel.Application = Nothing
        ' Clicks are ignored while _intKaishiF is 1 or 2.
        If _intKaishiF = 1 Or _intKaishiF = 2 Then
            Exit Sub
        End If

        ' Committing the open edit makes a value still being typed in GcSS_00 part of the data
        ' used below.
        Me.GcSS_00.CommitCellEdit()
        Dim clsDic As New SkClasses.Common.Dictionary
        Dim clsStrMath As New SkClasses.Common.SkStringMath.SkStringMath
        ' The pattern number is the part of the button name after the first underscore, minus 5. A
        ' button named RibbonButton_7 selects pattern 2.
        Dim intパターンNo As Integer = CInt(Split(sender.name, "_")(1)) - 5

        Dim clsModel As New H2_Insatu_ViewModelPatern
        Dim strTagData As String = RibbonButtonAll.Tag
        Dim clsTag As New SkClasses.Common.SkStringMath.SkStringData
        Dim strLargeimageSource As String = clsTag.PrmGet(strTagData, "LargeImageSource")
        ' The fast-output flag is saved here and put back at the end or on error, because the mode
        ' checks below may switch it off.
        Dim bln高速出力F2 As Boolean = _bln高速出力F

        Try

            ' When LargeImageSource contains _2.png, the click only flips the pattern's 出力 flag.
            ' It stores the flag in _dic帳票 under the current pattern and template, refreshes the
            ' ribbon and the GcSSTeigi selection, clears _intSakuseiF and returns.
            If strLargeimageSource.Contains("_2.png") Then '出力のチェック入力
                '目次
                If CBool(_lstTemplateProperty(intパターンNo).出力) = False Then
                    _lstTemplateProperty(intパターンNo).出力 = True
                Else
                    _lstTemplateProperty(intパターンNo).出力 = False
                End If
                clsDic.ValueSet(_dic帳票(_パターンID)(_lstTemplateProperty(intパターンNo).テンプレートID), "出力", _lstTemplateProperty(intパターンNo).出力)
                _H2_Insatu_ViewModel1.RibbonCyohyoSet(intパターンNo, _lstTemplateProperty(intパターンNo), Ribbon, _dicPageKomokuAll)

                clsModel.gcSSTeigiSentaku_Set_sub(intパターンNo, _lstTemplateProperty(intパターンNo), GcSSTeigi, _dic帳票(_パターンID)(_lstTemplateProperty(intパターンNo).テンプレートID))
                _intSakuseiF = 0
                Exit Sub
            End If

            ' Any other click reloads the design data into the shared fields before rendering.
            SekeisyoYomikomi(_intSekeisyoNo, _intSekisanNo, _recU030_Kijyun, _lstU000_U040_Kijyun, _lstU000_U040_Taisyo, _dsSekkeisyo, _dsSagyo, _dic定数, _dic帳票, _パターンID, _dicL002_L003)
            Dim strsyuturyokuMode As String
            Dim StrMode_Japanense As String = ""
            Dim strSyuturyokupuriter As String = ""

            ' These controls stay disabled during the run. The Finally block enables them again on
            ' every exit, including the Exit Sub after a No answer.
            Ribbon.IsEnabled = False
            StackPanel_ChyohyoPatern.IsEnabled = False
            Grid_ChyohyoPaternHenko.IsEnabled = False

            strsyuturyokuMode = "Preview"
            StrMode_Japanense = ""
            ' The first of Printer, Excel and PDF whose Tag contains '*' sets the mode, checked in
            ' that order. If none is marked, the run is a preview.
            If RibbonButton_Printer.Tag.Contains("*") = True Then
                strsyuturyokuMode = "Printer"
                StrMode_Japanense = "印刷"

            ElseIf RibbonButton_Excel.Tag.Contains("*") = True Then
                strsyuturyokuMode = "Excel"
                StrMode_Japanense = "エクセル出力"
            ElseIf RibbonButton_PDF.Tag.Contains("*") = True Then
                strsyuturyokuMode = "PDF"
                StrMode_Japanense = "PDF出力"
            End If
            strSyuturyokupuriter = ""

            clsStrMath.StrSuti("D2", intパターンNo + 1)

            _strSyuturyokuMode_org = StrMode_Japanense
            If strsyuturyokuMode <> "Preview" Then



                ' An Excel_Version of 0 blocks any non-preview output: a message is shown and Exit
                ' Try jumps to the Finally block.
                If Global_Variable.Excel_Version = 0 Then
                    Dim strMessage As String = "エクセルバージョンが[" + CType(Global_Variable.Excel_Version, String) + "]と設定されています。"
                    strMessage = strMessage & vbCrLf & "エクセルが正しくインストールされていない可能性があります。"
                    strMessage = strMessage & "エクセル出力できません。"
                    strMessage = strMessage & vbCrLf & "対処方法：エクセルの再インストールをお試しください。"

                    MessageBox.Show(strMessage)
                    Exit Try
                End If

                ' When printing is set to use PDF as its file format, one confirmation replaces
                ' the usual one. The mode becomes PDF, _strSyuturyokuMode_org is set to Printer,
                ' and GoTo skips the second question.
                If StrMode_Japanense = "印刷" Then
                    '印刷は主設計書なのにpdf出力したい場合。
                    Dim strDefault As String = ""
                    Dim strValue As String = ""
                    strValue = clsDic.valueGet2(_dic定数, "パラメータセンタ設定_優先順,印刷等出力機能設定,印刷対象のファイル形式指定", strDefault).Trim.ToUpper

                    If strValue = "PDF" Then
                        Dim strQuestion As String = ""
                        strQuestion = StrMode_Japanense & "を実行します。よろしいですか"
                        If MessageBox.Show(strQuestion, "処理の実行(PDF利用)", MessageBoxButton.YesNo) = MessageBoxResult.No Then
                            Exit Sub
                        End If
                        _strSyuturyokuMode_org = "Printer"
                        StrMode_Japanense = "PDFへの出力"
                        strsyuturyokuMode = "PDF"
                        GoTo PDF実行
                    End If
                End If

                Dim strQuestion2 As String = ""
                strQuestion2 = StrMode_Japanense & "を実行します。よろしいですか"
                If MessageBox.Show(strQuestion2, "処理の実行", MessageBoxButton.YesNo) = MessageBoxResult.No Then
                    Exit Sub
                End If
            Else
                ' A preview asks no question and resets _intSakuseiF.
                _intSakuseiF = 0
            End If
PDF実行:
            Dim dtmKaisisikan As Date = Now

            Dim clsExcel As SkClasses.Common.Diagnostics.Process = New SkClasses.Common.Diagnostics.Process
            Dim clasMersol As SkClasses.Common.Runtime.Mershal = New SkClasses.Common.Runtime.Mershal


            '印刷　エクセル出力　PDF出力
            If "Printer　Excel　PDF".Contains(strsyuturyokuMode) <> 0 Then
                ' An Excel instance is started beforehand only for _3.png. The start time is taken
                ' again afterwards, so it counts from after Excel has started.
                If strLargeimageSource.Contains("_3.png") Then
                    objApp1 = New Excel.Application
                    dtmKaisisikan = Now
                End If

            End If


            Dim strパラメータセンタ設定_優先順_印刷等出力機能設定_PDF出力時の As String = clsDic.valueGet2(_dic定数, "パラメータセンタ設定_優先順, 印刷等出力機能設定,PDF出力時のプリンターの指定", "")
            bln高速出力F2 = _bln高速出力F
            Dim strTekiyoMode As String = clsDic.ValueGet(clsDic.ValueGet(_dic帳票, clsDic.ValueGet(_dic定数, "パターンID", ""), ""), "動作モード", "")
            ' Fast output is switched off for PDF through the own PDF feature, for a 動作モード of 標準,
            ' or when gbln巨大設計書F is set. In every other case it keeps its current value.
            If strsyuturyokuMode.Contains("PDF") = True AndAlso
                strパラメータセンタ設定_優先順_印刷等出力機能設定_PDF出力時の = "独自のPDF出力機能" Then
                _bln高速出力F = False
            ElseIf strTekiyoMode = "標準" Then
                _bln高速出力F = False
            ElseIf gbln巨大設計書F Then
                _bln高速出力F = False
            End If

            ' The selected pattern is rendered first, and then Disp_Panel refreshes the
            ' surrounding panels.
            Disp_Preview_sub(intパターンNo, strsyuturyokuMode, _strTemplateID(intパターンNo),
                                       _lstTemplateProperty(intパターンNo), _intSekeisyoNo, _intSekisanNo, _lstU000_U040_Kijyun, _lstU000_U040_Taisyo, strSyuturyokupuriter, "", objApp1, 0)

            _H2_Insatu_ViewModel1.Disp_Panel(0, _lstTemplateProperty(intパターンNo), ScrollBar_Cyohyo, StackPanel_PageShitei, StackPanel_Syukusyaku, StackPanel_PreviewGaido, StackPanel_progress,
                 TabControl0, TabControl1, _dicPageKomokuAll, StackPanel_ChyohyoPatern, CheckBox_Kosyubetu, ToggleButton_Hyojikirikae, GcSS_00, StackPanel_Statusbar, _dicItiranPageNo)
            ' Final output runs only in the printer, Excel and PDF modes, and never for _2.png.
            If "Printer　Excel　PDF".Contains(strsyuturyokuMode) <> 0 AndAlso
              strLargeimageSource.Contains("_2.png") = False Then
                SeikaFileNameString = get_SeikaFileNameString(-1)
                最終エクセル出力(strsyuturyokuMode, strSyuturyokupuriter, dtmKaisisikan,
                        objApp1, clsExcel, clasMersol, _lstTemplateProperty(intパターンNo).テンプレート名, _lstTemplateProperty)
            End If

            _bln高速出力F = bln高速出力F2

        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            _bln高速出力F = bln高速出力F2
            ' On failure, any Excel instance started above is quit and its COM reference released.
            ' Errors during that cleanup are ignored.
            If objApp1 IsNot Nothing Then
                Try
                    objApp1.Quit()
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(objApp1)
                Catch
                End Try
                objApp1 = Nothing
            End If
        Finally
            ' gintEsc is cleared on every exit path.
            gintEsc = 0
            Ribbon.IsEnabled = True
            StackPanel_ChyohyoPatern.IsEnabled = True
            Grid_ChyohyoPaternHenko.IsEnabled = True

        End Try
    End Sub
    ''' <summary>
    ''' Gets the output name for entry intNo from H2_Insatu_ViewModel; the callers here pass -1. If
    ''' that call throws, _パターンID is returned instead.
    ''' </summary>
    Public Function get_SeikaFileNameString(intNo As Integer) As String
        Try
            Dim clsModel As H2_Insatu_ViewModel
            clsModel = New H2_Insatu_ViewModel
            Return clsModel.get_SeikaFileNameString(intNo, _lstTemplateProperty, _dic基本項目, _パターンID)
        Catch ex As Exception
            Return _パターンID
        End Try

    End Function

    ''' <summary>
    ''' The output name of the whole pattern, which 最終エクセル出力 reads: get_SeikaFileNameString(-1), taken by
    ''' Disp_Preview and RibbonButton_Cyohyo_Click before they call 最終エクセル出力.
    ''' A field, since a property of this name would declare a get_SeikaFileNameString of its own beside the function
    ''' above (BC31061).
    ''' </summary>
    Public SeikaFileNameString As String = ""
#End Region

End Class
