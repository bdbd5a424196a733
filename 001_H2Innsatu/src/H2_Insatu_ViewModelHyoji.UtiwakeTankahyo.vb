' Builds the printed rows of a 内訳表単価表 from the listing in dicitiran. It first orders the listing
' by the template's 出力順, then runs each entry through a long chain of option and level filters.
' For each record that survives, it gathers title-detail, sub-level and table-end rows in
' dicAtaiData and hands them to G2_GetAtaiData_Tanhyou_sub, which lays them out on the
' GcSpreadGrid. Kijyun records are paired with Taisyo records through dicL002_L003, whose value is
' a Taisyo index or -1, and dicKaiso supplies each record's hierarchy parameters. Page counters
' are ByRef and carried between records through intPageOffsetOld. Under the リビック代価表 and ARIC
' options, rows pile up across records and are laid out once after the walk.
Option Strict Off
Imports GrapeCity.Spreadsheet.Data
Imports H2Classes
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2Classes.ViewModel.パラメータセンタ
Imports SkClasses.Common
Imports SkClasses.Common.SkStringMath
Imports SkClasses.Win.SkFPListControl
Imports SkClasses.WPF
Imports SkClasses.WPF.Common
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports GrapeCity.Windows.SpreadGrid
Imports H2.Innsatu.H2_Insatu

Partial Public Class H2_Insatu_ViewModelHyoji
    Implements IDisposable, System.ComponentModel.INotifyPropertyChanged

