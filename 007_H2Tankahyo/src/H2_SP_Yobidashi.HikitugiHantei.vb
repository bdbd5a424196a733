' Decides which list entry of a condition item should be carried over automatically, and also
' hosts a base-price dialog, a base-price revision window and two small helpers. 自動積上_引継判定 tries
' several rules in turn: 諸雑費 settings, PDF detail-list matching, exact matching by price-table
' code, a single numeric item, the shared matcher, and finally the client's 自動確定初期値. Every route
' puts its answer in dicNet under "strJyokenti". 自動積上_引継判定_明細一覧参照 serves the pdf明細一覧 route and may
' also leave "数値入力値" in the same dictionary.
Option Strict Off
Option Explicit On

Imports H2.Tankahyo.Freeword
Imports System.Text.RegularExpressions
Imports H2Classes.ViewModel
Imports Microsoft.Office.Interop

Partial Public Class H2_SP_Yobidashi

    ''' <summary>
    ''' Same as the two-argument overload with 保守Mode False.
    ''' </summary>
    Public Function ShowKijunTanka(ByRef dicPrm As Generic.Dictionary(Of String, Object)) As Boolean
        Return ShowKijunTanka(dicPrm, False)
    End Function
    ''' <summary>
    ''' Returns True only when the dialog is closed with OK and the view model yields the edited
    ''' base price. The edited price is then written into dicPrm under both key spellings, so
    ''' readers of either key see the same value.
    ''' </summary>
    Public Function ShowKijunTanka(ByRef dicPrm As Generic.Dictionary(Of String, Object), ByVal 保守Mode As Boolean) As Boolean
        Dim skdic As New SkClasses.Common.Dictionary
        Try
            Dim v As New View_SP_Kijuntanka(dicPrm, 保守Mode)

            v.ShowDialog()
            ' Cancelling or closing the window leaves dicPrm untouched and returns False.
            If v.OKClose = True Then
                Dim str基準単価 As String = ""
                If v.ViewModel_SP_KijunTanka.Get_SP_UserKijunTankaData(str基準単価) = True Then
                    Call skdic.ValueSet(dicPrm, "基準単価_編集", str基準単価)
                    Call skdic.ValueSet(dicPrm, "基準単価編集", str基準単価)
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            ' Any failure while building or showing the dialog is written to both the event log
            ' and the file log, and reported as False rather than thrown.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            Call myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns True however the window is closed, so callers cannot tell whether anything was
    ''' revised.
    ''' </summary>
    Private Function 基礎単価改訂(ByRef dicNet As Generic.Dictionary(Of String, Object)) As Boolean
        Dim v As New H2Classes.View.View_単価資料変換
        ' The window revises the caller's base prices (T010) in dicNet, which the run reads next.
        v.dic設定 = dicNet
        Call v.ShowDialog()
        Dim bln As Boolean = True
        Return bln
    End Function
    ''' <summary>
    ''' Writes the bounding columns and rows of Range1's merged area into the ByRef outputs. When
    ''' Range1 is not merged, the outputs keep whatever the caller passed in.
    ''' </summary>
    Private Sub エクセルRange範囲(ByVal Range1 As Excel.Range, ByRef intCol1 As Integer, ByRef intRow1 As Integer, ByRef intCol2 As Integer, ByRef intRow2 As Integer)
        Dim objExcel As New SkClasses.Common.SkExcel
        Dim intMin_col As Integer, intMin_row As Integer, intMax_col As Integer, intMax_row As Integer, intCol As Integer, intRow As Integer

        ' -1 means "not yet seen". The minimum is taken from the first cell and the maximum from
        ' any larger value. For a merge area B2:D3 this gives the bounds of B2 and D3.
        If Range1.MergeCells = True Then
            intMin_col = -1 : intMin_row = -1 : intMax_col = -1 : intMax_row = -1 : intCol = -1 : intRow = -1
            For Each cell In Range1.MergeArea
                ' Address comes back in absolute form such as "$B$2", so the dollar signs are
                ' stripped before it is split into column and row.
                Call objExcel.ExcelColRowBunkatu(skData.skReplace(cell.Address, "$", ""), intCol, intRow)
                If intMax_col < intCol Then intMax_col = intCol
                If intMax_row < intRow Then intMax_row = intRow
                If intMin_col = -1 OrElse intMin_col > intCol Then intMin_col = intCol
                If intMin_row = -1 OrElse intMin_row > intRow Then intMin_row = intRow
            Next
            intCol1 = intMin_col : intRow1 = intMin_row : intCol2 = intMax_col : intRow2 = intMax_row
        End If
    End Sub

    ''' <summary>
    ''' Returns "" for Nothing. Otherwise it removes half- and full-width spaces, keeps each CRLF as
    ''' a single separator and drops lone CR or LF.
    ''' </summary>
    Private Function 空白除去(ByVal str文字列 As String) As String
        If IsNothing(str文字列) Then Return ""
        str文字列 = skData.skReplace(str文字列, " ", "")
        str文字列 = skData.skReplace(str文字列, "　", "")
        ' The spaces are removed before this step, so the only separators left in the result are
        ' the ones that came from line breaks.
        str文字列 = skData.skReplace(str文字列, Chr(13) & Chr(10), " ")
        str文字列 = skData.skReplace(str文字列, Chr(13), "")
        str文字列 = skData.skReplace(str文字列, Chr(10), "")
        Return StrConv(StrConv(str文字列, VbStrConv.Wide), VbStrConv.Uppercase)
    End Function

    ''' <summary>
    ''' On success, dicNet is usually replaced by a single "strJyokenti" entry and True is returned.
    ''' The exact-match and single-numeric routes instead add the key to the existing contents. Any
    ''' exception, including a missing required key, shows a message box, is logged and returns
    ''' False.
    ''' </summary>
    Public Function 自動積上_引継判定(ByRef dicNet As Generic.Dictionary(Of String, Object)) As Boolean
        Call グローバル変数初期化()
        Dim st条件項目 As String = Nothing
        Try
            Dim vmKensaku As New ViewModel_Kensaku
            Dim skdic As New SkClasses.Common.Dictionary
            gstrMode = "自動積上_引継判定"

            ' With no input, the parameters are read from a sample text file in which each line is
            ' a key, a space and a value. A repeated key makes Add throw, so the method returns
            ' False.
            If IsNothing(dicNet) OrElse dicNet.Count = 0 Then
                Dim objFile As New SkClasses.Common.SkFile.SkFile
                Dim strText As String = ""
                Call objFile.Textfile_Input("C:\H2\H2.Tankahyo\H2_SekoPackage\Sample\h2Tankahyo_自動積上_引継判定_VB6toWPF10.txt", strText)
                Dim strLines As String() = Split(strText, vbCrLf)
                For Each strLine As String In strLines
                    If Not String.IsNullOrWhiteSpace(strLine) Then
                        Dim strKey As String = ""
                        Dim strValue As String = ""
                        ' A line without a space becomes a key with an empty value. Otherwise the
                        ' split is at the first space, so the value may itself contain spaces.
                        If strLine.IndexOf(" ") = -1 Then
                            strKey = strLine
                        Else
                            strKey = strLine.Substring(0, strLine.IndexOf(" ")).Trim
                            strValue = strLine.Substring(strLine.IndexOf(" ")).Trim
                            ' A blank or "0" night-surcharge value is stored as "なし".
                            If strKey = "夜間割増引継" Then
                                If String.IsNullOrWhiteSpace(strValue) OrElse strValue.Trim = "0" Then
                                    strValue = "なし"
                                End If
                            End If
                        End If
                        dicNet.Add(strKey, strValue)
                    End If
                Next
            End If

            ' These two keys are read without a default, so their absence ends the run in the
            ' catch block.
            Dim str区分 As String = dicNet("区分")
            Dim str発注者 As String = dicNet("条件_発注者")

            Dim Rfl = New List(Of ListClass)
            Dim idd As Integer = 0
            Dim strカンマ As String = skdic.ValueGet(dicNet, "条件項目リスト", "")
            Dim str初期値 As String = skdic.ValueGet(dicNet, "条件_発注者", "")
            ' The list is one entry per "[改行]", with fields separated by "[タブ]"; the M900 field
            ' holds further parameters.
            Dim strリスト1 As String() = Split(strカンマ, "[改行]")
            For Each strBuf As String In strリスト1
                Dim strバラバラ1 As String = skData.PrmGet(strBuf, "M900", "[タブ]")
                Dim str初期値名単価表 As String = skData.PrmGet(strバラバラ1, "自動確定初期値")
                Dim lc As New ListClass
                lc.ID = idd
                ' An entry gets ID -1 when its 自動確定初期値 contains the client name. If the client is
                ' blank, Contains("") is True, so every entry with a non-blank 自動確定初期値 gets -1.
                If Not String.IsNullOrWhiteSpace(str初期値名単価表) AndAlso str初期値名単価表.Contains(str初期値.Trim) = True Then
                    lc.ID = -1
                Else
                    lc.ID = idd
                    str初期値名単価表 = ""
                End If
                ' Only entries with a non-blank リスト名 are added to Rfl. idd advances only for
                ' those, so IDs count added entries, not source lines.
                Dim strName As String = skData.PrmGet(strBuf, "リスト名", "[タブ]").Trim
                If Not String.IsNullOrWhiteSpace(strName) Then
                    strName = 条件値の先頭の番号を除く(str区分, str発注者, strName)
                    idd += 1
                    lc.Name = strName
                    lc.Disp = lc.Name
                    Rfl.Add(lc)
                End If
            Next
            st条件項目 = skdic.ValueGet(dicNet, "条件タイトル", "")
            ' For 諸雑費 the answer comes from 諸雑費条件判定 over the 自動計上設定 section. A blank answer falls
            ' through to the general rules below.
            If st条件項目 = "諸雑費の選択" Then
                Dim str摘要コード As String = skdic.ValueGet(dicNet, "コード", "")

                Dim dic優先順_諸雑費 As New Generic.Dictionary(Of String, Object)
                If dicNet.ContainsKey("パラメータセンタ設定_優先順") Then
                    Call skdic.dicserializeReverce(0, dic優先順_諸雑費, dicNet("パラメータセンタ設定_優先順"))
                End If
                Dim str歩掛年月 As String = skdic.ValueGet(dicNet, "歩掛年月", "")
                ' The indexer throws when the section is absent, including when no priority
                ' settings were supplied, so the method then fails and returns False.
                Dim dic設定 As Generic.Dictionary(Of String, Object) = dic優先順_諸雑費("自動計上設定")
                Dim str条件値 As String = 諸雑費条件判定(str摘要コード, dic設定, str歩掛年月)
                ' This exit returns only the chosen value; every other input key is discarded.
                If Not String.IsNullOrWhiteSpace(str条件値) Then
                    dicNet.Clear()
                    dicNet.Add("strJyokenti", str条件値)
                    Return True
                End If
            End If
            Dim str条件項目値1 As String = dicNet("条件項目値")
            Dim str条件項目値z As String = str条件項目値1
            ' PDF detail-list items always return True here, even when no entry matched and the
            ' value is empty.
            If st条件項目 = "pdf明細一覧" OrElse st条件項目.StartsWith("pdf明細一覧") Then
                str条件項目値1 = 自動積上_引継判定_明細一覧参照(dicNet)
                Dim str数値入力値 As String
                ' The helper may have written 数値入力値 into this same dictionary, so the value is
                ' saved before Clear and added back afterwards only if it is non-blank.
                If dicNet.ContainsKey("数値入力値") Then
                    str数値入力値 = dicNet("数値入力値")
                Else
                    str数値入力値 = Nothing
                End If
                dicNet.Clear()
                dicNet.Add("strJyokenti", str条件項目値1)
                If Not String.IsNullOrWhiteSpace(str数値入力値) Then
                    dicNet.Add("数値入力値", str数値入力値)
                End If
                gstr自動確定ログ += vbTab & "①-1 明細一覧判定　選択リスト1件[,]" & "成功"
                Return True
            Else
                If str発注者 = "広島県" Then
                    str条件項目値1 = skData.skReplace(str条件項目値1, "　", " ")
                    If str条件項目値1.IndexOf(" ") > -1 Then
                        str条件項目値1 = str条件項目値1.Substring(str条件項目値1.IndexOf(" ")).Trim
                    End If
                ElseIf str発注者 = "広島市" OrElse str発注者 = "福山市水道" OrElse str発注者 = "大阪府" Then

                ElseIf str発注者 = "横浜市" Then
                    ' 横浜市 keeps the prefix and only converts full-width spaces to half-width.
                    str条件項目値1 = skData.skReplace(str条件項目値1, "　", " ")
                Else
                    ' Other clients trim up to the first space like 広島県, except for the 経費
                    ' category, which keeps the whole value.
                    str条件項目値1 = skData.skReplace(str条件項目値1, "　", " ")
                    If str区分 <> "経費" AndAlso str条件項目値1.IndexOf(" ") > -1 Then
                        str条件項目値1 = str条件項目値1.Substring(str条件項目値1.IndexOf(" ")).Trim()
                    End If
                End If
                ' All non-PDF routes pass the value through the same helper that the list names
                ' went through when Rfl was built, so the two stay comparable.
                str条件項目値1 = 条件値の先頭の番号を除く(str区分, str発注者, str条件項目値1)
            End If
            Dim dicパラメータセンタ_優先順1 As New Generic.Dictionary(Of String, Object)
            ' The priority settings arrive serialized in dicNet and are rebuilt here. A missing
            ' key deserializes from "".
            Call skdic.dicserializeReverce(0, dicパラメータセンタ_優先順1, skdic.ValueGet(dicNet, "パラメータセンタ設定_優先順", ""))

            Dim dicパラメータセンタ_優先順 As New Generic.Dictionary(Of String, Object)
            Call skdic.ValueSet(dicパラメータセンタ_優先順, "dicパラメータセンタ_優先順", dicパラメータセンタ_優先順1)
            ' When set, this setting lists the price-table codes for which the carried-over value
            ' must match a list name exactly.
            Dim str値 As String = skdic.valueGet2(dicパラメータセンタ_優先順1, "自動計上設定[,]引継条件完全一致判定単価表コード指定機能", "")
            If Not String.IsNullOrWhiteSpace(str値) Then
                Dim str歩掛年月 As String = skdic.ValueGet(dicNet, "歩掛年月", "")
                Dim str単価表コード As String = skdic.ValueGet(dicNet, "単価表コード", "")

                ' Settings entries are separated by "|". The first entry supplies the attribute
                ' names that are used to read values from every entry.
                Dim stパラメータ As String() = Split(str値, "|")
                Dim str親キーワード名 As String() = skData.ParameterCenter属性名配列(stパラメータ(0))
                For Each stBuf As String In stパラメータ
                    stBuf = skData.Delimita_Keyword_Nrrow(stBuf)
                    stBuf = skData.KeywordHenkanToKey(stBuf)
                    Dim str値a As String() = skData.ParameterCenter値取出(stBuf, str親キーワード名)
                    ' An entry is used only if it is valid for the pricing year and month, and its
                    ' コード equals this price table's code or is "全て".
                    If skData.ParameterCenter値取出_有効範囲判定(str歩掛年月, str値a) = True Then
                        Dim str値ac As String = skData.ParameterCenter値取出(stBuf, str親キーワード名, "コード")
                        If Not String.IsNullOrWhiteSpace(str値ac) Then
                            ' The first qualifying entry decides the outcome: either the matched
                            ' master name or an empty value is returned. No later entry is tried.
                            If str単価表コード.Trim = str値ac.Trim OrElse str値ac.Trim = "全て" Then
                                Dim 引継条件m As String = vmKensaku.GetHacyuJyokenValue_MojiSeiri(str条件項目値1)
                                Dim strリスト As String() = Split(strカンマ, "[改行]")
                                For Each stリスト As String In strリスト
                                    Dim str項目名 As String = skData.PrmGet(stリスト, "リスト名", "[タブ]")
                                    Dim strリスト名m As String = vmKensaku.GetHacyuJyokenValue_MojiSeiri(str項目名)

                                    Dim stリスト名マスター As String = skData.PrmGet(stリスト, "リスト名マスター", "[タブ]")
                                    ' Both sides go through the same GetHacyuJyokenValue_MojiSeiri
                                    ' normalisation, so only differences that survive it prevent a
                                    ' match.
                                    If strリスト名m = 引継条件m Then
                                        dicNet.Add("strJyokenti", stリスト名マスター)
                                        gstr自動確定ログ += vbTab & "①文字列完全一致" & "[,]" & "成功"
                                        Return True
                                    End If
                                Next
                                ' Under exact matching, no match means an empty result rather than
                                ' a fall-back to the fuzzier rules below.
                                dicNet.Add("strJyokenti", "")
                                Return True
                            End If
                        End If
                    End If
                Next
            End If
            ' PrmGet reads リスト名マスター from the whole list string, not from one line. It is tested
            ' only when Rfl holds exactly one entry; a master name starting with "#" marks a
            ' numeric-input item.
            Dim stリスト項目 As String = skData.PrmGet(skdic.ValueGet(dicNet, "条件項目リスト", ""), "リスト名マスター", "[タブ]")
            If Rfl.Count = 1 AndAlso stリスト項目.StartsWith("#") Then
                dicNet.Add("strJyokenti", stリスト項目)
                gstr自動確定ログ += vbTab & "①-1 数値入力項目　選択リスト1件[,]" & "成功"
                Return True
            End If

            ' The normalised value and the raw and un-normalised originals are all passed to the
            ' shared matcher along with the candidate list.
            Dim str引継条件 As String = vmKensaku.GetHacyuJyokenValue_MojiSeiri(str条件項目値1)
            Dim str自動確定ログ用条件 As String = dicNet("条件タイトル")

            Dim hia As New H2_SP_JyokenJIdo
            Dim str引継先 As String = hia.GetHacyuJyokenValue_sub_判定(str区分, str発注者, Rfl, "", str引継条件, str条件項目値1, str条件項目値z)
            ' If the matcher finds nothing, an entry is chosen only when exactly one distinct
            ' master name has a 自動確定初期値 equal to the client (compared trimmed). Zero or several
            ' candidates leave the result empty.
            If String.IsNullOrWhiteSpace(str引継先) = True Then
                Dim str自動初期値 As New Generic.Dictionary(Of String, String)
                Dim strK1 As String() = Split(strカンマ, "[改行]")
                For Each stBuf As String In strK1
                    Dim stBuf1 As String = skData.PrmGet(stBuf, "M900", "[タブ]")
                    ' This is an equality test, unlike the Contains test used for ID -1 when Rfl
                    ' was built.
                    If skData.PrmGet(stBuf1, "自動確定初期値").Trim = str発注者.Trim Then

                        If Not String.IsNullOrWhiteSpace(skData.PrmGet(stBuf, "リスト名マスター", "[タブ]")) Then
                            If Not str自動初期値.ContainsKey(skData.PrmGet(stBuf, "リスト名マスター", "[タブ]")) Then
                                str自動初期値.Add(skData.PrmGet(stBuf, "リスト名マスター", "[タブ]"), skData.PrmGet(stBuf, "リスト名", "[タブ]"))
                            End If
                        End If
                    End If
                Next
                If str自動初期値.Count = 1 Then
                    gstr自動確定ログ += vbTab & "②自動確定初期値[,]" & "成功"
                    str引継先 = str自動初期値.Keys(0)
                End If
            Else
                ' The matcher returns a display name, which is mapped back to its master name by
                ' the first entry with the same trimmed リスト名. If none matches, the display name is
                ' returned as is.
                Dim strK1 As String() = Split(strカンマ, "[改行]")
                For Each stBuf As String In strK1
                    If str引継先.Trim = skData.PrmGet(stBuf, "リスト名", "[タブ]").Trim Then
                        str引継先 = skData.PrmGet(stBuf, "リスト名マスター", "[タブ]")
                        Exit For
                    End If
                Next
            End If
            ' The decision and the accumulated gstr自動確定ログ trail are written to 自動確定.Log before
            ' dicNet is replaced.
            Dim clsH2_ViewModelClass As New H2_ViewModelClass
            Call clsH2_ViewModelClass.条件照合ログ出力("引継条件",
                skdic.ValueGet(dicNet, "単価表コード", ""),
                skdic.ValueGet(dicNet, "単価表名", ""),
                str自動確定ログ用条件, gstr自動確定ログ, "タイトル" & vbTab & "選択値", "自動確定.Log")
            dicNet.Clear()
            dicNet.Add("strJyokenti", str引継先)
            Return True
        Catch ex As Exception
            ' Failure is shown to the user as well as logged, and the caller receives False.
            System.Windows.Forms.MessageBox.Show("自動積上_引継判定に失敗しました。" & vbNewLine & ex.Message)
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            Call myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns the リスト名マスター of the first list entry whose condition is met by the detail rows in
    ''' M900_表題's pdf明細一覧. Returns "" when anything is missing or an error occurs. For numeric
    ''' masters it may also set 数値入力値 in the caller's dictionary.
    ''' </summary>
    Private Function 自動積上_引継判定_明細一覧参照(ByVal dicNet As Generic.Dictionary(Of String, Object)) As String
        Dim strReturn As String = String.Empty
        Dim skdic As New SkClasses.Common.Dictionary
        Try
            ' Without a detail list or a condition list, there is nothing to match and "" is
            ' returned.
            Dim m900_表題 As String = skdic.ValueGet(dicNet, "M900_表題", "")
            Dim str明細一覧 As String = skData.PrmGet(m900_表題, "pdf明細一覧")
            If String.IsNullOrWhiteSpace(str明細一覧) Then Return strReturn

            Dim listBuf As String = skdic.ValueGet(dicNet, "条件項目リスト", "")
            If String.IsNullOrWhiteSpace(listBuf) Then Return strReturn
            Dim dic明細一覧 As Generic.Dictionary(Of String, Object)
            ' The detail list is a serialized dictionary. Only values that are themselves
            ' dictionaries, with 名称 and 規格, are treated as rows.
            skdic.dicserializeReverce(0, dic明細一覧, str明細一覧)

            If dic明細一覧 Is Nothing OrElse dic明細一覧.Count = 0 Then Return strReturn

            'dic明細一覧にそれぞれ接続詞を当てはめる listbufで見てくる
            Dim 全て未合致 As Boolean = True
            ' Entries are tried in list order, and the first one that succeeds wins.
            Dim strAnds As String() = Split(listBuf, "[改行]")
            For Each stBuf As String In strAnds
                Dim stBefore_skai As String = skData.PrmGet(stBuf, "リスト名", "[タブ]").Trim
                Dim リスト名マスター As String = skData.PrmGet(stBuf, "リスト名マスター", "[タブ]")

                ' Matches "and" case-insensitively in half or full width, anywhere in the name.
                ' Names containing it are split into several conditions.
                Dim b As Boolean = Regex.IsMatch(stBefore_skai, "[aａ][nｎ][dｄ]", RegexOptions.IgnoreCase)
                Dim flgNumValue As Boolean = False
                Dim sNumberValue As String = Nothing
                If b = True Then
                    Dim sAnds As String() = Regex.Replace(stBefore_skai, "[aａ][nｎ][dｄ]", "|", RegexOptions.IgnoreCase).Split("|")

                    Dim 共通部 As Generic.Dictionary(Of String, Object)
                    ' For an AND name, each row is tested against all conditions, and the first
                    ' row that passes supplies the result.
                    For Each m As KeyValuePair(Of String, Object) In dic明細一覧
                        全て未合致 = False
                        If TypeOf m.Value Is Generic.Dictionary(Of String, Object) Then
                            共通部 = m.Value
                            For Each stMemberBefore As String In sAnds
                                stBefore_skai = stMemberBefore
                                ' A "#" condition extracts a number from the row's name-and-spec
                                ' text. If none is found, the row fails; otherwise later "数値"
                                ' conditions are checked against that number.
                                If stBefore_skai.Trim().StartsWith("#") Then
                                    Dim bufBefore_skai As String = stBefore_skai.Trim().Substring(1)
                                    Dim strNameBufBefore As String
                                    ' The tab-joined, key-converted 名称 and 規格 text is cached in
                                    ' the row as 名称＆規格, so later conditions and entries reuse it.
                                    If 共通部.ContainsKey("名称＆規格") Then
                                        strNameBufBefore = 共通部("名称＆規格")
                                    Else
                                        strNameBufBefore = skdic.ValueGet(共通部, "名称", "")
                                        strNameBufBefore = strNameBufBefore & Chr(9) & skdic.ValueGet(共通部, "規格", "")
                                        strNameBufBefore = skData.KeywordHenkanToKey(strNameBufBefore)
                                        共通部.Add("名称＆規格", strNameBufBefore)
                                    End If
                                    sNumberValue = GetSutiFromString(strNameBufBefore, bufBefore_skai)
                                    If String.IsNullOrWhiteSpace(sNumberValue) Then
                                        flgNumValue = False
                                        全て未合致 = False
                                        Exit For
                                    Else
                                        flgNumValue = True
                                        全て未合致 = True
                                    End If

                                Else
                                    ' For example, a condition containing 数値 with number 100 has
                                    ' 数値 replaced by "100" and is then judged by HanteiSutiFutogo.
                                    ' If it holds, the condition passes without the text test
                                    ' below.
                                    If flgNumValue = True AndAlso stBefore_skai.Contains("数値") Then
                                        If Not String.IsNullOrWhiteSpace(sNumberValue) Then
                                            Dim 置き換え済み As String = stBefore_skai.Trim().Replace("数値", sNumberValue)
                                            Dim rtn As Boolean = HanteiSutiFutogo(置き換え済み)
                                            If rtn = True Then
                                                Continue For
                                            Else
                                                全て未合致 = False
                                                Exit For
                                            End If
                                        End If
                                    End If
                                    ' Text conditions take the form text@含む, text@含まない or plain
                                    ' text, which means 完全一致. A condition with nothing after "@"
                                    ' is skipped.
                                    Dim sStrs As String() = stBefore_skai.Trim.Split("@")
                                    If Not String.IsNullOrWhiteSpace(sStrs(0)) Then
                                        Dim Before_jyoutai As String
                                        If sStrs.Length = 1 Then
                                            Before_jyoutai = "完全一致"
                                        Else
                                            If String.IsNullOrWhiteSpace(sStrs(1)) Then
                                                Continue For
                                            Else
                                                Before_jyoutai = sStrs(1)
                                            End If
                                        End If

                                        Dim bln As Boolean
                                        ' The starting value is flipped when the text is found. So
                                        ' 含む passes only if the row contains the text, 含まない passes
                                        ' only if it does not, and 完全一致 passes only on equality.
                                        Select Case Before_jyoutai
                                            Case "含む"
                                                bln = False
                                            Case "含まない"
                                                bln = True
                                            Case "完全一致"
                                                bln = False
                                        End Select
                                        Dim strName As String
                                        If 共通部.ContainsKey("名称＆規格") Then
                                            strName = 共通部("名称＆規格")
                                        Else
                                            strName = skdic.ValueGet(共通部, "名称", "")
                                            strName = strName & Chr(9) & skdic.ValueGet(共通部, "規格", "")
                                            strName = skData.KeywordHenkanToKey(strName)
                                            共通部.Add("名称＆規格", strName)
                                        End If
                                        If Before_jyoutai = "完全一致" Then
                                            If strName = sStrs(0) Then bln = Not bln
                                        Else
                                            If strName.Contains(sStrs(0)) Then bln = Not bln
                                        End If

                                        ' The first failing condition stops the row, so the flag
                                        ' is True only when every evaluated condition passed.
                                        If bln = True Then
                                            全て未合致 = True
                                        Else
                                            全て未合致 = False
                                            Exit For
                                        End If
                                    End If
                                End If

                            Next
                        End If
                        ' A row that passes ends the search for this entry. For "#" masters, the
                        ' extracted number is handed back through 数値入力値.
                        If 全て未合致 = True Then
                            strReturn = リスト名マスター
                            If flgNumValue = True AndAlso リスト名マスター.StartsWith("#") Then
                                If dicNet.ContainsKey("数値入力値") Then
                                    dicNet("数値入力値") = sNumberValue
                                Else
                                    dicNet.Add("数値入力値", sNumberValue)
                                End If
                            End If
                            Exit For
                        End If
                    Next
                    ' A successful AND entry also ends the scan of later list entries.
                    If 全て未合致 = True Then Exit For
                Else
                    ' A single-condition entry uses the same @-syntax as above, but it is not
                    ' rebuilt from the cached text and never extracts numbers.
                    Dim sStrs As String() = stBefore_skai.Split("@")
                    If Not String.IsNullOrWhiteSpace(sStrs(0)) Then
                        Dim Before_jyoutai As String
                        If sStrs.Length = 1 Then
                            Before_jyoutai = "完全一致"
                        Else
                            If String.IsNullOrWhiteSpace(sStrs(1)) Then
                                Continue For
                            Else
                                Before_jyoutai = sStrs(1)
                            End If
                        End If

                        Dim bln As Boolean
                        Select Case Before_jyoutai
                            Case "含む"
                                bln = False
                            Case "含まない"
                                bln = True
                            Case "完全一致"
                                bln = False
                        End Select
                        ' For 完全一致, rows are scanned until one equals the text. For 含む and 含まない,
                        ' only the first dictionary-valued row is tested before the loop exits.
                        For Each m As KeyValuePair(Of String, Object) In dic明細一覧
                            If TypeOf m.Value Is Generic.Dictionary(Of String, Object) Then
                                Dim 共通部 As Generic.Dictionary(Of String, Object) = m.Value
                                Dim strName As String = skdic.ValueGet(共通部, "名称", "")
                                strName = strName & Chr(9) & skdic.ValueGet(共通部, "規格", "")
                                strName = skData.KeywordHenkanToKey(strName)
                                If Before_jyoutai = "完全一致" Then
                                    If strName <> sStrs(0) Then Continue For
                                    bln = Not bln
                                Else
                                    If strName.Contains(sStrs(0)) Then bln = Not bln
                                End If
                                Exit For
                            End If
                        Next
                        ' True means the condition held, so this entry's master name is returned
                        ' and no later entries are tried.
                        If bln = True Then
                            strReturn = リスト名マスター
                            Exit For
                        End If
                    End If
                End If

            Next
        Catch ex As Exception
            ' Errors are swallowed, and the caller sees the same "" as "no match".
            strReturn = String.Empty
        End Try
        Return strReturn
    End Function

End Class
