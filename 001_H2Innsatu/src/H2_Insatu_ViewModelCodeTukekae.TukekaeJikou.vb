' Reassigns codes to the rows of a detail list and writes them back. lstZenhyoListTukekaeJikou
' builds a hierarchy dictionary from the tree view model and chooses the row order from the
' direction setting. For each row it either reuses a previous code or generates a new one through
' ABCCode or TukekaeCoDeSakusei, recording the result per row number. Only after every row is
' decided does it apply the codes through CodeHesyuuUpdate. The start-number arrays and
' lngKetaFoldr carry numbering state from one row to the next. CodeDouituCheck_Jyunbi groups row
' numbers that share a detail ID, and Code一覧 groups rows whose code, name, spec, unit and unit
' price all match.
Option Explicit On

Imports System.ComponentModel
Imports H2.SelectHontai.H2_Select_ViewModel_Library
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Imports SkClasses.Common
Imports H2Classes.Common
Imports H2Classes.Model
Imports H2.Innsatu.H2_Insatu

Partial Public Class H2_Insatu_ViewModelCodeTukekae
    Implements INotifyPropertyChanged, IDisposable

    ''' <summary>
    ''' Returns True once every collected code has been applied. Returns False for an unknown
    ''' direction, for a "不正なフォーマット" result from ABCCode, or for any exception, and shows a message
    ''' in each of these cases. The format, check, start-number and step tables each have 21 slots:
    ''' slots 0 to 10 are addressed by the 区分 letter A to K, and slots 11 to 20 by hierarchy depth 0
    ''' to 9.
    ''' </summary>
    Private Function lstZenhyoListTukekaeJikou(ByVal strMode As String, ByRef dicZenkaiCode As Dictionary(Of Integer, String), dicZenkaiID As Dictionary(Of Integer, Integer), ByRef lstZenhyoListAll As List(Of ZenhyoList) _
                                               , strTateYoko As String, strLevelYusen As String, intLevelUsen_Cyokuko As Integer, intLevelUsen_Keihi As Integer, strCodeDoitu As String, ByRef lstU000_U040_Kijyun As List(Of Row_U000_U040), ByRef lstU000_U040_Taisyo As List(Of Row_U000_U040) _
                                                , strFormat_Cyokuko() As String, strFormat_Keihi() As String, strCheck_Cyokuko() As String, strCheck_Keihi() As String, intKaishiNo_Cyokuko() As Integer, intKaishiNo_Keihi() As Integer, intStep_Cyokuko() As Integer, intStep_Keihi() As Integer, ByRef tv_Model As IEnumerable(Of TreeView_Model), dic定数 As Dictionary(Of String, Object), intModosuF As Integer, strGasanCode As String, dicL005 As Dictionary(Of Integer, String), ByVal str明細種類リスト As String) As Boolean

        Try
            Dim d As New SkClasses.Common.Dictionary
            Dim s As New SkClasses.Common.SkStringMath.SkStringData
            Dim strZenkaiCode As String = "" '注意：dicに追記しながら操作するため、デフォルトの割当ができない。

            ' These seven titles are indexed 0 to 6 in the same order as the loop below, so title
            ' i pairs with the setting entry whose number is i+1.
            Dim lstMeisinaisyoTukekaeBeforeCode_Title() As String = New String() {"工事", "種目", "科目", "中科目", "細目", "別紙明細", "代価表"}
            Dim dic明細種類変換 As New Dictionary(Of String, String)
            Dim str明細種類リスト_基準() As String = {}
            Dim str明細種類リスト_取得 As String = ""
            Dim str明細種類リスト_設定 As String = d.valueGet2(dic定数, "パラメータセンタ設定_優先順, 直工機能設定,明細種類リスト", str明細種類リスト_取得)

            str明細種類リスト_設定 = s.KeywordHenkanToKey(str明細種類リスト_設定)
            '2023-07-02 名称変換追加
            str明細種類リスト_基準 = Split(str明細種類リスト_設定, ",")
            ' If the lookup left text in str明細種類リスト_取得, it is shown to the user, but processing
            ' continues.
            If Not (String.IsNullOrWhiteSpace(str明細種類リスト_取得)) Then
                System.Windows.MessageBox.Show(str明細種類リスト_取得)
            End If
            ' Falls back to the built-in seven-entry list when the setting is blank, so dic明細種類変換
            ' then maps each title to itself.
            If str明細種類リスト_基準.Count = 0 OrElse String.IsNullOrWhiteSpace(str明細種類リスト_設定) Then
                str明細種類リスト_基準 = {"1:工事", "2:種目", "3:科目", "4:中科目", "5:細目", "6:別紙明細", "7:代価表"}
            End If
            '工事 種目 科目 中科目 細目 別紙明細 代価表
            For i = 0 To 6
                ' Entry i is used only when it has the form "number:name" and its number equals
                ' i+1. For example, "3:科目" at index 2 maps 科目 to 科目, while an entry that is out of
                ' place, or has no colon, or has more than one colon, adds no mapping.
                If str明細種類リスト_基準.Count > i Then
                    If Split(str明細種類リスト_基準(i), ":").Count = 2 Then
                        If i + 1 = Split(str明細種類リスト_基準(i), ":")(0) Then
                            dic明細種類変換.Add(lstMeisinaisyoTukekaeBeforeCode_Title(i), Split(str明細種類リスト_基準(i), ":")(1))
                        End If
                    End If
                End If
            Next

            ' Return mode always walks the full hierarchy order. It also sets the level priority
            ' to -1 further down, so the level-priority branch is never taken in that mode.
            If intModosuF = 1 Then strTateYoko = "横"
            Dim dicKaiso As New Dictionary(Of Decimal, String)
            Dim lngKaisoNo(100) As Integer
            Dim dicKaisoP As New Dictionary(Of String, Integer)
            ' A failure here is only reported; the loop then runs over whatever dicKaiso holds.
            If lstZenhyoListAll_DicKaiso_Make(dicKaiso, "0", tv_Model, 0, "", dicKaisoP, 0) = False Then
                System.Windows.MessageBox.Show("コード付け替え　dicKaisoの作成に失敗しました")
            End If

            Dim i1 As Integer = 0
            Dim dicKaiso_Sita As New Dictionary(Of Decimal, String)
            ' Reorders dicKaiso by depth: pass 0 copies the depth-0 entries, pass 1 the depth-1
            ' entries, and so on, keeping the original order within each depth. For example,
            ' depths 0,1,1,0 become the order 1st, 4th, 2nd, 3rd.
            Do While dicKaiso.Count > dicKaiso_Sita.Count
                For Each rec1 In dicKaiso
                    If i1 = CInt(s.PrmGet(rec1.Value, "階層の深さ")) Then
                        dicKaiso_Sita.Add(rec1.Key, rec1.Value)
                    End If
                Next
                i1 += 1
            Loop

            Dim dic基準 As New Dictionary(Of Decimal, String)
            ' The horizontal directions process rows in hierarchy order, while the vertical and
            ' A-B-C directions process them depth by depth.
            Select Case strTateYoko
                Case "横", "明細種類_横"
                    dic基準 = dicKaiso '#### 10510 明細種類優先を考慮
                Case "縦", "A-B-C", "A-B-C_重複無視", "明細種類_縦"
                    dic基準 = dicKaiso_Sita '#### 10510 明細種類優先を考慮

                Case Else
                    System.Windows.MessageBox.Show("コード付け方向の指定が不正です" & strTateYoko)
                    Return False
            End Select

            'dic基準   h マージ済み　都度変わる
            Dim dicZenkaiCodeForDouituCheck As New Dictionary(Of Decimal, String)
            '明細、職種、ハイフンID、同じ名称規格の数量単位が異なる時のコード統一用#### 10510 明細種類優先を考慮　数量単位統一部分は必須
            Dim dicCodeSyuyaku As New Dictionary(Of String, String) 'キー　同じコード　要素内の名称規格　集約後
            ' The duplicate-ignoring variant, and the pattern ID "標準0000005", are normalised to
            ' plain A-B-C and skip building dicCodeSyuyaku, so that dictionary stays empty for
            ' CodeDouituCheck.
            If strTateYoko.Contains("A-B-C") AndAlso (strTateYoko = "A-B-C_重複無視" Or d.ValueGet(dic定数, "コード付替パターンID", "") = "標準0000005") Then
                strTateYoko = "A-B-C"
            Else
                If CodeDouituCheck_Jyunbi(lstU000_U040_Kijyun, dic基準, dicCodeSyuyaku) = False Then
                    System.Windows.MessageBox.Show("レコード番号と階層Noの対応表作成に失敗しました。")
                End If
            End If
            ' Keeps the caller's level, because intLevelUsen_Cyokuko is overwritten for each row
            ' below.
            Dim intLevelUsen_Cyokuko_Hon As Integer = intLevelUsen_Cyokuko
            Dim lngKetaFoldr As New Dictionary(Of String, Integer)
            Dim cnt As Integer = 0
            For Each rec As KeyValuePair(Of Decimal, String) In dic基準 '付け替えパターン

                cnt = cnt + 1
                'コード付け替え時のProgressBaerの動き追加
                If cnt Mod 1000 = 0 Then
                    ' Progress runs from 20% to 90% of the bar. For example, row 1000 of 2000
                    ' gives 0.5*100*0.7+20 = 55. Cancellation through gintEsc is checked only on
                    ' these every-1000th rows.
                    Dim btn進捗 As Integer = CInt(cnt / dic基準.Count * 100 * 0.7 + 20)
                    RaiseEvent ProgressBaer_changed(btn進捗, "付替(" & cnt.ToString & "/" & dic基準.Count.ToString & ")" & btn進捗.ToString & "%") ' 2023.03.15 INSERT
                    If gintEsc = 2 Then
                        Exit For
                    End If

                End If


                '追加2023-03-03
                If dic定数("設計モード") > 0 Then
                    ' In design mode, a non-empty previous code returned here skips all code
                    ' generation, and that value is recorded as the row's new code.
                    strZenkaiCode = TukekaeZenkaiCodeCheck(dicZenkaiCode, dicZenkaiID, dic定数, rec.Value, lstU000_U040_Kijyun(CInt(rec.Key)), lstU000_U040_Taisyo, dicL005)
                Else
                    strZenkaiCode = ""
                End If
                If strZenkaiCode = "" Then

                    Dim intCodeDouituNO As Integer = 0
                    ' In standard mode, a row that CodeDouituCheck rejects is skipped entirely, so
                    ' nothing is recorded for it. Comparison mode skips that check and passes
                    ' strGasanCode = "True" on to the code builders.
                    If dic定数("モード").trim <> "設計書比較" Then
                        '標準モード

                        If CodeDouituCheck(strMode, strCodeDoitu, CInt(rec.Key), lstU000_U040_Kijyun, dicCodeSyuyaku, dicL005, dicZenkaiCodeForDouituCheck, dic基準, dicZenkaiID, 0, intCodeDouituNO, dic定数) = False Then
                            Continue For
                        End If
                    Else
                        strGasanCode = "True"
                    End If


                    ' Selects the level limit for this row: -1 in return mode, the expense level
                    ' when 明細区分 contains 経費, otherwise the caller's original level.
                    If intModosuF = 1 Then
                        intLevelUsen_Cyokuko = -1
                    ElseIf s.PrmGet(rec.Value, "明細区分").Contains("経費") Then
                        intLevelUsen_Cyokuko = intLevelUsen_Keihi
                    Else
                        intLevelUsen_Cyokuko = intLevelUsen_Cyokuko_Hon
                    End If
                    Dim strFormat() As String = New String(20) {} : Dim strCheck() As String = New String(20) {}
                    Dim intStep(20) As Integer : Dim intKaishiNo(20) As Integer
                    ' Only an exact "直工積上" uses the direct-work tables; every other 区分 uses the
                    ' expense tables. Array assignment shares the caller's arrays, so the
                    ' start-number increments below persist across rows and into the caller.
                    If s.PrmGet(rec.Value, "明細区分") = "直工積上" Then
                        strFormat = strFormat_Cyokuko : strCheck = strCheck_Cyokuko : intStep = intStep_Cyokuko : intKaishiNo = intKaishiNo_Cyokuko
                    Else
                        strFormat = strFormat_Keihi : strCheck = strCheck_Keihi : intStep = intStep_Keihi : intKaishiNo = intKaishiNo_Keihi
                    End If
                    Dim idx As Integer = 0  'lstU000_U040_Kijyun(CInt(rec.Key)).U040_A006_区分のindex番号
                    ' A blank 区分 produces a tab as the code, and that tab is later recorded as the
                    ' new code.
                    If idx < 0 Or Trim(lstU000_U040_Kijyun(CInt(rec.Key)).U040_A006_区分) = ("") Then
                        strZenkaiCode = vbTab
                    Else
                        Dim strA013 As String = lstU000_U040_Kijyun(CInt(rec.Key)).U040_M900_M_予備2

                        Dim kaisoNO As Integer = s.PrmGet(rec.Value, "階層の深さ")
                        strZenkaiCode = ""
                        ' The level-priority path applies only when all of these hold:
                        ' CodeDouituCheck reported no match number, the level is 0 or more, the
                        ' depth is at most 9 and at most the level, and strLevelYusen is "true" in
                        ' any case.
                        If intCodeDouituNO = 0 And intLevelUsen_Cyokuko >= 0 And kaisoNO <= 9 _
                        And kaisoNO <= intLevelUsen_Cyokuko _
                        And LCase(Trim(strLevelYusen)) = LCase("True") Then
                            ' Depth maps to slots 11 to 20; for example, depth 2 uses slot 13.
                            idx = 11 + kaisoNO
                            ' When this depth has no format, the loop walks back toward slot 11
                            ' and uses the nearest non-blank slot, first advancing that slot's
                            ' start number by its step. If every slot back to 11 is blank, the
                            ' code stays a tab.
                            If Trim(strFormat(idx)) = "" Then
                                strZenkaiCode = vbTab
                                For idx = idx To 11 Step -1
                                    If Trim(strFormat(idx)) <> "" Then
                                        intKaishiNo(idx) += intStep(idx)
                                        ' A-B-C numbering applies only to formats whose first
                                        ' character is one of A to J.
                                        If strTateYoko = "A-B-C" And "ABCDEFGHIJ".Contains(Strings.Left(strFormat(idx), 1)) Then
                                            '20220705　開始NOステップに合わないタイミングの処理をロジックを修正する!
                                            strZenkaiCode = ABCCode(dicZenkaiCode, lngKetaFoldr, strFormat(idx), strCheck(idx), intStep(idx), intKaishiNo(idx), kaisoNO, dic定数, rec.Value, lstU000_U040_Kijyun(CInt(rec.Key)).U040_A006_区分, strGasanCode)
                                            If strZenkaiCode = "不正なフォーマット" Then
                                                ' An invalid format aborts the whole run before any
                                                ' code is applied.
                                                Return False
                                            End If
                                        Else
                                            ' This call passes the caller's direct and expense
                                            ' tables in separate positions, whereas the calls at
                                            ' 189 and 226 put the selected tables in the
                                            ' direct-work positions.
                                            Call TukekaeCoDeSakusei(idx, lstU000_U040_Kijyun(CInt(rec.Key)), dicZenkaiCode, lngKetaFoldr _
                        , strFormat_Cyokuko, strFormat_Keihi, strCheck_Cyokuko, strCheck_Keihi, intKaishiNo_Cyokuko, intKaishiNo_Keihi, intStep_Cyokuko, intStep_Keihi, strZenkaiCode, dic定数, rec.Value, intModosuF, strGasanCode)
                                        End If
                                        Exit For
                                    End If
                                Next

                            Else
                                If strTateYoko = "A-B-C" And "ABCDEFGHIJ".Contains(Strings.Left(strFormat(idx), 1)) Then
                                    '20220705　開始NOステップに合わないタイミングの処理をロジックを修正する!
                                    strZenkaiCode = ABCCode(dicZenkaiCode, lngKetaFoldr, strFormat(idx), strCheck(idx), intStep(idx), intKaishiNo(idx), kaisoNO, dic定数, rec.Value, lstU000_U040_Kijyun(CInt(rec.Key)).U040_A006_区分, strGasanCode)
                                    If strZenkaiCode = "不正なフォーマット" Then
                                        Return False
                                    ElseIf strZenkaiCode = "" Then
                                        ' When ABCCode yields nothing, the code falls back to the
                                        ' slot given by the 区分 letter, for example "C" to slot 2.
                                        ' A 区分 outside A to K leaves the code empty.
                                        idx = "ABCDEFGHIJK".IndexOf(lstU000_U040_Kijyun(CInt(rec.Key)).U040_A006_区分)
                                        If idx >= 0 Then
                                            Call TukekaeCoDeSakusei(idx, lstU000_U040_Kijyun(CInt(rec.Key)), dicZenkaiCode, lngKetaFoldr _
                        , strFormat_Cyokuko, strFormat_Keihi, strCheck_Cyokuko, strCheck_Keihi, intKaishiNo_Cyokuko, intKaishiNo_Keihi, intStep_Cyokuko, intStep_Keihi, strZenkaiCode, dic定数, rec.Value, intModosuF, strGasanCode)
                                        End If
                                    End If
                                Else
                                    Call TukekaeCoDeSakusei(idx, lstU000_U040_Kijyun(CInt(rec.Key)), dicZenkaiCode, lngKetaFoldr _
                        , strFormat, strFormat_Keihi, strCheck, strCheck_Keihi, intKaishiNo, intKaishiNo_Keihi, intStep, intStep_Keihi, strZenkaiCode, dic定数, rec.Value, intModosuF, strGasanCode)
                                End If
                            End If
                        Else
                            '配列のインデックス取得
                            idx = -1
                            '明細種類が適切な場合は修正('=0のため表示優先順位リストで空
                            If strTateYoko.Contains("明細種類") Then
                                ' The 明細種類 directions first translate the row's 明細種類 through
                                ' dic明細種類変換 and look it up by position in str明細種類リスト.
                                Dim 明細種類列() As String = Split(str明細種類リスト, ",") '工事,種目,科目,中科目,細目,*別紙明細,代価表
                                Dim 明細種類 As String = s.PrmGet(lstU000_U040_Kijyun(CInt(rec.Key)).U040_M900_M_予備2, "明細種類").Trim

                                If Not (String.IsNullOrWhiteSpace(明細種類)) AndAlso dic明細種類変換.ContainsKey(明細種類) Then
                                    明細種類 = dic明細種類変換(明細種類)
                                    For i = 0 To 明細種類列.Count - 1
                                        If 明細種類列(i).Trim = 明細種類 Then
                                            idx = i
                                            Exit For
                                        End If
                                    Next
                                End If

                                ' If that lookup finds no slot, the code matches the row's 区分
                                ' against the list entries with the square brackets removed, so
                                ' the entry "[B]" matches 区分 "B".
                                If idx = -1 Then
                                    For i1 = 0 To 明細種類列.Count - 1
                                        If Replace(Replace(明細種類列(i1), "[", ""), "]", "").Trim = lstU000_U040_Kijyun(CInt(rec.Key)).U040_A006_区分 Then
                                            idx = i1
                                            Exit For
                                        End If
                                    Next
                                End If
                            Else
                                ' Letters A to K map to slots 0 to 10; for example, "C" maps to
                                ' slot 2.
                                idx = "ABCDEFGHIJK".IndexOf(lstU000_U040_Kijyun(CInt(rec.Key)).U040_A006_区分)
                            End If

                            If idx < 0 Then
                                ' This marker means the row has no usable slot, and no entry is
                                ' recorded for it.
                                strZenkaiCode = "何もしない"
                            Else
                                Call TukekaeCoDeSakusei(idx, lstU000_U040_Kijyun(CInt(rec.Key)), dicZenkaiCode, lngKetaFoldr _
                        , strFormat, strFormat_Keihi, strCheck, strCheck_Keihi, intKaishiNo, intKaishiNo_Keihi, intStep, intStep_Keihi, strZenkaiCode, dic定数, rec.Value, intModosuF, strGasanCode)
                            End If
                        End If
                    End If


                End If

                ' An empty result keeps the row's existing code. That is the 付替ｺｰﾄﾞ_pdf parameter
                ' when it is present, and otherwise the user ID. dic基準 keys are unique, so each
                ' row is added at most once.
                If strZenkaiCode = "" Then
                    If s.PrmGet(lstU000_U040_Kijyun(CInt(rec.Key)).U040_M900_M_予備2, "付替ｺｰﾄﾞ_pdf") <> "" Then
                        dicZenkaiCodeForDouituCheck.Add(rec.Key, "新コード=" & s.PrmGet(lstU000_U040_Kijyun(CInt(rec.Key)).U040_M900_M_予備2, "付替ｺｰﾄﾞ_pdf"))
                    Else
                        dicZenkaiCodeForDouituCheck.Add(rec.Key, "新コード=" & lstU000_U040_Kijyun(CInt(rec.Key)).U040_A004_ユーザーID)
                    End If
                Else
                    ' "戻す" records an empty new code, while "何もしない" records nothing at all.
                    If strZenkaiCode = "戻す" Then
                        dicZenkaiCodeForDouituCheck.Add(rec.Key, "新コード=")
                    ElseIf strZenkaiCode = "何もしない" Then
                    Else
                        dicZenkaiCodeForDouituCheck.Add(rec.Key, "新コード=" & strZenkaiCode)
                    End If
                End If
            Next
            '文字列項目　コードを代価行から複写
            'dicZenkaiCodeForDouituCheck レコード番号,新コード

            For Each rec As KeyValuePair(Of Decimal, String) In dicZenkaiCodeForDouituCheck

                Call CodeHesyuuUpdate("", rec.Key, lstU000_U040_Kijyun, lstU000_U040_Taisyo, s.PrmGet(rec.Value, "新コード"))

            Next
            Return True
        Catch ex As Exception
            ' The failure is written to both the event log and the file log before the message is
            ' shown.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing) 'SKログフォルダへの書き込み追加2021_07_16
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1) 'SKログフォルダへの書き込み追加2021_07_16
            System.Windows.MessageBox.Show("lstZenhyoListTukekaeJikou に失敗しました。" & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    '''     dic2 は　A004_kijyunDic  キーに名称規格単位を追加　値が配列
    ''' </summary>
    ''' <param name="lstU000_U040_Kijyun"></param>
    ''' <param name="dicHyow">セグメント</param>
    ''' <param name="dicA004">キー 同じコード　要素内の名称規格　集約後</param>
    ''' <returns></returns>
    Public Function CodeDouituCheck_Jyunbi(ByVal lstU000_U040_Kijyun As List(Of Row_U000_U040), ByVal dicHyow As Dictionary(Of Decimal, String), ByRef dicA004 As Dictionary(Of String, String)) As Boolean
        ' Builds, for each key, a comma-separated list of row numbers in dicHyow order. For
        ' example, rows 3 and 7 sharing the ID "X" give dicA004("X") = "3,7". Entries already
        ' present in dicA004 are extended, not replaced.
        Try
            Dim s As New SkStringData
            For Each rec In dicHyow

                Dim key As String = lstU000_U040_Kijyun(CInt(rec.Key)).U040_A001_明細ID
                ' In VB, a Nothing string compares equal to "", so a missing detail ID also falls
                ' back to the user ID.
                If key = "" Then key = lstU000_U040_Kijyun(CInt(rec.Key)).U040_A004_ユーザーID
                ' Rows with neither a detail ID nor a user ID all collect under the key "".
                If IsNothing(key) Then key = ""
                ' Any exception, such as a row number outside the list, is logged and returns
                ' False.
                If dicA004.ContainsKey(key) Then
                    dicA004(key) += "," & rec.Key
                Else
                    dicA004.Add(key, rec.Key)
                End If
            Next
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing) 'SKログフォルダへの書き込み追加2021_07_16
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1) 'SKログフォルダへの書き込み追加2021_07_16
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Groups rows that have identical code, name, spec, unit and unit price, and returns one
    ''' dicCode entry per group. Each entry is keyed by the first row number in the group, and its
    ''' value is "all row numbers[:]the tab-joined key". For example, if rows 4 and 9 match,
    ''' dicCode(4) = "4,9[:]" followed by that key. If dicCode already holds such a row number, the
    ''' Add raises an exception, which is logged, and the function returns False.
    ''' </summary>
    Public Function Code一覧(ByVal lstU000_U040_Kijyun As List(Of Row_U000_U040) _
 , ByVal dicHyow As Dictionary(Of Decimal, String), ByRef dicCode As Dictionary(Of Integer, String)) As Boolean
        Try
            Dim s As New SkClasses.Common.SkStringMath.SkStringData

            Dim dic1 As New Dictionary(Of String, String) 'code,入数単位単価 key,main key
            For Each rec In dicHyow
                ' The edited code from the ｺｰﾄﾞ_編集 parameter takes precedence over the user ID. In
                ' the same way, the A031, A032 and A034 values from M_予備1 override the name, spec
                ' and unit columns.
                Dim strID_Code As String = s.PrmGet(lstU000_U040_Kijyun(CInt(rec.Key)).U040_M900_M_予備2, "ｺｰﾄﾞ_編集") '編集後のコードIDを代入
                If String.IsNullOrWhiteSpace(strID_Code) Then strID_Code = lstU000_U040_Kijyun(CInt(rec.Key)).U040_A004_ユーザーID
                Dim strM名称 As String = s.PrmGet(lstU000_U040_Kijyun(CInt(rec.Key)).U040_M032_M_予備1, "A031")
                If String.IsNullOrWhiteSpace(strM名称) Then strM名称 = lstU000_U040_Kijyun(CInt(rec.Key)).U040_A011_名称
                Dim strM規格 As String = s.PrmGet(lstU000_U040_Kijyun(CInt(rec.Key)).U040_M032_M_予備1, "A032")
                If String.IsNullOrWhiteSpace(strM規格) Then strM規格 = lstU000_U040_Kijyun(CInt(rec.Key)).U040_A012_規格
                Dim strM単位 As String = s.PrmGet(lstU000_U040_Kijyun(CInt(rec.Key)).U040_M032_M_予備1, "A034")
                If String.IsNullOrWhiteSpace(strM単位) Then strM単位 = lstU000_U040_Kijyun(CInt(rec.Key)).U040_A014_単位

                Dim dao数量単位単価 As Decimal? = lstU000_U040_Kijyun(CInt(rec.Key)).U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる
                Dim strDao数量単位単価 As String = CStr(dao数量単位単価)
                ' The fields are joined with tabs, so the whole combination must match for two
                ' rows to fall into the same group.
                Dim str代価一覧 As String = strID_Code & vbTab & strM名称 & vbTab & strM規格 & vbTab & strM単位 & vbTab & strDao数量単位単価
                If Not dic1.ContainsKey(str代価一覧) Then
                    dic1.Add(str代価一覧, rec.Key)
                Else
                    dic1(str代価一覧) = dic1(str代価一覧) & "," & rec.Key
                End If

            Next
            For Each rec In dic1
                ' The first number in the list is the first row encountered for this combination,
                ' so each group is represented by its earliest row.
                Dim siji = Split(rec.Value, ",")
                dicCode.Add(CInt(siji(0)), rec.Value & "[:]" & rec.Key)
            Next

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing) 'SKログフォルダへの書き込み追加2021_07_16
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1) 'SKログフォルダへの書き込み追加2021_07_16
            Return False
        End Try
    End Function

End Class
