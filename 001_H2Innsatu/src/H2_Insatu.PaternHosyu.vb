' Event handlers of the print window that maintain report patterns and the per-template definition
' grid. Code reassignment patterns chosen in a grid are saved one file each through the view
' model. The pattern maintenance dialog runs between an XML snapshot of four data tables and
' either a commit of those tables on OK or a restore from the snapshot on cancel. Edits in
' GcSSTeigi keep each row of _lstTemplateProperty and the matching entry of _dic帳票(_パターンID) in
' step, so both stores must be updated together. Each handler that changes definitions resets
' _intSakuseiF to 0.
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Model
Imports SkClasses.Common
Imports SkClasses.WPF
Imports SkClasses.WPF.Windows
Imports SkClasses.WPF.Windows.MessageBox

Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Editors
Imports GrapeCity.Windows.SpreadGrid.Input
Imports GrapeCity.Windows.SpreadGrid.Provider
Imports Microsoft.Win32
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input


Partial Public Class H2_Insatu
    Inherits System.Windows.Window

    Private Sub Button_Tukekae_Hozon_Click(sender As Object, e As RoutedEventArgs)

        ' Pending cell edits are committed first so that values still in an editor are included in
        ' the selection and the pattern data read below.
        GcSSCodeTukekaePatern.CommitCellEdit(True)
        GcSSCodeTukekaeTeigi.CommitCellEdit(True)

        Dim strInitialDirectory11 As String = New Dictionary().ValueGet(_dic設定値, "コード付替初期フォルダー", "")

        Dim dicSelect As New Dictionary(Of String, Object)

        ' With no selected rows the active row is used; otherwise every selected row is matched
        ' against _dicコード付替.
        Select Case GcSSCodeTukekaePatern.SelectedItems.count
            Case 0
                ' パターンがない時
                With GcSSCodeTukekaePatern
                    ' With nothing selected, the active row is used only if its index is not
                    ' negative and its パターンID is a key of _dicコード付替. Otherwise dicSelect stays empty
                    ' and nothing is saved.
                    If .ActiveRowIndex >= 0 AndAlso .Item(.ActiveRowIndex, "パターンID").Value IsNot Nothing AndAlso _dicコード付替.ContainsKey(.Item(.ActiveRowIndex, "パターンID").Value) Then
                        Dim strID As String = .Item(.ActiveRowIndex, "パターンID").Value
                        dicSelect.Add(strID, _dicコード付替(strID))
                    End If
                End With

            Case Else
                ' A selected row whose パターンID is not a key of _dicコード付替 adds nothing;
                ' Dictionary.Add throws if two selected rows carry the same パターンID.
                For Each row In GcSSCodeTukekaePatern.SelectedItems
                    For Each item In _dicコード付替
                        If item.Key = row.パターンID Then
                            dicSelect.Add(item.Key, item.Value)
                        End If
                    Next
                Next
        End Select

        ' Each pattern is written separately with a one-entry dictionary and the "ctt" extension;
        ' a failure shows a message for that pattern and the loop goes on with the rest.
        For Each item In dicSelect
            Dim dic As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
            dic.Add(item.Key, item.Value)
            Dim strPaternmei As String = item.Value("パターン名")
            Dim bln As Boolean = _H2_Insatu_ViewModel1.PaternHozon(strInitialDirectory11, "コード付替", item.Key, strPaternmei, "ctt", dic)

            If bln = False Then
                MessageBox.Show("パターンの保存に失敗しました")
            End If
        Next

    End Sub

    Private Sub RibbonButton_PaternHosyu_Click(sender As Object, e As RoutedEventArgs)

        ' The ribbon stays disabled with a wait cursor for the whole maintenance run; Finally
        ' restores both even after Exit Sub or an exception.
        Try
            Ribbon.IsEnabled = False
            Cursor = Input.Cursors.Wait
            Dim dic設定済 As New Dictionary(Of String, Object)

            '//---データマネージャーの作成　   
            Dim strConnectHyoujyun As String = Global_Variable.CS_Hyoujyun
            Dim strConnectUser As String = Global_Variable.CS_User
            Dim H2DM_Hyoujyun As New DataManager_Hyoujyun(strConnectHyoujyun)
            Dim H2DM_User As New DataManager_User(strConnectUser)
            ' Get_Teigi runs only when Get_Cyouhyou(False) returns True.
            If _ViewModel_Innsatu1.Get_Cyouhyou(False) Then
                _ViewModel_Innsatu1.Get_Teigi(False)
            End If

            'V4.4.1.0①状態を保存
            Dim sk As New SkClasses.Model.DataManager
            ' The four tables are snapshotted to XML under these names so that the cancel branch
            ' below can read the same names back.
            sk.DataTable_WriteXml_XmlFile(_dsHyoujyun.T180, "標準T180")
            sk.DataTable_WriteXml_XmlFile(_dsUser.T280, "ユーザーT280")
            sk.DataTable_WriteXml_XmlFile(_dsHyoujyun.T182, "標準T182")
            sk.DataTable_WriteXml_XmlFile(_dsUser.T282, "ユーザーT282")


            '旧リボン設定を読み込み
            Dim nInnsatu_ViewModel As New Innsatu_ViewModel
            _ViewModel_Innsatu1.Load_Cyouhyou("テンプレート", dic設定済)

            'V4.3.1.0.②
            Dim dicTP As New Dictionary(Of String, Object)
            'V6.5.1.0⑥
            For Each item As KeyValuePair(Of String, Object) In _dic帳票   'ユーザーが帳票定義の基本レイアウトを削られた時、　主に横展開であげたデータを不都合をそろえるため、dic_T280_Saveに上がっているデータのみ復活
                ' dicTP takes keys found in both dictionaries first, in _dic帳票 order, then the
                ' other keys of dic設定済; values always come from dic設定済. Example: _dic帳票 B, A and
                ' dic設定済 A, C, B give B, A, C. Keys found only in _dic帳票 are dropped.
                If dic設定済.ContainsKey(item.Key) Then
                    dicTP.Add(item.Key, dic設定済(item.Key))
                End If
            Next

            For Each item As KeyValuePair(Of String, Object) In dic設定済
                If dicTP.ContainsKey(item.Key) = False Then
                    dicTP.Add(item.Key, item.Value)
                End If
            Next
            dic設定済 = dicTP
            '----------------------------------------

            '-------------------------
            'V6.5.1.0⑤　横展開で定義内容を反映するため、重要、これがないと横展開がつぶれる
            '-------------------------

            '帳票定義を読み込み
            Dim nInnsatu_Patern As New H2_insatu_Patern(dic設定済, _strTemplateExcelFileWorkPath, gstrWorkExcelFileFullPath, _dicコード付替, _dic定数)
            ' The cursor is an arrow only while the modal dialog is open.
            Cursor = Input.Cursors.Arrow
            nInnsatu_Patern.ShowDialog()
            Cursor = Input.Cursors.Wait
            If nInnsatu_Patern.DialogResult = True Then

                _intSakuseiF = 0

                '帳票定義をテンプレートプロパティに取得　　テンプレートプロパティは帳票確認と　コードつけ替、コード付けかえで使用

                _dic帳票 = nInnsatu_Patern._dic帳票
                _dic設定値 = nInnsatu_Patern._dic設定値

                'V4.4.1.0③
                _lstTemplateProperty.Clear()

                'ユーザーT280のSAVE
                _Innsatu_ViewModel.Save_Cyouhyou(_dic帳票)

                'V6.3.1.0　起動時にT180,T182にチェックインしてる
                If H2DM_Hyoujyun.T180_Update(_dsHyoujyun) Then
                    _dsHyoujyun.T180.AcceptChanges()
                End If
                If H2DM_User.T280_Update(_dsUser) Then
                    _dsUser.T280.AcceptChanges()
                End If
                If H2DM_Hyoujyun.T182_Update(_dsHyoujyun) Then
                    _dsHyoujyun.T182.AcceptChanges()
                End If
                If H2DM_User.T282_Update(_dsUser) Then
                    _dsUser.T282.AcceptChanges()
                End If

                'V5.6.1.0⑤帳票定義が選択されていない時なにもしない、  備考にコード付替パターンIDを表示し、コード付替パターンIDコンボボックスにセットする
                If _dic帳票.Count = 0 Then
                    MessageBox.Show("帳票パターンは登録されていません")
                    Exit Sub
                End If


                ' A Nothing ID is replaced by "" so the ContainsKey checks below always get a
                ' string.
                If _パターンID Is Nothing Then
                    _パターンID = ""
                    _パターン名 = ""
                End If

                'ViewModel_Innsatu.Confing側へ戻すとき使用
                If _dic帳票.ContainsKey(_パターンID) Then
                    ' While the current pattern still exists, its code reassignment pattern ID is
                    ' resolved, the labels are refreshed, and the template list, ribbon, tabs and
                    ' GcSSTeigi are rebuilt from it.
                    If _H2_Insatu_ViewModel1.CodeTuekekaePatern_Set(_パターンID, _コード付替パターンID, _dic帳票, _dicコード付替) = False Then
                        MessageBox.Show("コード付け替パターンIDの取得に失敗しました")
                    End If

                    Dim di As New Dictionary(Of String, Object)

                    ' di is Nothing when no code reassignment pattern is set or its ID is not in
                    ' _dicコード付替.
                    If Not _コード付替パターンID = "" AndAlso _dicコード付替.ContainsKey(_コード付替パターンID) Then
                        di = _dicコード付替(_コード付替パターンID)
                    Else
                        di = Nothing
                    End If

                    _H2_Insatu_ViewModel1.chyohyoPaternmei(TextBlock_CodeTukekaePatern, TextBlock_ChyohyoPatern, TextBlock_ChyohyoPaternMei, TextBlock_ChyohyoPaternBiko, _dic帳票(_パターンID), di)

                    ' The page item dictionary is cleared so lstTemplateproperty_Set fills it only
                    ' from the current pattern.
                    _dicPageKomokuAll.Clear()
                    _H2_Insatu_ViewModel1.lstTemplateproperty_Set(_dic帳票(_パターンID), _strTemplateID, _lstTemplateProperty, Ribbon, _dicPageKomokuAll)

                    If _H2_Insatu_ViewModel1.setPrintPatern(_パターンID, _dic帳票, _dic定数, _lstTemplateProperty, _strTemplateID, TabControl1, Ribbon, gPreviewPath, GcSSTeigi, _dicPageKomokuAll) = False Then
                        MessageBox.Show("リボン帳票及びパターンリストの作成に失敗しました")
                    End If

                    _H2_Insatu_ViewModel1.CheckBox_TeigiHenkoChecked(CheckBox_TeigiHenko, GcSSTeigi, Group01_16)

                End If

                ' The flag is 1 while both combo lists are rebuilt and reselected, and set back to
                ' 0 below.
                _intConboBoxChangeF = 1
                If _H2_Insatu_ViewModel1.Select_View_ComboBox_listSet(ComboBox_ChyohyoPatern_1, _dic帳票) = False Then
                    MessageBox.Show("リボン帳票パターンリストの作成に失敗しました")
                End If

                If _H2_Insatu_ViewModel1.Select_View_ComboBox_listSet(ComboBox_ChyohyoPatern, _dic帳票) = False Then
                    MessageBox.Show("リボン帳票パターンリストの作成に失敗しました")
                End If

                '帳票を読み直した後帳票が存在しない時
                If _dic帳票.ContainsKey(_パターンID) = False Then
                    _パターンID = ""
                    _パターン名 = ""
                    Dim row As Row_Select_Base = New Row_Select_Base
                    ' When the current pattern was removed, the first remaining key is selected;
                    ' with keys P1, P2 both combos get a row with ID and Kaisou_ID P1 and _パターンID
                    ' becomes P1, while _パターン名 stays "". With no keys the ID is "".
                    If Not IsNothing(_dic帳票) AndAlso _dic帳票.Count > 0 Then
                        row.ID = _dic帳票.Keys(0)
                        _パターンID = _dic帳票.Keys(0)
                    Else
                        row.ID = ""
                    End If
                    row.Kaisou_ID = row.ID
                    row.Kaisou_HyoujyunUser = 0

                    ComboBox_ChyohyoPatern.SelectedItem = row
                    ComboBox_ChyohyoPatern_1.SelectedItem = row
                    MessageBox.Show("指定されていた帳票が削除されたので再度帳票を選択してください。")
                    ' The timer is started after the user is asked to pick a pattern again.
                    tm_帳票パターンコンボ.Start()
                End If

                _intConboBoxChangeF = 0

                'V6.3.1.0　読み取り、保存に失敗の時、元に戻す
            Else

                '帳票定義画面をキャンセル終了した場合には取得したT180,T280,T182,T282を元に戻す
                sk.DataTable_ReadXml_XmlFile(_dsHyoujyun.T180, "標準T180")
                ' On cancel the four tables are read back from the snapshot written before the
                ' dialog opened.
                sk.DataTable_ReadXml_XmlFile(_dsUser.T280, "ユーザーT280")
                sk.DataTable_ReadXml_XmlFile(_dsHyoujyun.T182, "標準T182")
                sk.DataTable_ReadXml_XmlFile(_dsUser.T282, "ユーザーT282")

            End If

            sk = Nothing
            ' The dialog is disposed, and the full generation-2 collection below runs only on the
            ' normal path.
            nInnsatu_Patern.Dispose()
            nInnsatu_Patern = Nothing

            '保守終了時にガベージコレクション
            System.GC.Collect(2)

        Catch ex As Exception
            MessageBox.Show("帳票パターン保守の終了処理に失敗しました。")
            ' The error is shown and then logged as a warning to both the event log and the file
            ' log.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        Finally
            Cursor = Input.Cursors.Arrow
            Ribbon.IsEnabled = True
        End Try
    End Sub


    '個設定
    Private Sub gcSSTeigi_CellEditEnding(sender As Object, e As SpreadCellEditEndingEventArgs)
        ' The SelectionChanged handler added in gcSSTeigi_EditElementShowing is removed here; a
        ' combo cell whose editor is not a GcComboBox returns before the 開始ページ handling.
        Dim gcsp As GcSpreadGrid = sender
        Dim rowIdx As Integer = gcsp.ActiveRowIndex
        Dim colIdx As Integer = gcsp.ActiveColumnIndex
        If TypeOf (gcsp(rowIdx, colIdx).InheritedCellType) Is ComboBoxCellType Then
            Dim combo As GcComboBox = TryCast(gcsp.EditElement, GcComboBox)
            If combo Is Nothing Then Return
            RemoveHandler combo.SelectionChanged, AddressOf gcsp_SelectionChanged
        End If
        'V5.7.1.0② ブロックを追加しないとコンボボックス以外が計算ができない
        If gcsp.Columns(colIdx).Name = "開始ページ" Then
            ' An empty or non-numeric start page becomes "", e.g. "abc" is stored as "".
            If gcsp(rowIdx, colIdx).Value Is Nothing OrElse Not (IsNumeric(gcsp(rowIdx, colIdx).Value)) Then
                gcsp(rowIdx, colIdx).Value = ""
            End If

            Dim dic As New Dictionary
            Dim sk As New SkStringMath.SkStringData

            ' The grid row index is used directly as the index into _lstTemplateProperty, and the
            ' updated 定義情報 is copied into the template's entry of _dic帳票(_パターンID) so both stores
            ' hold the same string.
            _lstTemplateProperty(rowIdx).定義情報 = sk.PrmSet(_lstTemplateProperty(rowIdx).定義情報, "開始ページ", gcsp(rowIdx, colIdx).Value)
            Dim dicTemp As New Dictionary(Of String, Object)
            dicTemp = _dic帳票(_パターンID)(_lstTemplateProperty(rowIdx).テンプレートID)
            dic.ValueSet(dicTemp, "定義情報", _lstTemplateProperty(rowIdx).定義情報)
        End If
        Return

    End Sub


    '_lstTemplateProperty(rowIdx).定義情報 = dicと　
    '_dicUser_Teigi(_パターンID)(strテンプレートID) ＝　_lstTemplateProperty(rowIdx).定義情報　の同期を行う


    Private Sub GcSSTeigi_CellEditEnded(sender As Object, e As GrapeCity.Windows.SpreadGrid.SpreadCellEditEndedEventArgs)

        Dim gcsp As GcSpreadGrid = sender
        Dim rowIdx As Integer = gcsp.ActiveRowIndex
        Dim colIdx As Integer = gcsp.ActiveColumnIndex
        If gcsp.Columns(colIdx).Name = "開始ページ" Then

            ' The same start page sync as in gcSSTeigi_CellEditEnding runs again after the edit
            ' ends, here with the "開始ページ=value" form of PrmSet and a reset of _intSakuseiF.
            _intSakuseiF = 0


            If gcsp(rowIdx, colIdx).Value Is Nothing OrElse Not (IsNumeric(gcsp(rowIdx, colIdx).Value)) Then
                gcsp(rowIdx, colIdx).Value = ""
            End If

            Dim dic As New Dictionary
            Dim sk As New SkStringMath.SkStringData

            _lstTemplateProperty(rowIdx).定義情報 = sk.PrmSet(_lstTemplateProperty(rowIdx).定義情報, "開始ページ=" & gcsp(rowIdx, colIdx).Value)
            Dim dicTemp As New Dictionary(Of String, Object)
            dicTemp = _dic帳票(_パターンID)(_lstTemplateProperty(rowIdx).テンプレートID)
            dic.ValueSet(dicTemp, "定義情報", _lstTemplateProperty(rowIdx).定義情報)

        End If


        Return
    End Sub

    Private Sub gcSSTeigi_EditElementShowing(sender As Object, e As GrapeCity.Windows.SpreadGrid.EditElementShowingEventArgs)
        Dim gcsp As GcSpreadGrid = sender
        Dim rowIdx As Integer = gcsp.ActiveRowIndex
        Dim colIdx As Integer = gcsp.ActiveColumnIndex
        ' Only combo cells get the SelectionChanged handler; it is paired with the removal in
        ' gcSSTeigi_CellEditEnding.
        If TypeOf (gcsp(rowIdx, colIdx).InheritedCellType) Is ComboBoxCellType Then
            Dim combo As GcComboBox = TryCast(gcsp.EditElement, GcComboBox)
            If combo Is Nothing Then Return
            AddHandler combo.SelectionChanged, AddressOf gcsp_SelectionChanged
        End If
    End Sub


    Private Sub GcSSTeigi_Click(sender As Object, e As RoutedEventArgs)

        ' Only clicks on a cell button are handled; the active column name chooses the action.
        If e.OriginalSource.GetType.FullName = "GrapeCity.Windows.SpreadGrid.Editors.ButtonEditElement" Then

            Dim sv As New H2_Insatu_ViewModelPatern

            Dim strCol As String = GcSSTeigi.ActiveColumn.Name

            Select Case strCol
                Case "詳細設定"
                    ' Column 0 holds the template ID used as key into the pattern, and column 3
                    ' holds the report name, saved before the row refresh and written back to the
                    ' cell and to 出力 afterwards.
                    Syosai_Teigi(_dic帳票(_パターンID), _パターンID, _dic設定値, _dic定数, _dic基本項目, _dic追加項目, _lstTemplateProperty(GcSSTeigi.ActiveRowIndex), _strTemplateExcelFileWorkPath, gstrWorkExcelFileFullPath)
                    Dim strPath As String = gPreviewPath & _パターン名
                    Dim dic As New Dictionary(Of String, Object)
                    dic = _dic帳票(_パターンID)(GcSSTeigi(GcSSTeigi.ActiveRowIndex, 0).Value)
                    Dim str帳票名前 As String = GcSSTeigi(GcSSTeigi.ActiveRowIndex, 3).Value
                    sv.gcSSTeigiSentaku_Set_sub(GcSSTeigi.ActiveRowIndex, _lstTemplateProperty(GcSSTeigi.ActiveRowIndex), GcSSTeigi, dic)

                    GcSSTeigi(GcSSTeigi.ActiveRowIndex, 3).Value = str帳票名前
                    _lstTemplateProperty(GcSSTeigi.ActiveRowIndex).出力 = str帳票名前

                Case "経費明細"

                    SekeisyoYomikomi(_intSekeisyoNo, _intSekisanNo, _recU030_Kijyun, _lstU000_U040_Kijyun, _lstU000_U040_Taisyo, _dsSekkeisyo, _dsSagyo, _dic定数, _dic帳票, _パターンID, _dicL002_L003)
                    MakeZenhyolist_Check(True)
                    Dim str開始終了F As String = ""
                    ' The cell text acts as a toggle: "編集中" passes "終了" to Keihimeisai, any other
                    ' text becomes "編集中" and passes "開始".
                    If GcSSTeigi.ActiveCell.Text = "編集中" Then
                        str開始終了F = "終了"
                    Else
                        str開始終了F = "開始"
                        GcSSTeigi.ActiveCell.Text = "編集中"
                    End If
                    Keihimeisai(GcSSTeigi.ActiveRowIndex, str開始終了F)


                    Exit Select

                Case "その他"
                    '共通オプション画面

                    'V5.8.1.0④
                    Dim dic As New Dictionary(Of String, Object)
                    Dim dic内容 As New Dictionary(Of String, Object)
                    Dim teigiP As TemplateProperty

                    teigiP = _lstTemplateProperty(GcSSTeigi.ActiveRowIndex)
                    Dim sd As New SkClasses.Common.Dictionary
                    ' The option dialog works on a copy of the template definition, so _dic帳票
                    ' changes only when the dialog returns True.
                    sd.dicCopy(dic内容, _dic帳票(_パターンID)(teigiP.テンプレートID))

                    Dim Str帳票名 As String = ""

                    ' 帳票種類 1, 2 and 3 select the screen name; any other value leaves it "".
                    If _lstTemplateProperty(GcSSTeigi.ActiveRowIndex).帳票種類 = 1 Then
                        Str帳票名 = "その他_工種別内訳"
                    ElseIf _lstTemplateProperty(GcSSTeigi.ActiveRowIndex).帳票種類 = 2 Then
                        Str帳票名 = "その他_内訳表_単価表"
                    ElseIf _lstTemplateProperty(GcSSTeigi.ActiveRowIndex).帳票種類 = 3 Then
                        Str帳票名 = "その他_一覧表"
                    End If


                    Dim nInnsatu_Option As New H2_Insatu_Option(dic内容, Str帳票名)

                    '--------------------
                    '保守終了後に帳票定義の内容を再読込6.0.4.0⑧
                    '--------------------
                    If nInnsatu_Option.ShowDialog = True Then
                        _intSakuseiF = 0

                        ' The template property is synced from the returned definition before that
                        ' definition replaces the entry in _dic帳票.
                        If _H2_Insatu_ViewModel1.set帳票パターン同期(nInnsatu_Option._dic帳票定義, _lstTemplateProperty(GcSSTeigi.ActiveRowIndex)) = False Then
                            MessageBox.Show(" dic定義 とTemplatePropertyの同期に失敗しました")
                        End If

                        _dic帳票(_パターンID)(teigiP.テンプレートID) = nInnsatu_Option._dic帳票定義

                    End If
                    nInnsatu_Option.Dispose()
                    nInnsatu_Option = Nothing


            End Select


        End If
    End Sub

    Private Sub GridSplitter11_DragCompleted(sender As Object, e As System.Windows.Controls.Primitives.DragCompletedEventArgs)
        ' After a manual splitter drag the tabs are rescaled and the row definition and toggle
        ' state are written through Definition_ConfigDataUpdate.
        _H2_Insatu_ViewModel1.ScaleSliderChanged(TabControl1, ScaleSlider, _lstTemplateProperty)

        'V5.4.4① 手動でスプリッタを動かした時にユーザーソンに情報を保持する
        Definition_ConfigDataUpdate(RowDefinition_TeigiItiran, RibbonToggleButton_PaternHenko.IsChecked)
    End Sub

End Class
