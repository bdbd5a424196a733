' This code drives a WPF condition-selection window. VB6jyoken walks the newly entered rows in the
' shared dictionary gdicT040 and compares each row's base code with the T010 entries, or T055
' entries in H2 mode, in gdicT010. A match against a new table copies fields into the row and
' records it in gdicJyokenKakutei, while a match against an existing table either opens the detail
' view or disables the OK and 特単 buttons. When nothing blocks, the composition ratios typed on the
' form are checked against the table. Shinki_Jyoken and Henko_Jyoken fill the condition grid
' dgrJyoken for the new and changed cases.
Imports System.Data.SqlClient
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF.Controls
Imports H2Classes.Model
Imports H2Classes.ViewModel

Partial Public Class H2_JyokeSentaku
    Inherits System.Windows.Window

    Private Sub VB6jyoken()
        Dim intTAN040row As Integer = 0
        Dim vm As H2_ViewModelClass
        ' The loop walks this copy because it assigns entries of gdicT040, and changing a
        ' dictionary while enumerating it would throw.
        Dim dicT040scr As New Dictionary(Of String, String)
        vm = New H2_ViewModelClass
        Dim intSyurui As Integer '新規入力行の頭に添える名称のKEY用に取得する、新規入力行のカウント（０から:行)

        For Each item In gdicT040
            dicT040scr.Add(item.Key, item.Value)
        Next

        ' This is declared outside the row loop and reset for each row that reaches the check, so
        ' only the row that sets it is skipped.
        Dim blnNissuMimanSpKubunExist As Boolean = False

        For Each item02 In dicT040scr

            ' The number after the first underscore in the key; a key ending in "_2" gives 2. Row
            ' 0 fails the intSyurui > 0 test below and is never matched.
            intSyurui = CInt(Split(item02.Key, "_")(1))

            Dim strT040sonota = item02.Value
            ' A "chikan" marker forces I000=1 into the shared entry and is then removed, so it
            ' applies once. strT040sonota carries the updated text while item02.Value still holds
            ' the snapshot.
            If gdicGakusyu.ContainsKey(item02.Key & "chikan") Then
                gdicT040(item02.Key) = skData.PrmSet(item02.Value, "I000=1", vbTab)
                strT040sonota = gdicT040(item02.Key)
                gdicGakusyu.Remove(item02.Key & "chikan")
            End If

            If ((intSyurui > 0) And (skData.PrmGet(item02.Value, "A006", vbTab) = "B") And (skData.PrmGet(strT040sonota, "I000", vbTab) = "1")) Then
                '１日未満補正を自動設定する機能使用フラグが'する'　かつ　１日未満補正条件が存在し、単価データも存在する場合、
                'もし、追加された新規入力行にSP区分の１日未満の表記が存在する場合は、I000で母体か新規かを判定しないで領域１の値をセットする。 2022/08/03
                If (_dic設定("１日未満補正自動設定機能使用フラグ").contains("する") = True) Then
                    ' spKubun is read from the parameter string nested inside the M900 value.
                    Dim strT040SpKubun As String = skData.PrmGet(skData.PrmGet(strT040sonota, "M900", vbTab), "spKubun")
                    blnNissuMimanSpKubunExist = False
                    ' Only the first detail row titled １日未満補正 decides, which is why Exit For
                    ' follows the Select. For example, with "材料費のみ", an spKubun of "K1" sets the
                    ' flag and skips the row, while "Z1" keeps it.
                    For Each item In _lstJyokenMeisai
                        If item.タイトル = "１日未満補正" Then
                            Select Case item.選択条件
                                Case "材料費のみ"
                                    If Not strT040SpKubun.StartsWith("Z") Then
                                        blnNissuMimanSpKubunExist = True
                                    End If
                                Case "機械費、労務費のみ"
                                    If strT040SpKubun.StartsWith("Z") Then
                                        blnNissuMimanSpKubunExist = True
                                    End If
                            End Select
                            Exit For

                        End If

                    Next

                    If blnNissuMimanSpKubunExist = True Then
                        Continue For
                    End If
                End If


                '新規入力行として読み込んだレコードが条件品区で始まっていて、単価データの中にその条件品区を始まりとするＴ010データがある場合
                For Each item01 In gdicT010
                    Dim keySplit() = Split(item01.Key, "_")
                    'item01: Key:"T010_2", value:"条件品区データ"
                    If (keySplit(0) = "T010") OrElse (gblnH2Mode AndAlso
         item01.Key.ToString.StartsWith("T055")) Then   'H2対応
                        ' The two rows match when MakeKisoCode gives the same base code for both.
                        Dim str基準単価1 = vm.MakeKisoCode(item02.Value)
                        Dim str基準単価2 = vm.MakeKisoCode(item01.Value)

                        If str基準単価1 = str基準単価2 Then

                            ' I000 = 0 on the T010 entry means a new table. C011 and A012 are
                            ' copied into the current text of the shared row, not the snapshot, so
                            ' an earlier I000=1 change is overwritten only by the I000=2 set here.
                            If CDbl(skData.PrmGet(item01.Value, "I000", vbTab)) = 0 Then        '新規単価表の場合

                                gdicT040(item02.Key) = skData.PrmSet(gdicT040(item02.Key), "C011=" & skData.PrmGet(item01.Value, "C011", vbTab), vbTab)
                                gdicT040(item02.Key) = skData.PrmSet(gdicT040(item02.Key), "A012=" & skData.PrmGet(item01.Value, "A012", vbTab), vbTab)
                                gdicT040(item02.Key) = skData.PrmSet(gdicT040(item02.Key), "I000=" & "2", vbTab)

                                ' gdicJyokenKakutei is keyed by base code, so a later row with the
                                ' same code replaces the earlier entry.
                                If Not gdicJyokenKakutei.ContainsKey(str基準単価1) Then        '条件確定テーブルにもデータを作成して、入力された条件品区を登録
                                    gdicJyokenKakutei.Add(str基準単価1, item02.Value)
                                Else
                                    gdicJyokenKakutei.Item(str基準単価1) = item02.Value
                                End If
                            Else
                                ' When the flag is 1, the detail view opens for this row number
                                ' and the Sub returns, leaving the buttons and ratio check
                                ' untouched.
                                If _dic設定("子単価表自動詳細機能使用フラグ") = 1 Then
                                    dgrMeisaiDoubleClick(intSyurui.ToString)
                                    Return


                                Else
                                    intTAN040row = 1
                                    ' Jumping to loop_end drops the remaining T010 entries for
                                    ' this row only; the next row is still processed.
                                    GoTo loop_end
                                End If
                            End If
                        End If
                    End If
                Next item01
            End If
