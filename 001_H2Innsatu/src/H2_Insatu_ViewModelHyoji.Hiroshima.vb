' Builds the on-screen breakdown preview of a design document for the Hiroshima form types by
' filling a GcSpreadGrid row by row from the hierarchy entries in dicKaiso. Fukuyama form types
' are passed to their own builders, and every other type goes through one loop. For each hierarchy
' entry the loop gathers labour-rate data, keeps running totals for combined designs, writes the
' name, spec, unit, quantity and amount cells, and records parent/child links and read-only rows.
' Some steps add extra summary rows of their own. At the end the maps built during the loop are
' stored on 広島内訳設計書Data, where later steps read them.
#Disable Warning BC42016 ' 暗黙的な型変換です。
#Disable Warning BC42016 ' 暗黙的な型変換です。
#Disable Warning BC42016 ' 暗黙的な型変換です。
#Disable Warning BC42016 ' 暗黙的な型変換です。
#Disable Warning BC42016 ' 暗黙的な型変換です。
#Disable Warning BC42016 ' 暗黙的な型変換です。
#Disable Warning BC42016 ' 暗黙的な型変換です。
#Disable Warning BC42030 ' XML コメント パラメーター 'parentViewModel' に対応するパラメーターがありません。
#Disable Warning BC42016 ' 暗黙的な型変換です。
#Disable Warning BC42016 ' 暗黙的な型変換です。
#Disable Warning BC42016 ' 暗黙的な型変換です。
#Disable Warning BC42016 ' 暗黙的な型変換です。
#Disable Warning BC42016 ' 暗黙的な型変換です。
#Disable Warning BC42016 ' 暗黙的な型変換です。
#Disable Warning BC42016 ' 暗黙的な型変換です。

Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.ServiceProcess
Imports System.Windows.Markup
Imports System.Data
Imports System.Windows.Input
Imports System.Printing
Imports SkClasses.WPF
Imports SkClasses.WPF.Design
Imports System.Resources
Imports Microsoft.Office.Interop.Excel
Imports GrapeCity.Spreadsheet.Data
Imports GrapeCity.Spreadsheet
Imports System.Windows.Media
Imports System.ComponentModel
Imports H2.Innsatu.H2_Insatu

#Disable Warning CA1416 'プラットフォームの互換性を検証

