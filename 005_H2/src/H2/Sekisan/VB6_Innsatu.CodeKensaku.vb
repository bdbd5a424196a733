' Runs a code search for a caller that passes inputs and receives outputs through one dictionary,
' loading the application's global settings first when they are not already present. The found
' list can then be filtered against automatic-entry conditions and is turned into a string
' returned under "設計書自動読込対象一覧". A private parser turns a tab-separated condition-name file into a
' dictionary keyed by system code and writes per-line errors to a side file. BusyCheck checks
' update exclusivity on one of two Access databases, with one retry. The BackgroundWorker handlers
' run H2_Insatu.kaishi off the UI thread.
Imports System
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices
Imports System.IO
Imports System.Diagnostics
Imports SkClasses.Common.SkError
Imports SkClasses.Common.SkFile
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Imports DORVEVIA.Kiniri
Imports DORVEVIA.Innsatu
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2Classes.View

Imports H2.Innsatu
Imports H2.Kiniri
Namespace H2.Sekisan
Partial Public Class VB6_Innsatu

#Disable Warning BC42105 ' 値を返さない Function の最後にパスがありません
#Disable Warning BC42105 ' 値を返さない Function の最後にパスがありません

#Disable Warning BC42105 ' 値を返さない Function の最後にパスがありません

