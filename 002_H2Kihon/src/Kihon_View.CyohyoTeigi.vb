' Switches the report definition shown in the window and keeps two grids in step: an input grid of
' project-information rows and a viewer grid that opens the definition's Excel template. On a
' combo box change, pending edits are committed, the rows for the new selection are loaded and
' bound, the input sheet is configured, the template bytes are opened in the viewer, and the
' viewer is trimmed to the definition's output range. The selection handler is detached for the
' whole load and reattached through the dispatcher at Loaded priority. This keeps selection
' changes raised while loading from re-entering the handler. After loading, editing a value cell
' in either grid copies that value to the other grid.
Option Explicit On
Option Strict Off

Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Threading
Imports GrapeCity.Windows.SpreadGrid


Imports GrapeCity.Windows.SpreadGrid.Number
Imports GrapeCity.Windows.SpreadGrid.Data
Imports GrapeCity.Windows.SpreadGrid.Editors

Imports SkClasses.Common
Imports SkClasses.Common.IO
Imports SkClasses.Common.Strings
Imports SkClasses.WPF
Imports SkClasses.WPF.Collections
Imports SkClasses.WPF.Windows

Imports H2Classes.Model
Imports H2Classes.View
Imports H2Classes.ViewModel

Imports H2.Innsatu

Partial Public Class Kihon_View
    Inherits System.Windows.Window

#Region "変数"

#End Region

