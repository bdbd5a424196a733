' Partial class logic for the H2_JyokeSentaku window that handles clicks on its detail grid and
' buttons. One handler opens an edit dropdown for the selected row's unit through
' H2_ViewModelClass. Another looks up which condition combinations match the entered composition
' ratios. A third lists the string-valued settings. The last shows a grid row's detail text, or
' clears the condition list and restarts condition entry. Option Strict Off matters here:
' late-bound members such as CurrentItem.行 and the text-to-Decimal assignments compile only
' because strict typing is off.
Option Strict Off
Imports System.Data.SqlClient
Imports System.Windows
Imports System.Windows.Controls
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports Hachi = skClasses
Imports SK = SkClasses.Common


Partial Public Class H2_JyokeSentaku
    Inherits Window

#Region " 変数 property 定数 "


#End Region

#Region "メニューロード・・アンドド クローズ 時の動き"
    '--------------------------------------------------------------------------------------
    '	Private Sub Label_単位_MouseDoubleClick(sender, e:)   単位セルのダブルクリック時の処理        
    '
    '			引数 :　なし
    '
    '			戻値 :　なし
    '
    '			機能 :　単位をダブルクリック　ドロップダウンリスト表示
    'INSERT'Tag:2022ADD2:'20221018:ダブルクリックした際に「名称」「規格」「単位」を編集する為のドロップダウンリストを表示する（このソースは6000用からコピペ）
    'INSERT'Tag:2022ADD2:'20221019:ドロップダウン処理パートを別クラスにして、表示中リストの他セルも編集できる様に変更する
    '--------------------------------------------------------------------------------------
    Private Sub Label_単位_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs)
        ' The whole edit path runs only while _blnDoubleClickF is True; otherwise the double click
        ' is ignored.
        If _blnDoubleClickF = True Then
            'HACK ダブルクリックした際にフォーカスがないとエラーになるので、一旦フォーカスをあてる
            Input.Keyboard.Focus(Me.dgrMeisai)
            Try
                'HACK そこそこエラー多いらしい
                If Me.dgrMeisai.IsFocused Then

                    '行選択されている時の動作
                    Dim x As H2_ViewModelClass = New H2_ViewModelClass
                    ' The grid's 行 value is 1-based, so 1 is subtracted to get the 0-based row
                    ' index that the edit call expects.
                    Dim i As Integer = Me.dgrMeisai.CurrentItem.行 - 1
                    Dim j_Name As String = "単位"

                    ' The edit call receives the row index and the shared lists
                    ' (_lstTankahyoMeisai, _lstKisoTanka, _lstJyokenMeisai) and the settings
                    ' dictionary, so it works on the same data the window displays.
                    x.名称_規格_単位_編集(j_Name, i, _lstTankahyoMeisai, _lstKisoTanka, _lstJyokenMeisai, _dic設定)

                    ' The grid is redrawn with Disp_dgr only when j_Name holds "再表示" at this
                    ' point.
                    If j_Name = "再表示" Then
                        Disp_dgr()
                    End If
                End If

            Catch ex As Exception
                ' Failures are logged to the event log and the file log and then shown to the
                ' user, so the window stays open after an error.
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                MessageBox.Show("Label_単位_MouseDoubleClickk に失敗しました " & vbCrLf & ex.Message)
            End Try

        End If

    End Sub

    '--------------------------------------------------------------------------------------
    '	Private Sub Button_検索開始_Click(sender, e:)	構成比のコンボボックスを決定後に押すボタン        
    '
    '			引数 :　なし
    '
    '			戻値 :　なし
    '
    '			機能 :　構成比の条件を満たしている選択条件の組み合わせを探し、
    '               重複している場合は見つかった組み合わせをすべて表示する
    '--------------------------------------------------------------------------------------
    Private Sub Button_検索開始_Click(sender As Object, e As RoutedEventArgs)

        Try
            Dim x As H2_ViewModelClass = New H2_ViewModelClass
            '「不明スリーブ」選択時の構成比(プロパティに保持しておいたらそちらへ)
            Dim kikai_per_不明スリーブ = New Decimal(4508, 0, 0, False, 2)
            ' The Decimal constructor's last argument is the scale, so 4508 with scale 2 is 45.08,
            ' 3542 is 35.42 and 195 with scale 1 is 19.5; these defaults apply only when a text
            ' box below is not numeric.
            Dim roumu_per_不明スリーブ = New Decimal(3542, 0, 0, False, 2)
            Dim zairyou_per_不明スリーブ = New Decimal(195, 0, 0, False, 1)
            Dim shijyou_per_不明スリーブ = New Decimal(0.0)

            ' Each numeric text box overrides its default, with the text converted to Decimal by
            ' an implicit conversion that Option Strict Off allows.
            If IsNumeric(Me.TextBox_機械構成比.Text) Then
                kikai_per_不明スリーブ = Me.TextBox_機械構成比.Text
            End If
            If IsNumeric(Me.TextBox_労務構成比.Text) Then
                roumu_per_不明スリーブ = Me.TextBox_労務構成比.Text
            End If
            If IsNumeric(Me.TextBox_材料構成比.Text) Then
                zairyou_per_不明スリーブ = Me.TextBox_材料構成比.Text
            End If
            If IsNumeric(Me.TextBox_市場単価構成比.Text) Then
                shijyou_per_不明スリーブ = Me.TextBox_市場単価構成比.Text
            End If

            '当てはまる組み合わせ条件を保持する為の配列
            Dim tmpStr(10) As String
            'テーブルに記録されている数字を全て見る
            For Each tmpJyoken As JyokenClass In H2_SP_Yobidashi.glstsp_Keisu.ToList
                Dim kikai_per As Decimal = 0
                Dim roumu_per As Decimal = 0
                Dim zairyou_per As Decimal = 0
                Dim shijyou_per As Decimal = 0
                ' A missing or non-numeric property on a condition record leaves its ratio at 0. A
                ' blank market-price field can therefore still match a target of 0.
                If IsNumeric(x.getlstJyoken_Property("kikai_Percentage", tmpJyoken)) Then
                    kikai_per = x.getlstJyoken_Property("kikai_Percentage", tmpJyoken)
                End If
                If IsNumeric(x.getlstJyoken_Property("Roumu_Percentage", tmpJyoken)) Then
                    roumu_per = x.getlstJyoken_Property("Roumu_Percentage", tmpJyoken)
                End If
                If IsNumeric(x.getlstJyoken_Property("Zairyou_Percentage", tmpJyoken)) Then
                    zairyou_per = x.getlstJyoken_Property("Zairyou_Percentage", tmpJyoken)
                End If
                If IsNumeric(x.getlstJyoken_Property("Shijou_Percentage", tmpJyoken)) Then
                    shijyou_per = x.getlstJyoken_Property("Shijou_Percentage", tmpJyoken)
                End If
                'テーブルの構成比と不明スリーブの構成比が一致した場合に保持しておく
                If kikai_per = kikai_per_不明スリーブ And
                roumu_per = roumu_per_不明スリーブ And
                zairyou_per = zairyou_per_不明スリーブ And
                shijyou_per = shijyou_per_不明スリーブ Then
                    Dim cnt_Name As Integer = 0
                    For i As Integer = 1 To 10
                        ' Only slots 1 to 10 with a non-blank J*_Name are collected, each stored
                        ' as "Name=Data" in the matching tmpStr slot. Element 0 of tmpStr is never
                        ' used.
                        If String.IsNullOrWhiteSpace(x.getlstJyoken_Property("J" + i.ToString + "_Name", tmpJyoken)) = False Then
                            Dim tmpData As String = x.getlstJyoken_Property("J" + i.ToString + "_Name", tmpJyoken) + "=" + x.getlstJyoken_Property("J" + i.ToString + "_Data", tmpJyoken)
                            ' For each slot, the first matching record fills it, and a later
                            ' record with the same text leaves it unchanged. If a later record has
                            ' different text, the slot becomes "Name=確定できません…". For example,
                            ' "種別=A" followed by "種別=B" gives "種別=確定できません…". Every later record
                            ' then also differs from that message and writes it again, so the slot
                            ' stays undecided.
                            If String.IsNullOrWhiteSpace(tmpStr(i)) = True Then
                                tmpStr(i) = tmpData
                            ElseIf tmpStr(i) <> tmpData Then
                                'ここに来てしまったら条件が一致する時点でループから抜けないといけないので
                                'それ以降の条件を弾く為の文字列にする
                                tmpStr(i) = Split(tmpStr(i), "=")(0) + "=" + "確定できません。同じ構成比となる条件が複数見つかったため条件を特定できませんでした。"
                            End If
                        End If
                        cnt_Name += 1
                    Next
                End If
            Next
            ' The result joins the filled slots in slot order, one per line.
            Dim kekka As String = ""
            For i As Integer = 1 To 10
                If String.IsNullOrWhiteSpace(tmpStr(i)) = False Then
                    kekka = kekka + tmpStr(i) + vbCrLf
                End If
            Next
            ' If no record matched, or no matching record had a named slot, the not-found message
            ' is shown instead.
            If String.IsNullOrWhiteSpace(kekka) = True Then
                kekka = "該当する構成比の条件の組み合わせが見つかりませんでした。"
            End If
            TextBlock_構成比条件.Text = kekka
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("Button_検索開始_Click に失敗しました " & vbCrLf & ex.Message)
        End Try
    End Sub
    '--------------------------------------------------------------------------------------
    '	Private Sub Button_設定_Click(sender, e:)	設定内容を表示するボタン        
    '
    '			引数 :　なし
    '
    '			戻値 :　なし
    '
    '			機能 :　設定のうち文字列の値を一覧にしてメッセージで表示する
    '--------------------------------------------------------------------------------------
    Private Sub Button_設定_Click(sender As Object, e As RoutedEventArgs)
        '閾値(パラメータセンター設定絡み？)
        Dim strMessage As String = ""
        ' Only entries whose value is a String are listed; values of any other type are left out
        ' of the message.
        For Each kvp As KeyValuePair(Of String, Object) In _dic設定
            If TypeOf kvp.Value Is String Then
                strMessage &= kvp.Key & "=" & kvp.Value & vbCrLf
            End If
        Next
        MessageBox.Show("パラメータセンターの設定　神奈川県　佐賀県などのように強制的に設定していることがあります" & vbCrLf & strMessage)
        Return
    End Sub

    '--------------------------------------------------------------------------------------
    '	Private Sub Button_施工パッケージ明細集計_Click(sender, e:)          
    '
    '			引数 :　なし
    '
    '			戻値 :　なし
    '
    '			機能 :　パラメータ明細設定
    '--------------------------------------------------------------------------------------
    Private Sub Button_施工パッケージ明細集計_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        'dgrMeisai.currentCellは行選択だとエラーになる
        If Me.dgrMeisai.CurrentItem IsNot Nothing Then
            ' The row index is found by searching Items for the same 行 value as CurrentItem,
            ' rather than taken from CurrentCell, which fails in row-selection mode.
            Dim rowIndex As Integer = -1

            For i As Integer = 0 To Me.dgrMeisai.Items.Count - 1
                If Me.dgrMeisai.Items(i).行 = Me.dgrMeisai.CurrentItem.行 Then
                    rowIndex = i
                    Exit For
                End If
            Next
            ' Nothing happens if the row was not found or if the condition tab is flagged as
            ' unusable.
            If rowIndex = -1 OrElse _blnJyokenTabUnenable = True Then
                Exit Sub
            End If

            Dim blnCC違う As Boolean = False 'CountChangeSW

            パラメータ明細_設定(sender.name, rowIndex, blnCC違う)

            ' When blnCC違う is True after the settings call, the window switches to the condition
            ' tab and the conditions are entered again from scratch.
            If blnCC違う = True Then
                TabControl1.SelectedIndex = 1
                Dim x As H2_ViewModelClass = New H2_ViewModelClass

                ' SystemIdle is the lowest dispatcher priority, so the reset and the message run
                ' only after the tab switch and other pending UI work are done.
                Dispatcher.BeginInvoke(New Action(Sub()
                                                      ' Entries 1 to 20 of _strJyoken and _lstJyokenMeisai
                                                      ' are cleared and their combo boxes collapsed; entry
                                                      ' 0 is not touched.
                                                      For j As Integer = 1 To 20
                                                          _strJyoken(j) = ""
                                                          _lstJyokenMeisai(j).タイトル = ""
                                                          _lstJyokenMeisai(j).選択条件 = ""
                                                          _lstJyokenMeisai(j).詳細な指定 = ""
                                                          _lstJyokenMeisai(j).備考 = ""
                                                          _lstJyokenMeisai(j).選択番号 = ""
                                                          _lstJyokenMeisai(j).CbxDisp = "Collapsed"
                                                      Next
                                                      MessageBox.Show("お手数をおかけいたしますが、再度条件を指定してください。")
                                                      ' JyokenNext is called with the current orderer and
                                                      ' zero arguments to rebuild the condition input from
                                                      ' its start.
                                                      JyokenNext(_strHacyusya, 0, 0)
                                                      Return
                                                  End Sub), System.Windows.Threading.DispatcherPriority.SystemIdle)

                ' This path returns early, so the detail text below is not refreshed.
                Return
            End If

            If rowIndex > -1 Then

                ' The detail text is built from the row index and the row's M900 value, read
                ' through a late-bound item access.
                Me.TextBlock_明細詳細.Text = 明細プロパティー表示(rowIndex, Me.dgrMeisai.Items(rowIndex).M900)

            Else
                Me.TextBlock_明細詳細.Text = ""
            End If
        End If


    End Sub

#End Region

End Class