#Disable Warning BC42105 ' 値を返さない Function の最後にパスがありません

    ''' <summary>
    ''' 設計書基本項目参照
    ''' </summary>
    ''' <param name="gdicPrm">入力引数(ｷｰのみ必須)</param>
    ''' <returns>戻り値(キーに対する値を参照)</returns>
    ''' <remarks></remarks>
    Public Function コード検索(ByRef gdicPrm As Dictionary(Of String, Object)) As Boolean
        ' The list built here is thrown away, so the caller receives results only through gdicPrm,
        ' which the two-argument overload clears and refills.
        Try

            Dim lstItiran As New List(Of KensakuTaisyoMeisai_Model)

            Call コード検索(gdicPrm, lstItiran)

        Catch ex As Exception
            ' Exceptions raised here are logged as warnings with event ID 1 and reported as False.
            CType(System.Windows.Application.Current.Properties("eventlog"), SKEventLog).WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' 設計書基本項目参照
    ''' </summary>
    ''' <param name="gdicPrm">入力引数(ｷｰのみ必須)</param>
    ''' <param name="lstItiran">一覧リスト(コールド検索の場合は必須)</param>
    ''' <returns>戻り値(キーに対する値を参照)</returns>
    ''' <remarks></remarks>
    Public Function コード検索(ByRef gdicPrm As Dictionary(Of String, Object), ByRef lstItiran As List(Of KensakuTaisyoMeisai_Model)) As Boolean
        ' The strAllKensaku and strJyoken values stay Nothing unless gdicPrm holds both
        ' "単価表と指定条件の一覧" and "Pdf条件".
        Dim dic自動計上条件 As Dictionary(Of String, String) = Nothing
        Dim blnAllKensaku As Boolean = False
        Dim strJyoken1 As String = Nothing
        Dim strJyoken2 As String = Nothing
        Dim strJyoken3 As String = Nothing
        Dim strAllKensaku1 As String = Nothing
        Dim strAllKensaku2 As String = Nothing
        Dim strAllKensaku3 As String = Nothing

        Try

            ' Any missing key falls back to "", so an absent 対象区分 or 基準歩掛年月日 is handled the same
            ' as a blank one.
            Dim strコード As String = CStr(skDic.ValueGet(gdicPrm, "コード", ""))
            Dim is完全一致 As Boolean = CBool(skDic.ValueGet(gdicPrm, "完全一致", ""))
            Dim str対象区分 As String = CStr(skDic.ValueGet(gdicPrm, "対象区分", ""))
            Dim str基準歩掛年月日 As String = CStr(skDic.ValueGet(gdicPrm, "基準歩掛年月日", ""))

            Dim dicパラメータセンタ As New Dictionary(Of String, Object)
            ' Both keys only need to exist, and they may be empty. Condition filtering
            ' (blnAllKensaku) runs only when 対象区分 is also blank, so a detail-level search never
            ' reaches the filtering block below.
            If gdicPrm.ContainsKey("単価表と指定条件の一覧") AndAlso gdicPrm.ContainsKey("Pdf条件") Then
                If String.IsNullOrWhiteSpace(str対象区分) Then
                    'PDF取得対象(明細単位では取得しない)
                    blnAllKensaku = True
                End If
                strAllKensaku1 = CStr(skDic.ValueGet(gdicPrm, "単価表と指定条件の一覧", ""))
                strAllKensaku2 = CStr(skDic.ValueGet(gdicPrm, "発注者", ""))
                strAllKensaku3 = CStr(skDic.ValueGet(gdicPrm, "Pdf条件", ""))
                strJyoken1 = CStr(skDic.ValueGet(gdicPrm, "A011", ""))
                strJyoken2 = CStr(skDic.ValueGet(gdicPrm, "A012", ""))
                strJyoken3 = CStr(skDic.ValueGet(gdicPrm, "A014", ""))
            End If

            ' Reuses the priority-ordered settings already held in Global_Variable. Otherwise the
            ' startup stages run in this order: global startup, ini file, variable setup, then
            ' data loading with gdicPrm. If any stage returns False, dicパラメータセンタ stays the empty
            ' dictionary created above.
            If IsNothing(Global_Variable) = False AndAlso
                DirectCast(Global_Variable.dicパラメータセンタ_優先順, Dictionary(Of String, Object)).Count > 0 Then
                dicパラメータセンタ = Global_Variable.dicパラメータセンタ_優先順
            Else
                Dim cApp As New ApplicationSub
                '----------------------------------------------------------------------
                ' 参照渡し
                '   Application_Startupと同等の処理をする
                '----------------------------------------------------------------------
                If cApp.VB6_Application_Startup_Global() Then
                    '10000:通常レート単金 12000:着工使用辞書 99999:自動転送用(インメモリ)
                    Global_Variable = DirectCast(System.Windows.Application.Current.Properties("variable"), Global_Variable)
                    '環境ファイル
                    cApp.Application_Startup_IniFile()

                    ' ProKubu and ProMode come from the caller, defaulting to 0 and 2. They are
                    ' set before Application_Startup_Variable runs, so that stage sees them.
                    Global_Variable.Program_Kubu = CInt(skDic.ValueGet(gdicPrm, "ProKubu", 0))
                    Global_Variable.Program_Mode = CInt(skDic.ValueGet(gdicPrm, "ProMode", 2))

                    Gloval_Protect = DirectCast(System.Windows.Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)
                    Gloval_Protect.ProKubu = CInt(skDic.ValueGet(gdicPrm, "ProKubu", 0))

#Disable Warning BC42016 ' 暗黙的な型変換です。
                    If cApp.Application_Startup_Variable() Then
#Enable Warning BC42016 ' 暗黙的な型変換です。
                        cApp.VB6_Application_Startup_Data(gdicPrm)
                        ' The data stage has built the priority-ordered settings: this search uses them.
                        dicパラメータセンタ = Global_Variable.dicパラメータセンタ_優先順
                    End If
                End If
            End If

            Dim cK As New Kiniri_ViewModel
            Dim cViewModelKensaku As New ViewModel_Kensaku
            ' The parameter settings and the base date are placed in cK.dic設定 before either search
            ' call below.
            skDic.ValueSet(cK.dic設定, "パラメータセンタ", dicパラメータセンタ)
            skDic.ValueSet(cK.dic設定, "歩掛年月", str基準歩掛年月日)

            ' Blank 対象区分 uses cK.コード検索; otherwise the 直工明細 variant also receives the section.
            ' Either way lstItiran is replaced by the returned list rather than filled, and the
            ' caller sees the new list through ByRef.
            If String.IsNullOrWhiteSpace(str対象区分) Then
                lstItiran = cK.コード検索(strコード, dicパラメータセンタ)
            Else
                lstItiran = cK.コード検索_直工明細(strコード, dicパラメータセンタ, str対象区分)
            End If

            If blnAllKensaku = True Then
                '@20190813
                '単価表と指定条件の一覧 が無ければ取得する
                If String.IsNullOrEmpty(strAllKensaku1) = True Then
                    Dim dic自動計上設定 As Dictionary(Of String, Object) = Nothing
                    If dicパラメータセンタ IsNot Nothing AndAlso dicパラメータセンタ.ContainsKey("自動計上設定") = True Then
                        ' Copies the entries so that forcing the 引継ぎ flag to "1" changes only the
                        ' copy, never the shared 自動計上設定 inside dicパラメータセンタ. The copy is shallow.
                        Dim dicTmp As Dictionary(Of String, Object) = TryCast(dicパラメータセンタ("自動計上設定"), Dictionary(Of String, Object))
                        If dicTmp IsNot Nothing Then
                            dic自動計上設定 = New Dictionary(Of String, Object)

                            dic自動計上設定.Clear()

                            For Each kvp As KeyValuePair(Of String, Object) In dicTmp
                                Dim sTmp As String = kvp.Key
                                If sTmp = "引継ぎによる自動計上フラグ" Then
                                    '注意.一時的フラグ
                                    dic自動計上設定.Add(kvp.Key, "1")
                                Else
                                    dic自動計上設定.Add(kvp.Key, kvp.Value)
                                End If
                            Next
                        End If
                    End If

                    '20171017
                    Dim strJidoSekisan As String = Nothing
                    ' ProJidoSekisan is set to "1" only for the duration of the 施工P_市場単価_一覧 call,
                    ' and the saved value is put back afterwards.
                    If cK.dic設定.ContainsKey("ProJidoSekisan") = True Then
                        strJidoSekisan = CStr(cK.dic設定("ProJidoSekisan"))
                        cK.dic設定("ProJidoSekisan") = "1"
                    End If

                    '詳細は「tagExperience_a.tankahyo.xlsx」参照

                    If dic自動計上設定 Is Nothing Then
                        ' With no copy made, the shared entry is used directly. A missing "自動計上設定"
                        ' key or a non-dictionary value throws, and the outer handler returns
                        ' False.
                        dic自動計上設定 = DirectCast(dicパラメータセンタ("自動計上設定"), Dictionary(Of String, Object))
                    End If
                    dic自動計上条件 = cViewModelKensaku.施工P_市場単価_一覧("市場単価",
                                                                           strAllKensaku2,
                                                                           dic自動計上設定,
                                                                           cK.dic設定)

                    If cK.dic設定.ContainsKey("ProJidoSekisan") = True Then
                        cK.dic設定("ProJidoSekisan") = strJidoSekisan
                    End If

                    ' An empty result is stored as the marker "設定なし". Otherwise {"A"="1","B"="2"}
                    ' becomes "A=1|B=2". This is the same form the parsing branch below reads
                    ' back, so a caller can pass it in next time and skip rebuilding.
                    If dic自動計上条件 Is Nothing OrElse
                        dic自動計上条件.Count = 0 Then
                        strAllKensaku1 = "設定なし"
                    Else
                        Dim sb As New Text.StringBuilder
                        sb.Clear()
                        For Each kvp As KeyValuePair(Of String, String) In dic自動計上条件
                            If sb.Length > 0 Then
                                sb.Append("|")
                            End If
                            sb.Append(kvp.Key)
                            sb.Append("=")
                            sb.Append(kvp.Value)
                        Next
                        strAllKensaku1 = sb.ToString
                        sb.Clear()
                    End If

                ElseIf strAllKensaku1 = "設定なし" Then
                    dic自動計上条件 = Nothing
                Else
                    dic自動計上条件 = New Dictionary(Of String, String)
                    dic自動計上条件.Clear()
                    ' Each piece is split at its first "=", so "A=1|B=x=y" gives A→"1" and
                    ' B→"x=y". A piece without "=" (IndexOf returns -1) or a repeated key throws,
                    ' and the outer handler returns False.
                    Dim saTmp() As String = strAllKensaku1.Split("|"c)
                    Dim ss As String = ""
                    Dim intIndexOf As Integer = -1
                    For Each ss In saTmp
                        intIndexOf = ss.IndexOf("=")
                        dic自動計上条件.Add(ss.Substring(0, intIndexOf), ss.Substring(intIndexOf + 1))
                    Next
                End If

                ' With no conditions, lstItiran is left exactly as the search returned it.
                If dic自動計上条件 Is Nothing OrElse
                  dic自動計上条件.Count = 0 Then
                    '単価表とユーザ指定条件の一覧 が無ければ終了
                Else
                    For Each kensaku As KensakuTaisyoMeisai_Model In lstItiran
                    Next

                    ' Filters lstItiran against the conditions, using the A011, A012 and A014
                    ' values, the code and the Pdf condition.
                    cViewModelKensaku.Yobidashi_Shiborikomi_比較条件チェック(dic自動計上条件, lstItiran, strJyoken1, strJyoken2, strJyoken3, strコード, strAllKensaku3, Nothing)

                    ' After filtering, more than one remaining item counts as no match, so the
                    ' list passed on holds one item or none.
                    If lstItiran.Count > 1 Then
                        lstItiran.Clear()
                    End If
                End If
            End If

            '20171017
            Dim str設計書 As String = ""
            Dim str単価表 As String = ""

            ' Options for the string conversion: the code goes under A004, the mode is "コード検索" and
            ' the base date under 歩掛年月. The other keys are present but empty.
            Dim dic As New Dictionary(Of String, Object)
            dic.Add("公共建築", "")
            dic.Add("A014", "")
            dic.Add("A004", strコード)
            dic.Add("複数明細表示", "")
            dic.Add("モード", "コード検索")
            dic.Add("歩掛年月", str基準歩掛年月日)


            str設計書 = cViewModelKensaku.lstTankahyoItiran_Hyoji_To_文字列(str単価表, dic, lstItiran)

            ' Inputs are discarded here. From now on gdicPrm holds only the output keys.
            ' "単価表と指定条件の一覧" is added only on the filtering path, so the caller can pass it back on
            ' the next call.
            gdicPrm.Clear()

#Disable Warning BC42016 ' 暗黙的な型変換です。
            gdicPrm.Add("工種別歩掛年月日", skDic.valueGet2(dicパラメータセンタ, "基本入力設定[,]工種別歩掛年月日", ""))
            gdicPrm.Add("工種番号指定機能", skDic.valueGet2(dicパラメータセンタ, "基本入力設定[,]工種番号指定機能", ""))
#Enable Warning BC42016 ' 暗黙的な型変換です。
            gdicPrm.Add("コード", strコード)
            gdicPrm.Add("設計書自動読込対象一覧", str設計書)
            If blnAllKensaku = True Then
                gdicPrm.Add("単価表と指定条件の一覧", strAllKensaku1)
            End If

        Catch ex As Exception
            ' Errors are shown to the user and logged. gdicPrm keeps whatever state it had when
            ' the exception occurred, so callers must check the return value before reading it.
            System.Windows.MessageBox.Show(ex.Message)
            CType(System.Windows.Application.Current.Properties("eventlog"), SKEventLog).WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Returns an empty dictionary when the input file is missing, when either file is in use, or
    ''' on any exception. Otherwise it returns system code → entries, where each entry is fields 1–5
    ''' joined by "[,]" and entries of one code are joined by tabs.
    ''' </summary>
    Private Function EH_条件名称データ取り込み(strFilePath As String) As Dictionary(Of String, String)
        Try
