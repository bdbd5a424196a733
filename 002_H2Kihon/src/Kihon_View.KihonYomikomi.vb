' Supports automatic reading of ordering documents into the basic-information window. It settles
' the weekly two-day-off correction from an auto-read value, packs the source files into one LZH
' archive kept on the design document, turns expense key/value pairs into import text, writes
' progress-window text and matches expense category keywords against a rule string. These steps
' read and write shared state on _Kihon_ViewModel, and progress text is written only while
' _bln進捗アニメ表示 is True. Failures are logged through myFilelog and reported as False or a stop
' message instead of being thrown. KihonYomikomiCompleteCheck ends a run by saving and, when the
' environment setting asks for it, closing the window with DialogResult True.
Imports H2.H2Utility
Imports H2.Resources
Imports H2Classes.Model
Imports H2Classes.View
Imports H2Classes.ViewModel
Imports SkClasses.Common
Imports SkClasses.WPF.Controls
'*******************************************************************************
'　処理概要：　積算画面(積算画面部分抽出)のコードビハインド
'*******************************************************************************
Partial Public Class Kihon_View
    Inherits System.Windows.Window

#Region "インターフェース"
    ' View側のコンボボックス
    ' Xaml既存edit

#End Region

#Region "フィールド"
    'ビューモデル(共通事項)
    Private _bln進捗アニメ表示 As Boolean
#End Region

