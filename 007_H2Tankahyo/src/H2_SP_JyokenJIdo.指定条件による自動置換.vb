' Compares the entries of Dic施工P明細 (keyed by a division code, each value a parameter string read
' with skData.PrmGet) with three sources: PDF order-document lines, the orderer master, and
' user-chosen condition rows. It then updates the unit-price table rows to match.
' 発注図書明細との比較_evralia flags entries whose base composition ratio has no matching PDF line. 基準明細との比較
' checks each ordered entry against the master and can offer a replacement through Chikan_Jiko,
' then writes a check message to the row. 指定条件による自動置換 walks the condition rows and sends each
' matching entry to a direct price update, the price dialog or Chikan_Jiko. All three locate a
' table row by matching the entry key to the row's M900 "SPkubun" value, and they share the
' H2_SP_Yobidashi globals. Replacement results come back through the ByRef resultMode, where
' "chikan" marks a completed replacement.
Imports H2Classes.ViewModel
Imports H2Classes
Imports System.Linq
Imports System.Windows
Imports System.Windows.Controls
Imports H2Classes.WPF.Design
Imports SkClasses.WPF
Imports SkClasses.WPF.Calculator
Imports SkClasses.WPF.Gakusyu
Imports H2Classes.Model
Imports SkClasses
Imports SkClasses.Common
Imports GrapeCity.Windows.SpreadGrid
Imports System.Windows.Input
Imports System.Windows.Controls.Primitives
Imports SkClasses.Common.SkFile
Imports SkClasses.WPF.Design
Imports System.Data.SqlClient