#Disable Warning BC42105 ' 値を返さない Function の最後にパスがありません
            '条件名称データ作成手順
            'データ作成(4.6対応表_補正.xlsx)
            '削除:下の方に4.0創生と4.6対応表Ccode_20170304_#.xlsx の一部が入っている
            '以下のパターンを全部削除する(残す箇所もある)
            'B51	SP105	ラス張り、下地塗り(石膏ボード等胴縁)		10
            'B51	SP105	中塗り	全下地				17
            'B51	SP105	ラス張り、下地塗り(石膏ボード等胴縁)	幅0.5m以上1.0m以下 下地面積 天井面				20
            'B51	SP105	上塗り	全下地	過大幅、窓・複雑形状等		26	26
            '削除した結果:空白行は削除[データ]編集でCTRL+Yで処理
            'CTRL+F-置換:置換と「すべて置換」->部分一致COUNT
            '[米印]1	;[米印]2	;[米印]3	;[米印]4	;[米印]5	->	最後の[空白]行と置き換え
            '1行のデータは含まれていない事を確認する()
            '項目を追加(項目数を合わせる)
            '4.6_変更名称

            '書式
            'CP.東京都コード	創生	4.6条件名	年度コード	日コード	フラグ(27=TAB)
            'SP101	B43	組積工(壁組積工) いわゆるﾌﾞﾛｯｸ([格子大][網代]等)([根入れｺﾝｸﾘｰﾄなし])([ｼｰﾙ張り])	11		
            'SP101	B43	組積工(壁組積工) いわゆるﾌﾞﾛｯｸ([格子大][網代]等)([根入れｺﾝｸﾘｰﾄ造])	33		
            'SP101	B43	組積工(諸雑工) ([屋内])	90		

            '創生項目へ変更名称項目を組込む[例：『B43』][TAB]組積工(壁組積工) いわゆるﾌﾞﾛｯｸ([格子大][網代]等)([根入れｺﾝｸﾘｰﾄなし])([ｼｰﾙ張り])

            'Latest_Log/Null_name_y-00-000(条件名称)01.txt	

            '東京都との整合
            '条件データを対応表Ccodeに一括変換
            '東京都省略記号を除外
            Dim strFilePath_Input As String = "C:\Work\2017_東京都条件名対応表_追加.txt"
            Dim strFilePath_Error As String = "C:\Work\2017_東京都条件名対応表_追加_err.txt"
            ' With a path given, the error file name replaces ".txt" with "_err.txt", e.g. "x.txt"
            ' → "x_err.txt". Without one, the fixed defaults above are used.
            If String.IsNullOrWhiteSpace(strFilePath) = False Then
                strFilePath_Input = strFilePath
                strFilePath_Error = Replace(strFilePath, ".txt", "_err.txt")
            End If

            Dim cFile As New SkFile
            Dim strAryLine() As String = {}
            Dim cString As New SkStringData
            Dim strErr As String = ""
            Dim dicRtn As New Dictionary(Of String, String)
            Dim strMotoSysCod As String = "開始"
            Dim strTmpData As String = ""
            Dim strTmpErr As String = ""

            If FileIO.FileSystem.FileExists(strFilePath_Input) = False Then
                System.Windows.MessageBox.Show("[" & strFilePath_Input & "]がありません。")
                Return New Dictionary(Of String, String)
            End If

            If cFile.CheckFileUsing(strFilePath_Input) = True Then
                System.Windows.MessageBox.Show("[" & strFilePath_Input & "]使用中です。")
                Return New Dictionary(Of String, String)
            End If

            If cFile.CheckFileUsing(strFilePath_Error) = True Then
                System.Windows.MessageBox.Show("[" & strFilePath_Error & "]使用中です。")
                Return New Dictionary(Of String, String)
            End If


            cFile.Textfile_Input(strFilePath_Input, strAryLine)
            For i As Integer = 0 To strAryLine.Count - 1
                ' Each line is split on tabs. A line with fewer than four fields (a blank line,
                ' for instance) throws on indexing, and the whole import then returns an empty
                ' dictionary.
                Dim strLine() As String = Split(strAryLine(i), vbTab)
                strTmpErr = ""
                If strLine.Count <> 6 Then
                    strTmpErr = "行の項目数が正しくありません。6項目が正解です。->" & strLine.Count
                End If
                ' This assignment replaces any earlier message instead of appending, so a bad
                ' system code hides a wrong field count. The later checks append with ":"
                ' separators.
                If strLine(0).Trim.StartsWith("B") = False Then
                    strTmpErr = "システムコードが正しくありません。->" & strLine(0).Trim
                End If
                If strLine(1).Trim.StartsWith("SP") = False Then
                    If String.IsNullOrWhiteSpace(strTmpErr) = False Then strTmpErr = strTmpErr & ":"
                    strTmpErr = strTmpErr & "東京都コードが正しくありません。->" & strLine(1).Trim
                End If
                If strLine(2).Trim.Length < 3 OrElse
                    cString.Isアルファベット(CChar(strLine(2).Trim.Substring(0, 1))) = False Then
                    If String.IsNullOrWhiteSpace(strTmpErr) = False Then strTmpErr = strTmpErr & ":"
                    strTmpErr = strTmpErr & "　条件名が正しくありません。->" & strLine(2).Trim
                End If
                If strLine(3).Trim.Length < 3 Then
                Else
                    If IsNumeric(strLine(3).Trim.Substring(0, 2)) = False Then
                    End If
                End If

                ' Only error-free lines are grouped, by consecutive system code. For lines B1 a,
                ' B1 b, B2 c: the first line sets the current code to B1 and data to "a", the
                ' second makes it "a<TAB>b", and at B2 the B1 group is stored and data restarts as
                ' "c". The final group is stored after the loop.
                If String.IsNullOrWhiteSpace(strTmpErr) Then
                    If strMotoSysCod = "開始" Then
                        strMotoSysCod = strLine(0).Trim
                    End If
                    If strMotoSysCod <> strLine(0).Trim Then
                        'Key重複回避
                        If dicRtn.ContainsKey(strLine(0).Trim) = False Then
                            dicRtn.Add(strMotoSysCod, strTmpData)
                            strMotoSysCod = strLine(0).Trim
                            strTmpData = strLine(1).Trim & "[,]" & strLine(2).Trim & "[,]" & strLine(3).Trim & "[,]" & strLine(4).Trim & "[,]" & strLine(5).Trim
                        Else
                            If String.IsNullOrWhiteSpace(strTmpErr) = False Then strTmpErr = strTmpErr & ":"
                            strTmpErr = strTmpErr & "システムコードが重複しています。->" & strLine(0).Trim
                        End If
                    Else
                        If String.IsNullOrWhiteSpace(strTmpData) = False Then
                            strTmpData = strTmpData & vbTab
                        End If
                        strTmpData = strTmpData & strLine(1).Trim & "[,]" & strLine(2).Trim & "[,]" & strLine(3).Trim & "[,]" & strLine(4).Trim & "[,]" & strLine(5).Trim
                    End If
                End If
                ' Errors accumulate as "index:message" lines joined by CrLf, with a zero-based
                ' line index.
                If String.IsNullOrWhiteSpace(strErr) = False AndAlso
                    String.IsNullOrWhiteSpace(strTmpErr) = False Then
                    strErr = strErr & vbCrLf
                End If
                If String.IsNullOrWhiteSpace(strTmpErr) = False Then
                    strErr = strErr & i.ToString & ":" & strTmpErr
                End If
            Next

            ' Flushes the last group. A key clash here is reported under the last line's index
            ' (Count - 1).
            If String.IsNullOrWhiteSpace(strTmpData) = False Then
                If dicRtn.ContainsKey(strMotoSysCod) = True Then
                    '変なデータ
                    If String.IsNullOrWhiteSpace(strTmpErr) = False Then strTmpErr = strTmpErr & ":"
                    strTmpErr = strTmpErr & "システムコードが重複しています。->" & strMotoSysCod.Trim
                Else
                    dicRtn.Add(strMotoSysCod, strTmpData)
                End If
            End If

            If String.IsNullOrWhiteSpace(strErr) = False AndAlso
                    String.IsNullOrWhiteSpace(strTmpErr) = False Then
                strErr = strErr & vbCrLf
            End If
            If String.IsNullOrWhiteSpace(strTmpErr) = False Then
                strErr = strErr & CStr(strAryLine.Count - 1.ToString) & ":" & strTmpErr
            End If

            ' The error text is written on every pass that reaches this point, even when it is
            ' empty.
            cFile.Textfile_Output(strFilePath_Error, strErr)

            If String.IsNullOrWhiteSpace(strErr) = False Then
                System.Windows.MessageBox.Show("データに不正な情報がありました。->" & strFilePath_Error)
            End If
            Return dicRtn
        Catch ex As Exception
            Return New Dictionary(Of String, String)
        End Try