#Region "共通事項_自動読込し確定後の再表示は無し"
    ''' <summary>
    ''' 週休2日補正の自動読込
    ''' </summary>
    ''' <param name="strSelected"></param>
    ''' <remarks></remarks>
    Private Sub KihonYomikomi_SyukyuHosei(ByRef strSelected As String)

        ' Picks the correction entry once. When an auto-read value exists and is not yet
        ' confirmed, it finds the matching entry in the combo list, writes it to strSelected and
        ' sets 自動読込_週休2日補正_確定済み. On later calls with a blank strSelected it restores the already
        ' selected 区分 instead. strSelected is ByRef so the caller receives the chosen value, and
        ' it is left untouched when nothing matches.
        Dim sbMsg As System.Text.StringBuilder = Nothing
        Dim Findstr As String = Nothing

        Try
            ' The owner, year, date and an unconfirmed auto-read value must all be present;
            ' otherwise only the re-confirm branch below can run.
            If Me._Kihon_ViewModel IsNot Nothing AndAlso Me._Kihon_ViewModel.Selected_発注者マスター IsNot Nothing AndAlso
                     Not String.IsNullOrWhiteSpace(Me._Kihon_ViewModel.Selected_歩掛年度) AndAlso Not Me._Kihon_ViewModel.Selected_歩掛年月日 Is Nothing AndAlso
                         Not String.IsNullOrEmpty(Me._Kihon_ViewModel.自動読込_週休2日補正) AndAlso Me._Kihon_ViewModel.自動読込_週休2日補正_確定済み = False Then

                ' These early returns leave strSelected and the confirmed flag unchanged, so a
                ' later call can still try once the apply date and area are set.
                If Me._Kihon_ViewModel.Selected_単価適用日 < 200004 Then Return
                If Me._Kihon_ViewModel.Selected_単価地区 Is Nothing Then Return

                Dim vmw As H2.Select.Select_ViewModel_週休2日補正 = DirectCast(Select_View_ComboBox_週休2日補正.ViewModel, H2.Select.Select_ViewModel_週休2日補正)
                ' Without a loaded list nothing can be matched, so the auto-read value stays
                ' unconfirmed.
                If vmw.週休補正リスト IsNot Nothing Then
                    sbMsg = New System.Text.StringBuilder
                    sbMsg.Clear()
                    sbMsg.Append("週休2日補正の読込値：")
                    sbMsg.AppendLine(Me._Kihon_ViewModel.自動読込_週休2日補正)

                    ' A value containing "開始年月日" holds several conditional settings separated by
                    ' "[分割]", and the one applying to the selected estimate date is extracted; any
                    ' other value is used whole as the 区分 text.
                    If Me._Kihon_ViewModel.自動読込_週休2日補正.Contains("開始年月日") Then
                        '週休2日制工事の開始日が適用開始日（2019/08/04）より前である。
                        Dim strWork As String = Me._Kihon_ViewModel.自動読込_週休2日補正.Replace("[分割]", "|")
                        ' "[分割]" is first replaced by "|" so each setting becomes one array item;
                        ' blank items are skipped in the loop.
                        Dim Values() As String = strWork.Split("|")
                        Dim skdata As New SkClasses.Common.SkStringMath.SkStringData
                        Dim ParamNames() As String = skdata.ParameterCenter属性名配列(strWork)
                        ' The estimate date is formatted with zero padding, so year 2020, month 4,
                        ' day 1 gives "2020/04/01"; this is the value passed to ParameterCenter値取出
                        ' for comparison.
                        Dim val As String = (String.Format("{0:0000}/{1:00}/{2:00}", Me._Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日.Year,
                                                           Me._Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日.Month, Me._Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日.Day))

                        ' 「開始年月日」の値を取り出し値とする。
                        For Each str設定値属性名 As String In Values
                            If Not String.IsNullOrWhiteSpace(str設定値属性名) Then
                                ' The first setting that yields a non-blank "設定値" wins. If none
                                ' does, Findstr stays Nothing and no entry is selected below.
                                Findstr = skdata.ParameterCenter値取出(val, str設定値属性名, ParamNames, "設定値")
                                If Not String.IsNullOrWhiteSpace(Findstr) Then
                                    Exit For
                                End If
                            End If
                        Next

                        sbMsg.Append("週休2日補正の取り出し値：歩掛年月日(")
                        sbMsg.Append(val)
                        sbMsg.Append("):")
                        If Findstr Is Nothing Then
                            sbMsg.AppendLine("Nothing")
                        Else
                            sbMsg.AppendLine(Findstr)
                        End If
                    Else
                        ' Plain values are used directly as the 区分 to look for.
                        Findstr = Me._Kihon_ViewModel.自動読込_週休2日補正

                    End If

                    ' H2.Select.Select_ViewModel_週休2日補正クラスの選択項目
                    Dim weeks As IEnumerable(Of Global_Const_発注者マスター.週休補正) = vmw.週休補正リスト
                    If weeks IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(Findstr) Then

                        sbMsg.AppendLine("週休2日補正のリスト：")
                        For Each week As Global_Const_発注者マスター.週休補正 In weeks
                            ' An entry matches when its 区分 equals Findstr. The list entry with an
                            ' empty 区分 stands for "補正なし", so that text selects it and strSelected
                            ' becomes "" rather than "補正なし".
                            If week.週休補正区分 = Findstr Or (week.週休補正区分 = "" And Findstr = "補正なし") Then
                                If week.週休補正区分 = "" And Findstr = "補正なし" Then
                                    strSelected = ""
                                Else
                                    strSelected = Findstr
                                End If
                                ' Setting the flag makes later calls skip this branch, so a manual
                                ' change after confirmation is not overwritten by the auto-read
                                ' value.
                                Me._Kihon_ViewModel.自動読込_週休2日補正_確定済み = True
                                sbMsg.Append(week.週休補正区分)
                                sbMsg.AppendLine("　⇒自動確定")
                                ' Only the first matching entry is used.
                                Exit For
                            Else
                                sbMsg.AppendLine(week.週休補正区分)
                            End If
                        Next
                    End If
                End If

            ElseIf Me._Kihon_ViewModel IsNot Nothing _
                AndAlso String.IsNullOrWhiteSpace(strSelected) _
                AndAlso Not String.IsNullOrWhiteSpace(Me._Kihon_ViewModel.Selected_週休補正区分) _
                AndAlso Me._Kihon_ViewModel.Selected_歩掛年月日 IsNot Nothing _
                AndAlso Me._Kihon_ViewModel.自動読込_週休2日補正_確定済み = True Then
                ' This is the re-confirm branch: after an earlier automatic confirmation, a blank
                ' strSelected is refilled from the view model's current 区分 so the combo keeps the
                ' confirmed choice.
                strSelected = Me._Kihon_ViewModel.Selected_週休補正区分
                sbMsg = New System.Text.StringBuilder
                sbMsg.Clear()
                sbMsg.Append("週休2日補正を再確定：")
                sbMsg.AppendLine(strSelected)
            End If

        Catch ex As System.Exception
            ' Errors are only logged, and strSelected keeps whatever value it had when the
            ' exception occurred.
            If Me.myFilelog IsNot Nothing Then
                Me.myFilelog.Append(ex.Message, EventLogEntryType.Error, 0)
            End If
        Finally
            If sbMsg IsNot Nothing Then
                sbMsg.Clear()
                sbMsg = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' 全てのデータを自動値読込された状態であり、発注者が全て確定している状態になっているとき
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub KihonYomikomiCompleteCheck()
        ' Finalises an automatic read by saving the estimate, then either closing the window or
        ' signalling a stop to the progress display.
        Try
            If 積算保存() Then
                ' The pending-owner flag is cleared only after a successful save.
                Me._bln未確定発注者_自動読込 = False

                If Me._Kihon_ViewModel._ViewModel_環境設定.自動読込後自動経費遷移 Then
                    ' DialogResult True reports completion to the caller, and the progress text
                    ' for the expense stage is written before the window closes.
                    MyBase.DialogResult = True

                    If Me._bln進捗アニメ表示 Then
                        KihonJohoYomikomiProgressShow("経費", Me._Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_自動読込基本情報, "")
                    End If
                    ' The one-second pause comes after the progress text is written and before
                    ' Close.
                    System.Threading.Thread.Sleep(1000)
                    MyBase.Close()
                End If
            Else
                ' A failed save does not close the window; only the progress display is told to
                ' stop.
                If Me._bln進捗アニメ表示 Then
                    KihonJohoYomikomiProgressShow("中断", "", "")
                End If
            End If

        Catch ex As Exception
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Error, 0)
            If Me._bln進捗アニメ表示 Then
                KihonJohoYomikomiProgressShow("中断", "", "")
            End If
        End Try
    End Sub
#End Region


#Region "自動読込"
    ''' <summary>
    ''' Copies each existing input file into a new timestamped folder under the executable's
    ''' directory, compresses the copies into one LZH archive, and hands the archive bytes to the
    ''' design document through Set自動読込設計書lzhファイル. The copies, the archive and the folder are
    ''' removed in Finally whether or not this succeeds. The function returns False only when an
    ''' exception occurs; with no existing files nothing is stored and True is still returned.
    ''' </summary>
    Private Function KihonJohoYomikomi_FileHozen(ByVal str基本Files As String, ByVal str明細Files As String) As Boolean

        Dim files As New List(Of String)
        Dim str基本FilesArray As String()
        Dim str内訳FilesArray As String()
        Dim tmpDir As String = Nothing
        Dim desFilePath As String = Nothing
        Dim strLhaFile As String = Nothing

        Try
            ' File lists are joined with the literal separator "[,]", so "a.pdf[,]b.xls" gives two
            ' paths; a blank list becomes an empty array.
            If String.IsNullOrWhiteSpace(str基本Files) Then str基本FilesArray = New String() {} Else str基本FilesArray = Split(str基本Files, "[,]")
            If String.IsNullOrWhiteSpace(str明細Files) Then str内訳FilesArray = New String() {} Else str内訳FilesArray = Split(str明細Files, "[,]")
            ' Union drops a path that appears in both the basic and detail lists, so that file is
            ' copied only once.
            Dim str全ファイル = str基本FilesArray.Union(str内訳FilesArray)

            ' The folder name is the current time formatted as yyyyMMddHHmmss.
            tmpDir = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) _
                                   , "temp", Now.ToString("yyyyMMddHHmmss"))
            If Not System.IO.Directory.Exists(tmpDir) Then
                System.IO.Directory.CreateDirectory(tmpDir)
            End If
            For Each filePath In str全ファイル
                ' Paths that do not exist are skipped silently.
                If System.IO.File.Exists(filePath) Then
                    desFilePath = System.IO.Path.Combine(tmpDir, System.IO.Path.GetFileName(filePath))
                    ' Copy is called without overwrite, so two inputs sharing a file name make it
                    ' throw and the function returns False.
                    System.IO.File.Copy(filePath, desFilePath)

                    If Not files.Contains(desFilePath) Then
                        files.Add(desFilePath)
                    End If

                    '一時コピーしたファイルの読み取り専用を解除する
                    Dim uFileInfo As New System.IO.FileInfo(desFilePath)
                    ' Read-only attributes copied from the source are cleared so the File.Delete
                    ' calls in Finally can remove the copies.
                    If uFileInfo.IsReadOnly = True Then
                        uFileInfo.IsReadOnly = False
                    End If
                    uFileInfo = Nothing
                End If
            Next

            If files IsNot Nothing AndAlso files.Count > 0 Then
                Dim mLhaFiles As New SkFile.unlha
                strLhaFile = System.IO.Path.Combine(tmpDir, "発注図書.lzh")
                ' The archive is written inside the same temporary folder, next to the copies.
                mLhaFiles.LhaCompressFiles(files.ToArray, strLhaFile, tmpDir)

                Dim lzhFiles As Byte()
                Using fs As New System.IO.FileStream(strLhaFile, IO.FileMode.OpenOrCreate, IO.FileAccess.Read)
                    ' The buffer is sized to the archive length. An empty archive gives a
                    ' zero-length buffer, and then nothing is stored.
                    ReDim lzhFiles(fs.Length - 1)
                    fs.Read(lzhFiles, 0, Convert.ToInt32(fs.Length))
                    fs.Close()
                End Using

                If lzhFiles IsNot Nothing AndAlso lzhFiles.Length > 0 Then
                    ' Only the in-memory bytes are kept; the archive file itself is deleted in
                    ' Finally.
                    Me._Kihon_ViewModel.T030_設計書インスタンス.Set自動読込設計書lzhファイル(lzhFiles)
                End If
            End If

        Catch ex As Exception
            ' The error is logged as a warning, and False tells the caller the files were not
            ' stored.
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False

        Finally
            ' The copies and the archive are deleted first so the folder is empty when
            ' Directory.Delete removes it.
            If files IsNot Nothing Then
                For Each filePath In files
                    If System.IO.File.Exists(filePath) Then
                        System.IO.File.Delete(filePath)
                    End If
                Next
            End If
            If Not String.IsNullOrWhiteSpace(strLhaFile) AndAlso System.IO.File.Exists(strLhaFile) Then
                System.IO.File.Delete(strLhaFile)
            End If
            If Not String.IsNullOrWhiteSpace(tmpDir) AndAlso System.IO.Directory.Exists(tmpDir) Then
                System.IO.Directory.Delete(tmpDir)
            End If
        End Try

        Return True
    End Function

    ''' <summary>
    ''' 設計書から読み込んだKeyValue辞書値を、proファイルimportに適した形にする。
    ''' </summary>
    ''' <param name="dicKeihiKomoku">設計書から読み込んだKeyValue辞書値</param>
    ''' <param name="strData">proファイルimportに適した形に変換したデータ</param>
    ''' <returns>True=成功、False=失敗</returns>
    Private Function KihonJyohoYomikomi_KeihiHenkan(ByVal dicKeihiKomoku As Dictionary(Of String, Object), ByRef strData As String) As Boolean
        ' Builds strData in two parts. Each key starting with "【経】" becomes "name<Tab>value" and
        ' the items are joined with vbCr, so "【経】A"=1 and "【経】B"=2 give "A\t1\rB\t2". Per-group
        ' expense items are then appended as ";pdf経費条件NN=..." segments. The function returns True
        ' only when at least one plain "【経】" item exists, and without one the group segments are
        ' not added either.
        Dim dic工事費グループ As Dictionary(Of String, String) = Nothing
        Dim str工事費グループ_SortKey As String = Nothing
        Try
            ' strData is reset first so a False result never carries a previous value.
            strData = ""
            '設計書から読み込んだ経費の項目を取り込む
            If dicKeihiKomoku IsNot Nothing And dicKeihiKomoku.Count > 0 Then
                Dim sb経費 As New System.Text.StringBuilder("")
                Dim i経費項目カウント As Int32 = 0
                Dim key As String
                Dim key_keihi As String

                For Each keyValue In dicKeihiKomoku
                    key = keyValue.Key

                    If key.StartsWith("【経】") Then
                        key_keihi = key.Substring("【経】".Length)
                        ' The separator goes before every item except the first, so no trailing
                        ' vbCr is left.
                        If i経費項目カウント > 0 Then
                            sb経費.Append(vbCr)
                        End If
                        sb経費.Append(key_keihi)
                        sb経費.Append(vbTab)
                        sb経費.Append(keyValue.Value)

                        i経費項目カウント += 1
                    ElseIf key.StartsWith("工事費グループ_") OrElse key.StartsWith("工事費単位_") Then
                        ' Keys such as "工事費グループ_03/...【経】X" carry group-specific expense items,
                        ' and keys of this kind without "【経】" are ignored.
                        If key.Contains("【経】") Then
                            '自動読込された経費条件が異なる項目の処理 Ue

                            If dic工事費グループ Is Nothing Then
                                dic工事費グループ = New Dictionary(Of String, String)
                                dic工事費グループ.Clear()
                            End If

                            ' The group key is the text before the first "/", such as
                            ' "工事費グループ_03". A key without "/" makes Substring throw, and the
                            ' function returns False.
                            str工事費グループ_SortKey = key.Substring(0, key.IndexOf("/"))

                            key_keihi = key.Substring(key.IndexOf("【経】") + "【経】".Length)

                            'Key が存在しないなら同時に追加しておく
                            If dic工事費グループ.ContainsKey(str工事費グループ_SortKey) = False Then
                                dic工事費グループ.Add(str工事費グループ_SortKey, "")
                            End If

                            ' Items of one group accumulate as "name<Tab>value<vbCr>", so each
                            ' group's text ends with vbCr.
                            dic工事費グループ(str工事費グループ_SortKey) &= key_keihi & vbTab & keyValue.Value & vbCr
                        End If
                        '自動読込された経費条件が異なる項目の処理 Shita

                    End If
                Next

                If i経費項目カウント > 0 Then
                    strData = sb経費.ToString
                    KihonJyohoYomikomi_KeihiHenkan = True
                Else
                    KihonJyohoYomikomi_KeihiHenkan = False
                End If
            Else
                KihonJyohoYomikomi_KeihiHenkan = False
            End If

            '自動読込された経費条件が異なる項目の処理 Ue
            If KihonJyohoYomikomi_KeihiHenkan AndAlso dic工事費グループ IsNot Nothing AndAlso dic工事費グループ.Count > 0 Then
                ' Groups are emitted in numeric order from 01 to 30, and a group key outside that
                ' range or not in two-digit form is dropped.
                For index As Integer = 1 To 30
                    str工事費グループ_SortKey = "工事費グループ_" & index.ToString("00")
                    If dic工事費グループ.ContainsKey(str工事費グループ_SortKey) Then
                        ' For example, group 03 holding "X\t5\r" appends ";pdf経費条件03=X\t5\r" after
                        ' the plain items.
                        strData &= ";pdf経費条件" & index.ToString("00") & "=" & dic工事費グループ.Item(str工事費グループ_SortKey)
                    End If

                    str工事費グループ_SortKey = "工事費単位_" & index.ToString("00")
                    If dic工事費グループ.ContainsKey(str工事費グループ_SortKey) Then
                        strData &= ";pdf経費条件工事費別" & index.ToString("00") & "=" & dic工事費グループ.Item(str工事費グループ_SortKey)
                    End If
                Next

                ' Removes trailing ";" characters from the assembled text.
                strData = strData.TrimEnd(";")

                ' The marker is added when the dictionary's "経費条件が異なる項目" entry mentions an expense
                ' item, flagging that conditions differ by construction cost.
                If dicKeihiKomoku.ContainsKey("経費条件が異なる項目") AndAlso
                   Not String.IsNullOrWhiteSpace(dicKeihiKomoku("経費条件が異なる項目")) AndAlso
                    dicKeihiKomoku("経費条件が異なる項目").ToString.Contains("【経】") Then
                    strData &= ";経費自動計上判定=工事費別条件違い有"
                End If
            End If
            '自動読込された経費条件が異なる項目の処理 Shita

        Catch ex As Exception
            ' On failure strData may already hold part of the text, so only the False result is
            ' meaningful.
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

