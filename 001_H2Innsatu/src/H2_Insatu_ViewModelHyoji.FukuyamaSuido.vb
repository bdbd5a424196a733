' Builds the Fukuyama water-works itemized breakdown preview on a GcSpreadGrid. Header cells come
' from _dic定数 and the basic items of 広島内訳設計書Data. The keys of dicKaiso are then reordered and
' walked once, and each printable entry draws sheet rows through G2_SS_GetAtai,
' G2_GetAtaiData_Hiroshima_Sub and the Disp_Preview_Hiroshima_* helpers. MeisaiRowIdx is the
' shared row cursor, and GcSp.RowCount is kept at least one row beyond it. The walk also gathers
' labor unit-price data plus parent/child and row-to-ID maps, handed to 広島内訳設計書Data at the end; an
' ancestor must be recorded before its descendants are processed.
Imports System.Text
Imports System.Windows.Media
Imports GrapeCity.Windows.SpreadGrid
Imports SkClasses
Imports SkClasses.Common
Imports H2Classes.Model
Imports H2.Innsatu.H2_Insatu

Partial Public Class H2_Insatu_ViewModelHyoji
    Implements IDisposable, System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' 広島県（水道局・福山市水道）用の印刷プレビュー
    ''' </summary>
    ''' <param name="GcSp">内訳書再現 プレビュー用シート</param>
    ''' <param name="recTemplateProperty">内訳書再現テンプレート(B)</param>
    ''' <param name="lstTemplateKomokuProperty">内訳書再現テンプレート項目一覧</param>
    ''' <param name="lstU000_U040_Kijyun"></param>
    ''' <param name="lstU000_U040_Taisyo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function G2_GetAtaiData_Hiroshima_FukuyamaSuido(ByVal GcSp As GcSpreadGrid,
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
        ' Ret becomes True both on normal completion and on the early return taken when gintEsc is
        ' 2. A True result therefore does not by itself mean the collected maps were stored in
        ' 広島内訳設計書Data, because the cancel path returns before that hand-off.
        Dim Ret As Boolean = False
        ' Used only for unit-price lookups in the labor section: Get専用単価 for the 専用単価 case and
        ' Get設計Tanka for 区分 D rows.
        Dim cls As New H2_Insatu_ViewModel
        ' Reads and edits the semicolon-separated name=value strings that each dicKaiso entry
        ' holds (PrmGet, PrmSet) and normalises names with KeywordHenkanToKey; the combined-total
        ' rows built below use the same format.
        Dim cSS As New Common.SkStringMath.SkStringData
        ' Keyed by hierarchy ID, this holds the Row_Sekisan_meisai recorded for every row actually
        ' drawn. A row is added only after its own parent lookups are done, so during its own
        ' iteration it can find its ancestors but never itself. The labor scope search relies on
        ' this to stop at the nearest drawn ancestor. It becomes 設計書明細Data.
        Dim dicSekisan_meisai_moto As New Dictionary(Of Integer, Row_Sekisan_meisai)
        Dim dicSekisan_meisai_moto_経費 As New Dictionary(Of String, Integer)
        Dim lstSekisan_meisai_moto_追加 As New List(Of Row_Sekisan_meisai)
        ' Maps "<設計番号>設計番号_<レベル１名称>" to the hierarchy ID of the first 経費明細 row with that key;
        ' later duplicates are ignored. It becomes 設計書経費Data.
        Dim dicSekisan_meisai_Keihi_Index As New Dictionary(Of String, Integer)
        ' Maps a parent ID to the IDs of its drawn children, in drawing order; rows whose parent
        ' is -999 are never listed. It becomes 設計書子明細IDs.
        Dim dicSekisan_meisai_SyosaiId As New Dictionary(Of Integer, List(Of Integer))
        ' Maps a sheet row index to the hierarchy ID drawn there, including invented rows that
        ' take IDs from max_dickaiso. It becomes 設計書明細SS行Data.
        Dim dicSekisan_meisai_SyosaiId_Ans As New Dictionary(Of Integer, Integer)
        Dim lstSekisan_meisai_Sisyo_Kmk As New List(Of Integer)
        Dim dicSekisan_meisai_Sisyo_Kmk As New Dictionary(Of String, String)
        ' Maps hierarchy ID to parent ID for every key visited, printable or not. It is filled at
        ' the top of each iteration so the labor scope walk can climb through rows that were never
        ' drawn.
        Dim dicSekisan_meisai_OyaId As New Dictionary(Of Integer, Integer)
        ' Only compared against 設計番号: a row whose 設計番号 equals Row_Count + 1, that is "31", takes
        ' its level-1 name from 合算項目名称 instead.
        Dim Row_Count As Integer = 30
        Dim RowIdx As Decimal = -1
        Dim Page_No_Before As Integer = -1
        If strLevel_Cyokuko Is Nothing Then strLevel_Cyokuko = ""
        If strLevel_Keihi Is Nothing Then strLevel_Keihi = ""
        Dim cnt As Integer = 0
        ' While it still holds "初回", the first progress message is prefixed with it; it is then
        ' cleared, so later messages show only the percentage.
        Dim strProgressBarMsg_Key As String = "初回"
        Dim i_Page As Integer = 0
        Dim i_設計書番号 As Integer
        Dim recU000_U040_Gassan_Taisyo As H2Classes.Model.Row_U000_U040
        Dim Dic機器単体費直接工事費 As Dictionary(Of String, Integer)

        Dim tblU000_U040 = New Tbl_U000_U040()
        Dim dtbcTblU000_U040 As New DataTable
        ' An empty DataTable given the U000/U040 columns; the same instance is passed to every
        ' G2_SS_GetAtai call below.
        tblU000_U040.DecleretblU000_U040(dtbcTblU000_U040)

        Dim MeisaiRowIdx As Integer = 14
        ' First detail row of the sheet is row 14 plus the offset the design data reports; for
        ' example, an offset of 2 starts drawing at row 16. Every drawn row advances this cursor
        ' by one.
        MeisaiRowIdx = 14 + 広島内訳設計書Data.Get内訳明細開始RowOffset()

        Dim ParentID As Integer = 0

        Dim dicCol_Index As New SkClasses.Common.Dictionary
        Dim strColumnMiss As String = ""

        Dim intReccolNo As Integer

        ' Maps a labor key to the hierarchy IDs of the labor rows that resolved to it, in visit
        ' order. It becomes dic労務費一覧.
        Dim dic単価_労務費の標準 As New Dictionary(Of String, System.Collections.Generic.List(Of Integer))
        ' Maps a drawn ancestor ID to a delimited list of labor keys found beneath it, such as
        ' "[_労_]A[_労_]B[_労_]" after keys A and B, with each key listed once. It becomes
        ' dic設計書明細To労務費リスト.
        Dim dic親スコープ_労務費明細 As New Dictionary(Of Integer, String)
        ' Maps a labor key to the drawn ancestor IDs under which it appears, each ID once; it is
        ' the inverse of the previous map.
        Dim dic労務単価の内訳表 As New Dictionary(Of String, System.Collections.Generic.List(Of Integer))
        ' These four maps hold, per labor key: the largest and smallest positive C011 value seen,
        ' the design price stored first and the input price. They are handed over as 労務単価Max,
        ' 労務単価Min, 設計単価 and 入力単価.
        Dim dic労務単価の内訳表_労務単価Max As New Dictionary(Of String, Decimal)
        Dim dic労務単価の内訳表_労務単価Min As New Dictionary(Of String, Decimal)
        Dim dic労務単価の内訳表_設計単価 As New Dictionary(Of String, Decimal)
        Dim dic労務単価の内訳表_入力単価 As New Dictionary(Of String, Decimal)
        Dim intReccolNo_親カウントID As Integer
        ' Per-row flags reset before each row's name is placed. ToMojiSize marks name-only heading
        ' rows whose unit and quantity are blanked; MomeIsWrap makes column 7 show the name and
        ' the spec on two lines.
        Dim ToMojiSize As Boolean = False
        Dim MomeIsWrap As Boolean = False

        Dim 見積書発注者名 As String = ""

        ' One variable carries the company name, address and person name in turn and is reset to
        ' empty before each lookup. A missing or blank constant leaves the template cell in column
        ' 14 (row 4, 3 or 5) as it is.
        If _dic定数.ContainsKey("出力会社名") Then
            見積書発注者名 = _dic定数("出力会社名")
        End If

        If Not String.IsNullOrWhiteSpace(見積書発注者名) Then
            GcSp.Cells(4, 14).Text = 見積書発注者名
        End If

        見積書発注者名 = ""
        If _dic定数.ContainsKey("出力住所") Then
            見積書発注者名 = _dic定数("出力住所")
        End If

        If Not String.IsNullOrWhiteSpace(見積書発注者名) Then
            GcSp.Cells(3, 14).Text = 見積書発注者名
        End If

        見積書発注者名 = ""
        If _dic定数.ContainsKey("出力氏名") Then
            見積書発注者名 = _dic定数("出力氏名")
        End If

        If Not String.IsNullOrWhiteSpace(見積書発注者名) Then
            GcSp.Cells(5, 14).Text = 見積書発注者名
        End If

        '工事名1
        Dim 工事名1 As String

        ' 工事名1 stays Nothing when the basic-item dictionary is absent or lacks the key, and
        ' IsNullOrWhiteSpace then leaves cell (7,6) untouched. Otherwise the 項目値 field of the
        ' stored parameter string is written there.
        If 広島内訳設計書Data.dic基本項目 IsNot Nothing Then
            If 広島内訳設計書Data.dic基本項目 _
                .ContainsKey("工事名1") Then
                工事名1 = cSS.PrmGet(広島内訳設計書Data.dic基本項目("工事名1"), "項目値")
            End If
        End If
        If Not String.IsNullOrWhiteSpace(工事名1) Then
            '福山市水道
            GcSp.Cells(7, 6).Text = 工事名1
        End If


        ' One wrapping multi-line cell type is shared by the construction name and place cells.
        ' Both cells are merged six columns wide and aligned left and centre even when no text was
        ' written, so long names wrap inside the merged area.
        Dim textcell工事名にto明細名称 As New GrapeCity.Windows.SpreadGrid.TextCellType
        With textcell工事名にto明細名称
            .TextWrapping = Windows.TextWrapping.Wrap
            .Multiline = True
        End With

        With GcSp.Cells(7, 6)
            .ColumnSpan = 6
            .RowSpan = 1
            .HorizontalAlignment = CellHorizontalAlignment.Left
            .VerticalAlignment = CellVerticalAlignment.Center
            .CellType = textcell工事名にto明細名称
        End With

        '工事場所1
        Dim 工事場所1 As String

        ' Same lookup as for 工事名1, here for 工事場所1, written to cell (8,6).
        If 広島内訳設計書Data.dic基本項目 IsNot Nothing Then
            If 広島内訳設計書Data.dic基本項目 _
                .ContainsKey("工事場所1") Then
                工事場所1 = cSS.PrmGet(広島内訳設計書Data.dic基本項目("工事場所1"), "項目値")
            End If
        End If
        If Not String.IsNullOrWhiteSpace(工事場所1) Then
            GcSp.Cells(8, 6).Text = 工事場所1
        End If

        With GcSp.Cells(8, 6)
            .ColumnSpan = 6
            .RowSpan = 1
            .HorizontalAlignment = CellHorizontalAlignment.Left
            .VerticalAlignment = CellVerticalAlignment.Center
            .CellType = textcell工事名にto明細名称
        End With

        ' Running totals for the combined-book summary rows. Each 工事費計 or 契約保証費計 row whose setting
        ' is 出力する adds its C012 amount. Both totals are emitted and zeroed when a book also asks
        ' for 工事費合計出力, and a missing or 出力しない setting zeroes them.
        Dim ac合算工事費計 As Decimal = 0
        Dim ac合算契約保証費計 As Decimal = 0

        ' Start of the ID range for rows this method invents, such as combined totals and expanded
        ' levels. It sits 100 above the largest hierarchy key so invented IDs cannot collide with
        ' real keys; keys up to 250 give 350, and each invented row moves it on by one.
        ' Convert.ToInt32 rounds a fractional key, and an empty dicKaiso makes Max throw.
        Dim max_dickaiso As Integer = Convert.ToInt32(dicKaiso.Keys.Max + 100)
        Dim lst直工コード直接工事費 As List(Of Decimal)

        If lst直工コード直接工事費 Is Nothing Then
            lst直工コード直接工事費 = New List(Of Decimal)
        End If
        lst直工コード直接工事費.Clear()

        Dim lst直工コード直接工事費_順次 As List(Of Decimal)

        If lst直工コード直接工事費_順次 Is Nothing Then
            lst直工コード直接工事費_順次 = New List(Of Decimal)
        End If
        lst直工コード直接工事費_順次.Clear()
        Dim Dec直工コードルート As Decimal = -1
        Dim tmp_key As Decimal
        ' Builds the drawing order. Entries of a 直工 block are held back and emitted before the
        ' 直工ルート root that opened the block, so a root is drawn after its details; every other
        ' entry is emitted as soon as it is met. 直工ルート is tested first because it also starts with
        ' 直工. Example in dicKaiso order: 1 other, 5 root, 6 and 7 直工, 8 root, 9 直工, 20 other gives
        ' 1, 6, 7, 5, 20, 9, 8. Entry 20 goes out before the still-pending block of root 8.
        For Each kvp_忠実版 As KeyValuePair(Of Decimal, String) In dicKaiso
            tmp_key = kvp_忠実版.Key
            If cSS.PrmGet(kvp_忠実版.Value, "明細種別").StartsWith("直工ルート") Then
                '忠実版

                If lst直工コード直接工事費_順次 IsNot Nothing AndAlso
                                    lst直工コード直接工事費_順次.Count > 0 Then
                    lst直工コード直接工事費.AddRange(lst直工コード直接工事費_順次)
                    lst直工コード直接工事費_順次.Clear()
                    If Dec直工コードルート >= 0 Then
                        lst直工コード直接工事費.Add(Dec直工コードルート)
                    End If
                End If
                ' Remembers this root until its block is flushed. A root followed directly by
                ' another root, with no 直工 entry between them, is replaced here without ever being
                ' emitted.
                Dec直工コードルート = tmp_key
            ElseIf cSS.PrmGet(kvp_忠実版.Value, "明細種別").StartsWith("直工") Then
                lst直工コード直接工事費_順次.Add(tmp_key)
            Else
                lst直工コード直接工事費.Add(tmp_key)
            End If
        Next

        ' Flushes the last pending block and then its root after the loop, so the final 直工 block
        ' also appears, at the very end of the order.
        If lst直工コード直接工事費_順次 IsNot Nothing AndAlso
                            lst直工コード直接工事費_順次.Count > 0 Then
            lst直工コード直接工事費.AddRange(lst直工コード直接工事費_順次)
            lst直工コード直接工事費_順次.Clear()
            If Dec直工コードルート >= 0 Then
                lst直工コード直接工事費.Add(Dec直工コードルート)
            End If
        End If
        ' Reset to -1, so the 福山市水道 heading rows further down are drawn before the first 直工 row,
        ' and again after a 経費 row has set this back to -1.
        Dec直工コードルート = -1

        ' Holds the 工事費計出力 setting value; because it is declared as Object, the comparisons with
        ' 出力する and 出力しない are late-bound string comparisons.
        Dim KingakAtaiKM As Object
        '明細ループ start
        For Each IntID As Decimal In lst直工コード直接工事費
            ' Hierarchy keys are Decimal; CInt turns them into the row IDs used by all the maps
            ' and as the index into lstU000_U040_Kijyun. Negative keys denote combined-expense
            ' entries, which are handled further down.
            Dim intRow As Integer = CInt(IntID)

            Dim strHeaderInfo As String = dicKaiso(IntID)

            Dim recU000_U040 As New H2Classes.Model.Row_U000_U040

            Dim recU000_U040_Taisyo As New H2Classes.Model.Row_U000_U040

            ' Parent ID comes from the header string and is -999 when absent or not an integer;
            ' -999 is the no-parent marker throughout the method.
            Dim strOya_Id As String = cSS.PrmGet(strHeaderInfo, "親レコードID")
            Dim OyaID = -999
            If Not Integer.TryParse(strOya_Id, OyaID) Then
                OyaID = -999
            End If

            dicSekisan_meisai_OyaId.Add(intRow, OyaID)

            ' Labor gathering applies only to positive IDs inside the base list whose 区分 is D or E
            ' and whose aggregation class is 1. It runs before the printability checks, so labor
            ' rows feed the statistics even when they are not drawn.
            If intRow > 0 Then
                If lstU000_U040_Kijyun.Count > intRow AndAlso
                                        lstU000_U040_Kijyun(intRow) IsNot Nothing Then
                    If lstU000_U040_Kijyun(intRow).U040_A006_区分 = "D" OrElse
                                        lstU000_U040_Kijyun(intRow).U040_A006_区分 = "E" Then
                        If lstU000_U040_Kijyun(intRow).U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = 1 Then
                            '労務単価の内訳

                            Dim strMeisaiName_明細名称 As String = cSS.KeywordHenkanToKey(cSS.PrmGet(lstU000_U040_Kijyun(intRow).U040_M900_M_予備2, "名称_編集"))
                            If strMeisaiName_明細名称 = "" Then
                                '明細名称_編集がない場合は明細名称を採用（直工人力土工　労務単価内訳表）
                                strMeisaiName_明細名称 = lstU000_U040_Kijyun(intRow).U040_A011_名称
                            End If
                            ' Identity used for the labor-master lookup. It is the detail ID A001
                            ' when 業務委託経費区分出力 is set or when the user ID starts with T0, and the
                            ' user ID A004 otherwise.
                            Dim uniqueKey As String
                            If 広島内訳設計書Data.Is広島県業務委託経費区分出力 Then
                                uniqueKey = lstU000_U040_Kijyun(intRow).U040_A001_明細ID
                            Else
                                '見積用内訳書CSV版４でcodeの８桁目が"0"の場合は、"T"で始まるコードになるので対応追加（直工人力土工　労務単価内訳表）
                                If lstU000_U040_Kijyun(intRow).U040_A004_ユーザーID IsNot Nothing AndAlso
                                    lstU000_U040_Kijyun(intRow).U040_A004_ユーザーID.StartsWith("T0") Then
                                    uniqueKey = lstU000_U040_Kijyun(intRow).U040_A001_明細ID
                                Else
                                    uniqueKey = lstU000_U040_Kijyun(intRow).U040_A004_ユーザーID
                                End If
                            End If

                            ' Resolves the labor key by code first, using the row name when the
                            ' code matches but gives an empty name; failing that, by name. If
                            ' neither matches, the name itself becomes the key and the row is
                            ' registered through Add労務費, so an unknown labor type still gets its
                            ' own key.
                            Dim KeyName As String = ""
                            '労務単価のキーを取得
                            If 広島内訳設計書Data.Get労務職種名称Fromコード(uniqueKey, KeyName) Then
                                If String.IsNullOrEmpty(KeyName) Then
                                    KeyName = strMeisaiName_明細名称
                                End If
                            Else
                                If 広島内訳設計書Data.Get労務職種名称(strMeisaiName_明細名称, KeyName) Then
                                Else
                                    KeyName = strMeisaiName_明細名称
                                    広島内訳設計書Data.Add労務費(KeyName, lstU000_U040_Kijyun(intRow))
                                End If
                            End If

                            ' Groups every labor row ID under its key; for example, rows 40 and 55
                            ' that both resolve to key A give A → [40, 55].
                            If dic単価_労務費の標準.ContainsKey(KeyName) Then
                                dic単価_労務費の標準(KeyName).Add(intRow)
                            Else
                                Dim lst As New List(Of Integer)
                                lst.Add(intRow)
                                dic単価_労務費の標準.Add(KeyName, lst)
                            End If

                            ' Climbs the parent chain until it meets an ID already drawn (present
                            ' in dicSekisan_meisai_moto). That nearest drawn ancestor gets the key
                            ' added to its delimited list and is added to the key's ancestor list.
                            ' This row is recorded only later in the iteration, so the first step
                            ' always moves to the parent. Example: row 40 with parent 30 (not
                            ' drawn) and grandparent 12 (drawn) records key A under 12. If the
                            ' chain reaches an ID with no known parent, nothing is recorded.
                            Dim Dic親スコープ_労務費明細_intParentId As Integer = intRow
                            Dim blScOpe_end As Boolean = False

                            Do
                                If dicSekisan_meisai_moto.ContainsKey(Dic親スコープ_労務費明細_intParentId) Then
                                    If dic親スコープ_労務費明細.ContainsKey(Dic親スコープ_労務費明細_intParentId) Then
                                        ' The delimiter on both sides keeps one key from matching
                                        ' inside another. An existing list already ends with the
                                        ' delimiter, so appending key plus delimiter keeps the
                                        ' form: "[_労_]A[_労_]" becomes "[_労_]A[_労_]B[_労_]".
                                        If Not dic親スコープ_労務費明細(Dic親スコープ_労務費明細_intParentId).Contains(String.Concat("[_労_]",
                                                                            KeyName, "[_労_]")) Then

                                            dic親スコープ_労務費明細(Dic親スコープ_労務費明細_intParentId) = String.Concat(dic親スコープ_労務費明細(Dic親スコープ_労務費明細_intParentId), KeyName, "[_労_]")
                                        End If
                                    Else
                                        dic親スコープ_労務費明細.Add(Dic親スコープ_労務費明細_intParentId, String.Concat("[_労_]",
                                                                KeyName, "[_労_]"))
                                    End If

                                    If Not dic労務単価の内訳表.ContainsKey(KeyName) Then
                                        dic労務単価の内訳表.Add(KeyName, New List(Of Integer))
                                    End If
                                    If Not dic労務単価の内訳表(KeyName).Contains(Dic親スコープ_労務費明細_intParentId) Then
                                        dic労務単価の内訳表(KeyName).Add(Dic親スコープ_労務費明細_intParentId)
                                    End If
                                    blScOpe_end = True
                                    Exit Do
                                ElseIf dicSekisan_meisai_OyaId.ContainsKey(Dic親スコープ_労務費明細_intParentId) Then
                                    Dic親スコープ_労務費明細_intParentId = dicSekisan_meisai_OyaId(Dic親スコープ_労務費明細_intParentId)
                                Else      '親がない場合
                                    blScOpe_end = True
                                    Exit Do
                                End If
                            Loop Until blScOpe_end = True

                            ' 採用単価名 from the M900 parameter string chooses the price source. 区分 E
                            ' or 見積単価 takes the row's C014 value as input price, 専用単価 asks the
                            ' dedicated-price lookup, and 区分 D asks the design-price lookup.
                            Dim strKaisouName As String = cSS.PrmGet(lstU000_U040_Kijyun(intRow).U040_M900_M_予備2, "採用単価名")

                            Dim blTaniTanka As Boolean = False
                            Dim dec単価_単位当たり_設計単価 As Decimal = 0
                            Dim dec単価_単位当たり_入力単価 As Decimal = 0

                            If lstU000_U040_Kijyun(intRow).U040_A006_区分 = "E" OrElse
                                        strKaisouName = "見積単価" Then
                                '単価_単位当たり（見積単価）
                                dec単価_単位当たり_入力単価 = lstU000_U040_Kijyun(intRow).U040_C014_表題合計_経費明細_最低制限価格_調整金額.Value
                                dec単価_単位当たり_設計単価 = 0
                                ' For estimate prices the design price stays zero, and only a
                                ' positive C014 value is kept as input price; the first value
                                ' stored for a key wins.
                                If dec単価_単位当たり_入力単価 > 0 Then
                                    If Not dic労務単価の内訳表_入力単価.ContainsKey(KeyName) Then
                                        dic労務単価の内訳表_入力単価.Add(KeyName, dec単価_単位当たり_入力単価)
                                    End If
                                End If
                            ElseIf strKaisouName = "専用単価" Then
                                ' Only the design price the lookup yields matters here; its return
                                ' value does not change what follows, so a failed lookup leaves
                                ' the design price at zero.
                                If cls.Get専用単価(lstU000_U040_Kijyun(intRow).U000_L000_設計書No.Value, uniqueKey, dec単価_単位当たり_設計単価) Then

                                End If
                            ElseIf lstU000_U040_Kijyun(intRow).U040_A006_区分 = "D" Then
                                ' A key that already has an input price skips the design lookup.
                                ' When the lookup fails, blTaniTanka is still forced to True with
                                ' a zero design price, so the key gets a design-price entry
                                ' anyway. In that case the C014 value is used as the input price
                                ' when it is positive.
                                If dic労務単価の内訳表_入力単価.ContainsKey(KeyName) = True Then
                                Else
                                    blTaniTanka = cls.Get設計Tanka(strKaisouName, uniqueKey, dec単価_単位当たり_設計単価)
                                    If blTaniTanka = False Then
                                        blTaniTanka = True
                                        dec単価_単位当たり_設計単価 = 0

                                        '採用単価価格がない場合は、通常価格を設定する
                                        dec単価_単位当たり_入力単価 = lstU000_U040_Kijyun(intRow).U040_C014_表題合計_経費明細_最低制限価格_調整金額.Value
                                        If dec単価_単位当たり_入力単価 > 0 Then
                                            If dic労務単価の内訳表_入力単価.ContainsKey(KeyName) Then
                                                dic労務単価の内訳表_入力単価(KeyName) = dec単価_単位当たり_入力単価
                                            Else
                                                dic労務単価の内訳表_入力単価.Add(KeyName, dec単価_単位当たり_入力単価)
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                If dec単価_単位当たり_入力単価 > 0 Then
                                    If dic労務単価の内訳表_入力単価.ContainsKey(KeyName) Then
                                    Else
                                        dic労務単価の内訳表_入力単価.Add(KeyName, dec単価_単位当たり_入力単価)
                                    End If
                                End If
                            End If

                            ' The design price is stored once per key: either a positive value, or
                            ' zero when blTaniTanka is True. A key first stored with a positive
                            ' price keeps it even if later rows differ, and a key first stored
                            ' with zero keeps zero.
                            If dec単価_単位当たり_設計単価 > 0 Then
                                If dic労務単価の内訳表_設計単価.ContainsKey(KeyName) = True Then
                                Else
                                    dic労務単価の内訳表_設計単価.Add(KeyName, dec単価_単位当たり_設計単価)
                                End If
                            ElseIf blTaniTanka = True Then
                                If dic労務単価の内訳表_設計単価.ContainsKey(KeyName) = True Then
                                Else
                                    dic労務単価の内訳表_設計単価.Add(KeyName, dec単価_単位当たり_設計単価)
                                End If
                            End If

                            Dim dec数量 As Decimal
                            ' The C011 value drives the per-key range, and missing or zero values
                            ' are ignored. Example: values 18000, 21000 and 19500 under one key
                            ' leave Max 21000 and Min 18000.
                            If lstU000_U040_Kijyun(intRow).U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる.HasValue Then
                                dec数量 = lstU000_U040_Kijyun(intRow).U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる.Value
                            Else
                                dec数量 = 0
                            End If


                            If dec数量 > 0 Then
                                If dic労務単価の内訳表_労務単価Max.ContainsKey(KeyName) = True Then
                                    If dic労務単価の内訳表_労務単価Max(KeyName) < dec数量 Then dic労務単価の内訳表_労務単価Max(KeyName) = dec数量
                                Else
                                    dic労務単価の内訳表_労務単価Max.Add(KeyName, dec数量)
                                End If

                                If dic労務単価の内訳表_労務単価Min.ContainsKey(KeyName) = True Then
                                    If dic労務単価の内訳表_労務単価Min(KeyName) > dec数量 Then dic労務単価の内訳表_労務単価Min(KeyName) = dec数量
                                Else
                                    dic労務単価の内訳表_労務単価Min.Add(KeyName, dec数量)
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            Dim Page_No As Integer
            ' A result of -1 drops the entry: nothing is drawn or recorded for it beyond the
            ' parent link and labor data gathered above.
            If MeisaisyuturyokuHantei(dicKaiso(IntID),
                                      CInt(IntID),
                                      Page_No,
                                      recTemplateProperty,
                                      strLevel_Cyokuko,
                                      strLevel_Keihi,
                                      strLevel_Cyokuko_開始,
                                      strLevel_Keihi_開始,
                                      strHeaderInfo,
                                      lstU000_U040_Kijyun,
                                      recU000_U040,
                                      lstU000_U040_Taisyo,
                                      recU000_U040_Taisyo,
                                      dicL002_L003) <> -1 Then

                '印刷情報項目で印刷するか判定
                If Syosaijyoho_SyuturyokuHantei(recTemplateProperty,
                                                CInt(IntID),
                                                strHeaderInfo,
                                                recU000_U040,
                                                dicSekisan_meisai_Sisyo_Kmk,
                                                lstU000_U040_Kijyun,
                                                100,
                                                dicL002_L003,
                                                lstU000_U040_Taisyo,
                                                recGI_U0_00U040_Kijyun_Heder, dicKaiso) Then
                    ' Combined-book handling. For 土木災害簡略版 nothing extra happens. In mode 2, 経費明細
                    ' rows named 工事合計, 工事費計 or 契約保証費計 feed the running totals according to
                    ' per-book settings keyed by "工事費計出力_<設計番号>".
                    If 広島内訳設計書Data.Is合算設計書 AndAlso
                                広島内訳設計書Data.帳票種類 = 広島県内訳書種類.土木災害簡略版 Then
                        '土木災害簡略版は「合算工事費計」「合算契約保証費計」を出力しない
                    ElseIf 広島内訳設計書Data.Is合算設計書 AndAlso
                            広島内訳設計書Data.工事費計出力項目Mode = 2 AndAlso
                            cSS.PrmGet(strHeaderInfo, "明細種別") = "経費明細" Then
                        '合算で工事費計、契約保証費計を出力する        2015.02.18

                        Dim kensetuNo As String = cSS.PrmGet(strHeaderInfo, "設計番号")
                        ' A 設計番号 that is not numeric counts as book 0, so its settings are looked
                        ' up under "工事費計出力_0".
                        If IsNumeric(kensetuNo) Then
                            i_設計書番号 = CInt(kensetuNo)
                        Else
                            i_設計書番号 = 0
                        End If

                        Dim ParentIDxxx As String = cSS.PrmGet(strHeaderInfo, "親レコードID")
                        ' ParentID is parsed again when the row is recorded, but the value parsed
                        ' now is the one the invented total rows receive as their parent.
                        If Not Integer.TryParse(ParentIDxxx, ParentID) Then
                            ParentID = -999
                        End If

                        Dim keikakuName As String
                        keikakuName = cSS.PrmGet(strHeaderInfo, "レベル１名称")

                        ' For a cost-total row, 出力する renames it to 工事費 and adds its amount to the
                        ' total; 出力しない renames it to 工事費計 and zeroes the total; with no setting,
                        ' the total is zeroed. In every case the row is still drawn normally
                        ' afterwards.
                        If keikakuName = "工事合計" OrElse
                          keikakuName = "工事費計" Then
                            If 広島内訳設計書Data.Dic工事費別出力設定 IsNot Nothing AndAlso
                                 広島内訳設計書Data.Dic工事費別出力設定 _
                                .ContainsKey("工事費計出力_" & i_設計書番号) Then

                                KingakAtaiKM = 広島内訳設計書Data.Dic工事費別出力設定 _
                                                                .Item("工事費計出力_" & i_設計書番号)
                                If KingakAtaiKM = "出力する" Then
                                    strHeaderInfo = cSS.PrmSet(strHeaderInfo, "名称編集=* *工事費* *")

                                    If lstU000_U040_Kijyun(intRow).U040_C012_金額.HasValue Then
                                        ac合算工事費計 += lstU000_U040_Kijyun(intRow).U040_C012_金額.Value
                                    Else
                                        ac合算工事費計 += 0
                                    End If
                                ElseIf KingakAtaiKM = "出力しない" Then
                                    strHeaderInfo = cSS.PrmSet(strHeaderInfo, "名称編集=* *工事費計* *")
                                    ac合算工事費計 = 0
                                End If
                            Else
                                ac合算工事費計 = 0
                            End If

                        ElseIf keikakuName = "契約保証費計" Then

                            ' For 契約保証費計 with 出力する, the row's amount is added. When the same
                            ' book's 工事費合計出力 is also 出力する, two invented rows carrying the
                            ' accumulated totals are drawn and both totals are zeroed. Example:
                            ' book 1 with 1,000,000 and 10,000, then book 2 with 2,000,000 and
                            ' 20,000, and 工事費合計出力 set only for book 2, draws 3,000,000 and 30,000
                            ' after book 2. Continue For then skips the original row, along with
                            ' its progress update and cancel check.
                            If 広島内訳設計書Data.Dic工事費別出力設定 IsNot Nothing AndAlso
                                 広島内訳設計書Data.Dic工事費別出力設定 _
                                .ContainsKey("工事費計出力_" & i_設計書番号) Then

                                If 広島内訳設計書Data.Dic工事費別出力設定 _
                                                                .Item("工事費計出力_" & i_設計書番号) = "出力する" Then
                                    If lstU000_U040_Kijyun(intRow).U040_C012_金額.HasValue Then
                                        ac合算契約保証費計 += lstU000_U040_Kijyun(intRow).U040_C012_金額.Value

                                    Else
                                        ac合算契約保証費計 += 0
                                    End If

                                    If (広島内訳設計書Data.Dic工事費別出力設定.ContainsKey("工事費合計出力_" & i_設計書番号) AndAlso
                                         広島内訳設計書Data.Dic工事費別出力設定.Item("工事費合計出力_" & i_設計書番号) = "出力する") Then

                                        '「合算工事費計」と「合算契約保証費計」を出力する
                                        Dim Opt As New StringBuilder
                                        ' Parameter string for the invented row, in the same
                                        ' format as dicKaiso entries. コード is a single tab, and
                                        ' カウントID is the negated row ID, so it cannot equal the ID
                                        ' of any real positive entry.
                                        Opt.Clear()
                                        Opt.Append("明細種別=経費明細;")
                                        Opt.Append("コード=" & Chr(9) & ";strA001=;")
                                        Opt.Append("ページ番号=0;階層の深さ=0;")
                                        Opt.Append("名称編集=* *工事費計* *;")                'メッセージの管理を行う必要がある。
                                        Opt.Append("数量編集=-;")
                                        Opt.Append("単位編集=-;")
                                        Opt.Append("設計番号=")             　'実行予算書出力対応　2014.02.11
                                        Opt.Append(i_設計書番号)
                                        Opt.Append(";最終階層=;")
                                        Opt.Append("出力=True;")
                                        Opt.Append("レベル１名称=合算工事費計;")
                                        Opt.Append("レベル名称=経費明細[レベル名称];")
                                        Opt.Append("カウントID=")
                                        Opt.Append(-intRow)
                                        '合算工事費計
                                        Dim strInfo As String
                                        strInfo = Opt.ToString
                                        Dim Uskー As New H2Classes.Model.Row_U000_U040
                                        ' The record carries only the amount; the name and other
                                        ' display fields come from the parameter string.
                                        Uskー.U040_C012_金額 = ac合算工事費計
                                        ' The first invented row is given max_dickaiso as its ID,
                                        ' which is then advanced so the next invented row gets a
                                        ' fresh number.
                                        G2_GetAtaiData_Hiroshima_Sub(GcSp, recTemplateProperty, lstTemplateKomokuProperty, Uskー, recU000_U040_Gassan_Taisyo, lstU000_U040_Kijyun, lstU000_U040_Taisyo, lstHyomatuProperty, MeisaiRowIdx, max_dickaiso, ParentID, dicSekisan_meisai_moto, dicSekisan_meisai_moto_経費, dicSekisan_meisai_SyosaiId, dicSekisan_meisai_Keihi_Index, dicSekisan_meisai_SyosaiId_Ans, strInfo, 広島内訳設計書Data)

                                        '合算工事費計のRowCount処理
                                        max_dickaiso += 1
                                        ' After each drawn row the cursor moves on and the grid
                                        ' grows when needed. RowCount therefore stays at least one
                                        ' past the cursor, so the next row written always exists.
                                        MeisaiRowIdx = MeisaiRowIdx + 1
                                        If GcSp.RowCount < MeisaiRowIdx + 1 Then
                                            GcSp.RowCount = MeisaiRowIdx + 1
                                        End If

                                        Opt.Clear()
                                        Opt.Append("明細種別=経費明細;")
                                        Opt.Append("コード=" & Chr(9) & ";strA001=;")
                                        Opt.Append("ページ番号=0;階層の深さ=0;")
                                        Opt.Append("名称編集=* *契約保証費計* *;")                'ﾒｯｾｰｼﾞの管理を行う必要がある。
                                        Opt.Append("数量編集=-;")
                                        Opt.Append("単位編集=-;")
                                        Opt.Append("設計番号=")             　'実行予算書出力対応　2014.02.11
                                        Opt.Append(i_設計書番号)
                                        Opt.Append(";最終階層=;")
                                        Opt.Append("出力=True;")
                                        Opt.Append("レベル１名称=合算契約保証費計;")
                                        Opt.Append("レベル名称=経費明細[レベル名称];")
                                        Opt.Append("カウントID=")
                                        Opt.Append(-intRow)
                                        '合算契約保証費計
                                        strInfo = Opt.ToString
                                        Uskー = New H2Classes.Model.Row_U000_U040
                                        Uskー.U040_C012_金額 = ac合算契約保証費計
                                        G2_GetAtaiData_Hiroshima_Sub(GcSp, recTemplateProperty, lstTemplateKomokuProperty, Uskー, recU000_U040_Gassan_Taisyo, lstU000_U040_Kijyun, lstU000_U040_Taisyo, lstHyomatuProperty, MeisaiRowIdx, intRow, ParentID, dicSekisan_meisai_moto, dicSekisan_meisai_moto_経費, dicSekisan_meisai_SyosaiId, dicSekisan_meisai_Keihi_Index, dicSekisan_meisai_SyosaiId_Ans, strInfo, 広島内訳設計書Data)

                                        '合算契約保証費計のRowCount処理
                                        MeisaiRowIdx = MeisaiRowIdx + 1
                                        If GcSp.RowCount < MeisaiRowIdx + 1 Then
                                            GcSp.RowCount = MeisaiRowIdx + 1
                                        End If
                                        ac合算工事費計 = 0
                                        ac合算契約保証費計 = 0
                                    End If
                                    Continue For
                                End If
                            Else
                                ac合算契約保証費計 = 0
                            End If

                        End If

                    End If

                    ' A row of the 工場製作費 user class flags the book number held in i_設計書番号, which
                    ' stays 0 until a combined 経費明細 row sets it. It also records the row ID for
                    ' factory-production handling.
                    If lstU000_U040_Kijyun IsNot Nothing AndAlso
                        intRow >= 0 AndAlso
                        lstU000_U040_Kijyun.Count > intRow AndAlso
                        lstU000_U040_Kijyun(intRow) IsNot Nothing AndAlso
                        (lstU000_U040_Kijyun(intRow).U040_A040_明細ユーザー集計区分 = "工場製作費") Then
                        広島内訳設計書Data(i_設計書番号) = True
                        広島内訳設計書Data.Add明細ユーザー集計区分工場製作費明細(intRow)
                    End If


                    ' Progress covers 20 to 100 percent as 20 + cnt / dicKaiso.Count * 80; the
                    ' 50th drawn row out of 200 keys gives 40. Only entries that pass both print
                    ' checks are counted, so the bar can finish below 100.
                    cnt = cnt + 1
                    Dim progress1 As Integer = CInt(20 + cnt / dicKaiso.Count * 100 * 80 / 100)
                    ' The "初回" prefix is added once, and only while i_Page plus intPageOffset
                    ' equals 1.
                    If i_Page + intPageOffset = 1 And strProgressBarMsg_Key = "初回" Then
                        RaiseEvent ProgressBaer_changed(progress1,
                         strProgressBarMsg_Key & CStr(progress1) & "%")
                        strProgressBarMsg_Key = ""
                    Else
                        RaiseEvent ProgressBaer_changed(progress1,
                         CStr(progress1) & "%")
                    End If

                    ' gintEsc equal to 2 stops processing at once and returns True. The rows drawn
                    ' so far stay on the sheet, and the hand-off of the collected maps is skipped.
                    If gintEsc = 2 Then
                        Ret = True
                        Return Ret
                    End If

                    '関数ユーティリティIDは届いているから、そのままシート、セルへ設定
                    Dim cKs1 As H2_Insatu_Kansu
                    ' Created for each drawn entry, but used only for negative IDs to read a
                    ' combined expense value.
                    cKs1 = New H2_Insatu_Kansu(_dic定数, 0, "")

                    ' Negative IDs are combined-expense entries with no base record. The amount
                    ' comes from 経費_値の取得 under the header's 合算経費名 and the name from 合算表示名称. The
                    ' unit and quantity are fixed to 式 and 1 on both base and target records. A
                    ' non-numeric expense value leaves the amount unset.
                    If IntID < 0 Then
                        Dim strkeihi As String = ""
                        cKs1.経費_値の取得(strkeihi,
                            cSS.PrmGet(strHeaderInfo, "合算経費名"),
                            "")

                        If IsNumeric(strkeihi) Then
                            recU000_U040.U040_C012_金額 = CDec(strkeihi)
                        End If

                        recU000_U040.U040_A011_名称 = cSS.PrmGet(strHeaderInfo, "合算表示名称")
                        recU000_U040.U040_A012_規格 = ""
                        recU000_U040.U040_A016_明細備考 = ""
                        recU000_U040.U040_M900_M_予備2 = ""
                        recU000_U040.U040_A014_単位 = "式"
                        recU000_U040.U040_C010_数量 = 1

                        If IsNumeric(strkeihi) Then
                            recU000_U040_Taisyo.U040_C012_金額 = CDec(strkeihi)
                        End If

                        recU000_U040_Taisyo.U040_A011_名称 = cSS.PrmGet(strHeaderInfo, "合算表示名称")
                        recU000_U040_Taisyo.U040_A012_規格 = ""
                        recU000_U040_Taisyo.U040_A016_明細備考 = ""
                        recU000_U040_Taisyo.U040_M900_M_予備2 = ""
                        recU000_U040_Taisyo.U040_A014_単位 = "式"
                        recU000_U040_Taisyo.U040_C010_数量 = 1
                    End If


                    '広島県の設計書種類ごとの特殊処理は、「Disp_Preview_Hiroshima_Meisai_SSSet」で実行する
                    Dim syubetsu As String
                    syubetsu = cSS.PrmGet(strHeaderInfo, "明細種別")

                    Select Case 広島内訳設計書Data.帳票種類
                        Case 広島県内訳書種類.福山市水道
                            '福山市水道の内訳書では直工ルートダミーを出力する　2019.12.03

                            If Dec直工コードルート = -1 AndAlso syubetsu.StartsWith("直工") Then
                                ' Two read-only heading rows are inserted here: a blank one, then
                                ' one reading 直接工事費内訳書, each spanning columns 1 to 4. Setting the
                                ' marker to 1 stops later 直工 rows from repeating them. Each dummy
                                ' record takes the current MeisaiRowIdx as RowIndex, so
                                ' ReadOnlyRowSet locks exactly the row just written.
                                Dec直工コードルート = 1
                                '「直接工事費内訳書」のような意味のない行が出力されるためダミーの直接工事費ルートを入れておく

                                Dim textcellDammy As New TextCellType

                                Dim rowSekisan_meisaiDammy As New Row_Sekisan_meisai
                                rowSekisan_meisaiDammy.RowIndex = MeisaiRowIdx
                                rowSekisan_meisaiDammy.名称 = "本工事費"
                                rowSekisan_meisaiDammy.明細種別 = "直工ルートダミー"
                                GcSp.Cells(MeisaiRowIdx, 1).CellType = textcellDammy
                                GcSp.Cells(MeisaiRowIdx, 1).Text = ""
                                GcSp.Cells(MeisaiRowIdx, 1).ColumnSpan = 4

                                ' ''↓↓直工ルートの№列への出力に対応 2020/06/01
                                Disp_Preview_Hiroshima_Meisai_SSSet_Fukuyama(GcSp, MeisaiRowIdx, 広島内訳設計書Data.Is広島県業務委託経費区分出力, 広島内訳設計書Data.FukuyamaVersion)
                                ' ''↑↑直工ルートの№列への出力に対応 2020/06/01

                                GcSp.Cells(MeisaiRowIdx, 11).Value = Nothing
                                GcSp.Cells(MeisaiRowIdx, 11).Foreground = Brushes.Transparent

                                ' Columns 14 to 24 and column 11 are emptied and painted
                                ' transparent, so a heading row shows no figures.
                                For index As Integer = 14 To 24
                                    GcSp.Cells(MeisaiRowIdx, index).Value = Nothing
                                    GcSp.Cells(MeisaiRowIdx, index).Foreground = Brushes.Transparent
                                Next

                                Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, rowSekisan_meisaiDammy)

                                MeisaiRowIdx = MeisaiRowIdx + 1
                                If GcSp.RowCount < MeisaiRowIdx + 1 Then
                                    GcSp.RowCount = MeisaiRowIdx + 1
                                End If

                                textcellDammy = New TextCellType
                                rowSekisan_meisaiDammy = New Row_Sekisan_meisai
                                rowSekisan_meisaiDammy.RowIndex = MeisaiRowIdx
                                rowSekisan_meisaiDammy.名称 = "本工事費"
                                rowSekisan_meisaiDammy.明細種別 = "直工ルートダミー"
                                GcSp.Cells(MeisaiRowIdx, 1).CellType = textcellDammy
                                GcSp.Cells(MeisaiRowIdx, 1).Text = "直接工事費内訳書"
                                GcSp.Cells(MeisaiRowIdx, 1).ColumnSpan = 4

                                ' ''↓↓直工ルートの№列への出力に対応 2020/06/01
                                Disp_Preview_Hiroshima_Meisai_SSSet_Fukuyama(GcSp, MeisaiRowIdx, 広島内訳設計書Data.Is広島県業務委託経費区分出力, 広島内訳設計書Data.FukuyamaVersion)
                                ' ''↑↑直工ルートの№列への出力に対応 2020/06/01

                                GcSp.Cells(MeisaiRowIdx, 11).Value = Nothing
                                GcSp.Cells(MeisaiRowIdx, 11).Foreground = Brushes.Transparent

                                For index As Integer = 14 To 24
                                    GcSp.Cells(MeisaiRowIdx, index).Value = Nothing
                                    GcSp.Cells(MeisaiRowIdx, index).Foreground = Brushes.Transparent
                                Next

                                Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, rowSekisan_meisaiDammy)

                                MeisaiRowIdx = MeisaiRowIdx + 1
                                If GcSp.RowCount < MeisaiRowIdx + 1 Then
                                    GcSp.RowCount = MeisaiRowIdx + 1
                                End If
                            ElseIf syubetsu.StartsWith("経費") Then
                                Dec直工コードルート = -1
                            End If
                        Case Else
                    End Select


                    Dim Column_No As Integer
                    ' 階層の深さ gives the depth and hence the column. A missing or non-integer depth
                    ' skips the whole drawing part, so the entry takes no sheet row and is not
                    ' recorded.
                    If Integer.TryParse(cSS.PrmGet(strHeaderInfo, "階層の深さ"), Column_No) = False Then
                        Column_No = -1
                    Else
                        Dim Row_Offset = 0
                        Dim Kaiso_tarif_価格 = False
                        Dim MeisaiName As String = ""

                        ' An ad hoc template item asks G2_SS_GetAtai for the row's name, with the
                        ' depth as output condition. Depths 0 to 5 map to レベル０ to レベル５ and any
                        ' other depth to an empty condition; Row_Offset is zero, so the depth is
                        ' used unchanged.
                        Dim recTemplateKomokuProperty As New TemplateKomokuProperty

                        With recTemplateKomokuProperty
                            .エクセルシート番号 = 1
                            .セクション = "明細"
                            .フィールド名 = "明細名称"
                            .項目名 = "名称"
                            .座標 = "7:6"

                            Select Case Column_No + Row_Offset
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

                        If G2_SS_GetAtai(recTemplateProperty,
                                                recTemplateKomokuProperty,
                                                lstHyomatuProperty,
                                                recU000_U040,
                                                recU000_U040_Taisyo,
                                                lstU000_U040_Kijyun,
                                                lstU000_U040_Taisyo,
                                                dtbcTblU000_U040,
                                                MeisaiName,
                                                strHeaderInfo,
                                                0) = True Then
                            '明細名称
                            If MeisaiName IsNot Nothing Then
                                ' When a name is found, rows whose U000_L002 count number lies in
                                ' 10–19, 110–119 or 210–219 are labelled 直接工事費計 instead; 112 is
                                ' renamed, 120 is not.
                                If recU000_U040.U000_L002_設計書階層カウントNo >= 10 AndAlso
                                    recU000_U040.U000_L002_設計書階層カウントNo < 20 OrElse
                                    recU000_U040.U000_L002_設計書階層カウントNo >= 110 AndAlso
                                    recU000_U040.U000_L002_設計書階層カウントNo < 120 OrElse
                                    recU000_U040.U000_L002_設計書階層カウントNo >= 210 AndAlso
                                    recU000_U040.U000_L002_設計書階層カウントNo < 220 Then
                                    'U000_L002_設計書階層カウントNo　は、
                                    '　第１０位にページ№、　第１位に階層の深さを設定してある
                                    '第１０位が１は直接工事費

                                    MeisaiName = "直接工事費計"
                                End If
                                If recTemplateKomokuProperty.置換情報.Length > 0 Then
                                    MeisaiName = ChikanJyoho(recTemplateKomokuProperty, MeisaiName, MeisaiName, cSS.PrmGet(strHeaderInfo, "明細種別"))
                                End If
                            End If

                        End If

                        ToMojiSize = False
                        MomeIsWrap = False
                        Dim SetColumn_No As Integer

                        Dim textcellMeisaiName As New GrapeCity.Windows.SpreadGrid.TextCellType
                        ' Fukuyama places the name by kind and depth. A 直工ルート row uses column 1
                        ' with its amounts hidden. 直工積上 uses column 1 for depth 0 or 1, 5 for
                        ' depth 2, 6 for depth 3 and 7 from depth 4. 経費明細 uses 1, 5 and 6 for
                        ' depths 0 to 2 and 7 from 3. 経費積上 uses 6 for depth 1 and 7 otherwise, and
                        ' other kinds use column 1. Most column-7 placements set MomeIsWrap so the
                        ' spec appears under the name.
                        Select Case 広島内訳設計書Data.帳票種類
                            Case 広島県内訳書種類.福山市水道
                                If syubetsu.StartsWith("直工ルート") Then
                                    SetColumn_No = 1
                                    GcSp.Cells(MeisaiRowIdx, 11).Foreground = Brushes.Transparent

                                    For index As Integer = 14 To 24
                                        GcSp.Cells(MeisaiRowIdx, index).Value = Nothing
                                        GcSp.Cells(MeisaiRowIdx, index).Foreground = Brushes.Transparent
                                    Next

                                    ' Root rows show the name only; ToMojiSize later blanks their
                                    ' unit and quantity.
                                    ToMojiSize = True
                                ElseIf syubetsu.StartsWith("直工積上") Then
                                    Select Case Column_No
                                        Case 0
                                            SetColumn_No = 1
                                            ToMojiSize = True
                                        Case 1
                                            SetColumn_No = 1
                                            ToMojiSize = True
                                        Case 2
                                            SetColumn_No = 5
                                        Case 3
                                            SetColumn_No = 6
                                        Case Is >= 4
                                            MomeIsWrap = True
                                            SetColumn_No = 7
                                        Case Else
                                            SetColumn_No = 7
                                    End Select
                                    GcSp.Cells(MeisaiRowIdx, SetColumn_No).CellType = textcellMeisaiName

                                    GcSp.Cells(MeisaiRowIdx, SetColumn_No).Text = MeisaiName
                                ElseIf syubetsu.StartsWith("経費明細") Then
                                    Select Case Column_No
                                        Case 0
                                            SetColumn_No = 1
                                        Case 1
                                            SetColumn_No = 5
                                        Case 2
                                            SetColumn_No = 6
                                        Case Is >= 3
                                            MomeIsWrap = True
                                            SetColumn_No = 7
                                        Case Else
                                            MomeIsWrap = True
                                            SetColumn_No = 7
                                    End Select
                                ElseIf syubetsu.StartsWith("経費積上") Then
                                    Select Case Column_No
                                        Case 1
                                            SetColumn_No = 6
                                        Case 2
                                            MomeIsWrap = True
                                            SetColumn_No = 7
                                        Case Is >= 3
                                            MomeIsWrap = True
                                            SetColumn_No = 7
                                        Case Else
                                            MomeIsWrap = True
                                            SetColumn_No = 7
                                    End Select
                                Else
                                    SetColumn_No = 1
                                End If

                                GcSp.Cells(MeisaiRowIdx, SetColumn_No).CellType = textcellMeisaiName
                                GcSp.Cells(MeisaiRowIdx, SetColumn_No).Text = MeisaiName

                                ' Column 1 is merged over four columns for every Fukuyama row,
                                ' whichever column received the name.
                                GcSp.Cells(MeisaiRowIdx, 1).ColumnSpan = 4
                            ' Other layouts put the name one column right of the depth and merge
                            ' it up to a fixed right edge. Depth 2 lands in column 3 with a span
                            ' of 6 (columns 3–8) when 業務委託経費区分出力 is set, and 4 (columns 3–6)
                            ' otherwise.
                            Case Else
                                '直接工事費、出力工事費、　積み上げ工事費、集約工事費
                                'の場合は【明細名称】ﾌｨｰﾙﾄﾞを第10位にページ番号を出力するため１つ加算
                                GcSp.Cells(MeisaiRowIdx, Column_No + Row_Offset + 1).CellType = textcellMeisaiName

                                GcSp.Cells(MeisaiRowIdx, Column_No + Row_Offset + 1).Text = MeisaiName

                                If 広島内訳設計書Data.Is広島県業務委託経費区分出力 Then
                                    GcSp.Cells(MeisaiRowIdx, Column_No + Row_Offset + 1).ColumnSpan =
                                                                    8 - (Column_No + Row_Offset)

                                Else
                                    GcSp.Cells(MeisaiRowIdx, Column_No + Row_Offset + 1).ColumnSpan =
                                                                            6 - (Column_No + Row_Offset)

                                End If
                        End Select

                        Dim Meisaikikaku As String = "" '2015.02.14 標準_明細規格_枠
                        recTemplateKomokuProperty = New TemplateKomokuProperty
                        recTemplateKomokuProperty.エクセルシート番号 = 1
                        recTemplateKomokuProperty.セクション = "明細"
                        recTemplateKomokuProperty.フィールド名 = "明細規格"
                        recTemplateKomokuProperty.項目名 = "規格"
                        recTemplateKomokuProperty.座標 = "8:6"
                        recTemplateKomokuProperty.出力条件 = "標準_明細規格_枠"
                        recTemplateKomokuProperty.項目計算式 = "標準_明細規格_枠"
                        recTemplateKomokuProperty.枠 = 1
                        recTemplateKomokuProperty.経費項目名 = ""
                        recTemplateKomokuProperty.置換情報 = ""
                        recTemplateKomokuProperty.型 = ""
                        If G2_SS_GetAtai(recTemplateProperty,
                                                recTemplateKomokuProperty,
                                                lstHyomatuProperty,
                                                recU000_U040,
                                                recU000_U040_Taisyo,
                                                lstU000_U040_Kijyun,
                                                lstU000_U040_Taisyo,
                                                dtbcTblU000_U040,
                                                Meisaikikaku,
                                                strHeaderInfo,
                                                0) = True Then
                            '明細規格枠
                            If Meisaikikaku IsNot Nothing Then
                                If recTemplateKomokuProperty.置換情報.Length > 0 Then
                                    Meisaikikaku = ChikanJyoho(recTemplateKomokuProperty, Meisaikikaku, Meisaikikaku, syubetsu)
                                End If
                            End If
                        End If

                        ' The spec goes to column 7 except under 業務委託経費区分出力, whose layout has no
                        ' spec column. With MomeIsWrap, column 7 is overwritten with the name, a
                        ' line break and the spec; otherwise column 7 gets the spec alone, left
                        ' aligned.
                        If 広島内訳設計書Data.Is広島県業務委託経費区分出力 Then
                            '明細規格枠は（7)列目はないので出力処理は行わない
                        Else
                            If MomeIsWrap Then
                                GcSp.Cells(MeisaiRowIdx, 7).Text = MeisaiName & vbNewLine & Meisaikikaku
                            Else
                                GcSp.Cells(MeisaiRowIdx, 7).CellType = textcellMeisaiName

                                GcSp.Cells(MeisaiRowIdx, 7).Text = Meisaikikaku
                                GcSp.Cells(MeisaiRowIdx, 7).HorizontalAlignment = CellHorizontalAlignment.Left
                            End If
                        End If

                        ' The unit is written to column 8 and the quantity to column 9, and both
                        ' are blanked for ToMojiSize rows so headings show only a name. The unit
                        ' is blanked this way only when its lookup succeeded, while the quantity
                        ' is blanked regardless.
                        Dim intcolindex_Tani As Integer = 8
                        Dim intcolindex As Integer = 9
                        Dim MeisaiTani As String = ""

                        recTemplateKomokuProperty = New TemplateKomokuProperty
                        recTemplateKomokuProperty.エクセルシート番号 = 1
                        recTemplateKomokuProperty.セクション = "明細"
                        recTemplateKomokuProperty.フィールド名 = "明細単位"
                        recTemplateKomokuProperty.項目名 = "単位"
                        recTemplateKomokuProperty.座標 = "10:6"
                        recTemplateKomokuProperty.出力条件 = ""
                        recTemplateKomokuProperty.項目計算式 = "標準_明細単位_枠"
                        recTemplateKomokuProperty.枠 = 1
                        recTemplateKomokuProperty.経費項目名 = ""
                        recTemplateKomokuProperty.置換情報 = ""
                        recTemplateKomokuProperty.型 = ""
                        If G2_SS_GetAtai(recTemplateProperty,
                                                recTemplateKomokuProperty,
                                                lstHyomatuProperty,
                                                recU000_U040,
                                                recU000_U040_Taisyo,
                                                lstU000_U040_Kijyun,
                                                lstU000_U040_Taisyo,
                                                dtbcTblU000_U040,
                                                MeisaiTani,
                                                strHeaderInfo,
                                                0) = True Then
                            '明細単位
                            If MeisaiTani IsNot Nothing Then
                                If recTemplateKomokuProperty.置換情報.Length > 0 Then
                                    MeisaiTani = ChikanJyoho(recTemplateKomokuProperty, MeisaiTani, MeisaiTani, syubetsu)
                                End If
                                If Kaiso_tarif_価格 Then
                                    MeisaiTani = Nothing
                                End If
                            End If
                            '１）2015.01.15
                            '   系統・任意・補正率の時には数量を設定しないので合致上追加対応     start
                            If ToMojiSize Then
                                MeisaiTani = Nothing
                            End If
                        End If

                        GcSp.Cells(MeisaiRowIdx, intcolindex_Tani).Text = MeisaiTani
                        GcSp.Cells(MeisaiRowIdx, intcolindex_Tani).HorizontalAlignment = CellHorizontalAlignment.Center

                        Dim Meisaisuu As String = ""
                        recTemplateKomokuProperty = New TemplateKomokuProperty
                        recTemplateKomokuProperty.エクセルシート番号 = 1
                        recTemplateKomokuProperty.セクション = "明細"
                        recTemplateKomokuProperty.フィールド名 = "明細数量"
                        recTemplateKomokuProperty.項目名 = "数量"
                        recTemplateKomokuProperty.座標 = "11:6"
                        recTemplateKomokuProperty.出力条件 = "標準_明細数量_枠1_枠2"
                        recTemplateKomokuProperty.項目計算式 = "標準_明細数量_枠1_枠2"
                        recTemplateKomokuProperty.枠 = 1
                        recTemplateKomokuProperty.経費項目名 = ""
                        recTemplateKomokuProperty.置換情報 = ""
                        recTemplateKomokuProperty.型 = ""
                        G2_SS_GetAtai(recTemplateProperty,
                                                recTemplateKomokuProperty,
                                                lstHyomatuProperty,
                                                recU000_U040,
                                                recU000_U040_Taisyo,
                                                lstU000_U040_Kijyun,
                                                lstU000_U040_Taisyo,
                                                dtbcTblU000_U040,
                                                Meisaisuu,
                                                strHeaderInfo,
                                                0)

                        If Kaiso_tarif_価格 Then
                            Meisaisuu = Nothing
                        End If
                        '１）2015.01.15
                        '   系統・任意・補正率の時には数量を設定しないので合致上追加対応     start
                        If ToMojiSize Then
                            Meisaisuu = Nothing
                        End If
                        '１）2015.01.15
                        '   系統・任意・補正率の時には数量を設定しないので合致上追加対応      End

                        GcSp.Cells(MeisaiRowIdx, intcolindex).Text = Meisaisuu

                        '明細金額枠１（要素名称集計）

                        Dim MeisaiKingak As String = ""
                        recTemplateKomokuProperty = New TemplateKomokuProperty
                        recTemplateKomokuProperty.エクセルシート番号 = 1
                        recTemplateKomokuProperty.セクション = "明細"
                        recTemplateKomokuProperty.フィールド名 = "明細金額"
                        recTemplateKomokuProperty.項目名 = "金額"
                        recTemplateKomokuProperty.座標 = "12:6"
                        recTemplateKomokuProperty.出力条件 = "標準_明細金額_枠1_枠2"
                        recTemplateKomokuProperty.項目計算式 = "標準_明細金額_枠1_枠2"
                        recTemplateKomokuProperty.枠 = 1
                        recTemplateKomokuProperty.経費項目名 = ""
                        recTemplateKomokuProperty.置換情報 = ""
                        recTemplateKomokuProperty.型 = ""
                        G2_SS_GetAtai(recTemplateProperty,
                                                recTemplateKomokuProperty,
                                                lstHyomatuProperty,
                                                recU000_U040,
                                                recU000_U040_Taisyo,
                                                lstU000_U040_Kijyun,
                                                lstU000_U040_Taisyo,
                                                dtbcTblU000_U040,
                                                MeisaiKingak,
                                                strHeaderInfo,
                                                0)


                        ' The amount text becomes column 11's numeric value, and text that does
                        ' not parse as Decimal shows as 0. Columns 15 to 24 are reset to 0 in the
                        ' same colour.
                        Dim dblMeisaiKingak As Decimal
                        If Decimal.TryParse(MeisaiKingak, dblMeisaiKingak) = False Then
                            dblMeisaiKingak = 0
                        End If

                        Dim foreColor As Brush = Nothing

                        '１）2015.01.15
                        '   系統・任意・補正率の時には数量を設定しないので合致上追加対応     start
                        If Kaiso_tarif_価格 Then
                            foreColor = Brushes.Transparent
                        End If
                        '１）2015.01.15
                        '   系統・任意・補正率の時には数量を設定しないので合致上追加対応      End

                        GcSp.Cells(MeisaiRowIdx, 11).Value = dblMeisaiKingak
                        GcSp.Cells(MeisaiRowIdx, 11).Foreground = foreColor

                        Dim Loop_No As Integer

                        For Loop_No = 15 To 24
                            GcSp.Cells(MeisaiRowIdx, Loop_No).Value = 0
                            GcSp.Cells(MeisaiRowIdx, Loop_No).Foreground = foreColor
                        Next


                        '明細情報記録
                        Dim ss As New Row_Sekisan_meisai
                        ' The row record uses the hierarchy ID as its key. Parent defaults to -999
                        ' and カウントID to 0 when the header lacks them, and 列Index keeps the depth,
                        ' not the sheet column.
                        ss.ID = intRow '見出し管理と共通管理

                        If Integer.TryParse(cSS.PrmGet(strHeaderInfo, "親レコードID"), ParentID) = False Then
                            ParentID = -999
                        End If
                        Dim CountID As Integer

                        If Integer.TryParse(cSS.PrmGet(strHeaderInfo, "カウントID"), CountID) = False Then
                            CountID = 0
                        End If
                        ss.親ID = ParentID
                        ss.カウントID = CountID
                        ss.列Index = Column_No
                        ss.名称 = MeisaiName
                        ss.RowIndex = MeisaiRowIdx
                        ss.明細種別 = cSS.PrmGet(strHeaderInfo, "明細種別")

                        ss.レベル1名称 = cSS.PrmGet(strHeaderInfo, "レベル１名称")

                        ss.設計番号 = cSS.PrmGet(strHeaderInfo, "設計番号")

                        If ss.設計番号 = (Row_Count + 1).ToString Then
                            ss.レベル1名称 = cSS.PrmGet(strHeaderInfo, "合算項目名称")
                        End If

                        ' An empty 設計番号 counts as book 1, so the expense keys below never start
                        ' with an empty book number.
                        If ss.設計番号 = "" Then
                            ss.設計番号 = 1
                        End If

                        ' Expense rows are indexed by book and level-1 name, with the first
                        ' occurrence winning; book 2 with name X gives "2設計番号_X". Names starting
                        ' with 間接労務費（鋼橋製作工） or 工場管理費（鋼橋製作工） are also indexed under that bare
                        ' prefix, so a lookup finds them whatever follows it.
                        If ss.明細種別 = "経費明細" Then
                            Dim skeikey As String = ss.設計番号 & "設計番号_" & ss.レベル1名称

                            If Not dicSekisan_meisai_Keihi_Index.ContainsKey(skeikey) Then
                                dicSekisan_meisai_Keihi_Index.Add(skeikey,
                                                    intRow)
                            End If

                            If ss.レベル1名称.StartsWith("間接労務費（鋼橋製作工）") Then
                                skeikey = ss.設計番号 & "設計番号_間接労務費（鋼橋製作工）"

                                If Not dicSekisan_meisai_Keihi_Index.ContainsKey(skeikey) Then
                                    dicSekisan_meisai_Keihi_Index.Add(skeikey, intRow)
                                End If

                            ElseIf ss.レベル1名称.StartsWith("工場管理費（鋼橋製作工）") Then
                                skeikey = ss.設計番号 & "設計番号_工場管理費（鋼橋製作工）"

                                If Not dicSekisan_meisai_Keihi_Index.ContainsKey(skeikey) Then
                                    dicSekisan_meisai_Keihi_Index.Add(skeikey, intRow)
                                End If
                            Else
                            End If
                        Else
                        End If


                        Try
                            Dim Key As Integer = ParentID

                            ' Rows whose parent is -999 stay out of the child lists. Otherwise the
                            ' row is appended to its parent's children, and any kind except 経費明細
                            ' triggers a read-only lock. A 直工ルート row locks itself, while any other
                            ' row locks its parent if that parent was drawn, so a parent with
                            ' drawn children cannot be edited.
                            If Key = -999 Then
                            Else
                                If dicSekisan_meisai_SyosaiId.ContainsKey(Key) Then

                                    If dicSekisan_meisai_SyosaiId(Key) IsNot Nothing Then
                                        dicSekisan_meisai_SyosaiId(Key).
                                               Add(ss.ID)
                                    End If
                                Else

                                    Dim lst As New List(Of Integer)

                                    lst.Add(ss.ID)

                                    dicSekisan_meisai_SyosaiId.Add(Key,
                                                                   lst)
                                End If

                                If ss.明細種別 <> "経費明細" Then

                                    If ss.明細種別.StartsWith("直工ルート") Then
                                        Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, ss)
                                        '直工（人力土工）福山市水道用　2021/02/09
                                        '直工ルートは子供がいなくてもJOTAIで管理しないため、ReadOnly請求を行う
                                    Else

                                        If dicSekisan_meisai_moto.ContainsKey(Key) Then
                                            Dim w_Sekisan_meisai_moto As Row_Sekisan_meisai = dicSekisan_meisai_moto(Key)
                                            If w_Sekisan_meisai_moto IsNot Nothing Then
                                                Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, w_Sekisan_meisai_moto)
                                            End If
                                        End If
                                    End If

                                End If
                            End If

                        Catch ex As Exception
                            ' Any error while linking or locking is shown in a message box, and
                            ' the row's remaining steps still run.
                            System.Windows.MessageBox.Show(ex.ToString())
                        End Try

                        ' The row is recorded only here, after the parent lookup above, so later
                        ' descendants and the labor scope search of later iterations can find it.
                        dicSekisan_meisai_moto.Add(intRow,
                                                   ss)

                        dicSekisan_meisai_SyosaiId_Ans.Add(MeisaiRowIdx,
                                                          intRow)

                        ' Fukuyama cell formatting runs for every drawn row, whatever the report
                        ' type.
                        Disp_Preview_Hiroshima_Meisai_SSSet_Fukuyama(GcSp, MeisaiRowIdx, 広島内訳設計書Data.Is広島県業務委託経費区分出力, 広島内訳設計書Data.FukuyamaVersion)
                        ' Expense rows become read-only unless the report type's check says they
                        ' take input; under 電気通信 the 一般管理費計 row is always locked.
                        If ss.明細種別 = "経費明細" Then
                            '行ReadOnly処理
                            Select Case 広島内訳設計書Data.帳票種類
                                Case 広島県内訳書種類.業務委託土木
                                    If Me.Disp_Preview_Hiroshima_経費明細入力対象Check_業務委託土木(ss) = False Then
                                        Me.Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, ss)
                                    End If
                                Case 広島県内訳書種類.電気通信
                                    If ss.レベル1名称 = "一般管理費計" Then
                                        '一般管理費計の下の最終行　　SS_5列に金額がセットされる
                                        Me.Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, ss)
                                    Else
                                        If Me.Disp_Preview_Hiroshima_経費明細入力対象Check(ss) = False Then
                                            Me.Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, ss)
                                        End If
                                    End If
                                Case 広島県内訳書種類.土木災害簡略版
                                    If Me.Disp_Preview_Hiroshima_経費明細入力対象Check_土木災害簡略版(ss) = False Then
                                        Me.Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, ss)
                                    End If
                                Case Else
                                    If Me.Disp_Preview_Hiroshima_経費明細入力対象Check(ss) = False Then
                                        Me.Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, ss)
                                    End If
                            End Select

                            'H26.05.19　福山市水道局の一般管理費レイアウト対応
                            If ss.名称 = "現場環境改善費" Then

                                ' For 現場環境改善費, each loop pass adds one more row, one level deeper,
                                ' copying the name, spec, quantity ("1" if empty), unit ("式" if
                                ' empty) and amount. Each new row takes the next ID from
                                ' max_dickaiso and the previous row as parent through topID, so
                                ' the added rows form a chain below the original.
                                Dim topID As Integer = ss.カウントID
                                Dim LoopCnt As Integer = 0
                                Dim no1 As Integer = 0

                                '経費積上レベルを設定値から取る
                                Dim 経費積上レベル As String = 広島内訳設計書Data.Get設定値("経費積上レベル")

                                Select Case 経費積上レベル
                                    Case "1", "1_内訳表"
                                    Case "2", "2_内訳表"
                                    Case "3", "3_内訳表"
                                    Case Else
                                End Select

                                For no1 = 2 To LoopCnt

                                    max_dickaiso += 1

                                    MeisaiRowIdx = MeisaiRowIdx + 1
                                    If GcSp.RowCount < MeisaiRowIdx + 1 Then
                                        GcSp.RowCount = MeisaiRowIdx + 1
                                    End If

                                    Dim ssU As New Row_Sekisan_meisai
                                    ssU.カウントID = max_dickaiso
                                    ssU.親ID = topID
                                    ssU.名称 = MeisaiName
                                    ' RowIndex is counted from the original row, so the level
                                    ' numbered n sits n-1 rows below it and one column further
                                    ' right.
                                    ssU.RowIndex = ss.RowIndex + (no1 - 1)
                                    ssU.列Index = Column_No + no1 - 1
                                    ssU.レベル1名称 = ss.レベル1名称 & "_レベル" & no1.ToString
                                    ssU.設計番号 = ss.設計番号
                                    ssU.明細種別 = cSS.PrmGet(strHeaderInfo, "明細種別")


                                    Dim textcell_addRow As New TextCellType
                                    GcSp.Cells(MeisaiRowIdx, Column_No + Row_Offset + 1 + no1 - 1).CellType = textcell_addRow
                                    GcSp.Cells(MeisaiRowIdx, Column_No + Row_Offset + 1 + no1 - 1).Text = MeisaiName
                                    If 広島内訳設計書Data.Is広島県業務委託経費区分出力 Then
                                        GcSp.Cells(MeisaiRowIdx, Column_No + Row_Offset + 1 + no1 - 1).ColumnSpan =
                                                                            8 - (Column_No + Row_Offset + no1 - 1)

                                    Else
                                        GcSp.Cells(MeisaiRowIdx, Column_No + Row_Offset + 1 + no1 - 1).ColumnSpan =
                                                                                    6 - (Column_No + Row_Offset + no1 - 1)

                                    End If

                                    If Not 広島内訳設計書Data.Is広島県業務委託経費区分出力 Then
                                        GcSp.Cells(MeisaiRowIdx, 7).CellType = textcell_addRow
                                        GcSp.Cells(MeisaiRowIdx, 7).Text = Meisaikikaku
                                        GcSp.Cells(MeisaiRowIdx, 7).HorizontalAlignment = CellHorizontalAlignment.Left
                                    End If


                                    If String.IsNullOrEmpty(Meisaisuu) Then
                                        GcSp.Cells(MeisaiRowIdx, intcolindex).Text = "1"
                                    Else
                                        GcSp.Cells(MeisaiRowIdx, intcolindex).Text = Meisaisuu
                                    End If

                                    If String.IsNullOrEmpty(MeisaiTani) Then
                                        GcSp.Cells(MeisaiRowIdx, intcolindex_Tani).Text = "式"
                                    Else
                                        GcSp.Cells(MeisaiRowIdx, intcolindex_Tani).Text = MeisaiTani
                                    End If
                                    GcSp.Cells(MeisaiRowIdx, intcolindex_Tani).HorizontalAlignment = CellHorizontalAlignment.Center
                                    GcSp.Cells(MeisaiRowIdx, 11).Value = dblMeisaiKingak
                                    GcSp.Cells(MeisaiRowIdx, 11).Foreground = foreColor

                                    Dim Loop_No2 As Integer
                                    For Loop_No2 = 15 To 24
                                        GcSp.Cells(MeisaiRowIdx, Loop_No2).Value = 0
                                        GcSp.Cells(MeisaiRowIdx, Loop_No2).Foreground = foreColor
                                    Next

                                    dicSekisan_meisai_moto.Add(max_dickaiso, ssU)

                                    dicSekisan_meisai_SyosaiId_Ans.Add(MeisaiRowIdx,
                                                                          max_dickaiso)

                                    Disp_Preview_Hiroshima_Meisai_SSSet_Fukuyama(GcSp, MeisaiRowIdx, 広島内訳設計書Data.Is広島県業務委託経費区分出力, 広島内訳設計書Data.FukuyamaVersion)
                                    If Me.Disp_Preview_Hiroshima_経費明細入力対象Check(ss) = False Then
                                        Me.Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, ssU)
                                    End If

                                    topID = ssU.カウントID
                                Next
                            End If
                        ElseIf ss.明細種別.StartsWith("直工ルート") Then
                            '直工（人力土工）福山市水道用　2021/02/09
                            '直工ルートは子供がいなくてもJOTAIで管理しないため、ReadOnly請求を行う
                            Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, ss)

                            ' A 直工ルート row has just been locked and is drawn after its block. A
                            ' blank read-only row spanning columns 1 to 4, with its amounts
                            ' hidden, follows it to separate it from whatever comes next.
                            MeisaiRowIdx = MeisaiRowIdx + 1
                            If GcSp.RowCount < MeisaiRowIdx + 1 Then
                                GcSp.RowCount = MeisaiRowIdx + 1
                            End If

                            Dim textcellDammy As New TextCellType
                            Dim rowSekisan_meisaiDammy As New Row_Sekisan_meisai
                            rowSekisan_meisaiDammy.RowIndex = MeisaiRowIdx
                            rowSekisan_meisaiDammy.名称 = "本工事費"
                            rowSekisan_meisaiDammy.明細種別 = "直工ルートダミー"

                            GcSp.Cells(MeisaiRowIdx, 1).CellType = textcellDammy
                            GcSp.Cells(MeisaiRowIdx, 1).Text = ""
                            GcSp.Cells(MeisaiRowIdx, 1).ColumnSpan = 4

                            ' ''↓↓直工ルートの№列への出力に対応 2020/06/01
                            Disp_Preview_Hiroshima_Meisai_SSSet_Fukuyama(GcSp, MeisaiRowIdx, 広島内訳設計書Data.Is広島県業務委託経費区分出力, 広島内訳設計書Data.FukuyamaVersion)
                            ' ''↑↑直工ルートの№列への出力に対応 2020/06/01

                            GcSp.Cells(MeisaiRowIdx, 11).Value = Nothing
                            GcSp.Cells(MeisaiRowIdx, 11).Foreground = Brushes.Transparent

                            For index As Integer = 14 To 24
                                GcSp.Cells(MeisaiRowIdx, index).Value = Nothing
                                GcSp.Cells(MeisaiRowIdx, index).Foreground = Brushes.Transparent
                            Next

                            Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, rowSekisan_meisaiDammy)
                        End If

                        ' Every drawn entry ends by moving the cursor to the next row, growing the
                        ' grid when needed.
                        MeisaiRowIdx = MeisaiRowIdx + 1
                        If GcSp.RowCount < MeisaiRowIdx + 1 Then
                            GcSp.RowCount = MeisaiRowIdx + 1
                        End If
                    End If
                End If
            Else
                '内訳再現書では単価マスター再選択ダイアログでCSVに含まれない単価をマスターから削除するため印刷対象外が存在する
                '印刷対象外の場合は明細編集データ, 明細行データに追加しないことで印刷対象外であることを判断する
            End If
        Next

        '設計書明細dic設定
        If 広島内訳設計書Data Is Nothing Then
            広島内訳設計書Data = New H2_HiroshimaUtiwake
        End If

        ' Hands the collected maps and labor statistics to the design data for later stages; the
        ' cancel path returns before reaching this point.
        With 広島内訳設計書Data
            .設計書明細Data = dicSekisan_meisai_moto
            .設計書明細SS行Data = dicSekisan_meisai_SyosaiId_Ans
            .設計書子明細IDs = dicSekisan_meisai_SyosaiId
            .設計書経費Data = dicSekisan_meisai_Keihi_Index
            .労務単価Max = dic労務単価の内訳表_労務単価Max
            .労務単価Min = dic労務単価の内訳表_労務単価Min
            .設計単価 = dic労務単価の内訳表_設計単価
            .入力単価 = dic労務単価の内訳表_入力単価

            .dic設計書明細To労務費リスト = dic親スコープ_労務費明細
            .dic労務費一覧 = dic単価_労務費の標準


            .Dic機器単体費直工明細 = Dic機器単体費直接工事費
        End With

        ' Reaching this point means every ordered entry was visited without cancellation.
        Ret = True

        Return Ret
    End Function


End Class
