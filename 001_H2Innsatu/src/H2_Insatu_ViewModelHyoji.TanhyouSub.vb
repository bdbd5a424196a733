' Fills one sheet of a GrapeCity SpreadGrid report (帳票種類 1, 2 or 3) from the design-detail rows in
' dicKaiso, writing one printed row per entry. The PDF-matched path is tried first, and its result
' is used only when it succeeds. The main path reads options from 定義情報, runs a pre-pass that fills
' lstHyomatuProperty, and then loops over every row. For each row it picks the base and comparison
' records, works out the page and row, renders the page header when a new page starts, and writes
' each template item. Page-level header strings go into DicPageKomoku and page-number tags go into
' dicitiran and _dic定数("dicItiran"). ByRef counters (intRecCnt, intSekkeiNoOld, intPageOffset)
' carry state from one call to the next.
Imports System.Data.SqlTypes
Imports System.Windows
Imports H2Classes
Imports H2Classes.Field
Imports H2Classes.Model
Imports H2Classes.Model.ModelU020Tanka
Imports H2Classes.Model.ModelU020Tanka.ClassMeisaiSort
Imports H2Classes.ViewModel
Imports H2Classes.ViewModel.帳票
Imports H2Classes.ViewModel.Field.Common.周辺ViewModel
Imports H2Classes.ViewModel.パラメータセンタ
Imports H2Classes.ViewModel.共通
Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.Common.SkStringMath.SkStringData
Imports H2.Innsatu.H2_Insatu

Partial Public Class H2_Insatu_ViewModelHyoji

