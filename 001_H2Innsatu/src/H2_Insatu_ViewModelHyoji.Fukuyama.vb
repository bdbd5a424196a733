' Builds the printable breakdown sheet for the Hiroshima and Fukuyama report types on a
' GcSpreadGrid preview. It also collects the lookup tables that later editing of that sheet
' depends on. A single long method first fills the header cells from configured constants and the
' estimate's basic items. It then walks every entry of dicKaiso in the dictionary's enumeration
' order. For each entry it tallies labour-trade prices, filters the entry through
' MeisaisyuturyokuHantei and Syosaijyoho_SyuturyokuHantei, and may emit combined subtotal rows.
' Otherwise it writes the name, spec, unit, quantity and amount cells through template lookups in
' G2_SS_GetAtai, records row and parent links, and locks rows that must not be edited. A parent
' must be written before its children, because children look up their parent's recorded row both
' to lock it and to attach labour names to it. All collected dictionaries are handed to
' 広島内訳設計書Data at the end, where other methods read them.
Imports System.ComponentModel
Imports System.Text
Imports GrapeCity.Windows.SpreadGrid
Imports H2.Innsatu.H2_Insatu_ViewModelHyoji
Imports H2Classes.Model
Imports SkClasses.Common
Imports H2.Innsatu.H2_Insatu