#Region "フォームでのアニメーション表示"
    ''' <summary>
    ''' 自動読込の進捗表示内容を作成する
    ''' </summary>
    ''' <param name="ProgressMode">処理のタイトル</param>
    ''' <param name="strData">処理対象のデータ(主に定義名)</param>
    ''' <remarks></remarks>
    Private Sub KihonJohoYomikomiProgressShow(ByVal ProgressMode As String, ByVal strData As String, ByVal FileNames As String)

        ' Builds one text of ";"-separated key=value fields and writes it through
        ' H2ProgressViewManager.CreatFile. The 実行番号 and 処理中番号 fields refer to steps among the six
        ' titles set in the 定義判別開始 case. The subtext field carries the multi-line detail.
        Dim sb表示文字 As New System.Text.StringBuilder
        Try
            sb表示文字.Clear()

            Dim h2progress As New H2ProgressViewManager()

            Select Case ProgressMode
                Case "定義判別開始"
                    '自動読込があるということは、基本工事情報タブがアクティブになっている。
                    sb表示文字.Append("実行番号=1;")
                    sb表示文字.Append("処理中番号=2;")
                    ' The six comma-separated titles define the steps that the later 実行番号 and
                    ' 処理中番号 values point to.
                    sb表示文字.Append("実行内容タイトル=自動積算開始,ファイル解析,基本情報読取,経費情報読取,明細自動読込,明細自動計上;")
                    sb表示文字.Append("text=発注図書を解析中・・・")
                    sb表示文字.Append(";")
                    sb表示文字.Append("subtext=")
                    sb表示文字.AppendLine("-----------------------------------------------------------------------------------------")
                    sb表示文字.Append("設計書の解析開始:")
                    sb表示文字.AppendLine(System.DateTime.Now.ToString("yyyy年MM月dd日 HH時mm分ss秒"))

                Case "基本読込開始"
                    sb表示文字.Append("実行番号=2;")
                    sb表示文字.Append("処理中番号=3;")
                    sb表示文字.Append("text=基本情報及び経費情報の読込中・・・")
                    sb表示文字.Append(";")
                    sb表示文字.Append("subtext=")
                    sb表示文字.AppendLine("-----------------------------------------------------------------------------------------")
                    sb表示文字.Append("基本情報及び経費情報の読込開始:")
                    sb表示文字.AppendLine(System.DateTime.Now.ToString("yyyy年MM月dd日 HH時mm分ss秒"))

                    sb表示文字.Append("発注図書の読込定義名:")
                    sb表示文字.AppendLine(strData)

                    ' FileNames uses the "[,]" separator. Blank items are dropped, and items
                    ' starting with "NGファイル情報" are listed as unreadable files with that prefix
                    ' removed.
                    Dim strFiles As String() = Split(FileNames, "[,]")
                    Dim strValidFiles = From item In strFiles Where Not String.IsNullOrWhiteSpace(item)
                    For Each item In strValidFiles.ToArray
                        If item.StartsWith("NGファイル情報") Then
                            sb表示文字.AppendLine("読込できないファイル:")
                            sb表示文字.AppendLine(item.Substring("NGファイル情報".Length))
                        Else
                            sb表示文字.Append("対象ファイル名:")
                            sb表示文字.AppendLine(item)
                        End If
                    Next
                    sb表示文字.Append(";")

                Case "結果"
                    sb表示文字.Append("実行番号=2;")
                    sb表示文字.Append("text=基本情報及び経費情報の読込が完了しました。")
                    sb表示文字.Append(";")
                    sb表示文字.Append("subtext=")
                    sb表示文字.AppendLine("-----------------------------------------------------------------------------------------")
                    sb表示文字.Append("基本情報及び経費情報の読込完了:")
                    sb表示文字.AppendLine(System.DateTime.Now.ToString("yyyy年MM月dd日 HH時mm分ss秒"))
                    sb表示文字.AppendLine("-----------------------------------------------------------------------------------------")
                    ' strData is passed to Get自動読込発注図書値進捗表示用, which supplies this block of the
                    ' detail text.
                    sb表示文字.Append(Me._Kihon_ViewModel.Get自動読込発注図書値進捗表示用(strData))
                    sb表示文字.AppendLine("-----------------------------------------------------------------------------------------")

                    If Not String.IsNullOrWhiteSpace(FileNames) Then
                        ' FileNames carries warning text here, which is shown only when it
                        ' mentions differing expense conditions.
                        If FileNames.Contains("経費条件が異なる") OrElse FileNames.Contains("内容が工事費ごとで異なります") Then
                            sb表示文字.AppendLine(FileNames)
                            sb表示文字.AppendLine("-----------------------------------------------------------------------------------------")
                        End If
                    End If

                    sb表示文字.Append(";")

                ' The expense and confirmation cases show the same summary taken from the view
                ' model and the owner, apply-date and area combos; a missing selection shows as an
                ' empty line.
                Case Is = "経費"
                    sb表示文字.Append("実行番号=3;")
                    sb表示文字.Append("処理中番号=4;")
                    sb表示文字.Append("text=経費区分を設定します。")
                    sb表示文字.Append(";")
                    sb表示文字.Append("subtext=")
                    sb表示文字.AppendLine("-----------------------------------------------------------------------------------------")
                    sb表示文字.AppendLine("設定された基本情報")
                    sb表示文字.Append("工事名")
                    sb表示文字.Append(" ： ")
                    sb表示文字.AppendLine(Me._Kihon_ViewModel.Get基本工事情報("工事名1"))
                    sb表示文字.Append("工事場所")
                    sb表示文字.Append(" ： ")
                    sb表示文字.AppendLine(Me._Kihon_ViewModel.Get基本工事情報("工事場所"))
                    sb表示文字.Append("発注者")
                    sb表示文字.Append(" ： ")
                    If Me.Select_View_ComboBox_Haccyuusya.SelectedItem IsNot Nothing Then
                        sb表示文字.AppendLine(Me.Select_View_ComboBox_Haccyuusya.SelectedItem.Name)
                    Else
                        sb表示文字.AppendLine("")
                    End If
                    sb表示文字.Append("単価適用日")
                    sb表示文字.Append(" ： ")
                    If Me.ComboBox_TankaTekiyoubi.Text IsNot Nothing Then
                        sb表示文字.AppendLine(Me.ComboBox_TankaTekiyoubi.Text)
                    Else
                        sb表示文字.AppendLine("")
                    End If
                    sb表示文字.Append("単価地区")
                    sb表示文字.Append(" ： ")
                    If Me.Select_View_ComboBox_単価地区.SelectedItem IsNot Nothing Then
                        sb表示文字.AppendLine(Me.Select_View_ComboBox_単価地区.SelectedItem.Name)
                    Else
                        sb表示文字.AppendLine("")
                    End If
                    sb表示文字.AppendLine("-----------------------------------------------------------------------------------------")
                    sb表示文字.Append("経費区分の設定開始:")
                    sb表示文字.AppendLine(System.DateTime.Now.ToString("yyyy年MM月dd日 HH時mm分ss秒"))
                    sb表示文字.Append(";")

                Case Is = "基本情報確定内容"
                    sb表示文字.Append("実行番号=3;")
                    sb表示文字.Append("text=基本情報が設定されました。")
                    sb表示文字.Append(";")
                    sb表示文字.Append("subtext=")
                    sb表示文字.AppendLine("-----------------------------------------------------------------------------------------")
                    sb表示文字.AppendLine("設定された基本情報")
                    sb表示文字.Append("工事名")
                    sb表示文字.Append(" ： ")
                    sb表示文字.AppendLine(Me._Kihon_ViewModel.Get基本工事情報("工事名1"))
                    sb表示文字.Append("工事場所")
                    sb表示文字.Append(" ： ")
                    sb表示文字.AppendLine(Me._Kihon_ViewModel.Get基本工事情報("工事場所"))
                    sb表示文字.Append("発注者")
                    sb表示文字.Append(" ： ")
                    If Me.Select_View_ComboBox_Haccyuusya.SelectedItem IsNot Nothing Then
                        sb表示文字.AppendLine(Me.Select_View_ComboBox_Haccyuusya.SelectedItem.Name)
                    Else
                        sb表示文字.AppendLine("")
                    End If
                    sb表示文字.Append("単価適用日")
                    sb表示文字.Append(" ： ")
                    If Me.ComboBox_TankaTekiyoubi.Text IsNot Nothing Then
                        sb表示文字.AppendLine(Me.ComboBox_TankaTekiyoubi.Text)
                    Else
                        sb表示文字.AppendLine("")
                    End If
                    sb表示文字.Append("単価地区")
                    sb表示文字.Append(" ： ")
                    If Me.Select_View_ComboBox_単価地区.SelectedItem IsNot Nothing Then
                        sb表示文字.AppendLine(Me.Select_View_ComboBox_単価地区.SelectedItem.Name)
                    Else
                        sb表示文字.AppendLine("")
                    End If

                Case Is = "中断"
                    ' The stop mode sends only this text field, with no step numbers.
                    sb表示文字.Append("text=stop非表示;")

                Case Else

            End Select
            ' An unrecognised mode writes an empty text.
            h2progress.CreatFile(sb表示文字.ToString, False)

        Catch ex As Exception
            ' Errors are logged and not rethrown, so a progress display problem does not interrupt
            ' the caller.
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Error, 0)
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' 建設コンサルタンツ協会_積算基準での下水・上水専用の経費区分判定にて使用
    ''' </summary>
    ''' <param name="発注者経費区分ルール"></param>
    ''' <param name="経費区分キーワード"></param>
    ''' <param name="確定経費区分"></param>
    Private Function KihonYomikomi_KeihiKubunHantei(ByVal 発注者経費区分ルール As String, ByVal 経費区分キーワード As String, ByRef 確定経費区分 As String) As Boolean

        ' The rule is wrapped in ";" so that a keyword matches only a whole entry.
        Dim str経費特殊区分ルール As String = ";" & 発注者経費区分ルール & ";"

        ' Keywords are "[,]"-separated and tried in order, and the first one that appears as a
        ' whole ";"-separated entry of the rule is returned in 確定経費区分. For example, rule "下水;上水"
        ' with keywords "上水[,]農水" gives ";下水;上水;", which contains ";上水;", so 確定経費区分 is "上水" and
        ' the result is True. A blank keyword string returns False and leaves 確定経費区分 unchanged.
        If String.IsNullOrWhiteSpace(経費区分キーワード) Then

            Return False

        Else

            Dim strArray As String() = Split(経費区分キーワード, "[,]")

            Try
                For Each Str As String In strArray
                    ' An empty keyword item, as produced by a trailing "[,]", matches only an
                    ' empty rule entry.
                    If str経費特殊区分ルール.Contains(";" & Str & ";") Then
                        確定経費区分 = Str
                        Return True
                    End If
                Next

                ' No keyword matched, so 確定経費区分 keeps its incoming value.
                Return False
            Catch ex As Exception
                Return False
            End Try

        End If

    End Function
#End Region


End Class