Partial Public Class H2_SP_JyokenJIdo

    ''' <summary>
    ''' Returns True when there is no PDF list or when every checked entry found a PDF line with the
    ''' same division and an equal ratio. Returns False when at least one entry did not match, or
    ''' when an exception occurred. Each unmatched entry is appended to the ByRef str未対応コード.
    ''' </summary>
    Public Function 発注図書明細との比較_evralia(Dic施工P明細 As Dictionary(Of String, String), dic設定 As Dictionary(Of String, Object), ByRef str未対応コード As String, blnリストチェックF As Boolean) As Boolean
        Try

            Dim skDic As New SkClasses.Common.Dictionary
            Dim dicPdf明細一覧 As New Dictionary(Of String, Object)
            ' ValueGet falls back to Nothing, so the empty dictionary created above is simply
            ' replaced by the stored list or by Nothing.
            dicPdf明細一覧 = skDic.ValueGet(dic設定, "DicPdf明細一覧", Nothing)
            ' With no PDF lines there is nothing to compare against, so every entry passes and
            ' str未対応コード is left untouched.
            If IsNothing(dicPdf明細一覧) OrElse dicPdf明細一覧.Count = 0 Then
                Return True
            End If

            Dim dic基準構成比不一致リスト As New Dictionary(Of String, String)
            For Each pItem As KeyValuePair(Of String, String) In Dic施工P明細
                Dim blnContain As Boolean = False
                Dim str対応コード As String = skData.PrmGet(pItem.Value, "CT_対応コード")
                Dim strA001 As String = skData.PrmGet(pItem.Value, "CT_A001")
                Dim strA004 As String = skData.PrmGet(pItem.Value, "CT_A004")
                Dim str基準コード As String = skData.PrmGet(pItem.Value, "CT_基準コード")
                Dim str基準名称 As String = skData.PrmGet(pItem.Value, "CT_C012")
                Dim strSP区分 As String = pItem.Key
                ' The "%" sign is removed so the ratio can be tested with IsNumeric and CDec, e.g.
                ' "12.5%" becomes "12.5".
                Dim str基準構成比 As String = skData.skReplace(skData.PrmGet(pItem.Value, "CT_基準構成比"), "%", "")

                ' Keys whose second character is "X" are never checked, e.g. "AX". A one-character
                ' key such as "A" is still checked because of the length guard.
                If (pItem.Key.Length > 1 AndAlso pItem.Key.Substring(1, 1) = "X") Then
                    Continue For
                End If

                blnContain = False
                ' Linear scan that stops at the first PDF line with the same division and an equal
                ' ratio. Both ratios must be numeric, so an entry with a non-numeric ratio is
                ' always reported as unmatched.
                For Each hItem As KeyValuePair(Of String, Object) In dicPdf明細一覧
                    Dim str機労材区分 As String = skDic.ValueGet(hItem.Value, "SP区分", "")
                    ' The PDF value is first narrowed to half-width characters, so a full-width
                    ' "１２％" becomes "12" and compares as a number. Values are compared with CDec,
                    ' so "12.50" and "12.5" count as equal.
                    Dim str基準構成比Pdf As String = skData.skReplace(StrConv(skDic.ValueGet(hItem.Value, "基準構成比", ""), VbStrConv.Narrow, 0), "%", "")
                    If IsNumeric(str基準構成比) AndAlso IsNumeric(str基準構成比Pdf) AndAlso strSP区分 = str機労材区分 Then
                        If CDec(str基準構成比) = CDec(str基準構成比Pdf) Then
                            blnContain = True
                            Exit For
                        End If
                    End If
                Next
                If blnContain = False Then
                    If String.IsNullOrWhiteSpace(str未対応コード) = False Then
                        str未対応コード = str未対応コード & "[,]"
                    End If
                    ' Entries are joined with "[,]". A single entry reads like
                    ' "機労材区分=A1;対応コード=…;strA001=…;strA004=…;CT_基準構成比=12.5".
                    str未対応コード = str未対応コード & "機労材区分=" & pItem.Key & ";対応コード=" & str対応コード & ";strA001=" & strA001 & ";strA004=" & strA004 & ";CT_基準構成比=" & str基準構成比
                    Dim viewmodel As New H2_ViewModelClass
                    ' The mismatch key is the base code after its first three bytes are removed by
                    ' the view model. Two entries that share the same shortened code collapse into
                    ' one dictionary key.
                    Dim strキー As String = viewmodel.コード_先頭3バイト削除(str基準コード)
                    skDic.ValueSet(dic基準構成比不一致リスト, "基準構成比不一致" & strキー, "")
                End If
            Next
            If dic基準構成比不一致リスト.Count > 0 Then
                ' The mismatch set is stored in dic設定, so callers read it from the settings
                ' dictionary rather than from the return value.
                skDic.ValueSet(dic設定, "dic星消去_発注図書明細チェック", dic基準構成比不一致リスト)
                ' This uses the dictionary indexer directly, so the key must exist in dic設定.
                ' Otherwise the lookup throws and the Catch returns False.
                If dic設定("発注図書の明細表示機能使用フラグ") = "使用する_明細チェック" Then
                    dic設定("発注図書の明細表示機能使用フラグ") = "使用する"
                End If
                Return False

            End If
            Return True

        Catch ex As System.Exception
            ' The message is logged to both the event log and the file log. The False returned
            ' here looks the same to the caller as a ratio mismatch.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' For each entry with an order value, finds its grid row, looks up the order in the
    ''' civil-works master and compares it with the CT value. It then records a check message on
    ''' that row. It returns False at once when a division has no grid row, and returns True early
    ''' when a confirmed automatic replacement reports "chikan".
    ''' </summary>
    Public Function 基準明細との比較(Dic施工P明細 As Dictionary(Of String, String), dic土木マスター置換用リスト As Dictionary(Of String, String), ByRef lstTankahyoMeisai As List(Of Tankahyou_Meisai), lstJyoken As List(Of JyokenClass), intMeisaiGyo As Integer,
                     ByVal TabControl1 As TabControl, ByVal dgrTikanMeisai As DataGrid, lstKisoTanka As List(Of KisoTanka),
   ByRef resultMode As String, ByRef dicT040 As Dictionary(Of String, String), dic設定 As Dictionary(Of String, Object), lstJyokenMeisai As List(Of Jyoken_Meisai)) As Boolean

        Try

            ' These two values are filled by reference through the master lookup. Because they are
            ' declared outside the loop, they carry over to the next entry until the next lookup
            ' overwrites them.
            Dim str発注発注者名コード As String = ""
            Dim strキーワード As String = ""
            For Each pItmem As KeyValuePair(Of String, String) In Dic施工P明細

                Dim str発注 As String = skData.PrmGet(pItmem.Value, "発注")
                Dim str基準 As String = skData.PrmGet(pItmem.Value, "基準")
                Dim str積算 As String = skData.PrmGet(pItmem.Value, "CT")
                Dim strMessage As String = ""

                ' Entries with a blank order value are skipped entirely and get no check message.
                If str発注.Trim <> "" Then
                    '基準数量のある行番号の取得
                    Dim intKijyunGyo As Integer = -1

                    ' The first grid row whose M900 "SPkubun" equals the entry key is taken as
                    ' that entry's row.
                    For intGyo = 0 To dgrTikanMeisai.Items.Count - 1
                        If pItmem.Key = skData.PrmGet(dgrTikanMeisai.Items(intGyo).M900, "SPkubun") Then
                            intKijyunGyo = intGyo
                            Exit For
                        End If
                    Next
                    If intKijyunGyo = -1 Then
                        MessageBox.Show("区分" & pItmem.Key & "が見つかりませんでした。")
                        Return False
                    End If
                    If 発注者から土木マスターの検索(str発注, dic土木マスター置換用リスト, str発注発注者名コード, strキーワード) Then
                        ' Counts as a match only when the order and CT values agree and the row's
                        ' code does not start with "B". A "B" row falls into the mismatch branch
                        ' even when the values agree, as the message text notes. Plain And
                        ' evaluates both sides.
                        If 発注と施工Ｐの比較(str発注, str積算, strキーワード) = True And dgrTikanMeisai.Items(intKijyunGyo).コード.ToString.Substring(0, 1) <> "B" Then
                            '単価表でない場合
                            Trace.WriteLine("【一致】" & vbCrLf &
                            "発注:" & str発注 & vbCrLf &
                            "積算:" & str積算 & vbCrLf &
                            "基準:" & str基準 & "  キーワード:" & strキーワード)
                            ' This message is not shown to the user; it is only written to the
                            ' row's M900 further down.
                            strMessage = "【一致】" & vbCrLf &
                            "発注:" & str発注 & vbCrLf &
                            "積算:" & str積算 & vbCrLf &
                            "基準:" & str基準 & "  キーワード:" & strキーワード
                        Else
                            'ＣＴが示している単価表と積算内データが異なる
                            strMessage = "【相違】" & vbCrLf &
                            "発注:" & str発注 & vbCrLf &
                            "積算:" & str積算 & vbCrLf &
                            "基準:" & str基準 & "  キーワード:" & strキーワード & "　　　一致の場合でもCTが、単価表の時"
                            ' A mismatch is both traced and shown in a modal message box before
                            ' any replacement is offered.
                            Trace.WriteLine(strMessage)
                            MessageBox.Show(strMessage)
                            If dgrTikanMeisai.Items(intKijyunGyo).コード.ToString.Substring(0, 1) = "B" Then
                                Trace.WriteLine("【ＣＴ】単価表:" & dgrTikanMeisai.Items(intKijyunGyo).コード)
                            End If
                            If 発注者から土木マスターの検索(str発注, dic土木マスター置換用リスト, str発注発注者名コード, strキーワード) = True Then
                                ' Replacement runs only when the user answers Yes. The orderer
                                ' code found by the lookup is passed to Chikan_Jiko as the
                                ' replacement code.
                                If MessageBox.Show("自動置き換えできるコードが見つかりました" & str発注発注者名コード & vbCrLf &
                                "キーワード：" & strキーワード & vbCrLf & "自動的に置き換えますか", "自動置換", MessageBoxButton.YesNo) = MessageBoxResult.Yes Then
                                    strMessage = "【自動置換】" & vbCrLf &
                                "自動置き換えできるコード" & str発注発注者名コード & vbCrLf &
                                "キーワード："
                                    Dim viewmodel As New H2_ViewModelClass
                                    ' resultMode is cleared so that only this Chikan_Jiko call
                                    ' decides whether "chikan" is reported.
                                    resultMode = ""
                                    If viewmodel.Chikan_Jiko(lstTankahyoMeisai, lstJyoken, intKijyunGyo, TabControl1.SelectedIndex, lstKisoTanka, resultMode, dic設定, lstJyokenMeisai, str発注発注者名コード, "", "", "") = True Then
                                        If resultMode = "chikan" Then

                                            ' This returns before the check message is written and
                                            ' before the remaining entries are processed.
                                            Return True
                                        End If


                                    End If
                                End If

                            End If
                        End If
                    Else
                        ' The master lookup found nothing, so the row only receives this note and
                        ' no comparison is made.
                        strMessage = "【未実施】土木マスターの基礎単価が見つかりません" & strキーワード
                    End If
                    ' intKijyunGyo is at least 0 here, because the not-found case already returned
                    ' False.
                    If intKijyunGyo > -1 Then
                        発注明細によるチェック結果更新(intKijyunGyo, strMessage, pItmem.Key, dicT040, lstTankahyoMeisai)
                    End If
                End If
            Next
            Return True
        Catch ex As System.Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Stores strMes as the "明細チェック" parameter of the row's M900, both in H2_SP_Yobidashi.gdicT040
    ''' and in the matching list row. Returns False if anything throws.
    ''' </summary>
    Private Function 発注明細によるチェック結果更新(
                intGyo As Integer,
                strMes As String,
                strKubun As String, ByRef gdicT040 As Dictionary(Of String, String),
                ByRef LstTankahyouMeisai As List(Of Tankahyou_Meisai)) As Boolean

        Try

            ' gdicT040 keys are 1-based, so list row 0 is stored under "T040_1". A missing key
            ' throws and ends in the Catch.
            Dim strT040 As String = H2_SP_Yobidashi.gdicT040.Item("T040_" & (intGyo + 1).ToString.Trim).ToString.Trim
            ' A T040 record is tab-separated, and its M900 field is itself a parameter string
            ' edited with the default separator.
            Dim strM900 As String = skData.PrmGet(strT040, "M900", ControlChars.Tab)
            strM900 = skData.PrmSet(strM900, "明細チェック" & "=" & strMes)
            ' The edited M900 is written back into the tab-separated record, so the shared
            ' dictionary and the list row hold the same message.
            H2_SP_Yobidashi.gdicT040("T040_" & (intGyo + 1).ToString.Trim) = skData.PrmSet(H2_SP_Yobidashi.gdicT040("T040_" & (intGyo + 1).ToString.Trim), "M900=" & strM900, ControlChars.Tab)
            LstTankahyouMeisai(intGyo).M900 = skData.PrmSet(LstTankahyouMeisai(intGyo).M900, "明細チェック" & "=" & strMes)
            Return True

        Catch ex As System.Exception

            ' Unlike the public methods, a failure here is not logged.
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Applies each condition row (until the first one without 選択条件) to every entry whose table row
    ''' is found. A condition goes to a direct price update, the price-entry dialog or Chikan_Jiko,
    ''' depending on the "[,]"-separated fields of 選択条件. resultMode returns "chikan" if a condition
    ''' row ended with a replacement and no later dialog was cancelled; otherwise it returns "".
    ''' </summary>
    Public Function 指定条件による自動置換(
                ByVal Dic施工P明細 As Dictionary(Of String, String),
                ByVal lstTankahyoMeisai As List(Of Tankahyou_Meisai), lstJyoken As List(Of JyokenClass),
                ByVal TabControl1 As TabControl, ByVal dgrTikanMeisai As DataGrid, lstKisoTanka As List(Of KisoTanka), lstJyokenMeisai As List(Of Jyoken_Meisai), ByRef resultMode As String,
                dic設定 As Dictionary(Of String, Object), int条件変更開始No As Integer) As Boolean

        Try
            Dim kiso As New H2_ViewModelClass
            Dim resultModeOld As String = ""

            ' Condition rows are processed in list order. The first row whose 選択条件 is Nothing ends
            ' the whole pass.
            For Each zItem As Jyoken_Meisai In lstJyokenMeisai

                If zItem.選択条件 Is Nothing Then
                    Exit For
                End If

                Dim int行 As Double
                If IsNumeric(zItem.行) Then
                    int行 = CDbl(zItem.行)
                End If
                For Each pItmem As KeyValuePair(Of String, String) In Dic施工P明細

                    Dim str積算 As String = skData.PrmGet(pItmem.Value, "CT_A001")
                    Dim strA001 As String = ""

                    '基準数量のある行番号の取得
                    Dim intKijyunGyo As Integer = -1
                    ' The row lookup also picks up the row's "SPKijyun_Code", which is later
                    ' tested for the condition code.
                    For intGyo = 0 To lstTankahyoMeisai.Count - 1

                        If pItmem.Key = skData.PrmGet(lstTankahyoMeisai(intGyo).M900, "SPkubun") Then
                            intKijyunGyo = intGyo
                            strA001 = skData.PrmGet(lstTankahyoMeisai(intGyo).M900, "SPKijyun_Code")
                            Exit For
                        End If

                    Next
                    ' A missing row shows a message and abandons the remaining entries for this
                    ' condition row only; the next condition row still runs.
                    If intKijyunGyo = -1 Then
                        MessageBox.Show("区分" & pItmem.Key & "が見つかりませんでした。")
                        Exit For
                    End If


                    ' A 選択条件 with at most four "[,]" parts is the short form, handled here only
                    ' for direct price entry and "not counted" choices. Longer strings take the
                    ' full path below.
                    If Split(zItem.選択条件, "[,]").Count <= 4 Then
                        '4個以下

                        If zItem.選択条件.Contains("直接単価入力") = True OrElse zItem.選択条件.Contains("計上しない") = True Then

                            ' The short form applies only to the entry whose key equals the first
                            ' two characters of タイトル. タイトル must be longer than two characters.
                            If zItem.タイトル.Length > 2 AndAlso pItmem.Key = zItem.タイトル.Substring(0, 2) Then
                                Dim strA001Zougen As String = ""

                                strA001Zougen = lstTankahyoMeisai(intKijyunGyo).A001
                                Dim str基準コード As String = skData.PrmGet(lstTankahyoMeisai(intKijyunGyo).M900, "SPKijyun_Code")

                                ' The row's A001 code is passed through CodeOkikae with the
                                ' gdict421 table before it is given to the dialog.
                                strA001Zougen = kiso.CodeOkikae(H2_SP_Yobidashi.gdict421, strA001Zougen)

                                Dim blnDecimalHantei As Boolean = False
                                Dim decタンカ As Decimal
                                ' A numeric "直接単価入力" parameter in 備考 is used as the price, and
                                ' "計上しない" uses 0. A non-numeric direct price falls through to the
                                ' dialog instead.
                                If zItem.選択条件.Contains("直接単価入力") AndAlso IsNumeric(skData.PrmGet(zItem.備考, "直接単価入力")) Then
                                    decタンカ = CDec(skData.PrmGet(zItem.備考, "直接単価入力"))
                                    blnDecimalHantei = True
                                ElseIf zItem.選択条件.Contains("計上しない") = True Then
                                    decタンカ = 0
                                    blnDecimalHantei = True
                                End If
                                If blnDecimalHantei = True Then
                                    ' The first "[,]" part of 選択条件 is passed along. Names, specs
                                    ' and units are redisplayed only when the update reports
                                    ' success.
                                    If kiso.直接単価入力Update(lstTankahyoMeisai, lstKisoTanka, lstJyoken, intKijyunGyo, decタンカ, dic設定, lstJyokenMeisai, Split(zItem.選択条件, "[,]")(0)) = True Then
                                        kiso.名称_規格_単位_再表示(H2_SP_Yobidashi.gdicGakusyu, lstTankahyoMeisai, H2_SP_Yobidashi.gdicT040, lstKisoTanka, lstJyokenMeisai, dic設定)
                                    End If

                                    Continue For

                                End If
                                Dim strShoriKubun As String = ""
                                Dim decGennka As Decimal
                                ' When the dialog returns False, the condition text is blanked in
                                ' the row itself, the pending "chikan" result is dropped and the
                                ' remaining entries are skipped.
                                If kiso.Label_単価入力_Daialog("各種", lstTankahyoMeisai, lstKisoTanka, lstJyoken, intKijyunGyo, resultMode,
                                                    strShoriKubun, decタンカ, decGennka, dic設定, lstJyokenMeisai, strA001Zougen, str基準コード,
                                                    Split(zItem.選択条件, "[,]")(0), zItem.タイトル) = True Then
                                    Continue For
                                Else
                                    resultModeOld = ""
                                    zItem.選択条件 = ""
                                    Exit For

                                End If

                            End If
                        End If
                    End If

                    ' Full-form fields used below: part 0 holds the division condition, part 1 the
                    ' condition code, part 2 the change action, part 5 the move action and part 9
                    ' the all-estimate setting.
                    If Split(zItem.選択条件, "[,]").Count > 4 Then
                        Dim arrS() As String = Split(zItem.選択条件, "[,]")
                        Dim str条件コード As String = arrS(1)
                        ' If the condition code has an orderer-specific substitute, the
                        ' substitute's A001 with its first three bytes removed is used instead.
                        If H2_SP_Yobidashi.gdic発注者別_追加データ置換.ContainsKey(str条件コード) = True Then
                            str条件コード = kiso.コード_先頭3バイト削除(skData.PrmGet(H2_SP_Yobidashi.gdic発注者別_追加データ置換.Item(str条件コード), "A001"))
                        End If

                        ' The condition applies only when the row's "SPKijyun_Code" contains the
                        ' condition code. An empty code never applies.
                        If Not String.IsNullOrWhiteSpace(str条件コード) AndAlso strA001.Contains(str条件コード) Then

                            Dim int自掘り区別 As Integer = 0
                            ' Only when gintautotan_新規 is -1, any gdict424 entry whose
                            ' tab-separated A011 contains the condition code sets this flag, which
                            ' blocks the automatic branch below.
                            If H2_SP_Yobidashi.gintautotan_新規 = -1 Then
                                For Each skItem As KeyValuePair(Of String, String) In H2_SP_Yobidashi.gdict424

                                    If skData.PrmGet(skItem.Value, "A011", ControlChars.Tab).Contains(str条件コード) = True Then

                                        int自掘り区別 = 1

                                    End If

                                Next

                            End If

                            Dim int自動置換フラグ As Integer = 0
                            int自動置換フラグ = kiso.条件指定による明細自動置換機能使用フラグ_判定(dic設定, H2_SP_Yobidashi.gintautotan)

                            Dim str機労運区部条件 As String = arrS(0)
                            ' Only the text after the first "[_]" is kept, e.g. "x[_]各種" becomes
                            ' "各種". A value without "[_]" is used as is.
                            If Split(str機労運区部条件, "[_]").Count > 1 Then
                                str機労運区部条件 = Split(str機労運区部条件, "[_]")(1)
                            End If

                            Dim str移動時の条件動作指定 As String = ""
                            Dim str変化時の条件動作指定 As String = ""
                            Dim str全見積単価指定 As String = ""
                            ' Parts 5 and 9 are optional, and they are read only when the split
                            ' produced enough parts. The change action in part 2 is read only when
                            ' part 5 exists.
                            If arrS.Count > 9 Then
                                str全見積単価指定 = arrS(9)
                            End If
                            If arrS.Count > 5 Then
                                str移動時の条件動作指定 = arrS(5)
                                ' A move action containing "置換情報" ends the loop over the remaining
                                ' entries for this condition row.
                                If str移動時の条件動作指定.Contains("置換情報") Then Exit For

                                str変化時の条件動作指定 = arrS(2)
                            End If

                            ' A key built from the row number and title, e.g. "3_A1…", which
                            ' identifies this condition to Chikan_Jiko.
                            Dim strキー As String = zItem.行 & "_" & zItem.タイトル
                            Dim int条件数 As Integer = 0
                            ' Select Case True takes the first case that holds. Any of them sets
                            ' int条件数 to 1, which keeps the automatic branch from running.
                            Select Case True
                                Case arrS(1) = ""
                                    int条件数 = 1
                                Case str機労運区部条件 = "不要"
                                    int条件数 = 1
                                Case H2_SP_Yobidashi.gstr単価表コード.Substring(4) = "B3K00012-435010-00".Substring(4) And str機労運区部条件 = "無し"
                                    int条件数 = 1
                            End Select
                            ' Requires no 自掘り flag, int条件数 = 0 and no "不要". It also requires the
                            ' automatic flag to equal 1, or a trigger word in the division
                            ' condition or the move action. And/Or evaluate every operand, so
                            ' dic設定 must contain "一覧_選択" whenever this test is reached.
                            If int自掘り区別 = 0 And int条件数 = 0 And str機労運区部条件.Contains("不要") = False And
                                ((int自動置換フラグ = 1 Or str機労運区部条件.Contains("瀝青材料なし") = True Or
                                (str機労運区部条件.Contains("各種") And String.IsNullOrWhiteSpace(dic設定("一覧_選択"))) Or
                                str機労運区部条件.Contains("階層表示") Or str機労運区部条件.Contains("登録単価") OrElse
                                str機労運区部条件.Contains("全見積単価表示") OrElse str機労運区部条件.Contains("コード指定")) Or
                                str移動時の条件動作指定.Contains("階層表示") Or str移動時の条件動作指定.Contains("登録単価") OrElse
                                str移動時の条件動作指定.Contains("全見積単価表示") OrElse str移動時の条件動作指定.Contains("コード指定") Or
                                str移動時の条件動作指定.Contains("直接単価入力")) Then '緊急自動置換

                                ' The key code is part 2, except when part 2 is exactly "(各種)
                                ' 直接単価入力", in which case part 4 is used.
                                Dim strキーコード As String = arrS(2)
                                If strキーコード = "(各種) 直接単価入力" Then
                                    strキーコード = arrS(4)
                                End If
                                Dim strキーコードValue As String = arrS(1)

                                ' With a code-specified condition the key code is used as written.
                                ' Otherwise it is mapped through gdict421.
                                If Not str機労運区部条件.Contains("コード指定") AndAlso Not str移動時の条件動作指定.Contains("コード指定") Then

                                    strキーコード = kiso.CodeOkikae(H2_SP_Yobidashi.gdict421, strキーコード)

                                End If
                                ' Cleared so that the checks after the dialog or replacement only
                                ' see the outcome for this entry.
                                resultMode = ""
                                If zItem.詳細な指定.Contains("置換情報") = False Then
                                    ' The price path handles a 各種 condition that has no change
                                    ' action, no all-estimate value and no display or code keyword
                                    ' in either field. It also handles any move action that asks
                                    ' for direct price entry.
                                    If ((str機労運区部条件.Contains("各種") And String.IsNullOrWhiteSpace(str変化時の条件動作指定) And String.IsNullOrWhiteSpace(str全見積単価指定) AndAlso
                                         str機労運区部条件.Contains("階層表示") = False AndAlso str移動時の条件動作指定.Contains("階層表示") = False AndAlso str機労運区部条件.Contains("登録単価") = False AndAlso
                                           str移動時の条件動作指定.Contains("登録単価") = False AndAlso
                                            str機労運区部条件.Contains("全見積単価表示") = False AndAlso str移動時の条件動作指定.Contains("全見積単価表示") = False AndAlso
                                           str移動時の条件動作指定.Contains("コード指定") = False AndAlso str機労運区部条件.Contains("コード指定") = False)) Or str移動時の条件動作指定.Contains("直接単価入力") = True Then
                                        Dim strShoriKubun As String = ""
                                        Dim decGennka As Decimal
                                        Dim decGennkaSub As Decimal
                                        Dim blnDecimalHantei As Boolean = False
                                        ' A numeric direct price in 備考 is applied without a
                                        ' dialog. Otherwise the dialog opens with the key code and
                                        ' the raw condition code.
                                        If str移動時の条件動作指定.Contains("直接単価入力") AndAlso IsNumeric(skData.PrmGet(zItem.備考, "直接単価入力")) Then

                                            decGennka = CDec(skData.PrmGet(zItem.備考, "直接単価入力"))
                                            blnDecimalHantei = True
                                        End If
                                        If blnDecimalHantei Then
                                            If kiso.直接単価入力Update(lstTankahyoMeisai, lstKisoTanka, lstJyoken, intKijyunGyo, decGennka, dic設定, lstJyokenMeisai, Split(zItem.選択条件, "[,]")(0)) Then
                                                kiso.名称_規格_単位_再表示(H2_SP_Yobidashi.gdicGakusyu, lstTankahyoMeisai, H2_SP_Yobidashi.gdicT040, lstKisoTanka, lstJyokenMeisai, dic設定)

                                            End If

                                        Else

                                            ' Cancelling the dialog drops any pending "chikan"
                                            ' result and skips the remaining entries.
                                            If kiso.Label_単価入力_Daialog("各種", lstTankahyoMeisai, lstKisoTanka, lstJyoken, intKijyunGyo, resultMode,
                                                    strShoriKubun, decGennka, decGennkaSub, dic設定, lstJyokenMeisai, strキーコード, strキーコードValue, Split(zItem.選択条件, "[,]")(0),
                                                    zItem.タイトル) = False Then

                                                resultModeOld = ""
                                                Exit For

                                            End If

                                        End If

                                        ' Either outcome moves on to the next entry; a "chikan"
                                        ' result is collected after the entry loop ends.
                                        If resultMode = "chikan" Then
                                            Continue For
                                        End If
                                        Continue For
                                    End If
                                End If
                                If str機労運区部条件.Contains("コード指定") Or str移動時の条件動作指定.Contains("コード指定") Then
                                    resultMode = "コード指定"
                                    kiso.Chikan_Jiko(lstTankahyoMeisai, lstJyoken, intKijyunGyo, TabControl1.SelectedIndex, lstKisoTanka,
                                           resultMode, dic設定, lstJyokenMeisai, "", strキーコード, "", strキー)
                                    Dim arrS2() As String = Split(zItem.選択条件, "[,]")
                                    If str移動時の条件動作指定.Contains("コード指定") Or str移動時の条件動作指定.Contains("登録単価") Then
                                        arrS2(5) = "　(階層表示)"
                                    ElseIf str機労運区部条件.Contains("コード指定") Or str機労運区部条件.Contains("登録単価") Then
                                        arrS2(0) = "　(階層表示)"
                                    End If


                                    zItem.選択条件 = Join(arrS2, "[,]")

                                Else
                                    ' When both keywords are present, the registered-price mode
                                    ' set next overrides the hierarchy-display mode.
                                    If str移動時の条件動作指定.Contains("階層表示") Or str機労運区部条件.Contains("階層表示") Then
                                        resultMode = "階層表示"
                                    End If
                                    If str移動時の条件動作指定.Contains("登録単価") OrElse str機労運区部条件.Contains("登録単価") OrElse str移動時の条件動作指定.Contains("全見積単価表示") OrElse str機労運区部条件.Contains("全見積単価表示") Then
                                        resultMode = "全登録単価表示"
                                    End If
                                    ' When gintautotan is -1, an entry whose row A001 (with the
                                    ' first three bytes removed) equals a shortened A010 value in
                                    ' gdict424 is skipped without replacement.
                                    If H2_SP_Yobidashi.gintautotan = -1 Then
                                        '自動置換数量設定が「全て実施」の場合

                                        Dim str_発注Ａコード As String = kiso.コード_先頭3バイト削除(lstTankahyoMeisai(intKijyunGyo).A001)
                                        Dim bln初回は変更のみから選択 As Boolean = True
                                        For Each skItem As KeyValuePair(Of String, String) In H2_SP_Yobidashi.gdict424

                                            Dim str_条件コン_Ａコード As String = kiso.コード_先頭3バイト削除(skData.PrmGet(skItem.Value, "A010", ControlChars.Tab))
                                            If str_発注Ａコード = str_条件コン_Ａコード Then
                                                bln初回は変更のみから選択 = False
                                                Exit For
                                            End If
                                        Next
                                        If bln初回は変更のみから選択 = False Then

                                            Continue For
                                        End If


                                    End If

                                    ' When gblnEH公土研 is set and the condition is not hierarchy
                                    ' display, 各種 or 瀝青材料なし, replacement runs only if all of these
                                    ' hold: gintMode_EH東京土木 is 0, the material combo flag is
                                    ' "全て使用する", 詳細な指定 is filled, there are more than nine parts
                                    ' and a change action exists.
                                    If H2_SP_Yobidashi.gblnEH公土研 AndAlso Not resultMode = "階層表示" AndAlso Not str機労運区部条件.Contains("各種") AndAlso Not str機労運区部条件.Contains("瀝青材料なし") Then
                                        If H2_SP_Yobidashi.gblnEH公土研 AndAlso H2_SP_Yobidashi.gintMode_EH東京土木 = 0 AndAlso H2_SP_Yobidashi.gdic設定("材料の条件コンボリスト追加機能使用フラグ") = "全て使用する" AndAlso
                                            Not String.IsNullOrWhiteSpace(zItem.詳細な指定) AndAlso arrS.Count > 9 AndAlso Not String.IsNullOrWhiteSpace(str変化時の条件動作指定) Then
                                            kiso.Chikan_Jiko(lstTankahyoMeisai, lstJyoken, intKijyunGyo, TabControl1.SelectedIndex, lstKisoTanka,
                                                   resultMode, dic設定, lstJyokenMeisai, strキーコード, "", "", strキー)
                                        End If
                                    ElseIf Not H2_SP_Yobidashi.gblnEH公土研 OrElse Not str機労運区部条件.Contains("各種") OrElse
                                        (arrS(1).Length <= 0 OrElse (Not arrS(1).StartsWith("B") AndAlso (H2_SP_Yobidashi.gintMode_EH東京土木 <> 0 OrElse
                                        H2_SP_Yobidashi.gdic設定("材料の条件コンボリスト追加機能使用フラグ") <> "全て使用する" OrElse resultMode = "階層表示")) OrElse
                                        Not String.IsNullOrWhiteSpace(zItem.詳細な指定)) AndAlso String.IsNullOrWhiteSpace(str全見積単価指定) Then

                                        ' The general replacement call passes the key code as the
                                        ' replacement code and strキー as the condition key. It runs
                                        ' only when no all-estimate value is set.
                                        kiso.Chikan_Jiko(
                                              lstTankahyoMeisai,
                                              lstJyoken,
                                              intKijyunGyo,
                                              TabControl1.SelectedIndex,
                                              lstKisoTanka,
                                              resultMode,
                                              dic設定, lstJyokenMeisai, strキーコード, "", "", strキー
                                             )
                                    End If

                                    If resultMode = "chikan" Then
                                        Continue For
                                    End If

                                End If
                            End If
                        End If
                    End If

                Next
                ' A "chikan" left by the last handled entry marks this condition row as replaced.
                ' A cancelled dialog clears the flag again.
                If resultMode = "chikan" Then
                    resultModeOld = resultMode
                End If

            Next
            ' The caller receives "chikan" only if the flag survived every condition row;
            ' otherwise it receives an empty string.
            resultMode = resultModeOld
            Return True
        Catch ex As System.Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function


End Class