Partial Public Class H2_Insatu_ViewModelHyoji
	Implements IDisposable, INotifyPropertyChanged

	Public Function G2_GetAtaiData_Hiroshima(GcSp As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, recTemplateProperty As TemplateProperty, lstTemplateKomokuProperty As List(Of TemplateKomokuProperty), ByVal lstU000_U040_Kijyun As List(Of H2Classes.Model.Row_U000_U040),
																		   ByVal lstU000_U040_Taisyo As List(Of H2Classes.Model.Row_U000_U040), ByVal dicKaiso As Dictionary(Of Decimal, String),
																		   ByVal dicL002_L003 As Dictionary(Of Integer, Integer), ByRef intPageOffset As Integer, ByRef lstHyomatuProperty As List(Of HyomatuProperty),
																		   ByVal intClear As Integer, strLevel_Cyokuko As String, strLevel_Keihi As String, strLevel_Cyokuko_開始 As String, strLevel_Keihi_開始 As String, ByRef 広島内訳設計書Data As H2_HiroshimaUtiwake, ByVal recGI_U0_00U040_Kijyun_Heder As H2Classes.Model.Row_U000_U040) As Boolean

		' Only the Fukuyama form types return here. Every other 帳票種類 falls through to the shared
		' builder below.
		Select Case 広島内訳設計書Data.帳票種類

			Case 広島県内訳書種類.福山市公共下水道, 広島県内訳書種類.福山市特環
				Return G2_GetAtaiData_Hiroshima_Fukuyama(GcSp, recTemplateProperty, lstTemplateKomokuProperty, lstU000_U040_Kijyun, lstU000_U040_Taisyo, dicKaiso, dicL002_L003, intPageOffset, lstHyomatuProperty,
																			  intClear, strLevel_Cyokuko, strLevel_Keihi, strLevel_Cyokuko_開始, strLevel_Keihi_開始, 広島内訳設計書Data, recGI_U0_00U040_Kijyun_Heder)

			Case 広島県内訳書種類.福山市水道
				' For water-supply forms, versions below 20201000 use the shared Fukuyama builder
				' and later ones use the dedicated water-supply builder. Both get the same
				' arguments unchanged.
				If 広島内訳設計書Data.FukuyamaVersion < 20201000 Then
					Return G2_GetAtaiData_Hiroshima_Fukuyama(GcSp, recTemplateProperty, lstTemplateKomokuProperty, lstU000_U040_Kijyun, lstU000_U040_Taisyo, dicKaiso, dicL002_L003, intPageOffset, lstHyomatuProperty,
																			  intClear, strLevel_Cyokuko, strLevel_Keihi, strLevel_Cyokuko_開始, strLevel_Keihi_開始, 広島内訳設計書Data, recGI_U0_00U040_Kijyun_Heder)
				Else
					Return G2_GetAtaiData_Hiroshima_FukuyamaSuido(GcSp, recTemplateProperty, lstTemplateKomokuProperty, lstU000_U040_Kijyun, lstU000_U040_Taisyo, dicKaiso, dicL002_L003, intPageOffset, lstHyomatuProperty,
																			  intClear, strLevel_Cyokuko, strLevel_Keihi, strLevel_Cyokuko_開始, strLevel_Keihi_開始, 広島内訳設計書Data, recGI_U0_00U040_Kijyun_Heder)
				End If
		End Select

		' Used only for the dedicated-rate and design-rate lookups in the labour section.
		Dim s_Insat_View As New H2_Insatu_ViewModel


		Dim sk_math As New SkClasses.Common.SkStringMath.SkStringData
		' Output rows keyed by hierarchy index. An entry exists only once its row has been
		' written, which the labour parent walk below relies on.
		Dim dic設計書明細Data As New Dictionary(Of Integer, Row_Sekisan_meisai)


		Dim dic設計書経費Data As New Dictionary(Of String, Integer)
		Dim lst設計書経費Data_階層重複 As New List(Of Row_Sekisan_meisai)
		Dim dic設計書経費Kijyun As New Dictionary(Of String, Integer)

		' Parent ID to the IDs of its children, filled as rows are written and handed over at the
		' end.
		Dim dic親IDto子IDs As New Dictionary(Of Integer, List(Of Integer))
		' Maps each grid row index to the hierarchy key written on that row, so later code can get
		' from a grid row back to its detail row.
		Dim dic設計書明細IndexID As New Dictionary(Of Integer, Integer)   'SSの行index(行index、ID)

		Dim lst親明細ID As New List(Of Integer)

		'SS参照用d辞書
		Dim dic設計書明細Checkto明細ID As New Dictionary(Of String, String)
		' Child index to parent-record ID for every entry seen so far, including ones never
		' output. The labour parent walk climbs this map.
		Dim dic_meisaiid_anddiline As New Dictionary(Of Integer, Integer)
		' Created only on the first electrical/telecom 直工積上 row. For other forms it stays Nothing
		' and is stored as Nothing at the end.
		Dim dic機器単体費直工明細 As Dictionary(Of String, Integer)

		' Used only to detect design number 31 (this value plus one), whose level-1 name is taken
		' from 合算項目名称 instead.
		Dim k段組標準 As Integer = 30        '第２段目の列位置
		' The level strings are later passed to MeisaisyuturyokuHantei; null is turned into an
		' empty string first.
		If strLevel_Cyokuko Is Nothing Then
			strLevel_Cyokuko = ""
		End If
		If strLevel_Keihi Is Nothing Then
			strLevel_Keihi = ""
		End If

		Dim intIouwai As Integer = 0

		' Marks the first progress message. It is prefixed with this word once, on the first page
		' only, and then cleared.
		Dim strIouwai As String = "初回"
		Dim intページカウント As Integer = 0
		Dim rec_明細1 As New Tbl_U000_U040
		Dim dt_meisai1_dic As New DataTable
		rec_明細1.DecleretblU000_U040(dt_meisai1_dic)
		' Detail rows start at grid row 12, moved down by the form's start-row offset. Every write
		' below uses intLine, and it only grows.
		Dim intLine As Integer = 12    '印刷開始行
		intLine = intLine + 広島内訳設計書Data.Get内訳明細開始RowOffset
		Dim int親ID As Integer = 0

		Dim dic_meisaiid_areaindex_dictianary As New SkClasses.Common.Dictionary
		Dim dic労務費明細一覧 As New Dictionary(Of String, List(Of Integer))
		Dim dic設計書明細To労務費リスト As New Dictionary(Of Integer, String)
		Dim dic労務費一覧 As New Dictionary(Of String, List(Of Integer))
		Dim dic労務費単価最大値 As New Dictionary(Of String, Decimal)
		Dim dic労務費単価最低値 As New Dictionary(Of String, Decimal)
		Dim dic設計単価 As New Dictionary(Of String, Decimal)
		Dim dic入力単価 As New Dictionary(Of String, Decimal)

		Dim str会社名 As String = ""
		' The company name is written only when the constants hold a non-blank 出力会社名. Otherwise
		' the template cells keep their content.
		If _dic定数.ContainsKey("出力会社名") = True Then
			'20230220 dic定数に出力会社名が入っている場合
			str会社名 = CStr(_dic定数("出力会社名"))
		End If
		If Not String.IsNullOrWhiteSpace(str会社名) Then
			GcSp.Cells(6, 11).Text = str会社名

			' The second copy of the company name sits one row above the first detail row, so it
			' follows the same offset.
			GcSp.Cells(11 + 広島内訳設計書Data.Get内訳明細開始RowOffset, 14).Text = str会社名

		End If
		' The contractor permit number is shown only on the full cover layout. The simplified
		' layout leaves the cell alone.
		If Not 広島内訳設計書Data.内訳鑑出力項目簡略 Then
			If Not String.IsNullOrWhiteSpace(広島内訳設計書Data.元請負人建設業許可番号) Then
				GcSp.Cells(7, 11).Text = 広島内訳設計書Data.元請負人建設業許可番号
			End If
		End If

		'工事名の出力
		Dim str工事名1 As String = ""
		If 広島内訳設計書Data.dic基本項目 IsNot Nothing Then
			If 広島内訳設計書Data.dic基本項目.ContainsKey("工事名1") = True Then
				' 工事名1 holds a parameter string, and only its 項目値 part is shown.
				str工事名1 = sk_math.PrmGet(広島内訳設計書Data.dic基本項目("工事名1"), "項目値")
			End If
		End If
		If Not String.IsNullOrWhiteSpace(str工事名1) Then
			GcSp.Cells(6, 5).Text = str工事名1
		End If
		Dim cell_type_text_multi As New GrapeCity.Windows.SpreadGrid.TextCellType
		cell_type_text_multi.TextWrapping = System.Windows.TextWrapping.Wrap
		cell_type_text_multi.Multiline = True
		' The project-name cell always spans two columns and wraps. It spans one row in the
		' simplified layout and two rows otherwise, because the simplified layout drops the
		' location block below it.
		With GcSp.Cells(6, 5)
			.ColumnSpan = 2
			If 広島内訳設計書Data.内訳鑑出力項目簡略 Then
				.RowSpan = 1
			Else
				.RowSpan = 2
			End If
			.HorizontalAlignment = GrapeCity.Windows.SpreadGrid.CellHorizontalAlignment.Left
			.VerticalAlignment = GrapeCity.Windows.SpreadGrid.CellVerticalAlignment.Top
			.CellType = cell_type_text_multi
		End With

		'工事場所の出力
		If 広島内訳設計書Data.内訳鑑出力項目簡略 Then
			'20230302 工事場所非表示
			With GcSp.Cells(8, 5)
				.ColumnSpan = 1
				.RowSpan = 1
				.HorizontalAlignment = GrapeCity.Windows.SpreadGrid.CellHorizontalAlignment.Left
				.VerticalAlignment = GrapeCity.Windows.SpreadGrid.CellVerticalAlignment.Top
				.CellType = Nothing
			End With
		Else

			Dim str工事場所1 As String = ""
			If 広島内訳設計書Data.dic基本項目 IsNot Nothing Then
				If 広島内訳設計書Data.dic基本項目.ContainsKey("工事場所1") = True Then
					str工事場所1 = sk_math.PrmGet(広島内訳設計書Data.dic基本項目("工事場所1"), "項目値")
				End If
			End If
			If Not String.IsNullOrWhiteSpace(str工事場所1) Then
				GcSp.Cells(8, 5).Text = str工事場所1
			End If
			' The full layout gives the location the same two-by-two wrapping area as the project
			' name.
			With GcSp.Cells(8, 5)
				.ColumnSpan = 2
				.RowSpan = 2
				.HorizontalAlignment = GrapeCity.Windows.SpreadGrid.CellHorizontalAlignment.Left
				.VerticalAlignment = GrapeCity.Windows.SpreadGrid.CellVerticalAlignment.Top
				.CellType = cell_type_text_multi
			End With
		End If

		' Running totals for combined designs. They are filled from expense rows, emitted as
		' synthetic total rows, and zeroed by the 出力しない settings.
		Dim cyokusetuhi As Decimal = 0.0
		Dim kanrihi As Decimal = 0.0
		Dim syohizei As Decimal = 0.0
		Dim koujikakaku As Decimal = 0.0
		' Set only on the agriculture path. It asks for three extra total rows after the current
		' row and is reset at the start of every entry.
		Dim is会社名確認済 As Boolean = False
		' IDs for rows made up here start 100 above the largest hierarchy key, so they cannot
		' clash with real keys in dic設計書明細Data. Because of the Max call, dicKaiso must not be
		' empty.
		Dim int_last_index As Integer = System.Convert.ToInt32(dicKaiso.Keys.Max + 100)
		' Entries are handled in the dictionary's enumeration order, and grid rows are written in
		' that same order.
		For Each Kvp As KeyValuePair(Of Decimal, String) In dicKaiso
			Dim int_loop_index As Integer = System.Convert.ToInt32(Kvp.Key)
			is会社名確認済 = False
			Dim strKaisoValue As String = Kvp.Value
			Dim recGI_U0_00U040_Kijyun As New H2Classes.Model.Row_U000_U040
			Dim recGI_U0_00U040_Taisyo As New H2Classes.Model.Row_U000_U040
			'2022 11 07
			Dim str親レコードID As String = sk_math.PrmGet(strKaisoValue, "親レコードID")
			' A missing or non-numeric 親レコードID becomes -999, which the parent walk treats as the
			' root.
			Dim int_parent_id As Integer = -999
			If Integer.TryParse(str親レコードID, int_parent_id) = False Then
				int_parent_id = -999
			End If
			'2022 11 07
			dic_meisaiid_anddiline.Add(int_loop_index, int_parent_id)

			' Labour-rate data is gathered only for positive keys that index into the base list.
			' Zero and negative keys are made-up rows.
			If int_loop_index > 0 Then

				'労務費情報の場合 roumuhi、roumu: シフトjis 0xFB40以降が残る
				If lstU000_U040_Kijyun.Count > int_loop_index Then
					If lstU000_U040_Kijyun(int_loop_index) IsNot Nothing Then
						If lstU000_U040_Kijyun(int_loop_index).U040_A006_区分 = "D" OrElse
									lstU000_U040_Kijyun(int_loop_index).U040_A006_区分 = "E" Then
							Dim buf As Integer? = lstU000_U040_Kijyun(int_loop_index).U040_I020_集計区分_材料費_労務費_経費_損料_市場単価
							' Only I020 = 1 counts as market-rate labour. A null I020 gives
							' Nothing, which If treats as False.
							Dim test市場単価対象 As Boolean? = If(buf Is Nothing, CType(Nothing, Boolean?), buf = 1)
							If test市場単価対象 Then
								'労務費（市場単価対象）
								Dim test労務種別 As Boolean = False
								' The trade name comes from 名称_編集 in the spare field after keyword
								' conversion, and falls back to the detail name when that is
								' empty.
								Dim str職種 As String = sk_math.KeywordHenkanToKey(sk_math.PrmGet(lstU000_U040_Kijyun(int_loop_index).U040_M900_M_予備2, "名称_編集"))
								If str職種 = "" Then
									str職種 = lstU000_U040_Kijyun(int_loop_index).U040_A011_名称
								End If


								Dim str労務コード As String
								' The labour code is the detail ID when the business-consignment
								' flag is on. Otherwise it is the user ID, unless that ID is empty
								' or starts with "T0", in which case the detail ID is used.
								If 広島内訳設計書Data.Is広島県業務委託経費区分出力 Then
									str労務コード = lstU000_U040_Kijyun(int_loop_index).U040_A001_明細ID
								Else
									If String.IsNullOrEmpty(lstU000_U040_Kijyun(int_loop_index).U040_A004_ユーザーID) = False AndAlso lstU000_U040_Kijyun(int_loop_index).U040_A004_ユーザーID.StartsWith("T0") Then
										str労務コード = lstU000_U040_Kijyun(int_loop_index).U040_A001_明細ID
									Else
										str労務コード = lstU000_U040_Kijyun(int_loop_index).U040_A004_ユーザーID
									End If
								End If

								' 20220720 ウィザードのコード定数に含まれていれば、それが正
								' 含まれてていなければ名称定数
								Dim strコード名称 As String = ""
								' A name found by code wins, but an empty result falls back to the
								' trade name. If the code is unknown, lookup by trade name
								' follows. If that also fails, the trade name is used and
								' registered with the form data.
								If 広島内訳設計書Data.Get労務職種名称Fromコード(str労務コード, strコード名称) Then
									If String.IsNullOrEmpty(strコード名称) Then
										strコード名称 = str職種
									End If
								Else
									If 広島内訳設計書Data.Get労務職種名称(str職種, strコード名称) = True Then
									Else
										strコード名称 = str職種
										'2024 05 15 もし単価に表示された名称がコードを含んでいなければ
										'広島内訳設計書Data.dic労務職種名称と合致して、
										'dic単価一覧のまま戻る場合にコードを含まない名称で返されてしまう。
										広島内訳設計書Data.Add労務費(strコード名称, lstU000_U040_Kijyun(int_loop_index))
									End If
								End If
								'20220720

								If dic労務費明細一覧.ContainsKey(strコード名称) Then
									dic労務費明細一覧(strコード名称).Add(int_loop_index)
								Else
									Dim listTemp As New List(Of Integer)
									listTemp.Add(int_loop_index)
									dic労務費明細一覧.Add(strコード名称, listTemp)
								End If


								'2022 09 09 一覧の1行の場合
								Dim intOyaID As Integer = int_loop_index
								Dim boolOyaFound As Boolean = False
								' Climbs from this entry through the parent map until it reaches
								' an entry that already has an output row, then lists the labour
								' name under it. For example, entry 57 with parent 40, whose
								' parent 12 is output, files the name under 12. Reaching an ID
								' with no map entry (such as -999) stops the climb without filing
								' anything.
								Do
									If dic設計書明細Data.ContainsKey(intOyaID) Then
										'2022 09 09
										If dic設計書明細To労務費リスト.ContainsKey(intOyaID) Then
											' Names are stored as "[_労_]A[_労_]B[_労_]". Checking
											' with the markers on both sides stops "作業員" from
											' matching inside "普通作業員".
											If dic設計書明細To労務費リスト(intOyaID).Contains("[_労_]" & strコード名称 & "[_労_]") = False Then
												dic設計書明細To労務費リスト(intOyaID) = dic設計書明細To労務費リスト(intOyaID) & strコード名称 & "[_労_]"
											End If
										Else
											dic設計書明細To労務費リスト.Add(intOyaID, "[_労_]" & strコード名称 & "[_労_]")
										End If
										' The reverse index: for each labour name, the output rows
										' that include it, with no duplicates.
										If dic労務費一覧.ContainsKey(strコード名称) = False Then
											dic労務費一覧.Add(strコード名称, New List(Of Integer))
										End If
										If dic労務費一覧(strコード名称).Contains(intOyaID) = False Then
											dic労務費一覧(strコード名称).Add(intOyaID)
										End If
										boolOyaFound = True
										Exit Do
									Else
										If dic_meisaiid_anddiline.ContainsKey(intOyaID) = True Then
											intOyaID = dic_meisaiid_anddiline(intOyaID)
										Else
											boolOyaFound = True
											Exit Do
										End If
									End If
								Loop Until boolOyaFound = True

								Dim str採用単価名 As String = sk_math.PrmGet(lstU000_U040_Kijyun(int_loop_index).U040_M900_M_予備2, "採用単価名")
								Dim boolFound As Boolean = False
								Dim decTanka As Decimal = 0
								Dim decTankaNyuryoku As Decimal = 0
								' Rows of kind E, or rows whose chosen rate is an estimate, take
								' the C014 amount as the entered rate. The first positive value
								' per name wins, and the design rate stays 0.
								If lstU000_U040_Kijyun(int_loop_index).U040_A006_区分 = "E" OrElse str採用単価名 = "見積単価" Then
									'区分が見積単価、または採用単価名が見積の場合に入力単価へ登録
									decTankaNyuryoku = lstU000_U040_Kijyun(int_loop_index).U040_C014_表題合計_経費明細_最低制限価格_調整金額
									decTanka = 0
									If decTankaNyuryoku > 0 Then
										If dic入力単価.ContainsKey(strコード名称) = False Then
											dic入力単価.Add(strコード名称, decTankaNyuryoku)
										End If
									End If
								ElseIf str採用単価名 = "専用単価" Then
									' A dedicated rate is looked up by design number and labour
									' code. Whether it is found or not, only a positive result is
									' stored below.
									If s_Insat_View.Get専用単価(lstU000_U040_Kijyun(int_loop_index).U000_L000_設計書No, str労務コード, decTanka) Then
									End If
								Else
									If lstU000_U040_Kijyun(int_loop_index).U040_A006_区分 = "D" Then
										' For kind D rows with no entered rate for this name yet,
										' the design-rate table is tried. On a miss, C014 becomes
										' the entered rate, and here the last positive value wins,
										' overwriting any earlier one.
										If dic入力単価.ContainsKey(strコード名称) = False Then
											If s_Insat_View.Get設計Tanka(str採用単価名, str労務コード, decTanka) Then
												' boolFound is set on both outcomes, so a design
												' rate of 0 is still recorded below. This marks that
												' a lookup was made for the name.
												boolFound = True
											Else
												boolFound = True

												decTanka = 0
												decTankaNyuryoku = lstU000_U040_Kijyun(int_loop_index).U040_C014_表題合計_経費明細_最低制限価格_調整金額
												If decTankaNyuryoku > 0 Then
													If dic入力単価.ContainsKey(strコード名称) Then
														dic入力単価(strコード名称) = decTankaNyuryoku
													Else
														dic入力単価.Add(strコード名称, decTankaNyuryoku)
													End If
												End If
											End If
										End If
									Else
										If decTankaNyuryoku > 0 Then
											If dic入力単価.ContainsKey(strコード名称) = False Then
												dic入力単価.Add(strコード名称, decTankaNyuryoku)
											End If
										End If
									End If
								End If
								' The first design rate per name wins. A zero rate is stored only
								' when a design-table lookup was made.
								If decTanka > 0 Then
									If dic設計単価.ContainsKey(strコード名称) = False Then
										dic設計単価.Add(strコード名称, decTanka)
									End If
								ElseIf boolFound Then
									If dic設計単価.ContainsKey(strコード名称) = False Then
										dic設計単価.Add(strコード名称, decTanka)
									End If
								End If

								' The per-unit price C011 feeds the max/min range. Only positive
								' prices count. For example, 18000, 19500 and 17000 for one name
								' give max 19500 and min 17000.
								Dim decTanka_max As Decimal
								If lstU000_U040_Kijyun(int_loop_index).U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる Is Nothing Then
									decTanka_max = 0
								Else
									decTanka_max = lstU000_U040_Kijyun(int_loop_index).U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる
								End If
								If decTanka_max > 0 Then
									If dic労務費単価最大値.ContainsKey(strコード名称) Then
										If dic労務費単価最大値(strコード名称) < decTanka_max Then
											dic労務費単価最大値(strコード名称) = decTanka_max
										End If
									Else
										dic労務費単価最大値.Add(strコード名称, decTanka_max)
									End If

									If dic労務費単価最低値.ContainsKey(strコード名称) = True Then
										If dic労務費単価最低値(strコード名称) > decTanka_max Then
											dic労務費単価最低値(strコード名称) = decTanka_max
										End If
									Else
										dic労務費単価最低値.Add(strコード名称, decTanka_max)
									End If

								End If

							End If
						End If
					End If
				End If
			End If

			Dim int出力判定 As Integer
			' Entries for which MeisaisyuturyokuHantei returns -1 are skipped completely. The base
			' and target records passed here are read by the later steps.
			If MeisaisyuturyokuHantei(Kvp.Value, CInt(Kvp.Key), int出力判定, recTemplateProperty, strLevel_Cyokuko, strLevel_Keihi, strLevel_Cyokuko_開始, strLevel_Keihi_開始, strKaisoValue,
									  lstU000_U040_Kijyun, recGI_U0_00U040_Kijyun, lstU000_U040_Taisyo, recGI_U0_00U040_Taisyo, dicL002_L003) <> -1 Then


				' For business-consignment civil-engineering forms, expense rows flagged 積上区分 1
				' named 解析等調査委託費 are skipped. 直接作業費 matches an empty Case and is output normally.
				If 広島内訳設計書Data.帳票種類 = 広島県内訳書種類.業務委託土木 AndAlso strKaisoValue.Contains("明細種別=経費明細") = True Then
					'判定による絞り込み
					'直接作業費
					'解析等調査委託費
					If int_loop_index > 0 Then
						'労務費情報の場合 roumuhi、roumu: シフトjis 0xFB40以降が残る
						If lstU000_U040_Kijyun.Count > int_loop_index Then
							If lstU000_U040_Kijyun(int_loop_index) IsNot Nothing Then
								If lstU000_U040_Kijyun(int_loop_index).U040_I000_条件完了_経費明細_積上区分 IsNot Nothing Then
									If lstU000_U040_Kijyun(int_loop_index).U040_I000_条件完了_経費明細_積上区分 = 1 Then
										Dim strNAME As String = lstU000_U040_Kijyun(int_loop_index).U040_A011_名称
										Select Case strNAME
											Case "直接作業費"
											Case "解析等調査委託費"
												Continue For
										End Select

									End If
								End If
							End If
						End If
					End If
				ElseIf 広島内訳設計書Data.帳票種類 = 広島県内訳書種類.電気通信 AndAlso strKaisoValue.Contains("明細種別=直工積上") = True Then
					'機器単体費に設計番号を付加してdic機器単体費直工明細に登録
					If dic機器単体費直工明細 Is Nothing Then
						dic機器単体費直工明細 = New Dictionary(Of String, Integer)
						dic機器単体費直工明細.Clear()
					End If
					' A row is registered only when its name starts with 機器単体費（ and its
					' aggregation class starts with 機器単体費. The key is the name plus "_" plus the
					' design number, and the first index per key is kept.
					If lstU000_U040_Kijyun(int_loop_index).U040_A011_名称.StartsWith("機器単体費（") = True AndAlso
						lstU000_U040_Kijyun(int_loop_index).U040_A040_明細ユーザー集計区分 IsNot Nothing AndAlso
						lstU000_U040_Kijyun(int_loop_index).U040_A040_明細ユーザー集計区分.StartsWith("機器単体費") = True Then

						Dim str_lis_key As String = lstU000_U040_Kijyun(int_loop_index).U040_A011_名称 & "_" & sk_math.PrmGet(strKaisoValue, "設計番号")
						If dic機器単体費直工明細.ContainsKey(str_lis_key) = False Then
							dic機器単体費直工明細.Add(str_lis_key, int_loop_index)
						End If
					End If

				End If
				' The second output gate. Only entries passing it get grid rows, progress updates
				' or totals.
				If Syosaijyoho_SyuturyokuHantei(recTemplateProperty, CInt(Kvp.Key), strKaisoValue, recGI_U0_00U040_Kijyun, dic設計書明細Checkto明細ID, lstU000_U040_Kijyun, 100, dicL002_L003, lstU000_U040_Taisyo, recGI_U0_00U040_Kijyun_Heder, dicKaiso) Then

					Dim int設計番号 As Integer
					' Combined simplified disaster forms skip the total handling. Totals are kept
					' only for combined designs in mode 2, and only from expense rows.
					If 広島内訳設計書Data.Is合算設計書 AndAlso 広島内訳設計書Data.帳票種類 = 広島県内訳書種類.土木災害簡略版 Then
					Else

						If 広島内訳設計書Data.Is合算設計書 AndAlso 広島内訳設計書Data.工事費計出力項目Mode = 2 Then

							'対象設計書判定
							If sk_math.PrmGet(strKaisoValue, "明細種別") = "経費明細" Then

								Dim str設計番号 As String = sk_math.PrmGet(strKaisoValue, "設計番号")
								If IsNumeric(str設計番号) Then
									int設計番号 = CInt(str設計番号)
								Else
									int設計番号 = 0
								End If
								str親レコードID = sk_math.PrmGet(strKaisoValue, "親レコードID")
								' int親ID is refreshed here for the synthetic rows built in this
								' branch. It is parsed again before the normal row is recorded.
								If Integer.TryParse(str親レコードID, int親ID) = False Then
									int親ID = -999    'ルートノード
								End If
								Dim str現状の合算経費名 As String = sk_math.PrmGet(strKaisoValue, "レベル１名称")
								Dim str名称編集 As String = Nothing

								' The level-1 name picks which running total the row's C012 amount
								' joins. Each total is kept only when 工事費計出力_<design number> is
								' set to 出力する. The 出力しない setting, or a missing key, zeroes that
								' total.
								Select Case str現状の合算経費名
									Case "工事合計", "工事費計"

										If 広島内訳設計書Data.Dic工事費別出力設定 IsNot Nothing AndAlso 広島内訳設計書Data.Dic工事費別出力設定.ContainsKey("工事費計出力_" & int設計番号) Then
											If 広島内訳設計書Data.Dic工事費別出力設定("工事費計出力_" & int設計番号) = "出力する" Then

												'名称編集を上書きし、金額をcyokusetuhiに加算
												If 広島内訳設計書Data.帳票種類 = 広島県内訳書種類.治山林道 Then
													str名称編集 = sk_math.PrmGet(strKaisoValue, "名称編集")
													If String.IsNullOrEmpty(str名称編集) Then
														'名称編集にセットがない場合にセット
														strKaisoValue = sk_math.PrmSet(strKaisoValue, "名称編集=工事費")
													End If
												Else
													strKaisoValue = sk_math.PrmSet(strKaisoValue, "名称編集=* *工事費* *")
												End If
												Dim decKei As Decimal
												If lstU000_U040_Kijyun(int_loop_index).U040_C012_金額 Is Nothing Then
													decKei = 0
												Else
													decKei = lstU000_U040_Kijyun(int_loop_index).U040_C012_金額
												End If
												cyokusetuhi += decKei
												Select Case 広島内訳設計書Data.帳票種類
													Case 広島県内訳書種類.農林
														' Asking for both 工事費計出力 and 工事費合計出力 on agriculture
														' forms sets the flag that adds the three total rows
														' after this row is written.
														If 広島内訳設計書Data.Dic工事費別出力設定.ContainsKey("工事費合計出力_" & int設計番号) AndAlso 広島内訳設計書Data.Dic工事費別出力設定("工事費合計出力_" & int設計番号) = "出力する" Then
															is会社名確認済 = True
														End If
														'20240308 工事費計は工事費に置き換え
														'農林の場合　工事費が工事費計へシフト
														str名称編集 = sk_math.PrmGet(strKaisoValue, "名称編集")
														' On agriculture forms this replaces the decorated
														' label set just above with plain 工事費, so the row
														' reads 工事費 in the end.
														If String.IsNullOrEmpty(str名称編集) OrElse str名称編集 = "工事費" Then
														Else
															strKaisoValue = sk_math.PrmSet(strKaisoValue, "名称編集=工事費")
														End If
												End Select
											ElseIf 広島内訳設計書Data.Dic工事費別出力設定("工事費計出力_" & int設計番号) = "出力しない" Then
												'経費明細の行を"工事費計　*"に書き換える-該当する行のcyokusetuhi、syohizei、koujikakakuを"0"に書き換え

												If 広島内訳設計書Data.帳票種類 = 広島県内訳書種類.治山林道 Then
													str名称編集 = sk_math.PrmGet(strKaisoValue, "名称編集")
													If String.IsNullOrEmpty(str名称編集) Then
														'名称編集にセットがない場合にセット
														strKaisoValue = sk_math.PrmSet(strKaisoValue, "名称編集=工事費計")
													End If
												ElseIf 広島内訳設計書Data.帳票種類 = 広島県内訳書種類.農林 Then
													str名称編集 = sk_math.PrmGet(strKaisoValue, "名称編集")
													If String.IsNullOrEmpty(str名称編集) Then
														'名称編集にセットがない場合にセット
														strKaisoValue = sk_math.PrmSet(strKaisoValue, "名称編集=＊＊請負工事費計＊＊")
													End If
												Else
													strKaisoValue = sk_math.PrmSet(strKaisoValue, "名称編集=＊＊工事費計＊＊")
												End If
												koujikakaku = 0
												syohizei = 0
												cyokusetuhi = 0
											End If
										Else
											cyokusetuhi = 0
										End If
									' When 契約保証費計 is output, its amount joins kanrihi. If the
									' grand total is also wanted, the original row is replaced by
									' two synthetic rows.
									Case "契約保証費計"

										If 広島内訳設計書Data.Dic工事費別出力設定 IsNot Nothing AndAlso 広島内訳設計書Data.Dic工事費別出力設定.ContainsKey("工事費計出力_" & int設計番号) Then
											If 広島内訳設計書Data.Dic工事費別出力設定("工事費計出力_" & int設計番号) = "出力する" Then
												'契約保証費計の金額をkanrihiに加算

												Dim decKei As Decimal
												If lstU000_U040_Kijyun(int_loop_index).U040_C012_金額 Is Nothing Then
													decKei = 0
												Else
													decKei = lstU000_U040_Kijyun(int_loop_index).U040_C012_金額
												End If
												kanrihi = kanrihi + decKei
												' Builds a parameter string in the same key=value;
												' format that PrmGet reads, describing a depth-0
												' expense row. カウントID is the negative of the current
												' index.
												If 広島内訳設計書Data.Dic工事費別出力設定.ContainsKey("工事費合計出力_" & int設計番号) AndAlso 広島内訳設計書Data.Dic工事費別出力設定("工事費合計出力_" & int設計番号) = "出力する" Then
													Dim strcyokusetuhi As New System.Text.StringBuilder
													strcyokusetuhi.Clear()
													strcyokusetuhi.Append("明細種別=経費明細;")
													strcyokusetuhi.Append("コード=" & vbTab & ";strA001=;")
													strcyokusetuhi.Append("ページ番号=0;階層の深さ=0;")
													strcyokusetuhi.Append("名称編集=* *工事費計* *;")
													strcyokusetuhi.Append("数量編集=-;")
													strcyokusetuhi.Append("単位編集=-;")
													strcyokusetuhi.Append("設計番号=" & int設計番号 & ";")
													strcyokusetuhi.Append("最終階層=;")
													strcyokusetuhi.Append("出力=True;")
													strcyokusetuhi.Append("レベル１名称=合算工事費計;")
													strcyokusetuhi.Append("レベル名称=経費明細[レベル名称];")
													strcyokusetuhi.Append("カウントID=" & -int_loop_index)
													Dim strValue As String = strcyokusetuhi.ToString
													'工事費計を出力
													Dim recGI_U0_00U040_Kanjo As New H2Classes.Model.Row_U000_U040
													Dim recGI_U0_00U040_Kanjo_Taisyo As H2Classes.Model.Row_U000_U040
													recGI_U0_00U040_Kanjo.U040_C012_金額 = cyokusetuhi
													' The first synthetic row carries the accumulated
													' cyokusetuhi as its C012 amount.
													G2_GetAtaiData_Hiroshima_Sub(GcSp, recTemplateProperty, lstTemplateKomokuProperty, recGI_U0_00U040_Kanjo, recGI_U0_00U040_Kanjo_Taisyo, lstU000_U040_Kijyun, lstU000_U040_Taisyo,
																					lstHyomatuProperty, intLine, int_last_index, int親ID,
																					dic設計書明細Data,
																					dic設計書経費Data,
																					dic親IDto子IDs,
																					dic設計書経費Kijyun,
																					dic設計書明細IndexID, strValue, 広島内訳設計書Data)
													' Advances the made-up ID counter and the grid row,
													' growing RowCount so the next row exists.
													int_last_index += 1

													intLine = intLine + 1
													If GcSp.RowCount < intLine + 1 Then
														GcSp.RowCount = intLine + 1
													End If

													strcyokusetuhi.Clear()
													strcyokusetuhi.Append("明細種別=経費明細;")
													strcyokusetuhi.Append("コード=" & vbTab & ";strA001=;")
													strcyokusetuhi.Append("ページ番号=0;階層の深さ=0;")
													strcyokusetuhi.Append("名称編集=* *契約保証費計* *;")
													strcyokusetuhi.Append("数量編集=-;")
													strcyokusetuhi.Append("単位編集=-;")
													strcyokusetuhi.Append("設計番号=" & int設計番号 & ";")
													strcyokusetuhi.Append("最終階層=;")
													strcyokusetuhi.Append("出力=True;")
													strcyokusetuhi.Append("レベル１名称=合算契約保証費計;")
													strcyokusetuhi.Append("レベル名称=経費明細[レベル名称];")
													strcyokusetuhi.Append("カウントID=" & -int_loop_index)
													strValue = strcyokusetuhi.ToString
													'契約保証費計を出力
													recGI_U0_00U040_Kanjo = New H2Classes.Model.Row_U000_U040
													recGI_U0_00U040_Kanjo.U040_C012_金額 = kanrihi
													' The second synthetic row carries kanrihi. Both
													' totals are cleared afterwards so the next design
													' number starts fresh.
													G2_GetAtaiData_Hiroshima_Sub(GcSp, recTemplateProperty, lstTemplateKomokuProperty, recGI_U0_00U040_Kanjo, recGI_U0_00U040_Kanjo_Taisyo, lstU000_U040_Kijyun, lstU000_U040_Taisyo,
																					lstHyomatuProperty, intLine, int_loop_index, int親ID,
																					dic設計書明細Data,
																					dic設計書経費Data,
																					dic親IDto子IDs,
																					dic設計書経費Kijyun,
																					dic設計書明細IndexID, strValue, 広島内訳設計書Data)
													intLine = intLine + 1
													If GcSp.RowCount < intLine + 1 Then
														GcSp.RowCount = intLine + 1
													End If
													cyokusetuhi = 0
													kanrihi = 0
												End If
												' Once the guarantee total is output, the original
												' 契約保証費計 row itself is never written, whether or not
												' the synthetic rows were added.
												Continue For
											End If
										Else
											kanrihi = 0
										End If
									' The amount is read before the setting check, but it joins
									' syohizei only when output is on.
									Case "消費税相当額"
										'消費税相当額格納
										Dim decKei As Decimal
										If lstU000_U040_Kijyun(int_loop_index).U040_C012_金額 Is Nothing Then
											decKei = 0
										Else
											decKei = lstU000_U040_Kijyun(int_loop_index).U040_C012_金額
										End If
										If 広島内訳設計書Data.Dic工事費別出力設定 IsNot Nothing AndAlso 広島内訳設計書Data.Dic工事費別出力設定.ContainsKey("工事費計出力_" & int設計番号) Then
											If 広島内訳設計書Data.Dic工事費別出力設定("工事費計出力_" & int設計番号) = "出力する" Then

												syohizei = syohizei + decKei
												Select Case 広島内訳設計書Data.帳票種類

													Case 広島県内訳書種類.農林
														'20240227 消費税相当額は固定
														str名称編集 = sk_math.PrmGet(strKaisoValue, "名称編集")
														' Agriculture forms force the label to 消費税相当額 only
														' when some other non-empty label is set. An empty
														' label is left empty.
														If Not String.IsNullOrEmpty(str名称編集) AndAlso str名称編集 <> "消費税相当額" Then
															strKaisoValue = sk_math.PrmSet(strKaisoValue, "名称編集=消費税相当額")
														End If
												End Select

											Else

												syohizei = 0

											End If
										Else
											syohizei = 0
										End If
									' Works like the consumption-tax case, but the amount joins
									' koujikakaku.
									Case "工事価格"

										Dim decKei As Decimal
										If lstU000_U040_Kijyun(int_loop_index).U040_C012_金額 Is Nothing Then
											decKei = 0
										Else
											decKei = lstU000_U040_Kijyun(int_loop_index).U040_C012_金額
										End If

										If 広島内訳設計書Data.Dic工事費別出力設定 IsNot Nothing AndAlso 広島内訳設計書Data.Dic工事費別出力設定.ContainsKey("工事費計出力_" & int設計番号) Then
											If 広島内訳設計書Data.Dic工事費別出力設定("工事費計出力_" & int設計番号) = "出力する" Then

												koujikakaku = koujikakaku + decKei

												Select Case 広島内訳設計書Data.帳票種類

													Case 広島県内訳書種類.農林
														'20240227
														'農林の場合　工事費価格を工事価格へシフト
														str名称編集 = sk_math.PrmGet(strKaisoValue, "名称編集")
														If Not String.IsNullOrEmpty(str名称編集) AndAlso str名称編集 <> "工事価格" Then
															strKaisoValue = sk_math.PrmSet(strKaisoValue, "名称編集=工事価格")
														End If
												End Select

											Else
												koujikakaku = 0
											End If
										Else
											koujikakaku = 0
										End If
								End Select
							End If

						End If

					End If


					' Factory-production rows set the form data's indexed flag for the current
					' design number and record their index. The bounds checks guard made-up keys
					' and short lists.
					If lstU000_U040_Kijyun IsNot Nothing _
						AndAlso int_loop_index >= 0 _
						AndAlso lstU000_U040_Kijyun.Count > int_loop_index _
						AndAlso lstU000_U040_Kijyun(int_loop_index) IsNot Nothing _
						AndAlso lstU000_U040_Kijyun(int_loop_index).U040_A040_明細ユーザー集計区分 = "工場製作費" Then
						'dic_[int設計書20NO] = true できる
						広島内訳設計書Data(int設計番号) = True
						'集計区分登録
						広島内訳設計書Data.Add明細ユーザー集計区分工場製作費明細(int_loop_index)
					End If

					intIouwai = intIouwai + 1
					' Progress runs from 20 to 100 percent across the entries that pass both
					' gates. For example, entry 25 of 50 gives 20 + 25/50*100*80/100 = 60.
					Dim intPersent As Integer = CInt(20 + intIouwai / dicKaiso.Count * 100 * 80 / 100)
					If intページカウント + intPageOffset = 1 And strIouwai = "初回" Then
						RaiseEvent ProgressBaer_changed(intPersent, strIouwai & intPersent & "%")
						strIouwai = ""
					Else
						RaiseEvent ProgressBaer_changed(intPersent, intPersent & "%")
					End If
					' A cancel request returns True straight away. The rows written so far stay in
					' the grid, but none of the collected maps are stored on 広島内訳設計書Data.
					If gintEsc = 2 Then
						Return True
					End If

					'埋め込み関数の宣言 H2_Insatu_Kansuとして呼び出し
					Dim udunset As New H2_Insatu_Kansu(_dic定数, 0, "")


					' Negative keys are combined-display rows. Their amount comes from the expense
					' value named by 合算経費名 when that value is numeric. Name, unit 式 and quantity 1
					' are set on both the base and target records.
					If CDec(Kvp.Key) < 0 Then
						'※道路法面工が含まれている場合、パラメータ「合算表示名称」を設定する
						Dim str合算表示名称経費 As String = ""
						'合算表示名称経費の値の取得
						udunset.経費_値の取得(str合算表示名称経費, sk_math.PrmGet(strKaisoValue, "合算経費名"), "")
						If IsNumeric(str合算表示名称経費) Then
							recGI_U0_00U040_Kijyun.U040_C012_金額 = CDec(str合算表示名称経費)
						End If
						recGI_U0_00U040_Kijyun.U040_A011_名称 = sk_math.PrmGet(strKaisoValue, "合算表示名称")
						recGI_U0_00U040_Kijyun.U040_A012_規格 = ""
						recGI_U0_00U040_Kijyun.U040_A016_明細備考 = ""
						recGI_U0_00U040_Kijyun.U040_M900_M_予備2 = ""
						recGI_U0_00U040_Kijyun.U040_A014_単位 = "式"
						recGI_U0_00U040_Kijyun.U040_C010_数量 = 1

						If IsNumeric(str合算表示名称経費) Then
							recGI_U0_00U040_Taisyo.U040_C012_金額 = CDec(str合算表示名称経費)
						End If
						recGI_U0_00U040_Taisyo.U040_A011_名称 = sk_math.PrmGet(strKaisoValue, "合算表示名称")
						recGI_U0_00U040_Taisyo.U040_A012_規格 = ""
						recGI_U0_00U040_Taisyo.U040_A016_明細備考 = ""
						recGI_U0_00U040_Taisyo.U040_M900_M_予備2 = ""
						recGI_U0_00U040_Taisyo.U040_A014_単位 = "式"
						recGI_U0_00U040_Taisyo.U040_C010_数量 = 1

					End If

					Dim int階層の深さ As Integer
					' An entry whose depth cannot be parsed writes nothing at all, because every
					' cell write and bookkeeping step below sits in the Else branch.
					If Integer.TryParse(sk_math.PrmGet(strKaisoValue, "階層の深さ"), int階層の深さ) = False Then
						int階層の深さ = -1
					Else
						Dim int経費積上加算調整 As Integer = 0     ' 積上区分の設定判別_Start-End
						Dim test経費直工非出力 As Boolean = False
						Select Case 広島内訳設計書Data.帳票種類
							Case 広島県内訳書種類.業務委託土木
								' Depth-0 direct-cost root rows keep their name and amount, but
								' the unit and quantity are blanked and the amounts are drawn in a
								' transparent colour.
								If int階層の深さ = 0 AndAlso sk_math.PrmGet(strKaisoValue, "明細種別").StartsWith("直工ルート") Then
									test経費直工非出力 = True
								End If
							Case 広島県内訳書種類.土木災害簡略版
								'直工と積上の明細は出力しない
								Dim str明細種別 As String = sk_math.PrmGet(strKaisoValue, "明細種別")
								' Simplified disaster forms write no direct-cost rows and no rows
								' whose kind contains 積上.
								If str明細種別.StartsWith("直工") Then
									Continue For
								End If
								If str明細種別.Contains("積上") Then
									Continue For
								End If
							Case Else
								If int階層の深さ = 0 AndAlso sk_math.PrmGet(strKaisoValue, "明細種別").StartsWith("直工ルート") Then
									test経費直工非出力 = True
								End If
						End Select
						Dim strＡcell As String = ""
						Dim recGI_U0_00U040_Koumoku As New TemplateKomokuProperty
						With recGI_U0_00U040_Koumoku
							.エクセルシート番号 = 1 'strシート名
							.セクション = "明細"
							.フィールド名 = "明細名称"
							.項目名 = "名称"
							.座標 = "7:6"
							' In Hiroshima-city expense-class mode, 経費積上 rows move one level
							' deeper, unless that would pass 6. For example, depth 2 becomes レベル３,
							' while depth 6 stays at 6.
							If 広島内訳設計書Data.Is広島市経費区分出力 AndAlso sk_math.PrmGet(strKaisoValue, "明細種別") = "経費積上" Then

								int経費積上加算調整 = 1
								If int階層の深さ + int経費積上加算調整 > 6 Then
									int経費積上加算調整 = 0
								End If
							Else
								int経費積上加算調整 = 0
							End If
							' Combined levels 0 to 5 map to レベル０ to レベル５. Anything higher gets an
							' empty condition.
							Select Case int階層の深さ + int経費積上加算調整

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

						If G2_SS_GetAtai(recTemplateProperty, recGI_U0_00U040_Koumoku, lstHyomatuProperty, recGI_U0_00U040_Kijyun, recGI_U0_00U040_Taisyo, lstU000_U040_Kijyun, lstU000_U040_Taisyo, dt_meisai1_dic, strＡcell, strKaisoValue, 0) Then
							If strＡcell IsNot Nothing Then
								' Rows whose hierarchy count number is in 10–19, 110–119 or
								' 210–219, and which have no 名称_編集, are named 本工事費.
								If (recGI_U0_00U040_Kijyun.U000_L002_設計書階層カウントNo >= 10 AndAlso recGI_U0_00U040_Kijyun.U000_L002_設計書階層カウントNo < 20) OrElse
						   (recGI_U0_00U040_Kijyun.U000_L002_設計書階層カウントNo >= 110 AndAlso recGI_U0_00U040_Kijyun.U000_L002_設計書階層カウントNo < 120) OrElse
						   (recGI_U0_00U040_Kijyun.U000_L002_設計書階層カウントNo >= 210 AndAlso recGI_U0_00U040_Kijyun.U000_L002_設計書階層カウントNo < 220) Then
									If String.IsNullOrEmpty(sk_math.PrmGet(recGI_U0_00U040_Kijyun.U040_M900_M_予備2, "名称_編集")) = True Then
										strＡcell = "本工事費"
									End If
								End If
								'置換処理
								If recGI_U0_00U040_Koumoku.置換情報.Length > 0 Then
									strＡcell = ChikanJyoho(recGI_U0_00U040_Koumoku, strＡcell, strＡcell, sk_math.PrmGet(strKaisoValue, "明細種別"))
								End If
							End If
						End If
						' Business-consignment civil forms move 経費積上 rows deeper than 1 one column
						' left. This affects placement only, because the level condition was
						' already chosen.
						If 広島内訳設計書Data.帳票種類 = 広島県内訳書種類.業務委託土木 AndAlso sk_math.PrmGet(strKaisoValue, "明細種別") = "経費積上" AndAlso int階層の深さ > 1 Then
							int経費積上加算調整 = -1
						End If
						Dim worksheet_A列 As New GrapeCity.Windows.SpreadGrid.TextCellType
						' The name starts at column depth+adjust+1 and runs to column 6, or to
						' column 8 when the spec column is hidden. For example, depth 2 gives
						' column 3 with span 4 (or 6).
						With GcSp.Cells(intLine, int階層の深さ + int経費積上加算調整 + 1)
							.CellType = worksheet_A列
						End With
						GcSp.Cells(intLine, int階層の深さ + int経費積上加算調整 + 1).Text = strＡcell
						If 広島内訳設計書Data.Is広島県業務委託経費区分出力 Then
							GcSp.Cells(intLine, int階層の深さ + int経費積上加算調整 + 1).ColumnSpan = 8 - (int階層の深さ + int経費積上加算調整)
						Else
							GcSp.Cells(intLine, int階層の深さ + int経費積上加算調整 + 1).ColumnSpan = 6 - (int階層の深さ + int経費積上加算調整)
						End If

						Dim strB_規格 As String = ""
						recGI_U0_00U040_Koumoku = New TemplateKomokuProperty
						With recGI_U0_00U040_Koumoku
							.エクセルシート番号 = 1 'strシート名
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
						If G2_SS_GetAtai(recTemplateProperty, recGI_U0_00U040_Koumoku, lstHyomatuProperty, recGI_U0_00U040_Kijyun, recGI_U0_00U040_Taisyo, lstU000_U040_Kijyun, lstU000_U040_Taisyo, dt_meisai1_dic, strB_規格, strKaisoValue, 0) Then
							If strB_規格 IsNot Nothing Then
								If recGI_U0_00U040_Koumoku.置換情報.Length > 0 Then
									strB_規格 = ChikanJyoho(recGI_U0_00U040_Koumoku, strB_規格, strB_規格, sk_math.PrmGet(strKaisoValue, "明細種別"))
								End If
							End If
						End If
						' Spec text goes in column 7 only when the business-consignment layout is
						' off. That layout uses column 7 for the widened name.
						If Not 広島内訳設計書Data.Is広島県業務委託経費区分出力 Then
							With GcSp.Cells(intLine, 7)
								.CellType = worksheet_A列
							End With
							GcSp.Cells(intLine, 7).Text = strB_規格
							GcSp.Cells(intLine, 7).HorizontalAlignment = GrapeCity.Windows.SpreadGrid.CellHorizontalAlignment.Left
						End If


						Dim strI単位 As String = ""
						recGI_U0_00U040_Koumoku = New TemplateKomokuProperty
						With recGI_U0_00U040_Koumoku
							.エクセルシート番号 = 1 'strシート名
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
						If G2_SS_GetAtai(recTemplateProperty, recGI_U0_00U040_Koumoku, lstHyomatuProperty, recGI_U0_00U040_Kijyun, recGI_U0_00U040_Taisyo, lstU000_U040_Kijyun, lstU000_U040_Taisyo, dt_meisai1_dic, strI単位, strKaisoValue, 0) Then
							If strI単位 IsNot Nothing Then
								'置換処理
								If recGI_U0_00U040_Koumoku.置換情報.Length > 0 Then
									strI単位 = ChikanJyoho(recGI_U0_00U040_Koumoku, strI単位, strI単位, sk_math.PrmGet(strKaisoValue, "明細種別"))
								End If
								If test経費直工非出力 Then
									strI単位 = Nothing
								End If

							End If
						End If
						' Column 9 holds the unit and column 10 the quantity. Both may be Nothing
						' for hidden direct-cost roots.
						GcSp.Cells(intLine, 9).Text = strI単位
						GcSp.Cells(intLine, 9).HorizontalAlignment = GrapeCity.Windows.SpreadGrid.CellHorizontalAlignment.Center


						Dim strJ数量 As String = ""
						recGI_U0_00U040_Koumoku = New TemplateKomokuProperty
						With recGI_U0_00U040_Koumoku
							.エクセルシート番号 = 1 'strシート名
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
						G2_SS_GetAtai(recTemplateProperty, recGI_U0_00U040_Koumoku, lstHyomatuProperty, recGI_U0_00U040_Kijyun, recGI_U0_00U040_Taisyo, lstU000_U040_Kijyun, lstU000_U040_Taisyo, dt_meisai1_dic, strJ数量, strKaisoValue, 0)
						If test経費直工非出力 Then
							strJ数量 = Nothing
						End If
						GcSp.Cells(intLine, 10).Text = strJ数量

						Dim strK金額 As String = ""
						recGI_U0_00U040_Koumoku = New TemplateKomokuProperty
						With recGI_U0_00U040_Koumoku
							.エクセルシート番号 = 1 'strシート名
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
						G2_SS_GetAtai(recTemplateProperty, recGI_U0_00U040_Koumoku, lstHyomatuProperty, recGI_U0_00U040_Kijyun, recGI_U0_00U040_Taisyo, lstU000_U040_Kijyun, lstU000_U040_Taisyo, dt_meisai1_dic, strK金額, strKaisoValue, 0)
						Dim decK金額 As Decimal
						' Text that is not numeric, including an empty result, is written as 0 in
						' amount column 11.
						If Not Decimal.TryParse(strK金額, decK金額) Then
							decK金額 = 0
						End If
						Dim brush金額 As System.Windows.Media.Brush
						If test経費直工非出力 Then
							brush金額 = System.Windows.Media.Brushes.Transparent
						Else
							brush金額 = Nothing
						End If
						GcSp.Cells(intLine, 11).Value = decK金額
						GcSp.Cells(intLine, 11).Foreground = brush金額

						' Columns 14 through 24 start at zero and take the same colour as the
						' amount, so hidden rows hide them as well.
						For intIndex As Integer = 14 To 24
							GcSp.Cells(intLine, intIndex).Value = 0
							GcSp.Cells(intLine, intIndex).Foreground = brush金額
						Next
						Dim obj設計書明細 As New Row_Sekisan_meisai
						obj設計書明細.ID = int_loop_index

						' The parent ID is parsed again from the entry, and -999 marks a root row.
						' カウントID defaults to 0.
						If Integer.TryParse(sk_math.PrmGet(strKaisoValue, "親レコードID"), int親ID) = False Then
							int親ID = -999    'ルートノード
						End If
						Dim intカウントID As Integer
						If Integer.TryParse(sk_math.PrmGet(strKaisoValue, "カウントID"), intカウントID) = False Then
							intカウントID = 0    'ルートノード
						End If
						obj設計書明細.親ID = int親ID
						obj設計書明細.カウントID = intカウントID

						obj設計書明細.列Index = int階層の深さ
						obj設計書明細.名称 = strＡcell
						obj設計書明細.RowIndex = intLine
						obj設計書明細.明細種別 = sk_math.PrmGet(strKaisoValue, "明細種別")
						obj設計書明細.レベル1名称 = sk_math.PrmGet(strKaisoValue, "レベル１名称")
						obj設計書明細.設計番号 = sk_math.PrmGet(strKaisoValue, "設計番号")

						If obj設計書明細.設計番号 = (k段組標準 + 1).ToString Then
							obj設計書明細.レベル1名称 = sk_math.PrmGet(strKaisoValue, "合算項目名称")
						End If

						' An empty design number is stored as 1, so the expense keys below always
						' carry a number.
						If obj設計書明細.設計番号 = "" Then
							obj設計書明細.設計番号 = 1
						End If

						'20221201 見つけられるようにするためkeyを増やす
						If obj設計書明細.明細種別 = "経費明細" Then
							Dim strKEY = obj設計書明細.設計番号 & "設計番号_" & obj設計書明細.レベル1名称
							If dic設計書経費Kijyun.ContainsKey(strKEY) = False Then
								dic設計書経費Kijyun.Add(strKEY, int_loop_index)
							End If
							If obj設計書明細.レベル1名称.StartsWith("間接労務費（鋼橋製作工）") Then
								strKEY = obj設計書明細.設計番号 & "設計番号_間接労務費（鋼橋製作工）"
								If dic設計書経費Kijyun.ContainsKey(strKEY) = False Then
									dic設計書経費Kijyun.Add(strKEY, int_loop_index)
								End If
							ElseIf obj設計書明細.レベル1名称.StartsWith("工場管理費（鋼橋製作工）") Then
								strKEY = obj設計書明細.設計番号 & "設計番号_工場管理費（鋼橋製作工）"
								If dic設計書経費Kijyun.ContainsKey(strKEY) = False Then
									dic設計書経費Kijyun.Add(strKEY, int_loop_index)
								End If
							End If
						End If

						'Dictionary<Integer, List(Of integer)>
						Try

							' Root rows (-999) are not linked to a parent. Any other row is
							' appended to its parent's child list.
							Select Case int親ID
								Case -999
								Case Else

									'親ID,子ID
									If dic親IDto子IDs.ContainsKey(int親ID) Then
										If dic親IDto子IDs(int親ID) IsNot Nothing Then
											dic親IDto子IDs(int親ID).Add(obj設計書明細.ID)
										End If
									Else
										Dim listTempInteger As New List(Of Integer)
										listTempInteger.Add(obj設計書明細.ID)
										dic親IDto子IDs.Add(int親ID, listTempInteger)
									End If

									' A parent that already has an output row becomes read-only
									' once it gets a non-expense child.
									If obj設計書明細.明細種別 <> "経費明細" Then
										If dic設計書明細Data.ContainsKey(int親ID) Then

											Dim row_taisyou As Row_Sekisan_meisai = dic設計書明細Data(int親ID)
											If row_taisyou IsNot Nothing Then
												Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, row_taisyou)
											End If
										End If
									End If
							End Select

						Catch ex As Exception
							' Failures while linking are shown in a message box and the row is
							' still recorded.
							System.Windows.MessageBox.Show(ex.ToString)
						End Try
						' Each hierarchy key and each grid row may be added only once, because Add
						' throws on a duplicate key.
						dic設計書明細Data.Add(CInt(Kvp.Key), obj設計書明細)
						dic設計書明細IndexID.Add(intLine, CInt(Kvp.Key))

						Disp_Preview_Hiroshima_Meisai_SSSet(GcSp, intLine, 広島内訳設計書Data.Is広島県業務委託経費区分出力, 広島内訳設計書Data.技術提案列Visible)

						Select Case obj設計書明細.明細種別

							Case "経費明細"
								'判定による絞り込み
								Select Case 広島内訳設計書Data.帳票種類

									Case 広島県内訳書種類.業務委託土木
										'入力対象：共通仮設費・現場経費・一般管理費等合計
										If Not Disp_Preview_Hiroshima_経費明細入力対象Check_業務委託土木(obj設計書明細) Then
											Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, obj設計書明細)
										End If
									Case 広島県内訳書種類.電気通信
										If obj設計書明細.レベル1名称 = "一般管理費計" Then
											Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, obj設計書明細)
											'2022 10 20
										Else

											If Not Disp_Preview_Hiroshima_経費明細入力対象Check(obj設計書明細) Then
												Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, obj設計書明細)
											End If
											'2022 10 20
										End If
									Case 広島県内訳書種類.土木災害簡略版
										If Not Disp_Preview_Hiroshima_経費明細入力対象Check_土木災害簡略版(obj設計書明細) Then
											Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, obj設計書明細)
										End If

									Case Else
										If Not Disp_Preview_Hiroshima_経費明細入力対象Check(obj設計書明細) Then
											Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, obj設計書明細)
										End If

								End Select

								'2023 02 27
								If obj設計書明細.名称 = "現場環境改善費" Then


									Dim parent_id As Integer = obj設計書明細.カウントID
									Dim enduseIndex As Integer = 4
									Select Case 広島内訳設計書Data.Get設定値("経費積上レベル")
										Case "1", "1_内訳表"
											enduseIndex = 1
										Case "2", "2_内訳表"
											enduseIndex = 2
										Case "3", "3_内訳表"
											enduseIndex = 3
										Case Else

									End Select
									' Each extra row is one column deeper and one grid row lower.
									' It takes a made-up ID and is chained to the previous row
									' through parent_id. For example, at level "3" and depth 1 the
									' extra rows land in columns 3 and 4, named …_レベル2 and …_レベル3.
									For int_add_index As Integer = 2 To enduseIndex

										int_last_index = int_last_index + 1
										intLine = intLine + 1
										If GcSp.RowCount < intLine + 1 Then
											GcSp.RowCount = intLine + 1
										End If
										Dim obj設計書明細_環境 As New Row_Sekisan_meisai
										obj設計書明細_環境.カウントID = int_last_index
										obj設計書明細_環境.親ID = parent_id
										obj設計書明細_環境.名称 = strＡcell
										obj設計書明細_環境.RowIndex = obj設計書明細.RowIndex + (int_add_index - 1)
										obj設計書明細_環境.列Index = int階層の深さ + int_add_index - 1
										obj設計書明細_環境.レベル1名称 = obj設計書明細.レベル1名称 & "_" & "レベル" & int_add_index.ToString
										obj設計書明細_環境.設計番号 = obj設計書明細.設計番号

										obj設計書明細_環境.明細種別 = sk_math.PrmGet(strKaisoValue, "明細種別")
										'削除行('1列目
										Dim to_kankyou As New GrapeCity.Windows.SpreadGrid.TextCellType
										With GcSp.Cells(intLine, int階層の深さ + int経費積上加算調整 + 1 + int_add_index - 1)
											.CellType = to_kankyou
										End With
										GcSp.Cells(intLine, int階層の深さ + int経費積上加算調整 + 1 + int_add_index - 1).Text = strＡcell
										If 広島内訳設計書Data.Is広島県業務委託経費区分出力 Then
											GcSp.Cells(intLine, int階層の深さ + int経費積上加算調整 + 1 + int_add_index - 1).ColumnSpan = 8 - (int階層の深さ + int経費積上加算調整 + int_add_index - 1)
										Else
											GcSp.Cells(intLine, int階層の深さ + int経費積上加算調整 + 1 + int_add_index - 1).ColumnSpan = 6 - (int階層の深さ + int経費積上加算調整 + int_add_index - 1)
										End If

										If Not 広島内訳設計書Data.Is広島県業務委託経費区分出力 Then
											With GcSp.Cells(intLine, 7)  '.規格_セル_文字列
												.CellType = to_kankyou
											End With
											GcSp.Cells(intLine, 7).Text = strB_規格
											GcSp.Cells(intLine, 7).HorizontalAlignment = GrapeCity.Windows.SpreadGrid.CellHorizontalAlignment.Left
										End If
										' Extra rows default to quantity "1" and unit "式" when the
										' source row has none.
										If String.IsNullOrEmpty(strJ数量) Then
											GcSp.Cells(intLine, 10).Text = "1"
										Else
											GcSp.Cells(intLine, 10).Text = strJ数量
										End If
										'2023 01 30
										If String.IsNullOrEmpty(strI単位) Then
											GcSp.Cells(intLine, 9).Text = "式"
										Else
											GcSp.Cells(intLine, 9).Text = strI単位
										End If
										'2023 01 30
										GcSp.Cells(intLine, 9).HorizontalAlignment = GrapeCity.Windows.SpreadGrid.CellHorizontalAlignment.Center

										GcSp.Cells(intLine, 11).Value = decK金額
										GcSp.Cells(intLine, 11).Foreground = brush金額

										For intIndex As Integer = 14 To 24
											GcSp.Cells(intLine, intIndex).Value = 0
											GcSp.Cells(intLine, intIndex).Foreground = brush金額
										Next
										dic設計書明細Data.Add(CInt(obj設計書明細_環境.カウントID), obj設計書明細_環境)
										dic設計書明細IndexID.Add(intLine, obj設計書明細_環境.カウントID)


										Disp_Preview_Hiroshima_Meisai_SSSet(GcSp, intLine, 広島内訳設計書Data.Is広島県業務委託経費区分出力,
																			広島内訳設計書Data.技術提案列Visible)
										'2023 02 27
										If Not Disp_Preview_Hiroshima_経費明細入力対象Check(obj設計書明細) Then
											Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, obj設計書明細_環境)
										End If
										parent_id = obj設計書明細_環境.カウントID
									Next
									' Skips one more ID after the chain, so the next made-up row
									' does not reuse the last chained ID.
									int_last_index = int_last_index + 1
								End If
						End Select
						'2022 11 07
						intLine = intLine + 1
						If GcSp.RowCount < intLine + 1 Then
							GcSp.RowCount = intLine + 1
						End If
						'2023 02 27
						If is会社名確認済 Then
							Dim strcyokusetuhi As New System.Text.StringBuilder
							strcyokusetuhi.Clear()
							strcyokusetuhi.Append("明細種別=経費明細;")
							strcyokusetuhi.Append("コード=" & vbTab & ";strA001=;")
							strcyokusetuhi.Append("ページ番号=0;階層の深さ=0;")
							strcyokusetuhi.Append("名称編集=＊＊工事価格計＊＊;")
							strcyokusetuhi.Append("数量編集=-;")
							strcyokusetuhi.Append("単位編集=-;")
							strcyokusetuhi.Append("設計番号=" & int設計番号 & ";")
							strcyokusetuhi.Append("最終階層=;")
							strcyokusetuhi.Append("出力=True;")
							strcyokusetuhi.Append("レベル１名称=合算工事価格;")
							strcyokusetuhi.Append("レベル名称=経費明細[レベル名称];")
							strcyokusetuhi.Append("カウントID=" & -int_loop_index)
							Dim strValue As String = strcyokusetuhi.ToString
							'工事価格を出力
							Dim recGI_U0_00U040_Kanjo As New H2Classes.Model.Row_U000_U040
							Dim recGI_U0_00U040_Kanjo_Taisyo As H2Classes.Model.Row_U000_U040
							' These totals are not reset after this block, so later rows keep
							' adding to them.
							recGI_U0_00U040_Kanjo.U040_C012_金額 = koujikakaku
							G2_GetAtaiData_Hiroshima_Sub(GcSp, recTemplateProperty, lstTemplateKomokuProperty, recGI_U0_00U040_Kanjo, recGI_U0_00U040_Kanjo_Taisyo, lstU000_U040_Kijyun, lstU000_U040_Taisyo,
																					  lstHyomatuProperty, intLine, int_last_index, int親ID,
																					  dic設計書明細Data,
																					  dic設計書経費Data,
																					  dic親IDto子IDs,
																					  dic設計書経費Kijyun,
																					  dic設計書明細IndexID, strValue, 広島内訳設計書Data)
							int_last_index += 1

							intLine = intLine + 1
							If GcSp.RowCount < intLine + 1 Then
								GcSp.RowCount = intLine + 1
							End If

							strcyokusetuhi.Clear()
							strcyokusetuhi.Append("明細種別=経費明細;")
							strcyokusetuhi.Append("コード=" & vbTab & ";strA001=;")
							strcyokusetuhi.Append("ページ番号=0;階層の深さ=0;")
							strcyokusetuhi.Append("名称編集=＊＊消費税相当額計＊＊;")
							strcyokusetuhi.Append("数量編集=-;")
							strcyokusetuhi.Append("単位編集=-;")
							strcyokusetuhi.Append("設計番号=" & int設計番号 & ";")
							strcyokusetuhi.Append("最終階層=;")
							strcyokusetuhi.Append("出力=True;")
							strcyokusetuhi.Append("レベル１名称=合算消費税;")
							strcyokusetuhi.Append("レベル名称=経費明細[レベル名称];")
							strcyokusetuhi.Append("カウントID=" & -int_loop_index)
							strValue = strcyokusetuhi.ToString
							'消費税を出力
							recGI_U0_00U040_Kanjo = New H2Classes.Model.Row_U000_U040
							recGI_U0_00U040_Kanjo.U040_C012_金額 = syohizei
							G2_GetAtaiData_Hiroshima_Sub(GcSp, recTemplateProperty, lstTemplateKomokuProperty, recGI_U0_00U040_Kanjo, recGI_U0_00U040_Kanjo_Taisyo, lstU000_U040_Kijyun, lstU000_U040_Taisyo,
																					  lstHyomatuProperty, intLine, int_last_index, int親ID,
																					  dic設計書明細Data,
																					  dic設計書経費Data,
																					  dic親IDto子IDs,
																					  dic設計書経費Kijyun,
																					  dic設計書明細IndexID, strValue, 広島内訳設計書Data)
							int_last_index += 1

							intLine = intLine + 1
							If GcSp.RowCount < intLine + 1 Then
								GcSp.RowCount = intLine + 1
							End If

							strcyokusetuhi.Clear()
							strcyokusetuhi.Append("明細種別=経費明細;")
							strcyokusetuhi.Append("コード=" & vbTab & ";strA001=;")
							strcyokusetuhi.Append("ページ番号=0;階層の深さ=0;")
							strcyokusetuhi.Append("名称編集=＊＊請負工事費計＊＊;")
							strcyokusetuhi.Append("数量編集=-;")
							strcyokusetuhi.Append("単位編集=-;")
							strcyokusetuhi.Append("設計番号=" & int設計番号 & ";")
							strcyokusetuhi.Append("最終階層=;")
							strcyokusetuhi.Append("出力=True;")
							strcyokusetuhi.Append("レベル１名称=合算工事費計;")
							strcyokusetuhi.Append("レベル名称=経費明細[レベル名称];")
							strcyokusetuhi.Append("カウントID=" & -int_loop_index)
							strValue = strcyokusetuhi.ToString
							'工事費計を出力
							recGI_U0_00U040_Kanjo = New H2Classes.Model.Row_U000_U040
							recGI_U0_00U040_Kanjo.U040_C012_金額 = cyokusetuhi
							G2_GetAtaiData_Hiroshima_Sub(GcSp, recTemplateProperty, lstTemplateKomokuProperty, recGI_U0_00U040_Kanjo, recGI_U0_00U040_Kanjo_Taisyo, lstU000_U040_Kijyun, lstU000_U040_Taisyo,
																					  lstHyomatuProperty, intLine, int_last_index, int親ID,
																					  dic設計書明細Data,
																					  dic設計書経費Data,
																					  dic親IDto子IDs,
																					  dic設計書経費Kijyun,
																					  dic設計書明細IndexID, strValue, 広島内訳設計書Data)
							int_last_index += 1

							intLine = intLine + 1
							If GcSp.RowCount < intLine + 1 Then
								GcSp.RowCount = intLine + 1
							End If
						End If
					End If
				End If
			End If
		Next

		If 広島内訳設計書Data Is Nothing Then
			広島内訳設計書Data = New H2_HiroshimaUtiwake
		End If
		' The maps built in the loop are stored on the form data here, and later steps read them
		' from it. A cancelled run returns before this point.
		With 広島内訳設計書Data
			.設計書明細Data = dic設計書明細Data
			.設計書明細SS行Data = dic設計書明細IndexID
			.設計書子明細IDs = dic親IDto子IDs
			.設計書経費Data = dic設計書経費Kijyun
			'労務単価の入力内容
			.労務単価Max = dic労務費単価最大値
			.労務単価Min = dic労務費単価最低値
			.設計単価 = dic設計単価
			.入力単価 = dic入力単価
			.dic設計書明細To労務費リスト = dic設計書明細To労務費リスト
			.dic労務費一覧 = dic労務費一覧
			.Dic機器単体費直工明細 = dic機器単体費直工明細
		End With
		Return True
	End Function


End Class
