' Handles the print window's output ribbon, the detailed template settings dialog and the editing
' events of the GcSS_00 grid for the partial H2_Insatu window. An output click marks the chosen
' button with a leading asterisk in its Tag, asks for confirmation, calls SekeisyoYomikomi with
' the form's fields and passes the mode to Disp_Preview. Grid edits, pastes and drag fills go to
' the _H2_Insatu_ViewModel1 methods together with shared lists such as _lstU000_U040_Kijyun and
' _lstTreeView_Model, and they reset _intSakuseiF to 0; a finished output run sets it to 1. The
' settings dialog works on in-memory T182 and T282 tables, which are backed up to XML first and
' reloaded from there when the dialog is cancelled.
#Region "Imports"

Imports System.Windows
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Data
Imports H2.Kihon
Imports H2Classes
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2Classes.Win.SKPDFViewer
Imports SkClasses.Common
Imports SkClasses.Common.Json
Imports SkClasses.Common.SkStringMath
Imports SkClasses.Model
Imports SkClasses.Win.SkGcSpread
Imports skClasses.WPF.Gakusyu
Imports SkClasses.WPF.Windows.MsgBox
Imports SkClasses.WPF.Windows.System
Imports SkClasses.WPF.Windows.SpreadGrid
Imports H2.Select
Imports FarPoint.Win.Spread
Imports SkClasses.WPF.IO
Imports System.Windows.Markup
Imports FarPoint.Excel
Imports System.Windows.Input
Imports Microsoft.Windows.Controls.Ribbon
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic.Logging
Imports SkClasses.WPF.Windows
Imports SkClasses.WPF.Windows.Print

#End Region

Partial Public Class H2_Insatu
    Inherits System.Windows.Window

#Region "クラス変数"

#Region "一時データ"

#End Region

#Region "引数引き継ぎ"

#End Region


#End Region

#Region "定数"

#End Region

#Region "コントロール"

