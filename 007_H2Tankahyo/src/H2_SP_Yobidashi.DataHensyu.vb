' Two dialog-driven editors of this partial class turn the unit-price table data held in
' glstsp_Keisu into view models, open a modal window, and translate how the window was closed into
' entries of a result dictionary. 構成データ編集 edits the additional composition through
' View_Hosyu_Kosei, and 追加データ編集 edits the CsvPlus rows, revision history and code list through
' View_Hosyu_Jyoken. Both record "cancel", "ok", "テスト" or "参照実行" under tankahyoresult. The
' non-cancel endings also copy shared fields such as gintProKubu, _str施工パッケージ設定 and _str参照リスト into
' the result. An exception is written to the event log and the file log and becomes a False
' return.
Imports GrapeCity.Windows.SpreadGrid
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common
Partial Public Class H2_SP_Yobidashi
    Implements IDisposable

    ''' <summary>
    ''' Returns True only for the OK, テスト and 参照実行 endings. The dialog's 追加構成 text is copied into
    ''' str追加構成 before the ending is examined, so the caller receives it even when the method falls
    ''' through to the invalid-ending cancel. dicResult is filled with Dictionary.Add, so a
    ''' tankahyoresult key that is already present raises an exception, which the Catch turns into
    ''' False.
    ''' </summary>
    Private Function 構成データ編集(ByRef dicResult As Dictionary(Of String, Object), ByRef str追加構成 As String) As Boolean
        Try
            Dim dic As New SkClasses.Common.Dictionary

            Dim Sp_Kagami = New Sp_Kagami
            Dim lstJyoken = New List(Of Sp_JyokenClass)
            Dim lstSP_KoseiClass = New List(Of SP_KoseiClass)
            Dim lstSP_KoseihiClass = New List(Of SP_KoseihiClass)
            Dim strMsg = ""
            Dim vm_j = New ViewModel_Jacic
            ' The lists created just above are passed to 変換物調To正規化 along with glstsp_Keisu, and
            ' the same list objects are then handed to the dialog as its Sp_Kagami, 構成 and 構成費
            ' data.
            vm_j.変換物調To正規化(Sp_Kagami, lstJyoken, lstSP_KoseiClass, lstSP_KoseihiClass, glstsp_Keisu, strMsg) '物調Paramterから必要な情報を抽出
            Dim home = New View_Hosyu_Kosei
            home.Sp_Kagami = Sp_Kagami
            home.lstSP_KoseiClass = lstSP_KoseiClass
            home.lstSP_KoseihiClass = lstSP_KoseihiClass
            home.lstSp_JyokenClass = lstJyoken
            Dim viewmodel_kosei As New ViewModel_Hosyu_Kosei
            Dim intRowIndex As Integer = 0
            Dim strMode As String = ""
            Dim 構成Spred As New List(Of Sp_JyokenClass)
            Dim 構成費Spred As New List(Of SP_KoseihiClass)
            Dim 一覧定義Spred As New List(Of SP_ItiranClass)

            Dim aa As New JyokenClass
            ' The dialog gets the list returned by JyokenClassClone_list, not glstsp_Keisu itself.
            home.lstJyokenClass = aa.JyokenClassClone_list(glstsp_Keisu)

            home.dic設定 = gdic設定
            Dim lst参照元名 As New List(Of ListClass)
            ' _str参照リスト is tab-separated. Each entry keeps its full text as the value and drops a
            ' leading "EH" only for display, so "EHABC" shows as "ABC" while "E" or "XYZ" show
            ' unchanged. Every item is built with intRowIndex as its first argument, and
            ' intRowIndex stays 0 here.
            For Each s In Split(_str参照リスト, vbTab)
                Dim strDisp As String = ""
                If s.Length > 1 Then
                    If s.Substring(0, 2) = "EH" Then
                        strDisp = s.Substring(2)
                    Else
                        strDisp = s
                    End If
                Else
                    strDisp = s
                End If
                Dim rec = New ListClass(intRowIndex, s, strDisp)
                lst参照元名.Add(rec)
            Next
            home.ComboBo_参照元.ItemsSource = lst参照元名

            Dim str単価表コード As String = ""
            Dim str単価表名 As String = ""
            If glstsp_Keisu.Count > 0 Then
                str単価表コード = glstsp_Keisu(0).C_code
                str単価表名 = glstsp_Keisu(0).C_Name
            End If
            ' ShowDialog blocks until the window closes. Only a DialogResult of False takes the
            ' cancel path; otherwise the window's str終了モード decides the outcome.
            home.ShowDialog()
            If home.DialogResult = False Then
                strMode = "cancel"
                dicResult.Add("tankahyoresult", strMode)
                home.Dispose()
                home = Nothing
                Return False
            Else
            End If
            '施工P追加構成追加構成編集ウィンドウを閉じて、値を取得する
            str追加構成 = home.str追加構成
            ' The ending is compared after Trim, so surrounding spaces do not prevent a match.
            If home.str終了モード.Trim = "OK" Then
                dic.ValueSet(dicResult, "追加構成", str追加構成)
                strMode = "ok"
                dicResult.Add("tankahyoresult", strMode)
                home.Dispose()
                home = Nothing
                Return True
            Else
            End If
            ' テスト adds the ProKubu value, the package settings and the reference list to the
            ' result alongside 追加構成.
            If home.str終了モード.Trim = "テスト" Then
                dic.ValueSet(dicResult, "追加構成", str追加構成)
                dic.ValueSet(dicResult, "prokubu", gintProKubu)
                dic.ValueSet(dicResult, "施工パッケージ設定", _str施工パッケージ設定)
                dic.ValueSet(dicResult, "参照リスト", _str参照リスト)
                strMode = "テスト"
                dicResult.Add("tankahyoresult", strMode)
                home.Dispose()
                home = Nothing
                Return True
            Else
            End If
            ' Endings starting with 参照実行 may carry a district after the separator "[_]". For
            ' "参照実行[_]A地区" the second split piece "A地区" is stored as 参照基準単価地区, and without a
            ' separator the district is an empty string. VB's Split treats "[_]" as one literal
            ' delimiter, not as a pattern.
            If home.str終了モード.Length > 3 Then
                If home.str終了モード.Trim.Substring(0, 4) = "参照実行" Then
                    dic.ValueSet(dicResult, "追加構成", str追加構成)
                    strMode = "参照実行"
                    Dim str地区 = ""
                    If Split(home.str終了モード, "[_]").Count > 1 Then
                        str地区 = Split(home.str終了モード, "[_]")(1)
                    Else
                    End If

                    dic.ValueSet(dicResult, "prokubu", gintProKubu)
                    dic.ValueSet(dicResult, "施工パッケージ設定", _str施工パッケージ設定)
                    dic.ValueSet(dicResult, "参照リスト", _str参照リスト)
                    dicResult.Add("参照基準単価地区", str地区)
                    dicResult.Add("tankahyoresult", strMode)
                    home.Dispose()
                    home = Nothing
                    Return True
                Else
                End If
            Else
            End If
            ' Any other ending is shown to the user and recorded as cancel.
            MessageBox.Show("施工パッケージ終了方法が不正です")
            strMode = "cancel"
            dicResult.Add("tankahyoresult", strMode)
            home.Dispose()
            home = Nothing
            Return False
        Catch ex As Exception
            ' Only the message is logged. Nothing is added to dicResult on this path.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Loads parameters into grids, opens View_Hosyu_Jyoken, then writes the edited CsvPlus rows,
    ''' revision history and combo list back. dic設定 is a reference-type dictionary, so the default
    ''' 条件_発注者 written into it below is visible to the caller.
    ''' </summary>
    Private Function 追加データ編集(strMode As String, ByRef lstSP_CsvPlus As List(Of SP_CsvPlus), ByRef dicResult As Dictionary(Of String, Object), ByRef strCsvPlus As String, ByRef strItiran As String, dic設定 As Dictionary(Of String, Object), dicNet As Dictionary(Of String, Object)) As Boolean
        Try

            Dim jp As New H2_SP_JyokenJIdo
            Dim viewmodel_jyoken = New ViewModel_Hosyu_Jyoken
            Dim dic As New SkClasses.Common.Dictionary
            Dim intRowIndex As Integer = 0
            Dim strResultMode As String = ""
            Dim 条件Spred As New List(Of Sp_JyokenClass)
            Dim 構成費Spred As New List(Of SP_KoseihiClass)
            Dim 一覧定義Spred As New List(Of SP_ItiranClass)
            Dim home = New View_Hosyu_Jyoken
            Dim 単価表コード As String = ""
            Dim 単価表名 As String = ""
            If glstsp_Keisu.Count > 0 Then
                単価表コード = glstsp_Keisu(0).C_code
                単価表名 = glstsp_Keisu(0).C_Name
            End If
            If _intdebug = 1 Then
                MessageBox.Show("4-2")
            End If

            Trace.WriteLine(DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & "①")
            ' Get_Parameter receives the three empty grid lists, lstSP_CsvPlus, the CSV strings,
            ' strItiran and dic設定. 条件Spred and 構成費Spred are then reused as inputs to 変換物調To正規化
            ' below.
            viewmodel_jyoken.Get_Parameter(glstsp_Keisu, 条件Spred, 構成費Spred, 一覧定義Spred, lstSP_CsvPlus, _strCSV, _strCSV追加, strItiran, dic設定)

            viewmodel_jyoken.Spred_準備_CsvPlus(home.GcSpreadGrid_CsvPlus, gintSyanaiMode, gblnEH公土研)

            ' strCsvPlus as it stands after this call is what the dialog later receives as
            ' strCsvPlus_org.
            viewmodel_jyoken.Set_CsvPlusParameter(lstSP_CsvPlus, strCsvPlus, 単価表コード, 単価表名)
            '構成データもどす---------------------------------------------------------------------
            Dim Sp_Kagami = New Sp_Kagami
            Dim lstJyoken = New List(Of Sp_JyokenClass)
            Dim lstSP_KoseiClass = New List(Of SP_KoseiClass)
            Dim lstSP_KoseihiClass = New List(Of SP_KoseihiClass)
            Dim strMsg = ""
            Dim vm_j = New ViewModel_Jacic
            ' Unlike 構成データ編集, this call receives 条件Spred and 構成費Spred from Get_Parameter instead
            ' of fresh lists. Only lstSP_KoseiClass is used afterwards, to build the code list.
            vm_j.変換物調To正規化(Sp_Kagami, 条件Spred, lstSP_KoseiClass, 構成費Spred, glstsp_Keisu, strMsg) '物調Paramterから必要な情報を抽出


            '追加データ----------------------------------------------------------------------
            'SP_cSX構成PのCsvデータを施工P一覧型に変換する

            Dim viewmodel_kosei As New ViewModel_Hosyu_Kosei
            ' The code list gets one entry per distinct A001 longer than three characters, in
            ' first-seen order with IDs 0, 1, 2 and so on. The first three characters are dropped,
            ' so A001 "ABC1234" with 名称_規格 "x", CrLf, "y" gives Name "1234" and Disp "1234 : x /
            ' y". Later rows with the same A001 are skipped, and shorter codes never produce an
            ' entry.
            Dim base_list As List(Of Tankahyou_Meisai) = viewmodel_kosei.構成データ準備_All(lstSP_KoseiClass)
            Dim flagCode As New Dictionary(Of String, String)
            Dim lstFcode As New List(Of ListClass)
            Dim i = 0
            For Each mei In base_list
                If Not flagCode.ContainsKey(mei.A001) Then
                    If mei.A001.Length > 3 Then
                        flagCode.Add(mei.A001, "")
                        Dim rec = New ListClass
                        rec.Disp = mei.A001.Substring(3) + " : " + skData.skReplace(mei.名称_規格, vbCrLf, " / ")
                        rec.Name = mei.A001.Substring(3)
                        rec.ID = i
                        i = i + 1
                        lstFcode.Add(rec)
                    End If
                Else
                End If
            Next
            viewmodel_jyoken.Spred_準備_コード一覧定義(home.GcSpreadGrid_コード_一覧定義, gintSyanaiMode, gblnEH公土研)
            '基準改訂履歴の施工Ｐ用項目
            viewmodel_jyoken.Spred_準備_改訂履歴(home.GcSpreadGrid_改訂履歴, gintSyanaiMode, gblnEH公土研)

            Dim str改訂履歴施工Ｐ As String = ""
            ' The stored history comes from dicNet and is converted by KeywordHenkanToKey before
            ' parsing.
            If dicNet.ContainsKey("改訂履歴施工Ｐ") Then
                str改訂履歴施工Ｐ = dicNet("改訂履歴施工Ｐ")

                str改訂履歴施工Ｐ = skData.KeywordHenkanToKey(str改訂履歴施工Ｐ)
            Else
                ' When dicNet has no 改訂履歴施工Ｐ, the history starts empty. It goes through
                ' the same KeywordHenkanToKey step as the dicNet value.
                str改訂履歴施工Ｐ = ""
                str改訂履歴施工Ｐ = skData.KeywordHenkanToKey(str改訂履歴施工Ｐ)

            End If
            Dim lst改訂履歴 As New List(Of rec改訂履歴施工Ｐ)


            ' The text is split on vbCrLf. Each nonblank line whose 改訂区分 parameter is nonblank
            ' becomes one grid row, read field by field with PrmGet, and other lines are dropped.
            For Each s In Split(str改訂履歴施工Ｐ, vbCrLf)
                If String.IsNullOrWhiteSpace(s) = False Then
                    If String.IsNullOrWhiteSpace(skData.PrmGet(s, "改訂区分")) = False Then
                        Dim rec As New rec改訂履歴施工Ｐ
                        rec.改訂年度 = skData.PrmGet(s, "改訂年度")
                        rec.改訂区分 = skData.PrmGet(s, "改訂区分")
                        rec.改訂内容_社内 = skData.PrmGet(s, "改訂内容_社内")
                        rec.改訂内容_社外 = skData.PrmGet(s, "改訂内容_社外")
                        rec.担当者 = skData.PrmGet(s, "担当者")
                        rec.資料名 = skData.PrmGet(s, "資料名")
                        rec.資料頁 = skData.PrmGet(s, "資料頁")
                        lst改訂履歴.Add(rec)
                    End If
                End If
            Next
            home.GcSpreadGrid_改訂履歴.ItemsSource = lst改訂履歴
            If _intdebug = 1 Then
                MessageBox.Show("追加データ編集②")
            End If

            Dim aa As New JyokenClass
            home.lstJyokenClass = aa.JyokenClassClone_list(glstsp_Keisu)
            home.lstSP_CsvPlus = lstSP_CsvPlus

            Trace.WriteLine(DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & "②")
            ' When the settings have no 条件_発注者, a fixed default is written into dic設定 before
            ' 一覧定義読込 runs.
            If String.IsNullOrWhiteSpace(dic.ValueGet(dic設定, "条件_発注者", "")) Then
                dic.ValueSet(dic設定, "条件_発注者", "枚方市")
            End If
            一覧定義読込(dic設定)

            home.dic設定 = dic設定
            home.strCsvPlus_org = strCsvPlus

            home.str単価表コード = 単価表コード
            home.str単価表名 = 単価表名
            一覧定義結合(dic設定)

            Dim str一覧定義_全 As String
            str一覧定義_全 = ""
            ' str一覧定義_全 is empty at this check, so its value always comes from dic設定's 一覧定義 entry,
            ' read after 一覧定義読込 and 一覧定義結合 have run. Without that key the dialog gets an empty
            ' string.
            If String.IsNullOrWhiteSpace(str一覧定義_全) = False Then
            Else
                If dic設定.ContainsKey("一覧定義") = True Then
                    str一覧定義_全 = dic設定("一覧定義")
                Else
                End If

            End If


            home.str一覧定義_全 = str一覧定義_全
            home.strMode = gstrMode
            Dim lst参照元名 As New List(Of ListClass)
            ' The reference list is built with the same tab split and EH display rule as in
            ' 構成データ編集.
            For Each s In Split(_str参照リスト, vbTab)
                Dim strDisp As String = ""
                If s.Length > 1 Then
                    If s.Substring(0, 2) = "EH" Then
                        strDisp = s.Substring(2)
                    Else
                        strDisp = s
                    End If
                Else
                    strDisp = s
                End If
                Dim rec = New ListClass(intRowIndex, s, strDisp)
                lst参照元名.Add(rec)
            Next
            home.ComboBo_参照元.ItemsSource = lst参照元名

            home.lst基準コード = lstFcode

            Trace.WriteLine(DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & "③")
            home.ShowDialog()
            ' A cancel returns before any write-back, so the ByRef lstSP_CsvPlus keeps the list
            ' filled by Get_Parameter.
            If home.DialogResult = False Then
                strResultMode = "cancel"
                dicResult.Add("tankahyoresult", strResultMode)
                home.Dispose()
                home = Nothing
                Return False
            Else
            End If
            If _intdebug = 1 Then
                MessageBox.Show("追加データ編集③")
            End If
            ' After a non-cancel close, the dialog's list replaces the caller's ByRef list. It is
            ' run through Set_CsvPlusParameter with strCsvPlus again, and strCsvPlus is what is
            ' later stored as csv+.
            lstSP_CsvPlus = home.lstSP_CsvPlus

            viewmodel_jyoken.Set_CsvPlusParameter(lstSP_CsvPlus, strCsvPlus, 単価表コード, 単価表名)

            '改訂履歴から施工Ｐへ出力する項目

            str改訂履歴施工Ｐ = ""
            ' The history is rebuilt from the grid. For rows with a nonblank 改訂区分, all seven
            ' fields are added with PrmSet. Once the text is nonblank, a literal [改行] token goes
            ' before each further row, and the whole text then passes through KeywordHenkanToWord,
            ' whereas the read path split on vbCrLf after KeywordHenkanToKey.
            For i = 0 To home.GcSpreadGrid_改訂履歴.RowCount - 1
                Dim rec As String = ""
                Dim ki = "改訂年度,改訂区分,改訂内容_社内,改訂内容_社外,担当者,資料名,資料頁"
                For Each s In Split(ki, ",")
                    s = s.Trim
                    If String.IsNullOrWhiteSpace(s) = False Then
                        If String.IsNullOrWhiteSpace(home.GcSpreadGrid_改訂履歴(i, "改訂区分").Value) = False Then
                            Dim v As String = home.GcSpreadGrid_改訂履歴(i, s).Value
                            rec = skData.PrmSet(rec, s + "=" + v)
                        Else
                        End If
                    End If
                Next
                If String.IsNullOrWhiteSpace(str改訂履歴施工Ｐ) = False Then
                    str改訂履歴施工Ｐ += "[改行]"
                End If
                str改訂履歴施工Ｐ += rec
            Next
            str改訂履歴施工Ｐ = skData.KeywordHenkanToWord(str改訂履歴施工Ｐ)

            '工事区分_中の選択リストにCsvPlus中の「工事区分_中」を追加する
            Dim 追加コンボリスト As New List(Of SP_CsvPlus)
            ' The combo list is computed from the written-back strCsvPlus whatever the ending, but
            ' only the OK branch stores it.
            Dim newdic As Dictionary(Of String, String) = jp.dic追加コンボリスト_準備("", 追加コンボリスト, strCsvPlus, glstsp_Keisu)

            If home.str終了モード.Trim = "OK" Then
                dic.ValueSet(dicResult, "csv+", strCsvPlus)
                Dim str追加コンボリスト As String = ""
                Dim dd As New Dictionary(Of String, Object)
                ' The string-valued map is copied entry by entry into an Object-valued dictionary,
                ' the form handed to dicserialize. The serialized text is stored under 追加コンボリスト.
                For Each kvp In newdic
                    dd.Add(kvp.Key, kvp.Value)
                Next
                dic.dicserialize(0, dd, str追加コンボリスト)

                dic.ValueSet(dicResult, "追加コンボリスト", str追加コンボリスト)
                dic.ValueSet(dicResult, "改訂履歴施工Ｐ", str改訂履歴施工Ｐ)
                'リンク選択にもどす

                strResultMode = "ok"
                dicResult.Add("tankahyoresult", strResultMode)
                home.Dispose()
                home = Nothing
                Return True
            Else
            End If
            ' テスト and 参照実行 store csv+, the rebuilt history and the shared context fields, but no
            ' 追加コンボリスト.
            If home.str終了モード.Trim = "テスト" Then
                dic.ValueSet(dicResult, "csv+", strCsvPlus)
                dic.ValueSet(dicResult, "prokubu", gintProKubu)
                dic.ValueSet(dicResult, "施工パッケージ設定", _str施工パッケージ設定)
                dic.ValueSet(dicResult, "参照リスト", _str参照リスト)

                dic.ValueSet(dicResult, "改訂履歴施工Ｐ", str改訂履歴施工Ｐ)
                'リンク選択にもどす
                strResultMode = "テスト"
                dicResult.Add("tankahyoresult", strResultMode)
                home.Dispose()
                home = Nothing
                Return True
            Else
            End If
            ' The district after "[_]" is parsed the same way as in 構成データ編集.
            If home.str終了モード.Length > 3 Then
                If home.str終了モード.Trim.Substring(0, 4) = "参照実行" Then
                    dic.ValueSet(dicResult, "csv+", strCsvPlus)
                    strResultMode = "参照実行"
                    Dim 地区名 = ""
                    If Split(home.str終了モード, "[_]").Count > 1 Then
                        地区名 = Split(home.str終了モード, "[_]")(1)
                    Else
                    End If
                    dic.ValueSet(dicResult, "prokubu", gintProKubu)
                    dic.ValueSet(dicResult, "施工パッケージ設定", _str施工パッケージ設定)
                    dic.ValueSet(dicResult, "参照リスト", _str参照リスト)
                    dicResult.Add("参照基準単価地区", 地区名)
                    dic.ValueSet(dicResult, "改訂履歴施工Ｐ", str改訂履歴施工Ｐ)
                    dicResult.Add("tankahyoresult", strResultMode)
                    home.Dispose()
                    home = Nothing
                    Return True
                Else
                End If
            Else
            End If
            ' For an unrecognized ending, the values already written back to lstSP_CsvPlus and
            ' strCsvPlus remain even though the result is cancel.
            MessageBox.Show("施工パッケージ終了方法が不正です")
            strResultMode = "cancel"
            dicResult.Add("tankahyoresult", strResultMode)
            home.Dispose()
            home = Nothing
            Return False

        Catch ex As Exception
            ' A failure at any step, including a duplicate key added to dicResult, ends here with
            ' False after logging the message.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try
    End Function
End Class