loop_end:
        Next item02

        ' A single blocking row is enough to disable both buttons.
        If intTAN040row = 1 Then

            ' Focusing tab 0 can change the selected tab, so the index is saved here and restored
            ' afterwards.
            Dim swkCount As Integer = TabControl1.SelectedIndex

            '条件設定のフォーカスを取得
            TabControl1.Items(0).focus()

            btnOK.Background = New SolidColorBrush(Colors.LightGray)
            btnOK.BorderBrush = Nothing
            btnTokutan.Background = New SolidColorBrush(Colors.LightGray)
            btnTokutan.BorderBrush = Nothing
            btnOK.IsEnabled = False
            ' The timestamp is written to the trace so the order of button-state changes can be
            ' followed.
            Trace.WriteLine(DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & " OK2 " & btnOK.IsEnabled.ToString)
            btnTokutan.IsEnabled = False

            TabControl1.SelectedIndex = swkCount

        Else
            btnOK.Background = New SolidColorBrush(Colors.LightYellow)
            btnOK.BorderBrush = New SolidColorBrush(Colors.Gray)
            btnTokutan.Background = New SolidColorBrush(Colors.LightYellow)
            btnTokutan.BorderBrush = New SolidColorBrush(Colors.Gray)
            btnOK.IsEnabled = True
            btnTokutan.IsEnabled = True
            Trace.WriteLine(DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & " OK" & btnOK.IsEnabled.ToString)

            btnOK.Focus()

            '構成比チェック
            If _dic設定("構成比から条件を特定する機能使用フラグ") = "1" Then

                Dim 単価表機械構成比 As Decimal = 0
                Dim 単価表労務構成比 As Decimal = 0
                Dim 単価表材料構成比 As Decimal = 0
                Dim 単価表市場単価構成比 As Decimal = 0
                Dim vm構成比 As New H2_ViewModelClass

                ' The four variables are passed in and compared afterwards as the ratios from
                ' _lstTankahyoHensu.
                vm構成比.set_構成比_FromTankahyou_Meisai(_lstTankahyoHensu, 単価表機械構成比, 単価表労務構成比, 単価表材料構成比, 単価表市場単価構成比)

                Dim rtn_flg As Boolean = True

                ' A box mismatches when it is blank or non-numeric while the table ratio is
                ' nonzero, or when it is numeric and differs. Examples: blank with ratio 0 passes,
                ' "30" with 30 passes, "30" with 25 fails.
                If (Not IsNumeric(TextBox_機械構成比.Text) And (単価表機械構成比 <> 0)) _
                    Or (IsNumeric(TextBox_機械構成比.Text) AndAlso (CDec(TextBox_機械構成比.Text) <> 単価表機械構成比)) Then

                    rtn_flg = False

                End If
                If (Not IsNumeric(TextBox_労務構成比.Text) And (単価表労務構成比 <> 0)) _
                    Or (IsNumeric(TextBox_労務構成比.Text) AndAlso (CDec(TextBox_労務構成比.Text) <> 単価表労務構成比)) Then

                    rtn_flg = False

                End If

                If (Not IsNumeric(TextBox_材料構成比.Text) And (単価表材料構成比 <> 0)) _
                    Or (IsNumeric(TextBox_材料構成比.Text) AndAlso (CDec(TextBox_材料構成比.Text) <> 単価表材料構成比)) Then

                    rtn_flg = False

                End If

                If (Not IsNumeric(TextBox_市場単価構成比.Text) And (単価表市場単価構成比 <> 0)) _
                    Or (IsNumeric(TextBox_市場単価構成比.Text) AndAlso (CDec(TextBox_市場単価構成比.Text) <> 単価表市場単価構成比)) Then

                    rtn_flg = False

                End If

                ' When all four boxes are non-numeric, this message wins over rtn_flg and the Sub
                ' ends.
                If (Not IsNumeric(TextBox_機械構成比.Text) And Not IsNumeric(TextBox_労務構成比.Text) And Not IsNumeric(TextBox_材料構成比.Text) And Not IsNumeric(TextBox_市場単価構成比.Text)) Then
                    TextBlock_構成比チェック.Text = "発注図書と積算結果の構成比照合による判定をしません。"
                    Exit Sub
                End If


                If rtn_flg = False Then

                    TextBlock_構成比チェック.Text = "発注図書の基準構成比と積算結果の構成比が異なります。条件選択や単価表の選択間違いがないか確認してください。"

                Else


                    TextBlock_構成比チェック.Text = ""

                End If

            End If

        End If

    End Sub

    Private Sub TabContorol_Disp()
        ' The list tab is disabled only when the first condition row has no title, conditions
        ' exist, and the 一覧 setting is blank.
        If _lstJyokenMeisai(0).タイトル = "" AndAlso _lstJyoken.Count > 0 Then
            If Trim(_dic設定("一覧")) = "" Then
                ' The string "False" converts to the Boolean False on assignment.
                TabControl1.Items(1).IsEnabled = "False"
            End If
        End If
    End Sub

    ''' <summary>
    ''' The parameter is Object, so Clear and Add are late-bound on whatever list is passed in.
    ''' </summary>
    Private Sub Shinki_Jyoken(ByVal lstJyokenMeisai As Object)


        lstJyokenMeisai.Clear()
        Dim vm As New H2_ViewModelClass

        ' Filter mode 0 is used here, where Henko_Jyoken uses 10.
        _lstJyoken = vm.Jyoken_Shiborikomi(0, _strJyoken, H2_SP_Yobidashi.glstsp_Keisu, lstJyokenMeisai, _dic設定)
        Dim strJyokenName As String = vm.get_JyokenName(0, _lstJyoken, lstJyokenMeisai)
        ' With one condition, or an unnamed first condition, values are computed for the 新規 case
        ' and the grid gets _intMaxRow_Jyoken blank collapsed rows plus the 新規入力 column.
        If _lstJyoken.Count = 1 Or _lstJyoken(0).J1_name = "" Then

            vm.HensuCal("新規", _strHacyusya, _lstJyoken, _lstTankahyoHyodai, _lstTankahyoMeisai, _lstTankahyoShiki, _lstTankahyoHensu, _lstKisoTanka, _lstJyokenMeisai, _IsEnableItiranSentakuGakysyu, _strJyoken, _intMaxRow_Jyoken, _dicSelectedJoken, _dicHosei, _dicShiki_Hosei_Moji, _dicAtaiKijyun, _dicAtaiTiku, _dic設定, gdic発注者別_基準単価)

            For i = 0 To _intMaxRow_Jyoken - 1
                lstJyokenMeisai.Add(New Jyoken_Meisai(i, "", "", "", "", "", "Collapsed", "", ""))
            Next

            '名称最左列に「新規入力」を追加する処理
            vm.Jyoken_割増条件追加(-1, _lstJyokenMeisai, _lstTankahyoMeisai, _lstTankahyoHyodai, _dic設定, gstr条件_発注者)

            ' The correction decision from hosei_Hantei then adjusts the correction columns.
            Dim strJyoukenWork = vm.hosei_Hantei(_lstJyokenMeisai, _lstTankahyoMeisai, _dic設定, _strHacyusya)

            hoseiretu_Cyousei(strJyoukenWork, _dic設定)

        Else
            ' Otherwise row 0 shows the condition name and rows 1 to _intMaxRow_Jyoken-1 stay
            ' collapsed, giving the same total row count.
            lstJyokenMeisai.Add(New Jyoken_Meisai(0, strJyokenName, "", "", "", "", "Visible", "", ""))
            For i = 1 To _intMaxRow_Jyoken - 1
                '「新規入力」以外の行
                lstJyokenMeisai.Add(New Jyoken_Meisai(i, "", "", "", "", "", "Collapsed", "", ""))
            Next
        End If
        dgrJyoken.ItemsSource = lstJyokenMeisai

    End Sub

    Private Sub Henko_Jyoken()

        Try
            Dim vm As New H2_ViewModelClass
            ' When gdict423 has entries the grid rows are rebuilt by Jyoken_set; otherwise they
            ' are rebuilt from a mode-10 filter using the same visible-first-row layout as
            ' Shinki_Jyoken.
            If gdict423.Count > 0 Then
                vm.Jyoken_set(_lstJyokenMeisai, _intMaxRow_Jyoken, _intMaxRow_Jyoken, _strJyoken, _lstJyoken, _lstTankahyoMeisai, _lstTankahyoHyodai, _lstKisoTanka, _dic設定, gstr条件_発注者)
            Else
                _lstJyokenMeisai.Clear()

                _lstJyoken = vm.Jyoken_Shiborikomi(10, _strJyoken, H2_SP_Yobidashi.glstsp_Keisu, _lstJyokenMeisai, _dic設定)

                Dim strJyokenName As String = vm.get_JyokenName(0, _lstJyoken, _lstJyokenMeisai)
                _lstJyokenMeisai.Add(New Jyoken_Meisai(0, strJyokenName, "", "", "", "", "Visible", "", ""))
                For i = 1 To _intMaxRow_Jyoken - 1
                    _lstJyokenMeisai.Add(New Jyoken_Meisai(i, "", "", "", "", "", "Collapsed", "", ""))
                Next

            End If

            ' Titles are set on whichever rows were built before the grid is rebound.
            vm.jyokenItiranTitle(_lstJyoken, _lstJyokenMeisai, _lstKisoTanka, _lstTankahyoMeisai, _dic設定)
            dgrJyoken.ItemsSource = _lstJyokenMeisai

        Catch ex As Exception
            ' エイベントログに書き込む
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, CInt(1), Nothing, Nothing, Nothing)
            ' The exception is logged as a warning with event id 1 and not rethrown, so the grid
            ' keeps its previous state.
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, CInt(1))

        End Try

    End Sub

    Private Sub Group(lstJyoken As List(Of JyokenClass), intNo As Integer)
        Dim dicshu_u As New Dictionary(Of String, String)

        ' Only intNo 1 adds entries. The first C_code_branch seen for each J1_data is kept and
        ' later duplicates are ignored.
        For Each jyokenrecc In lstJyoken
            Select Case intNo
                Case 1
                    If Not dicshu_u.ContainsKey(jyokenrecc.J1_data) Then
                        dicshu_u.Add(jyokenrecc.J1_data, jyokenrecc.C_code_branch)
                    End If
            End Select

        Next

    End Sub


End Class
