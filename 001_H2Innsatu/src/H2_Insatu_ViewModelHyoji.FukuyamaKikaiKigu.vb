Option Explicit On
Option Strict Off
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media
Imports SkClasses
Imports H2Classes
Imports H2Classes.Model
Imports H2.Kihon
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Data
Imports H2.Innsatu.H2_Insatu


Partial Public Class H2_Insatu_ViewModelHyoji
    Implements IDisposable, INotifyPropertyChanged
#Region "広島内訳明細"
    ''' <summary>
    ''' Fills the preview grid for the 福山市水道 breakdown. It writes header fields, then one row per
    ''' item in the queued order, recording ID, row and parent maps and labour rates for later
    ''' editing. It returns True both when finished and when cancelled.
    ''' </summary>
    Public Function G2_GetAtaiData_Hiroshima_FukuyamaKikaiKigu(ByVal GcSp As GrapeCity.Windows.SpreadGrid.GcSpreadGrid,
                                                     ByVal recTemplateProperty As TemplateProperty,
                                                     ByVal lstTemplateKomokuProperty As List(Of TemplateKomokuProperty),
                                                     ByVal lstU000_U040_Kijyun As List(Of Row_U000_U040),
                                                     ByVal lstU000_U040_Taisyo As List(Of Row_U000_U040),
                                                     ByVal dicKaiso As Dictionary(Of Decimal, String),
                                                     ByVal dicL002_L003 As Dictionary(Of Integer, Integer),
                                                     ByRef intPageOffset As Integer,
                                                     ByRef lstHyomatuProperty As List(Of HyomatuProperty),
                                                     ByVal intClear As Integer,
                                                     ByVal strLevel_Cyokuko As String,
                                                     ByVal strLevel_Keihi As String,
                                                     ByVal strLevel_Cyokuko_開始 As String,
                                                     ByVal strLevel_Keihi_開始 As String,
                                                     ByRef 広島内訳設計書Data As H2_HiroshimaUtiwake,
                                                     ByVal recGI_U0_00U040_Kijyun_Heder As Row_U000_U040) As Boolean

        Dim fn As Dictionary(Of String, Integer)
        ' Supplies the two rate lookups used while collecting labour rates, Get専用単価 and
        ' Get設計Tanka. It is created once and shared by every row in the loop.
        Dim iToYuy As New H2_Insatu_ViewModel

        ' String helper used throughout. PrmGet reads one named field and PrmSet writes one field
        ' of the parameter strings that describe each row. These strings are made of key=value
        ' pairs separated by semicolons, the same form the synthetic total rows below are built
        ' in.
        Dim sc As New SkClasses.Common.SkStringMath.SkStringData

        '計算書明細データリストを初期化
        Dim dic内訳明細 As New Dictionary(Of Integer, Row_Sekisan_meisai)
        ' Never filled in this method. It is only handed to G2_GetAtaiData_Hiroshima_Sub together
        ' with the other maps.
        Dim dic直工数量 As New Dictionary(Of String, Integer)
        '保存予定データ（変更があったものだけ）
        Dim lst変更1 As New List(Of Row_Sekisan_meisai)

        ' Maps a parent record ID to the IDs of its drawn children, in the order they are output.
        ' Stored as 設計書子明細IDs at the end.
        Dim dic直工IDs As New Dictionary(Of Integer, List(Of Integer))
        ' Maps a grid row index to the ID of the record drawn on that row, so a grid row can be
        ' traced back to its record. Stored as 設計書明細SS行Data.
        Dim dic根ID As New Dictionary(Of Integer, Integer)

        ' Output order of hierarchy keys. The ordering pass below builds it from dicKaiso, and the
        ' main loop then walks it once.
        Dim lst根ID As List(Of Decimal)
        ' Holds the 直工 keys seen since the last root. They wait here until they can be queued
        ' ahead of that root.
        Dim lst直工Ids As List(Of Decimal)
        ' Maps a design-number-and-level-1-name key to the ID of a 経費明細 row. It is filled near the
        ' end of each drawn row and stored as 設計書経費Data.
        Dim dic経費 As New Dictionary(Of String, Integer)

        ' A single instance is passed to every Syosaijyoho_SyuturyokuHantei call across the loop,
        ' rather than a fresh one per row.
        Dim dc明細ID As New Dictionary(Of String, String)

        ' Maps each queued ID to its parent record ID, or -999 when the parent is absent or not an
        ' integer. The labour walk climbs these links, so an ID must be entered here before the
        ' walk for that row runs.
        Dim dic孫To根ID As New Dictionary(Of Integer, Integer)
#Region "内訳明細"

        ' Base value for the 合算 design-number check below (30 + 1).
        Dim cLevel As Integer = 30

        ' Has two roles. During the ordering pass it holds the pending root key, with -1 meaning
        ' none. From the main loop on it is the 福山市水道 header flag.
        Dim nkaisoDirty As Decimal = -1

        ' Only passed to MeisaisyuturyokuHantei.
        Dim vblevel As Integer
        ' Set only on the 合算 経費明細 path and never reset. It therefore carries its value from one
        ' row to the next until another such row changes it.
        Dim intKeihiDispSetteiNo As Integer
        ' A Nothing level string becomes an empty string before it is passed on to
        ' MeisaisyuturyokuHantei.
        If strLevel_Cyokuko Is Nothing Then
            strLevel_Cyokuko = ""
        End If
        If strLevel_Keihi Is Nothing Then
            strLevel_Keihi = ""
        End If
        ' Progress state. intMessageNo holds the "初回" prefix until it is first shown and is then
        ' emptied. intLoopCounter counts the rows that reach the progress step.
        Dim intProgressbarMax As Integer = 0
        Dim intMessageNo As String = "初回"
        Dim intLoopCounter As Integer = 0

        ' Prepares dtU000_U040_Jyouken through DecleretblU000_U040. The table is then passed
        ' unchanged to every G2_SS_GetAtai call as its condition table.
        Dim codeTbl_U000_U040 As New Tbl_U000_U040
        Dim dtU000_U040_Jyouken As New DataTable
        codeTbl_U000_U040.DecleretblU000_U040(dtU000_U040_Jyouken)

        ' Example: a template offset of 3 puts the first detail row at grid row 17.
        Dim intRowOffset As Integer = 14
        ' Detail rows start at row 14 plus the template's offset.
        intRowOffset = intRowOffset + 広島内訳設計書Data.Get内訳明細開始RowOffset
        ' Parent ID of the current row. It is passed to G2_GetAtaiData_Hiroshima_Sub for the
        ' synthetic rows, and it is re-read from the parameter string for every drawn row.
        Dim intID直工根 As Integer = 0
        Dim dc見積単価 As New SkClasses.Common.Dictionary

        Dim dic間接労務費Rows As New Dictionary(Of String, List(Of Integer))

        ' Maps an ancestor row ID to the delimited list of trade names found beneath it. Stored
        ' under the same name at the end.
        Dim dic設計書明細To労務費リスト As New Dictionary(Of Integer, String)
        ' Maps a trade name to the ancestor row IDs it was filed under, without duplicates. It is
        ' the reverse of the previous map and is filled in the same step.
        Dim dic労務費一覧 As New Dictionary(Of String, List(Of Integer))
        ' Highest and lowest positive unit price per trade, compared across every labour row of
        ' that trade.
        Dim dic労務単価Max As New Dictionary(Of String, Decimal)
        Dim dic労務単価Min As New Dictionary(Of String, Decimal)
        ' Design rate and input rate per trade. For each trade the first value stored is kept,
        ' because each add is guarded by ContainsKey.
        Dim dic設計単価 As New Dictionary(Of String, Decimal)
        Dim dic入力単価 As New Dictionary(Of String, Decimal)

        ' Set from each row's 明細種別 just before the layout choices. It is reused by the ChikanJyoho
        ' calls for spec and unit.
        Dim str明細種別 As String
        ' Grid column that takes the row name in the 福山市水道 layout. Every branch of that layout
        ' sets it before use.
        Dim int_名称列 As Integer


        ' When True, the unit and quantity cells are left blank. It is cleared at the start of
        ' each row's output.
        Dim blln単価入力以外_積上 As Boolean = False

        ' Reused for the three company settings. It is emptied before each one, so a missing key
        ' never leaves the previous setting's text behind.
        Dim vblevel_str As String = ""
        ' Company, address and name go to rows 4, 3 and 5 of column 13 only when set and not
        ' blank; otherwise the template's text stays.
        If Me._dic定数.ContainsKey("出力会社名") = True Then
            vblevel_str = _dic定数.Item("出力会社名")
        End If
        If Not String.IsNullOrWhiteSpace(vblevel_str) Then
            GcSp.Cells(4, 13).Text = vblevel_str
        End If
        vblevel_str = ""
        If Me._dic定数.ContainsKey("出力住所") = True Then
            vblevel_str = _dic定数.Item("出力住所")
        End If
        If Not String.IsNullOrWhiteSpace(vblevel_str) Then
            GcSp.Cells(3, 13).Text = vblevel_str
        End If
        vblevel_str = ""
        If Me._dic定数.ContainsKey("出力氏名") = True Then
            vblevel_str = _dic定数.Item("出力氏名")
        End If
        If Not String.IsNullOrWhiteSpace(vblevel_str) Then
            GcSp.Cells(5, 13).Text = vblevel_str
        End If

        'ヘッダー項目工事名
        Dim strダミー = ""

        ' The 工事名1 entry is itself a parameter string whose 項目値 field holds the name. A missing
        ' dictionary or key leaves strダミー empty, and the cell is not written.
        If 広島内訳設計書Data.dic基本項目 IsNot Nothing AndAlso 広島内訳設計書Data.dic基本項目.ContainsKey("工事名1") Then
            strダミー = sc.PrmGet(広島内訳設計書Data.dic基本項目.Item("工事名1"), "項目値")
        End If
        If Not String.IsNullOrWhiteSpace(strダミー) Then
            GcSp.Cells(7, 6).Text = strダミー
        End If

        ' A single wrapping, multi-line text type is shared by the name and place cells, so long
        ' text wraps inside the merged six-column span.
        Dim cltext As New TextCellType
        cltext.TextWrapping = TextWrapping.Wrap
        cltext.Multiline = True

        ' The project name and place cells each merge six columns and share one wrapping text
        ' type.
        Dim c1 As Cell = GcSp.Cells(7, 6)
        c1.ColumnSpan = 6
        c1.RowSpan = 1
        c1.HorizontalAlignment = CellHorizontalAlignment.Left
        c1.VerticalAlignment = CellVerticalAlignment.Center
        c1.CellType = cltext

        'ヘッダー項目工事場所
        strダミー = ""

        If 広島内訳設計書Data.dic基本項目 IsNot Nothing AndAlso 広島内訳設計書Data.dic基本項目.ContainsKey("工事場所1") Then
            strダミー = sc.PrmGet(広島内訳設計書Data.dic基本項目.Item("工事場所1"), "項目値")
        End If
        If Not String.IsNullOrWhiteSpace(strダミー) Then
            GcSp.Cells(8, 6).Text = strダミー
        End If
        c1 = GcSp.Cells(8, 6)
        c1.ColumnSpan = 6
        c1.RowSpan = 1
        c1.HorizontalAlignment = CellHorizontalAlignment.Left
        c1.VerticalAlignment = CellVerticalAlignment.Center
        c1.CellType = cltext

        ' Running sums for the 合算 total rows. They carry across rows until they are written out as
        ' synthetic rows or reset.
        Dim 工事合計 As Decimal = 0
        Dim 契約保証費計 As Decimal = 0

        Dim intIDdummy As Integer
        ' Dummy IDs start 100 above the largest hierarchy key so they cannot meet a real ID, e.g.
        ' max key 250 gives 350. Max throws on an empty dicKaiso.
        intIDdummy = CInt(dicKaiso.Keys.Max + 100)

        '根　機械器具　建設機械　仮設材

        If (lst根ID Is Nothing) Then
            lst根ID = New List(Of Decimal)()
        End If
        lst根ID.Clear()
        If (lst直工Ids Is Nothing) Then
            lst直工Ids = New List(Of Decimal)()
        End If
        lst直工Ids.Clear()
        ' The ordering pass starts with no pending root.
        nkaisoDirty = -1

        ' Declared outside both loops. After the ordering pass it still holds the last key, and
        ' the main loop then reuses it as its own loop variable.
        Dim nkaiso As Decimal
        For Each kv As KeyValuePair(Of Decimal, String) In dicKaiso
            nkaiso = kv.Key
            Dim strMeisaiInfo As String = kv.Value

            ' "直工ルート" is tested before "直工" because it also starts with "直工". Each root is held
            ' back, and its 直工 rows are queued ahead of it when the next root arrives or the loop
            ' ends. Keys 1 root, 2 直工, 3 直工, 4 root give 2, 3, 1. A root is queued only if its
            ' group has at least one 直工 row. Other kinds are queued at once, so with 1 root, 2 直工,
            ' 3 経費 the order is 3, 2, 1.
            If (sc.PrmGet(strMeisaiInfo, "明細種別").StartsWith("直工ルート")) Then
                If (Not (lst直工Ids) Is Nothing) AndAlso (lst直工Ids.Count > 0) Then
                    lst根ID.AddRange(lst直工Ids)
                    lst直工Ids.Clear()
                    ' A group that comes before any root has no pending root, so only its 直工 keys
                    ' are queued. For example, keys 1 直工, 2 root, 3 直工 give 1, 3, 2.
                    If (nkaisoDirty >= 0) Then
                        lst根ID.Add(nkaisoDirty)
                    End If
                End If
                ' The new root becomes pending until its group is flushed by the next root or by
                ' the end of the pass.
                nkaisoDirty = nkaiso
            ElseIf (sc.PrmGet(strMeisaiInfo, "明細種別").StartsWith("直工")) Then
                ' A kind starting with 直工 but not 直工ルート waits here for its root.
                lst直工Ids.Add(nkaiso)
            Else
                ' Keys of other kinds are queued where they stand, ahead of a root that is still
                ' pending and its waiting 直工 rows.
                lst根ID.Add(nkaiso)
            End If
        Next
        ' Flushes the last group, which has no following root to trigger it.
        If (Not (lst直工Ids) Is Nothing) AndAlso (lst直工Ids.Count > 0) Then
            lst根ID.AddRange(lst直工Ids)
            lst直工Ids.Clear()
            If (nkaisoDirty >= 0) Then
                lst根ID.Add(nkaisoDirty)
            End If
        End If

        ' From here nkaisoDirty holds the last key of dicKaiso rather than -1. The 福山市水道 header
        ' rows below are written only once it is -1 again, which a 経費 row sets.
        nkaisoDirty = nkaiso

        ' Main pass. Each key is checked, drawn and recorded in the order built above, with
        ' intRowOffset moving down the grid as rows are written.
        For Each nkaiso In lst根ID
            ' The key as an integer. This is the record ID used as the key in every map below.
            Dim idJoken As Integer = CInt(nkaiso)
            ' Always found, because every queued key came from dicKaiso.
            Dim strMeisaiInfo As String = dicKaiso(nkaiso)

            ' Fresh records for each row, handed to the output checks and value lookups. For 合算
            ' keys they are filled in by hand further down.
            Dim recU40Kijyun_Kaiso As New Row_U000_U040
            Dim recU40Taisyo_Kaiso As New Row_U000_U040

            Dim str親レコードID As String = (sc.PrmGet(strMeisaiInfo, "親レコードID"))
            Dim int親レコードID As Integer = -999
            ' A non-integer parent text gives -999, which the walk below and the child map both
            ' treat as having no parent.
            If Integer.TryParse(str親レコードID, int親レコードID) = False Then
                int親レコードID = -999
            End If

            ' Must run before the upward walk below, which follows these links. Add throws if the
            ' same ID is queued twice.
            dic孫To根ID.Add(idJoken, int親レコードID)

            ' The Kijyun list is indexed by hierarchy key. Key 0, negative keys and keys past the
            ' end skip labour collection.
            If (CInt(nkaiso) > 0) AndAlso (lstU000_U040_Kijyun.Count > CInt(nkaiso)) AndAlso (lstU000_U040_Kijyun(CInt(nkaiso)) IsNot Nothing) Then
                ' Only rows of 区分 D or E whose aggregation class is 1 count as labour. All other
                ' rows go straight to the output checks.
                If (lstU000_U040_Kijyun(CInt(nkaiso)).U040_A006_区分 = "D") OrElse (lstU000_U040_Kijyun(CInt(nkaiso)).U040_A006_区分 = "E") Then
                    If (lstU000_U040_Kijyun(CInt(nkaiso)).U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = 1) Then
                        '専用単価反映

                        Dim str明細仕様 = sc.KeywordHenkanToKey(sc.PrmGet(lstU000_U040_Kijyun(CInt(nkaiso)).U040_M900_M_予備2, "名称_編集"))
                        ' The trade name starts from the 名称_編集 field of 予備2 after keyword
                        ' conversion. It falls back to the plain name when that is empty.
                        If (str明細仕様 = "") Then
                            str明細仕様 = lstU000_U040_Kijyun(CInt(nkaiso)).U040_A011_名称
                        End If

                        ' The code used to look up the trade. Under 業務委託経費区分 output it is always
                        ' the 明細ID; otherwise it depends on the user ID.
                        Dim str明細ID As String
                        If (広島内訳設計書Data.Is広島県業務委託経費区分出力) Then
                            'IDは労務管理基準書を参照する
                            str明細ID = lstU000_U040_Kijyun(CInt(nkaiso)).U040_A001_明細ID
                        Else
                            ' User IDs starting "T0" are looked up by 明細ID. Any other user ID is
                            ' used as the code itself.
                            If (lstU000_U040_Kijyun(CInt(nkaiso)).U040_A004_ユーザーID IsNot Nothing) AndAlso (lstU000_U040_Kijyun(CInt(nkaiso)).U040_A004_ユーザーID.StartsWith("T0")) Then
                                str明細ID = lstU000_U040_Kijyun(CInt(nkaiso)).U040_A001_明細ID
                            Else
                                '労務は単価入力台帳を全て取得しているので単価入力台帳から参照する
                                str明細ID = lstU000_U040_Kijyun(CInt(nkaiso)).U040_A004_ユーザーID
                            End If
                        End If

                        ' Filled by the lookups below. From here on it is the key for every
                        ' per-trade map.
                        Dim str職種名称 As String = ""


                        ' Falls back to the display name when the code lookup gives an empty name.
                        ' When neither lookup finds the trade, the name is registered as a new
                        ' labour entry.
                        If 広島内訳設計書Data.Get労務職種名称Fromコード(str明細ID, str職種名称) Then
                            If (String.IsNullOrEmpty(str職種名称)) Then
                                str職種名称 = str明細仕様
                            End If
                        Else
                            If Not 広島内訳設計書Data.Get労務職種名称(str明細仕様, str職種名称) Then
                                str職種名称 = str明細仕様
                                広島内訳設計書Data.Add労務費(str職種名称, lstU000_U040_Kijyun(CInt(nkaiso)))
                            End If
                        End If
                        If (dic間接労務費Rows.ContainsKey(str職種名称)) Then
                            dic間接労務費Rows(str職種名称).Add(CInt(nkaiso))
                        Else
                            Dim 項目List As New List(Of Integer)
                            項目List.Add(CInt(nkaiso))
                            dic間接労務費Rows.Add(str職種名称, 項目List)
                        End If


                        ' Climbs recorded parent links from this row until it reaches an ID
                        ' already in dic内訳明細, and files the trade under that ancestor. The current
                        ' row is added to dic内訳明細 only later in this pass, so the first match is
                        ' always an earlier row. An ID with no recorded parent (e.g. -999) ends
                        ' the walk without recording anything.
                        Dim idJyouken As Integer = CInt(nkaiso)
                        ' Marks the end of the upward walk. It is set only where the walk finds an
                        ' ancestor already drawn or an ID with no recorded parent.
                        Dim bln労務費等計発見 As Boolean = False
                        Do
                            If (dic内訳明細.ContainsKey(idJyouken)) Then
                                If (dic設計書明細To労務費リスト.ContainsKey(idJyouken)) Then
                                    ' Names are stored with the delimiter on both sides, e.g.
                                    ' "[_労_]大工[_労_]型枠工[_労_]", so Contains matches whole names
                                    ' only. Searching "[_労_]大工[_労_]" does not match inside
                                    ' "[_労_]型枠大工[_労_]".
                                    If (dic設計書明細To労務費リスト.Item(idJyouken).Contains("[_労_]" & str職種名称 & "[_労_]") = False) Then
                                        dic設計書明細To労務費リスト.Item(idJyouken) = dic設計書明細To労務費リスト.Item(idJyouken) & str職種名称 & "[_労_]"
                                    End If
                                Else
                                    ' The first trade for this ancestor starts the list with the
                                    ' delimiter on both sides, so later whole-name checks work
                                    ' from the start.
                                    dic設計書明細To労務費リスト.Add(idJyouken, "[_労_]" & str職種名称 & "[_労_]")
                                End If
                                ' The reverse map lists each ancestor ID once per trade, even when
                                ' many labour rows of that trade sit beneath it.
                                If (dic労務費一覧.ContainsKey(str職種名称)) Then
                                    If (dic労務費一覧.Item(str職種名称).Contains(idJyouken) = False) Then
                                        dic労務費一覧.Item(str職種名称).Add(idJyouken)
                                    End If
                                Else
                                    dic労務費一覧.Add(str職種名称, New List(Of Integer))
                                    dic労務費一覧.Item(str職種名称).Add(idJyouken)
                                End If

                                bln労務費等計発見 = True
                                Exit Do
                            ElseIf (dic孫To根ID.ContainsKey(idJyouken)) Then
                                ' Moves one level up. With links 57→40 and 40→12, where only 12
                                ' has already been drawn, the trade of row 57 is filed under 12.
                                idJyouken = dic孫To根ID(idJyouken)
                            Else
                                bln労務費等計発見 = True
                                Exit Do
                            End If
                        Loop While bln労務費等計発見 = False

                        ' The adopted rate name chooses how the rate is sourced. 見積単価 and "E" rows
                        ' use their own amount, while 専用単価 and "D" rows use a rate lookup.
                        Dim str採用単価名 As String = sc.PrmGet(lstU000_U040_Kijyun(CInt(nkaiso)).U040_M900_M_予備2, "採用単価名")

                        '単価入力単価設定
                        Dim bln設計単価なし As Boolean = False
                        Dim dec設計単価 As Decimal = 0
                        Dim dec初期単価 As Decimal = 0

                        ' For "E" rows or 見積単価, the first positive C014 amount becomes the trade's
                        ' input rate. Later rows for the same trade do not replace it.
                        If ((lstU000_U040_Kijyun(CInt(nkaiso)).U040_A006_区分) = "E") OrElse (str採用単価名 = "見積単価") Then
                            ' C014 is read as the row's own amount for the input rate, and the
                            ' design rate stays 0 on this path, so nothing is added to dic設計単価
                            ' from it.
                            dec初期単価 = lstU000_U040_Kijyun(CInt(nkaiso)).U040_C014_表題合計_経費明細_最低制限価格_調整金額
                            dec設計単価 = 0
                            If (dec初期単価 > 0) Then
                                If dic入力単価.ContainsKey(str職種名称) = False Then
                                    dic入力単価.Add(str職種名称, dec初期単価)
                                End If
                            End If
                        ElseIf (str採用単価名 = "専用単価") Then
                            If (iToYuy.Get専用単価(lstU000_U040_Kijyun(CInt(nkaiso)).U000_L000_設計書No, str明細ID, dec設計単価)) Then
                                '電文から取得する必要あり
                            End If
                        ElseIf ((lstU000_U040_Kijyun(CInt(nkaiso)).U040_A006_区分) = "D") Then
                            ' Runs only while the trade has no input rate. Success and failure
                            ' both mark the design rate as recorded, so it is stored below even
                            ' when it is 0.
                            If dic入力単価.ContainsKey(str職種名称) = False Then
                                ' On success, Get設計Tanka has filled dec設計単価. On failure, the row's
                                ' own C014 amount becomes the input rate when it is positive.
                                If (iToYuy.Get設計Tanka(str採用単価名, str明細ID, dec設計単価)) Then
                                    '単価データ取得
                                    bln設計単価なし = True
                                Else
                                    bln設計単価なし = True
                                    dec設計単価 = 0
                                    dec初期単価 = lstU000_U040_Kijyun(CInt(nkaiso)).U040_C014_表題合計_経費明細_最低制限価格_調整金額
                                    If (dec初期単価 > 0) Then
                                        If dic入力単価.ContainsKey(str職種名称) Then
                                            dic入力単価(str職種名称) = dec初期単価
                                        Else
                                            dic入力単価.Add(str職種名称, dec初期単価)
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            If (dec初期単価 > 0) Then
                                If dic入力単価.ContainsKey(str職種名称) = False Then
                                    dic入力単価.Add(str職種名称, dec初期単価)
                                End If
                            End If
                        End If
                        ' The first value stored for a trade is kept. A zero design rate is stored
                        ' only on the "D" path, and once stored it blocks a later positive rate
                        ' for that trade.
                        If (dec設計単価 > 0) Then
                            If dic設計単価.ContainsKey(str職種名称) = False Then
                                dic設計単価.Add(str職種名称, dec設計単価)
                            End If
                        Else
                            If bln設計単価なし Then
                                If dic設計単価.ContainsKey(str職種名称) = False Then
                                    dic設計単価.Add(str職種名称, dec設計単価)
                                End If
                            End If
                        End If

                        ' A missing unit price counts as 0, which the positive check below then
                        ' ignores.
                        Dim decC051PlusC052PlusC052等 As Decimal
                        If (lstU000_U040_Kijyun(CInt(nkaiso)).U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる.HasValue) Then
                            decC051PlusC052PlusC052等 = lstU000_U040_Kijyun(CInt(nkaiso)).U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる
                        Else
                            decC051PlusC052PlusC052等 = 0
                        End If
                        ' Only positive unit prices count, so an absent or zero price cannot pull
                        ' the minimum to 0. Rates 18000, 21000 and 19500 give Min 18000 and Max
                        ' 21000.
                        If decC051PlusC052PlusC052等 > 0 Then
                            If dic労務単価Max.ContainsKey(str職種名称) Then
                                If dic労務単価Max(str職種名称) < decC051PlusC052PlusC052等 Then
                                    dic労務単価Max(str職種名称) = decC051PlusC052PlusC052等
                                End If
                            Else
                                dic労務単価Max.Add(str職種名称, decC051PlusC052PlusC052等)
                            End If
                            If dic労務単価Min.ContainsKey(str職種名称) Then
                                If dic労務単価Min(str職種名称) > decC051PlusC052PlusC052等 Then
                                    dic労務単価Min(str職種名称) = decC051PlusC052PlusC052等
                                End If
                            Else
                                dic労務単価Min.Add(str職種名称, decC051PlusC052PlusC052等)
                            End If
                        End If

                    End If
                End If
            End If

            ' A result of -1 skips every later step for this row, including the grid output.
            ' Labour rate collection above has already run for it.
            If MeisaisyuturyokuHantei(dicKaiso(nkaiso), nkaiso, vblevel, recTemplateProperty, strLevel_Cyokuko, strLevel_Keihi, strLevel_Cyokuko_開始, strLevel_Keihi_開始, strMeisaiInfo, lstU000_U040_Kijyun, recU40Kijyun_Kaiso, lstU000_U040_Taisyo, recU40Taisyo_Kaiso, dicL002_L003) = -1 Then
                GoTo NextMeisai
            End If

            ' The second output check. A False result skips the row entirely: nothing is drawn or
            ' recorded, and it does not count toward progress.
            If Syosaijyoho_SyuturyokuHantei(recTemplateProperty, CInt(nkaiso), strMeisaiInfo, recU40Kijyun_Kaiso, dc明細ID, lstU000_U040_Kijyun, 100, dicL002_L003, lstU000_U040_Taisyo, recGI_U0_00U040_Kijyun_Heder, dicKaiso) Then

                '合算計をしない合算設計書　土木災害簡略版をのぞく
                If (Not 広島内訳設計書Data.Is合算設計書) OrElse (広島内訳設計書Data.帳票種類 = 広島県内訳書種類.土木災害簡略版) Then

                ElseIf (広島内訳設計書Data.Is合算設計書) AndAlso (広島内訳設計書Data.工事費計出力項目Mode = 2) AndAlso (sc.PrmGet(strMeisaiInfo, "明細種別") = "経費明細") Then

                    ' Reached only for 合算 sets in output mode 2, and only on 経費明細 rows; plain sets
                    ' and the 土木災害簡略版 report take no totals handling. A missing or non-numeric
                    ' design number gives 0, so the setting keys become "工事費計出力_0".
                    Dim cMeisai設計書No As String = sc.PrmGet(strMeisaiInfo, "設計番号")
                    If (cMeisai設計書No IsNot Nothing) AndAlso (IsNumeric(cMeisai設計書No)) Then
                        intKeihiDispSetteiNo = CInt(cMeisai設計書No)
                    Else
                        intKeihiDispSetteiNo = 0
                    End If


                    Dim str親ID As String
                    str親ID = sc.PrmGet(strMeisaiInfo, "親レコードID")
                    ' Parent ID handed to the synthetic total rows. A non-integer value gives
                    ' -999.
                    If Not Integer.TryParse(str親ID, intID直工根) Then intID直工根 = -999

                    Dim repLevel1名称 As String = sc.PrmGet(strMeisaiInfo, "レベル１名称")
                    ' Only project-total rows and the 契約保証費計 row get special handling. Any other
                    ' level-1 name is drawn as usual.
                    Select Case repLevel1名称
                        Case "工事合計", "工事費計"
                            ' The setting key is built from the design number, e.g. "工事費計出力_2".
                            ' 工事合計 keeps adding across 経費明細 rows until a 契約保証費計 row writes the
                            ' totals and resets both sums to 0.
                            If 広島内訳設計書Data.Dic工事費別出力設定 IsNot Nothing AndAlso 広島内訳設計書Data.Dic工事費別出力設定.ContainsKey("工事費計出力_" & intKeihiDispSetteiNo) Then
                                Dim retv = 広島内訳設計書Data.Dic工事費別出力設定("工事費計出力_" & intKeihiDispSetteiNo)
                                ' "出力する" renames the row to 工事費 and adds its C012 amount to the
                                ' sum. "出力しない" renames it to 工事費計 and drops the sum. Any other
                                ' value changes neither the name nor the sum.
                                If retv = "出力する" Then
                                    strMeisaiInfo = sc.PrmSet(strMeisaiInfo, "名称編集=* *工事費* *")
                                    If (lstU000_U040_Kijyun(CInt(nkaiso)).U040_C012_金額.HasValue) Then
                                        工事合計 = 工事合計 + lstU000_U040_Kijyun(CInt(nkaiso)).U040_C012_金額
                                    Else
                                        工事合計 = 工事合計 + 0
                                    End If
                                ElseIf retv = "出力しない" Then
                                    strMeisaiInfo = sc.PrmSet(strMeisaiInfo, "名称編集=* *工事費計* *")
                                    工事合計 = 0
                                End If
                            Else
                                工事合計 = 0
                            End If

                        ' The 契約保証費計 row is where collected sums may be written out as two
                        ' synthetic rows.
                        Case "契約保証費計"
                            If 広島内訳設計書Data.Dic工事費別出力設定 IsNot Nothing AndAlso 広島内訳設計書Data.Dic工事費別出力設定.ContainsKey("工事費計出力_" & intKeihiDispSetteiNo) Then

                                ' Any value other than "出力する" leaves the sum untouched and lets
                                ' this row be drawn as usual.
                                If 広島内訳設計書Data.Dic工事費別出力設定("工事費計出力_" & intKeihiDispSetteiNo) = "出力する" Then
                                    If (lstU000_U040_Kijyun(CInt(nkaiso)).U040_C012_金額.HasValue) Then
                                        契約保証費計 = 契約保証費計 + lstU000_U040_Kijyun(CInt(nkaiso)).U040_C012_金額
                                    Else
                                        契約保証費計 = 契約保証費計 + 0
                                    End If
                                    ' When 工事費合計出力 is absent or not "出力する", no total rows are
                                    ' written and neither sum is reset here. Both sums then keep
                                    ' growing into the next group.
                                    If 広島内訳設計書Data.Dic工事費別出力設定.ContainsKey("工事費合計出力_" & intKeihiDispSetteiNo) Then
                                        If 広島内訳設計書Data.Dic工事費別出力設定("工事費合計出力_" & intKeihiDispSetteiNo) = "出力する" Then

                                            ' Builds the parameter string for a synthetic 工事費計
                                            ' row, in the same key=value form as the real rows. It
                                            ' is passed to the sub as that row's output info.
                                            Dim sbTemp As New System.Text.StringBuilder
                                            sbTemp.Clear()
                                            sbTemp.Append("明細種別=経費明細;")
                                            ' The code field is a single tab character.
                                            sbTemp.Append("コード=" & vbTab & ";")
                                            sbTemp.Append("strA001=;")
                                            sbTemp.Append("ページ番号=0;階層の深さ=0;")
                                            sbTemp.Append("名称編集=* *工事費計* *;")
                                            sbTemp.Append("数量編集=-;")
                                            sbTemp.Append("単位編集=-;")
                                            sbTemp.Append("設計番号=")
                                            sbTemp.Append(intKeihiDispSetteiNo)
                                            sbTemp.Append(";最終階層=;")
                                            sbTemp.Append("出力=True;")
                                            sbTemp.Append("レベル１名称=合算工事費計;")
                                            sbTemp.Append("レベル名称=経費明細[レベル名称];")
                                            sbTemp.Append("カウントID=")
                                            ' The negated current ID keeps synthetic rows apart
                                            ' from real positive IDs, e.g. idJoken 57 gives カウントID
                                            ' -57. Both synthetic rows carry the same value.
                                            sbTemp.Append(0 - idJoken)
                                            Dim str出力情報 As String = sbTemp.ToString
                                            ' The synthetic record carries only the amount, which
                                            ' is the 工事合計 collected so far.
                                            Dim rec As New Row_U000_U040
                                            rec.U040_C012_金額 = 工事合計
                                            ' The first synthetic total row takes a fresh dummy
                                            ' ID, which is then advanced. The second reuses
                                            ' idJoken, and the current 契約保証費計 row is skipped, so
                                            ' it is not drawn itself.
                                            G2_GetAtaiData_Hiroshima_Sub(GcSp,
                            recTemplateProperty,
                            lstTemplateKomokuProperty,
                            rec,
                            Nothing,
                            lstU000_U040_Kijyun,
                            lstU000_U040_Taisyo,
                            lstHyomatuProperty,
                            intRowOffset,
                            intIDdummy,
                            intID直工根,
                            dic内訳明細,
                            dic直工数量,
                            dic直工IDs,
                            dic経費,
                            dic根ID,
                            str出力情報,
                            広島内訳設計書Data)
                                            ' Moves the dummy ID on, so a later synthetic or dummy
                                            ' row cannot take the same ID.
                                            intIDdummy = intIDdummy + 1
                                            ' Each synthetic row uses its own grid row, so the
                                            ' offset must advance before the second one is
                                            ' written.
                                            intRowOffset = intRowOffset + 1
                                            ' Keeps the grid at least one row past the next write
                                            ' position, e.g. offset 40 needs RowCount 41.
                                            If GcSp.RowCount < intRowOffset + 1 Then
                                                GcSp.RowCount = intRowOffset + 1
                                            End If

                                            sbTemp.Clear()
                                            sbTemp.Append("明細種別=経費明細;")
                                            sbTemp.Append("コード=" & vbTab & ";")
                                            sbTemp.Append("strA001=;")
                                            sbTemp.Append("ページ番号=0;階層の深さ=0;")
                                            sbTemp.Append("名称編集=* *契約保証費計* *;")
                                            sbTemp.Append("数量編集=-;")
                                            sbTemp.Append("単位編集=-;")
                                            sbTemp.Append("設計番号=")
                                            sbTemp.Append(intKeihiDispSetteiNo)
                                            sbTemp.Append(";最終階層=;")
                                            sbTemp.Append("出力=True;")
                                            sbTemp.Append("レベル１名称=合算契約保証費計;")
                                            sbTemp.Append("レベル名称=経費明細[レベル名称];")
                                            sbTemp.Append("カウントID=")
                                            sbTemp.Append(0 - idJoken)
                                            str出力情報 = sbTemp.ToString
                                            rec = New Row_U000_U040
                                            ' Carries the 契約保証費計 sum collected so far, including
                                            ' this row's own amount added above.
                                            rec.U040_C012_金額 = 契約保証費計
                                            G2_GetAtaiData_Hiroshima_Sub(GcSp,
                            recTemplateProperty,
                            lstTemplateKomokuProperty,
                            rec,
                            Nothing,
                            lstU000_U040_Kijyun,
                            lstU000_U040_Taisyo,
                            lstHyomatuProperty,
                            intRowOffset,
                            idJoken,
                            intID直工根,
                            dic内訳明細,
                            dic直工数量,
                            dic直工IDs,
                            dic経費,
                            dic根ID,
                            str出力情報,
                            広島内訳設計書Data)
                                            ' Advances past the second total row before both sums
                                            ' are reset.
                                            intRowOffset = intRowOffset + 1
                                            If GcSp.RowCount < intRowOffset + 1 Then
                                                GcSp.RowCount = intRowOffset + 1
                                            End If
                                            工事合計 = 0
                                            契約保証費計 = 0
                                            ' Skips the rest of this row, including the progress
                                            ' report and the cancel check, which run only for rows
                                            ' that reach them.
                                            GoTo NextMeisai

                                        End If
                                    End If
                                    ' With "出力する" the 契約保証費計 row itself is never drawn, whether or
                                    ' not the total rows were written.
                                    GoTo NextMeisai

                                End If
                            Else
                                契約保証費計 = 0
                            End If
                    End Select

                End If

                ' intKeihiDispSetteiNo is set only on the 合算 経費明細 path, so the flag goes under the
                ' last such number seen, or 0.
                If (lstU000_U040_Kijyun IsNot Nothing) AndAlso (CInt(nkaiso) >= 0) AndAlso
                    (lstU000_U040_Kijyun.Count > CInt(nkaiso)) AndAlso
                    (lstU000_U040_Kijyun(CInt(nkaiso)) IsNot Nothing) AndAlso
                    (lstU000_U040_Kijyun(CInt(nkaiso)).U040_A040_明細ユーザー集計区分 = "工場製作費") Then

                    広島内訳設計書Data.Has明細ユーザー集計区分工場製作費(intKeihiDispSetteiNo) = True
                    広島内訳設計書Data.Add明細ユーザー集計区分工場製作費明細(CInt(nkaiso))

                End If

                ' Counted only for rows that pass both output checks and are not consumed by the
                ' 合算 handling, so the bar can stop short of 100. With every row counted, the last
                ' one gives 20 + 100 × 0.8 = 100.
                intLoopCounter += 1

                Dim int_new_progres_valueV As Integer
                ' Maps progress onto 20–100. Row 50 of 200 gives 20 + 25 × 0.8 = 40.
                int_new_progres_valueV = (20 + ((CDbl(intLoopCounter) / CDbl(dicKaiso.Count)) * 100) * 80 / 100)
                ' The "初回" prefix is shown only on the first message, and only when intPageOffset
                ' is 1.
                If intProgressbarMax + intPageOffset = 1 And intMessageNo = "初回" Then
                    ' The first message reads like "初回20%", and later ones like "40%".
                    RaiseEvent ProgressBaer_changed(int_new_progres_valueV, intMessageNo & int_new_progres_valueV & "%")
                    intMessageNo = ""
                Else
                    RaiseEvent ProgressBaer_changed(int_new_progres_valueV, int_new_progres_valueV & "%")
                End If

                ' On cancel this returns True before any collected data is stored in 広島内訳設計書Data.
                If gintEsc = 2 Then
                    Return True
                End If

                ' A fresh helper built for each row. Here it is used only for the 合算 amount lookup
                ' below.
                Dim ian As New H2_Insatu_Kansu(Me._dic定数, 0, "")

                ' 合算 rows carry no detail record, so a one-line "式" item with quantity 1 is built.
                ' The amount is set only when the 合算経費名 value is numeric.
                If (nkaiso < 0) Then '合算設計書の場合
                    Dim str合算経費名 As String = ""
                    ' Resolves the 合算経費名 field through 経費_値の取得 into str合算経費名. Both records below
                    ' read the amount from that result.
                    ian.経費_値の取得(str合算経費名, sc.PrmGet(strMeisaiInfo, "合算経費名"), "")
                    If IsNumeric(str合算経費名) Then
                        recU40Kijyun_Kaiso.U040_C012_金額 = CDec(str合算経費名)
                    End If
                    ' The Kijyun and Taisyo records get the same display name, blank spec and
                    ' remarks, and a quantity of 1 式, so both sides of later lookups agree.
                    recU40Kijyun_Kaiso.U040_A011_名称 = sc.PrmGet(strMeisaiInfo, "合算表示名称")
                    recU40Kijyun_Kaiso.U040_A012_規格 = ""
                    recU40Kijyun_Kaiso.U040_A016_明細備考 = ""
                    recU40Kijyun_Kaiso.U040_M900_M_予備2 = ""
                    recU40Kijyun_Kaiso.U040_A014_単位 = "式"
                    recU40Kijyun_Kaiso.U040_C010_数量 = 1
                    If IsNumeric(str合算経費名) Then
                        recU40Taisyo_Kaiso.U040_C012_金額 = CDec(str合算経費名)
                    End If
                    recU40Taisyo_Kaiso.U040_A011_名称 = sc.PrmGet(strMeisaiInfo, "合算表示名称")
                    recU40Taisyo_Kaiso.U040_A012_規格 = ""
                    recU40Taisyo_Kaiso.U040_A016_明細備考 = ""
                    recU40Taisyo_Kaiso.U040_M900_M_予備2 = ""
                    recU40Taisyo_Kaiso.U040_A014_単位 = "式"
                    recU40Taisyo_Kaiso.U040_C010_数量 = 1
                End If

                ''直工根　機械器具　建設機械　仮設材判定
                str明細種別 = sc.PrmGet(strMeisaiInfo, "明細種別")
                ' Only the 福山市水道 report adds header rows at this point. Other report types go
                ' straight to drawing the row.
                Select Case 広島内訳設計書Data.帳票種類
                    Case Is = 広島県内訳書種類.福山市水道
                        ' Two filler rows (blank, then "直接工事費内訳書") go before the first 直工 row of a
                        ' run. Setting nkaisoDirty to 1 stops repeats until a 経費 row resets it to
                        ' -1.
                        If nkaisoDirty = -1 AndAlso str明細種別.StartsWith("直工") Then
                            nkaisoDirty = 1
                            Dim cltext2 As New TextCellType
                            ' A record used only to lock the filler row. It is not added to
                            ' dic内訳明細 or dic根ID, so the filler has no ID and cannot be traced back
                            ' from the grid.
                            Dim rec設積明細 As New Row_Sekisan_meisai
                            rec設積明細.RowIndex = intRowOffset
                            rec設積明細.名称 = "本工事費"
                            rec設積明細.明細種別 = "直工ルートダミー"
                            ' Column 1 of the filler is blanked and spans four columns, matching
                            ' the name cell of drawn rows.
                            GcSp.Cells(intRowOffset, 1).CellType = cltext2
                            GcSp.Cells(intRowOffset, 1).Text = ""
                            GcSp.Cells(intRowOffset, 1).ColumnSpan = 4
                            Disp_Preview_Hiroshima_Meisai_SSSet_Fukuyama(GcSp, intRowOffset, 広島内訳設計書Data.Is広島県業務委託経費区分出力, 広島内訳設計書Data.FukuyamaVersion)

                            GcSp.Cells(intRowOffset, 11).Value = Nothing
                            GcSp.Cells(intRowOffset, 11).Foreground = Brushes.Transparent
                            ' Columns 11 and 14–24 are cleared and made transparent so filler rows
                            ' show no amounts.
                            For i2 As Integer = 14 To 24
                                GcSp.Cells(intRowOffset, i2).Value = Nothing
                                GcSp.Cells(intRowOffset, i2).Foreground = Brushes.Transparent
                            Next
                            Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, rec設積明細)

                            ' Each filler takes its own grid row, so the first 直工 row lands two
                            ' rows below where it would otherwise be.
                            intRowOffset = intRowOffset + 1
                            If GcSp.RowCount < intRowOffset + 1 Then
                                GcSp.RowCount = intRowOffset + 1
                            End If

                            cltext2 = New TextCellType
                            rec設積明細 = New Row_Sekisan_meisai
                            rec設積明細.RowIndex = intRowOffset
                            rec設積明細.名称 = "本工事費"
                            rec設積明細.明細種別 = "直工ルートダミー"
                            GcSp.Cells(intRowOffset, 1).CellType = cltext2
                            ' The second filler carries the section heading in column 1.
                            GcSp.Cells(intRowOffset, 1).Text = "直接工事費内訳書"
                            GcSp.Cells(intRowOffset, 1).ColumnSpan = 4
                            Disp_Preview_Hiroshima_Meisai_SSSet_Fukuyama(GcSp, intRowOffset, 広島内訳設計書Data.Is広島県業務委託経費区分出力, 広島内訳設計書Data.FukuyamaVersion)

                            GcSp.Cells(intRowOffset, 11).Value = Nothing
                            GcSp.Cells(intRowOffset, 11).Foreground = Brushes.Transparent
                            For i2 As Integer = 14 To 24
                                GcSp.Cells(intRowOffset, i2).Value = Nothing
                                GcSp.Cells(intRowOffset, i2).Foreground = Brushes.Transparent
                            Next
                            Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, rec設積明細)

                            intRowOffset = intRowOffset + 1
                            If GcSp.RowCount < intRowOffset + 1 Then
                                GcSp.RowCount = intRowOffset + 1
                            End If

                        ElseIf (str明細種別.StartsWith("経費")) Then
                            nkaisoDirty = -1
                        End If
                End Select

                Dim int列Index As Integer
                ' A missing or non-integer depth skips all output for the row: no cells, no
                ' dictionary entries and no row advance. The row still counts toward progress.
                If Integer.TryParse(sc.PrmGet(strMeisaiInfo, "階層の深さ"), int列Index) = False Then
                    int列Index = -1
                Else
                    ' Always 0 here. It is still added into every depth-based column calculation
                    ' below.
                    Dim int_Offset As Integer = 0

                    Dim bln空行にスペース入力 As Boolean = False

                    ' Describes the name field to G2_SS_GetAtai. The output condition is chosen
                    ' from the depth.
                    Dim cTempLate As New TemplateKomokuProperty
                    With cTempLate
                        .エクセルシート番号 = 1
                        .セクション = "明細"
                        .フィールド名 = "明細名称"
                        .項目名 = "名称"
                        .座標 = "7:6"

                        ' Depths 0–5 map to レベル０–レベル５. Any other depth gives no output condition.
                        Select Case int列Index + int_Offset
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

                    Dim str明細名称 As String = ""

                    ' On a False result str明細名称 stays empty, and an empty name is written to the
                    ' grid.
                    If G2_SS_GetAtai(recTemplateProperty, cTempLate, lstHyomatuProperty, recU40Kijyun_Kaiso, recU40Taisyo_Kaiso, lstU000_U040_Kijyun, lstU000_U040_Taisyo, dtU000_U040_Jyouken, str明細名称, strMeisaiInfo, 0) Then
                        If str明細名称 IsNot Nothing Then
                            ' Hierarchy count numbers 10–19, 110–119 and 210–219 always show as
                            ' "直接工事費計", e.g. 115.
                            If (recU40Kijyun_Kaiso.U000_L002_設計書階層カウントNo >= 10 AndAlso recU40Kijyun_Kaiso.U000_L002_設計書階層カウントNo < 20) OrElse ((recU40Kijyun_Kaiso.U000_L002_設計書階層カウントNo >= 110 AndAlso recU40Kijyun_Kaiso.U000_L002_設計書階層カウントNo < 120)) OrElse (recU40Kijyun_Kaiso.U000_L002_設計書階層カウントNo >= 210 AndAlso recU40Kijyun_Kaiso.U000_L002_設計書階層カウントNo < 220) Then
                                str明細名称 = "直接工事費計"
                            End If

                            If cTempLate.置換情報.Length > 0 Then
                                str明細名称 = ChikanJyoho(cTempLate, str明細名称, str明細名称, (sc.PrmGet(strMeisaiInfo, "明細種別")))
                            End If
                        End If
                    End If
                    ' Reset for each row, so blanking chosen for the previous row does not carry
                    ' over.
                    blln単価入力以外_積上 = False
                    ' True when the name must share column 7 with the spec.
                    Dim flg経費項目名 = False

                    Dim cltext2 As New TextCellType
                    If 広島内訳設計書Data.帳票種類 = 広島県内訳書種類.福山市水道 Then
                        ' Root rows take the name in column 1, with unit, quantity and amounts
                        ' blanked.
                        If str明細種別.StartsWith("直工ルート") Then
                            int_名称列 = 1
                            GcSp.Cells(intRowOffset, 11).Foreground = Brushes.Transparent
                            For i2 As Integer = 14 To 24
                                GcSp.Cells(intRowOffset, i2).Value = Nothing
                                GcSp.Cells(intRowOffset, i2).Foreground = Brushes.Transparent
                            Next
                            blln単価入力以外_積上 = True

                        ElseIf str明細種別.StartsWith("直工積上") Then
                            ' Depths 0 and 1 are summary rows: name in column 1 with unit and
                            ' quantity blanked. Depth 4 and deeper puts name and spec together in
                            ' column 7.
                            Select Case int列Index
                                Case = 0
                                    int_名称列 = 1
                                    blln単価入力以外_積上 = True
                                Case = 1
                                    int_名称列 = 1
                                    blln単価入力以外_積上 = True
                                Case = 2
                                    int_名称列 = 5
                                Case = 3
                                    int_名称列 = 6
                                Case Is >= 4
                                    flg経費項目名 = True
                                    int_名称列 = 7
                                Case Else
                                    int_名称列 = 7
                            End Select
                            ' The name is written here and written again after the branch, to the
                            ' same column.
                            GcSp.Cells(intRowOffset, int_名称列).CellType = cltext2
                            GcSp.Cells(intRowOffset, int_名称列).Text = str明細名称

                        ElseIf str明細種別.StartsWith("経費明細") Then
                            ' For 経費明細 rows, depth 0 goes to column 1, depth 1 to column 5 and
                            ' depth 2 to column 6. Depth 3 and deeper go to column 7, together
                            ' with the spec.
                            Select Case int列Index
                                Case = 0
                                    int_名称列 = 1
                                Case = 1
                                    int_名称列 = 5
                                Case = 2
                                    int_名称列 = 6
                                Case Is >= 3
                                    flg経費項目名 = True
                                    int_名称列 = 7
                                Case Else
                                    flg経費項目名 = True
                                    int_名称列 = 7
                            End Select
                        ElseIf str明細種別.StartsWith("経費積上") Then
                            ' Depth 0 has no case of its own and falls to column 7.
                            Select Case int列Index
                                Case = 1
                                    int_名称列 = 6
                                Case = 2
                                    flg経費項目名 = True
                                    int_名称列 = 7
                                Case Is >= 3
                                    flg経費項目名 = True
                                    int_名称列 = 7
                                Case Else
                                    flg経費項目名 = True
                                    int_名称列 = 7
                            End Select
                        Else
                            ' Any other kind names the row in column 1.
                            int_名称列 = 1
                        End If
                        GcSp.Cells(intRowOffset, int_名称列).CellType = cltext2
                        GcSp.Cells(intRowOffset, int_名称列).Text = str明細名称
                        ' Column 1 always spans four columns here, whichever column took the name.
                        GcSp.Cells(intRowOffset, 1).ColumnSpan = 4
                    Else
                        ' Outside 福山市水道 the name starts at column depth + 1 and spans to column 8
                        ' (業務委託経費区分) or column 6. Depth 2 gives column 3 with span 6 or 4.
                        GcSp.Cells(intRowOffset, int列Index + int_Offset + 1).CellType = cltext2
                        GcSp.Cells(intRowOffset, int列Index + int_Offset + 1).Text = str明細名称
                        If 広島内訳設計書Data.Is広島県業務委託経費区分出力 Then
                            GcSp.Cells(intRowOffset, int列Index + int_Offset + 1).ColumnSpan = 8 - (int列Index + int_Offset)
                        Else
                            GcSp.Cells(intRowOffset, int列Index + int_Offset + 1).ColumnSpan = 6 - (int列Index + int_Offset)
                        End If

                    End If

                    ' The spec goes through the same lookup, using the 明細規格 field.
                    Dim str規格 As String = ""
                    '明細規格
                    cTempLate = New TemplateKomokuProperty
                    With cTempLate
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

                    ' The spec stays empty when the lookup fails.
                    If G2_SS_GetAtai(recTemplateProperty, cTempLate, lstHyomatuProperty, recU40Kijyun_Kaiso, recU40Taisyo_Kaiso, lstU000_U040_Kijyun, lstU000_U040_Taisyo, dtU000_U040_Jyouken, str規格, strMeisaiInfo, 0) Then
                        If str規格 IsNot Nothing Then
                            If cTempLate.置換情報.Length > 0 Then
                                str規格 = ChikanJyoho(cTempLate, str規格, str規格, str明細種別)
                            End If

                        End If
                    End If
                    ' Under 業務委託経費区分 output the spec is not written at all.
                    If Not (広島内訳設計書Data.Is広島県業務委託経費区分出力) Then
                        If flg経費項目名 = True Then
                            ' Name and spec are stacked in column 7, replacing the name already
                            ' written there.
                            GcSp.Cells(intRowOffset, 7).Text = str明細名称 & vbCrLf & str規格
                        Else
                            GcSp.Cells(intRowOffset, 7).CellType = cltext2
                            GcSp.Cells(intRowOffset, 7).Text = str規格
                            GcSp.Cells(intRowOffset, 7).HorizontalAlignment = CellHorizontalAlignment.Left
                        End If
                    End If

                    ' Unit and quantity always use columns 8 and 9, whatever column took the name.
                    Dim int_単位列 As Integer = 8
                    Dim int_数量列 As Integer = 9
                    '明細単位
                    Dim str単位名 As String = ""
                    cTempLate = New TemplateKomokuProperty
                    With cTempLate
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

                    If G2_SS_GetAtai(recTemplateProperty, cTempLate, lstHyomatuProperty, recU40Kijyun_Kaiso, recU40Taisyo_Kaiso, lstU000_U040_Kijyun, lstU000_U040_Taisyo, dtU000_U040_Jyouken, str単位名, strMeisaiInfo, 0) Then
                        If str単位名 IsNot Nothing Then
                            If cTempLate.置換情報.Length > 0 Then
                                str単位名 = ChikanJyoho(cTempLate, str単位名, str単位名, str明細種別)
                            End If
                            If (bln空行にスペース入力) Then
                                str単位名 = Nothing
                            End If
                        End If
                        ' Only applies when G2_SS_GetAtai succeeds. Otherwise the returned unit is
                        ' kept.
                        If (blln単価入力以外_積上) Then
                            str単位名 = Nothing
                        End If
                    End If
                    ' The unit is written even when it is empty, which replaces any text already
                    ' in the cell.
                    GcSp.Cells(intRowOffset, int_単位列).Text = str単位名
                    GcSp.Cells(intRowOffset, int_単位列).HorizontalAlignment = CellHorizontalAlignment.Center

                    '明細数量
                    Dim str明細数量 As String = ""
                    cTempLate = New TemplateKomokuProperty
                    With cTempLate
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

                    ' The return value is ignored. On failure the quantity keeps its initial empty
                    ' value.
                    G2_SS_GetAtai(recTemplateProperty, cTempLate, lstHyomatuProperty, recU40Kijyun_Kaiso, recU40Taisyo_Kaiso, lstU000_U040_Kijyun, lstU000_U040_Taisyo, dtU000_U040_Jyouken, str明細数量, strMeisaiInfo, 0)

                    If (bln空行にスペース入力) Then
                        str明細数量 = Nothing
                    End If
                    If (blln単価入力以外_積上) Then
                        str明細数量 = Nothing
                    End If
                    GcSp.Cells(intRowOffset, int_数量列).Text = str明細数量

                    '明細金額
                    Dim str明細金額 As String = ""
                    cTempLate = New TemplateKomokuProperty
                    With cTempLate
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


                    ' The return value is ignored here too. A failed lookup leaves the string
                    ' empty, and the parse below turns that into 0.
                    G2_SS_GetAtai(recTemplateProperty, cTempLate, lstHyomatuProperty, recU40Kijyun_Kaiso, recU40Taisyo_Kaiso, lstU000_U040_Kijyun, lstU000_U040_Taisyo, dtU000_U040_Jyouken, str明細金額, strMeisaiInfo, 0)
                    Dim dec明細金額 As Decimal
                    ' A non-numeric or empty amount shows as 0.
                    If Decimal.TryParse(str明細金額, dec明細金額) = False Then
                        dec明細金額 = 0
                    End If

                    Dim color色 As Brush
                    If (bln空行にスペース入力) Then
                        color色 = Brushes.Transparent
                    Else
                        color色 = Nothing
                    End If
                    ' The amount goes in as a Decimal value rather than as text.
                    GcSp.Cells(intRowOffset, 11).Value = dec明細金額
                    GcSp.Cells(intRowOffset, 11).Foreground = color色
                    ' Amount columns 15–24 start at 0. Column 14 is not touched here, unlike the
                    ' filler rows, which clear 14–24.
                    For i As Integer = 15 To 24
                        GcSp.Cells(intRowOffset, i).Value = 0
                        GcSp.Cells(intRowOffset, i).Foreground = color色
                    Next

                    ' The record of this row kept for later editing. It holds the ID, parent,
                    ' count ID, depth, name, grid row, kind, level-1 name and design number.
                    Dim rec変更After1 As New Row_Sekisan_meisai
                    rec変更After1.ID = idJoken
                    ' Re-read from this row, replacing any value left by the 合算 branch, so each
                    ' row records its own parent.
                    If Integer.TryParse(sc.PrmGet(strMeisaiInfo, "親レコードID"), intID直工根) = False Then
                        intID直工根 = -999
                    End If
                    Dim int_カウントID As Integer
                    ' A missing or non-integer カウントID becomes 0.
                    If Integer.TryParse(sc.PrmGet(strMeisaiInfo, "カウントID"), int_カウントID) = False Then
                        int_カウントID = 0
                    End If

                    ' A parent of -999 marks a row with no parent. Such a row is left out of
                    ' dic直工IDs and locks nothing.
                    rec変更After1.親ID = intID直工根
                    rec変更After1.カウントID = int_カウントID
                    rec変更After1.列Index = int列Index
                    rec変更After1.名称 = str明細名称
                    rec変更After1.RowIndex = intRowOffset
                    ' The kind is stored as written in the parameter string, and the checks that
                    ' follow compare against it.
                    rec変更After1.明細種別 = (sc.PrmGet(strMeisaiInfo, "明細種別"))
                    rec変更After1.レベル1名称 = (sc.PrmGet(strMeisaiInfo, "レベル１名称"))
                    rec変更After1.設計番号 = (sc.PrmGet(strMeisaiInfo, "設計番号"))

                    ' Design number "31" (cLevel 30 + 1) marks a 合算 item, whose display name
                    ' replaces レベル1名称.
                    If rec変更After1.設計番号 = CStr(cLevel + 1) Then '日本語で記載がある場合が考えられる
                        rec変更After1.レベル1名称 = sc.PrmGet(strMeisaiInfo, "合算項目名称")
                    End If

                    ' An empty design number is stored as 1.
                    If rec変更After1.設計番号 = "" Then
                        rec変更After1.設計番号 = 1
                    End If

                    If (rec変更After1.明細種別 = "経費明細") Then
                        ' Keys take the form "2設計番号_現場管理費", and the first ID per key is kept.
                        ' Steel-bridge variants are also stored under the bare prefix so lookups
                        ' by base name find them.
                        Dim strKey As String = rec変更After1.設計番号 & "設計番号_" & rec変更After1.レベル1名称
                        If dic経費.ContainsKey(strKey) = False Then
                            dic経費.Add(strKey, idJoken)
                        End If
                        If (rec変更After1.レベル1名称.StartsWith("間接労務費（鋼橋製作工）")) Then
                            strKey = rec変更After1.設計番号 & "設計番号_間接労務費（鋼橋製作工）"
                            If dic経費.ContainsKey(strKey) = False Then
                                dic経費.Add(strKey, idJoken)
                            End If
                        ElseIf (rec変更After1.レベル1名称.StartsWith("工場管理費（鋼橋製作工）")) Then
                            strKey = rec変更After1.設計番号 & "設計番号_工場管理費（鋼橋製作工）"
                            If dic経費.ContainsKey(strKey) = False Then
                                dic経費.Add(strKey, idJoken)
                            End If
                        End If
                    End If
                    Try
                        ' Each child ID is listed under its parent. A 直工ルート row is locked itself.
                        ' Any other non-経費 child locks its parent's row, which must already be in
                        ' dic内訳明細.
                        If intID直工根 <> -999 Then
                            ' Example: rows 40 and 41 that both have parent 12 give dic直工IDs(12) =
                            ' {40, 41}.
                            If dic直工IDs.ContainsKey(intID直工根) Then
                                If Not dic直工IDs(intID直工根) Is Nothing Then dic直工IDs(intID直工根).Add(rec変更After1.ID)
                            Else
                                Dim lstdic直工 As New List(Of Integer)
                                lstdic直工.Add(rec変更After1.ID)
                                dic直工IDs.Add(intID直工根, lstdic直工)
                            End If

                            If (rec変更After1.明細種別 <> "経費明細") Then
                                If rec変更After1.明細種別.StartsWith("直工ルート") Then
                                    ' A root row is locked straight away, and it is locked again
                                    ' after it is recorded.
                                    Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, rec変更After1)

                                ElseIf dic内訳明細.ContainsKey(intID直工根) Then
                                    ' Locks the parent's row, so a parent with drawn children
                                    ' cannot be edited.
                                    Dim data As Row_Sekisan_meisai = dic内訳明細(intID直工根)
                                    If Not data Is Nothing Then Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, data)
                                End If
                            End If
                        End If

                    Catch exs As Exception
                        ' An error here is shown to the user and the row is still recorded below.
                        MessageBox.Show(exs.ToString)
                    End Try

                    ' Add throws on a repeated ID. dic根ID maps grid row to ID; each row index is
                    ' unique because the offset always advances after a row is recorded.
                    dic内訳明細.Add(idJoken, rec変更After1)
                    dic根ID.Add(intRowOffset, idJoken)
                    ' The same styling call is made for every report type, using the 業務委託 flag and
                    ' the 福山市水道 version.
                    Disp_Preview_Hiroshima_Meisai_SSSet_Fukuyama(GcSp, intRowOffset, 広島内訳設計書Data.Is広島県業務委託経費区分出力, 広島内訳設計書Data.FukuyamaVersion)

                    ' Which 経費明細 rows stay editable depends on the report type. A row that fails
                    ' its type's check is locked.
                    If rec変更After1.明細種別 = "経費明細" Then
                        Select Case 広島内訳設計書Data.帳票種類
                            Case 広島県内訳書種類.業務委託土木
                                If Disp_Preview_Hiroshima_経費明細入力対象Check_業務委託土木(rec変更After1) = False Then
                                    Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, rec変更After1)
                                End If
                            Case 広島県内訳書種類.電気通信
                                ' For 電気通信, the 一般管理費計 row is always locked, without consulting
                                ' the general check.
                                If (rec変更After1.レベル1名称 = "一般管理費計") Then
                                    '電通　一般管理費計で特化してみる
                                    Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, rec変更After1)
                                ElseIf Disp_Preview_Hiroshima_経費明細入力対象Check(rec変更After1) = False Then
                                    Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, rec変更After1)
                                End If

                            Case 広島県内訳書種類.土木災害簡略版
                                If Disp_Preview_Hiroshima_経費明細入力対象Check_土木災害簡略版(rec変更After1) = False Then
                                    Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, rec変更After1)
                                End If
                            Case Else
                                If Disp_Preview_Hiroshima_経費明細入力対象Check(rec変更After1) = False Then
                                    Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, rec変更After1)
                                End If

                        End Select


                        If rec変更After1.名称 = "現場環境改善費" Then
                            Dim Declare_int_カウントID As Integer = rec変更After1.カウントID
                            Dim int経費レベル設定 = 広島内訳設計書Data.Get設定値("経費積上レベル")
                            Dim cnt2Leveltableは作成しない As Boolean = False
                            Dim cnt1Leveltableは作成しない As Boolean = False
                            Dim cnt3Leveltableは作成しない As Boolean = False
                            Select Case int経費レベル設定
                                Case "1", "1_内訳表"
                                    cnt1Leveltableは作成しない = True
                                Case "2", "2_内訳表"
                                    cnt2Leveltableは作成しない = True
                                Case "3", "3_内訳表"
                                    cnt3Leveltableは作成しない = True
                            End Select


                            For cnt2Level As Integer = 2 To 0
                                intIDdummy = intIDdummy + 1
                                intRowOffset = intRowOffset + 1
                                If GcSp.RowCount < intRowOffset + 1 Then
                                    GcSp.RowCount = intRowOffset + 1
                                End If
                                Dim rec変更After2 As New Row_Sekisan_meisai
                                rec変更After2.カウントID = intIDdummy
                                rec変更After2.親ID = Declare_int_カウントID
                                rec変更After2.名称 = str明細名称

                                rec変更After2.RowIndex = rec変更After1.RowIndex + (cnt2Level - 1)
                                rec変更After2.列Index = int列Index + cnt2Level - 1
                                rec変更After2.レベル1名称 = rec変更After1.レベル1名称 & "_レベル" & cnt2Level.ToString
                                rec変更After2.設計番号 = rec変更After1.設計番号
                                rec変更After2.明細種別 = (sc.PrmGet(strMeisaiInfo, "明細種別"))
                                Dim cltextD1 As New TextCellType
                                GcSp.Cells(intRowOffset, int列Index + int_Offset + 1 + cnt2Level - 1).CellType = cltextD1
                                GcSp.Cells(intRowOffset, int列Index + int_Offset + 1 + cnt2Level - 1).Text = str明細名称
                                If 広島内訳設計書Data.Is広島県業務委託経費区分出力 Then
                                    GcSp.Cells(intRowOffset, int列Index + int_Offset + 1 + cnt2Level - 1).ColumnSpan = 8 - (int列Index + int_Offset + cnt2Level - 1)
                                Else
                                    GcSp.Cells(intRowOffset, int列Index + int_Offset + 1 + cnt2Level - 1).ColumnSpan = 6 - (int列Index + int_Offset + cnt2Level - 1)
                                End If

                                If Not (広島内訳設計書Data.Is広島県業務委託経費区分出力) Then
                                    GcSp.Cells(intRowOffset, 7).CellType = cltextD1
                                    GcSp.Cells(intRowOffset, 7).Text = str規格
                                    GcSp.Cells(intRowOffset, 7).HorizontalAlignment = CellHorizontalAlignment.Left
                                End If
                                If Len(str明細数量) = 0 Then
                                    GcSp.Cells(intRowOffset, int_数量列).Text = "1"
                                Else
                                    GcSp.Cells(intRowOffset, int_数量列).Text = str明細数量
                                End If
                                If Len(str単位名) = 0 Then
                                    GcSp.Cells(intRowOffset, int_単位列).Text = "式"
                                Else
                                    GcSp.Cells(intRowOffset, int_単位列).Text = str単位名
                                End If
                                GcSp.Cells(intRowOffset, int_単位列).HorizontalAlignment = CellHorizontalAlignment.Center
                                GcSp.Cells(intRowOffset, 11).Value = dec明細金額
                                GcSp.Cells(intRowOffset, 11).Foreground = color色
                                For i As Integer = 15 To 24
                                    GcSp.Cells(intRowOffset, i).Value = 0
                                    GcSp.Cells(intRowOffset, i).Foreground = color色
                                Next
                                dic内訳明細.Add(intIDdummy, rec変更After2)
                                dic根ID.Add(intRowOffset, intIDdummy)
                                Disp_Preview_Hiroshima_Meisai_SSSet_Fukuyama(GcSp, intRowOffset, 広島内訳設計書Data.Is広島県業務委託経費区分出力, 広島内訳設計書Data.FukuyamaVersion)

                                If Disp_Preview_Hiroshima_経費明細入力対象Check(rec変更After1) = False Then
                                    Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, rec変更After2)
                                End If

                                Declare_int_カウントID = rec変更After2.カウントID
                            Next

                        End If


                    ElseIf (rec変更After1.明細種別.StartsWith("直工ルート")) Then
                        ' A root row is locked and followed by a blank filler row. The filler is
                        ' styled, emptied and locked like the header fillers, and the final
                        ' advance below moves past it.
                        Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, rec変更After1)
                        ' Advances first, so the filler gets its own grid row.
                        intRowOffset = intRowOffset + 1
                        If GcSp.RowCount < intRowOffset + 1 Then
                            GcSp.RowCount = intRowOffset + 1
                        End If
                        Dim cltext3 As New TextCellType
                        Dim rec設積明細 As New Row_Sekisan_meisai
                        rec設積明細.RowIndex = intRowOffset
                        rec設積明細.名称 = "本工事費"
                        rec設積明細.明細種別 = "直工ルートダミー"
                        GcSp.Cells(intRowOffset, 1).CellType = cltext3
                        GcSp.Cells(intRowOffset, 1).Text = ""
                        GcSp.Cells(intRowOffset, 1).ColumnSpan = 4
                        Disp_Preview_Hiroshima_Meisai_SSSet_Fukuyama(GcSp, intRowOffset, 広島内訳設計書Data.Is広島県業務委託経費区分出力, 広島内訳設計書Data.FukuyamaVersion)

                        GcSp.Cells(intRowOffset, 11).Value = Nothing
                        GcSp.Cells(intRowOffset, 11).Foreground = Brushes.Transparent
                        For i2 As Integer = 14 To 24
                            GcSp.Cells(intRowOffset, i2).Value = Nothing
                            GcSp.Cells(intRowOffset, i2).Foreground = Brushes.Transparent
                        Next
                        Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, rec設積明細)

                    ElseIf (rec変更After1.明細種別.StartsWith("直工積上")) Then
                        ' For the depth-1 "直接工事費" row, the row just written has column 1 blanked,
                        ' its amounts cleared and hidden, and is locked.
                        If (rec変更After1.名称 = "直接工事費") AndAlso (rec変更After1.列Index = 1) Then
                            Dim cltext3 As New TextCellType
                            Dim rec設積明細 As New Row_Sekisan_meisai
                            rec設積明細.RowIndex = intRowOffset
                            rec設積明細.名称 = "　"
                            rec設積明細.明細種別 = "直工ルートダミー"
                            GcSp.Cells(intRowOffset, 1).CellType = cltext3
                            GcSp.Cells(intRowOffset, 1).Text = ""
                            GcSp.Cells(intRowOffset, 1).ColumnSpan = 4
                            Disp_Preview_Hiroshima_Meisai_SSSet_Fukuyama(GcSp, intRowOffset, 広島内訳設計書Data.Is広島県業務委託経費区分出力, 広島内訳設計書Data.FukuyamaVersion)

                            GcSp.Cells(intRowOffset, 11).Value = Nothing
                            GcSp.Cells(intRowOffset, 11).Foreground = Brushes.Transparent
                            For i2 As Integer = 14 To 24
                                GcSp.Cells(intRowOffset, i2).Value = Nothing
                                GcSp.Cells(intRowOffset, i2).Foreground = Brushes.Transparent
                            Next
                            Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, rec設積明細)
                        End If
                    End If
                    ' Moves to the next free row, growing the grid so it keeps one spare row.
                    intRowOffset = intRowOffset + 1
                    If GcSp.RowCount < intRowOffset + 1 Then
                        GcSp.RowCount = intRowOffset + 1
                    End If
                End If
            End If
' Target for every skip above. Jumps land here and continue with the next key.
NextMeisai:
        Next  '根のLoop 

        If (広島内訳設計書Data Is Nothing) Then
            広島内訳設計書Data = New H2_HiroshimaUtiwake
        End If

        ' The collected dictionaries replace any earlier ones and are what later editing reads.
        ' They hold only rows that passed the output checks.
        With 広島内訳設計書Data
            ' These assignments hand over the maps themselves, which later editing then reads in
            ' place of any earlier ones.
            .設計書明細Data = dic内訳明細
            .設計書明細SS行Data = dic根ID
            .設計書子明細IDs = dic直工IDs
            .設計書経費Data = dic経費
            .労務単価Max = dic労務単価Max
            .労務単価Min = dic労務単価Min
            .設計単価 = dic設計単価
            .入力単価 = dic入力単価

            .dic設計書明細To労務費リスト = dic設計書明細To労務費リスト
            .dic労務費一覧 = dic労務費一覧

            .Dic機器単体費直工明細 = fn
        End With

#End Region
        Return True

    End Function
#End Region
End Class