#Disable Warning BC42105 ' 値を返さない Function の最後にパスがありません
    End Function

    ''' <summary>
    ''' Returns True when sekisanno is 4 or the exclusivity check passes. A ".tmp" data path (any
    ''' letter case) selects the 設計書 database, and any other path selects the 作業 database. The
    ''' connection string is stored in Global_Variable before the check.
    ''' </summary>
    Private Function BusyCheck(ByRef sbErroeMsg As System.Text.StringBuilder, ByRef dicPrm As Dictionary(Of String, Object), ByRef blnRet As Boolean) As Boolean
        Dim eventlog As SKEventLog = TryCast(System.Windows.Application.Current.Properties("eventlog"), SKEventLog)
        Dim filelog As SKFileLog = TryCast(System.Windows.Application.Current.Properties("filelog"), SKFileLog)
        Try
            Dim cSkDic As New SkClasses.Common.Dictionary
            Dim strData As String = CStr(cSkDic.ValueGet(dicPrm, "data", ""))
            ' Sekkeisyo_Data is set as a side effect on every call, including when sekisanno is 4.
            Me.Global_Variable.Sekkeisyo_Data = (System.IO.Path.GetExtension(strData).ToLower = ".tmp")
            Dim intSekkeisyoNo As Integer = CInt(cSkDic.ValueGet(dicPrm, "sekkeisyono", 0))
            Dim intSekisanNo As Integer = CInt(cSkDic.ValueGet(dicPrm, "sekisanno", 0))
            If intSekisanNo <> 4 Then
                'データの排他チェック
                If Me.Global_Variable.Sekkeisyo_Data Then
                    Me.Global_Variable.CS_Sekkeisyo = skDBAccess.Get_ConnectionString("Microsoft.ACE.OLEDB.12.0",
                                                              strData,
                                                              Me.Global_Variable.Workgroup_FilePath,
                                                              Global_Const.CT_SEKKEISYO_TBL.PASSWORD,
                                                              "CTﾕｰｻﾞｰ",
                                                              "<DB_USER_PASSWORD>")
                    Dim cData As New DataManager_Sekkeisyo(Me.Global_Variable.CS_Sekkeisyo)

                    ' Because of AndAlso, the second call runs only if the first returns False,
                    ' which gives one retry. Failure is declared only when both attempts fail.
                    If cData.VB6MDB更新排他Check(intSekkeisyoNo, intSekisanNo, 500, 2) = False AndAlso
                        cData.VB6MDB更新排他Check(intSekkeisyoNo, intSekisanNo, 500, 2) = False Then
                        sbErroeMsg.AppendLine("データ関連 エラー")
                        sbErroeMsg.AppendLine("データの同期に失敗しました。")
                        sbErroeMsg.AppendLine()
                        sbErroeMsg.AppendLine("再度、実行してください。")
                        sbErroeMsg.AppendLine("繰り返してもエラーが発生する場合は弊社サポートまでご連絡ください。")
                        ' The user-facing message goes into dicPrm under "innsaturesult". The
                        ' caller's StringBuilder is then set to Nothing through ByRef, so the
                        ' caller must not use it after a False result.
                        cSkDic.ValueSet(dicPrm, "innsaturesult", sbErroeMsg.ToString)
                        sbErroeMsg.Clear()
                        sbErroeMsg = Nothing
                        blnRet = False
                        eventlog.WriteEntry(String.Format("データの同期に失敗しました。設計書ID(L000)={0}、積算No(L001)={1}", intSekkeisyoNo, intSekisanNo), EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
                        filelog.Append(String.Format("データの同期に失敗しました。設計書ID(L000)={0}、積算No(L001)={1}", intSekkeisyoNo, intSekisanNo), EventLogEntryType.Warning, 1)
                        Return False
                    End If

                Else
                    Me.Global_Variable.CS_Sagyo = skDBAccess.Get_ConnectionString("Microsoft.ACE.OLEDB.12.0",
                                                              strData,
                                                              Me.Global_Variable.Workgroup_FilePath,
                                                              Global_Const.CT_SAGYO_TBL.PASSWORD,
                                                              "CTﾕｰｻﾞｰ",
                                                              "<DB_USER_PASSWORD>")
                    ' Same exclusivity check and failure handling as the 設計書 branch, against the
                    ' 作業 connection.
                    Dim cData As New DataManager_Sagyo(Me.Global_Variable.CS_Sagyo)

                    If cData.VB6MDB更新排他Check(intSekkeisyoNo, intSekisanNo, 500, 2) = False AndAlso
                        cData.VB6MDB更新排他Check(intSekkeisyoNo, intSekisanNo, 500, 2) = False Then
                        sbErroeMsg.AppendLine("データ関連 エラー")
                        sbErroeMsg.AppendLine("データの同期に失敗しました。")
                        sbErroeMsg.AppendLine()
                        sbErroeMsg.AppendLine("再度、実行してください。")
                        sbErroeMsg.AppendLine("繰り返してもエラーが発生する場合は弊社サポートまでご連絡ください。")
                        cSkDic.ValueSet(dicPrm, "innsaturesult", sbErroeMsg.ToString)
                        sbErroeMsg.Clear()
                        sbErroeMsg = Nothing
                        blnRet = False
                        eventlog.WriteEntry(String.Format("データの同期に失敗しました。設計書ID(L000)={0}、積算No(L001)={1}", intSekkeisyoNo, intSekisanNo), EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
                        filelog.Append(String.Format("データの同期に失敗しました。設計書ID(L000)={0}、積算No(L001)={1}", intSekkeisyoNo, intSekisanNo), EventLogEntryType.Warning, 1)
                        Return False
                    End If

                End If
            End If
            Return True
        Catch ex As Exception
            ' Unexpected errors beep and log the full exception with event ID 6 to whichever logs
            ' exist. blnRet is left unchanged here.
            Beep()
            If eventlog IsNot Nothing Then eventlog.WriteEntry(ex.ToString, EventLogEntryType.Warning, 6, Nothing, Nothing, Nothing)
            If filelog IsNot Nothing Then filelog.Append(ex.ToString, EventLogEntryType.Warning, 6)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' kaishi runs to completion on the worker thread. Cancellation is checked only after it
    ''' returns, so a cancel request marks the result as cancelled but does not interrupt the work.
    ''' </summary>
    Private Sub backgroundworker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim backgroundworker As System.ComponentModel.BackgroundWorker = DirectCast(sender, System.ComponentModel.BackgroundWorker)
        Dim cInmemory As New H2.Innsatu.H2_Insatu

        Call cInmemory.kaishi()
        If backgroundworker.WorkerSupportsCancellation Then
            If backgroundworker.CancellationPending Then
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The completion handler takes no action, whether the work finished or was cancelled.
    ''' </summary>
    Private Sub backgroundworker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        If e.Cancelled Then

        End If

    End Sub

End Class
End Namespace
