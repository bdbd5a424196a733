' Checks the unit-price rows of the condition-selection window against their base prices and fills
' in detailed conditions. The two checks return True in 再計算 mode. When 自動積み上げ is する, a failing
' check sets _resultMode or gstr失敗理由 and disables btnOK instead of showing a message box.
' Condition values are passed around as delimited strings: "[,]" separates fields, "[_]" ends a
' child value, and "[イコール]" and "[改行]" join title/choice pairs. Close_Jiko sets aside gdict421 and
' gdicGakusyu before 割増_損耗費引継ぎ_準備, assigns them back afterwards, and copies numeric 直接単価入力 values
' into gdicT040 before the window closes.
Imports System.Windows
Imports System.Windows.Input
Imports System.Drawing
Imports System.Windows.Controls
''' <summary>
''' H2_JyokeSentaku.xaml の相互作用ロジック
''' </summary>
Partial Public Class H2_JyokeSentaku
    Inherits System.Windows.Window

    '[2020/11/26] 追加（条件再設定時の使用個所）　↓↓↓
    '[2020/11/26] 追加（条件再設定時の使用個所）　↑↑↑
    ''' <summary>
    ''' Keys such as 自動積み上げ and 適用基準単価 are read with the indexer. A missing key throws, and the
    ''' checks then return False.
    ''' </summary>

#Region "単価表明細_単位チェック"
    ''' <summary>
    ''' Returns True whenever the loop finishes, even if warnings were raised. It returns False only
    ''' when an exception is caught, for example when _lstJyokenMeisai has fewer than two entries
    ''' and index 1 is read. Each row goes to exactly one of three branches: 歩車道境界ブロック, 鉄筋コンクリート台付管,
    ''' or a general comparison against the SPKijyun_単位 unit.
    ''' </summary>
    Private Function 単価表明細_単位チェック(lstTankahyoMeisai As List(Of Tankahyou_Meisai)) As Boolean

        If gstrMode = "再計算" Then
            Return True
        End If

        Dim blnret As Boolean = False

        Try
            Dim strLog As String = ""                               ''((タイトルも警告ログ表示メッセージも))
            Dim strエラーログ As String                             ''単位不一致エラー
            Dim strKijyun_単位 As String                            ''基準書の単位
            Dim str換算単位 As String                               ''基準書の単位換算した単価の単位
            Dim strKisokakaku As String
            Dim myViewModel As New H2_ViewModelClass
            Dim ViewModel_Kensaku As H2Classes.ViewModel.ViewModel_Kensaku = Nothing

            For Each row As Tankahyou_Meisai In lstTankahyoMeisai
                ' Reset for every row, so an auto-mode suppression on one row does not hide the
                ' message for the next row.
                blnret = False
                Dim strKisotanka_tani As String = ""
                Dim strKisoCode As String = ""
                Dim lstKiso = myViewModel.KisoKensaku(row.A001, _lstKisoTanka, strKisoCode, _dic設定)
                ' The base-price unit is only known when the lookup finds exactly one match. With
                ' zero or several matches, the unit shown in the message stays empty.
                If lstKiso.Count = 1 Then
                    strKisotanka_tani = lstKiso.First.単位
                End If
                ' The M013 value with single quotes removed and trimmed is what the unit
                ' comparisons below test.
                strKisokakaku = skData.skReplace(row.M013, "'", "").Trim
                If myViewModel.歩車道境界ブロック_判定(gstr単価表コード, _lstJyokenMeisai) AndAlso
                   skData.PrmGet(row.M900, "SPkubun") = "Z1" AndAlso
                   _lstJyokenMeisai(1).選択条件.StartsWith("各種") Then
                    ' AndAlso binds tighter than OrElse, so this reads as (not 個/本/枚 and not the
                    ' Osaka variant) OrElse (Osaka variant and not m/ｍ). For example, a value of 個
                    ' without the Osaka variant raises no warning, while 個 with the Osaka variant
                    ' does.
                    If strKisokakaku <> "個" AndAlso strKisokakaku <> "本" AndAlso strKisokakaku <> "枚" AndAlso Not myViewModel.歩車道境界ブロック各種大阪府 OrElse
                       (myViewModel.歩車道境界ブロック各種大阪府 AndAlso strKisokakaku <> "m" AndAlso strKisokakaku <> "ｍ") Then
                        '=== 20200129 === イメージスタートアップから来ている条件と異なる場合に警告メッセージを表示する
                        TabControl1.SelectedIndex = 0
                        strLog = ""
                        ' These three codes get the short message without the row's code, name,
                        ' spec and unit. Every other code gets the longer message with those row
                        ' details.
                        If row.コード = "D099000000014000000000" OrElse row.コード = "D099000000015000000000" OrElse
                         row.コード = "D099000000016000000000" Then
                            '=== 20200129 ===
                            If myViewModel.歩車道境界ブロック各種大阪府 Then
                                strLog = "歩車道境界ブロック、又は地先境界ブロックの選択されたブロックの条件では、対象の基礎単価の単位が「ｍ｣である必要がありますが、" +
                                    "単位「" + strKisotanka_tani + "」の基礎単価が選択されています。注意してください。"
                                ' strエラーログ only records the expected unit for gstr失敗理由. It is not
                                ' part of the message text.
                                strエラーログ = "ｍ"
                            Else
                                strLog = "歩車道境界ブロック、又は地先境界ブロックの選択されたブロックの条件では、対象の基礎単価の単位が「個｣｢本｣｢枚｣等である必要がありますが、" +
                                    "単位「" + strKisotanka_tani + "」の基礎単価が選択されています。注意してください。"
                                strエラーログ = "個"
                            End If
                            '=== 20200129 ↓↓↓ ===
                        Else
                            If myViewModel.歩車道境界ブロック各種大阪府 Then
                                strLog = "歩車道境界ブロック、又は地先境界ブロックの選択されたブロックの条件では、対象の基礎単価の単位が「ｍ｣である必要がありますが、" +
                                    "単位「" + strKisotanka_tani + "」の基礎単価が選択されています。注意してください。" + vbCrLf + "明細行" +
                                    vbCrLf + "　【ｺｰﾄﾞ】" + row.コード + vbCrLf + "　【名称】" + row.名称 + vbCrLf + "　【規格】" + row.規格 +
                                    vbCrLf + "　【単位】" + row.単位
                                strエラーログ = "ｍ"
                            Else
                                strLog = "歩車道境界ブロック、又は地先境界ブロックの選択されたブロックの条件では、対象の基礎単価の単位が「個｣｢本｣｢枚｣等である必要がありますが、" +
                                    "単位「" + strKisotanka_tani + "」の基礎単価が選択されています。注意してください。" + vbCrLf + "明細行" +
                                    vbCrLf + "　【ｺｰﾄﾞ】" + row.コード + vbCrLf + "　【名称】" + row.名称 + vbCrLf + "　【規格】" + row.規格 +
                                    vbCrLf + "　【単位】" + row.単位
                                strエラーログ = "個"
                            End If
                        End If
                        '=== 20200129 ↑↑↑ ===
                        If _dic設定("自動積み上げ") = "する" AndAlso row.A001.StartsWith("D0W00001") Then
                            ' In auto mode, only rows whose A001 starts with D0W00001 cancel the
                            ' run. Other rows still fall through to the message box.
                            _resultMode = "cancel"
                            gstr失敗理由 = "明細の登録単価の単位が基準書と異なる" + ":基準単位=" + strエラーログ + "/明細単位=" + row.単位
                            btnOK.IsEnabled = False
                            ' Marks the row as handled by the cancel path, so no message box is
                            ' queued for it.
                            blnret = True
                        End If
                        If blnret = False Then
                            ' The message is queued at SystemIdle priority rather than shown
                            ' immediately. The loop and the caller therefore finish first, and
                            ' several rows can queue several boxes.
                            Dispatcher.BeginInvoke(New Action(Of String)(Sub(msg) MessageBox.Show(msg)), Windows.Threading.DispatcherPriority.SystemIdle, strLog)
                        End If
                    End If
                ElseIf myViewModel.鉄筋コンクリート台付管_判定(gstr単価表コード, "") AndAlso
                   skData.PrmGet(row.M900, "SPkubun") = "Z1" AndAlso
                   _lstJyokenMeisai(0).選択条件.Contains("据付") Then
                    ' Here the required unit set is only 個 and 本, and the failure reason always
                    ' reports 個 as the base unit.
                    If strKisokakaku <> "個" AndAlso strKisokakaku <> "本" Then
                        TabControl1.SelectedIndex = 0
                        strLog = "鉄筋コンクリート台付管の条件では、対象の基礎単価の単位が「個｣｢本」等である必要がありますが、" +
                            "単位「" + strKisotanka_tani + "」の基礎単価が選択されています。注意してください。" + vbCrLf + "明細行" +
                            vbCrLf + "　【ｺｰﾄﾞ】" + row.コード + vbCrLf + "　【名称】" + row.名称 + vbCrLf + "　【規格】" + row.規格 +
                            vbCrLf + "　【単位】" + row.単位
                        If _dic設定("自動積み上げ") = "する" AndAlso row.A001.StartsWith("D0W00001") Then
                            _resultMode = "cancel"
                            gstr失敗理由 = "明細の登録単価の単位が基準書と異なる" + ":基準単位=個" + "/明細単位=" + row.単位
                            btnOK.IsEnabled = False
                            blnret = True
                        End If
                        If blnret = False Then
                            Dispatcher.BeginInvoke(New Action(Of String)(Sub(msg) MessageBox.Show(msg)), Windows.Threading.DispatcherPriority.SystemIdle, strLog)
                        End If
                    End If
                Else
                    ' Units are compared after StrConv to full width and Trim, so half-width m and
                    ' full-width ｍ count as equal.
                    strKijyun_単位 = skData.PrmGet(row.M900, "SPKijyun_単位")   ''基準書から取り込んだ単価の単位
                    str換算単位 = skData.PrmGet(row.M900, "換算単位")           ''基準書の単位換算した単価の単位
                    ' Rows whose SPkubun contains Xr are skipped by the unit comparison.
                    If skData.PrmGet(row.M900, "SPkubun").Contains("Xr") = False AndAlso
                        StrConv(strKijyun_単位, VbStrConv.Wide).Trim <> StrConv(row.単位, VbStrConv.Wide).Trim Then
                        ' When the setting is 長崎県 and the converted unit (換算単位) is non-blank and
                        ' matches the row's unit, no warning is raised. In every other case a unit
                        ' mismatch warns.
                        If _dic設定("適用基準単価") <> "長崎県" OrElse String.IsNullOrWhiteSpace(str換算単位) OrElse StrConv(str換算単位, VbStrConv.Wide).Trim <> StrConv(row.単位, VbStrConv.Wide).Trim Then
                            TabControl1.SelectedIndex = 0
                            strLog = "基準書" + vbCrLf + "　【単位】" + strKijyun_単位 + vbCrLf + "明細行" +
                                vbCrLf + "　【ｺｰﾄﾞ】" + row.コード + vbCrLf + "　【名称】" + row.名称 + vbCrLf + "　【規格】" + row.規格 +
                                vbCrLf + "　【単位】" + row.単位 + vbCrLf +
                                vbCrLf + "明細に計上される単位が基準書と異なるため、単価の変更が必要です。" + vbCrLf +
                                "明細タブを選択し、単価項目をダブルクリックして、基準書単位の単価に変更してください。"
                            If _dic設定("自動積み上げ") = "する" AndAlso row.A001.StartsWith("D0W00001") Then
                                ' The search model is created once and reused across rows.
                                If ViewModel_Kensaku Is Nothing Then
                                    ViewModel_Kensaku = New H2Classes.ViewModel.ViewModel_Kensaku
                                End If
                                ' Set before the 単位チェック call, so in auto mode the message box is
                                ' suppressed even when 単位チェック accepts the pair. Only a failing
                                ' 単位チェック cancels.
                                blnret = True
                                If Not ViewModel_Kensaku.単位チェック(strKijyun_単位, row.単位) Then
                                    _resultMode = "cancel"
                                    gstr失敗理由 = "明細の登録単価の単位が基準書と異なる" + ":基準単位=" + strKijyun_単位 + "/明細単位=" + row.単位
                                    btnOK.IsEnabled = False
                                End If
                            End If
                            If blnret = False Then
                                Dispatcher.BeginInvoke(New Action(Of String)(Sub(msg) MessageBox.Show(msg)), Windows.Threading.DispatcherPriority.SystemIdle, strLog)
                            End If
                        End If
                    End If
                End If
            Next

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        Finally
        End Try
    End Function
#End Region

#Region "単価表明細_登録単価チェック"
    ''' <summary>
    ''' Every non-blank entry in gdic登録単価 must appear in the rows. A row matches either by the code
    ''' of the first base-price lookup hit or by an A001 equal to the key. With an empty row list,
    ''' every non-blank entry is reported as unmatched.
    ''' </summary>
    Private Function 単価表明細_登録単価チェック(lstTankahyoMeisai As List(Of Tankahyou_Meisai)) As Boolean

        If gstrMode = "再計算" Then
            Return True
        End If
        Try
            Dim msg As String = ""
            Dim myViewModel As New H2_ViewModelClass
            Dim blnFound As Boolean = False
            For Each KeyValue In gdic登録単価
                If String.IsNullOrWhiteSpace(KeyValue.Value) = False Then
                    blnFound = False
                    For Each row As Tankahyou_Meisai In lstTankahyoMeisai
                        Dim lstKiso = myViewModel.KisoKensaku(KeyValue.Key, glstKisotanka, "", _dic設定)
                        ' The lookup result depends only on the key, so every row is compared with
                        ' the same first-hit code.
                        If lstKiso.Count > 0 AndAlso row.コード = lstKiso.First.コード Then
                            blnFound = True
                            Exit For
                        End If
                        If row.A001 = KeyValue.Key Then
                            blnFound = True
                            Exit For
                        End If
                    Next
                    If blnFound = False Then
                        Dim lstKiso = myViewModel.KisoKensaku(KeyValue.Key, glstKisotanka, "", _dic設定)
                        ' An unmatched key is added to the message only when its lookup returns
                        ' exactly one hit. Keys with zero or several hits are silently left out.
                        If IsNothing(lstKiso) = False AndAlso lstKiso.Count = 1 Then
                            msg += vbCrLf + "【コード】" + lstKiso.First.コード + "【名称】" + lstKiso.First.名称 + "【規格】" + lstKiso.First.規格 + "【単位】" + lstKiso.First.単位 + "【単価】" + CStr(lstKiso.First.比較単価)
                        End If
                    End If
                End If
            Next
            If String.IsNullOrWhiteSpace(msg) = False Then
                TabControl1.SelectedIndex = 0
                ' This check reads gdic設定, whereas the unit check reads _dic設定.
                If gdic設定("自動積み上げ") = "する" Then
                    gstr失敗理由 = "登録単価が明細に計上されていません。"
                    ' In auto mode the method still returns True, recording the reason and
                    ' disabling btnOK. The interactive path instead returns False after the
                    ' message box.
                    btnOK.IsEnabled = False
                Else
                    MessageBox.Show("以下の登録単価が明細に計上されていません。" + vbCrLf + msg + vbCrLf + vbCrLf +
                            "明細行を選択して、「登録単価へ置換」ボタンで書き換えてください。", "登録単価未計上の確認", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    Return False
                End If
            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try

    End Function

#End Region

#Region "次の条件詳細Getの設定表示取得"
    ''' <summary>
    ''' strGakusyuvalue is ByRef and doubles as the result. It becomes empty when the detail must be
    ''' shown to the user, or becomes the applied 選択条件 when it can be set automatically. The return
    ''' value only reports whether an exception occurred.
    ''' </summary>
    Private Function JyokenNext_SyosaiGet(ByRef strGakusyuvalue As String, intGyo_Jyoken As Integer, _
                                          intGyo_Jyoken_Hosei As Integer, _
                                          lst As List(Of ListClass), strPDF条件_Work As String, _
                                          ByRef dic設定 As Dictionary(Of String, Object)) As Boolean
        Try
            Dim lstJyokenMeisaiDummy As List(Of ListClass) = New List(Of ListClass)
            Dim myViewModel As New H2_ViewModelClass
            Dim strArray As String() = Split(strGakusyuvalue, "[,]")
            ' Needs at least six "[,]"-separated fields. The fifth field (index 4) is the key
            ' passed on to build the detail combo list.
            If strArray.Count > 5 Then
                Dim rcd As String = strArray(4)
                If String.IsNullOrWhiteSpace(rcd) Then
                    ' A blank fifth field leaves the value and the condition list untouched.
                    Return True
                End If
                myViewModel.詳細な指定_ComboBoxList(intGyo_Jyoken, lstJyokenMeisaiDummy, rcd, strGakusyuvalue, _lstJyokenMeisai(intGyo_Jyoken).タイトル, _lstTankahyoMeisai, _dic設定, _lstKisoTanka)
                Dim str条件Class As String = ""
                Dim strPDF条件 As String = ""
                str条件Class = myViewModel.DispItiran_Hantei_詳細(str条件Class, strPDF条件, lstJyokenMeisaiDummy, _lstJyokenMeisai, intGyo_Jyoken, _dic設定, _lstKisoTanka, strGakusyuvalue)
                If str条件Class = "表示する" Then
                    strGakusyuvalue = ""
                ElseIf str条件Class = "表示しない" Then
                    _lstJyokenMeisai(intGyo_Jyoken).選択条件 = strGakusyuvalue
                    ' Defaults to the first combo entry. An empty dummy list throws here and the
                    ' method returns False.
                    Dim コンボボックスの定義 As String = lstJyokenMeisaiDummy(0).Name
                    Dim コンボボックスの値 As String = lstJyokenMeisaiDummy(0).Disp
                    ' When the row's 備考 holds a numeric 直接単価入力, the first combo entry whose Disp
                    ' contains 直接単価入力 is chosen instead of the first entry.
                    If IsNumeric(skData.PrmGet(_lstJyokenMeisai(intGyo_Jyoken).備考, "直接単価入力")) Then
                        For Each line In lstJyokenMeisaiDummy
                            If line.Disp.Contains("直接単価入力") Then
                                コンボボックスの定義 = line.Name
                                コンボボックスの値 = line.Disp
                                Exit For
                            End If
                        Next
                    End If
                    myViewModel.ComboBox_詳細な指定Sub(_lstJyokenMeisai, _lstTankahyoMeisai,
                                                       コンボボックスの定義, コンボボックスの値,
                                                       intGyo_Jyoken,
                                                       _int条件再設定F,
                                                       _dic設定, True, _lstKisoTanka)
                    ' Read back after ComboBox_詳細な指定Sub, so the caller gets the condition as that
                    ' call left it.
                    strGakusyuvalue = _lstJyokenMeisai(intGyo_Jyoken).選択条件
                ElseIf str条件Class = "何もしない" Then

                End If
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        Finally
        End Try
    End Function
#End Region

#Region "自己閉じる"
    ''' <summary>
    ''' The gdict421 and gdicGakusyu values taken before 割増_損耗費引継ぎ_準備 are assigned back to the
    ''' globals at the end. Any exception is caught and discarded, leaving the window open.
    ''' </summary>
    Private Sub Close_Jiko()
        Try

            Dim myViewModel As New H2_ViewModelClass
            Dim dic111 As New Dictionary(Of String, String)
            Dim dicT040 As New Dictionary(Of String, String)
            Dim dicGakusyu As New Dictionary(Of String, String)
            Dim dic As New SkClasses.Common.Dictionary
            dic.dicCopy(dic111, gdict421)
            dic.dicCopy(dicGakusyu, gdicGakusyu)
            割増_損耗費引継ぎ_準備("")
            ' A gintautotan of -2 is reset to 0 and turns the close into a cancel. The normal path
            ' below, including the assignments back to gdict421 and gdicGakusyu, is then skipped.
            If gintautotan = -2 Then
                gintautotan = 0
                btnCancel_sub("cancel")
                Exit Sub
            End If
            dic.dicCopy(dicT040, gdicT040)
            ' The loop enumerates the separate dicT040 while writing into gdicT040. Changing a
            ' Dictionary while enumerating that same Dictionary would throw.
            For Each Item As KeyValuePair(Of String, String) In dicT040
                For Each ItemGakusyu As KeyValuePair(Of String, String) In dicGakusyu
                    ' A learned key matches a T040 entry when the key, without its first three
                    ' bytes, equals the entry's tab-separated A001 field.
                    If myViewModel.コード_先頭3バイト削除(ItemGakusyu.Key) = skData.PrmGet(Item.Value, "A001", vbTab) Then
                        If IsNumeric(skData.PrmGet(ItemGakusyu.Value, "直接単価入力")) Then
                            Dim TMPstr = gdicT040(Item.Key)
                            Dim stri = skData.PrmGet(TMPstr, "M900", vbTab)
                            ' Sets spTanka=直接単価入力 inside M900, and writes the same numeric value
                            ' into both M014 and C011.
                            stri = skData.PrmSet(stri, "spTanka=直接単価入力")
                            TMPstr = skData.PrmSet(TMPstr, "M014=" + skData.PrmGet(ItemGakusyu.Value, "直接単価入力"), vbTab)
                            TMPstr = skData.PrmSet(TMPstr, "C011=" + skData.PrmGet(ItemGakusyu.Value, "直接単価入力"), vbTab)
                            TMPstr = skData.PrmSet(TMPstr, "M900=" + stri, vbTab)
                            gdicT040(Item.Key) = TMPstr
                        End If
                    End If
                Next
            Next
            gdict421 = dic111
            gdicGakusyu = dicGakusyu
            gintGamenNo = 0
            ' _intClose = 1 and gintGamenNo = 0 are set before Close, so the closing logic can
            ' tell this self-close apart.
            _intClose = 1
            Me.Close()
        Catch ex As Exception
            Dim tst = ex.Message
        End Try
    End Sub
#End Region

#Region "次の条件詳細Getの設定表示取得"
    ''' <summary>
    ''' Returns the value carried over for the condition with this title, or "" when there is none.
    ''' Carry-over is off when gintHikitugiJyoken is 0, or when gintgakusyujoken is non-zero and
    ''' gintjyoukensentaku is 2.
    ''' </summary>
    Private Function GetHikitugiJyokenValue_Hosei(lst_ComboBox As List(Of ListClass), SentakuJyokenTitle As String) As String
        Try
            If String.IsNullOrWhiteSpace(SentakuJyokenTitle) = True Then
                Return ""
            End If

            If _dicHikitugiJoken Is Nothing OrElse _dicHikitugiJoken.Count = 0 Then
                Return ""
            End If
            If gintHikitugiJyoken = 0 Then
                Return ""
            End If
            If gintgakusyujoken <> 0 Then
                If gintjyoukensentaku = 2 Then
                    Return ""
                End If
            End If

            For Each item As KeyValuePair(Of String, String) In _dicHikitugiJoken
                ' Titles are compared after LCase and widening. A stored 損料率 key also matches any
                ' title containing 損率補正.
                If StrConv(LCase(item.Key), VbStrConv.Wide) = StrConv(LCase(SentakuJyokenTitle), VbStrConv.Wide) OrElse
                    (item.Key = "損料率" AndAlso StrConv(LCase(SentakuJyokenTitle), VbStrConv.Wide).Contains("損率補正")) Then
                    For Each item_combo In lst_ComboBox
                        ' For a 実数入力 combo, the whole stored value is returned rather than the
                        ' combo name, because it carries the entered number.
                        If item_combo.Name = "実数入力" And item.Value.Contains(item_combo.Name) Then
                            Dim myViewModel As New H2_ViewModelClass
                            If item.Key = "損料率" AndAlso StrConv(LCase(SentakuJyokenTitle), VbStrConv.Wide).Contains("損率補正") Then
                                myViewModel.実数入力判定入力(gdicGakusyu, "損率補正", "損率補正", item_combo.Name)
                            End If
                            Return item.Value
                        End If
                        ' A plain match returns the combo list's own spelling. For example, stored
                        ' "abc" and combo "ABC" both become "ａｂｃ", so "ABC" is returned.
                        If String.IsNullOrWhiteSpace(item.Value) = False AndAlso
                            StrConv(LCase(item.Value), VbStrConv.Wide) =
                            StrConv(LCase(item_combo.Name), VbStrConv.Wide) Then
                            Return item_combo.Name
                        End If
                    Next
                End If
            Next
            Return ""
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return ""
        Finally
        End Try
    End Function
#End Region

#Region "条件Getの設定表示取得"
    ''' <summary>
    ''' Builds "title[イコール]choice" pairs joined by "[改行]". Two conditions A/x and B/y give
    ''' "A[イコール]x[改行]B[イコール]y".
    ''' </summary>
    Public Function GetGakusyuJyokenValue() As String
        Dim sb As New System.Text.StringBuilder
        Try

            sb.Clear()
            If IsNothing(gdicSelectedJoken) = False Then
                gdicSelectedJoken.Clear()
            End If

            For Each Jyoken In _lstJyokenMeisai
                ' The list is read only up to the first blank title. Later entries are ignored.
                If String.IsNullOrWhiteSpace(Jyoken.タイトル) Then
                    Exit For
                End If
                If sb.Length > 0 Then
                    sb.Append("[改行]")
                End If
                sb.Append(Jyoken.タイトル)
                sb.Append("[イコール]")
                sb.Append(Jyoken.選択条件)
                If gintgakusyujoken <> 0 Then
                    If IsNothing(gdicSelectedJoken) = False Then
                        ' Add throws on a repeated title. The catch then returns "", and
                        ' gdicSelectedJoken is left partly filled.
                        gdicSelectedJoken.Add(Jyoken.タイトル, Jyoken.選択条件)
                    End If
                End If
            Next
        Catch ex As Exception
            Return ""
        End Try
        Return sb.ToString
    End Function
#End Region

#Region "条件子Getの設定表示取得"
    ''' <summary>
    ''' Reduces a stored choice to a comparable child value. For example, "×a b[_]c[,]d" becomes "×a
    ''' b[_]c", then "a b[_]c", then "ab[_]c", then "ab", and finally the full-width "ａｂ".
    ''' </summary>
    Private Function GetJyoken子選択値(JyokenData As String) As String

        If JyokenData Is Nothing Then Return ""

        If JyokenData.Contains("[,]") Then
            JyokenData = Split(JyokenData, "[,]")(0)
        End If

        If JyokenData.StartsWith("×") Then
            ' A lone × has nothing after it, so it yields an empty value.
            If JyokenData.Length = 1 Then
                Return ""
            End If
            JyokenData = JyokenData.Substring(1)
        End If

        ' Both full-width and half-width spaces are removed before the "[_]" split.
        JyokenData = skData.skReplace(JyokenData, "　", "")
        JyokenData = skData.skReplace(JyokenData, " ", "")

        JyokenData = Split(JyokenData, "[_]")(0)
        Return StrConv(JyokenData, VbStrConv.Wide)
    End Function
#End Region

    Private Sub Atai_cbx_PreviewKeyDown(sender As Object, e As KeyEventArgs)
        ' Every key is marked handled in the preview phase, so the combo box never acts on
        ' keystrokes itself. _blnEnter records that a key was pressed.
        e.Handled = True
        _blnEnter = True
        ' CurrentCell.Item is an Object, so CbxDisp is resolved late-bound at run time.
        If dgrJyoken.CurrentCell.Item.CbxDisp = "Collapsed" Then
            e.Handled = True
        End If
    End Sub

    Private Sub Atai_cbx_LostFocus(sender As Object, e As RoutedEventArgs)
        ' Clears the condition explanation whenever the value combo box loses focus.
        TextBlock_説明_条件.Text = ""
    End Sub

End Class