#End Region

    ''' <summary>
    ''' Shared click handler for the preview, printer, Excel and PDF buttons; the sender's Name
    ''' decides which output runs.
    ''' </summary>
    Private Sub RibbonButton_Syuturyokusaki_Click(sender As Object, e As RoutedEventArgs)

        ' When _intKaishiF is 1 or 2 the click is ignored entirely.
        If _intKaishiF = 2 OrElse _intKaishiF = 1 Then
        Else
            ' For a Hiroshima pattern whose tab is shown, the click only switches the ribbon to
            ' that tab and no output runs.
            If RibbonTab_Hiroshima.IsVisible = True AndAlso Check_Hiroshimaken帳票パターン(_パターンID, _dic帳票) Then
                Me.Ribbon.SelectedItem = Me.RibbonTab_Hiroshima

            Else
                Dim mySkStringMath As New SkStringData
                Dim myCDictionary As New SkClasses.Common.Dictionary
                Dim rbn As New RibbonButton
                rbn = sender

                ' All four Tags are stripped of asterisks and then only the clicked button gets
                ' one in front, e.g. a Tag of "Excel" becomes "*Excel". Replace removes any
                ' existing asterisk first, so repeated clicks don't stack them.
                Me.RibbonButton_Preview.Tag = Replace(Me.RibbonButton_Preview.Tag, "*", "")

                Me.RibbonButton_Printer.Tag = Replace(Me.RibbonButton_Printer.Tag, "*", "")

                Me.RibbonButton_Excel.Tag = Replace(Me.RibbonButton_Excel.Tag, "*", "")
                Me.RibbonButton_PDF.Tag = Replace(Me.RibbonButton_PDF.Tag, "*", "")
                rbn.Tag = "*" & Replace(rbn.Tag, "*", "")
                Dim strOutMode As String = ""

                Dim str文書名 As String = mySkStringMath.PrmGet(Me.RibbonButtonAll.Tag, "LargeImageSource")

                Dim str出力機能ボタン_大 As String = Me.RibbonButtonAll.Label

                ' Each of the four buttons is passed to the view model with the big button's label
                ' and strOutMode, which is still empty at this point.
                _H2_Insatu_ViewModel1.RibbonButtonAllClick(str出力機能ボタン_大, strOutMode, Me.RibbonButton_Preview)

                _H2_Insatu_ViewModel1.RibbonButtonAllClick(str出力機能ボタン_大, strOutMode, Me.RibbonButton_Printer)

                _H2_Insatu_ViewModel1.RibbonButtonAllClick(str出力機能ボタン_大, strOutMode, Me.RibbonButton_Excel)
                _H2_Insatu_ViewModel1.RibbonButtonAllClick(str出力機能ボタン_大, strOutMode, Me.RibbonButton_PDF)

                ' Output runs only when the big button's label is 一括出力; otherwise the click only
                ' updates the asterisk marks above.
                If str出力機能ボタン_大 = "一括出力" Then
                    Dim str呼出元 As String = ""
                    ' Preview leaves str呼出元 empty, so it skips the Excel check and every
                    ' confirmation and goes straight on to PROCESS.
                    Select Case LCase(sender.name)
                        Case LCase("RibbonButton_Preview")

                        Case LCase("RibbonButton_Printer")
                            str呼出元 = "プリンターの出力"

                        Case LCase("RibbonButton_Excel")
                            str呼出元 = "エクセルの出力"

                        Case LCase("RibbonButton_PDF")
                            str呼出元 = "PDFへの出力"

                        Case Else
                            MessageBox.Show("ボタン名が不正です")
                    End Select
                    If str呼出元 <> "" Then
                        ' _strSyuturyokuMode_org keeps the requested mode label; the
                        ' printer-as-PDF branch below overwrites it with "Printer".
                        _strSyuturyokuMode_org = str呼出元

                        ' A missing Excel version stops printer, Excel and PDF output alike, not
                        ' only Excel output.
                        If Me.Global_Variable.Excel_Version = Nothing Then
                            MessageBox.Show("エクセルバージョンが[" & Me.Global_Variable.Excel_Version & "]と設定されています。" & vbCrLf &
                                "エクセルが正しくインストールされていない可能性があります。エクセル出力できません。" & vbCrLf &
                                "対処方法：エクセルの再インストールをお試しください。")
                            Exit Sub
                        End If

                        If str呼出元 = "プリンターの出力" Then
                            ' When the parameter centre names PDF as the print file format,
                            ' printer output is carried out as PDF output. The user confirms once
                            ' under a PDF title, strOutMode becomes PDF, and the GoTo skips the
                            ' general confirmation below.
                            If myCDictionary.valueGet2(_dic定数, "パラメータセンタ設定_優先順,印刷等出力機能設定,印刷対象のファイル形式指定", "").Trim.ToUpper = "PDF" Then
                                If MessageBox.Show(str呼出元 & "を実行します。よろしいですか", "処理の実行(PDF利用)", MessageBoxButton.YesNo) = MessageBoxResult.No Then
                                    Exit Sub
                                End If
                                _strSyuturyokuMode_org = "Printer"
                                str呼出元 = "PDFへの出力"
                                strOutMode = "PDF"
                                GoTo PROCESS
                            End If
                        End If

                        If MessageBox.Show(str呼出元 & "を実行します。よろしいですか", "処理の実行", MessageBoxButton.YesNo) = MessageBoxResult.No Then
                            Exit Sub

                        End If

                    End If