#Region "印刷テンプレートのデータを値のデータから抽出し、値の文字列データにして返す"
    ''' <summary>
    ''' 印刷テンプレートのデータを値のデータから抽出し、値の文字列データにして返す(PDF帳票から値を取得)
    ''' </summary>
    ''' <param name="intRuisekiPageNo"></param>
    ''' <param name="intSheetNo"></param>
    ''' <param name="GcSpTemplate"></param>
    ''' <param name="GcSp"></param>
    ''' <param name="recTemplateProperty"></param>
    ''' <param name="lstTemplateKomokuProperty"></param>
    ''' <param name="lstU000_U040_Kijyun"></param>
    ''' <param name="lstU000_U040_Taisyo"></param>
    ''' <param name="recGI_U0_00U040_Kijyun_Heder"></param>
    ''' <param name="recGI_U0_00U040_Taisyo_Heder"></param>
    ''' <param name="TblU000_U040"></param>
    ''' <param name="dicKaiso"></param>
    ''' <param name="dicitiran"></param>
    ''' <param name="dicL002_L003"></param>
    ''' <param name="intRecCntPageGyo"></param>
    ''' <param name="intPageOffset"></param>
    ''' <param name="intKojiPageOffset"></param>
    ''' <param name="lstHyomatuProperty"></param>
    ''' <param name="intClear"></param>
    ''' <param name="DicPageKomoku"></param>
    ''' <param name="intSekeiNo_Uchiwake_Tankahyo"></param>
    ''' <param name="intSekkeiNoOld"></param>
    ''' <param name="dicA004"></param>
    ''' <returns></returns>
    Public Function G2_GetAtaiData_Tanhyou_sub(intRuisekiPageNo As Integer, intSheetNo As Integer,
                         GcSpTemplate As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ByRef GcSp As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, recTemplateProperty As TemplateProperty,
                         lstTemplateKomokuProperty As List(Of TemplateKomokuProperty),
                         lstU000_U040_Kijyun As List(Of Row_U000_U040), lstU000_U040_Taisyo As List(Of Row_U000_U040),
                         recGI_U0_00U040_Kijyun_Heder As Row_U000_U040, recGI_U0_00U040_Taisyo_Heder As Row_U000_U040,
                         TblU000_U040 As DataTable, dicKaiso As Dictionary(Of Decimal, String), ByRef dicitiran As Dictionary(Of Decimal, String), dicL002_L003 As Dictionary(Of Integer, Integer), ByRef intRecCntPageGyo As Integer,
                         ByRef intPageOffset As Integer, ByRef intKojiPageOffset As Integer,
                         ByRef lstHyomatuProperty As List(Of HyomatuProperty), intClear As Integer, ByRef DicPageKomoku As Dictionary(Of Integer, String),
                         intSekeiNo_Uchiwake_Tankahyo As Integer, ByRef intSekkeiNoOld As Integer, ByRef dicA004 As Dictionary(Of String, String), ByRef dicCode As Dictionary(Of Integer, String), Optional ByRef intRecCnt As Integer = 0) As Boolean
        ' Every exception inside, including the ones thrown after a size or value failure, is
        ' logged to the event log and the file log, and the function then returns False. Callers
        ' therefore see a Boolean and never an exception.
        Try
            ' docCS is only used to write values into the shared dictionaries _dic定数 and
            ' _dicPageKomokuAll, and to copy dicKaiso.
            Dim docCS As New Dictionary
            ' blnIsFirstPreview starts False. It is set True only for 積算書, and is cleared after
            ' the first row whose in-page row number is above 1.
            Dim blnIsFirstPreview As Boolean
            ' blnKuhakuGyo records whether the last header pushed on a new page came from a
            ' blank-row entry. When no header text is left at the end, it decides whether an empty
            ' page entry is still added.
            Dim blnKuhakuGyo As Boolean

            ' Finds the highest N among sections named exactly "表題明細N" with a numeric fifth
            ' character. For example, sections 表題明細1 and 表題明細3 give 3. Non-numeric or longer names
            ' are ignored.
            Dim intMaxHyomatuMeisaiCnt As Integer = 0
            For Each rec In lstTemplateKomokuProperty
                If rec.セクション.Length = 5 AndAlso rec.セクション.Substring(0, 4) = "表題明細" Then
                    If IsNumeric(rec.セクション.Substring(4, 1)) AndAlso intMaxHyomatuMeisaiCnt < CInt(rec.セクション.Substring(4, 1)) Then
                        intMaxHyomatuMeisaiCnt = CInt(rec.セクション.Substring(4, 1))
                    End If
                End If
            Next
            ' Publishes the count under "表題明細行数" in _dic定数, so later formatting code reads it from
            ' shared state rather than from this method.
            docCS.ValueSet(_dic定数, "表題明細行数", intMaxHyomatuMeisaiCnt)
            Dim blnIsPDFRead_Success As Boolean = False
            ' With 「PDF読込の表に合わせる」 on, the PDF routine gets the first call. Its error flag is the
            ' class field _blnPDFCyohyoError.
            If recTemplateProperty.IsPDF読込の表に合わせる = True Then
                '「PDF読込の表に合わせる」がTrueのとき
                '-------------------------------------------
                'テンプレートの１ページ目と値の１ページ目のデータを使用しその他の単票のでーたは使用しない 耐震設計用
                blnIsPDFRead_Success = G2_GetAtaiData_Tanhyou_sub_PDF(intRuisekiPageNo, intSheetNo,
                                                                    GcSpTemplate, GcSp, recTemplateProperty,
                                                                    lstTemplateKomokuProperty,
                                                                    lstU000_U040_Kijyun, lstU000_U040_Taisyo,
                                                                    recGI_U0_00U040_Kijyun_Heder, recGI_U0_00U040_Taisyo_Heder,
                                                                    TblU000_U040, dicKaiso, dicL002_L003, intRecCntPageGyo,
                                                                    intPageOffset, intKojiPageOffset,
                                                                    lstHyomatuProperty, intClear, DicPageKomoku, dicA004, _blnPDFCyohyoError)
            End If
            ' Only a successful PDF read ends the method here. A False result falls through to the
            ' normal sheet-filling path below.
            If blnIsPDFRead_Success = True Then
                Return blnIsPDFRead_Success
            End If

            ' SkStringData supplies PrmGet, which reads a named value from a tagged parameter
            ' string, and PrmSet, which writes a "name=value" pair into one. Almost every setting
            ' and row attribute below is read this way.
            Dim SSData As New SkStringMath.SkStringData

            ' The report kind is passed as a separate argument into the page/row decision call
            ' further down.
            Dim sheetCtl As Integer = recTemplateProperty.帳票種類

            '改頁制御
            Dim intSheetPageCnt As Integer = 0
            ' Reset for this sheet so that a value left over from a previous call is never
            ' reported when no row gets printed.
            intRecCntPageGyo = 0
            ' blnHyomatuShusei becomes True only when selection-condition text must be split over
            ' several pages. After the row loop it switches the page-entry building to the
            ' multi-page form.
            Dim blnHyomatuShusei As Boolean = False
            ' intPageBreakLevel holds the number of continuation chunks of selection-condition
            ' text, counting from 1. A value of -1 means the whole text fits on the current page,
            ' and 0 means nothing was split.
            Dim intPageBreakLevel As Integer = 0

            ' dicPageKomokuShusei maps chunk number to the lines of selection-condition text for
            ' that page. Key 0 is the part that fits on the current page.
            Dim dicPageKomokuShusei As New Dictionary(Of Integer, String)
            Dim _intHyomatuH As Integer = 0
            Dim _intHyomatuW As Integer = 0
            Dim _intHyomatuX As Integer = 0
            Dim _intHyomatuY As Integer = 0
            ' TemplateSize fills the table area for this sheet. X is the first row and H the last
            ' row of one page, so one page spans H - X + 1 rows.
            Dim grrec As New H2_Insatu_ViewModel
            If Not grrec.TemplateSize(intSheetNo, recTemplateProperty, _intHyomatuX, _intHyomatuY, _intHyomatuH, _intHyomatuW) Then
                ' A failed size lookup aborts the whole sheet. The outer Catch logs it and returns
                ' False.
                Throw New Exception("エクセルシートのサイズ取得に失敗しました")
            End If
            ' The "特殊な様式" option string is compared by exact value ("リビック別紙明細", "リビック代価表") or by
            ' containing "ARIC". An empty option matches none of these branches.
            Dim strTokushuSiyo As String = SSData.PrmGet(recTemplateProperty.定義情報, "特殊な様式")
            ' Starting at -1 guarantees that the first printed row, on page 0, satisfies
            ' intSekeiPagecnt < intSheetPageCnt, so the first page always gets its header
            ' rendered.
            Dim intSekeiPagecnt As Integer = -1 '設計ごとに改ページを入れるようにする
            Dim strU040_A006_KbnKaisoK As String = ""
            Dim strU040_A006_KbnKaisoE As String = ""
            Dim strU040_A006_KbnKaisoKK As String = ""
            Dim strU040_A006_KbnKaisoEK As String = ""
            ' The four level settings are read only for 積算書. For the other kinds they stay empty
            ' strings when passed to MeisaisyuturyokuHantei.
            If recTemplateProperty.帳票種類 = 1 Then '積算書
                strU040_A006_KbnKaisoK = SSData.PrmGet(recTemplateProperty.定義情報, "直工積上レベル")
                strU040_A006_KbnKaisoE = SSData.PrmGet(recTemplateProperty.定義情報, "経費積上レベル")
                strU040_A006_KbnKaisoKK = SSData.PrmGet(recTemplateProperty.定義情報, "直工積上開始レベル")
                strU040_A006_KbnKaisoEK = SSData.PrmGet(recTemplateProperty.定義情報, "経費積上開始レベル")
            ElseIf recTemplateProperty.帳票種類 = 2 Then  '明細書
                ' For リビック別紙明細, output is produced only if dicKaiso holds at least one key below
                ' 10000000. Otherwise the method returns True with nothing written, which the
                ' caller treats as success.
                If strTokushuSiyo = "リビック別紙明細" Then
                    'リビック別紙明細の場合で、最初の設計工事でL002にテーブルにレコードが無ければ何もせず終了
                    Dim blnCheck As Boolean = False
                    For Each kvp In dicKaiso
                        If kvp.Key < 10000000 Then
                            blnCheck = True
                            Exit For
                        End If
                    Next
                    If blnCheck = False Then
                        Return True
                    End If
                End If

                ' The first dicKaiso entry is checked with start page 1000 and ID 0. When that
                ' check says the detail should not be output, the whole sheet is skipped and True
                ' is returned.
                If Syosaijyoho_SyuturyokuHantei(recTemplateProperty, 0, dicKaiso.Values(0), recGI_U0_00U040_Kijyun_Heder, dicA004, lstU000_U040_Kijyun, 1000, dicL002_L003, lstU000_U040_Taisyo, recGI_U0_00U040_Kijyun_Heder, dicKaiso) = False Then Return True

                '「変更設計で変更時のみ出力する」にチェックがある場合、設計工事ごとに使用するL002_L003テーブルを作成して呼び出す
                Dim strHenkoIsOnlyPrint As String = SSData.PrmGet(recTemplateProperty.定義情報, "変更設計で変更時のみ出力する")

                ' The "changed only" filter applies only when the option is "する" and there is a
                ' base-to-comparison index map. Without a map there is nothing to compare, so
                ' printing continues.
                If dicL002_L003.Count > 0 AndAlso strHenkoIsOnlyPrint = "する" Then

                    Dim KanjyoKikanSekkeiLevelKomokuAtai As New H2_Insatu_Kansu

                    Dim isHenkoExist As Boolean = False                                             '明細書出力対象かどうかのフラグ
                    Dim dicL002_L003_OneSekkei = New Dictionary(Of Decimal, Integer)

                    '第一回目の設計工事を追加
                    dicL002_L003_OneSekkei.Add(CDec(SSData.PrmGet(dicKaiso.Values(0), "親レコードID")), dicL002_L003(CInt(SSData.PrmGet(dicKaiso.Values(0), "親レコードID"))))

                    '他の設計工事を追加（２段目の明細書の項目をチェックする為）
                    For Each kvp In dicKaiso
                        ' Keys below 10000 are taken as the other design works. Only those that
                        ' have a comparison index are added, so each entry in the subset can be
                        ' compared.
                        If kvp.Key < 10000 Then
                            If dicL002_L003.ContainsKey(CInt(kvp.Key)) Then
                                dicL002_L003_OneSekkei.Add(kvp.Key, dicL002_L003(CInt(kvp.Key)))
                            End If
                        End If
                    Next

                    ' isHenkoExist is preset to True and handed to the check. If it comes back
                    ' False, the design work had no changes and the sheet is skipped with a True
                    ' result.
                    isHenkoExist = True
                    KanjyoKikanSekkeiLevelKomokuAtai.変更設計変更の有無チェック(dicL002_L003_OneSekkei, lstU000_U040_Kijyun, lstU000_U040_Taisyo, dicL002_L003, isHenkoExist)
                    If isHenkoExist = False Then
                        '変更設計変更でない設計工事はスキップする
                        Return True
                    End If

                End If
            End If

            Dim intProgressCount As Integer = 0
            ' "初回" marks the first progress message. It is printed once with the prefix and then
            ' cleared, so later messages show a count/total form instead.
            Dim strProgressMessage As String = "初回"
            Dim kaisoKomokuAtai As String = ""
            Dim reckey As String = ""

            ' For 積算書, a header string that a previous call stored for the next page is taken from
            ' DicPageKomoku and removed there. It becomes the pending header text for this sheet.
            ' intSheetPageCnt is still 0 here, so the removed key equals the one read.
            If recTemplateProperty.帳票種類 = 1 Then '積算書
                '積算テンプレートの汎用帳票の「改ページ項目複数2ページ目以降」の前ページに該当するページの表はすべて印字し、ITEMデータから取得した値をテンプレートに書き込む
                If DicPageKomoku.ContainsKey(intPageOffset + 1) Then
                    kaisoKomokuAtai = DicPageKomoku(intPageOffset + 1) '表側に出力するための文字配列
                    DicPageKomoku.Remove(intSheetPageCnt + intPageOffset + 1)
                End If
                blnIsFirstPreview = True
                ' Resetting intPageOffset makes page and row positions for 積算書 start from this
                ' sheet's own first page.
                intPageOffset = 0 '改ページ項目複数2ページ目以降を使用する場合、表末の改ページ項目複数1ページ目以降を印字するテーブルは存在しない為0
            End If


            ' Pre-pass for kinds 1 and 2. Every row with key up to 100000 that has a matching
            ' detail record feeds SetHyomatuProperty, so lstHyomatuProperty is already filled
            ' before any item value is fetched in the main loop.
            If Not recTemplateProperty.帳票種類 = 3 Then
                For Each kvp In dicKaiso
                    If kvp.Key <= 100000 Then
                        '見積参照行を除く
                        Dim intIndex_U040_ChildSyukei As Integer
                        Dim recU000_U040_ChildSyukei_Kijyun As Row_U000_U040
                        Dim recU000_U040_ChildSyukei_Taisyo As Row_U000_U040

                        ' MeisaisyuturyokuHantei returns -1 when no detail record matches. Only
                        ' rows that return another value contribute table-footer data.
                        If MeisaisyuturyokuHantei(kvp.Value, CInt(kvp.Key), intIndex_U040_ChildSyukei, recTemplateProperty, strU040_A006_KbnKaisoK, strU040_A006_KbnKaisoE, strU040_A006_KbnKaisoKK, strU040_A006_KbnKaisoEK, kvp.Value, lstU000_U040_Kijyun, recU000_U040_ChildSyukei_Kijyun, lstU000_U040_Taisyo, recU000_U040_ChildSyukei_Taisyo, dicL002_L003) <> -1 Then
                            SetHyomatuProperty(kvp.Value, lstU000_U040_Kijyun, lstU000_U040_Taisyo, recU000_U040_ChildSyukei_Kijyun, recU000_U040_ChildSyukei_Taisyo, recGI_U0_00U040_Kijyun_Heder, recGI_U0_00U040_Taisyo_Heder, lstTemplateKomokuProperty, lstHyomatuProperty)
                        End If
                    End If
                Next
            End If

            Dim intUchiwakeCount As Integer = -1                        '内訳書エリアの合計の行番号
            ' The 工事費No tag is attached to page headers only when the template is both
            ' multi-price-table-per-page and page-break-per-construction-cost. Otherwise
            ' intUchiwakeCount stays -1 and no tag is added.
            If recTemplateProperty.Is1ページ複数単価表 = True AndAlso recTemplateProperty.工事費単位で改ページする = True Then
                intUchiwakeCount = intSekeiNo_Uchiwake_Tankahyo        '内訳書の場合は、内訳書エリアの合計の行番号を渡す
            End If

            ' intSekkeiNo stays 1 except for 積算書, where each row overrides it from its own "設計番号".
            Dim intSekkeiNo As Integer = 1                             '設計番号
            Dim intSyousaiStartPage As Integer = 100                   '明細書出力の開始ページ

            '名称項目を最上部にする
            Dim lstNewTemplateKomokuProperty As New List(Of TemplateKomokuProperty)
            For Each rec In lstTemplateKomokuProperty
                If rec.項目名.Contains("名称") Then
                    lstNewTemplateKomokuProperty.Add(rec)
                End If
            Next
            For Each rec In lstTemplateKomokuProperty
                If Not rec.項目名.Contains("名称") Then
                    lstNewTemplateKomokuProperty.Add(rec)
                End If
            Next
            ' The reordered list replaces the parameter locally. From here on it is also what
            ' SetHyomatuProperty and the header routine receive.
            lstTemplateKomokuProperty = lstNewTemplateKomokuProperty

            ' 前の親ID holds the parent ID of the row that last triggered a header render. For ARIC
            ' styles a change of parent forces a new header even on the same page.
            Dim 前の親ID As String = ""                                 '前回改ページした時の親レコードID
            Dim strOldParentIDShukei As String = CStr(-1)
            Dim itiran_cnt As Integer = 0                              'PDF帳票へ出力する一覧番号
            Dim oldHinmya As String = ""                               '品名⇒種別
            Dim dicKaisoShusei As New Dictionary(Of Decimal, String)
            ' dicKaisoShusei is a copy of the rows used for the リビック lookahead, which searches the
            ' rows that follow the current entry.
            docCS.dicCopy(dicKaisoShusei, dicKaiso)
            '「行」ごとの処理
            For Each kvpShukei As KeyValuePair(Of Decimal, String) In dicKaiso
                strOldParentIDShukei = SSData.PrmGet(kvpShukei.Value, "親レコードID")

                ' Derives the detail index from the row key. Example: key 20000123 gives 20000123
                ' \ 10000000 = 2, so the ID becomes 20000123 Mod 10000 = 123. Keys whose
                ' ten-millions digit is 1 (table-footer rows) and negative keys (合算 rows) keep
                ' their value.
                Dim intU040_A001_MeisaiID As Integer = CInt(kvpShukei.Key Mod 100000000)       'U040_A001_明細ID
                If intU040_A001_MeisaiID \ 10000000 = 2 Then
                    intU040_A001_MeisaiID = intU040_A001_MeisaiID Mod 10000
                End If

                Dim strTemp_Syukeimeisai_Template As String = kvpShukei.Value
                If recTemplateProperty.帳票種類 = 1 Then '積算書
                    ' Each 積算書 row must carry a numeric 設計番号, because CInt fails on anything else.
                    ' The first row ever seen seeds intSekkeiNoOld, which is ByRef and so carries
                    ' over to later calls.
                    intSekkeiNo = CInt(SSData.PrmGet(strTemp_Syukeimeisai_Template, "設計番号"))
                    If intSekkeiNoOld = -1 Then
                        intSekkeiNoOld = intSekkeiNo
                    End If
                    ' When "経費明細の出力" is false (the comparison ignores case and spaces), 経費明細 rows
                    ' are skipped entirely and do not count toward intRecCnt.
                    If Trim(LCase(SSData.PrmGet(recTemplateProperty.定義情報, "経費明細の出力"))) = LCase("False") And SSData.PrmGet(kvpShukei.Value, "明細種別") = "経費明細" Then
                        Continue For
                    End If
                    ' The 区分 "J" exclusion applies only to IDs 0 to 9999999. Those IDs index
                    ' lstU000_U040_Kijyun directly, so footer and 合算 rows never reach that list
                    ' lookup.
                    If (intU040_A001_MeisaiID >= 0 And intU040_A001_MeisaiID < 10000000) AndAlso (Trim(LCase(SSData.PrmGet(recTemplateProperty.定義情報, "運転単価表を除いて出力する"))) = LCase("True") And lstU000_U040_Kijyun(intU040_A001_MeisaiID).U040_A006_区分 = "J") Then
                        Continue For
                    End If
                ElseIf recTemplateProperty.帳票種類 = 2 Then '明細書
                    ' For 明細書 the row's own string is replaced by the matching dicitiran entry.
                    ' レベル名称, 親レコードID and 明細種類 are then copied over from the row, and 表題 is copied
                    ' only when it is not blank, so a blank title never erases the list entry's
                    ' title.
                    If dicitiran.ContainsKey(intU040_A001_MeisaiID) Then
                        strTemp_Syukeimeisai_Template = dicitiran.Item(intU040_A001_MeisaiID)
                        strTemp_Syukeimeisai_Template = SSData.PrmSet(strTemp_Syukeimeisai_Template, "レベル名称=" & SSData.PrmGet(kvpShukei.Value, "レベル名称"))
                        strTemp_Syukeimeisai_Template = SSData.PrmSet(strTemp_Syukeimeisai_Template, "親レコードID=" & SSData.PrmGet(kvpShukei.Value, "親レコードID"))
                        Dim vm直工機能設定 = New ViewModel_直工機能設定
                        strTemp_Syukeimeisai_Template = SSData.PrmSet(strTemp_Syukeimeisai_Template, "明細種類=" & SSData.PrmGet(kvpShukei.Value, "明細種類"))
                        If Not String.IsNullOrWhiteSpace(SSData.PrmGet(kvpShukei.Value, "表題")) Then strTemp_Syukeimeisai_Template = SSData.PrmSet(strTemp_Syukeimeisai_Template, "表題=" & SSData.PrmGet(kvpShukei.Value, "表題"))
                    End If
                ElseIf recTemplateProperty.帳票種類 = 3 Then '変更なしの明細書
                Else
                    MessageBox.Show("あり得ない")
                End If

                'U040_A000_カウントID U040_A001_明細ID U040_A006_区分は、[U000_U040_積算明細基本情報]テーブルより選択
                Dim recU000_U040_Kijyun As New Row_U000_U040                                            'READ TBL = [U000_U040_積算明細基本情報]
                Dim recU000_U040_Taisyo As New Row_U000_U040
                Dim intIndex_U040 As Integer
                ' The base and comparison records for this row are filled here. A -1 result leaves
                ' the row without output, page bookkeeping or counters.
                If MeisaisyuturyokuHantei(kvpShukei.Value, intU040_A001_MeisaiID, intIndex_U040, recTemplateProperty, strU040_A006_KbnKaisoK, strU040_A006_KbnKaisoE, strU040_A006_KbnKaisoKK, strU040_A006_KbnKaisoEK, strTemp_Syukeimeisai_Template, lstU000_U040_Kijyun, recU000_U040_Kijyun, lstU000_U040_Taisyo, recU000_U040_Taisyo, dicL002_L003) = -1 Then
                    '該当するレコードがないとき
                Else
                    ' The start page of 100 is passed to the detail-output check. A False result
                    ' skips the row silently.
                    Dim blnSyousaiHyoji As Boolean = Syosaijyoho_SyuturyokuHantei(recTemplateProperty, intU040_A001_MeisaiID, strTemp_Syukeimeisai_Template, recU000_U040_Kijyun, dicA004, lstU000_U040_Kijyun, intSyousaiStartPage, dicL002_L003, lstU000_U040_Taisyo, recGI_U0_00U040_Kijyun_Heder, dicKaiso)
                    If blnSyousaiHyoji = False Then
                        '明細書は本書の際の設定による
                    Else
                        '「表末出力判定」を追加
                        If recTemplateProperty.帳票種類 = 2 AndAlso 表末出力判定(intU040_A001_MeisaiID, recTemplateProperty, lstTemplateKomokuProperty, recGI_U0_00U040_Kijyun_Heder.U040_A001_明細ID) = False Then
                            '一旦何もしない
                        Else
                            'コードから明細を探すテンプレートの時は「変更設計変更なしの明細書」と関係なくコードが一致する明細を出力する
                            If recTemplateProperty.帳票種類 = 3 AndAlso strTokushuSiyo = "変更設計のコード順の場合、枠１と枠２を同じコードの明細で出力" Then
                                If recU000_U040_Taisyo Is Nothing OrElse recU000_U040_Taisyo.U040_A006_区分 = "" Then
                                    If lstU000_U040_Taisyo.Count > 0 Then
                                        If dicCode.ContainsKey(intU040_A001_MeisaiID) Then
                                            ' Only the first "[:]" segment of the code string is
                                            ' examined, because the outer loop exits after one
                                            ' pass. Example: "123,456[:]789" for ID 123 skips 123,
                                            ' then takes 456 if dicL002_L003(456) is an index
                                            ' inside lstU000_U040_Taisyo.
                                            Dim spCode = Split(dicCode.Item(intU040_A001_MeisaiID), "[:]")
                                            For i1 As Integer = 0 To spCode.Length - 1
                                                For Each s2 As String In Split(spCode(i1), ",")
                                                    If IsNumeric(s2) = True AndAlso CInt(s2) <> intU040_A001_MeisaiID Then
                                                        Dim i As Integer
                                                        If dicL002_L003.ContainsKey(CInt(s2)) = True Then
                                                            i = dicL002_L003.Item(CInt(s2))
                                                        Else
                                                            i = -1
                                                        End If
                                                        ' Indices of -1 (no mapping) or outside the list are
                                                        ' ignored, and the search moves on to the next code
                                                        ' in the segment.
                                                        If 0 <= i AndAlso i < lstU000_U040_Taisyo.Count Then
                                                            recU000_U040_Taisyo = lstU000_U040_Taisyo(i)
                                                            Exit For
                                                        End If
                                                    End If
                                                Next
                                                Exit For
                                            Next
                                        End If
                                    End If
                                End If
                            End If

                            Dim strOyak As String = ""
                            Dim strDantai As String = ""
                            Dim strKaiso As String = ""
                            Dim strHantei As String = ""

                            strKaiso = SSData.PrmGet(strTemp_Syukeimeisai_Template, "階層の深さ")
                            strHantei = SSData.PrmGet(strTemp_Syukeimeisai_Template, "明細種別")
                            ' 親明細区分 comes from the parent's base record, indexed by the numeric
                            ' 親レコードID. A non-numeric parent leaves it empty.
                            If IsNumeric(SSData.PrmGet(strTemp_Syukeimeisai_Template, "親レコードID")) Then strOyak = lstU000_U040_Kijyun(CInt(SSData.PrmGet(strTemp_Syukeimeisai_Template, "親レコードID"))).U040_A006_区分
                            If Not IsNothing(recGI_U0_00U040_Kijyun_Heder) Then strDantai = recGI_U0_00U040_Kijyun_Heder.U040_A001_明細ID
                            ' reckey is rebuilt only while no header text is pending. It looks
                            ' like "A001_明細ID=7;階層の深さ=2;明細種別=…;親明細区分=…[表題属性]". The trailing [表題属性]
                            ' marker is what the Split-count tests below look for.
                            If String.IsNullOrWhiteSpace(kaisoKomokuAtai) Then
                                reckey = "A001_明細ID=" & strDantai & ";階層の深さ=" & strKaiso & ";明細種別=" & strHantei & ";親明細区分=" & strOyak & "[表題属性]"
                            End If

                            '種別ごとの一覧文をカウントアップ
                            If oldHinmya <> strHantei Then
                                oldHinmya = strHantei
                                itiran_cnt = 0
                            End If

                            '1レコードごとに出力する
                            intRecCnt += 1
                            Dim intPageGyo As Integer = 0
                            ' Works out where the row goes. The return value is the row position,
                            ' with -1 for "no items to print" and -2 for a stop. This method
                            ' itself never reassigns intSheetPageCnt or intPageGyo afterward, so
                            ' the page and row used below are whatever this call leaves in them.
                            intRecCntPageGyo = G2_GetAtaiData_Komoku_SyuturyokuHantei(sheetCtl, intSheetNo, intSheetPageCnt, intPageGyo, intRecCnt, recTemplateProperty, intSekkeiNo, intSekkeiNoOld, intPageOffset, intKojiPageOffset, kaisoKomokuAtai, blnIsFirstPreview, DicPageKomoku)
                            ' On the first 積算書 row below the top row, a rise in design number sets
                            ' intSekeiPagecnt to the current page. This stops the header block
                            ' from firing again on that same page.
                            If recTemplateProperty.帳票種類 = 1 AndAlso (blnIsFirstPreview And intPageGyo > 1) Then
                                If intSekkeiNo > intSekkeiNoOld Then intSekeiPagecnt = intSheetPageCnt
                                blnIsFirstPreview = False
                            End If

                            Select Case intRecCntPageGyo
                                Case -2
                                    MessageBox.Show("今は使用していない")
                                    ' A -2 result ends the row loop altogether. The page-entry
                                    ' building after the loop still runs.
                                    Exit For
                                Case -1
                                    '「印字する項目はありません」
                                    Continue For
                                Case Else
                            End Select
                            '項目一覧
                            itiran_cnt = itiran_cnt + 1                                                                      'キー項目用

                            'テンプレートの作成
                            '------------------------
                            If Not grrec.TemplateSize(intSheetNo, recTemplateProperty, _intHyomatuX, _intHyomatuY, _intHyomatuH, _intHyomatuW) Then
                                Throw New Exception("エクセルシートのサイズ取得に失敗しました")
                            End If
                            Dim intTopPage As Integer
                            If intSheetNo = 1 Then
                                ' Worked example with X=5 and H=44, so 40 rows per page. On sheet
                                ' 1 with page 2 and offset 0, the top is 5 + 2*40 = 85. Other
                                ' sheets use one page fewer, giving 5 + 1*40 = 45.
                                intTopPage = _intHyomatuX + (intSheetPageCnt + intPageOffset) * (_intHyomatuH - _intHyomatuX + 1)             '「頁」に対応した表の1桁目の行　１ページ目
                            Else
                                intTopPage = _intHyomatuX + (intSheetPageCnt - 1 + intPageOffset) * (_intHyomatuH - _intHyomatuX + 1)         '「頁」に対応した表の1桁目の行　複数ページ目
                            End If
                            Dim intSyousaiParentID As Integer = 0
                            ' For 明細書 the printed page number comes from the parent's dicitiran
                            ' entry when that holds a positive ページ番号. Otherwise it is computed:
                            ' page 2, offset 3 and accumulated 10 give 2 + 3 + 10 + 1 = 16.
                            If IsNumeric(SSData.PrmGet(strTemp_Syukeimeisai_Template, "親レコードID")) And recTemplateProperty.帳票種類 = 2 Then
                                intSyousaiParentID = CInt(SSData.PrmGet(strTemp_Syukeimeisai_Template, "親レコードID"))
                                If IsNumeric(SSData.PrmGet(dicitiran(intSyousaiParentID), "ページ番号")) AndAlso CInt(SSData.PrmGet(dicitiran(intSyousaiParentID), "ページ番号")) > 0 Then
                                    docCS.ValueSet(_dic定数, "ページ番号", CInt(SSData.PrmGet(dicitiran(intSyousaiParentID), "ページ番号")))
                                Else
                                    docCS.ValueSet(_dic定数, "ページ番号", CInt(intSheetPageCnt + intPageOffset + intRuisekiPageNo + 1))
                                End If
                            Else
                                docCS.ValueSet(_dic定数, "ページ番号", CInt(intSheetPageCnt + intPageOffset + intRuisekiPageNo + 1))
                            End If
                            ' Page numbers are stored in _dic定数 by name, and the value display
                            ' routine receives _dic定数. 工事内ページ番号 subtracts the construction offset,
                            ' so with page 2, offset 3 and construction offset 3 it is 3.
                            docCS.ValueSet(_dic定数, "工事内ページ番号", CInt(intSheetPageCnt + intPageOffset - intKojiPageOffset + 1))
                            docCS.ValueSet(_dic定数, "表内ページ番号", intSheetPageCnt + 1)
                            docCS.ValueSet(_dic定数, "表内行番号", intPageGyo)
                            docCS.ValueSet(_dic定数, "ページ通し行番号", intRecCnt)
                            docCS.ValueSet(_dic定数, "ページトップ", intTopPage)
                            docCS.ValueSet(_dic定数, "設計番号", SSData.PrmGet(strTemp_Syukeimeisai_Template, "設計番号"))

                            ' A header is rendered when the page advanced since the last render.
                            ' For ARIC styles it is also rendered when the parent record changed.
                            ' After a render, intSekeiPagecnt catches up with the current page.
                            If intSekeiPagecnt < intSheetPageCnt Or (strTokushuSiyo.Contains("ARIC") And strOldParentIDShukei <> 前の親ID) Then
                                '制作出来高明細書不具合対応
                                If Not kaisoKomokuAtai = "" Then
                                    ' Before pending header text is stored, the 工事費No tag is
                                    ' appended to it. The reckey prefix is added only when the
                                    ' text lacks the [表題属性] marker, because Split returns a single
                                    ' part when the marker is absent.
                                    If intUchiwakeCount >= 0 Then
                                        kaisoKomokuAtai += "[;]工事費No=" & intUchiwakeCount & "[;]"
                                    End If

                                    If Not recGI_U0_00U040_Kijyun_Heder Is Nothing Then
                                        If Split(kaisoKomokuAtai, "[表題属性]").Count = 1 Then
                                            kaisoKomokuAtai = reckey & kaisoKomokuAtai
                                        End If
                                    End If
                                    ' On a real page advance the pending text becomes a new
                                    ' DicPageKomoku entry under key Count + 1, and is then
                                    ' cleared. The blank-row flag is taken from the row's second
                                    ' tab-separated part when its 名称編集 is [空白行].
                                    If intSekeiPagecnt < intSheetPageCnt Then
                                        If Split(kvpShukei.Value, vbTab).Count > 1 AndAlso SSData.PrmGet(Split(kvpShukei.Value, vbTab)(1), "名称編集") = "[空白行]" Then
                                            blnKuhakuGyo = True
                                        Else
                                            blnKuhakuGyo = False
                                        End If
                                        DicPageKomoku.Add(DicPageKomoku.Count + 1, kaisoKomokuAtai)
                                        kaisoKomokuAtai = ""
                                    End If
                                    ' The whole page-entry dictionary is republished under this
                                    ' template's ID each time, so _dicPageKomokuAll always holds
                                    ' the latest set.
                                    docCS.ValueSet(_dicPageKomokuAll, recTemplateProperty.テンプレートID, DicPageKomoku)
                                End If
                                Dim currentValue As String = kvpShukei.Value
                                ' For リビック別紙明細 pages after the first, a footer-range key (above
                                ' 10000000) uses the first later entry in the copied rows whose
                                ' key is below 10000000 as the header value. Until the current key
                                ' has been passed, no entry is chosen.
                                If strTokushuSiyo = "リビック別紙明細" AndAlso intSheetPageCnt > 0 Then
                                    Dim blnKongome As Boolean = False
                                    If kvpShukei.Key > 10000000 Then
                                        For Each k2v2 In dicKaisoShusei
                                            If kvpShukei.Key = k2v2.Key Then
                                                blnKongome = True
                                            End If
                                            If blnKongome AndAlso k2v2.Key < 10000000 Then
                                                currentValue = k2v2.Value
                                                Exit For

                                            End If
                                        Next
                                    End If
                                End If
                                ' A header render failure only shows a message box. Row output
                                ' continues on this page without the header.
                                If Not G2_GetAtaiData_Tanhyou_Hyodai(intSheetNo, GcSp, recTemplateProperty, lstTemplateKomokuProperty, lstHyomatuProperty, recGI_U0_00U040_Kijyun_Heder, recGI_U0_00U040_Taisyo_Heder, lstU000_U040_Kijyun, lstU000_U040_Taisyo, TblU000_U040, intTopPage, currentValue, intClear, kaisoKomokuAtai) Then
                                    MessageBox.Show("表紙のプレビューに失敗しました")
                                Else
                                    'ページ数を作成する
                                    If Not "[リビック別紙明細][リビック代価表]".Contains("[" & strTokushuSiyo & "]") AndAlso Not strTokushuSiyo.Contains("ARIC") Then
                                        '一覧ページ
                                        Dim strOyaID As String = SSData.PrmGet(kvpShukei.Value, "親レコードID")
                                        If IsNumeric(strOyaID) AndAlso recTemplateProperty.帳票種類 = 2 AndAlso dicitiran.ContainsKey(CInt(strOyaID)) AndAlso _dic定数.ContainsKey("dicItiran") AndAlso _dic定数("dicItiran").ContainsKey("帳票テンプレート") = True Then
                                            Dim _dicItiran As Dictionary(Of Decimal, String) = _dic定数("dicItiran")("帳票テンプレート")
                                            If IsNumeric(strOyaID) AndAlso _dicItiran.ContainsKey(CInt(strOyaID)) Then
                                                Dim 表示ページ番号 As Integer = -1
                                                ' The 表示ページ番号 of a list entry is fixed the first
                                                ' time its parent appears. Later rows with the same
                                                ' parent reuse the stored value, and a new parent
                                                ' gets the next page slot, DicPageKomoku.Count + 1.
                                                If 前の親ID = strOldParentIDShukei Then
                                                    '親が同じ時の処理
                                                    If IsNumeric(SSData.PrmGet(_dicItiran(CInt(strOyaID)), "表示ページ番号")) Then
                                                        '２回目以降は表示ページタグからページ番号を取得する
                                                        表示ページ番号 = SSData.PrmGet(_dicItiran(CInt(strOyaID)), "表示ページ番号")
                                                    Else
                                                        '１回目の時の処理
                                                        表示ページ番号 = DicPageKomoku.Count + 1
                                                    End If
                                                Else
                                                    '親が違う時の処理
                                                    表示ページ番号 = DicPageKomoku.Count + 1
                                                End If
                                                _dicItiran(CInt(strOyaID)) = SSData.PrmSet(_dicItiran(CInt(strOyaID)), "表示ページ番号=" & 表示ページ番号)
                                                ' 累積ページ番号 equals the display page when the entry has
                                                ' an explicit positive ページ番号, and otherwise adds
                                                ' intRuisekiPageNo. Because + binds tighter than &,
                                                ' 4 plus 10 is written as "14".
                                                If IsNumeric(SSData.PrmGet(_dicItiran(CInt(strOyaID)), "ページ番号")) AndAlso CInt(SSData.PrmGet(_dicItiran(CInt(strOyaID)), "ページ番号")) > 0 Then
                                                    _dicItiran(CInt(strOyaID)) = SSData.PrmSet(_dicItiran(CInt(strOyaID)), "累積ページ番号=" & 表示ページ番号)
                                                Else
                                                    _dicItiran(CInt(strOyaID)) = SSData.PrmSet(_dicItiran(CInt(strOyaID)), "累積ページ番号=" & 表示ページ番号 + intRuisekiPageNo)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                前の親ID = strOldParentIDShukei
                                intSekeiPagecnt = intSheetPageCnt
                            End If

                            intProgressCount = intProgressCount + 1
                            ' Progress is reported for kinds 1 and 3, and for 2 only with リビック代価表
                            ' or ARIC. In VB And binds tighter than Or, so the kind-2 test applies
                            ' only to the style alternatives.
                            If recTemplateProperty.帳票種類 = 1 Or recTemplateProperty.帳票種類 = 3 Or (strTokushuSiyo = "リビック代価表" Or strTokushuSiyo.Contains("ARIC")) And recTemplateProperty.帳票種類 = 2 Then
                                ' Maps row progress into the 20 to 100 range. For example, 25 of
                                ' 100 rows gives 20 + 25/100*100*0.8 = 40.
                                Dim progressPercent As Integer = CInt(20 + intProgressCount / dicKaiso.Count * 100 * 80 / 100)
                                If intSheetPageCnt + intPageOffset = 1 And strProgressMessage = "初回" Then
                                    RaiseEvent ProgressBaer_changed(progressPercent, strProgressMessage & progressPercent & "%")
                                    strProgressMessage = ""
                                Else
                                    RaiseEvent ProgressBaer_changed(progressPercent, progressPercent.ToString & "% " & intProgressCount.ToString & "/" & dicKaiso.Count.ToString)
                                End If
                                ' gintEsc = 2 stops the sheet mid-way but returns True. Rows
                                ' already written stay on the grid, and the final page-entry
                                ' bookkeeping is skipped.
                                If gintEsc = 2 Then
                                    Return True
                                End If
                            End If
                            ' For 積算書 the row's list entry records 表示ページ番号 = page + 1 + offset.
                            ' With page 1 and offset 2 that is 4. Its 累積ページ番号 is the explicit
                            ' positive ページ番号 if present, else 4 + intRuisekiPageNo.
                            If recTemplateProperty.帳票種類 = 1 AndAlso dicitiran.ContainsKey(CInt(intU040_A001_MeisaiID)) Then
                                dicitiran.Item(CInt(intU040_A001_MeisaiID)) = SSData.PrmSet(dicitiran.Item(CInt(intU040_A001_MeisaiID)), "表示ページ番号=" & CInt(intSheetPageCnt + 1 + intPageOffset))
                                If IsNumeric(SSData.PrmGet(dicitiran.Item(CInt(intU040_A001_MeisaiID)), "ページ番号")) AndAlso CInt(SSData.PrmGet(dicitiran.Item(CInt(intU040_A001_MeisaiID)), "ページ番号")) > 0 Then
                                    dicitiran.Item(CInt(intU040_A001_MeisaiID)) = SSData.PrmSet(dicitiran.Item(CInt(intU040_A001_MeisaiID)), "累積ページ番号=" & CInt(SSData.PrmGet(dicitiran(CInt(intU040_A001_MeisaiID)), "ページ番号")))
                                Else
                                    dicitiran.Item(CInt(intU040_A001_MeisaiID)) = SSData.PrmSet(dicitiran.Item(CInt(intU040_A001_MeisaiID)), "累積ページ番号=" & CInt(intSheetPageCnt + 1 + intPageOffset + intRuisekiPageNo))
                                End If


                                ' The same page numbers are mirrored into the template-level list
                                ' in _dic定数("dicItiran")("帳票テンプレート"), which receives the same
                                ' offset as the page top.
                                If _dic定数.ContainsKey("dicItiran") AndAlso _dic定数("dicItiran").ContainsKey("帳票テンプレート") = True Then
                                    '帳票テンプレートのdicItiranがオフセットを足していないのでページトップと同じだけオフセットをつける
                                    Dim _dicItiran As Dictionary(Of Decimal, String) = _dic定数("dicItiran")("帳票テンプレート")
                                    If _dicItiran.ContainsKey(CInt(intU040_A001_MeisaiID)) Then
                                        '最初の一枚目の表紙の後ろの「一覧表示ページ」のページ番号
                                        _dicItiran(CInt(intU040_A001_MeisaiID)) = SSData.PrmSet(_dicItiran(CInt(intU040_A001_MeisaiID)), "表示ページ番号=" & CInt(intSheetPageCnt + 1 + intPageOffset))
                                        If IsNumeric(SSData.PrmGet(_dicItiran(CInt(intU040_A001_MeisaiID)), "ページ番号")) AndAlso CInt(SSData.PrmGet(_dicItiran(CInt(intU040_A001_MeisaiID)), "ページ番号")) > 0 Then
                                            _dicItiran(CInt(intU040_A001_MeisaiID)) = SSData.PrmSet(_dicItiran(CInt(intU040_A001_MeisaiID)), "累積ページ番号=" & CInt(SSData.PrmGet(_dicItiran(CInt(intU040_A001_MeisaiID)), "ページ番号")))
                                        Else
                                            _dicItiran(CInt(intU040_A001_MeisaiID)) = SSData.PrmSet(_dicItiran(CInt(intU040_A001_MeisaiID)), "累積ページ番号=" & CInt(intSheetPageCnt + 1 + intPageOffset + intRuisekiPageNo))
                                        End If
                                    End If
                                End If
                            ElseIf recTemplateProperty.帳票種類 = 2 AndAlso strTokushuSiyo.Contains("ARIC") Then
                                If _dic定数.ContainsKey("dicItiran") AndAlso _dic定数("dicItiran").ContainsKey("帳票テンプレート") = True Then
                                    '帳票テンプレートのdicItiranがオフセットを足していないのでページトップと同じだけオフセットをつける
                                    Dim _dicItiran As Dictionary(Of Decimal, String) = _dic定数("dicItiran")("帳票テンプレート")
                                    If IsNumeric(strOldParentIDShukei) AndAlso _dicItiran.ContainsKey(CInt(strOldParentIDShukei)) Then
                                        _dicItiran(CInt(strOldParentIDShukei)) = SSData.PrmSet(_dicItiran(CInt(strOldParentIDShukei)), "表示ページ番号=" & CInt(DicPageKomoku.Count + 1))
                                        If IsNumeric(SSData.PrmGet(_dicItiran(CInt(strOldParentIDShukei)), "ページ番号")) AndAlso CInt(SSData.PrmGet(_dicItiran(CInt(strOldParentIDShukei)), "ページ番号")) > 0 Then
                                            _dicItiran(CInt(strOldParentIDShukei)) = SSData.PrmSet(_dicItiran(CInt(strOldParentIDShukei)), "累積ページ番号=" & CInt(DicPageKomoku.Count + 1))
                                        Else
                                            _dicItiran(CInt(strOldParentIDShukei)) = SSData.PrmSet(_dicItiran(CInt(strOldParentIDShukei)), "累積ページ番号=" & CInt(DicPageKomoku.Count + 1 + intRuisekiPageNo))
                                        End If
                                    End If
                                End If
                            End If

                            ' A fresh calculator is built over _dic定数, so it sees the "枠" value
                            ' written just before each call.
                            Dim docKanjyoKikan As H2_Insatu_Kansu = New H2_Insatu_Kansu(_dic定数, 0, "")
                            ' Negative IDs are 合算 rows with no stored detail. They are skipped
                            ' entirely when the 合算 special-handling option mentions ｢経費詳細｣定義.
                            If intU040_A001_MeisaiID < 0 Then
                                If Not String.IsNullOrWhiteSpace(SSData.PrmGet(recTemplateProperty.定義情報, "合算時の特殊な処理")) AndAlso SSData.PrmGet(recTemplateProperty.定義情報, "合算時の特殊な処理").Contains("｢経費詳細｣定義") Then
                                    Continue For
                                End If

                                Dim strKeihi_Kingaku As String = ""
                                Dim strWAKU As String = ""      'ここに直接文字をいれることが多かったのでWAKUを変数にした
                                Dim strOtherWaku As String = ""
                                ' The base frame number from _dic定数 decides which frame counts as
                                ' the comparison frame. Any value other than "1" makes 2 the base
                                ' frame.
                                If _dic定数("基準枠").TRIM() = "1" Then
                                    strWAKU = "1"
                                    strOtherWaku = "2"
                                Else
                                    strWAKU = "2"
                                    strOtherWaku = "1"
                                End If
                                _dic定数("枠") = strWAKU
                                ' The expense amount is read once with 枠 set to the base frame.
                                ' The base record is then overwritten as a one-unit "式" line named
                                ' by 合算表示名称. A non-numeric amount leaves the previous 金額.
                                docKanjyoKikan.経費_値の取得(strKeihi_Kingaku, SSData.PrmGet(strTemp_Syukeimeisai_Template, "合算経費名"), "")
                                If IsNumeric(strKeihi_Kingaku) Then recU000_U040_Kijyun.U040_C012_金額 = CDec(strKeihi_Kingaku)
                                recU000_U040_Kijyun.U040_A011_名称 = SSData.PrmGet(strTemp_Syukeimeisai_Template, "合算表示名称")
                                recU000_U040_Kijyun.U040_A012_規格 = ""
                                recU000_U040_Kijyun.U040_A016_明細備考 = ""
                                recU000_U040_Kijyun.U040_M900_M_予備2 = ""
                                recU000_U040_Kijyun.U040_A014_単位 = "式"
                                recU000_U040_Kijyun.U040_C010_数量 = 1
                                If Not recU000_U040_Taisyo Is Nothing Then
                                    ' The same amount lookup is repeated for the other frame.
                                    ' _dic定数("枠") is left on the other frame after this block.
                                    _dic定数("枠") = strOtherWaku
                                    docKanjyoKikan.経費_値の取得(strKeihi_Kingaku, SSData.PrmGet(strTemp_Syukeimeisai_Template, "合算経費名"), "")
                                    If IsNumeric(strKeihi_Kingaku) Then recU000_U040_Taisyo.U040_C012_金額 = CDec(strKeihi_Kingaku)
                                    recU000_U040_Taisyo.U040_A011_名称 = SSData.PrmGet(strTemp_Syukeimeisai_Template, "合算表示名称")
                                    recU000_U040_Taisyo.U040_A012_規格 = ""
                                    recU000_U040_Taisyo.U040_A016_明細備考 = ""
                                    recU000_U040_Taisyo.U040_M900_M_予備2 = ""
                                    recU000_U040_Taisyo.U040_A014_単位 = "式"
                                    recU000_U040_Taisyo.U040_C010_数量 = 1
                                End If
                            End If

                            Dim strHyouji As String = ""
                            'シート番号があっているものは書き込み処理を実施する
                            For Each rec1 In lstTemplateKomokuProperty
                                ' Only items marked for output on this sheet are written. An item
                                ' belongs to the base frame when its 枠 equals _dic定数("基準枠").
                                If rec1.出力指定 = True AndAlso rec1.エクセルシート番号 = intSheetNo Then
                                    If rec1.枠 = CInt(_dic定数("基準枠")) Then
                                        If recU000_U040_Kijyun Is Nothing Then
                                            Continue For
                                        End If
                                    Else
                                        ' Comparison-frame items are skipped when the comparison
                                        ' record is missing, or when its five key fields are all
                                        ' empty. Items whose formula contains "空白は0固定" are written
                                        ' anyway.
                                        If recU000_U040_Taisyo Is Nothing Then
                                            If Not rec1.項目計算式.Contains("空白は0固定") Then
                                                Continue For
                                            End If
                                        Else
                                            If recU000_U040_Taisyo.U040_A000_カウントID = "" And recU000_U040_Taisyo.U040_A001_明細ID = "" And
                                            recU000_U040_Taisyo.U040_A006_区分 = "" And recU000_U040_Taisyo.U040_A011_名称 = "" And
                                            recU000_U040_Taisyo.U040_A012_規格 = "" Then
                                                If Not rec1.項目計算式.Contains("空白は0固定") Then
                                                    Continue For
                                                End If
                                            End If
                                        End If
                                    End If
                                    ' A result of 0 leaves the item unwritten. Any other result,
                                    ' such as 1 for fixed-amount unit calculation rows, lets it
                                    ' through.
                                    Dim nCheck As Integer = G2_GetAtaiData_Section_SyuturyokuHantei(recTemplateProperty, rec1, recU000_U040_Kijyun, recU000_U040_Taisyo)
                                    If nCheck = 0 Then
                                        'なにもしない
                                    Else 'nCheckが1、2(Continueはしない1は集計書で「単価計算について」の定額の時の対応)
                                        ' The millions digit of a footer ID selects its section.
                                        ' For example, 13000000 gives (13000000 Mod 10000000) \
                                        ' 1000000 = 3, which is 表末3. Codes 6 to 9 select 表題明細1 to
                                        ' 表題明細4. Sections are compared after narrowing and
                                        ' lower-casing, so full-width digits match.
                                        If intU040_A001_MeisaiID > 10000000 _
                                        AndAlso (intU040_A001_MeisaiID \ 10000000 = 1) Then
                                            Dim intHyomatuCode As Integer = (intU040_A001_MeisaiID Mod 10000000) \ 1000000
                                            Select Case intHyomatuCode
                                                Case 1
                                                    If Not LCase(StrConv(rec1.セクション, vbNarrow)) = LCase(StrConv("表末1", vbNarrow)) Then
                                                        Continue For
                                                    End If
                                                Case 2
                                                    If Not LCase(StrConv(rec1.セクション, vbNarrow)) = LCase(StrConv("表末2", vbNarrow)) Then
                                                        Continue For
                                                    End If
                                                Case 3
                                                    If Not LCase(StrConv(rec1.セクション, vbNarrow)) = LCase(StrConv("表末3", vbNarrow)) Then
                                                        Continue For
                                                    End If
                                                Case 4
                                                    If Not LCase(StrConv(rec1.セクション, vbNarrow)) = LCase(StrConv("表末4", vbNarrow)) Then
                                                        Continue For
                                                    End If
                                                Case 5
                                                    If Not LCase(StrConv(rec1.セクション, vbNarrow)) = LCase(StrConv("表末5", vbNarrow)) Then
                                                        Continue For
                                                    End If
                                                Case 6
                                                    If Not LCase(StrConv(rec1.セクション, vbNarrow)) = LCase(StrConv("表題明細1", vbNarrow)) Then
                                                        Continue For
                                                    End If
                                                Case 7
                                                    If Not LCase(StrConv(rec1.セクション, vbNarrow)) = LCase(StrConv("表題明細2", vbNarrow)) Then
                                                        Continue For
                                                    End If
                                                Case 8
                                                    If Not LCase(StrConv(rec1.セクション, vbNarrow)) = LCase(StrConv("表題明細3", vbNarrow)) Then
                                                        Continue For
                                                    End If
                                                Case 9
                                                    If Not LCase(StrConv(rec1.セクション, vbNarrow)) = LCase(StrConv("表題明細4", vbNarrow)) Then
                                                        Continue For
                                                    End If
                                                Case Else
                                                    ' An unexpected code only shows a message. The item
                                                    ' is still written, because no Continue For follows.
                                                    MessageBox.Show("表末コードが不正です。⇒" & intHyomatuCode)
                                            End Select
                                        Else '表末、表題の明細、数量、単価、金額、計は「セクション」に「明細」と書いてある
                                            ' Ordinary rows write only items whose section is
                                            ' exactly "明細".
                                            If Not rec1.セクション = "明細" Then
                                                Continue For
                                            End If
                                        End If
                                        ' Aggregate rows (ID above 100000) re-point the header
                                        ' records at the parent. The parent comes from "reckey"
                                        ' for 積算書 and from 親レコードID otherwise. The reassigned
                                        ' parameters stay in effect for the following rows of this
                                        ' call.
                                        If intU040_A001_MeisaiID > 100000 Then
                                            If recTemplateProperty.帳票種類 = 1 Then
                                                intSyousaiParentID = CInt(SSData.PrmGet(strTemp_Syukeimeisai_Template, "reckey"))
                                            Else
                                                intSyousaiParentID = CInt(SSData.PrmGet(strTemp_Syukeimeisai_Template, "親レコードID"))
                                            End If
                                            If lstU000_U040_Kijyun.Count > 0 Then
                                                recGI_U0_00U040_Kijyun_Heder = lstU000_U040_Kijyun(intSyousaiParentID)
                                            Else
                                                recGI_U0_00U040_Kijyun_Heder = Nothing
                                            End If
                                            ' A parent with no comparison mapping (-1) gets no
                                            ' comparison header. A parent absent from dicL002_L003
                                            ' throws and ends the sheet with False.
                                            If lstU000_U040_Taisyo.Count > 0 AndAlso dicL002_L003(intSyousaiParentID) > -1 Then
                                                recGI_U0_00U040_Taisyo_Heder = lstU000_U040_Taisyo(dicL002_L003(intSyousaiParentID))
                                            Else
                                                recGI_U0_00U040_Taisyo_Heder = Nothing
                                            End If
                                            SetHyomatuProperty(kvpShukei.Value, lstU000_U040_Kijyun, lstU000_U040_Taisyo, recU000_U040_Kijyun, recU000_U040_Taisyo, recGI_U0_00U040_Kijyun_Heder, recGI_U0_00U040_Taisyo_Heder, lstTemplateKomokuProperty, lstHyomatuProperty)
                                        End If

                                        Dim strKinggak As String = ""                                                        '1つの項目の値
                                        ' In clear mode no value is fetched. An empty string is
                                        ' written at the item's position, so the layout is kept
                                        ' while the values are blanked.
                                        If intClear = 1 Then                                                                 'クリアー時は Noread
                                            strKinggak = ""
                                            If Not grrec.G2_SS_DispAtai(rec1, intTopPage, _intHyomatuX, intPageGyo, GcSp, strKinggak, intClear, kaisoKomokuAtai, _dic定数) Then
                                                MessageBox.Show("値の表示に失敗しました。 ⇒　テンプレートID：" & rec1.テンプレートID & "　項目ID：" & rec1.項目ID & "　項目名：" & rec1.項目名 & "　座標：" & rec1.座標)
                                                Throw New Exception("値の表示に失敗しました。 ⇒　テンプレートID：" & rec1.テンプレートID & "　項目ID：" & rec1.項目ID & "　項目名：" & rec1.項目名 & "　座標：" & rec1.座標)
                                            End If
                                        Else
                                            ' A fetch failure aborts the sheet. itiran_cnt is
                                            ' passed in so list-number items show this row's
                                            ' number within its kind.
                                            If Not G2_SS_GetAtai(recTemplateProperty, rec1, lstHyomatuProperty, recU000_U040_Kijyun, recU000_U040_Taisyo, lstU000_U040_Kijyun, lstU000_U040_Taisyo, TblU000_U040, strKinggak, strTemp_Syukeimeisai_Template, itiran_cnt) Then
                                                Throw New Exception(rec1.テーブルID & " 値の取得に失敗しました。")
                                            End If

                                            If Not strKinggak Is Nothing Then
                                                '合計行の時だけに小計・中計・大計が表示されるようにする
                                                If intU040_A001_MeisaiID > 100000 Then
                                                    If rec1.項目名.Contains("名称") OrElse rec1.項目名.Contains("テキスト") Then
                                                        If IsNumeric(SSData.PrmGet(strTemp_Syukeimeisai_Template, "小計")) _
                                                            OrElse IsNumeric(SSData.PrmGet(strTemp_Syukeimeisai_Template, "中計")) _
                                                            OrElse IsNumeric(SSData.PrmGet(strTemp_Syukeimeisai_Template, "大計")) Then
                                                            strKinggak = SSData.PrmGet(kvpShukei.Value, "合計行")
                                                            strKinggak = ChikanJyoho(rec1, strKinggak, "", "")
                                                        End If
                                                    End If
                                                End If
                                                strKinggak = SSData.KeywordHenkanToKey(strKinggak)
                                                If rec1.項目名.Contains("名称") AndAlso Not String.IsNullOrWhiteSpace(strKinggak) Then strHyouji = strKinggak
                                                ' Once the row's name resolves to [空白行] (compared in
                                                ' full width) or the row's 名称編集 says [空白行], every
                                                ' later item in the row is written empty.
                                                ' Footer-range keys skip the 名称編集 test.
                                                If StrConv(strHyouji.Trim(), VbStrConv.Wide) = StrConv("[空白行]", VbStrConv.Wide) OrElse
                                                    (kvpShukei.Key < 10000000 AndAlso SSData.PrmGet(kvpShukei.Value, "名称編集").Trim() = "[空白行]") Then
                                                    strKinggak = ""
                                                End If
                                                If Not grrec.G2_SS_DispAtai(rec1, intTopPage, _intHyomatuX, intPageGyo, GcSp, strKinggak, intClear, kaisoKomokuAtai, _dic定数) Then
                                                    MessageBox.Show("値の表示に失敗しました。 ⇒　テンプレートID：" & rec1.テンプレートID & "　項目ID：" & rec1.項目ID & "　項目名：" & rec1.項目名 & "　座標：" & rec1.座標)
                                                    Throw New Exception("値の表示に失敗しました。 ⇒　テンプレートID：" & rec1.テンプレートID & "　項目ID：" & rec1.項目ID & "　項目名：" & rec1.項目名 & "　座標：" & rec1.座標)
                                                End If
                                            End If
                                        End If

                                        Try
                                            ' Selection-condition and area unit-price formula
                                            ' items also feed lstHyomatuProperty(0).選択条件文字列.
                                            ' 標準_選択条件一覧文字列 is rebuilt with its delimiters, while
                                            ' the others have CR turned into LF.
                                            If rec1.項目計算式.Contains("標準_選択条件一覧文字列") Or rec1.項目計算式.Contains("標準_積算地区単価計算式文字列") Or rec1.項目計算式.Contains("標準_PDF条件詳細文字列") Then
                                                If Not strKinggak = "" Then
                                                    '「標準_選択条件一覧文字列」指定の項目の座標にテキスト(セルの結合無し)で出力する文字列に復元する
                                                    If rec1.項目計算式 = "標準_選択条件一覧文字列" Then
                                                        lstHyomatuProperty(0).選択条件文字列 = get_SentakuText_WithDelimiter(strKinggak)
                                                    Else
                                                        lstHyomatuProperty(0).選択条件文字列 = strKinggak.Replace(vbCr, vbLf)
                                                    End If
                                                Else
                                                    lstHyomatuProperty(0).選択条件文字列 = ""
                                                    Continue For
                                                End If

                                                ' For 明細書 the text is split into lines and paged.
                                                ' The lines fitting the rest of the current page go
                                                ' to key 0, and each following page of tatedori *
                                                ' rsRowspan lines goes to keys 1, 2 and so on.
                                                If lstHyomatuProperty(0).選択条件文字列 <> "" AndAlso recTemplateProperty.帳票種類 = 2 Then
                                                    '①「選択条件一覧文字列」の行数のカウント変数を設け、ループの起点として使用する。
                                                    '②最初の改行に至る行数の数を算出
                                                    intPageBreakLevel = 0
                                                    dicPageKomokuShusei.Clear()
                                                    Dim strAry_SentakuJyoken() As String = Split(lstHyomatuProperty(0).選択条件文字列, vbLf)
                                                    Dim selectcount As Integer = strAry_SentakuJyoken.Count
                                                    Dim tatedori As Integer = CInt(recTemplateProperty.終了レコード1)
                                                    Dim rsRowspan As Integer = CInt(recTemplateProperty.明細当行数1)
                                                    Dim mensuu As Integer

                                                    ' When the current row is past the last record row,
                                                    ' the text is not paged here and the item is
                                                    ' skipped.
                                                    If tatedori >= intPageGyo Then
                                                        mensuu = CInt(tatedori - (intPageGyo - 1))
                                                    Else
                                                        Continue For
                                                    End If
                                                    ' Worked example: tatedori 20, rsRowspan 2 and
                                                    ' intPageGyo 15 give mensuu 6. That leaves 12 lines
                                                    ' on this page, or Int(6 * 1.5) = 9 for the area
                                                    ' unit-price formula.
                                                    Dim SkipRead As Integer = CInt(mensuu * rsRowspan)
                                                    If rec1.項目計算式.Contains("標準_積算地区単価計算式文字列") Then SkipRead = CInt(Int(mensuu * (rsRowspan - 0.5)))
                                                    If selectcount - SkipRead > 0 OrElse SkipRead = 0 Then
                                                        blnHyomatuShusei = True
                                                        '②の行数分をセットする
                                                        Dim i As Integer = SkipRead
                                                        Dim strAryLine As String = ""
                                                        For z As Integer = 0 To i - 1
                                                            strAryLine &= strAry_SentakuJyoken(z) & vbLf
                                                        Next
                                                        strAryLine = strAryLine.TrimEnd(CChar(vbLf))
                                                        dicPageKomokuShusei.Add(0, strAryLine)
                                                        intPageBreakLevel = 0
                                                        '次の改行を起点として「終了レコード1」までの行を入れる
                                                        Do While i < selectcount
                                                            strAryLine = ""
                                                            For j As Integer = i To CInt(i + tatedori * rsRowspan - 1)
                                                                If j > strAry_SentakuJyoken.Length - 1 Then Exit For
                                                                strAryLine &= strAry_SentakuJyoken(j) & vbLf
                                                            Next
                                                            i = CInt(i + tatedori * rsRowspan)
                                                            intPageBreakLevel = intPageBreakLevel + 1
                                                            strAryLine = strAryLine.TrimEnd(CChar(vbLf))
                                                            dicPageKomokuShusei.Add(intPageBreakLevel, strAryLine)
                                                        Loop

                                                    Else
                                                        'ページ内改行
                                                        '単純な改ページなし
                                                        intPageBreakLevel = -1
                                                        Dim strAryLineNoPage As String = Join(strAry_SentakuJyoken, vbLf)
                                                        dicPageKomokuShusei.Add(0, strAryLineNoPage)
                                                    End If
                                                End If
                                            End If
                                        Catch ex As Exception
                                            ' Paging errors are reported and logged but not
                                            ' rethrown, so the remaining items and rows still
                                            ' print.
                                            MessageBox.Show("選択条件一覧の改ページ判定に失敗しました" & vbCr & ex.Message, "")
                                            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
                                            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                                        End Try
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            Next

            ' Pending header text left after the last row still needs a page entry. Which form it
            ' takes depends on whether selection text was split across pages.
            If Not kaisoKomokuAtai = "" Then
                If blnHyomatuShusei Then
                    Dim tmpDicPageKomokuStr_Sentaku As String = ""
                    ' The first entry covers the current page with Is選択条件=True and chunk 0. Each
                    ' continuation chunk then gets its own entry marked Is明細範囲結合=True.
                    If intUchiwakeCount >= 0 Then
                        tmpDicPageKomokuStr_Sentaku &= "[;]工事費No=" & intUchiwakeCount & "[;]"
                    End If
                    If Split(kaisoKomokuAtai, "[表題属性]").Count = 1 Then
                        kaisoKomokuAtai = reckey & kaisoKomokuAtai
                    End If
                    Dim strPageKomoku As String = kaisoKomokuAtai
                    strPageKomoku &= "[;]Is選択条件=True"
                    strPageKomoku &= "[;]条件計算式等=" & dicPageKomokuShusei(0) & "[;]"
                    strPageKomoku &= tmpDicPageKomokuStr_Sentaku
                    DicPageKomoku.Add(DicPageKomoku.Count + 1, strPageKomoku)
                    strPageKomoku = ""
                    Dim rsCol As Integer
                    Dim rsRow As Integer
                    For i As Integer = 1 To intPageBreakLevel
                        strPageKomoku = kaisoKomokuAtai
                        strPageKomoku &= "[;]Is明細範囲結合=True"
                        strPageKomoku &= "[;]条件計算式等=" & dicPageKomokuShusei(i) & "[;]"
                        strPageKomoku &= tmpDicPageKomokuStr_Sentaku
                        Dim viewModelSettei As New H2_Insatu_ViewModelSettei
                        For Each recTemp In lstTemplateKomokuProperty
                            ' Before each continuation entry is added, the offset is the number of
                            ' entries so far. With 3 entries and intRuisekiPageNo 10, 選択条件ページ番号 is
                            ' 14, and 選択条件表内ページ番号 is i + 1, so the first continuation is page 2 of
                            ' the table.
                            intPageOffset = DicPageKomoku.Count
                            Select Case recTemp.項目計算式
                                Case "標準_表題ページ"
                                    Dim celAddress = recTemp.座標
                                    strPageKomoku &= "選択条件ページ番号=" & CStr(intPageOffset + 1 + intRuisekiPageNo) & "[;]"

                                    ' The target cell of the page-number item is turned into row
                                    ' and column with Cell_GetPosition. Those coordinates travel
                                    ' in the entry string, so the page number can be placed when
                                    ' that page is built.
                                    viewModelSettei.Cell_GetPosition(celAddress, rsCol, rsRow, -1, -1)
                                    strPageKomoku &= "選択条件ページ番号Row=" & rsRow & "[;]"
                                    strPageKomoku &= "選択条件ページ番号Col=" & rsCol & "[;]"
                                Case "標準_表題表内ページ"
                                    Dim celAddress = recTemp.座標
                                    strPageKomoku &= "選択条件表内ページ番号=" & CStr(i + 1) & "[;]"

                                    viewModelSettei.Cell_GetPosition(celAddress, rsCol, rsRow, -1, -1)
                                    strPageKomoku &= "選択条件表内ページ番号Row=" & rsRow & "[;]"
                                    strPageKomoku &= "選択条件表内ページ番号Col=" & rsCol & "[;]"
                            End Select
                        Next
                        ''ページ数を変えるときは、json作成で一緒に変える必要あり。
                        DicPageKomoku.Add(DicPageKomoku.Count + 1, strPageKomoku)
                    Next
                    ' The chunk map and flag are reset once their entries are recorded. They are
                    ' locals, so this only matters for the rest of this call.
                    dicPageKomokuShusei.Clear()
                    blnHyomatuShusei = False
                Else
                    Dim dummyStr = ""
                    Dim strKaiso As String = ""
                    Dim strHantei As String = ""
                    Dim strOyak As String = ""


                    If dicKaiso.Count > 0 Then
                        dummyStr = dicKaiso.Values(0)
                        strKaiso = SSData.PrmGet(dummyStr, "階層の深さ")
                        strHantei = SSData.PrmGet(dummyStr, "明細種別")
                        If IsNumeric(SSData.PrmGet(dummyStr, "親レコードID")) Then strOyak = lstU000_U040_Kijyun(CInt(SSData.PrmGet(dummyStr, "親レコードID"))).U040_A006_区分
                    End If

                    ' When the selection text fit on the current page, a single entry carries the
                    ' whole text with Is選択条件=True. This branch reads chunk 0, so it relies on the
                    ' paging step having stored it.
                    If intPageBreakLevel = -1 Then
                        kaisoKomokuAtai &= "[;]Is選択条件=True" & "[;]"
                        kaisoKomokuAtai &= "条件計算式等=" & dicPageKomokuShusei(0) & "[;]"
                        If intUchiwakeCount >= 0 Then
                            kaisoKomokuAtai &= "[;]工事費No=" & intUchiwakeCount & "[;]"
                        End If
                        If Split(kaisoKomokuAtai, "[表題属性]").Count = 1 Then
                            kaisoKomokuAtai = reckey & kaisoKomokuAtai
                        End If
                        DicPageKomoku.Add(DicPageKomoku.Count + 1, kaisoKomokuAtai)

                    Else
                        ' In the remaining case the header text goes in as a plain entry with the
                        ' 工事費No tag and the reckey prefix.
                        If intUchiwakeCount >= 0 Then
                            kaisoKomokuAtai &= "[;]工事費No=" & intUchiwakeCount & "[;]"
                        End If
                        If Split(kaisoKomokuAtai, "[表題属性]").Count = 1 Then
                            kaisoKomokuAtai = reckey & kaisoKomokuAtai
                        End If
                        Dim i As Integer = 1
                        While DicPageKomoku.ContainsKey(i)
                            i += 1
                        End While
                        DicPageKomoku.Add(DicPageKomoku.Count + 1, kaisoKomokuAtai)
                    End If
                End If
            Else
                ' With no pending text, an empty entry is still added when the last page header
                ' came from a blank row, so the page count stays aligned.
                If blnKuhakuGyo Then
                    DicPageKomoku.Add(DicPageKomoku.Count + 1, kaisoKomokuAtai)
                End If
            End If
            ' The caller receives the number of page entries as the offset, and it becomes the
            ' starting page offset for the next sheet or call.
            intPageOffset = DicPageKomoku.Count

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
#End Region

End Class