#Region "H2_GetAtaiData_Tanhyou_内訳表単価"

    ''' <summary>
    ''' Returns True when the walk ends or the screen cancels (gintEsc = 2). It returns False only
    ''' when an exception reaches the Catch. Helper failures show a message box and the walk goes
    ''' on. The ByRef counters, DicPageKomoku, dicCode and the header records are passed on to
    ''' G2_GetAtaiData_Tanhyou_sub, so whatever they hold at the end goes back to the caller.
    ''' </summary>
    Private Function G2_GetAtaiData_Tanhyou_内訳表単価表(ByVal intRuisekiPageNo As Integer, ByVal intSheetNo As Integer, ByVal GcSpTemplate As GcSpreadGrid, ByRef GcSp As GcSpreadGrid,
                               ByVal recTemplateProperty As TemplateProperty, ByVal lstTemplateKomokuProperty As List(Of TemplateKomokuProperty),
                               ByVal lstU000_U040_Kijyun As List(Of Row_U000_U040), ByVal lstU000_U040_Taisyo As List(Of Row_U000_U040),
                               ByVal recGI_U0_00U040_Kijyun_Heder As Row_U000_U040, ByVal recGI_U0_00U040_Taisyo_Heder As Row_U000_U040, ByVal TblU000_U040 As DataTable,
                               ByVal dicKaiso As Dictionary(Of Decimal, String),
                               ByRef dicitiran As Dictionary(Of Decimal, String),
                               ByVal dicL002_L003 As Dictionary(Of Integer, Integer),
                               ByRef intRecCntPageGyo As Integer,
                               ByRef intPageOffset As Integer,
                               ByRef intKojiPageOffset As Integer,
                               ByRef DicPageKomoku As Dictionary(Of Integer, String),
                               ByRef intSekkeiNoOld As Integer,
                               ByRef dicA004 As Dictionary(Of String, String),
                               ByRef dicHyo As Dictionary(Of Decimal, String),
                               ByRef dicCode As Dictionary(Of Integer, String),
                               ByRef intPageOffsetOld As Integer,
                               ByRef dicL005 As Dictionary(Of Integer, String),
                               ByRef DsSekkeisyo As DataSet_Sekkeisyo, ByRef DsSagyo As DataSet_Sagyo) As Boolean

        Try

            ' Ctrl runs the code-identity checks: one preparation call with the Kijyun list here,
            ' then CodeDouituCheck for each record that reaches the print stage.
            Dim Ctrl As H2_Insatu_ViewModelCodeTukekae = New H2_Insatu_ViewModelCodeTukekae

            ' Used only to fetch the 管材費 and 支給管材費 totals for the （内数）管材費 table-end rows.
            Dim _Kansu_Select = New Innsatu_ViewModel

            ' SSData.PrmGet reads one named value from the "name=value;" parameter strings that
            ' this method also builds for its added rows.
            Dim SSData As New SkStringData
            Dim Dic As New SkClasses.Common.Dictionary
            ' Counts the records that pass the early filters, for the progress bar. It is never
            ' reset, so it runs across every pass and level of the outer loops.
            Dim intRecCnt As Integer = 0
            ' Multiplied by 100,000,000 into the keys of added title and table-end rows. Records
            ' whose rows share dicAtaiData without a clear in between therefore get keys in
            ' separate ranges.
            Dim intAtaiSheetNo As Integer = 0

            ' Starts at zero and is only handed on to the two 下位階層 routines.
            Dim IdxPage As Integer = 0

            ' Rows waiting for layout, keyed by record key or by the synthetic header and
            ' table-end keys built below.
            Dim dicAtaiData As New Dictionary(Of Decimal, String)
            ' Gets a "コード=<user ID>" entry for each record that passes CodeDouituCheck. When the
            ' check fails, the same dictionary is read for 参照レコードNo or 新コード.
            Dim dicAtaiData_Check As New Dictionary(Of Decimal, String)
            ' Only passed through to CodeDouituCheck.
            Dim dicKaiso_ItemCheck As New Dictionary(Of Integer, Integer)

            ' A failed preparation is reported but does not stop the print.
            If Ctrl.CodeDouituCheck_Jyunbi(lstU000_U040_Kijyun, dicKaiso, dicA004) = False Then
                MessageBox.Show("CodeDouituCheck レコード番号と階層Noの対応表作成に失敗しました。")
            End If

            ' The listing in output order. Every later loop walks dicSOrt rather than dicitiran.
            Dim dicSOrt As New Dictionary(Of Decimal, String)
            If SSData.PrmGet(recTemplateProperty.定義情報, "出力順").Contains("コード順") Then
                Dim Csort As String = Replace(SSData.PrmGet(recTemplateProperty.定義情報, "出力順"), "コード順", "")
                ' The 出力順 text minus "コード順" is passed to CodeSort as its sort argument, so "コード順X"
                ' passes "X".
                Dic.CodeSort(Csort, dicSOrt, dicitiran)

            ElseIf SSData.PrmGet(recTemplateProperty.定義情報, "出力順").Contains("レベル順") Then
                ' Deepest numeric 階層の深さ anywhere in the listing. It is used only to decide when
                ' the depth scan below may stop.
                Dim MaxLev = 0
                For Each Item As KeyValuePair(Of Decimal, String) In dicitiran
                    ' Entries that are neither 直工 nor 経費 are placed first, in listing order. The
                    ' 直工 and 経費 entries are then added level by level.
                    If Not SSData.PrmGet(Item.Value, "明細種別").Contains("直工") And
                                                            Not SSData.PrmGet(Item.Value, "明細種別").Contains("経費") Then
                        dicSOrt.Add(Item.Key, Item.Value)
                    End If
                    If IsNumeric(SSData.PrmGet(Item.Value, "階層の深さ")) = True AndAlso CInt(SSData.PrmGet(Item.Value, "階層の深さ")) > MaxLev Then
                        MaxLev = CInt(SSData.PrmGet(Item.Value, "階層の深さ"))
                    End If
                Next
                Dim Lev = 0

                ' Each depth adds its 直工 entries and then its 経費 entries. Take A (直工, depth 2), B
                ' (other), C (経費, depth 1) and D (直工, depth 1). The order becomes B, D, C, A.
                Do
                    Dim LevExit = False
                    For Each Item As KeyValuePair(Of Decimal, String) In dicitiran
                        If SSData.PrmGet(Item.Value, "明細種別").Contains("直工") Then
                            If IsNumeric(SSData.PrmGet(Item.Value, "階層の深さ")) = True Then
                                If Lev = CInt(SSData.PrmGet(Item.Value, "階層の深さ")) Then
                                    LevExit = True
                                    dicSOrt.Add(Item.Key, Item.Value)
                                End If
                            End If
                        End If
                    Next
                    For Each Item As KeyValuePair(Of Decimal, String) In dicitiran
                        If SSData.PrmGet(Item.Value, "明細種別").Contains("経費") Then
                            If IsNumeric(SSData.PrmGet(Item.Value, "階層の深さ")) = True Then
                                If Lev = CInt(SSData.PrmGet(Item.Value, "階層の深さ")) Then
                                    LevExit = True
                                    dicSOrt.Add(Item.Key, Item.Value)
                                End If
                            End If
                        End If
                    Next

                    ' Depths 0 to 6 are always scanned, even when empty. From depth 7 on, the
                    ' first depth with no match beyond the deepest numeric depth in the listing
                    ' ends the loop. 直工 or 経費 items with a non-numeric depth are never added.
                    If (Lev > 6) And LevExit = False And Lev > MaxLev Then
                        Exit Do
                    End If

                    Lev = Lev + 1
                    ' Hard stop after depth 99, whatever the listing holds.
                    If Lev > 99 Then Exit Do
                Loop

            Else
                ' With any other 出力順, the listing order is kept as it is.
                For Each Item As KeyValuePair(Of Decimal, String) In dicitiran
                    dicSOrt.Add(Item.Key, Item.Value)
                Next
            End If

            ' Reset to zero before each 下位階層 call and passed in with it.
            Dim KEY_改ページ直後 As Integer = 0
            ' The 特殊な様式 value chooses most of the filters below. Some are tested with Contains and
            ' some by exact match, so one option string can switch on several blocks at once.
            Dim strOption As String = SSData.PrmGet(recTemplateProperty.定義情報, "特殊な様式")

            ' Only passed to CodeDouituCheck.
            Dim dicPage As New Dictionary(Of Decimal, String)
            ' Handed to G2_GetAtaiData_Tanhyou_sub with the rows.
            Dim lstPageHyo As New List(Of HyomatuProperty)
            ' Holds the 設計番号 of the last record that reached the row-building stage.
            Dim intSekkeiNo As Integer = 0

            ' Both ranges default to -1 To -1. Outside the option below, each outer loop therefore
            ' runs once, and neither the pass filter nor the level filter applies.
            Dim intLevelS As Integer = -1
            Dim intLevelE As Integer = -1

            Dim intFRtime As Integer = -1
            Dim intTOtime As Integer = -1

            ' 891 Start-------------------------------
            If strOption = "名称に副明細表が含まれない場合に出力" Then
                ' Starts at 100 and 1 so the scan narrows to the real minimum and maximum depth;
                ' depths 1, 3 and 2 give 1 To 3. If no entry has a numeric depth, the range stays
                ' 100 To 1 and nothing is printed.
                intLevelS = 100
                intLevelE = 1
                For Each Item As KeyValuePair(Of Decimal, String) In dicSOrt
                    If IsNumeric(SSData.PrmGet(Item.Value, "階層の深さ")) = True Then
                        If intLevelS > CInt(SSData.PrmGet(Item.Value, "階層の深さ")) Then
                            intLevelS = CInt(SSData.PrmGet(Item.Value, "階層の深さ"))
                        End If
                        If intLevelE < CInt(SSData.PrmGet(Item.Value, "階層の深さ")) Then
                            intLevelE = CInt(SSData.PrmGet(Item.Value, "階層の深さ"))
                        End If
                    End If
                Next
                ' Pass 0 prints only 直工 entries and pass 1 only 経費 entries, each level by level.
                ' With depths 1 and 2, the order is 直工 depth 1, 直工 depth 2, 経費 depth 1, 経費 depth
                ' 2.
                intFRtime = 0
                intTOtime = 1
            End If
            ' 891 End-------------------------------

            For iSdic = intFRtime To intTOtime
                ' Every entry of dicSOrt is rescanned for each level and pass, keeping only
                ' matching entries.
                For Level = intLevelS To intLevelE
                    For Each Item As KeyValuePair(Of Decimal, String) In dicSOrt
                        If iSdic > -1 Then
                            ' Pass 0 drops entries whose 明細種別 lacks 直工, and pass 1 those lacking
                            ' 経費. An entry with neither is not printed in this mode.
                            If Not (SSData.PrmGet(Item.Value, "明細種別").Contains("直工") OrElse (iSdic <> 0)) Then Continue For
                            If Not (SSData.PrmGet(Item.Value, "明細種別").Contains("経費") OrElse (iSdic <> 1)) Then Continue For
                        End If

                        ' An entry whose depth is not numeric skips this test, so it passes at
                        ' every Level in the range.
                        If intLevelS > -1 Then
                            If IsNumeric(SSData.PrmGet(Item.Value, "階層の深さ")) = True Then
                                If Level <> CInt(SSData.PrmGet(Item.Value, "階層の深さ")) Then
                                    Continue For
                                End If
                            End If
                        End If

                        ' When 点在設計番号 is numeric, only entries with that 設計番号, or with a
                        ' non-numeric one, go on.
                        If IsNumeric(Dic.ValueGet(_dic定数, "点在設計番号", "")) = True Then
                            If (IsNumeric(SSData.PrmGet(Item.Value, "設計番号")) = True) AndAlso (CInt(SSData.PrmGet(Item.Value, "設計番号")) <> CInt(_dic定数("点在設計番号"))) Then
                                Continue For
                            End If
                        End If

                        ' Counted before the 合算ルート skip and all later filters. An entry that
                        ' passes in more than one pass or level is counted each time, so the count
                        ' can exceed dicSOrt.Count.
                        intRecCnt = intRecCnt + 1

                        If String.IsNullOrWhiteSpace(SSData.PrmGet(Item.Value, "明細種別")) = False Then
                            If SSData.PrmGet(Item.Value, "明細種別").Contains("合算ルート") = True Then Continue For
                        End If

                        If DicPageKomoku.Count = 1 Then
                            ' The percentage is intRecCnt / dicSOrt.Count * 100, so 3 of 12 shows
                            ' "25% 3/12". The "初回" prefix is added while DicPageKomoku holds
                            ' exactly one entry.
                            RaiseEvent ProgressBaer_changed(intRecCnt / dicSOrt.Count * 100, "初回" & Int(intRecCnt / dicSOrt.Count * 100) & "% " & intRecCnt & "/" & dicSOrt.Count)
                        Else
                            RaiseEvent ProgressBaer_changed(intRecCnt / dicSOrt.Count * 100, Int(intRecCnt / dicSOrt.Count * 100) & "% " & intRecCnt & "/" & dicSOrt.Count)
                        End If

                        '画面からの中止
                        If gintEsc = 2 Then
                            ' A cancel returns True at once. Rows still waiting in dicAtaiData are
                            ' not laid out, and dicitiran is not replaced.
                            Return True
                        End If

                        If strOption <> "リビック別紙明細" Then
                            ' The 出力 flag is read from dicitiran by key, not from Item.Value.
                            ' Under リビック別紙明細 the flag is ignored.
                            If SSData.PrmGet(dicitiran(Item.Key), "出力") = "False" Then
                                Continue For
                            End If
                        End If
                        ' Only the text before the first "_" is compared, so this option may carry
                        ' a suffix.
                        If Split(strOption, "_")(0) = "名称に明細表が含まれる場合に出力" Then
                            If SSData.PrmGet(Item.Value, "コード").Contains("明細表") = False Then
                                Continue For
                            End If
                        End If
                        If strOption = "名称に副明細表が含まれない場合に出力" Then
                            If SSData.PrmGet(Item.Value, "コード").Contains("副明細表") = True Then
                                Continue For
                            End If
                        End If
                        ' Under リビック別紙明細, records whose own 明細種類 is 別紙明細 are left out.
                        If Item.Key > -1 Then
                            If SSData.PrmGet(lstU000_U040_Kijyun(Item.Key).U040_M900_M_予備2, "明細種類") = "別紙明細" Then
                                If strOption = "リビック別紙明細" Then
                                    Continue For
                                End If
                            End If
                        End If

                        Dim obj As New HyomatuProperty
                        Dim objTANKA As New HyomatuProperty

                        Dim str名称 As String = ""
                        ' The pair is added before the filters that follow. A record skipped later
                        ' still leaves its two entries in lstPageHyo.
                        lstPageHyo.Add(obj)
                        lstPageHyo.Add(objTANKA)

                        ' The check uses Contains anywhere in the edited code or user ID. A record
                        ' is kept when its Kijyun row or its Taisyo row holds 第SA. With no Taisyo
                        ' counterpart (empty list, no mapping or index -1), only the Kijyun row
                        ' counts.
                        If strOption.Contains("コードの先頭が[第SA]の時のみ出力") Then

                            If ((SSData.PrmGet(lstU000_U040_Kijyun(Item.Key).U040_M900_M_予備2, "ｺｰﾄﾞ_編集").Contains("第SA") = False) And (lstU000_U040_Kijyun(Item.Key).U040_A004_ユーザーID.Contains("第SA") = False)) Then

                                If (lstU000_U040_Taisyo.Count <= 0) OrElse
    Not dicL002_L003.ContainsKey(Item.Key) OrElse
    (dicL002_L003(Item.Key) <= -1) OrElse
    ((SSData.PrmGet(lstU000_U040_Taisyo(dicL002_L003(Item.Key)).U040_M900_M_予備2, "ｺｰﾄﾞ_編集").Contains("第SA") = False) And (lstU000_U040_Taisyo(dicL002_L003(Item.Key)).U040_A004_ユーザーID.Contains("第SA") = False)) Then
                                    Continue For
                                End If
                            End If
                        End If

                        ' The reverse rule: a record is dropped when its Kijyun row holds 第SA and
                        ' its Taisyo counterpart is missing or also holds it.
                        If strOption.Contains("コードの先頭が[第SA]以外の時のみ出力") Then
                            If (SSData.PrmGet(lstU000_U040_Kijyun(Item.Key).U040_M900_M_予備2, "ｺｰﾄﾞ_編集").Contains("第SA") Or (lstU000_U040_Kijyun(Item.Key).U040_A004_ユーザーID.Contains("第SA"))) Then
                                If (lstU000_U040_Taisyo.Count <= 0) OrElse
                                        Not dicL002_L003.ContainsKey(Item.Key) OrElse
                                        (dicL002_L003(Item.Key) <= -1) OrElse
                                        ((SSData.PrmGet(lstU000_U040_Taisyo(dicL002_L003(Item.Key)).U040_M900_M_予備2, "ｺｰﾄﾞ_編集").Contains("第SA")) Or (lstU000_U040_Taisyo(dicL002_L003(Item.Key)).U040_A004_ユーザーID.Contains("第SA"))) Then
                                    Continue For
                                End If
                            End If
                        End If

                        ' Same rule as the 第SA block with 第 alone. Any code holding 第SA also holds
                        ' 第, so it passes here.
                        If strOption.Contains("コードの先頭が[第]の時のみ出力") Then
                            If ((SSData.PrmGet(lstU000_U040_Kijyun(Item.Key).U040_M900_M_予備2, "ｺｰﾄﾞ_編集").Contains("第") = False) And (lstU000_U040_Kijyun(Item.Key).U040_A004_ユーザーID.Contains("第") = False)) Then
                                If (lstU000_U040_Taisyo.Count <= 0) OrElse
    Not dicL002_L003.ContainsKey(Item.Key) OrElse
    (dicL002_L003(Item.Key) <= -1) OrElse
    ((SSData.PrmGet(lstU000_U040_Taisyo(dicL002_L003(Item.Key)).U040_M900_M_予備2, "ｺｰﾄﾞ_編集").Contains("第") = False) And (lstU000_U040_Taisyo(dicL002_L003(Item.Key)).U040_A004_ユーザーID.Contains("第") = False)) Then
                                    Continue For
                                End If
                            End If
                        End If

                        ' Applies only to an option of exactly two "_" parts, and only to codes
                        ' longer than two characters once trimmed. With "ARIC_01", code "0123"
                        ' gives "０１", found in "０１", so it is kept. Code "0223" gives "０２" and is
                        ' skipped.
                        If strOption.Contains("ARIC") Then
                            If Split(strOption, "_").Count = 2 Then
                                If SSData.PrmGet(Item.Value, "コード").Trim.Length > 2 Then
                                    If StrConv(Split(strOption, "_")(1), VbStrConv.Wide).Contains(StrConv(SSData.PrmGet(Item.Value, "コード"), VbStrConv.Wide).Trim.Substring(0, 2)) = False Then
                                        Continue For
                                    End If
                                End If
                            End If
                        End If

                        '階層の深さ=-1;レベル名称=設計書;設計番号=1;明細種別=;
                        'A28-060-1 内訳"033ﾄﾗｯｸ運搬…"が出力されない不具合修正
                        If strOption.Contains("単価契約") Then
                            ' When the Kijyun check fails, the record survives only if its Taisyo
                            ' counterpart exists, its 区分 lacks 単価契約, the check passes on it, and
                            ' its user ID holds SA. Otherwise the Kijyun row survives if its user
                            ' ID holds SA or its 区分 holds 単価契約.
                            If 明細ユーザー集計区分判定(dicKaiso(Item.Key), lstU000_U040_Kijyun(Item.Key), lstU000_U040_Kijyun, dicKaiso, "単価契約", "単価契約_交通管理費") = False Then

                                If (lstU000_U040_Taisyo.Count <= 0) OrElse
                                        Not dicL002_L003.ContainsKey(Item.Key) OrElse
                                        (dicL002_L003(Item.Key) <= -1) OrElse
                                        lstU000_U040_Taisyo(dicL002_L003(Item.Key)).U040_A040_明細ユーザー集計区分.Contains("単価契約") OrElse
                                        明細ユーザー集計区分判定(dicKaiso(Item.Key), lstU000_U040_Taisyo(dicL002_L003(Item.Key)), lstU000_U040_Taisyo, dicKaiso, "単価契約", "単価契約_交通管理費") = False Then
                                    Continue For
                                End If
                                If lstU000_U040_Taisyo(dicL002_L003(Item.Key)).U040_A004_ユーザーID.Contains("SA") = False Then
                                    Continue For
                                End If
                            ElseIf lstU000_U040_Kijyun(Item.Key).U040_A004_ユーザーID.Contains("SA") = False AndAlso
                                        (String.IsNullOrWhiteSpace(lstU000_U040_Kijyun(Item.Key).U040_A040_明細ユーザー集計区分) OrElse
                                        lstU000_U040_Kijyun(Item.Key).U040_A040_明細ユーザー集計区分.Contains("単価契約") = False) Then
                                Continue For
                            End If

                        End If

                        ' Because this option also contains 単価契約, the block above runs first. Here
                        ' a record is kept when 単価契約 appears in the Kijyun 区分 or, failing that, in
                        ' the Taisyo one. Records whose 区分 also holds 単価契約_交通管理費 are dropped.
                        If strOption.Contains("単価契約SA明細出力無") Then
                            If lstU000_U040_Kijyun(Item.Key).U040_A040_明細ユーザー集計区分.Contains("単価契約") = False Then
                                If (lstU000_U040_Taisyo.Count <= 0) OrElse
                                       Not dicL002_L003.ContainsKey(Item.Key) OrElse
                                       (dicL002_L003(Item.Key) <= -1) OrElse
                                       (lstU000_U040_Taisyo(dicL002_L003(Item.Key)).U040_A040_明細ユーザー集計区分.Contains("単価契約") = False) Then
                                    Continue For
                                End If
                                If lstU000_U040_Taisyo(dicL002_L003(Item.Key)).U040_A040_明細ユーザー集計区分.Contains("単価契約_交通管理費") = True Then
                                    Continue For
                                End If
                            Else
                                'lstU000_U040_Taisyoは不要
                                If lstU000_U040_Kijyun(Item.Key).U040_A040_明細ユーザー集計区分.Contains("単価契約_交通管理費") = True Then
                                    Continue For
                                End If
                            End If
                        End If

                        'A38-010
                        Dim strLevel直工 As String = SSData.PrmGet(recTemplateProperty.定義情報, "直工積上レベル")
                        ' Level names are found by substring. A 積上レベル setting found here is
                        ' compared as a name; otherwise it is read as a single depth or a
                        ' "from-to" range.
                        Dim strLevelSource As String = "工事　種目　科目　中科目　細目　別紙明細　代価表　費目　工種　種別　内訳書　下位内訳書"
                        Dim strMeisaiData As String = ""
                        Dim strPrintMeisaiData As String = ""
                        ' For negative keys both values stay empty.
                        If Item.Key >= 0 Then
                            strMeisaiData = SSData.PrmGet(lstU000_U040_Kijyun(Item.Key).U040_M900_M_予備2, "明細種類")
                            strPrintMeisaiData = SSData.PrmGet(lstU000_U040_Kijyun(Item.Key).U040_M900_M_予備2, "帳票出力明細種類")
                        End If

                        '帳票レベル出力場合は出力してもよい（SS-Hyo-250806-002-2）
                        Dim strHyofiledata As String = Dic.ValueGet(_dic定数, "内訳表_表題_列設定", "")
                        ' True when any "|"-separated part of 内訳表_表題_列設定 names 帳票レベル with [表示する]
                        ' set to true.
                        Dim boyouHYO_row_hyouji As Boolean = False
                        For Each item41 As String In Split(strHyofiledata, "|")
                            If String.IsNullOrWhiteSpace(item41) Then
                                Continue For
                            End If

                            item41 = SSData.skReplace(item41, " ", "")
                            ' Spaces are removed, the text is lowercased, then narrowed. " 帳票レベル
                            ' [表示する] True" becomes "帳票ﾚﾍﾞﾙ[表示する]true", matching the half-width
                            ' tests below.
                            item41 = StrConv(StrConv(item41, VbStrConv.Lowercase, 0), VbStrConv.Narrow, 0)
                            If item41.Contains("帳票ﾚﾍﾞﾙ") = False Then
                                Continue For
                            End If
                            If item41.Contains("[表示する]true") = False Then
                                Continue For
                            End If
                            boyouHYO_row_hyouji = True

                            Exit For
                        Next
                        ' With the 帳票レベル column shown and ProKubu 14, the 帳票出力明細種類 value is used
                        ' even when blank. Otherwise it replaces 明細種類 only when both are
                        ' non-blank.
                        If boyouHYO_row_hyouji AndAlso Dic.ValueGet(_dic定数, "ProKubu", "").trim = "14" Then
                            strMeisaiData = strPrintMeisaiData
                        ElseIf String.IsNullOrWhiteSpace(strMeisaiData) = False AndAlso String.IsNullOrWhiteSpace(strPrintMeisaiData) = False Then
                            strMeisaiData = strPrintMeisaiData
                        End If

                        ' Used only to turn strMeisaiData into the 明細種類 compared with a named
                        ' 直工積上レベル.
                        Dim Model改頁 As New ViewModel_直工機能設定

                        ' Named levels apply to every entry. Numeric and range settings apply only
                        ' to entries whose 明細種別 holds 直工.
                        If String.IsNullOrWhiteSpace(strLevel直工) = False AndAlso strLevelSource.Contains(strLevel直工) = True Then
                            If Model改頁.get明細種類(strMeisaiData, _dic定数) <> strLevel直工.Trim Then
                                Continue For
                            End If
                            ' 直工で改ページのとき→具体的に指定された値のみ改ページの間違い修正
                        ElseIf strLevel直工 <> "" And IsNumeric(strLevel直工) = True And
                                SSData.PrmGet(Item.Value, "明細種別").Contains("直工") Then
                            ' CDbl throws on a non-numeric depth, which ends the whole method
                            ' through the Catch with False.
                            If CDbl(SSData.PrmGet(Item.Value, "階層の深さ")) <> CInt(strLevel直工) Then
                                Continue For
                            End If
                        ElseIf strLevel直工 <> "" And strLevel直工.Contains("-") And
                               SSData.PrmGet(Item.Value, "明細種別").Contains("直工") Then
                            'A12-040-1(UPDATE-032)印刷時の直工改ページ修正
                            Dim idx As Integer = 0
                            Dim intFRtime1 As Integer = -1
                            Dim intTOtime2 As Integer = -1
                            ' "2-4" gives the inclusive range 2 To 4, so depth 3 passes and depth
                            ' 5 is skipped. "3-" or "-4" leaves one bound at -1 and drops the
                            ' entry. Parts after the second are ignored.
                            For Each strLev As String In Split(strLevel直工, "-")
                                If String.IsNullOrWhiteSpace(strLev) Then
                                    Continue For
                                End If
                                If IsNumeric(strLev) = False Then
                                    Continue For
                                End If
                                If (idx = 0) Then intFRtime1 = CInt(strLev)
                                If (idx = 1) Then intTOtime2 = CInt(strLev)
                                idx = idx + 1
                            Next
                            If (intFRtime1 = -1) Or (intTOtime2 = -1) Then
                                Continue For
                            End If
                            If CDbl(SSData.PrmGet(Item.Value, "階層の深さ")) < intFRtime1 Or
                                CDbl(SSData.PrmGet(Item.Value, "階層の深さ")) > intTOtime2 Then
                                Continue For
                            End If
                        End If

                        Dim strLevel経費 As String
                        ' Entries whose 明細種別 holds 経費明細 are always dropped by the Else branch. A
                        ' named 経費積上レベル is compared with strMeisaiData directly, without get明細種類.
                        ' Numeric and range settings apply only to 経費積上 entries.
                        If SSData.PrmGet(Item.Value, "明細種別").Contains("経費明細") = False Then
                            strLevel経費 = SSData.PrmGet(recTemplateProperty.定義情報, "経費積上レベル")
                            If String.IsNullOrWhiteSpace(strLevel経費) = False AndAlso strLevelSource.Contains(strLevel経費) = True Then
                                If strMeisaiData <> strLevel経費.Trim Then
                                    Continue For
                                End If
                                ' 経費積上改ページの間違い修正
                            ElseIf strLevel経費 <> "" And IsNumeric(strLevel経費) = True And
                                    SSData.PrmGet(Item.Value, "明細種別").Contains("経費積上") Then
                                If CDbl(SSData.PrmGet(Item.Value, "階層の深さ")) <> CInt(strLevel経費) Then
                                    Continue For
                                End If
                            ElseIf strLevel経費 <> "" And strLevel経費.Contains("-") And
                                    SSData.PrmGet(Item.Value, "明細種別").Contains("経費積上") Then
                                'A12-040-1(UPDATE-032)印刷時の直工改ページ修正
                                Dim idx As Integer = 0
                                Dim intFRtime1 As Integer = -1
                                Dim intTOtime2 As Integer = -1
                                For Each strLev As String In Split(strLevel経費, "-")
                                    If String.IsNullOrWhiteSpace(strLev) Then
                                        Continue For
                                    End If
                                    If IsNumeric(strLev) = False Then
                                        Continue For
                                    End If
                                    If (idx = 0) Then intFRtime1 = CInt(strLev)
                                    If (idx = 1) Then intTOtime2 = CInt(strLev)
                                    idx = idx + 1
                                Next
                                If (intFRtime1 = -1) Or (intTOtime2 = -1) Then
                                    Continue For
                                End If
                                If CDbl(SSData.PrmGet(Item.Value, "階層の深さ")) < intFRtime1 Or
                                    CDbl(SSData.PrmGet(Item.Value, "階層の深さ")) > intTOtime2 Then
                                    Continue For
                                End If

                            End If
                        Else
                            Continue For
                        End If

                        Dim strHyo As String = ""
                        ' strHyo is used only by the 下位階層 call. A missing entry is reported only
                        ' when 最終階層 is not "true", and strHyo then stays empty.
                        If dicHyo.ContainsKey(Item.Key) Then
                            strHyo = dicHyo(Item.Key)
                        Else
                            If LCase(SSData.PrmGet(Item.Value, "最終階層")) <> LCase("true") Then
                                Dim msg As String = "recItiran.Keyがありません" & Item.Key.ToString
                                MessageBox.Show(msg)
                            End If
                        End If
                        ' str名称 is appended to every row added for this record, so a blank level
                        ' name adds nothing.
                        If dicKaiso.ContainsKey(Item.Key) Then
                            str名称 = SSData.PrmGet(dicKaiso(Item.Key), "レベル名称")
                            If String.IsNullOrWhiteSpace(str名称) = False Then
                                str名称 = ";レベル名称=" & str名称
                            End If
                        Else
                            Dim msg As String = "キーが不正です。→" & Item.Key.ToString & "  " & Item.Value
                            MessageBox.Show(msg)
                        End If
                        Dim InsatuKansu As H2_Insatu_Kansu = New H2_Insatu_Kansu(_dic定数, 0, "")
                        ' Records with negative keys stop here, before any row is built.
                        If Item.Key < 0 Then Continue For
                        Dim recU000_U040_Kijyun As Row_U000_U040 = lstU000_U040_Kijyun(Item.Key)

                        ' Drops records outside the template's 対象表 setting.
                        If InsatuKansu.セクション出力条件_対象表(recTemplateProperty.対象表, recU000_U040_Kijyun) = False Then Continue For 'A12-040-1(UPDATE-021)帳票印刷 内訳表 対象表=一枚目*で選択すると正常に動作しません

                        ' Skips placeholder rows (blank 明細種類 with a tab as the edited code) and
                        ' rows whose user ID is 直接工事費 or 経費.
                        If ((String.IsNullOrWhiteSpace(Trim(SSData.PrmGet(recU000_U040_Kijyun.U040_M900_M_予備2, "明細種類"))) = True AndAlso vbTab = Trim(SSData.PrmGet(recU000_U040_Kijyun.U040_M900_M_予備2, "ｺｰﾄﾞ_編集"))) Or
                                            "直接工事費" = Trim(recU000_U040_Kijyun.U040_A004_ユーザーID) Or
                                            "経費" = Trim(recU000_U040_Kijyun.U040_A004_ユーザーID)) = False Then
                            Dim sss As String = "False"
                            ' Passed in as -1.
                            Dim keep1_行数 As Integer = -1       ' 下位代価表用の改行制御情報を退避

                            ' When the check fails, the record is not printed. Its entry in the
                            ' shared 帳票テンプレート listing is instead pointed at another record's
                            ' entry, and that listing becomes dicitiran at the end.
                            If Ctrl.CodeDouituCheck("印刷", sss, Item.Key, lstU000_U040_Kijyun, dicA004, dicL005, dicAtaiData_Check, dicPage, dicKaiso_ItemCheck, keep1_行数, 0, _dic定数) = False Then
                                Dim dicItiranTemplate As Dictionary(Of Decimal, String) = _dic定数("dicItiran")("帳票テンプレート")
                                ' 参照レコードNo wins over the リンクレコードNo inside 新コード. A referenced key
                                ' missing from the listing throws and ends the method with False.
                                If IsNumeric(SSData.PrmGet(dicAtaiData_Check(Item.Key), "参照レコードNo")) = True Then
                                    dicItiranTemplate(Item.Key) = dicItiranTemplate(CType(SSData.PrmGet(dicAtaiData_Check(Item.Key), "参照レコードNo"), Decimal))
                                Else
                                    If SSData.PrmGet(dicAtaiData_Check(Item.Key), "新コード") <> "" Then
                                        Dim strSinCode As String = SSData.PrmGet(dicAtaiData_Check(Item.Key), "新コード")
                                        If IsNumeric(SSData.PrmGet(strSinCode, "リンクレコードNo")) Then
                                            dicItiranTemplate(Item.Key) = dicItiranTemplate(CType(SSData.PrmGet(strSinCode, "リンクレコードNo"), Decimal))
                                        End If
                                    End If
                                End If
                            Else

                                ' Add throws if the key is already present.
                                dicAtaiData_Check.Add(Item.Key, "コード=" & lstU000_U040_Kijyun(Item.Key).U040_A004_ユーザーID)

                                ' Records continue unless 編集コード同一時の出力 says しない. When it does, only
                                ' records listed in dicCode continue.
                                If SSData.PrmGet(recTemplateProperty.定義情報, "編集コード同一時の出力").Contains("しない") = False OrElse dicCode.ContainsKey(Item.Key) Then

                                    ' Per-record totals, filled by the 下位階層 routines and
                                    ' Get_Rec042_MeisaiUserSyuukeiKubun, and read when building
                                    ' the （内数） rows.
                                    Dim dic_管材 As New Dictionary(Of String, Decimal)
                                    dic_管材.Add("処分費_明細金額", 0)     '対象にする項目が増えた時の変更では，①Renderで置き換え項目を明記 dic_管材("内数行数") = 5　を増加　及び　②置き換えセルｸﾘｱーorｽﾞﾚのコードを追記する必要がある
                                    dic_管材.Add("処分費_表題金額", 0)
                                    dic_管材.Add("処分費_単位当金額", 0)
                                    dic_管材.Add("管材費_明細金額", 0)
                                    dic_管材.Add("管材費_表題金額", 0)
                                    dic_管材.Add("管材費_単位当金額", 0)
                                    dic_管材.Add("支給管材費_明細金額", 0)
                                    dic_管材.Add("支給管材費_表題金額", 0)
                                    dic_管材.Add("支給管材費_単位当金額", 0)

                                    dic_管材.Add("処分費_明細金額_2", 0)                          'A25-070-1 消費税8%と10%での管材費注記(UPDATE-004)
                                    dic_管材.Add("処分費_表題金額_2", 0)
                                    dic_管材.Add("処分費_単位当金額_2", 0)
                                    dic_管材.Add("管材費_明細金額_2", 0)                          'A25-070-1 消費税8%と10%での管材費注記(UPDATE-004)
                                    dic_管材.Add("管材費_表題金額_2", 0)
                                    dic_管材.Add("管材費_単位当金額_2", 0)
                                    dic_管材.Add("支給管材費_明細金額_2", 0)                      'A25-070-1 消費税8%と10%での管材費注記(UPDATE-004)
                                    dic_管材.Add("支給管材費_表題金額_2", 0)
                                    dic_管材.Add("支給管材費_単位当金額_2", 0)

                                    ' Offset added to table-end keys so several （内数） rows for one
                                    ' slot get distinct keys. It rises only after a 管材費 row is
                                    ' added.
                                    Dim intKanzaiCnt As Integer = 1


                                    ' Option Strict Off allows this string-to-Integer assignment.
                                    ' A non-numeric 設計番号 throws.
                                    intSekkeiNo = SSData.PrmGet(Item.Value, "設計番号")

                                    ' Both header records are reset for each printed record and go
                                    ' to G2_GetAtaiData_Tanhyou_sub. With no Taisyo counterpart
                                    ' (index -1), its header is Nothing.
                                    If lstU000_U040_Kijyun.Count > 0 Then
                                        recGI_U0_00U040_Kijyun_Heder = lstU000_U040_Kijyun(Item.Key)
                                    Else
                                        recGI_U0_00U040_Kijyun_Heder = Nothing
                                    End If

                                    If lstU000_U040_Taisyo.Count > 0 Then
                                        If dicL002_L003(Item.Key) > -1 Then

                                            recGI_U0_00U040_Taisyo_Heder = lstU000_U040_Taisyo(dicL002_L003(Item.Key))
                                        Else
                                            recGI_U0_00U040_Taisyo_Heder = Nothing
                                        End If
                                    Else
                                        recGI_U0_00U040_Taisyo_Heder = Nothing
                                    End If

                                    ' Slots 0 to 4 hold keys for 表末1 to 表末5, and slots 5 to 8 for
                                    ' 表題明細1 to 表題明細4. A slot left at 0 means the template has no
                                    ' such section.
                                    Dim intAddAtaiRow(9) As Decimal

                                    ' 外わくのとき名称の設定
                                    Dim strAddAtaiKome(9) As String

                                    ' The brackets turn this into an exact match on strOption =
                                    ' "リビック代価表".
                                    If "[リビック代価表]".Contains("[" & strOption & "]") = True Then
                                        If SSData.PrmGet(lstU000_U040_Kijyun(Item.Key).U040_M900_M_予備2, "明細種類") = "代価表" Then

                                            ' Only 代価表 records are expanded in this mode, and the
                                            ' record key is passed where strHyo goes elsewhere.
                                            G2_GetAtaiData_Tanhyou_下位階層_Sub(IdxPage, KEY_改ページ直後, Item.Value, strLevel直工, strLevel経費, Item.Key.ToString, strOption, recTemplateProperty, dicKaiso, dicHyo, dicAtaiData, dicA004, lstU000_U040_Kijyun, str名称, dic_管材, intKanzaiCnt, lstU000_U040_Taisyo, dicL002_L003, DsSekkeisyo, DsSagyo, dicitiran, recGI_U0_00U040_Kijyun_Heder)

                                        End If
                                    Else ' 下位の代価表で発生する分（表末、小計［下位代価表］、合計［下位代価表]を作成する必要がある）

                                        For Each rowitem As TemplateKomokuProperty In lstTemplateKomokuProperty
                                            Dim sectionkey As String = StrConv(rowitem.セクション, VbStrConv.Narrow)

                                            If sectionkey = StrConv("表題明細1", VbStrConv.Narrow) Then
                                                ' The key is 16,000,000 plus 100,000,000 per sheet.
                                                ' 表題明細1 on sheet 2 gets 216,000,000.
                                                intAddAtaiRow(5) = 16000000 + intAtaiSheetNo * 100000000D
                                                strAddAtaiKome(5) = rowitem.項目計算式
                                            ElseIf sectionkey = StrConv("表題明細2", VbStrConv.Narrow) Then
                                                intAddAtaiRow(6) = 17000000 + intAtaiSheetNo * 100000000D
                                                strAddAtaiKome(6) = rowitem.項目計算式
                                            ElseIf sectionkey = StrConv("表題明細3", VbStrConv.Narrow) Then
                                                intAddAtaiRow(7) = 18000000 + intAtaiSheetNo * 100000000D
                                                strAddAtaiKome(7) = rowitem.項目計算式
                                            ElseIf sectionkey = StrConv("表題明細4", VbStrConv.Narrow) Then
                                                intAddAtaiRow(8) = 19000000 + intAtaiSheetNo * 100000000D
                                                strAddAtaiKome(8) = rowitem.項目計算式
                                            End If

                                        Next
                                        For iHed = 5 To 8

                                            ' 追加する見出し等が合ことがあるため１つづつ処理する
                                            If intAddAtaiRow(iHed) > 0 Then
                                                Dim Key As Decimal = intAddAtaiRow(iHed)
                                                ' The title row sits one level below the record.
                                                ' CInt throws when the depth is not numeric.
                                                Dim Val As String = "階層の深さ=" & CStr(CInt(SSData.PrmGet(Item.Value, "階層の深さ")) + 1) & ";" & "明細種別=" & SSData.PrmGet(Item.Value, "明細種別")
                                                dicAtaiData.Add(Key, Val & ";親レコードID=" & Item.Key & str名称)
                                            End If
                                        Next
                                        'キー重複を回避する数値です
                                        KEY_改ページ直後 = 0

                                        G2_GetAtaiData_Tanhyou_下位階層(IdxPage, KEY_改ページ直後, Item.Value, strLevel直工, strLevel経費, strHyo, strOption, recTemplateProperty, dicKaiso, dicHyo, dicAtaiData, dicA004, lstU000_U040_Kijyun, str名称, dic_管材, intKanzaiCnt, lstU000_U040_Taisyo, dicL002_L003, DsSekkeisyo, DsSagyo, dicitiran, recGI_U0_00U040_Kijyun_Heder)

                                    End If

                                    ' Table-end rows are skipped for all three リビック options.
                                    If "[リビック中科目別内訳][リビック別紙明細][リビック代価表]".Contains("[" & strOption & "]") = False Then

                                        For Each rowitem As TemplateKomokuProperty In lstTemplateKomokuProperty
                                            Dim sectionkey As String = StrConv(rowitem.セクション, VbStrConv.Narrow)

                                            If sectionkey = StrConv("表末1", VbStrConv.Narrow) Then
                                                intAddAtaiRow(0) = 11000000 + intAtaiSheetNo * 100000000D
                                                strAddAtaiKome(0) = rowitem.項目計算式
                                            ElseIf sectionkey = StrConv("表末2", VbStrConv.Narrow) Then
                                                intAddAtaiRow(1) = 12000000 + intAtaiSheetNo * 100000000D
                                                strAddAtaiKome(1) = rowitem.項目計算式
                                            ElseIf sectionkey = StrConv("表末3", VbStrConv.Narrow) Then
                                                intAddAtaiRow(2) = 13000000 + intAtaiSheetNo * 100000000D
                                                strAddAtaiKome(2) = rowitem.項目計算式
                                            ElseIf sectionkey = StrConv("表末4", VbStrConv.Narrow) Then
                                                intAddAtaiRow(3) = 14000000 + intAtaiSheetNo * 100000000D
                                                strAddAtaiKome(3) = rowitem.項目計算式
                                            ElseIf sectionkey = StrConv("表末5", VbStrConv.Narrow) Then
                                                intAddAtaiRow(4) = 15000000 + intAtaiSheetNo * 100000000D
                                                strAddAtaiKome(4) = rowitem.項目計算式
                                            End If
                                        Next
                                        For iHed = 0 To 4
                                            ' 追加する見出し等が合ことがあるため１つづつ処理する
                                            If intAddAtaiRow(iHed) > 0 Then
                                                Dim WK明細種類 As String = ""
                                                If dicKaiso.ContainsKey(Item.Key) = True Then
                                                    WK明細種類 = SSData.PrmGet(dicKaiso(Item.Key), "明細種類")
                                                End If
                                                Dim Key As Decimal = intAddAtaiRow(iHed)
                                                Dim Val As String = "階層の深さ=" & CStr(CInt(SSData.PrmGet(Item.Value, "階層の深さ")) + 1) & ";" & "明細種別=" & SSData.PrmGet(Item.Value, "明細種別") & ";" & "明細種類=" & WK明細種類
                                                ' A plain table-end row is added unless the option
                                                ' holds （内数） and the slot formula holds 内数. In that
                                                ' case only the 処分費 and 管材費 rows below can appear,
                                                ' and only when their amounts are non-zero.
                                                If strOption.Contains("（内数）") = False Or strAddAtaiKome(iHed).Contains("内数") = False Then
                                                    dicAtaiData.Add(Key, Val & ";親レコードID=" & Item.Key & str名称)
                                                Else
                                                    '総括明細書は最終階層の内数は不要（ここに来るのは最終階層の集計行だから）'
                                                    If strAddAtaiKome(iHed).Contains("内数") = True And strOption.Contains("（内数）処分費") = True Then
                                                        Dim 親IDの明細数 As Integer = CInt(SSData.PrmGet(dicKaiso(Item.Key), "親レコードID"))
                                                        '集計金額を処理するのは内訳表単表(H2_GetAtaiData_Tanhyou_下位階層_Sub)であり，その中の集計(H2_GetAtaiData_Tanhyou_下位階層)ではない為
                                                        '処分費の金額は，H2_GetAtaiData_Tanhyou_下位階層_Subで処理済
                                                        '総括表への反映は，最終階層の金額を反映する行で行っている
                                                        If dic_管材("処分費_表題金額") <> 0 Or dic_管材("処分費_表題金額_2") <> 0 Then
                                                            ' The 処分費 row key is the slot key plus intKanzaiCnt.
                                                            ' 表末1 on sheet 0 with a count of 1 gives 11,000,001.
                                                            Val = Val & ";" & "特別名称=（内数）処分費"
                                                            Val = Val & ";" & "処分費_表題金額=" & dic_管材("処分費_表題金額").ToString & ";" & "処分費_単位当金額=" & dic_管材("処分費_単位当金額").ToString
                                                            Val = Val & ";" & "処分費_表題金額_2=" & dic_管材("処分費_表題金額_2").ToString & ";" & "処分費_単位当金額_2=" & dic_管材("処分費_単位当金額_2").ToString
                                                            ' 　更新中の共通項目に表題を設定
                                                            dicAtaiData.Add(intAddAtaiRow(iHed) + intKanzaiCnt, Val & ";親レコードID=" & Item.Key & str名称)
                                                        End If
                                                    End If
                                                    If strAddAtaiKome(iHed).Contains("内数") = True And strOption.Contains("（内数）管材費") = True Then

                                                        Dim 親IDの明細数 As Integer = CInt(SSData.PrmGet(dicKaiso(Item.Key), "親レコードID"))

                                                        ' A failure is reported, and the row below is still
                                                        ' built from whatever dic_管材 holds.
                                                        If Not _Kansu_Select.Get_Rec042_MeisaiUserSyuukeiKubun(_dic定数, "管材費",
                                                                                        dicKaiso(Item.Key),
                                                                                        CInt(Item.Key), 親IDの明細数,
                                                                                        lstU000_U040_Kijyun, lstU000_U040_Taisyo, dic_管材, dicL002_L003, DsSekkeisyo, DsSagyo) Then
                                                            MessageBox.Show("管材費の集計金額の取得に失敗しました")
                                                        Else
                                                            '管材費の集計金額は単に合計金額を「管材費_表題金額」にコピー
                                                            dic_管材("管材費_表題金額") = dic_管材("管材費_表題金額") + dic_管材("管材費_明細金額")
                                                            dic_管材("管材費_明細金額") = 0
                                                        End If

                                                        If Not _Kansu_Select.Get_Rec042_MeisaiUserSyuukeiKubun(_dic定数, "支給管材費",
                                                                                        dicKaiso(Item.Key),
                                                                            CInt(Item.Key), 親IDの明細数, lstU000_U040_Kijyun,
                                                                            lstU000_U040_Taisyo, dic_管材, dicL002_L003, DsSekkeisyo, DsSagyo) Then
                                                            MessageBox.Show("支給管材費の集計金額の取得に失敗しました")
                                                        Else
                                                            '支給管材費の集計金額は単に合計金額を「支給管材費_表題金額」にコピー
                                                            dic_管材("支給管材費_表題金額") = dic_管材("支給管材費_表題金額") + dic_管材("支給管材費_明細金額")
                                                            dic_管材("支給管材費_明細金額") = 0
                                                        End If

                                                        If dic_管材("管材費_表題金額") <> 0 Or
                                                            dic_管材("支給管材費_表題金額") <> 0 Or
                                                            dic_管材("管材費_表題金額_2") <> 0 Or 'A25-070-1 消費税8%と10%での管材費注記(UPDATE-004)
                                                            dic_管材("支給管材費_表題金額_2") <> 0 Then                 'A25-070-1 消費税8%と10%での管材費注記(UPDATE-004)
                                                            Val = Val & ";" & "特別名称=（内数）管材費"
                                                            Val = Val & ";" & "管材費_表題金額=" & dic_管材("管材費_表題金額").ToString & ";" & "管材費_単位当金額=" & dic_管材("管材費_単位当金額").ToString
                                                            Val = Val & ";" & "管材費_表題金額_2=" & dic_管材("管材費_表題金額_2").ToString & ";" & "管材費_単位当金額_2=" & dic_管材("管材費_単位当金額_2").ToString
                                                            ' Offset by 100 from the 処分費 row. The same slot and
                                                            ' count give 11,000,101, and later 管材費 rows use 102,
                                                            ' 103 and so on.
                                                            dicAtaiData.Add(intAddAtaiRow(iHed) + 100 + intKanzaiCnt, Val & ";親レコードID=" & Item.Key & str名称)
                                                            intKanzaiCnt = intKanzaiCnt + 1
                                                        End If
                                                    End If
                                                End If

                                            End If
                                        Next
                                    End If

                                    ' Each record starts from the page offset saved after the
                                    ' previous record.
                                    intPageOffset = intPageOffsetOld

                                    If Not "[リビック代価表]".Contains("[" & strOption & "]") = True Then
                                        If dicAtaiData.Count > 0 Then
                                            If ("[" & strOption & "]").Contains("ARIC") = False Then
                                                ' The filtered dictionary replaces dicAtaiData
                                                ' before layout.
                                                dicAtaiData = 施工P_１日未満補正明細非表示(dicAtaiData, lstU000_U040_Kijyun)
                                                Dim 明細項目比較 As Integer = DicPageKomoku.Count
                                                If Not G2_GetAtaiData_Tanhyou_sub(intRuisekiPageNo, intSheetNo, GcSpTemplate, GcSp, recTemplateProperty, lstTemplateKomokuProperty, lstU000_U040_Kijyun, lstU000_U040_Taisyo, recGI_U0_00U040_Kijyun_Heder, recGI_U0_00U040_Taisyo_Heder,
                                                                          TblU000_U040, dicAtaiData, dicSOrt, dicL002_L003, intRecCntPageGyo, intPageOffset, intKojiPageOffset,
                                                                          lstPageHyo, 0, DicPageKomoku, intSekkeiNo, intSekkeiNoOld, dicA004, dicCode, 0) Then

                                                    ' A failed layout is reported and the walk goes on.
                                                    MessageBox.Show("単表の作成に失敗しました。")
                                                End If
                                                ' Cleared after each layout outside ARIC, so the
                                                ' next record starts with no rows.
                                                dicAtaiData.Clear()

                                            End If
                                            ' Also raised under ARIC, where rows are not cleared.
                                            ' Each record's synthetic keys then land in a new
                                            ' 100,000,000 range.
                                            intAtaiSheetNo = intAtaiSheetNo + 1
                                        End If
                                    End If

                                    ' Saved for the next record's restore.
                                    intPageOffsetOld = intPageOffset
                                End If

                            End If

                        End If

                    Next

                Next
            Next

            'H23-040-1 代価表のタイトル及び合計金額出力の追加
            'ARIC仕様で出力するため追記
            If "[リビック代価表]".Contains("[" & strOption & "]") = True OrElse ("[" & strOption & "]").Contains("ARIC") Then
                ' Lays out, in one go, the rows gathered across all records under リビック代価表 or ARIC.
                ' No synthetic keys are added under リビック代価表, so its intAtaiSheetNo staying at zero
                ' in the loop causes no clashes.
                If dicAtaiData.Count > 0 Then
                    Dim 明細項目比較 As Integer = DicPageKomoku.Count
                    dicAtaiData = 施工P_１日未満補正明細非表示(dicAtaiData, lstU000_U040_Kijyun)
                    If Not G2_GetAtaiData_Tanhyou_sub(intRuisekiPageNo, intSheetNo, GcSpTemplate, GcSp, recTemplateProperty, lstTemplateKomokuProperty, lstU000_U040_Kijyun, lstU000_U040_Taisyo, recGI_U0_00U040_Kijyun_Heder, recGI_U0_00U040_Taisyo_Heder,
                                  TblU000_U040, dicAtaiData, dicSOrt, dicL002_L003, intRecCntPageGyo, intPageOffset, intKojiPageOffset,
                                          lstPageHyo, 0, DicPageKomoku, intSekkeiNo, intSekkeiNoOld, dicA004, dicCode, 0) Then

                        MessageBox.Show("単表の作成に失敗しました。")
                    End If
                    intAtaiSheetNo = intAtaiSheetNo + 1
                End If

            End If

            ' The caller's dicitiran becomes the shared 帳票テンプレート listing, including entries
            ' redirected after a failed CodeDouituCheck.
            dicitiran = _dic定数("dicItiran")("帳票テンプレート")

            ' Keeps the last page offset for the caller's next call.
            intPageOffsetOld = intPageOffset


            Return True

        Catch ex As Exception
            ' Any exception is logged to both the event log and the file log as a warning, and the
            ' print of this table stops with False.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

#End Region

End Class
