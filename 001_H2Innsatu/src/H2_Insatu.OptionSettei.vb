' Event handlers in the print window's partial class for the list, frame, code-replacement
' pattern, output-folder and ordering controls. They share the window's fields, mainly the
' constants dictionary _dic定数, the form dictionary _dic帳票, the code-replacement dictionaries and
' the selected pattern ID. Most handlers pass controls and these fields to view-model objects that
' do the actual work. Integer flags such as _intCodeTukekae_H2SelectionChangeF,
' _intCodeTukekae_SortF and _intKeihiMeisaiJyun are set around updates so that events raised by
' those updates return early.
Option Explicit On

Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls

Imports GrapeCity.Spreadsheet.Data
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Data

Imports H2.Innsatu.App_Data

Imports H2Classes.ViewModel
Imports H2Classes.Win.SKPDFViewer
Imports H2Classes.WPF.Design
Imports SkClasses.WPF
Imports SkClasses.WPF.Design
Imports SkClasses.WPF.Windows

Partial Public Class H2_Insatu
    Inherits System.Windows.Window

    ''' <summary>
    ''' The order matters: SekeisyoYomikomi fills the design-document fields before ZenhyoJyunbi
    ''' reads _lstU000_U040_Kijyun to fill _lstZenhyoList, and that list is then loaded into GcS_00
    ''' through the view model.
    ''' </summary>
    Private Sub Button_ZenhyoList_Click(sender As Object, e As RoutedEventArgs)

        SekeisyoYomikomi(_intSekeisyoNo, _intSekisanNo, _recU030_Kijyun, _lstU000_U040_Kijyun, _lstU000_U040_Taisyo, _dsSekkeisyo, _dsSagyo, _dic定数, _dic帳票, _パターンID, _dicL002_L003)

        ZenhyoJyunbi(CheckBox_KisotankaHyoji.IsChecked, _lstZenhyoList, _lstU000_U040_Kijyun, RibbonComboBox_TreeHeder.Text, _dicItiranAll)

        For Each row As ZenhyoList In _lstZenhyoList
            ' Writes each row's ParentID to the trace output so the parent links built by
            ' ZenhyoJyunbi can be checked.
            Trace.WriteLine("層親No=" & row.ParentID)
        Next


        _H2_Insatu_ViewModel1.ZenhyoList_Tumiage_Select(_lstZenhyoList, GcSS_00)



        ' Runs only after GcSS_00 has its rows. It passes mode -2 and the window's panels, tabs,
        ' grid and page dictionaries to Disp_Panel, then the tree is rebuilt from index 0.
        _H2_Insatu_ViewModel1.Disp_Panel(-2, Nothing,
                                               ScrollBar_Cyohyo,
                                               StackPanel_PageShitei,
                                               StackPanel_Syukusyaku,
                                               StackPanel_PreviewGaido,
                                               StackPanel_progress,
                                               TabControl0,
                                               TabControl1,
                                               _dicPageKomokuAll,
                                               StackPanel_ChyohyoPatern,
                                               CheckBox_Kosyubetu,
                                               ToggleButton_Hyojikirikae,
                                               GcSS_00,
                                               StackPanel_Statusbar,
                                               _dicItiranPageNo)
        TreeView_Make_All(0)

        ' Sets a fixed 300-pixel width on the column that holds TabControl0 after each rebuild.
        Grid_ColumnDefinition_TabContorl0.Width = New GridLength(300)



    End Sub

    ''' <summary>
    ''' The dialog edits a copy of _dic定数 made by dicCopy (destination first, source second), so
    ''' Cancel leaves the live constants untouched. On OK the copy replaces _dic定数.
    ''' </summary>
    Private Sub RibbonButton_Waku_Click(sender As Object, e As RoutedEventArgs)


        Dim dic1 As SkClasses.Common.Dictionary = New SkClasses.Common.Dictionary
        Dim dic定数Backup As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        dic1.dicCopy(dic定数Backup, _dic定数)
        Dim H2_Insatu_Option1 As H2_Insatu_Option = New H2_Insatu_Option("枠", dic定数Backup)

        ' On the cancel path the dialog is disposed and the method returns before any field is
        ' changed.
        If H2_Insatu_Option1.ShowDialog = False Then
            H2_Insatu_Option1.Dispose()
            H2_Insatu_Option1 = Nothing
            Return 'キャンセルの場合、発生元は既に削除済みなので、ここで抜ける
        End If

        'プロパティグリッドの枠が変わった（枠または積算が変わった）状態に変更する
        _int印刷枠変更F = 1   '一度UpdateSekeisyoSaveData()が実行されているかのフラグ

        ' These are read before the copy replaces _dic定数, so they keep the pre-dialog values that
        ' later checks compare against.
        Dim int基準積算 As Integer = CInt(_dic定数("基準積算"))
        Dim int基準枠 As Integer = CInt(_dic定数("基準枠"))
        ' Keeps the previous _intSekisanNo values for both slots. Load_Sekeisyo receives them next
        ' to the new ones.
        Dim int積算検索実指示(1) As Integer

        _dic定数 = dic定数Backup

        '積算書の切り替わりがない場合でも(枠の切り替わりがある場合)
        'タブ[エクセル]のセルをクリアする必要があるため

        '①選択枠をデータベースにセーブする
        '②T040の選択枠別データを更新する
        '③新選択枠のデータをエクセル設計書に読み込む

        int積算検索実指示(0) = _intSekisanNo(0)
        ' Slot rule: "設定しない" or a non-numeric value stores -1, and anything else is parsed. For
        ' example, "4" gives 4 and "設定しない" gives -1. After the swap, dic定数Backup and _dic定数 are
        ' the same object.
        If dic定数Backup("積算枠1") = "設定しない" Or Not IsNumeric(_dic定数("積算枠1")) Then
            _intSekisanNo(0) = -1    '枠設定しない場合は"-1"、未設定時は"-2"をT000にセーブする
        Else
            _intSekisanNo(0) = CInt(_dic定数("積算枠1"))
        End If
        int積算検索実指示(1) = _intSekisanNo(1)
        If dic定数Backup("積算枠2") = "設定しない" Or Not IsNumeric(_dic定数("積算枠2")) Then
            _intSekisanNo(1) = -1    '枠設定しない場合は"-1"、未設定時は"-2"をT000にセーブする
        Else
            _intSekisanNo(1) = CInt(_dic定数("積算枠2"))
        End If

        '-------------------------------------------------------------
        '①選択枠をデータベースにセーブ(基本情報テーブルは標準3枠として機能しているため)

        '「基準積算」が変わっている場合のみ処理(基本フレームの切り替わりがある場合のみ必要)
        If _dic定数("基準積算") <> int基準積算 Then
            If Not _H2_Insatu_ViewModel1.Save_Sekeisyo(_intSekisanNo, int基準枠, int基準積算, _dsSekkeisyo, _dsSagyo, _lstU000_U040_Kijyun, _lstU000_U040_Taisyo) Then
                MessageBox.Show("設計書データのT040への更新に失敗しました⇒" & _intSekeisyoNo)
            End If
        End If

        '-------------------------------------------------------------
        If _H2_Insatu_ViewModel1.Load_Sekeisyo(_intSekeisyoNo, CInt(_dic定数("基準枠")), _intSekisanNo, int積算検索実指示, _recU030_Kijyun, _lstU000_U040_Kijyun, _lstU000_U040_Taisyo, _dsSekkeisyo, _dsSagyo, dic定数Backup, _dicL005, Global_Variable.CS_Sekkeisyo, Global_Variable.CS_Sagyo, Global_Variable.Sekkeisyo_Data, RibbonTab_Hiroshima.IsSelected) = False Then
            ' Loading runs on every OK, even when only a frame changed, and uses the new 基準枠. A
            ' failure only shows a message and the method continues.
            MessageBox.Show("設計書データの読み込みに失敗しました⇒" & _intSekeisyoNo)
        End If

        '積算変わったら設計書を積算の対応させる-①
        If int基準積算 <> _dic定数("基準積算") Then
            ' Tab 0 has no template. Tab n (n ≥ 1) maps to _lstTemplateProperty(n - 1), so tab 2
            ' uses element 1.
            If TabControl1.SelectedIndex > 0 Then
                MakeZenhyolist(CheckBox_KisotankaHyoji.IsChecked, _lstTemplateProperty(TabControl1.SelectedIndex - 1))
            Else
                MakeZenhyolist(CheckBox_KisotankaHyoji.IsChecked, Nothing)
            End If
            TreeView_Make_All(0)    '積算変わった場合の静的セレクト処理
        End If

        ' The dialog is disposed on the OK path as well as on cancel.
        H2_Insatu_Option1.Dispose()
        H2_Insatu_Option1 = Nothing

    End Sub

    Private Sub h2select_CodeTukekaePatern_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Trace.WriteLine(DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & "h2select_CodeTukekaePatern_SelectionChanged開始")

        ' The handler returns when any suppression flag is 1, when there is no active row, or when
        ' the pattern grid holds exactly 100 rows.
        If _intCopyF = 1 OrElse _intCodeTukekaeF = 1 OrElse _intCodeTukekae_SelectionChangeF = 1 OrElse _intCodeTukekae_RowCollectionChangeF = 1 OrElse _intCodeTukekae_H2SelectionChangeF = 1 OrElse (GcSSCodeTukekaePatern.ActiveRowIndex < 0 Or GcSSCodeTukekaePatern.RowCount = 100) Then Return

        Dim distr As New SkClasses.Common.SkStringMath.SkStringData

        Dim drv = TryCast(Me.h2select_CodeTukekaePatern.SelectedItem, H2Classes.Model.Row_Select_Base)
        If drv Is Nothing Then Return '断念

        ' Reselecting the current ID does nothing, so the pattern is not reset or redrawn.
        If (_コード付替パターンID = drv.ID) Then Return 'コンボのID変わらない場合断念

        _intSakuseiF = 0
        _コード付替パターンID = drv.ID

        ' Creates the "定義情報" key if it is missing, so PrmSet can write "コード付替パターンID=<id>" into the
        ' current form's definition string.
        If _dic帳票(_パターンID).containskey("定義情報") = False Then
            _dic帳票(_パターンID).add("定義情報", "")
        End If
        _dic帳票(_パターンID)("定義情報") = distr.PrmSet(_dic帳票(_パターンID)("定義情報"), "コード付替パターンID=" & _コード付替パターンID)

        'コード付替初期化(代理店⇒dataの為)
        Dim Dictionary1 As SkClasses.Common.Dictionary = New SkClasses.Common.Dictionary

        ' For standard patterns, or patterns whose 社内備考 has 代理店=data, the pattern's entry is
        ' overwritten from _dicコード付替org, which discards edits made to that entry.
        If Trim(CStr(_dicコード付替(_コード付替パターンID)("分類1"))) = "標準" OrElse
               distr.PrmGet(CStr(_dicコード付替(_コード付替パターンID)("社内備考")), "代理店") = "data" Then

            Dictionary1.dicCopy(_dicコード付替(_コード付替パターンID), _dicコード付替org(_コード付替パターンID))
        End If


        ' While this flag is 1, selection events raised by the updates below return at the guard.
        _intCodeTukekae_H2SelectionChangeF = 1

        CodeTukekaeSelectionUpdate(_dic帳票(_パターンID), _dicコード付替, _コード付替パターンID)
        GcSSCodeTukekaeHyoji_All(_コード付替パターンID, _dicコード付替, _lstT400)

        ' A new view-model instance is created on each call, so it keeps no state between
        ' selections.
        Dim H2_Insatu_ViewModelCodeTukekae1 As H2_Insatu_ViewModelCodeTukekae = New H2_Insatu_ViewModelCodeTukekae
        H2_Insatu_ViewModelCodeTukekae1.GcSSCodeTukekaePaternSelectionChanged(_dic帳票(_パターンID), TextBlock_ChyohyoPatern, TextBlock_CodeTukekaePatern, TextBlock_ChyohyoPaternMei, TextBlock_ChyohyoPaternBiko, _dicコード付替, _コード付替パターンID, GcSSCodeTukekaePatern, GcSSCodeTukekaeTeigi, h2select_CodeTukekaePatern, _strOldPatternID, CheckBox_CodeTukekae_Hyoji, CheckBox_CodeTukekae_Syanai, TabControl1, TabItemCodeTukekae, _dic定数, True, _lstT400)

        _H2_Insatu_ViewModel1.CheckBox_TukekaeTeigiHenkoChecked(_dicコード付替, GcSSCodeTukekaePatern, GcSSCodeTukekaeTeigi, CheckBox_TukekaeTeigiHenko, StackPanel_TukekaeSyosai, Grid_TukekaeTeigiSyosai, Grid_ColumnDefinition_TabContorl0)


        Dim strPaternKubun As String = ""
        ' When the pattern has no 分類1, an empty string is passed as the pattern kind.
        If _dicコード付替(_コード付替パターンID).containskey("分類1") = True Then
            strPaternKubun = CStr(_dicコード付替(_コード付替パターンID)("分類1"))
        End If

        H2_Insatu_ViewModelCodeTukekae1.set_GcSSCodeTukekaeTeigiFocusChange(GcSSCodeTukekaeTeigi, strPaternKubun, CheckBox_CodeTukekae_Syanai)

        ' The flag is cleared at ApplicationIdle priority, so it stays 1 until the queued layout
        ' and selection work from the updates above has run.
        Me.Dispatcher.BeginInvoke(New Action(Sub()
                                                 _intCodeTukekae_H2SelectionChangeF = 0
                                                 Trace.WriteLine(DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & "h2select_CodeTukekaePatern_SelectionChanged終了")
                                             End Sub), System.Windows.Threading.DispatcherPriority.ApplicationIdle)
    End Sub


    ''' <summary>
    ''' The folder dialog opens at the current _strOutputPath. On OK, the field, the ribbon text box
    ''' and "出力先パス" in _dic定数 are all updated. Exceptions are logged as warnings to the event log
    ''' and the file log and are not shown to the user.
    ''' </summary>
    Private Sub RibbonButton_SyuturyokuSaki_Settei_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim Dictionary1 As SkClasses.Common.Dictionary = New SkClasses.Common.Dictionary

            Dim FolderDialog1 As System.Windows.Forms.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog
            FolderDialog1.RootFolder = Environment.SpecialFolder.MyComputer
            FolderDialog1.SelectedPath = _strOutputPath

            If FolderDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                _strOutputPath = FolderDialog1.SelectedPath
                RibbonTextBox_SyuturyokuSaki_Path.Text = _strOutputPath

                Dictionary1.ValueSet(_dic定数, "出力先パス", _strOutputPath)
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

        End Try

    End Sub

    ''' <summary>
    ''' Delegates to the view model, which receives the list checkbox, its row definition and the
    ''' related buttons and checkboxes.
    ''' </summary>
    Private Sub CheckBox_CodeTukekae_Itiran_Click(sender As Object, e As RoutedEventArgs)
        Dim H2_Insatu_ViewModelCodeTukekae1 As H2_Insatu_ViewModelCodeTukekae = New H2_Insatu_ViewModelCodeTukekae
        H2_Insatu_ViewModelCodeTukekae1.CheckBox_CodeTukekae_ItiranClick(CheckBox_CodeTukekae_ItiranHyoji, RowDefinition_CodeTukekaeItiran, CheckBox_CodeTukekae_Hyoji, Button_Tukekae_Hozon, Button_Tukekae_Yomikomi, CheckBox_コードの付替え_標準の並び)

    End Sub
    ''' <summary>
    ''' Asks for confirmation before ControlConfigInitialize clears the saved window layout and
    ''' column widths. Errors are shown in a message box.
    ''' </summary>
    Private Sub RibbonButton_GakusyuClear_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim result = MessageBox.Show("印刷画面の表示位置やサイズ、一覧の列幅等の学習をクリアします。" & vbCrLf &
            "よろしいですか？", "学習データのクリア", MessageBoxButton.OKCancel)

            If result = MessageBoxResult.OK Then
                ControlConfigInitialize()

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The Else branch clears every filter on GcSS_00 and resets each row header's background and
    ''' height to 40.
    ''' </summary>
    Private Sub ToggleButton_Hyojikirikae_Checked(sender As Object, e As RoutedEventArgs)
        If ToggleButton_Hyojikirikae.IsChecked = True Then
            _H2_Insatu_ViewModel1.TreeviewSelectedItemChanged_Sub(ToggleButton_Hyojikirikae, CInt(GcSS_00.ActiveRowIndex), GcSS_00)
        Else
            GcSS_00.FilterDescriptions.Clear()
            For index = 0 To GcSS_00.RowCount - 1
                CType(GcSS_00.RowHeader.Rows(index), Row).Background = Nothing
                CType(GcSS_00.RowHeader.Rows(index), Row).Height = 40
            Next
        End If
    End Sub

    ''' <summary>
    ''' When checked and confirmed, existing sorts are replaced by the standard order. Answering No
    ''' unchecks the box again. Unchecking clears the sorts and turns row dragging back on so rows
    ''' can be reordered by hand.
    ''' </summary>
    Private Sub CheckBox_コードの付替え_標準の並び_Click(sender As Object, e As RoutedEventArgs)
        Try

            If CheckBox_コードの付替え_標準の並び.IsChecked = True Then

                Dim result = MessageBox.Show("コードの付替え定義の並び順を、標準に戻します。" & vbCrLf &
                                             "（任意に並び替えた順番はクリアされます。)" & vbCrLf & vbCrLf &
                                               "よろしいですか？", "確認", MessageBoxButton.YesNo)

                If result = MessageBoxResult.Yes Then

                    GcSSCodeTukekaePatern.SortDescriptions.Clear()

                    コードの付け替え_標準の並び(_dicコード付替, GcSSCodeTukekaePatern, CheckBox_CodeTukekae_Hyoji, CheckBox_CodeTukekae_Syanai, _コード付替パターンID)
                Else
                    CheckBox_コードの付替え_標準の並び.IsChecked = False
                End If
            Else
                GcSSCodeTukekaePatern.SortDescriptions.Clear()
                GcSSCodeTukekaePatern.RowDragMode = GrapeCity.Windows.SpreadGrid.DragMode.Move

            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

        End Try


    End Sub
    ''' <summary>
    ''' Sorts by 分類1 descending and then 表示順 ascending, and disables row dragging while this order
    ''' is active. _intCodeTukekae_SortF stays 1 while the grid is redrawn.
    ''' </summary>
    Private Sub コードの付け替え_標準の並び(dicコード付替, GcSSCodeTukekaePatern, CheckBox_CodeTukekae_Hyoji, CheckBox_CodeTukekae_Syanai, コード付替パターンID)

        _intCodeTukekae_SortF = 1

        Dim ss1 As New SpreadSortDescription With {
                .ColumnName = "分類1",
                .Direction = ListSortDirection.Descending
            }
        GcSSCodeTukekaePatern.SortDescriptions.Add(ss1)
        Dim ss2 As New SpreadSortDescription With {
                .ColumnName = "表示順",
                .Direction = ListSortDirection.Ascending
            }

        GcSSCodeTukekaePatern.SortDescriptions.Add(ss2)
        GcSSCodeTukekaePatern.RowDragMode = GrapeCity.Windows.SpreadGrid.DragMode.None

        Dim H2_Insatu_ViewModelPatern1 As H2_Insatu_ViewModelPatern = New H2_Insatu_ViewModelPatern
        H2_Insatu_ViewModelPatern1.gcssPaternitiran_Disp(dicコード付替, GcSSCodeTukekaePatern, CheckBox_CodeTukekae_Hyoji, CheckBox_CodeTukekae_Syanai, コード付替パターンID)


        ' Tests the window field, not the parameter. When no pattern is selected, the drop-down is
        ' opened at idle so the user can pick one.
        If _コード付替パターンID = "" Then

            Me.Dispatcher.BeginInvoke(New Action(Sub() h2select_CodeTukekaePatern.IsDropDownOpen = True), System.Windows.Threading.DispatcherPriority.ApplicationIdle)
        End If

        _intCodeTukekae_SortF = 0
    End Sub

#Region "費目マスタ順"
    Private Sub CheckBox_KeihiMeisaiJyun_Click(sender As Object, e As RoutedEventArgs)

        ' A value of 1 in _intKeihiMeisaiJyun suppresses the handler. It also returns when
        ' GcSSTeigi has no active row.
        If _intKeihiMeisaiJyun = 1 Then Exit Sub

        Dim button As CheckBox = CType(sender, CheckBox)
        Dim intRCnt As Integer = GcSSTeigi.ActiveRowIndex
        If intRCnt < 0 Then Exit Sub

        _H2_Insatu_ViewModel1.CheckBox_KeihiMeisaiJyun_Click(CheckBox_KeihiMeisaiJyun.IsChecked.Value, GcSS_00, _lstTemplateProperty(intRCnt))


        Dim distr As New SkClasses.Common.SkStringMath.SkStringData

        ' Stores the flag in the active template's 経費明細情報 as "経費明細表示順機能=True" or "=False".
        _lstTemplateProperty(intRCnt).経費明細情報 = distr.PrmSet(_lstTemplateProperty(intRCnt).経費明細情報, "経費明細表示順機能=" & button.IsChecked.ToString)

    End Sub

    Private Sub GcSS_00_RowCollectionChanged(sender As Object, e As SpreadCollectionChangedEventArgs) Handles GcSS_00.RowCollectionChanged

        ' Only a Reset of GcSS_00's rows refreshes the status bar. Other row changes are ignored.
        Select Case e.Action
            Case CollectionChangedAction.Reset
                update_TextBlock_StatusBar()
        End Select
    End Sub

    Private Sub update_TextBlock_StatusBar()
        ' On tab 0 the status bar shows the filtered row count, but only while _intKaishiF is 0.
        ' On any other tab the text is cleared.
        Select Case TabControl1.SelectedIndex
            Case 0
                If _intKaishiF = 0 Then
                    TextBlock_StatusBar.Text = "出力対象の件数: " & CStr(GcSS_00.FilteredRowsCount)
                End If
            Case Else 'エクセルタブ以外
                TextBlock_StatusBar.Text = ""
        End Select

    End Sub
#End Region


End Class
