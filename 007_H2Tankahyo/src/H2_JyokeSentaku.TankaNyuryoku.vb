' Handles double-clicks on the price labels and grids of the unit-price window, adjusts
' context-menu items, and saves control settings. Double-clicking the base-price label opens a
' CalculatorWindow for a new base price and stores the result in gdicGakusyu under the row's
' SPkubun plus "_基準". Double-clicking the price label runs several guard checks and passes the row
' to Label_単価入力, which runs a dialog. Both paths then recalculate in a fixed order: 割増_損耗費引継ぎ_準備,
' clear the three lists, rebuild them with HensuCal, commit and cancel the grid edit, refresh
' names, call VB6jyoken and redraw with Disp_dgr. ControlConfigSave writes settings only after
' loading has completed.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports H2Classes.Model
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF.Calculator
Imports SkClasses.WPF.Windows
Imports SkClasses.WPF.Windows.Controls

Partial Public Class H2_JyokeSentaku
    Inherits System.Windows.Window




    ''' <summary>
    ''' 右クリックメニュー　表示幅設定表示チェンジ
    ''' </summary>
    Private Sub ContextMenu_HyojihabaSetteiVisibiltyChange(ContextMenu As System.Windows.Controls.ContextMenu, visibility As Visibility)
        ' The four visibility helpers work the same way: each finds the first menu item whose
        ' Header equals a fixed text and sets its Visibility. If nothing matches, nothing changes,
        ' and any exception, such as a non-MenuItem entry failing the Cast, is swallowed.
        Try
            ' Header is compared with = under late binding. When several items share the text,
            ' only the first one is changed.
            Dim myItem = CType(ContextMenu.Items, IEnumerable).Cast(Of MenuItem).Where(Function(a) a.Header = "表示幅").FirstOrDefault
            If myItem IsNot Nothing Then
                myItem.Visibility = visibility
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' 右クリックメニュー　フォントサイズ設定表示チェンジ
    ''' </summary>
    Private Sub ContextMenu_FontSizeSetteiVisibiltyChange(ContextMenu As System.Windows.Controls.ContextMenu, visibility As Visibility)
        Try
            ' Same lookup as the 表示幅 helper, keyed on the text フォントサイズ.
            Dim myItem = CType(ContextMenu.Items, IEnumerable).Cast(Of MenuItem).Where(Function(a) a.Header = "フォントサイズ").FirstOrDefault
            If myItem IsNot Nothing Then
                myItem.Visibility = visibility
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' 右クリックメニュー　コピー表示チェンジ
    ''' </summary>
    Private Sub ContextMenu_CopySetteiVisibiltyChange(ContextMenu As System.Windows.Controls.ContextMenu, visibility As Visibility)
        Try
            ' Same lookup, keyed on the text コピー.
            Dim myItem = CType(ContextMenu.Items, IEnumerable).Cast(Of MenuItem).Where(Function(a) a.Header = "コピー").FirstOrDefault
            If myItem IsNot Nothing Then
                myItem.Visibility = visibility
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' 右クリックメニュー　詳細表示チェンジ
    ''' </summary>
    Private Sub ContextMenu_SyosaiVisibiltyChange(ContextMenu As System.Windows.Controls.ContextMenu, visibility As Visibility)
        Try
            ' Same lookup, keyed on the text 詳細.
            Dim myItem = CType(ContextMenu.Items, IEnumerable).Cast(Of MenuItem).Where(Function(a) a.Header = "詳細").FirstOrDefault
            If myItem IsNot Nothing Then
                myItem.Visibility = visibility
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' baseTankaラベルのダブル・クリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Label_基準地区単価_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        ' Passed to the calculator as the 小数点桁数 entry of its settings string.
        Dim wk_小数点桁数 As Integer = 2


        If _blnDoubleClickF = True Then ' フォーム初期化時の一度目のダブルクリックは無効とする
            ' Focus goes back to the meisai grid before CurrentItem is read, so the later steps
            ' act on the grid's current row.
            Keyboard.Focus(dgrMeisai)
            Dim oH2_ViewModelClass As New H2_ViewModelClass

            Dim wk_Tani As String
            Dim wk_Tanka, wk_Tanka1 As Decimal

            '工事区分
            Dim wk_SPkubun As String
            Dim wk_SPKijyun_TankaOrg As String
            Dim wk_sptext As String


            ' ・単価は工種単体で修正できる.
            ' 単価の項目（基準単価）は[項目不要]項目　または、見積書の単価(を表す特殊行）と
            ' 直接入力行の単価が対象。
            ' ・発生材控除分の単価は持たないため修正不可となる。
            If dgrMeisai.CurrentItem.行 IsNot Nothing Then

                ' Work happens only when the 基準単価変更 checkbox is checked; when it is unchecked, the
                ' handler ends with no change.
                If Not CheckBox_基準単価変更.IsChecked Then
                Else

                    ' An SPkubun longer than two characters blocks editing. For example, a
                    ' three-character kubun is refused with a message, while a two-character one
                    ' continues.
                    If Len(skData.PrmGet(dgrMeisai.CurrentItem.M900, "SPkubun")) > 2 Then
                        MessageBox.Show("諸雑費などの単価は変更できません")
                        Exit Sub
                    End If

                    wk_Tani = dgrMeisai.CurrentItem.単位
                    wk_Tanka = dgrMeisai.CurrentItem.基準単価
                    ' 行 is 1-based, so row 5 reads element 4 of _lstTankahyoMeisai; SPkubun comes
                    ' from the list element, not from CurrentItem.
                    wk_SPkubun = skData.PrmGet(_lstTankahyoMeisai(dgrMeisai.CurrentItem.行 - 1).M900, "SPkubun")
                    wk_SPKijyun_TankaOrg = ""

                    '改造 2610
                    If IsNumeric(skData.PrmGet(_lstTankahyoMeisai(dgrMeisai.CurrentItem.行 - 1).M900, "SPKijyun_TankaOrg")) Then
                        ' If the stored original price is numeric and differs from the current
                        ' price, it is appended as 初期値. For example, an original of 1200 and a
                        ' current price of 1500 add ";初期値=1200". When the two are equal, or the
                        ' original is not numeric, nothing is added.
                        If CType(skData.PrmGet(_lstTankahyoMeisai(dgrMeisai.CurrentItem.行 - 1).M900, "SPKijyun_TankaOrg"), Decimal) = wk_Tanka Then
                        Else
                            wk_SPKijyun_TankaOrg = ";初期値=" & skData.PrmGet(_lstTankahyoMeisai(dgrMeisai.CurrentItem.行 - 1).M900, "SPKijyun_TankaOrg")
                        End If
                    End If


                    ' The settings string is a list of key=value pairs separated by semicolons;
                    ' the bounds are -9999999999 and 9999999999, and 単位 shows 円/ plus the row's
                    ' unit.
                    wk_sptext = "説明=※基準単価は、選択条件を変更すると初期化されます※" & vbCrLf & "単位当たりの単価を入力してください。;単位=円/" & wk_Tani & ";最小値=-9999999999;最大値=9999999999;最小値条件=>;最大値条件=≦;最小値条件メッセージ=最小値[-9,999,999,999]より小さい値です。;最大値条件メッセージ=最大値[9,999,999,999]より大きい値です。;小数点桁数=" & wk_小数点桁数.ToString & wk_SPKijyun_TankaOrg

                    Dim oCalculatorWindow As New CalculatorWindow(wk_Tanka, wk_sptext)

                    ' ShowDialog blocks until the window closes. The window is disposed on both
                    ' outcomes, and a cancel leaves all data unchanged.
                    oCalculatorWindow.ShowDialog()
                    If oCalculatorWindow.DialogResult = True Then
                        wk_Tanka1 = oCalculatorWindow.LastValue
                        oCalculatorWindow.Dispose()
                        oCalculatorWindow = Nothing
                    Else
                        oCalculatorWindow.Dispose()
                        oCalculatorWindow = Nothing
                        Exit Sub
                    End If

                    ' The entry is stored as "手入力基準単価=value" and overwrites any earlier entry for
                    ' the same kubun.
                    If gdicGakusyu.ContainsKey(wk_SPkubun & "_基準") = True Then
                        gdicGakusyu(wk_SPkubun & "_基準") = "手入力基準単価=" & wk_Tanka1
                    Else
                        gdicGakusyu.Add(wk_SPkubun & "_基準", "手入力基準単価=" & wk_Tanka1)
                    End If
                    '単価が基準単価と同じ場合は、学習データを削除する。
                    If IsNumeric(skData.PrmGet(_lstTankahyoMeisai(dgrMeisai.CurrentItem.行 - 1).M900, "SPKijyun_TankaOrg")) Then
                        ' If the new price equals the numeric original, the entry just written is
                        ' removed again, so only prices that differ from the original stay
                        ' learned.
                        If CType(skData.PrmGet(_lstTankahyoMeisai(dgrMeisai.CurrentItem.行 - 1).M900, "SPKijyun_TankaOrg"), Decimal) = wk_Tanka1 Then
                            If gdicGakusyu.ContainsKey(wk_SPkubun & "_基準") = True Then
                                gdicGakusyu.Remove(wk_SPkubun & "_基準")
                            End If
                        End If
                    End If

                    割増_損耗費引継ぎ_準備("")

                    ' A gintautotan of -2 after 割増_損耗費引継ぎ_準備 takes the cancel path; the flag is
                    ' reset to 0 first, so a later recalculation does not cancel again.
                    If gintautotan = -2 Then
                        gintautotan = 0
                        btnCancel_sub("cancel")
                        Exit Sub
                    End If
                    ' These lists are cleared before HensuCal, which receives them as arguments to
                    ' fill.
                    _lstTankahyoShiki.Clear()
                    _lstTankahyoHensu.Clear()
                    _lstTankahyoHyodai.Clear()


                    oH2_ViewModelClass.HensuCal("", _strHacyusya, _lstJyoken, _lstTankahyoHyodai, _lstTankahyoMeisai, _lstTankahyoShiki, _lstTankahyoHensu, _lstKisoTanka, _lstJyokenMeisai, _IsEnableItiranSentakuGakysyu, _strJyoken, _intMaxRow_Jyoken, _dicSelectedJoken, _dicHosei, _dicShiki_Hosei_Moji, _dicAtaiKijyun, _dicAtaiTiku, _dic設定, gdic発注者別_基準単価)
                    ' CommitEdit followed by CancelEdit closes any pending cell edit before the
                    ' names are refreshed and the grid is redrawn.
                    dgrMeisai.CommitEdit()
                    dgrMeisai.CancelEdit()

                    oH2_ViewModelClass.名称_規格_単位_再表示(gdicGakusyu, _lstTankahyoMeisai, gdicT040, _lstKisoTanka, _lstJyokenMeisai, _dic設定)
                    VB6jyoken()

                    Disp_dgr()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks the current row against several rules, backs up gdicGakusyu and removes the
    ''' direct-entry learned data for the row's code. If Label_単価入力 then returns False, the backup
    ''' is restored.
    ''' </summary>
    Private Sub Label_単価_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        Dim wk_M900 As String

        If _blnDoubleClickF = True Then ' フォーム初期化時の一度目のダブルクリックは無効とする
            Keyboard.Focus(dgrMeisai)
            ' Nothing happens when no row is current or when _blnJyokenTabUnenable is True.
            If dgrMeisai.CurrentItem.行 IsNot Nothing AndAlso _blnJyokenTabUnenable = False Then
                If Len(skData.PrmGet(dgrMeisai.CurrentItem.M900, "SPkubun")) > 2 Then
                    MessageBox.Show("諸雑費などの単価は変更できません")
                    Exit Sub
                End If

                ' Rows whose 施工パッケージ明細集計 setting contains "する" are refused.
                If skData.PrmGet(dgrMeisai.CurrentItem.M900, "施工パッケージ明細集計").Contains("する") = True Then
                    MessageBox.Show("支給品などが指定された明細行の単価は変更できません。")
                    Exit Sub
                End If

                ' A 計算単価 row passes only when _blnEnableTyokusetuNyuryokuAndHosei is True and its
                ' SPKijyun_Code contains one of three fixed codes. An empty code or any other code
                ' gets the same refusal message as the disabled case.
                If skData.PrmGet(dgrMeisai.CurrentItem.M900, "spTanka").Trim = "計算単価" Then
                    If _blnEnableTyokusetuNyuryokuAndHosei = True Then
                        Dim wk_SpKijyun_Code As String

                        wk_SpKijyun_Code = skData.PrmGet(dgrMeisai.CurrentItem.M900, "SPKijyun_Code")

                        If String.IsNullOrWhiteSpace(wk_SpKijyun_Code) OrElse Not (wk_SpKijyun_Code.Contains("B0K00000-CB000000-01") OrElse wk_SpKijyun_Code.Contains("B0K00000-CB000000-02") OrElse wk_SpKijyun_Code.Contains("B0K00000-CB000000-03")) Then
                            MessageBox.Show("計算で求められた単価は変更できません。条件タブで補正金額の指定などを「なし」にして直接入力してください。")
                            Exit Sub
                        Else
                        End If
                    Else
                        MessageBox.Show("計算で求められた単価は変更できません。条件タブで補正金額の指定などを「なし」にして直接入力してください。")
                        Exit Sub
                    End If
                End If

                wk_M900 = _lstTankahyoMeisai(dgrMeisai.CurrentItem.行 - 1).M900
                Dim wk_codeoriginal As String
                wk_codeoriginal = skData.PrmGet(wk_M900, "SPKijyun_Code")
                Dim oH2_ViewModelClass As New H2_ViewModelClass

                Dim code_kensaku As IEnumerable(Of KisoTanka)
                ' KisoKensaku looks the code up in _lstKisoTanka. Only a single hit replaces
                ' wk_codeoriginal with that entry's A001; zero hits or several hits keep the raw
                ' SPKijyun_Code.
                code_kensaku = oH2_ViewModelClass.KisoKensaku(wk_codeoriginal, _lstKisoTanka, "", _dic設定)
                If Not (IsNothing(code_kensaku)) Then
                    If code_kensaku.Count = 1 Then
                        wk_codeoriginal = code_kensaku.First.A001
                    End If
                End If


                '学習キー バックアップ作成
                '以下のLabel_単価入力処理で学習キーが初期化されてしまうため、バックアップ行う。
                Dim aGakusyuBackup As New Dictionary(Of String, String)
                Call New SkClasses.Common.Dictionary().dicCopy(aGakusyuBackup, gdicGakusyu)

                ' Runs after the backup, so a failed or cancelled entry can bring back whatever
                ' this call removes.
                oH2_ViewModelClass.Gakusyu_直接単入力_指定コード_削除(wk_codeoriginal)

                ' On False, gdicGakusyu is replaced by the backup dictionary object itself; on
                ' True, the changes made during input are kept.
                If Label_単価入力("明細", dgrMeisai.CurrentItem.行 - 1) = False Then
                    '学習キー 復元
                    gdicGakusyu = aGakusyuBackup
                Else

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the price was applied or the window is closing for replacement. Returns
    ''' False on a lookup failure, a cancelled dialog, the gintautotan cancel path or an exception.
    ''' intGyo is a 0-based index into _lstTankahyoMeisai.
    ''' </summary>
    Private Function Label_単価入力(strMode As String, intGyo As Integer) As Boolean
        Dim wk_ringkiKeisan As String

        Dim wk_min As Decimal
        Dim wk_max As Decimal

        Dim wk_codeoriginal As String

        Dim wk_SP_Kijyun_Code As String

        Dim code_kensaku As IEnumerable(Of KisoTanka)
        Dim wk_同一コード無し As Boolean

        Try
            Dim oH2_ViewModelClass As New H2_ViewModelClass

            wk_ringkiKeisan = ""

            wk_SP_Kijyun_Code = skData.PrmGet(_lstTankahyoMeisai(intGyo).M900, "SPKijyun_Code")
            code_kensaku = oH2_ViewModelClass.KisoKensaku(wk_SP_Kijyun_Code, _lstKisoTanka, "", _dic設定)
            wk_同一コード無し = oH2_ViewModelClass.複数名称同一コード判定(code_kensaku)
            ' The code must be found in _lstKisoTanka and 複数名称同一コード判定 must return True. Otherwise
            ' a message shows the code and the hit count, and the function returns False.
            If code_kensaku.Count = 0 OrElse wk_同一コード無し = False Then
                MessageBox.Show("コード" & wk_SP_Kijyun_Code & "が見つかりません。(chikan_Jiko_Sub)" & "件数⇒" & code_kensaku.Count)
                Return False
            End If
            wk_codeoriginal = code_kensaku.First.A001

            ' The dialog receives _resultMode, wk_ringkiKeisan, wk_min and wk_max by argument; if
            ' it returns False, the function stops with no recalculation.
            If oH2_ViewModelClass.Label_単価入力_Daialog(strMode, _lstTankahyoMeisai, _lstKisoTanka, _lstJyoken, intGyo, _resultMode, wk_ringkiKeisan, wk_min, wk_max, _dic設定, _lstJyokenMeisai, "", wk_codeoriginal, "", "") = False Then
                Return False
            End If
            ' A result mode of "chikan" skips recalculation: _intClose becomes 1, Close_Jiko is
            ' called and the function returns True.
            If _resultMode = "chikan" Then
                _intClose = 1
                Call Close_Jiko()
                Return True
            End If
            ' Sets the 最終計算 entry of _dic設定 to "True" before the recalculation.
            Call New SkClasses.Common.Dictionary().ValueSet(_dic設定, "最終計算", "True")

            割増_損耗費引継ぎ_準備("")

            If gintautotan = -2 Then
                gintautotan = 0
                btnCancel_sub("cancel")
                Return False
            End If
            _lstTankahyoShiki.Clear()
            _lstTankahyoHensu.Clear()
            _lstTankahyoHyodai.Clear()

            oH2_ViewModelClass.HensuCal("", _strHacyusya, _lstJyoken, _lstTankahyoHyodai, _lstTankahyoMeisai, _lstTankahyoShiki, _lstTankahyoHensu, _lstKisoTanka, _lstJyokenMeisai, _IsEnableItiranSentakuGakysyu, _strJyoken, _intMaxRow_Jyoken, _dicSelectedJoken, _dicHosei, _dicShiki_Hosei_Moji, _dicAtaiKijyun, _dicAtaiTiku, _dic設定, gdic発注者別_基準単価)
            'ユーザーの編集が変更に反映しない為追記
            dgrMeisai.CommitEdit()
            dgrMeisai.CancelEdit()

            oH2_ViewModelClass.名称_規格_単位_再表示(gdicGakusyu, _lstTankahyoMeisai, gdicT040, _lstKisoTanka, _lstJyokenMeisai, _dic設定)

            ' Unlike the base-price path, this path also refreshes the condition list titles
            ' before VB6jyoken.
            oH2_ViewModelClass.jyokenItiranTitle(_lstJyoken, _lstJyokenMeisai, _lstKisoTanka, _lstTankahyoMeisai, _dic設定)
            VB6jyoken()

            Disp_dgr()
            Return True
        Catch ex As Exception
            ' The failure is logged as a warning with id 1 to both logs and shown to the user; the
            ' caller then restores its learned-data backup.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("Label_単価入力 に失敗しました " & vbCrLf & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' With no selection, -1 is passed as the row; otherwise the selected item's 1-based 行 becomes
    ''' a list index, so 行 3 gives 2.
    ''' </summary>
    Private Sub dgrTikanMeisai_DoubleClick(sender As Object, e As EventArgs)
        Dim oH2_ViewModelClass As New H2_ViewModelClass

        Dim wk_int明細行 As Integer = 0

        If dgrTikanMeisai.SelectedIndex = -1 Then
            wk_int明細行 = -1
            '明細選ばれない場合
        Else
            wk_int明細行 = dgrTikanMeisai.Items(dgrTikanMeisai.SelectedIndex).行 - 1
        End If

        ' Chikan_Jiko can change _resultMode; only "chikan" afterwards closes the window, while
        ' gintGamenNo is set to 3 either way.
        _resultMode = "置換ボタン"
        oH2_ViewModelClass.Chikan_Jiko(_lstTankahyoMeisai, _lstJyoken, wk_int明細行, TabControl1.SelectedIndex, _lstKisoTanka, _resultMode, _dic設定, _lstJyokenMeisai, "", "", "", "")

        gintGamenNo = 3

        If _resultMode = "chikan" Then
            Call Close_Jiko()
        End If
    End Sub
    ''' <summary>
    ''' コントロール設定をXMLファイルで保存します。
    ''' </summary>
    Private Sub ControlConfigSave()

        Try

            ' Nothing is saved until _ControlConfigLoadComplete is True.
            If Me._ControlConfigLoadComplete = True Then
                Dim WindowName As String
                Dim campanyName As String = String.Empty

                ' The window's Name keys the stored settings; when Name is empty, the type name is
                ' used instead.
                If String.IsNullOrEmpty(Me.Name) Then
                    WindowName = Me.GetType().Name
                Else
                    WindowName = Me.Name
                End If

                Dim config As New skClasses.WPF.Gakusyu.ControlConfigManager
                config.Initialize(WindowName, campanyName, Me._GakusyuSaveDirectoryPath)
                ' The window and the four grids go through ConfigAdd, the three checkboxes through
                ' ConfigUpdate, and campanyName stays empty for every call.
                config.ConfigAdd(WindowName, campanyName, Me)
                config.ConfigAdd(WindowName, campanyName, dgrHyodai)
                config.ConfigAdd(WindowName, campanyName, dgrMeisai)
                config.ConfigAdd(WindowName, campanyName, dgrKeisanMeisai)
                config.ConfigAdd(WindowName, campanyName, dgrTikanMeisai)

                config.ConfigUpdate(WindowName, campanyName, CheckBox_計算式出力)
                config.ConfigUpdate(WindowName, campanyName, CheckBox_条件出力)
                config.ConfigUpdate(WindowName, campanyName, CheckBox_印刷タブ表示幅)


                'バージョン情報
                config.SetConfigDataValue(WindowName, campanyName, "バージョン情報", "学習データ", Me._GakusyuDataVersion)
                ' Saves to the same _GakusyuSaveDirectoryPath given to Initialize, after the 学習データ
                ' version value has been set.
                config.Save(WindowName, campanyName, Me._GakusyuSaveDirectoryPath)
            End If
        Catch ex As Exception
            ' The full ex.ToString is written through the App_Properties loggers, and nothing is
            ' shown to the user.
            Me.App_Properties.myEventlog.WriteEntry(ex.ToString, EventLogEntryType.Warning, 1)
            Me.App_Properties.myFileLog.Append(ex.ToString, EventLogEntryType.Warning, 1)
        End Try

    End Sub

End Class