#Region "コンボボックス選択関連のイベント"
    '帳票定義コンボボックス変更イベント
    Private Sub ComboBox_CyohyoTeigi_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        Try
            ' Detaching first means that any selection change raised by the load itself is
            ' ignored. Every exit path below must reattach the handler, or the combo box stops
            ' responding.
            RemoveHandler ComboBox_CyohyoTeigi.SelectionChanged, AddressOf ComboBox_CyohyoTeigi_SelectionChanged

            '現在選択している帳票定義にすでに変更があった場合コミットする
            Dim mc工事情報 As ItemPropertyChangedObservableCollection(Of H2Classes.Model.Row_工事情報) = TryCast(GcSpreadGrid_工事情報.ItemsSource, ItemPropertyChangedObservableCollection(Of H2Classes.Model.Row_工事情報))
            ' The save is skipped when the grid is not yet bound to a project-information
            ' collection, as on the first selection.
            If mc工事情報 IsNot Nothing Then
                Me.SaveInputSheetData(mc工事情報)
            End If
            If bln速度チェックログ書出し Then
                Me.myFilelog.Append(vbTab & Date.Now.ToString("yyyy/MM/dd HH:mm:ss:") & Date.Now.Millisecond.ToString & "  SaveInputSheetData 完了 ", System.Diagnostics.EventLogEntryType.Warning, 1)
            End If

            Dim SelectedItem = TryCast(TryCast(sender, ListBox).SelectedItem, Row_Select_Base)
            ' When the selection is not a Row_Select_Base, the handler is reattached at once and
            ' the previous sheets stay as they are.
            If SelectedItem Is Nothing Then
                AddHandler ComboBox_CyohyoTeigi.SelectionChanged, AddressOf ComboBox_CyohyoTeigi_SelectionChanged
                Exit Try
            End If
                    If bln速度チェックログ書出し Then
                        Me.myFilelog.Append(vbTab & Date.Now.ToString("yyyy/MM/dd HH:mm:ss:") & Date.Now.Millisecond.ToString & "  AddHandler ComboBox_CyohyoTeigi.SelectionChanged 完了 ", System.Diagnostics.EventLogEntryType.Warning, 1)
                    End If
                    ' When loading the rows for the selection fails, the handler is reattached
                    ' later. The grids keep showing the previous definition's data.
                    If Not _Kihon_ViewModel.get_clt工事情報(SelectedItem) Then
                Me.Dispatcher.BeginInvoke(Sub()
                                              ' Removing before adding keeps exactly one
                                              ' subscription even if the handler was already
                                              ' attached, because RemoveHandler on an absent
                                              ' handler does nothing.
                                              RemoveHandler ComboBox_CyohyoTeigi.SelectionChanged, AddressOf ComboBox_CyohyoTeigi_SelectionChanged
                                              '読込失敗時は処理を終了する
                                              AddHandler ComboBox_CyohyoTeigi.SelectionChanged, AddressOf ComboBox_CyohyoTeigi_SelectionChanged
                                          End Sub, DispatcherPriority.Loaded)
                Exit Try
            End If
            If bln速度チェックログ書出し Then
                Me.myFilelog.Append(vbTab & Date.Now.ToString("yyyy/MM/dd HH:mm:ss:") & Date.Now.Millisecond.ToString & "  get_clt工事情報 完了 ", System.Diagnostics.EventLogEntryType.Warning, 1)
            End If

            '入力用シート作成
            GcSpreadGrid_工事情報.ItemsSource = Me._Kihon_ViewModel._clt工事情報
            Grid_工事情報_項目リスト.Visibility = System.Windows.Visibility.Visible
            Me.InputSheetSettings(_Kihon_ViewModel._clt工事情報)
            If bln速度チェックログ書出し Then
                Me.myFilelog.Append(vbTab & Date.Now.ToString("yyyy/MM/dd HH:mm:ss:") & Date.Now.Millisecond.ToString & "  InputSheetSettings 完了 ", System.Diagnostics.EventLogEntryType.Warning, 1)
            End If

            '入力用シートの表示対象をもとに行の表示設定を行う
            Me.InputSheet_RowsVisibilityChange()
            If bln速度チェックログ書出し Then
                Me.myFilelog.Append(vbTab & Date.Now.ToString("yyyy/MM/dd HH:mm:ss:") & Date.Now.Millisecond.ToString & "  InputSheet_RowsVisibilityChange 完了 ", System.Diagnostics.EventLogEntryType.Warning, 1)
            End If

            ' xlSheet読込開始
            Console.WriteLine(System.DateTime.Now.ToString("HH:mm:ss:fff") & ":xlSheet読込開始")

            ' Nothing comes back here both when the template read fails and when it throws. The
            ' viewer is then hidden and its toolbar disabled, while the input sheet stays loaded.
            Dim byte_xlTemplate As Byte() = Me.get_xlTemplate_ByteArray(SelectedItem)
            If byte_xlTemplate Is Nothing Then
                GcSpreadGrid_xlViewer.Visibility = System.Windows.Visibility.Hidden
                ToolBar_xlView.IsEnabled = False
                        Me.Dispatcher.BeginInvoke(Sub()
                                                      RemoveHandler ComboBox_CyohyoTeigi.SelectionChanged, AddressOf ComboBox_CyohyoTeigi_SelectionChanged
                                                      '読込失敗時は処理を終了する
                                                      AddHandler ComboBox_CyohyoTeigi.SelectionChanged, AddressOf ComboBox_CyohyoTeigi_SelectionChanged
                                                  End Sub, DispatcherPriority.Loaded)
                Exit Try
            End If
            If bln速度チェックログ書出し Then
                Me.myFilelog.Append(vbTab & Date.Now.ToString("yyyy/MM/dd HH:mm:ss:") & Date.Now.Millisecond.ToString & "  byte_xlTemplate 完了 ", System.Diagnostics.EventLogEntryType.Warning, 1)
            End If

            ' The stream wraps the template bytes only for the duration of OpenExcel and is
            ' disposed right after.
            Using MemoryStream_xlTemplate = New MemoryStream(byte_xlTemplate)
                GcSpreadGrid_xlViewer.OpenExcel(MemoryStream_xlTemplate)
            End Using

            Console.WriteLine(System.DateTime.Now.ToString("HH:mm:ss:fff") & ":xlSheet読込終了")
                '出力用シートの作成
                Me.xlViewSheetSettings()
            ' The output range is applied after the viewer sheet settings, so its row and column
            ' counts are the last ones set. Fitting to the viewer is queued at Background priority
            ' so that it runs after layout has processed the opened sheet.
            If bln速度チェックログ書出し Then
                Me.myFilelog.Append(vbTab & Date.Now.ToString("yyyy/MM/dd HH:mm:ss:") & Date.Now.Millisecond.ToString & "  xlViewSheetSettings 完了 ", System.Diagnostics.EventLogEntryType.Warning, 1)
            End If

            'テンプレートシートに範囲外の情報が含まれている場合を加味
            Me.xlViewAdjustTemplateRange(SelectedItem)

            ' 表示倍率を自動調整
            Me.Dispatcher.BeginInvoke(DispatcherPriority.Background, New Delegete1(AddressOf xlViewFitToViewer))
            If bln速度チェックログ書出し Then
                Me.myFilelog.Append(vbTab & Date.Now.ToString("yyyy/MM/dd HH:mm:ss:") & Date.Now.Millisecond.ToString & "  AddressOf xlViewFitToViewer 完了 ", System.Diagnostics.EventLogEntryType.Warning, 1)
            End If

            ' The viewer and its toolbar are enabled only on this fully successful path.
            GcSpreadGrid_xlViewer.Visibility = System.Windows.Visibility.Visible
            ToolBar_xlView.IsEnabled = True

            '読み込み完了時にハンドラ再セット
            Me.Dispatcher.BeginInvoke(Sub()
                                          RemoveHandler ComboBox_CyohyoTeigi.SelectionChanged, AddressOf ComboBox_CyohyoTeigi_SelectionChanged
                                          AddHandler ComboBox_CyohyoTeigi.SelectionChanged, AddressOf ComboBox_CyohyoTeigi_SelectionChanged
                                      End Sub, DispatcherPriority.Loaded)

        Catch ex As Exception
            ' On an exception the handler is reattached synchronously rather than through the
            ' dispatcher.
            RemoveHandler ComboBox_CyohyoTeigi.SelectionChanged, AddressOf ComboBox_CyohyoTeigi_SelectionChanged
            AddHandler ComboBox_CyohyoTeigi.SelectionChanged, AddressOf ComboBox_CyohyoTeigi_SelectionChanged
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