''' <summary>
''' ユーザー表示プログラム用モデル
''' </summary>
''' <remarks></remarks>
Partial Public Class H2_Insatu_ViewModelHyoji
    Implements IDisposable, INotifyPropertyChanged

    ''' <summary>
    ''' 広島市福山市のデータを取得する関数
    ''' </summary>
    ''' <param name="GcSp"></param>
    ''' <param name="recTemplateProperty"></param>
    ''' <param name="lstTemplateKomokuProperty"></param>
    ''' <param name="lstU000_U040_Kijyun"></param>
    ''' <param name="lstU000_U040_Taisyo"></param>
    ''' <param name="dicKaiso"></param>
    ''' <param name="dicL002_L003"></param>
    ''' <param name="intPageOffset"></param>
    ''' <param name="lstHyomatuProperty"></param>
    ''' <param name="intClear"></param>
    ''' <param name="strLevel_Cyokuko"></param>
    ''' <param name="strLevel_Keihi"></param>
    ''' <param name="strLevel_Cyokuko_開始"></param>
    ''' <param name="strLevel_Keihi_開始"></param>
    ''' <param name="広島内訳設計書Data"></param>
    ''' <param name="recGI_U0_00U040_Kijyun_Heder"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function G2_GetAtaiData_Hiroshima_Fukuyama(ByVal GcSp As GcSpreadGrid, ByVal recTemplateProperty As TemplateProperty, ByVal lstTemplateKomokuProperty As List(Of TemplateKomokuProperty),
                                         ByVal lstU000_U040_Kijyun As List(Of Row_U000_U040), ByVal lstU000_U040_Taisyo As List(Of Row_U000_U040),
                                         ByVal dicKaiso As Dictionary(Of Decimal, String), ByVal dicL002_L003 As Dictionary(Of Integer, Integer),
                                         ByRef intPageOffset As Integer, ByRef lstHyomatuProperty As List(Of HyomatuProperty), ByVal intClear As Integer, ByVal strLevel_Cyokuko As String, ByVal strLevel_Keihi As String,
                                         ByVal strLevel_Cyokuko_開始 As String, ByVal strLevel_Keihi_開始 As String, ByRef 広島内訳設計書Data As H2_HiroshimaUtiwake,
                                         recGI_U0_00U040_Kijyun_Heder As Row_U000_U040) As Boolean
        ' MojiKan supplies only the design-price and dedicated-price lookups used in the labour
        ' aggregation below; SkClass parses and builds the "key=value;" parameter strings that
        ' carry each entry's attributes.
        Dim MojiKan As New H2_Insatu_ViewModel
        Dim SkClass As New SkClasses.Common.SkStringMath.SkStringData
        ' Keyed by entry id (the dicKaiso key or a synthetic indexno), each value records where
        ' that entry landed on the sheet, so later children and the labour walk can find their
        ' parent's row.
        Dim dic帳票明細Data As New Dictionary(Of Integer, Row_Sekisan_meisai) '行数とアイテムは必ずペアになる
        ' Handed to G2_GetAtaiData_Hiroshima_Sub along with the other collections when a combined
        ' subtotal row is written; this method itself adds nothing to it.
        Dim dic帳票労務費Data As New Dictionary(Of String, Integer)
        Dim lst帳票明細Data As New List(Of Row_Sekisan_meisai) '行数とアイテムは必ずペアになる
        ' Maps "<design number>設計番号_<level-1 name>" to the id of the first expense row with that
        ' name, so a later lookup by expense name finds its sheet row.
        Dim dic帳票経費Data As New Dictionary(Of String, Integer) '行数とアイテムは必ずペアになる
        ' Parent record id to the list of child entry ids, filled as each child row is written;
        ' parents with id -999 (no parseable parent) are never entered.
        Dim dic子明細ID As New Dictionary(Of Integer, List(Of Integer))
        ' Reverse index from sheet row number to entry id, so a clicked or edited row can be
        ' traced back to its source entry.
        Dim dicRowIdx_FromS明細ID As New Dictionary(Of Integer, Integer)
        Dim lstRowIndex As New List(Of Integer)
        Dim dic数量補正 As New Dictionary(Of String, String)
        ' Entry id to parent record id for every entry visited so far, used by the labour walk to
        ' climb from an entry towards an ancestor that already has a sheet row.
        Dim dic設計書親 As New Dictionary(Of Integer, Integer)
        ' When an entry's design number equals this value plus one, its level-1 name is taken from
        ' 合算項目名称 instead of レベル１名称.
        Dim int設計書番号_合算KEY As Integer = 30
        Dim iDepth As Integer
        ' Null level strings are normalised to empty so the filter calls below never receive
        ' Nothing for these two arguments.
        If (strLevel_Cyokuko Is Nothing) Then strLevel_Cyokuko = ""
        If (strLevel_Keihi Is Nothing) Then strLevel_Keihi = ""

        ' Progress state: the counter feeds the percentage, and "初回" prefixes only the first
        ' progress message.
        Dim intProgressCnt As Integer = 0
        Dim strProgressDetail As String = "初回"
        Dim i見積書番号 As Integer = 0
        Dim i設計書番号 As Integer
        ' The empty DataTable gets its column layout here and is then passed to every
        ' G2_SS_GetAtai call as its working table.
        Dim tblU000_U040 As New Tbl_U000_U040
        Dim dtU000 As New DataTable()
        tblU000_U040.DecleretblU000_U040(dtU000)
        ' Detail rows start at sheet row 14 plus the offset the report type asks for; for example,
        ' an offset of 2 puts the first detail on row 16. The value then advances by one per
        ' written row.
        Dim intExcelRow As Integer = 14
        intExcelRow = intExcelRow + 広島内訳設計書Data.Get内訳明細開始RowOffset
        Dim i親レコードID As Integer = 0
        Dim dic機器単体直工ルート As New Dictionary
        Dim i現在の外部親indexno As Integer
        Dim indexno As Integer
        ' Labour trade name to every entry id that used that trade.
        Dim dic労務職種名称TolstID As Dictionary(Of String, List(Of Integer)) = New Dictionary(Of String, List(Of Integer))
        ' Output entry id to a "[_労_]"-delimited string of trade names found beneath it, e.g.
        ' "[_労_]A[_労_]B[_労_]".
        Dim dic設計書明細To労務費リスト As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
        ' Trade name to the output entry ids that received that trade in the delimited lists
        ' above.
        Dim dic労務費一覧 As Dictionary(Of String, List(Of Integer)) = New Dictionary(Of String, List(Of Integer))
        ' Per trade, the highest and lowest positive unit price seen across all labour entries.
        Dim dic職種名称To入力単価単位Max As New Dictionary(Of String, Decimal)
        Dim dic職種名称To入力単価単位Min As New Dictionary(Of String, Decimal)
        ' Per trade, the first design price and first input price recorded; later entries of the
        ' same trade do not replace them except where noted below.
        Dim dic職種名称To設計単価 As New Dictionary(Of String, Decimal)
        Dim dic職種名称To入力単価 As New Dictionary(Of String, Decimal)
        Dim dic機器単体直工明細 As Dictionary(Of String, Integer)
        Dim strDEV会社名 As String = ""

        ' Each of the three header fields is overwritten only when its constant exists and is not
        ' blank, so the template's own text stays otherwise. The shared variable is reset to ""
        ' before each lookup so a missing key cannot reuse the previous value.
        If _dic定数.ContainsKey("出力会社名") = True Then strDEV会社名 = _dic定数("出力会社名")
        If String.IsNullOrWhiteSpace(strDEV会社名) = False Then
            GcSp.Cells(4, 14).Text = strDEV会社名
        End If

        strDEV会社名 = ""
        If _dic定数.ContainsKey("出力住所") = True Then strDEV会社名 = _dic定数("出力住所")
        If String.IsNullOrWhiteSpace(strDEV会社名) = False Then
            GcSp.Cells(3, 14).Text = strDEV会社名
        End If

        strDEV会社名 = ""
        If _dic定数.ContainsKey("出力氏名") = True Then strDEV会社名 = _dic定数("出力氏名")
        If String.IsNullOrWhiteSpace(strDEV会社名) = False Then
            GcSp.Cells(5, 14).Text = strDEV会社名
        End If
        ' Project name and location come from the basic items via their "項目値" parameter; if the
        ' key or the dictionary is missing, the variable stays Nothing and the cell keeps its
        ' template text.
        Dim strDEV工事名1 As String
        If (広島内訳設計書Data.dic基本項目 IsNot Nothing) AndAlso (広島内訳設計書Data.dic基本項目.ContainsKey("工事名1")) Then
            strDEV工事名1 = SkClass.PrmGet(広島内訳設計書Data.dic基本項目("工事名1"), "項目値")
        End If
        If (String.IsNullOrWhiteSpace(strDEV工事名1)) = False Then
            GcSp.Cells(7, 6).Text = strDEV工事名1
        End If
        ' One wrapping, multiline text cell type is shared by both header cells so long names
        ' break inside the merged six-column area instead of being cut off.
        Dim ttt As New GrapeCity.Windows.SpreadGrid.TextCellType
        ttt.TextWrapping = System.Windows.TextWrapping.Wrap
        ttt.Multiline = True
        With GcSp.Cells(7, 6)
            .ColumnSpan = 6
            .RowSpan = 1
            .HorizontalAlignment = GrapeCity.Windows.SpreadGrid.CellHorizontalAlignment.Left
            .VerticalAlignment = GrapeCity.Windows.SpreadGrid.CellVerticalAlignment.Center
            .CellType = ttt
        End With

        Dim strDEV工事場所 As String
        If (広島内訳設計書Data.dic基本項目 IsNot Nothing) AndAlso (広島内訳設計書Data.dic基本項目.ContainsKey("工事場所1")) Then
            strDEV工事場所 = SkClass.PrmGet(広島内訳設計書Data.dic基本項目("工事場所1"), "項目値")
        End If
        If (String.IsNullOrWhiteSpace(strDEV工事場所)) = False Then
            GcSp.Cells(8, 6).Text = strDEV工事場所
        End If
        ' The location cell gets the same merge and alignment as the name cell, whether or not
        ' text was written to it.
        With GcSp.Cells(8, 6)
            .ColumnSpan = 6
            .RowSpan = 1
            .HorizontalAlignment = GrapeCity.Windows.SpreadGrid.CellHorizontalAlignment.Left
            .VerticalAlignment = GrapeCity.Windows.SpreadGrid.CellVerticalAlignment.Center
            .CellType = ttt
        End With
        '開始の判定を見るための初期化
        Dim dec契約保証費計 As Decimal = 0
        Dim dec工事費計 As Decimal = 0
        ' Synthetic ids for rows this method invents start 100 above the largest real key, so they
        ' cannot collide with real entry ids; for example, a max key of 57 gives 157. An empty
        ' dicKaiso makes Max throw, so at least one entry is required.
        indexno = Convert.ToInt32(dicKaiso.Keys.Max + 100)
        For Each dic As KeyValuePair(Of Decimal, String) In dicKaiso
            i現在の外部親indexno = dic.Key
            Dim strMeisaiData As String = dic.Value
            Dim recU000_U040_利用時 As New Row_U000_U040
            Dim recU000_U040_表示時 As New Row_U000_U040
            ' The parent id is parsed before any filtering and stored even for entries that are
            ' not printed, so the labour walk can pass through hidden levels; an unparseable value
            ' becomes -999.
            Dim dev_strU040_親レコードID As String = SkClass.PrmGet(strMeisaiData, "親レコードID")
            Dim dev_i親レコードID As Integer = -999
            If (Integer.TryParse(dev_strU040_親レコードID, dev_i親レコードID) = False) Then
                dev_i親レコードID = -999
            End If
            dic設計書親.Add(i現在の外部親indexno, dev_i親レコードID)

            '労務費の職種名称と単価を集計
            If (i現在の外部親indexno > 0 AndAlso lstU000_U040_Kijyun.Count > i現在の外部親indexno AndAlso
                lstU000_U040_Kijyun(i現在の外部親indexno) IsNot Nothing) Then
                If (lstU000_U040_Kijyun(i現在の外部親indexno).U040_A006_区分 = "D" OrElse lstU000_U040_Kijyun(i現在の外部親indexno).U040_A006_区分 = "E") Then
                    If (lstU000_U040_Kijyun(i現在の外部親indexno).U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = 1) Then
                        ' The display name prefers the edited name from the reserve parameters,
                        ' passed through KeywordHenkanToKey, and falls back to the plain record
                        ' name when that is empty.
                        Dim str名称 As String = SkClass.KeywordHenkanToKey(SkClass.PrmGet(lstU000_U040_Kijyun(i現在の外部親indexno).U040_M900_M_予備2, "名称_編集"))
                        If (str名称 = "") Then
                            str名称 = lstU000_U040_Kijyun(i現在の外部親indexno).U040_A011_名称
                        End If
                        ' The lookup code is the detail id when the business-commission expense
                        ' layout is active or the user id starts with "T0"; otherwise it is the
                        ' user id itself.
                        Dim strコード As String
                        If (広島内訳設計書Data.Is広島県業務委託経費区分出力) Then
                            strコード = lstU000_U040_Kijyun(i現在の外部親indexno).U040_A001_明細ID
                        ElseIf (lstU000_U040_Kijyun(i現在の外部親indexno).U040_A004_ユーザーID IsNot Nothing AndAlso
                                lstU000_U040_Kijyun(i現在の外部親indexno).U040_A004_ユーザーID.StartsWith("T0")) Then
                            strコード = lstU000_U040_Kijyun(i現在の外部親indexno).U040_A001_明細ID
                        Else
                            strコード = lstU000_U040_Kijyun(i現在の外部親indexno).U040_A004_ユーザーID
                        End If
                        Dim str職種名称 As String = ""
                        ' The trade is resolved by code first, using the display name if the code
                        ' matches but yields an empty name. Failing that it is resolved by name.
                        ' If both fail, the display name becomes the trade and is registered on
                        ' the report data via Add労務費.
                        If (広島内訳設計書Data.Get労務職種名称Fromコード(strコード, str職種名称)) Then
                            If (String.IsNullOrEmpty(str職種名称)) Then
                                str職種名称 = str名称
                            End If
                        ElseIf (広島内訳設計書Data.Get労務職種名称(str名称, str職種名称) = False) Then
                            str職種名称 = str名称
                            広島内訳設計書Data.Add労務費(str職種名称, lstU000_U040_Kijyun(i現在の外部親indexno))
                        End If
                        If (dic労務職種名称TolstID.ContainsKey(str職種名称)) Then
                            dic労務職種名称TolstID(str職種名称).Add(i現在の外部親indexno)
                        Else
                            Dim lstID As New List(Of Integer)
                            lstID.Add(i現在の外部親indexno)
                            dic労務職種名称TolstID.Add(str職種名称, lstID)
                        End If
                        ' Climbs the parent chain from this entry until it reaches an id that
                        ' already has a sheet row, then adds the trade once to that row's
                        ' delimited list and lists that row under the trade. The current entry is
                        ' not yet in dic帳票明細Data at this point. For example, with 12→5→2 and only
                        ' 5 printed, entry 5 receives the trade. The climb stops when an id has no
                        ' recorded parent.
                        Dim i親ID As Integer = i現在の外部親indexno
                        Dim is終了 As Boolean = False
                        Do
                            If (dic帳票明細Data.ContainsKey(i親ID)) Then
                                If (dic設計書明細To労務費リスト.ContainsKey(i親ID)) Then
                                    If (dic設計書明細To労務費リスト(i親ID).Contains("[_労_]" & str職種名称 & "[_労_]") = False) Then
                                        dic設計書明細To労務費リスト(i親ID) = dic設計書明細To労務費リスト(i親ID) & str職種名称 & "[_労_]"
                                    End If
                                Else
                                    dic設計書明細To労務費リスト.Add(i親ID, "[_労_]" & str職種名称 & "[_労_]")
                                End If
                                If (dic労務費一覧.ContainsKey(str職種名称) = False) Then
                                    dic労務費一覧.Add(str職種名称, New List(Of Integer))
                                End If
                                If (dic労務費一覧(str職種名称).Contains(i親ID) = False) Then
                                    dic労務費一覧(str職種名称).Add(i親ID)
                                End If
                                is終了 = True
                                Exit Do
                            End If
                            If (dic設計書親.ContainsKey(i親ID)) Then
                                i親ID = dic設計書親(i親ID)
                            Else
                                is終了 = True
                                Exit Do
                            End If
                        Loop While (is終了 = False)
                        Dim str採用単価名 As String = SkClass.PrmGet(lstU000_U040_Kijyun(i現在の外部親indexno).U040_M900_M_予備2, "採用単価名")
                        Dim is設計単価 As Boolean = False
                        Dim dec設計単価 As Decimal = 0
                        Dim dec入力単価 As Decimal = 0
                        ' Class E or a "見積単価" pricing choice takes the entered amount as the input
                        ' price, kept only if positive and only for the first such entry of the
                        ' trade. "専用単価" fetches a dedicated design price by design-book number and
                        ' code.
                        If (lstU000_U040_Kijyun(i現在の外部親indexno).U040_A006_区分 = "E" OrElse str採用単価名 = "見積単価") Then
                            dec入力単価 = lstU000_U040_Kijyun(i現在の外部親indexno).U040_C014_表題合計_経費明細_最低制限価格_調整金額.Value
                            dec設計単価 = 0
                            If (dec入力単価 > 0 AndAlso dic職種名称To入力単価.ContainsKey(str職種名称) = False) Then
                                dic職種名称To入力単価.Add(str職種名称, dec入力単価)
                            End If
                        ElseIf (str採用単価名 = "専用単価") Then
                            If (MojiKan.Get専用単価(lstU000_U040_Kijyun(i現在の外部親indexno).U000_L000_設計書No.Value, strコード, dec設計単価)) Then
                            End If
                        ElseIf (lstU000_U040_Kijyun(i現在の外部親indexno).U040_A006_区分 = "D") Then
                            If (dic職種名称To入力単価.ContainsKey(str職種名称) = False) Then
                                If (MojiKan.Get設計Tanka(str採用単価名, strコード, dec設計単価)) Then
                                    is設計単価 = True
                                Else
                                    is設計単価 = True
                                    dec設計単価 = 0
                                    dec入力単価 = lstU000_U040_Kijyun(i現在の外部親indexno).U040_C014_表題合計_経費明細_最低制限価格_調整金額.Value
                                    If (dec入力単価 > 0) Then
                                        If (dic職種名称To入力単価.ContainsKey(str職種名称)) Then
                                            dic職種名称To入力単価(str職種名称) = dec入力単価
                                        Else
                                            dic職種名称To入力単価.Add(str職種名称, dec入力単価)
                                        End If
                                    End If
                                End If
                            End If
                        ElseIf (dec入力単価 > 0 AndAlso dic職種名称To入力単価.ContainsKey(str職種名称) = False) Then
                            dic職種名称To入力単価.Add(str職種名称, dec入力単価)
                        End If
                        ' A positive design price is recorded for the trade only if none exists
                        ' yet. A flagged zero is also recorded if none exists, and because of the
                        ' ContainsKey check, a 0 stored first is not replaced by a later positive
                        ' price.
                        If (dec設計単価 > 0) Then
                            If (dic職種名称To設計単価.ContainsKey(str職種名称) = False) Then
                                dic職種名称To設計単価.Add(str職種名称, dec設計単価)
                            End If
                        ElseIf (is設計単価 AndAlso dic職種名称To設計単価.ContainsKey(str職種名称) = False) Then
                            dic職種名称To設計単価.Add(str職種名称, dec設計単価)
                        End If
                        ' The per-unit price feeds the max and min tables only when it is
                        ' positive; for example, entries of 18000 and 21000 for one trade leave
                        ' Min 18000 and Max 21000.
                        Dim dec単価 As Decimal
                        If (lstU000_U040_Kijyun(i現在の外部親indexno).U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる.HasValue) Then
                            dec単価 = lstU000_U040_Kijyun(i現在の外部親indexno).U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる.Value
                        Else
                            dec単価 = 0
                        End If
                        If (dec単価 > 0) Then
                            If (dic職種名称To入力単価単位Max.ContainsKey(str職種名称)) Then
                                If (dic職種名称To入力単価単位Max(str職種名称) < dec単価) Then
                                    dic職種名称To入力単価単位Max(str職種名称) = dec単価
                                End If
                            Else
                                dic職種名称To入力単価単位Max.Add(str職種名称, dec単価)
                            End If
                            If (dic職種名称To入力単価単位Min.ContainsKey(str職種名称)) Then
                                If (dic職種名称To入力単価単位Min(str職種名称) > dec単価) Then
                                    dic職種名称To入力単価単位Min(str職種名称) = dec単価
                                End If
                            Else
                                dic職種名称To入力単価単位Min.Add(str職種名称, dec単価)
                            End If
                        End If
                    End If
                End If
            End If

            ' A return of -1 means the entry is not printed and the rest of the iteration is
            ' skipped. The two fresh records passed in are the ones every later lookup for this
            ' entry reads.
            Dim i出力行 As Integer = MeisaisyuturyokuHantei(dic.Value, dic.Key, iDepth, recTemplateProperty, strLevel_Cyokuko, strLevel_Keihi,
 strLevel_Cyokuko_開始, strLevel_Keihi_開始, strMeisaiData, lstU000_U040_Kijyun,
                            recU000_U040_利用時, lstU000_U040_Taisyo, recU000_U040_表示時, dicL002_L003)
            If (i出力行 <> -1) Then
                'レコードから値を取得するロジックを追加　表示変換するロジックから移動
                If (Syosaijyoho_SyuturyokuHantei(recTemplateProperty, dic.Key, strMeisaiData, recU000_U040_利用時, dic数量補正, lstU000_U040_Kijyun, 100, dicL002_L003, lstU000_U040_Taisyo, recGI_U0_00U040_Kijyun_Heder, dicKaiso)) Then
                    ' Combined estimates of the simplified civil-disaster type skip the subtotal
                    ' handling entirely and fall straight through to normal row output.
                    If (広島内訳設計書Data.Is合算設計書 = True AndAlso 広島内訳設計書Data.帳票種類 = 広島県内訳書種類.土木災害簡略版) Then
                    Else
                        ' In combined estimates with subtotal mode 2, expense entries named
                        ' 工事合計/工事費計 or 契約保証費計 are intercepted. The design number parsed here is
                        ' kept in i設計書番号 for later iterations as well.
                        If ((広島内訳設計書Data.Is合算設計書 = True) AndAlso (広島内訳設計書Data.工事費計出力項目Mode = 2)) Then
                            If (SkClass.PrmGet(strMeisaiData, "明細種別") = "経費明細") Then
                                'すべてで工事費と契約保証費の間に工事費計と契約保証費計を表示
                                '条件毎に中身の内容を変えて表示
                                Dim str見積書番号 As String = SkClass.PrmGet(strMeisaiData, "設計番号")
                                Dim strTemp As String
                                If IsNumeric(str見積書番号) = True Then
                                    i設計書番号 = str見積書番号
                                Else
                                    i設計書番号 = 0
                                End If
                                str見積書番号 = SkClass.PrmGet(strMeisaiData, "親レコードID")
                                If Integer.TryParse(str見積書番号, i親レコードID) = False Then
                                    i親レコードID = -999
                                End If

                                strTemp = SkClass.PrmGet(strMeisaiData, "レベル１名称")
                                Select Case strTemp
                                    ' With "工事費計出力_<n>" set to "出力する", the row is renamed 工事費 and
                                    ' its amount added to the running total. With "出力しない" it is
                                    ' renamed 工事費計 and the total cleared. With no setting, the
                                    ' total is cleared.
                                    Case "工事合計", "工事費計"
                                        If (広島内訳設計書Data.Dic工事費別出力設定 IsNot Nothing _
                                         AndAlso 広島内訳設計書Data.Dic工事費別出力設定.ContainsKey("工事費計出力_" & i設計書番号)) = True Then
                                            Select Case 広島内訳設計書Data.Dic工事費別出力設定.Item("工事費計出力_" & i設計書番号)
                                                Case "出力する"
                                                    strMeisaiData = SkClass.PrmSet(strMeisaiData, "名称編集=* *工事費* *")
                                                    Dim dec金額 As Decimal
                                                    If (lstU000_U040_Kijyun(i現在の外部親indexno).U040_C012_金額.HasValue) Then
                                                        dec金額 = lstU000_U040_Kijyun(i現在の外部親indexno).U040_C012_金額.Value
                                                    Else
                                                        dec金額 = 0
                                                    End If
                                                    dec工事費計 += dec金額
                                                Case "出力しない"
                                                    strMeisaiData = SkClass.PrmSet(strMeisaiData, "名称編集=* *工事費計* *")
                                                    dec工事費計 = 0
                                            End Select
                                        Else
                                            dec工事費計 = 0
                                        End If
                                    ' When printing is enabled for this design number, the
                                    ' guarantee amount is accumulated, and the iteration then ends
                                    ' with Continue For. The original 契約保証費計 entry therefore gets
                                    ' no row of its own and no progress update in that case.
                                    Case "契約保証費計"
                                        If (広島内訳設計書Data.Dic工事費別出力設定 IsNot Nothing _
                                         AndAlso 広島内訳設計書Data.Dic工事費別出力設定.ContainsKey("工事費計出力_" & i設計書番号)) = True Then
                                            If (広島内訳設計書Data.Dic工事費別出力設定.Item("工事費計出力_" & i設計書番号) = "出力する") Then
                                                Dim dec金額 As Decimal
                                                If (lstU000_U040_Kijyun(i現在の外部親indexno).U040_C012_金額.HasValue) Then
                                                    dec金額 = lstU000_U040_Kijyun(i現在の外部親indexno).U040_C012_金額.Value
                                                Else
                                                    dec金額 = 0
                                                End If
                                                dec契約保証費計 += dec金額
                                                ' When the grand-total setting is also "出力する", two
                                                ' synthetic expense rows are written in place of the
                                                ' original: 工事費計 with the accumulated construction
                                                ' total, then 契約保証費計 with the guarantee total. Both
                                                ' carry カウントID equal to minus the current id, e.g.
                                                ' -42 for entry 42.
                                                If (広島内訳設計書Data.Dic工事費別出力設定.ContainsKey("工事費合計出力_" & i設計書番号) _
                                                 AndAlso 広島内訳設計書Data.Dic工事費別出力設定.Item("工事費合計出力_" & i設計書番号) = "出力する") Then
                                                    '工事費計表示
                                                    Dim sb As New StringBuilder
                                                    Dim strMeisai As String
                                                    Dim recU000_U040_合計表示時 As Row_U000_U040
                                                    sb.Clear()
                                                    sb.Append("明細種別=経費明細;")
                                                    sb.Append("コード=" & vbTab & ";strA001=;")
                                                    sb.Append("ページ番号=0;階層の深さ=0;")
                                                    sb.Append("名称編集=* *工事費計* *;")
                                                    sb.Append("数量編集=-;")
                                                    sb.Append("単位編集=-;")
                                                    sb.Append("設計番号=")
                                                    sb.Append(i設計書番号)
                                                    sb.Append(";最終階層=;")
                                                    sb.Append("出力=True;")
                                                    sb.Append("レベル１名称=合算工事費計;")
                                                    sb.Append("レベル名称=経費明細[レベル名称];")
                                                    sb.Append("カウントID=")
                                                    sb.Append(-i現在の外部親indexno)
                                                    strMeisai = sb.ToString()
                                                    Dim recU000_U040_工事費明細 As New Row_U000_U040
                                                    recU000_U040_工事費明細.U040_C012_金額 = dec工事費計

                                                    ' The first synthetic row is registered under a
                                                    ' fresh synthetic id, which is advanced afterwards;
                                                    ' the sheet row advances and the grid grows so one
                                                    ' spare row always exists after the current one.
                                                    G2_GetAtaiData_Hiroshima_Sub(GcSp, recTemplateProperty, lstTemplateKomokuProperty, recU000_U040_工事費明細, recU000_U040_合計表示時,
                                          lstU000_U040_Kijyun, lstU000_U040_Taisyo, lstHyomatuProperty, intExcelRow, indexno,
                                          i親レコードID, dic帳票明細Data, dic帳票労務費Data, dic子明細ID, dic帳票経費Data, dicRowIdx_FromS明細ID, strMeisai, 広島内訳設計書Data)
                                                    indexno += 1
                                                    intExcelRow += 1

                                                    If (GcSp.RowCount < intExcelRow + 1) Then
                                                        GcSp.RowCount = intExcelRow + 1
                                                    End If
                                                    sb.Clear()
                                                    sb.Append("明細種別=経費明細;")
                                                    sb.Append("コード=" & vbTab & ";strA001=;")
                                                    sb.Append("ページ番号=0;階層の深さ=0;")
                                                    sb.Append("名称編集=* *契約保証費計* *;")
                                                    sb.Append("数量編集=-;")
                                                    sb.Append("単位編集=-;")
                                                    sb.Append("設計番号=")
                                                    sb.Append(i設計書番号)
                                                    sb.Append(";最終階層=;")
                                                    sb.Append("出力=True;")
                                                    sb.Append("レベル１名称=合算契約保証費計;")
                                                    sb.Append("レベル名称=経費明細[レベル名称];")
                                                    sb.Append("カウントID=")
                                                    sb.Append(-i現在の外部親indexno)
                                                    strMeisai = sb.ToString()
                                                    Dim rec契約保証費 As New Row_U000_U040
                                                    rec契約保証費.U040_C012_金額 = dec契約保証費計
                                                    ' The second synthetic row reuses the current
                                                    ' entry's id rather than a synthetic one; both
                                                    ' totals are cleared after the pair so the next
                                                    ' design number starts from zero.
                                                    G2_GetAtaiData_Hiroshima_Sub(GcSp, recTemplateProperty, lstTemplateKomokuProperty, rec契約保証費, recU000_U040_合計表示時,
                                          lstU000_U040_Kijyun, lstU000_U040_Taisyo, lstHyomatuProperty, intExcelRow, i現在の外部親indexno,
                                          i親レコードID, dic帳票明細Data, dic帳票労務費Data, dic子明細ID, dic帳票経費Data, dicRowIdx_FromS明細ID, strMeisai, 広島内訳設計書Data)
                                                    intExcelRow += 1
                                                    If (GcSp.RowCount < intExcelRow + 1) Then
                                                        GcSp.RowCount = intExcelRow + 1
                                                    End If
                                                    dec工事費計 = 0
                                                    dec契約保証費計 = 0
                                                End If
                                                Continue For
                                            End If
                                        Else
                                            dec契約保証費計 = 0
                                        End If
                                End Select
                            End If
                        End If
                    End If
                    ' Entries whose user aggregation class is 工場製作費 flag the report data for the
                    ' design number held in i設計書番号, which is the value parsed most recently in the
                    ' combined branch, or 0 if none was parsed. The entry id is also recorded.
                    If (lstU000_U040_Kijyun IsNot Nothing AndAlso i現在の外部親indexno >= 0 AndAlso
                        lstU000_U040_Kijyun.Count > i現在の外部親indexno AndAlso
                        lstU000_U040_Kijyun(i現在の外部親indexno) IsNot Nothing AndAlso
                        lstU000_U040_Kijyun(i現在の外部親indexno).U040_A040_明細ユーザー集計区分 = "工場製作費") Then
                        広島内訳設計書Data(i設計書番号) = True
                        広島内訳設計書Data.Add明細ユーザー集計区分工場製作費明細(i現在の外部親indexno)
                    End If

                    intProgressCnt = intProgressCnt + 1
                    ' Progress runs from 20 to 100 in proportion to processed entries, with the
                    ' result rounded to Integer; for example, 5 of 20 gives 20 + 0.25 × 100 × 80 /
                    ' 100 = 40.
                    Dim progressPercent As Integer = 20.0 + (intProgressCnt / dicKaiso.Count * 100 * 80 / 100)
                    ' i見積書番号 stays 0 in this method, so the "初回" prefix appears only when
                    ' intPageOffset is 1, and only on the first report.
                    If (i見積書番号 + intPageOffset = 1) And (strProgressDetail = "初回") Then
                        RaiseEvent ProgressBaer_changed(progressPercent, strProgressDetail & progressPercent & "%")
                        strProgressDetail = ""
                    Else
                        RaiseEvent ProgressBaer_changed(progressPercent, progressPercent & "%")
                    End If
                    ' When the global cancel flag is 2, the method returns True at once, without
                    ' writing any of the collected tables into 広島内訳設計書Data.
                    If (gintEsc = 2) Then
                        G2_GetAtaiData_Hiroshima_Fukuyama = True
                        Exit Function
                    End If

                    Dim clsK As New H2_Insatu_Kansu(_dic定数, 0, "")
                    ' Negative keys denote combined expense lines. Both records get the amount
                    ' from the expense lookup by 合算経費名 (only when it is numeric), the combined
                    ' display name, cleared spec, remarks and parameters, unit 式 and quantity 1.
                    If (dic.Key < 0) Then
                        Dim strTemp As String = ""
                        clsK.経費_値の取得(strTemp, SkClass.PrmGet(strMeisaiData, "合算経費名"), "")
                        If (IsNumeric(strTemp)) Then
                            recU000_U040_利用時.U040_C012_金額 = strTemp
                        End If
                        recU000_U040_利用時.U040_A011_名称 = SkClass.PrmGet(strMeisaiData, "合算表示名称")
                        recU000_U040_利用時.U040_A012_規格 = ""
                        recU000_U040_利用時.U040_A016_明細備考 = ""
                        recU000_U040_利用時.U040_M900_M_予備2 = ""
                        recU000_U040_利用時.U040_A014_単位 = "式"
                        recU000_U040_利用時.U040_C010_数量 = 1

                        If (IsNumeric(strTemp)) Then
                            recU000_U040_表示時.U040_C012_金額 = strTemp
                        End If
                        recU000_U040_表示時.U040_A011_名称 = SkClass.PrmGet(strMeisaiData, "合算表示名称")
                        recU000_U040_表示時.U040_A012_規格 = ""
                        recU000_U040_表示時.U040_A016_明細備考 = ""
                        recU000_U040_表示時.U040_M900_M_予備2 = ""
                        recU000_U040_表示時.U040_A014_単位 = "式"
                        recU000_U040_表示時.U040_C010_数量 = 1
                    End If

                    Select Case 広島内訳設計書Data.帳票種類
                        Case 広島県内訳書種類.福山市水道
                            ' For the Fukuyama waterworks type, each direct-construction route
                            ' entry is preceded by a read-only "本工事費" heading row. That row's
                            ' amount column 11 and columns 14–24 are cleared and drawn transparent
                            ' so no figures show.
                            If (SkClass.PrmGet(strMeisaiData, "明細種別").StartsWith("直工ルート") = True) Then
                                Dim ttt6 As New GrapeCity.Windows.SpreadGrid.TextCellType
                                Dim recSekisan_meisai直工ダミー As New Row_Sekisan_meisai()
                                recSekisan_meisai直工ダミー.RowIndex = intExcelRow
                                recSekisan_meisai直工ダミー.名称 = "本工事費"
                                recSekisan_meisai直工ダミー.明細種別 = "直工ルートダミー"
                                GcSp.Cells(intExcelRow, 1).CellType = ttt6
                                GcSp.Cells(intExcelRow, 1).Text = "本工事費"
                                GcSp.Cells(intExcelRow, 1).ColumnSpan = 5
                                Disp_Preview_Hiroshima_Meisai_SSSet_Fukuyama(GcSp, intExcelRow, 広島内訳設計書Data.Is広島県業務委託経費区分出力,
                                                                                                  広島内訳設計書Data.FukuyamaVersion)
                                GcSp.Cells(intExcelRow, 11).Value = Nothing
                                GcSp.Cells(intExcelRow, 11).Foreground = System.Windows.Media.Brushes.Transparent
                                For intCnt As Integer = 14 To 24
                                    GcSp.Cells(intExcelRow, intCnt).Value = Nothing
                                    GcSp.Cells(intExcelRow, intCnt).Foreground = System.Windows.Media.Brushes.Transparent
                                Next
                                Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, recSekisan_meisai直工ダミー)
                                intExcelRow = intExcelRow + 1
                                If (GcSp.RowCount < intExcelRow + 1) Then
                                    GcSp.RowCount = intExcelRow + 1
                                End If
                            End If
                    End Select

                    Dim DEV_階層の深さ As Integer
                    ' An unparseable depth becomes -1, and nothing more is written for the entry:
                    ' no row is filled and the sheet row does not advance.
                    If Integer.TryParse(SkClass.PrmGet(strMeisaiData, "階層の深さ"), DEV_階層の深さ) = False Then
                        DEV_階層の深さ = -1
                    Else
                        Dim intCnt As Integer = 0
                        Dim 行になし As Boolean = False
                        Select Case 広島内訳設計書Data.帳票種類
                            ' The simplified civil-disaster type drops direct-construction and
                            ' build-up entries from the sheet entirely.
                            Case 広島県内訳書種類.土木災害簡略版

                                Dim str明細種別 As String = SkClass.PrmGet(strMeisaiData, "明細種別")
                                If str明細種別.StartsWith("直工") Then
                                    Continue For
                                ElseIf str明細種別.Contains("積上") Then
                                    Continue For
                                End If
                            Case 広島県内訳書種類.福山市水道
                                行になし = False
                            ' For other types except Fukuyama waterworks, a depth-0
                            ' direct-construction route row is kept but its unit and quantity are
                            ' blanked and its figures made transparent.
                            Case Else
                                If (DEV_階層の深さ = 0) AndAlso
                    (SkClass.PrmGet(strMeisaiData, "明細種別").StartsWith("直工ルート") = True) Then
                                    行になし = True
                                End If
                        End Select
                        Dim strDEV_明細名称 As String = ""
                        ' A template item is assembled on the fly for each cell so G2_SS_GetAtai
                        ' can compute the value. The name's output condition is レベル0–レベル5 from the
                        ' depth, and any other computed level gives an empty condition.
                        Dim cつ As New TemplateKomokuProperty
                        With cつ
                            .エクセルシート番号 = 1
                            .セクション = "明細"
                            .フィールド名 = "明細名称"
                            .項目名 = "名称"
                            .座標 = "7:6"
                            ' Hiroshima-city expense build-up rows are treated as one level deeper
                            ' unless that passes 6; for example, depth 3 uses レベル４, while depth 5
                            ' computes 6 and falls to the empty condition.
                            If (広島内訳設計書Data.Is広島市経費区分出力 AndAlso SkClass.PrmGet(strMeisaiData, "明細種別") = "経費積上") Then
                                intCnt = 1
                                If (DEV_階層の深さ + intCnt > 6) Then
                                    intCnt = 0
                                End If
                            Else
                                intCnt = 0
                            End If
                            Select Case DEV_階層の深さ + intCnt
                                Case 0
                                    .出力条件 = "レベル０"
                                Case 1
                                    .出力条件 = "レベル１"
                                Case 2
                                    .出力条件 = "レベル２"
                                Case 3
                                    .出力条件 = "レベル３"
                                Case 4
                                    .出力条件 = "レベル４"
                                Case 5
                                    .出力条件 = "レベル５"
                                Case Else
                                    .出力条件 = ""
                            End Select
                            .経費項目名 = ""
                            .置換情報 = ""
                            .項目計算式 = "標準_明細名称_枠"
                            .枠 = 1
                            .型 = ""
                        End With

                        ' A row whose hierarchy count number lies in 10–19, 110–119 or 210–219 and
                        ' has no edited name is shown as "本工事費", except in Fukuyama waterworks.
                        ' Replacement rules apply only if G2_SS_GetAtai filled in 置換情報, since it
                        ' starts empty.
                        If ((G2_SS_GetAtai(recTemplateProperty, cつ, lstHyomatuProperty, recU000_U040_利用時, recU000_U040_表示時,
                                               lstU000_U040_Kijyun, lstU000_U040_Taisyo, dtU000, strDEV_明細名称,
                                               strMeisaiData, 0) = True) AndAlso (strDEV_明細名称 IsNot Nothing)) Then
                            If (recU000_U040_利用時.U000_L002_設計書階層カウントNo >= 10 AndAlso recU000_U040_利用時.U000_L002_設計書階層カウントNo < 20) _
                    OrElse (recU000_U040_利用時.U000_L002_設計書階層カウントNo >= 110 AndAlso recU000_U040_利用時.U000_L002_設計書階層カウントNo < 120) _
                    OrElse (recU000_U040_利用時.U000_L002_設計書階層カウントNo >= 210 AndAlso recU000_U040_利用時.U000_L002_設計書階層カウントNo < 220) Then

                                If (String.IsNullOrEmpty(SkClass.PrmGet(recU000_U040_利用時.U040_M900_M_予備2, "名称_編集"))) Then
                                    Select Case 広島内訳設計書Data.帳票種類
                                        Case 広島県内訳書種類.福山市水道
                                        Case Else
                                            strDEV_明細名称 = "本工事費"
                                    End Select
                                End If
                            End If
                            If (cつ.置換情報.Length > 0) Then
                                strDEV_明細名称 = ChikanJyoho(cつ, strDEV_明細名称, strDEV_明細名称, SkClass.PrmGet(strMeisaiData, "明細種別"))
                            End If
                        End If
                        ' Business-commission civil build-up rows deeper than level 1 are shifted
                        ' one column left; this is applied after the level condition was chosen,
                        ' so it changes only where the name is placed.
                        If ((広島内訳設計書Data.帳票種類 = 広島県内訳書種類.業務委託土木) AndAlso
                (SkClass.PrmGet(strMeisaiData, "明細種別") = "経費積上") AndAlso
                (DEV_階層の深さ > 1)) Then
                            intCnt = -1
                        End If
                        Dim tttMeisai As New GrapeCity.Windows.SpreadGrid.TextCellType

                        ' The name starts at column depth+shift+1 and spans so that it ends at
                        ' column 6, or column 8 in the business-commission expense layout. For
                        ' example, depth 2 with no shift fills columns 3–6. Fukuyama direct rows
                        ' start one column further right with a span one shorter, so they still
                        ' end at 6.
                        Select Case 広島内訳設計書Data.帳票種類
                            Case 広島県内訳書種類.福山市水道
                                If (SkClass.PrmGet(strMeisaiData, "明細種別").StartsWith("直工") = True) Then
                                    GcSp.Cells(intExcelRow, DEV_階層の深さ + intCnt + 1 + 1).CellType = tttMeisai
                                    GcSp.Cells(intExcelRow, DEV_階層の深さ + intCnt + 1 + 1).Text = strDEV_明細名称
                                    GcSp.Cells(intExcelRow, DEV_階層の深さ + intCnt + 1 + 1).ColumnSpan = (6 - (DEV_階層の深さ + intCnt + 1))
                                Else
                                    GcSp.Cells(intExcelRow, DEV_階層の深さ + intCnt + 1).CellType = tttMeisai
                                    GcSp.Cells(intExcelRow, DEV_階層の深さ + intCnt + 1).Text = strDEV_明細名称
                                    GcSp.Cells(intExcelRow, DEV_階層の深さ + intCnt + 1).ColumnSpan = (6 - (DEV_階層の深さ + intCnt))
                                End If
                            Case Else
                                GcSp.Cells(intExcelRow, DEV_階層の深さ + intCnt + 1).CellType = tttMeisai
                                GcSp.Cells(intExcelRow, DEV_階層の深さ + intCnt + 1).Text = strDEV_明細名称
                                If (広島内訳設計書Data.Is広島県業務委託経費区分出力) Then
                                    GcSp.Cells(intExcelRow, DEV_階層の深さ + intCnt + 1).ColumnSpan = (8 - (DEV_階層の深さ + intCnt))
                                Else
                                    GcSp.Cells(intExcelRow, DEV_階層の深さ + intCnt + 1).ColumnSpan = (6 - (DEV_階層の深さ + intCnt))
                                End If

                        End Select

                        Dim strDEV_明細規格 As String = ""
                        cつ = New TemplateKomokuProperty
                        With cつ
                            .エクセルシート番号 = 1
                            .セクション = "明細"
                            .フィールド名 = "明細規格"
                            .項目名 = "規格"
                            .座標 = "8:6"
                            .出力条件 = "標準_明細規格_枠"
                            .項目計算式 = "標準_明細規格_枠"
                            .枠 = 1
                            .経費項目名 = ""
                            .置換情報 = ""
                            .型 = ""
                        End With
                        If ((G2_SS_GetAtai(recTemplateProperty, cつ, lstHyomatuProperty, recU000_U040_利用時, recU000_U040_表示時,
                                               lstU000_U040_Kijyun, lstU000_U040_Taisyo, dtU000, strDEV_明細規格,
                                               strMeisaiData, 0) = True) AndAlso (strDEV_明細規格 IsNot Nothing)) Then
                            If (cつ.置換情報.Length > 0) Then
                                strDEV_明細規格 = ChikanJyoho(cつ, strDEV_明細規格, strDEV_明細規格, SkClass.PrmGet(strMeisaiData, "明細種別"))
                            End If
                        End If


                        ' The spec goes to column 7 only outside the business-commission expense
                        ' layout, where the name already spans over that column.
                        If (広島内訳設計書Data.Is広島県業務委託経費区分出力 = False) Then
                            GcSp.Cells(intExcelRow, 7).CellType = tttMeisai
                            GcSp.Cells(intExcelRow, 7).Text = strDEV_明細規格
                            GcSp.Cells(intExcelRow, 7).HorizontalAlignment = GrapeCity.Windows.SpreadGrid.CellHorizontalAlignment.Left
                        End If
                        Dim intRow数量 As Integer
                        Dim intRow単位 As Integer
                        ' Fukuyama report types place unit in 8 and quantity in 9 for versions
                        ' below the first listed value or exactly equal to the second, and the
                        ' reverse otherwise; all other types use 9 and 10.
                        Select Case 広島内訳設計書Data.帳票種類
                            Case 広島県内訳書種類.福山市水道, 広島県内訳書種類.福山市ベース, 広島県内訳書種類.福山市造成 '20200706
                                Select Case 広島内訳設計書Data.FukuyamaVersion
                                    Case Is < 20200706, 20201001
                                        intRow単位 = 8
                                        intRow数量 = 9
                                    Case Else
                                        intRow単位 = 9
                                        intRow数量 = 8
                                End Select
                            Case Else
                                intRow単位 = 9
                                intRow数量 = 10
                        End Select
                        Dim strDEV_明細単位 As String = ""
                        cつ = New TemplateKomokuProperty
                        With cつ
                            .エクセルシート番号 = 1
                            .セクション = "明細"
                            .フィールド名 = "明細単位"
                            .項目名 = "単位"
                            .座標 = "10:6"
                            .出力条件 = ""
                            .項目計算式 = "標準_明細単位_枠"
                            .枠 = 1
                            .経費項目名 = ""
                            .置換情報 = ""
                            .型 = ""
                        End With
                        If ((G2_SS_GetAtai(recTemplateProperty, cつ, lstHyomatuProperty, recU000_U040_利用時, recU000_U040_表示時,
                                               lstU000_U040_Kijyun, lstU000_U040_Taisyo, dtU000, strDEV_明細単位,
                                               strMeisaiData, 0) = True) AndAlso (strDEV_明細単位 IsNot Nothing)) Then
                            If (cつ.置換情報.Length > 0) Then
                                strDEV_明細単位 = ChikanJyoho(cつ, strDEV_明細単位, strDEV_明細単位, SkClass.PrmGet(strMeisaiData, "明細種別"))
                            End If
                            ' The unit is blanked for heading-only rows only when the lookup
                            ' succeeded; the quantity below is blanked regardless of the lookup
                            ' result.
                            If (行になし = True) Then
                                strDEV_明細単位 = Nothing
                            End If
                        End If
                        GcSp.Cells(intExcelRow, intRow単位).Text = strDEV_明細単位
                        GcSp.Cells(intExcelRow, intRow単位).HorizontalAlignment = GrapeCity.Windows.SpreadGrid.CellHorizontalAlignment.Center


                        Dim strDEV_明細数量 As String = ""
                        cつ = New TemplateKomokuProperty
                        With cつ
                            .エクセルシート番号 = 1
                            .セクション = "明細"
                            .フィールド名 = "明細数量"
                            .項目名 = "数量"
                            .座標 = "11:6"
                            .出力条件 = "標準_明細数量_枠1_枠2"
                            .項目計算式 = "標準_明細数量_枠1_枠2"
                            .枠 = 1
                            .経費項目名 = ""
                            .置換情報 = ""
                            .型 = ""
                        End With
                        G2_SS_GetAtai(recTemplateProperty, cつ, lstHyomatuProperty, recU000_U040_利用時, recU000_U040_表示時,
                                               lstU000_U040_Kijyun, lstU000_U040_Taisyo, dtU000, strDEV_明細数量,
                                               strMeisaiData, 0)
                        If (行になし = True) Then
                            strDEV_明細数量 = Nothing
                        End If
                        GcSp.Cells(intExcelRow, intRow数量).Text = strDEV_明細数量
                        Dim strDEV_明細金額 As String = ""
                        cつ = New TemplateKomokuProperty
                        With cつ
                            .エクセルシート番号 = 1
                            .セクション = "明細"
                            .フィールド名 = "明細金額"
                            .項目名 = "金額"
                            .座標 = "12:6"
                            .出力条件 = "標準_明細金額_枠1_枠2"
                            .項目計算式 = "標準_明細金額_枠1_枠2"
                            .枠 = 1
                            .経費項目名 = ""
                            .置換情報 = ""
                            .型 = ""
                        End With
                        G2_SS_GetAtai(recTemplateProperty, cつ, lstHyomatuProperty, recU000_U040_利用時, recU000_U040_表示時,
                                               lstU000_U040_Kijyun, lstU000_U040_Taisyo, dtU000, strDEV_明細金額,
                                               strMeisaiData, 0)

                        ' The computed amount is parsed to a number, with 0 when it is empty or
                        ' not numeric, and written as a value in column 11. Columns 15–24 are
                        ' zeroed; heading-only rows get a transparent foreground and others keep
                        ' the default.
                        Dim decDEV明細金額 As Decimal
                        If (Decimal.TryParse(strDEV_明細金額, decDEV明細金額) = False) Then
                            decDEV明細金額 = 0
                        End If
                        Dim dev_color As System.Windows.Media.Brush
                        If (行になし = True) Then
                            dev_color = System.Windows.Media.Brushes.Transparent
                        Else
                            dev_color = Nothing
                        End If

                        GcSp.Cells(intExcelRow, 11).Value = decDEV明細金額
                        GcSp.Cells(intExcelRow, 11).Foreground = dev_color
                        For intCol As Integer = 15 To 24
                            GcSp.Cells(intExcelRow, intCol).Value = 0
                            GcSp.Cells(intExcelRow, intCol).Foreground = dev_color
                        Next intCol
                        ' The row record stores the entry id, parent id, count id, depth as column
                        ' index and sheet row, so later children, expense lookups and the labour
                        ' walk can locate it.
                        Dim rec帳票明細 As New Row_Sekisan_meisai()
                        rec帳票明細.ID = i現在の外部親indexno
                        If (Integer.TryParse(SkClass.PrmGet(strMeisaiData, "親レコードID"), i親レコードID) = False) Then
                            i親レコードID = -999
                        End If

                        Dim iカウントID As Integer
                        If (Integer.TryParse(SkClass.PrmGet(strMeisaiData, "カウントID"), iカウントID) = False) Then
                            iカウントID = 0
                        End If
                        rec帳票明細.親ID = i親レコードID
                        rec帳票明細.カウントID = iカウントID
                        rec帳票明細.列Index = DEV_階層の深さ
                        rec帳票明細.名称 = strDEV_明細名称
                        rec帳票明細.RowIndex = intExcelRow
                        rec帳票明細.明細種別 = SkClass.PrmGet(strMeisaiData, "明細種別")
                        rec帳票明細.レベル1名称 = SkClass.PrmGet(strMeisaiData, "レベル１名称")
                        rec帳票明細.設計番号 = SkClass.PrmGet(strMeisaiData, "設計番号")
                        ' Entries from the combined design number take their level-1 name from
                        ' 合算項目名称; an empty design number defaults to 1.
                        If (rec帳票明細.設計番号 = (int設計書番号_合算KEY + 1).ToString()) Then
                            rec帳票明細.レベル1名称 = SkClass.PrmGet(strMeisaiData, "合算項目名称")
                        End If
                        If (rec帳票明細.設計番号 = "") Then
                            rec帳票明細.設計番号 = 1
                        End If
                        ' 20200923 入力できないため暫定処理追加
                        If rec帳票明細.明細種別 = "経費明細" Then
                            Dim strDEV種別 As String = rec帳票明細.設計番号 & "設計番号_" & rec帳票明細.レベル1名称
                            If (Not dic帳票経費Data.ContainsKey(strDEV種別)) Then
                                dic帳票経費Data.Add(strDEV種別, i現在の外部親indexno)
                            End If
                            If (rec帳票明細.レベル1名称.StartsWith("間接労務費（鋼橋製作工）")) Then
                                strDEV種別 = rec帳票明細.設計番号 & "設計番号_間接労務費（鋼橋製作工）"
                                If (Not dic帳票経費Data.ContainsKey(strDEV種別)) Then
                                    dic帳票経費Data.Add(strDEV種別, i現在の外部親indexno)
                                End If
                            ElseIf (rec帳票明細.レベル1名称.StartsWith("工場管理費（鋼橋製作工）")) Then
                                strDEV種別 = rec帳票明細.設計番号 & "設計番号_工場管理費（鋼橋製作工）"
                                If (Not dic帳票経費Data.ContainsKey(strDEV種別)) Then
                                    dic帳票経費Data.Add(strDEV種別, i現在の外部親indexno)
                                End If
                            End If
                        End If

                        ' A child is appended under its parent id. A non-expense child also makes
                        ' its parent's row read-only, which relies on the parent having been
                        ' written earlier. Any exception here is shown in a message box and
                        ' processing continues.
                        Try
                            Select Case i親レコードID
                                Case -999
                                Case Else
                                    If dic子明細ID.ContainsKey(i親レコードID) Then
                                        If dic子明細ID(i親レコードID) Is Nothing Then
                                        Else
                                            dic子明細ID(i親レコードID).Add(rec帳票明細.ID)
                                        End If
                                    Else
                                        Dim lst子明細 As New List(Of Integer)
                                        lst子明細.Add(rec帳票明細.ID)
                                        dic子明細ID.Add(i親レコードID, lst子明細)
                                    End If
                                    If rec帳票明細.明細種別 <> "経費明細" Then
                                        If (dic帳票明細Data.ContainsKey(i親レコードID)) Then
                                            Dim rec親明細 As Row_Sekisan_meisai = dic帳票明細Data(i親レコードID)
                                            If (rec親明細 IsNot Nothing) Then
                                                Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, rec親明細)
                                            End If
                                        End If
                                    End If
                            End Select
                        Catch ex As Exception
                            System.Windows.MessageBox.Show(ex.ToString)
                        End Try

                        ' Dictionary.Add throws on an existing key, so each entry id and sheet row
                        ' must be registered only once.
                        dic帳票明細Data.Add(i現在の外部親indexno, rec帳票明細)
                        dicRowIdx_FromS明細ID.Add(intExcelRow, i現在の外部親indexno)
                        Disp_Preview_Hiroshima_Meisai_SSSet_Fukuyama(GcSp, intExcelRow, 広島内訳設計書Data.Is広島県業務委託経費区分出力,
                                                                                                  広島内訳設計書Data.FukuyamaVersion)
                        ' Expense rows are locked unless the type-specific check reports them as
                        ' editable; for the electrical type, the general-admin total row is always
                        ' locked.
                        If (rec帳票明細.明細種別 = "経費明細") Then
                            Select Case 広島内訳設計書Data.帳票種類
                                Case 広島県内訳書種類.業務委託土木
                                    If (Disp_Preview_Hiroshima_経費明細入力対象Check_業務委託土木(rec帳票明細) = False) Then
                                        Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, rec帳票明細)
                                    End If
                                Case 広島県内訳書種類.電気通信
                                    If (rec帳票明細.レベル1名称 = "一般管理費計") Then
                                        Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, rec帳票明細)
                                    Else
                                        If (Disp_Preview_Hiroshima_経費明細入力対象Check(rec帳票明細) = False) Then
                                            Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, rec帳票明細)
                                        End If
                                    End If
                                Case 広島県内訳書種類.土木災害簡略版
                                    If (Disp_Preview_Hiroshima_経費明細入力対象Check_土木災害簡略版(rec帳票明細) = False) Then
                                        Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, rec帳票明細)
                                    End If
                                Case Else
                                    If (Disp_Preview_Hiroshima_経費明細入力対象Check(rec帳票明細) = False) Then
                                        Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, rec帳票明細)
                                    End If
                            End Select
                            '20200129 
                            If (rec帳票明細.名称 = "現場環境改善費") Then
                                Dim i親明細ID = rec帳票明細.カウントID
                                Dim i階層数 As Integer = 4
                                Dim str設定値 As String = 広島内訳設計書Data.Get設定値("経費積上レベル")
                                Select Case str設定値
                                    Case "1", "1_内訳表"
                                        i階層数 = 1
                                    Case "2", "2_内訳表"
                                        i階層数 = 2
                                    Case "3", "3_内訳表"
                                        i階層数 = 3
                                    Case Else
                                End Select
                                ' Each extra row gets a new synthetic id and becomes the parent of
                                ' the next one, starting from the original row's count id. It is
                                ' indented one more column and defaults to quantity "1" and unit
                                ' "式". It repeats the same amount, and its lock state follows the
                                ' original row's check.
                                For intkai As Integer = 2 To i階層数
                                    indexno += 1
                                    intExcelRow = intExcelRow + 1
                                    If (GcSp.RowCount < intExcelRow + 1) Then
                                        GcSp.RowCount = intExcelRow + 1
                                    End If
                                    Dim recSekisan_meisai As New Row_Sekisan_meisai()
                                    recSekisan_meisai.カウントID = indexno
                                    recSekisan_meisai.親ID = i親明細ID
                                    recSekisan_meisai.名称 = strDEV_明細名称
                                    recSekisan_meisai.RowIndex = rec帳票明細.RowIndex + (intkai - 1)
                                    recSekisan_meisai.列Index = DEV_階層の深さ + intkai - 1
                                    recSekisan_meisai.レベル1名称 = rec帳票明細.レベル1名称 & "_レベル" & intkai.ToString
                                    recSekisan_meisai.設計番号 = rec帳票明細.設計番号
                                    recSekisan_meisai.明細種別 = SkClass.PrmGet(strMeisaiData, "明細種別")
                                    Dim tttAdd As New GrapeCity.Windows.SpreadGrid.TextCellType
                                    GcSp.Cells(intExcelRow, DEV_階層の深さ + intCnt + 1 + intkai - 1).CellType = tttAdd
                                    GcSp.Cells(intExcelRow, DEV_階層の深さ + intCnt + 1 + intkai - 1).Text = strDEV_明細名称
                                    If (広島内訳設計書Data.Is広島県業務委託経費区分出力) Then
                                        GcSp.Cells(intExcelRow, DEV_階層の深さ + intCnt + 1 + intkai - 1).ColumnSpan = (8 - (DEV_階層の深さ + intCnt + intkai - 1))
                                    Else
                                        GcSp.Cells(intExcelRow, DEV_階層の深さ + intCnt + 1 + intkai - 1).ColumnSpan = (6 - (DEV_階層の深さ + intCnt + intkai - 1))
                                    End If
                                    If (広島内訳設計書Data.Is広島県業務委託経費区分出力 = False) Then
                                        GcSp.Cells(intExcelRow, 7).CellType = tttAdd
                                        GcSp.Cells(intExcelRow, 7).Text = strDEV_明細規格
                                        GcSp.Cells(intExcelRow, 7).HorizontalAlignment = GrapeCity.Windows.SpreadGrid.CellHorizontalAlignment.Left
                                    End If
                                    If (String.IsNullOrEmpty(strDEV_明細数量)) Then
                                        GcSp.Cells(intExcelRow, intRow数量).Text = "1"
                                    Else
                                        GcSp.Cells(intExcelRow, intRow数量).Text = strDEV_明細数量
                                    End If
                                    If (String.IsNullOrEmpty(strDEV_明細単位)) Then
                                        GcSp.Cells(intExcelRow, intRow単位).Text = "式"
                                    Else
                                        GcSp.Cells(intExcelRow, intRow単位).Text = strDEV_明細単位
                                    End If


                                    GcSp.Cells(intExcelRow, intRow単位).HorizontalAlignment = GrapeCity.Windows.SpreadGrid.CellHorizontalAlignment.Center
                                    GcSp.Cells(intExcelRow, 11).Value = decDEV明細金額
                                    GcSp.Cells(intExcelRow, 11).Foreground = dev_color
                                    For intCntBrakets As Integer = 14 To 24
                                        GcSp.Cells(intExcelRow, intCntBrakets).Value = 0
                                        GcSp.Cells(intExcelRow, intCntBrakets).Foreground = dev_color
                                    Next intCntBrakets
                                    dic帳票明細Data.Add(indexno, recSekisan_meisai)
                                    dicRowIdx_FromS明細ID.Add(intExcelRow, indexno)
                                    Disp_Preview_Hiroshima_Meisai_SSSet_Fukuyama(GcSp, intExcelRow, 広島内訳設計書Data.Is広島県業務委託経費区分出力,
                                                                                                      広島内訳設計書Data.FukuyamaVersion)
                                    If (Disp_Preview_Hiroshima_経費明細入力対象Check(rec帳票明細) = False) Then
                                        Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, recSekisan_meisai)
                                    End If
                                    i親明細ID = recSekisan_meisai.カウントID

                                Next intkai
                                ' The synthetic id is advanced once more after the expansion,
                                ' whether or not any extra rows were added.
                                indexno += 1
                            End If
                        End If
                        ' Every written entry moves to the next sheet row, and the grid grows so
                        ' one empty row always follows.
                        intExcelRow = intExcelRow + 1
                        If (GcSp.RowCount < intExcelRow + 1) Then
                            GcSp.RowCount = intExcelRow + 1
                        End If
                    End If
                End If
            End If
        Next
        ' A missing report object is replaced before the tables are attached. All collected
        ' dictionaries are then published on it for later editing and recalculation code to read.
        If (広島内訳設計書Data Is Nothing) Then
            広島内訳設計書Data = New H2_HiroshimaUtiwake
        End If
        With 広島内訳設計書Data
            .設計書明細Data = dic帳票明細Data
            .設計書明細SS行Data = dicRowIdx_FromS明細ID
            .設計書子明細IDs = dic子明細ID
            .設計書経費Data = dic帳票経費Data
            .労務単価Max = dic職種名称To入力単価単位Max
            .労務単価Min = dic職種名称To入力単価単位Min
            .設計単価 = dic職種名称To設計単価
            .入力単価 = dic職種名称To入力単価
            .dic設計書明細To労務費リスト = dic設計書明細To労務費リスト
            .dic労務費一覧 = dic労務費一覧
            .Dic機器単体費直工明細 = dic機器単体直工明細
        End With
        ' Reaching the end returns True; the only other exit, on cancellation, also returns True.
        G2_GetAtaiData_Hiroshima_Fukuyama = True
    End Function

End Class