PROCESS:


                    ' Every path that reaches PROCESS calls SekeisyoYomikomi with the form's
                    ' fields before Disp_Preview.
                    Me.SekeisyoYomikomi(Me._intSekeisyoNo, Me._intSekisanNo, Me._recU030_Kijyun, Me._lstU000_U040_Kijyun, Me._lstU000_U040_Taisyo, Me._dsSekkeisyo, Me._dsSagyo, Me._dic定数, Me._dic帳票, Me._パターンID, Me._dicL002_L003)
                    Dim strパラメータセンタ設定優先順PDF出力時のﾌﾟﾘﾝﾀｰの指定 As String = myCDictionary.valueGet2(_dic定数, "パラメータセンタ設定_優先順, 印刷等出力機能設定,PDF出力時のプリンターの指定", "")

                    ' Fast output is switched off for this run only: for PDF output with the own
                    ' PDF function, for a pattern whose 動作モード is 標準, or when gbln巨大設計書F is set.
                    ' The saved value is put back after Disp_Preview.
                    Dim blnOrg高速出力F As Boolean = Me._bln高速出力F
                    ' 動作モード is looked up in two steps: the パターンID from _dic定数 picks the pattern's
                    ' entry in _dic帳票, and that entry supplies the mode. A missing key at either
                    ' step yields an empty string.
                    Dim strOrg動作モード As String = myCDictionary.ValueGet(myCDictionary.ValueGet(Me._dic帳票, myCDictionary.ValueGet(Me._dic定数, "パターンID", ""), ""), "動作モード", "")

                    If str呼出元 = "PDFへの出力" AndAlso strパラメータセンタ設定優先順PDF出力時のﾌﾟﾘﾝﾀｰの指定 = "独自のPDF出力機能" Then
                        Me._bln高速出力F = False
                    End If

                    If strOrg動作モード = "標準" OrElse gbln巨大設計書F = True Then
                        Me._bln高速出力F = False
                    End If

                    Me.Disp_Preview(strOutMode)

                    Me._bln高速出力F = blnOrg高速出力F
                    ' _intSakuseiF = 1 records a finished output; grid edits and the settings
                    ' dialog reset it to 0.
                    _intSakuseiF = 1

                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the detailed template settings dialog for one template. On OK it saves the edited
    ''' definition and tables and replaces dic帳票パターン's entry and dic設定値 for the caller. On cancel it
    ''' reloads the in-memory tables from the backups.
    ''' </summary>
    Private Sub Syosai_Teigi(ByRef dic帳票パターン As Dictionary(Of String, Object), strパターンID As String, ByRef dic設定値 As Dictionary(Of String, Object), ByRef dic定数 As Dictionary(Of String, Object), ByRef dic基本項目 As Dictionary(Of String, String), ByRef dic追加項目 As Dictionary(Of String, String), ByRef rectemplateProperty As TemplateProperty, strTemplateExcelFileWorkPath As String, strWorkExcelFileFullPath As String)
        Try

            Dim objDataManager As New DataManager
            ' T182 and T282 are written to XML files first, so that the cancel branch can reload
            ' them with DataTable_ReadXml_XmlFile.
            objDataManager.DataTable_WriteXml_XmlFile(_dsHyoujyun.T182, "標準T182")
            objDataManager.DataTable_WriteXml_XmlFile(_dsUser.T282, "ユーザーT282")

            Dim dicTemplate_1 As New Dictionary(Of String, Object)
            ' The template definition for this pattern and template ID is read into dicTemplate_1,
            ' using the 分類1 value of the pattern's entry.
            _ViewModel_Innsatu1.TemplateRead_fromField_toObj(dic帳票パターン(rectemplateProperty.テンプレートID)("分類1"), strパターンID, rectemplateProperty.テンプレートID, Nothing, Nothing, Nothing, Nothing, dicTemplate_1)
            Me.Cursor = Cursors.Wait

            '[21-01-05][翻訳]'[SS]帳票設定画面追加

            Dim objSonota As New DataManager_Sonota(Global_Variable.CS_Sonota)
            Dim lstT400 As New List(Of DataSet_Sonota.T400Row)
            ' T400 is filled from the database only when it is empty, so later calls reuse the
            ' rows already loaded.
            If _dsSonota.T400.Count = 0 Then
                objSonota.T400_Fill(_dsSonota)
            End If
            objSonota.GetList_T400_Like_A000(_dsSonota, lstT400, "印刷関数*")

            Dim frmSyosiType As New H2_InsatuSttei_Frame(dicTemplate_1, dic設定値, dic定数, dic基本項目, dic追加項目, strTemplateExcelFileWorkPath, gstrWorkExcelFileFullPath, strパターンID, _lstU000_U040_Kijyun, _lstU000_U040_Taisyo)

            frmSyosiType.ShowDialog()

            If frmSyosiType.DialogResult = True Then
                ' Accepting the dialog clears _intSakuseiF, marking output as not yet produced for
                ' the changed settings.
                _intSakuseiF = 0

                '[SS]Templateの更新
                Dim myDictionary As New SkClasses.Common.Dictionary
                ' The dialog's definition is wrapped under the key 定義 and serialized to a string
                ' before it is saved to the template field.
                Dim dicTemplate_Ex As New Dictionary(Of String, Object)
                myDictionary.ValueSet(dicTemplate_Ex, "定義", frmSyosiType._dic帳票定義)
                Dim strT170_L004_定義 As String = ""
                myDictionary.dicserialize(0, dicTemplate_Ex, strT170_L004_定義)


                If _H2_Insatu_ViewModel1.TemplateSave_toField_fromObj(dic帳票パターン(rectemplateProperty.テンプレートID)("分類1"), strパターンID, rectemplateProperty.テンプレートID, Nothing, Nothing, Nothing, Nothing, strT170_L004_定義) = False Then
                    MessageBox.Show("テンプレートデータの保存に失敗しました")

                End If


                Dim objData1 As New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)
                Dim objData2 As New DataManager_User(Global_Variable.CS_User)

                ' AcceptChanges runs only when the database update succeeds, so rows that failed
                ' to update stay pending in the DataSet.
                If objData1.T182_Update(_dsHyoujyun) = True Then

                    _dsHyoujyun.T182.AcceptChanges()
                End If
                If objData2.T282_Update(_dsUser) = True Then


                    _dsUser.T282.AcceptChanges()
                End If
                dic設定値 = frmSyosiType._dic設定値

                ' After dicTemplate_1 is synced with the template property, the pattern entry is
                ' replaced by the dialog's definition dictionary.
                If _H2_Insatu_ViewModel1.set帳票パターン同期(dicTemplate_1, rectemplateProperty) = False Then
                    MessageBox.Show(" dic定義 とTemplatePropertyの同期に失敗しました")
                End If
                dic帳票パターン(rectemplateProperty.テンプレートID) = frmSyosiType._dic帳票定義

            Else
                ' Cancel branch: T182 and T282 are reloaded from the XML backups written at the
                ' start.
                objDataManager.DataTable_ReadXml_XmlFile(_dsHyoujyun.T182, "標準T182")
                objDataManager.DataTable_ReadXml_XmlFile(_dsUser.T282, "ユーザーT282")

            End If

            ' The dialog is disposed on both branches before the cursor returns to the arrow.
            frmSyosiType.Dispose()
            frmSyosiType = Nothing
            Me.Cursor = System.Windows.Input.Cursors.Arrow

        Catch ex As Exception
            ' Any failure restores the cursor, shows the message and logs it as a warning to both
            ' the event log and the file log.
            Me.Cursor = System.Windows.Input.Cursors.Arrow
            MessageBox.Show(" Syosai_Teigi　の処理に失敗しました。" & ex.Message)
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' When editing of a checkbox cell ends, the Checked and Unchecked handlers are removed from
    ''' GcSpreadGrid1's checkbox editor, so they stop calling GcSS_00_Check.
    ''' </summary>
    Private Sub GcSS_00_CellEditEnding(sender As Object, e As SpreadCellEditEndingEventArgs)
        Dim r As Integer = sender.ActiveRowIndex
        Dim c As Integer = sender.ActiveColumnIndex

        If TypeOf sender(r, c).InheritedCellType Is CheckBoxCellType Then
            Dim gcsp = TryCast(Me.GcSpreadGrid1.EditElement, GrapeCity.Windows.SpreadGrid.Editors.CheckBoxEditElement)
            If Not gcsp Is Nothing Then
                RemoveHandler gcsp.Checked, AddressOf gcsp_Checked
                RemoveHandler gcsp.Unchecked, AddressOf gcsp_Unchecked

            End If
        End If
    End Sub

    Private Sub gcsp_Checked(sender As Object, e As RoutedEventArgs)
        GcSS_00_Check()
    End Sub

    Private Sub gcsp_Unchecked(sender As Object, e As RoutedEventArgs)
        GcSS_00_Check()
    End Sub

    ''' <summary>
    ''' Passes the active row's 出力 checkbox state to the tree model for that row's record ID.
    ''' </summary>
    Private Sub GcSS_00_Check()
        Dim boolValue As Boolean = GcSS_00.Cells(GcSS_00.ActiveRowIndex, "出力").Value
        ' Integer conversion of the first part; a non-numeric ID is ignored.
        Dim strRecID As String = Split(GcSS_00.Cells(GcSS_00.ActiveRowIndex, "レコードID").Value, ",")(0)
        If Not IsNumeric(strRecID) Then Exit Sub
        ' For a レコードID of "15,2", the first part 15 becomes the record ID.
        Dim intRecID As Integer = strRecID

        ' A new H2_Insatu_ViewModel is created for this call; the shared data passed to it is
        ' _lstTreeView_Model.
        Dim objBook_S = New H2_Insatu_ViewModel

        objBook_S.Treeview_Check_Update(_lstTreeView_Model, intRecID, boolValue)

    End Sub


    ''' <summary>
    ''' Closing the drag-fill smart tag is queued on the dispatcher so that it runs after the
    ''' current event, and then the edited cell is processed.
    ''' </summary>
    Private Sub GcSS_00_CellEditEnded(sender As Object, e As SpreadCellEditEndedEventArgs)

        'タブオーナーで入力用のテキストボックスを活用している為、フォーカス移動やマウスボタンを放した時などに時間差で処理実行
        Me.Dispatcher.BeginInvoke(New MyDelegate(AddressOf CloseIndicator))

        If TypeOf sender Is GcSpreadGrid Then
            GcSS00_Update()
        End If

    End Sub

    Private Sub CloseIndicator()

        GrapeCity.Windows.SpreadGrid.Design.DesignHelper.CloseDragFillSmartTag(GcSS_00)

    End Sub

    Private Sub GcSS_00_ClipboardPasted(sender As Object, e As EventArgs) Handles GcSS_00.ClipboardPasted
        If TypeOf sender Is GcSpreadGrid Then
            GcSS00_Update()
        End If
    End Sub

    ''' <summary>
    ''' Only the active column's name decides what follows an edit or paste. コード runs the code
    ''' update tagged 手入力, 明細備考 updates the remark, and ページ only clears _intSakuseiF; other columns
    ''' change nothing.
    ''' </summary>
    Private Sub GcSS00_Update()
        If GcSS_00.ActiveColumn.Name = "コード" Then
            Dim str単為コード As String = GcSS_00.ActiveCell.Value

            _H2_Insatu_ViewModel1.CodeUpdate("手入力", GcSS_00, GcSS_00.ActiveRowIndex, str単為コード, _lstU000_U040_Kijyun, _lstU000_U040_Taisyo, _lstZenhyoList, _lstTreeView_Model, RibbonComboBox_TreeHeder.Text, Me.TabControl1, _lstTemplateProperty, _dicL005)
            _intSakuseiF = 0
        End If

        If GcSS_00.ActiveColumn.Name = "明細備考" Then
            _H2_Insatu_ViewModel1.MeisaiBikoUpdate(GcSS_00, GcSS_00.ActiveRowIndex, _lstU000_U040_Kijyun, _lstZenhyoList)
            _intSakuseiF = 0
        End If
        If GcSS_00.ActiveColumn.Name = "ページ" Then
            _intSakuseiF = 0
        End If

    End Sub

    ''' <summary>
    ''' Selects the tree item matching the entered row's record ID. It is skipped for row 0 of the
    ''' レベル column, an empty grid, a grid whose column 1 has no header, and IDs whose first comma
    ''' part isn't numeric.
    ''' </summary>
    Private Sub GcSS_00_CellEnter(sender As Object, e As SpreadCellEnterEventArgs)
        If Not (sender.Columns(e.Column).Header = "レベル" And e.Row = 0) Then
            If sender.RowCount <> Nothing Then
                If sender.Columns(1).Header IsNot Nothing Then
                    Dim str1 As String = sender(e.Row, "レコードID").Value
                    If str1 IsNot Nothing AndAlso str1 <> "" AndAlso IsNumeric(Split(str1, ",")(0)) Then
                        Dim int1 As Integer = Split(str1, ",")(0)

                        Dim objBook_S = New H2_Insatu_ViewModel

                        objBook_S.Treeview_SelecteItem_Update(_lstTreeView_Model, int1)
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Drag fills pass the grid, the drag arguments and the active row to DragFillMoji, along with
    ''' the same shared lists as the code update.
    ''' </summary>
    Private Sub GcSS_00_DragEnded(sender As Object, e As GrapeCity.Windows.SpreadGrid.DragEventArgs)

        _H2_Insatu_ViewModel1.DragFillMoji(GcSS_00, e, GcSS_00.ActiveRowIndex, _lstU000_U040_Kijyun, _lstU000_U040_Taisyo, _lstZenhyoList, _lstTreeView_Model, RibbonComboBox_TreeHeder.Text, Me.TabControl1, _lstTemplateProperty, _dicL005)


    End Sub

    ''' <summary>
    ''' Replaces RibbonTextBox_Org's text with RibbonTextBox_Dest's text in the コード column and
    ''' rebuilds the tree. A sorted grid is refused: the user may clear the sort, but must click
    ''' again to run the replacement.
    ''' </summary>
    Private Sub RibbonButton_Chikan_Click(sender As Object, e As RoutedEventArgs)
        If GcSS_00.SortDescriptions.Count > 0 Then
            If MessageBox.Show("列のソート（並べ替え）が実行されています。ソートされた状態では実行できません。ソートを解除して再度実行してください。ソートを解除しますか？", "ソートの解除", MessageBoxButton.YesNo) = MessageBoxResult.Yes Then
                GcSS_00.SortDescriptions.Clear()
            End If
            Exit Sub
        Else
            If GcSS_00.ActiveColumn.Name = "コード" Then
                If Me.TabControl1.SelectedIndex > 0 Then
                    _H2_Insatu_ViewModel1.G2_SS_Chikan(_lstTemplateProperty, GcSS_00, RibbonTextBox_Org.Text, RibbonTextBox_Dest.Text, _lstU000_U040_Kijyun, _lstU000_U040_Taisyo, _lstZenhyoList, _lstTreeView_Model, RibbonComboBox_TreeHeder.Text, Me.TabControl1, _dicL005)
                Else
                    _H2_Insatu_ViewModel1.G2_SS_Chikan(_lstTemplateProperty, GcSS_00, RibbonTextBox_Org.Text, RibbonTextBox_Dest.Text, _lstU000_U040_Kijyun, _lstU000_U040_Taisyo, _lstZenhyoList, _lstTreeView_Model, RibbonComboBox_TreeHeder.Text, Me.TabControl1, _dicL005)
                End If
                ' The tree is rebuilt after the replacement, with TabItem0's visibility passed
                ' through.
                TreeView_Make_All(Me.TabItem0.Visibility)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Calls Keihimeisai for GcSSTeigi's active row with 終了.
    ''' </summary>
    Private Sub RibbonButton_Keihimeisaisyoryo_Click(sender As Object, e As RoutedEventArgs)
        Dim r As Integer = Me.GcSSTeigi.ActiveRowIndex
        Keihimeisai(r, "終了")
    End Sub

End Class