#End Region

#Region "グリッド関連のイベント"
    '入力項目用グリッドのセル内容変更
    Private Sub GcSpreadGrid_工事情報_CellEditEnded(sender As Object, e As SpreadCellEditEndedEventArgs) Handles GcSpreadGrid_工事情報.CellEditEnded
        ' The branch is chosen by the active column's name, so only edits in the display-flag
        ' column or the value column have an effect.
        Try
            '並行処理の影響で他のデータへのアクセス中に発生する例外を回避するために着手
            Dim dtmTimeStart As Date = Date.Now
            Trace.WriteLine(dtmTimeStart.ToString("HH:mm:ss:fff") & ":Event/EditEnded")

            '変更のあったセルが表示有無に関する列だった場合行表示に反映する
            Select Case GcSpreadGrid_工事情報.ActiveColumn.Name
                ' A row is hidden only when its checkbox was unchecked and the toggle button still
                ' reads 表示編集. In the other button state, unchecked rows stay visible.
                Case "表示"
                    If TypeOf GcSpreadGrid_工事情報.ActiveCell.InheritedCellType Is CheckBoxCellType AndAlso Not CBool(GcSpreadGrid_工事情報.ActiveCell.Value) AndAlso Button_表示編集.Content = "表示編集" Then

                        '無事入力欄を非表示にする
                        GcSpreadGrid_工事情報.ActiveRow.IsVisible = False
                    End If
                ' After any edit in the value column, including one that leaves the cell empty,
                ' the current values are pushed into the viewer.
                Case "項目値"

                    'マウスの直接操作以外でも変更が反映されるようにデータソースとの間でデータをコンバートする
                    If GcSpreadGrid_工事情報.ActiveCell.Value <> Nothing Then
                        Dim Source As String = GcSpreadGrid_工事情報.ActiveCell.Value.ToString()
                        Dim sz As Size = (New ExSize).MeasureString(Source, GcSpreadGrid_工事情報.FontSize, GcSpreadGrid_工事情報.FontFamily.ToString())
                    End If

                    'xlViwerの変更内容をセットする
                    Me.set_KojiJyohoToXlViewer()
            End Select

            ' The start variable is reused to stamp the end of the edit handling.
            dtmTimeStart = Date.Now
            Trace.WriteLine(dtmTimeStart.ToString("HH:mm:ss:fff") & ":InputSheet変更内容反映")

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub
    ''' <summary>
    ''' Reverse sync: the text just edited in a viewer cell is written into 項目値 of every input row
    ''' whose 座標 resolves to that cell.
    ''' </summary>
    Private Sub GcSpreadGrid_xlViewer_CellEditEnded(sender As Object, e As SpreadCellEditEndedEventArgs) Handles GcSpreadGrid_xlViewer.CellEditEnded
        Try
            ' Nothing happens until the input grid is bound to a loaded project-information
            ' collection.
            If Not TypeOf GcSpreadGrid_工事情報.ItemsSource Is ItemPropertyChangedObservableCollection(Of H2Classes.Model.Row_工事情報) Then Exit Sub

            ' Convert.ToString turns an empty cell into an empty string, so clearing a viewer cell
            ' also clears the matching 項目値.
            Dim value As String = Convert.ToString(GcSpreadGrid_xlViewer.ActiveCell.Value)

            Dim n As Integer
            ' Every row is scanned without stopping at the first match. When several rows name the
            ' same coordinate, they all receive the value.
            For n = 0 To GcSpreadGrid_工事情報.RowCount - 1

                '座標情報セルに値がはいっていればA1形式からR1C1形式に変換し該当セルを判定
                If GcSpreadGrid_工事情報(n, "座標").Value <> "" Then
                    Dim cpi As New CellPositionInfo(CType(GcSpreadGrid_工事情報(n, "座標").Value, String))
                    ' The decremented row and column positions are compared with the viewer's
                    ' zero-based active indexes.
                    cpi.PositionDecrement()

                    If GcSpreadGrid_xlViewer.ActiveRowIndex = cpi.RowPosition AndAlso GcSpreadGrid_xlViewer.ActiveColumnIndex = cpi.ColumnPosition Then
                        GcSpreadGrid_工事情報(n, "項目値").Value = value
                    End If

                End If
            Next
       
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub
    ''' <summary>
    ''' In text editors, Enter is bound to insert a line break instead of ending the edit. The key
    ''' filter is attached each time an editor is shown.
    ''' </summary>
    Private Sub GcSpreadGrid_xlViewer_EditElementShowing(sender As Object, e As EditElementShowingEventArgs) Handles GcSpreadGrid_xlViewer.EditElementShowing
        If TypeOf e.EditElement Is TextEditElement Then

            e.EditElement.InputBindings.Add(New InputBinding(EditingCommands.EnterLineBreak, New KeyGesture(Key.Enter)))
            AddHandler e.EditElement.PreviewKeyDown, AddressOf EditElement_PreviewKeyDown
        End If
    End Sub

    ''' <summary>
    ''' Each time a cell is entered, the selection border is set to a medium black line.
    ''' </summary>
    Private Sub GcSpreadGrid_xlViewer_CellEnter(sender As Object, e As SpreadCellEnterEventArgs) Handles GcSpreadGrid_xlViewer.CellEnter

        Dim blackLine As New BorderLine(Colors.Black, BorderLineStyle.Medium)
        GcSpreadGrid_xlViewer.SelectionBorder = blackLine

    End Sub

    ''' <summary>
    ''' Alt+Enter arrives as Key.System with SystemKey set to Return. Marking it handled stops the
    ''' editor from acting on it.
    ''' </summary>
    Private Sub EditElement_PreviewKeyDown(sender As Object, e As System.Windows.Input.KeyEventArgs)
        If e.Key = Key.System AndAlso e.SystemKey = Key.Return AndAlso e.KeyboardDevice.Modifiers = ModifierKeys.Alt Then
            e.Handled = True
        End If
    End Sub

#End Region

#Region "画面メソッド"
#Region "xlViewerシート設定関連"
    ''' <summary>
    ''' Reads the 出力範囲1 parameter from the selected definition's 定義情報 string, taking the parameters
    ''' as separated by semicolons. The viewer's row count is then set to the range's bottom row and
    ''' its column count to the range's right column.
    ''' </summary>
    Private Sub xlViewAdjustTemplateRange(objSelectedItem As Row_Select_Base)

        Try
            ' With no selection there is no definition to read, so the viewer keeps the size the
            ' opened workbook gave it.
            If objSelectedItem Is Nothing Then Exit Sub

            Dim DicSub As New Dictionary(Of String, Object)
            Dim SkStr As New SkStringMath.SkStringData
            Dim SkDic As New Dictionary
            Dim skexcel As New SkExcel
            Dim StrWork1 As String '作業用文字列1

            ' Definitions are looked up by the selection's ID in the report dictionary, then by
            ' ID2 within that entry.
            DicSub = SkDic.ValueGet(_Kihon_ViewModel._dic帳票, objSelectedItem.ID, "")
            StrWork1 = SkStr.PrmGet(DicSub.Item(objSelectedItem.ID2)("定義情報"), _
                                    "出力範囲1", _
                                    ";" _
                                    )
            ' A definition without 出力範囲1 leaves the viewer size unchanged.
            If StrWork1 = "" Or StrWork1 Is Nothing = True Then Exit Sub

            Dim intTopLeftCol As Integer
            Dim intTopLeftRow As Integer
            Dim intBotRightCol As Integer
            Dim intBotRightRow As Integer
            ' The range is split on a colon, so a value without one throws here and the exception
            ' is logged below. For example, A1:H40, if parsed as column 8 and row 40, gives 40
            ' rows and 8 columns.
            skexcel.ExcelColRowBunkatu(Split(StrWork1, ":")(0), intTopLeftCol, intTopLeftRow)
            skexcel.ExcelColRowBunkatu(Split(StrWork1, ":")(1), intBotRightCol, intBotRightRow)

            ' Only the top-left cell is checked for positive values. The size comes from the
            ' bottom-right cell alone, so rows and columns before the top-left cell are kept.
            If intTopLeftRow > 0 AndAlso intTopLeftCol > 0 Then
                GcSpreadGrid_xlViewer.RowCount = intBotRightRow
                GcSpreadGrid_xlViewer.ColumnCount = intBotRightCol
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub
#End Region

#Region "Template取得"
    ''' <summary>
    ''' Writes the selected template into the system temp folder using the print view model with
    ''' 最小ページ. Returns the path that the call leaves in the path variable, or Nothing after showing
    ''' the exception message.
    ''' </summary>
    Private Function get_xlTemplate(objSelectedItem As Row_Select_Base) As String
        Try
            Dim Insatu_ViewModel As New H2_Insatu_ViewModel '印刷用ViewModel
            Dim TempPathWithName As String = "" '一時ファイルのパス+ファイル名C 

            Dim ID As String = objSelectedItem.ID
            Dim ID2 As String = objSelectedItem.ID2

            Dim TempPath As String = IO.Path.GetTempPath '一時ファイルのパス

            Insatu_ViewModel.TemplateRead_fromField_toFile(TempPath, TempPathWithName, objSelectedItem.HyoujyunUser, ID, ID2, "最小ページ")

            Return TempPathWithName

        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Reads the selected template from its stored field into memory and returns the bytes. The
    ''' size, date, hash and dictionary outputs are ignored here.
    ''' </summary>
    Private Function get_xlTemplate_ByteArray(objSelectedItem As Row_Select_Base) As Byte()
        Try
            Dim Insatu_ViewModel As New H2Classes.ViewModel.ViewModel_Innsatu
            Dim ID As String = objSelectedItem.ID
            Dim ID2 As String = objSelectedItem.ID2
            Dim bytDat As Object = Nothing
            Dim dataSize As Object = Nothing
            Dim ModifyDate As Object = Nothing
            Dim strMD5 As Object = Nothing
            Dim Dic As New Dictionary(Of String, Object)
            ' A failed read shows a message but still falls through to the return. The caller sees
            ' Nothing in that case and hides the viewer.
            If Insatu_ViewModel.TemplateRead_fromField_toObj(objSelectedItem.HyoujyunUser, ID, ID2, bytDat, dataSize, ModifyDate, strMD5, Dic) = False Then
                MessageBox.Show("テンプレートデータのフィールドからの読み込みに失敗しました")
            End If

            ' The Object output is returned as Byte() through late binding, which Option Strict
            ' Off permits.
            Return bytDat
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return Nothing
        End Try
    End Function


#End Region

#Region "帳票定義変更時の処理"

    Private Sub CreateCollectionFromDicCyohyo()

    End Sub

    ''' <summary>
    ''' Commits any cell still being edited in the viewer first and then in the input grid, so the
    ''' bound objects hold the latest typed values before the sheets are replaced.
    ''' </summary>
    Private Sub SaveInputSheetData(InputFieldCollection As ItemPropertyChangedObservableCollection(Of H2Classes.Model.Row_工事情報))
        '入力欄の現在のデータをコミットしオブジェクトに格納する
        GcSpreadGrid_xlViewer.CommitCellEdit(True)
        GcSpreadGrid_工事情報.CommitCellEdit(True)
        For Each cell In InputFieldCollection
        Next
    End Sub

#End Region

#End Region

End Class
