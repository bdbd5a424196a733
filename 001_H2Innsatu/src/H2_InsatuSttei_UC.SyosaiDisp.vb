' Builds the detail-settings view of a print-settings control for one report template. It picks
' which settings tabs are visible and composes a setting-row list in strVScroll. Entries in that
' list are separated by ";", and each entry has the form "name=default[:]cell
' kind[:]comma-separated choices[:]help text". The settings view model then fills a header grid
' from this list. In a common-maintenance mode the list holds pattern-wide output options, and the
' method ends after the header grid. Otherwise the report kind of the template record picks the
' list; template item properties are loaded, sorted and shown in the item grids; and the preview
' sheet is loaded or locked depending on the mode field.
Option Explicit On

Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Threading
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports FarPoint.Win.Spread
Imports WinForms = System.Windows.Forms
Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.WPF
Imports SkClasses.Win
Imports SkClasses.GrapeCityWin.SkGcSpread
Imports SkClasses.GrapeCityWin.SkGcSpread.TextFilePaths
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Data
Imports GrapeCity.Windows.SpreadGrid.Data.Foundation
Imports SkClasses.SkApps.SkAttributes
Imports SkClasses.SkAppBase.SkAppUtil
Imports SkClasses.WPF.Windows.SpreadGrid
Imports SkClasses.GrapeCityWin.SkGcSpread.SheetOps
Imports SkClasses.SkAppBase.SkAppMessage
Imports SkClasses.SkAppBase.SkAppKihon
Imports H2Classes.Model
Imports H2Classes.ViewModel.H2_Insatu_ViewModels
Imports SkClasses.WPF.Commands
Imports SkClasses.Model.ModelLog
Imports GrapeCity

Partial Public Class H2_InsatuSttei_UC
	Inherits UserControl
	Implements IDisposable


#Region "G2_画面ススプレッド制御型 詳細表示"
	''' <summary>
	''' 指定された帳票パターンの帳票定義に合わせて詳細設定表示を行う
	''' </summary>
	''' <param name="intInit">0:初期化  1:指定された帳票名が該当する</param>
	''' <param name="strExcelFilePath"></param>
	''' <param name="recTemplateProperty">テンプレートの登録内容</param>
	''' <param name="dic設定値"></param>
	''' <param name="dic定数">集計定数</param>
	''' <param name="dic基本項目">"基準点単価", "設計書単価"のコード</param>
	''' <param name="dic追加項目">"表題モード","注意日付", "摘要自動設定"のコード</param>
	''' <remarks></remarks>
	Private Sub Syosai_Disp(intInit As Integer, ByRef strExcelFilePath As String,
					  recTemplateProperty As TemplateProperty,
					  dic設定値 As Dictionary(Of String, Object),
				   dic定数 As Dictionary(Of String, Object),
				   ByRef dic基本項目 As Dictionary(Of String, String),
				   ByRef dic追加項目 As Dictionary(Of String, String),
					  lstU000_U040_Kijyun As List(Of Row_U000_U040),
					  lstU000_U040_Taisyo As List(Of Row_U000_U040)
							)

		' Both view models are created fresh on each call. Every branch that goes on to use gcss
		' and gcssH first points them at the form's field-item grids, so the newly created grids
		' here are not the ones that get filled.
		Dim dic As New SkClasses.Common.Dictionary
		Dim clsVmodel As New H2_Insatu_ViewModel
		Dim clsViewModelSetei As New H2_Insatu_ViewModelSettei
		Dim gcss As New GcSpreadGrid
		Dim gcssH As New GcSpreadGrid
		' Accumulates the setting rows. For example,
		' "数量欄小数桁=2[:]combobox[:]指定しない,-1,0,1,2,3,4[:]..." describes a row named 数量欄小数桁 with
		' default 2, a combobox editor and seven choices.
		Dim strVScroll As String = ""

		' The image sheets and the width are set before any branch runs, so every exit path,
		' including the early returns, leaves this layout in place.
		GcSSImage_02.Visibility = System.Windows.Visibility.Hidden
		GcSSImage_01.Visibility = System.Windows.Visibility.Visible
		Me.Width = 800

		'---------------------------------------------
		'基準設定と出力条件の設定
		If _strMode.Contains("保守共通") = True Then
			'見出し変更
			TabItemKyotu.Visibility = System.Windows.Visibility.Hidden
			' In common-maintenance mode all four per-kind tabs are hidden, because the settings
			' shown here are not tied to one report kind.
			TabItemHyoshi.Visibility = System.Windows.Visibility.Hidden
			TabItemItiran.Visibility = System.Windows.Visibility.Hidden
			TabItemKeihi.Visibility = System.Windows.Visibility.Hidden

			'表題出力
			strVScroll = "基準枠=1[:]combobox[:]1,2[:]変更設計書の時基準になる積算を指定します。枠と積算の関係は詳細設定画面で設定します。"
			' Choice texts in this entry use the Japanese comma 、 and the middle dot ・ inside
			' their descriptions, leaving the ASCII comma as the only separator between choices.
			strVScroll = strVScroll & ";" & "金抜き出力指定=しない[:]combobox[:]しない,金額＋単価,金額＋単価＋数量,金額＋単価＋数量(材料・市場単価・単位「式」・ガソリン等は表示),金額＋単価＋数量(単位「人」(交通誘導)「l」(コード限定) 「式」「m3」「t」以外は、材料・市場単価・機械運転以外表示),金額＋単価＋数量(「式」「m3」「t」「kg」「50kg」「100kg」「10t」「m3・ｔ」「枚」以外は、経費・損料・機械運転・単位「人」「h」「日」「供用日」以外表示),金額＋単価＋数量(機械運転以外は材料or損料or(労務費and単位「式」)表示),金額＋単価＋数量(単位(「人」And交通誘導員)or「l」or「式」or「m3」or「t」or材料or市場単価は表示),金額＋単価＋数量(単位「人」or「時間」or「日」or「月」関連は非表示)[:]出力するときに数値項目を非表示します。詳細設定画面の[フィールド名]列で[単価][数量][金額][単位当][合計]の文字列が含まれているとき有効です。" '※内訳表の表紙では、設定後に非表示に設定しなおし再表示してください。
			' The following decimal-digit rows share the same choice list. Their help texts say
			' 上の続き and 同上, which refer to the row above, so the order of these entries matters to
			' the user reading them.
			strVScroll = strVScroll & ";" & "数量欄小数桁=2[:]combobox[:]指定しない,-1,0,1,2,3,4[:]詳細設定画面の[データ型]が文字数値型の時有効です。値が123.456で　設定が2のとき　123.45　と表示されます。"
			strVScroll = strVScroll & ";" & "単価欄小数桁=2[:]combobox[:]指定しない,-1,0,1,2,3,4[:]　上の続き　この設定はエクセルに出力されたとき、小数位をきれいにそろえることができます。"
			strVScroll = strVScroll & ";" & "金額欄小数桁=2[:]combobox[:]指定しない,-1,0,1,2,3,4[:]　上の続き　この設定は、数字を文字としてエクセルに出力します。そのためエクセル上でこの項目の数値計算はできません。"
			strVScroll = strVScroll & ";" & "表題数量_桁指定欄小数桁=2[:]combobox[:]指定しない,-1,0,1,2,3,4[:]  同上"
			strVScroll = strVScroll & ";" & "表題単位当_桁指定欄小数桁=2[:]combobox[:]指定しない,-1,0,1,2,3,4[:]　同上"
			strVScroll = strVScroll & ";" & "表題合計_桁指定欄小数桁=2[:]combobox[:]指定しない,-1,0,1,2,3,4[:]　同上"
			strVScroll = strVScroll & ";" & "明細プロパティ設定の規格表示=有効にする[:]combobox[:]有効にする,無効にする[:]明細プロパティ-明細ユーザー集計区分=処分費設定時の【処分】などの表示を切り替える事ができます。(労務費一括割増は対象外)"
			strVScroll = strVScroll & ";" & "ページ番号出力指定=無効にしない[:]combobox[:]無効にしない,無効にする[:]帳票にページ番号の出力が指定され、「出力条件」に「ページ番号出力指定」が設定されているとき、ページ番号の出力をするしないの指定ができます。"
			strVScroll = strVScroll & ";" & "会社名出力指定=無効にしない[:]combobox[:]無効にしない,無効にする[:]帳票に会社名の出力が指定され、環境属性の項目名に「出力会社名」が設定されているとき、出力会社名の出力をするしないの指定ができます。"
			strVScroll = strVScroll & ";" & "文字数値型の無効指定=無効にしない[:]combobox[:]無効にしない,無効にする[:]詳細設定画面の[データ型]が文字数値型に指定された項目は、数字を文字としてエクセルに出力するため、エクセル上で計算ができません。無効にするを選択すると、計算可能な型で出力します。"

			' A button editor with an empty default. The header routine also receives _dicコード付替,
			' which is the data this code-reassignment row relates to.
			strVScroll = strVScroll & ";" & "コード付替パターンID=[:]button[:][:]現在選択されている帳票パターンに適用するコード付替様式を指定します。"
			' The printer margin and scale rows are free-text entries with empty defaults; an
			' empty value means the setting is not specified.
			strVScroll = strVScroll & ";" & "プリンター_余白上=[:]Text[:][:]単位mm　余白は手入力します。例12mmの時⇒ 12　指定しないときは空白にします。指定範囲及び出力結果はご利用のプリンターに依存します。"
			strVScroll = strVScroll & ";" & "プリンター_余白下=[:]Text[:][:]　上に同じ"
			strVScroll = strVScroll & ";" & "プリンター_余白左=[:]Text[:][:]　上に同じ"
			strVScroll = strVScroll & ";" & "プリンター_余白右=[:]text[:][:]　上に同じ"
			strVScroll = strVScroll & ";" & "プリンター_縮小率=[:]text[:][:]単位％　縮小率は手入力します。例95%のとき⇒ 95　指定しないときは空白にします。指定範囲及び出力結果はご利用のプリンターに依存します。"

			' Three choices are offered here, unlike the two-choice rows above. The help text says
			' the third choice combines scale and page-break positions.
			strVScroll = strVScroll & ";" & "偶数ページ挿入=しない[:]combobox[:]しない,する,する_２頁ごとの改頁[:]プリンターに出力時に２in１モード（1枚に２ページ）設定の時、帳票種類ごとに偶数ページで終わるように空白行を挿入します。表紙は、出力範囲をプラス10行して次頁を挿入します。うまくページが挿入されないときは、定義の出力範囲の最終行以降の行の高さを確認してください。[する_２頁ごとの改頁]の指定は縮小率と改ページ位置の指定で1in2印刷を実現します。"
			strVScroll = strVScroll & ";" & "工事の点在=しない[:]combobox[:]しない,する[:]工事全体と、点在した工事ごとの印刷を行う場合に指定します。【注意】各帳票定義にも指定が必要です。"
			strVScroll = strVScroll & ";" & "工事の点在Excelシート名=連番[:]combobox[:]連番,工事名[:]点在した工事ごとに作成するExcelのシート名に「連番」の場合は【工事n】を、「工事名」の場合は【工事名】を追加します。"

			' Selects tab index 1 and binds the local grid variables to the form's field-item body
			' grid and header grid.
			TabControlSettei.SelectedIndex = 1
			gcss = GcSSFiledKomoku
			gcssH = GcSSFiledKomokuH

			' In this mode the definition info passed to the header routine comes from the pattern
			' dictionary entry 定義情報 cast to String. The other branch passes
			' recTemplateProperty.定義情報 instead. A failure only shows a message, and execution
			' continues.
			If clsViewModelSetei.gcSSSetei_head(gcssH, strVScroll, recTemplateProperty, CType(_dic帳票パターン("定義情報"), String), _dicコード付替) = False Then
				MessageBox.Show("詳細設定の表題の表示に失敗しました")
			End If

			' The menu variant locks every row whose 項目名 column equals 基準枠 and tints it light
			' yellow so it cannot be edited, then returns. The non-menu common mode also reaches
			' the end of the method without touching the item grids, because the Else branch below
			' is skipped.
			If _strMode.Contains("保守共通_メニュー") = True Then
				' The loop scans every header row rather than stopping at the first match, so
				' duplicate 基準枠 rows would all be locked.
				For I = 0 To gcssH.RowCount - 1
					If gcssH(I, "項目名").Value = "基準枠" Then
						gcssH.Rows(I).Locked = True
						gcssH.Rows(I).Background = New SolidColorBrush(Colors.LightYellow)
					End If
				Next
				Return
			End If
		Else
			' Kinds 0 to 2 accept either the numeric code or the kind name, while kind 3 matches
			' only "3". Any other value shows a message and returns before any grid is filled.
			Select Case recTemplateProperty.帳票種類
				Case "0", "表紙形式"
					' Every supported kind shows only the Hyoshi tab. The other tabs are hidden
					' regardless of kind.
					TabItemKyotu.Visibility = System.Windows.Visibility.Hidden
					TabItemHyoshi.Visibility = System.Windows.Visibility.Visible
					TabItemItiran.Visibility = System.Windows.Visibility.Hidden
					TabItemKeihi.Visibility = System.Windows.Visibility.Hidden

					'表題出力
					strVScroll = "開始ページ=[:]text[:][:]指定するとこの帳票の開始ページは常にこのページになります。指定しない場合は、直前に表示されたページに続けたページ番号を振ります。"
					' Rows described as 定義に関する項目 embed the template record's current value after
					' "=", so the grid opens with the stored value. The other rows carry fixed
					' defaults.
					strVScroll = strVScroll & ";" & "出力範囲1=" & recTemplateProperty.出力範囲1 & "[:]text[:][:]定義に関する項目：テンプレートの表紙エクセルシート上のセル範囲です。"
					strVScroll = strVScroll & ";" & "入力テンプレートID=[:]text[:][:]定義に関する項目：この帳票の定義にある項目を基本情報画面でも行う場合に、そこで使用する[入力テンプレートID]を指定します。"
					' Here 工事の点在 offers しない, 全体 and 点在, which differs from the common-mode row of
					' the same name that offers しない and する.
					strVScroll = strVScroll & ";" & "工事の点在=しない[:]combobox[:]しない,全体,点在[:]全体：工事全体を出力します。点在：点在した子工事を出力します。【注意】帳票パターン情報への登録も必要です。"

					' The same pair of grids is bound in every case, so only the row list and the
					' visible tab depend on the report kind.
					gcss = GcSSFiledKomoku
					gcssH = GcSSFiledKomokuH

				Case "1", "工種別内訳表形式"
					TabItemKyotu.Visibility = System.Windows.Visibility.Hidden
					TabItemHyoshi.Visibility = System.Windows.Visibility.Visible
					TabItemItiran.Visibility = System.Windows.Visibility.Hidden
					TabItemKeihi.Visibility = System.Windows.Visibility.Hidden

					' EditableCombobox lets the user type a value that is not in the list. Per the
					' help text, "3_のみ" outputs level 3 only, while "3_内訳表" outputs breakdown
					' tables down to level 3.
					strVScroll = "直工積上レベル=4[:]EditableCombobox[:]0,1,2,3,4,5,6,100,1_のみ,2_のみ,3_のみ,4_のみ,5_のみ,6_のみ,1_内訳表,2_内訳表,3_内訳表,4_内訳表,5_内訳表,6_内訳表,100_内訳表,明細種類_費目_工種_種別_細別[:]直工積上げをどのレベルまで表示するか指定します。[3_のみ]等の場合は、レベル3のみ出力します。[3_内訳表]等の場合は、レベル3までの内訳表を表示します。"
					strVScroll = strVScroll & ";" & "経費積上レベル=4[:]EditableCombobox[:]0,1,2,3,4,5,6,100,1_のみ,2_のみ,3_のみ,4_のみ,5_のみ,6_のみ,1_内訳表,2_内訳表,3_内訳表,4_内訳表,5_内訳表,6_内訳表,100_内訳表[:]経費積上げをどのレベルまで表示するか指定します。[3_のみ]等の場合は、レベル3のみ出力します。[3_内訳表]等の場合は、レベル3までの内訳表を表示します。"
					strVScroll = strVScroll & ";" & "直工積上開始レベル=0[:]combobox[:]0,1,2,3,4[:]直工積上げをどのレベルから出力するか指定します。"
					strVScroll = strVScroll & ";" & "経費積上開始レベル=0[:]combobox[:]0,1,2,3,4[:]経費積上げをどのレベルから出力するか指定します。"
					strVScroll = strVScroll & ";" & "経費明細の出力=True[:]checkbox[:][:]経費明細を出力するかどうかを指定します。"
					' The zero-amount row choice lists are repeated word for word for direct and
					' expense costs and again under kinds 2 and 3. Editing one copy leaves the
					' others unchanged, so keep them in step.
					strVScroll = strVScroll & ";" & "直接工事費金額0円行の出力=出力する[:]combobox[:]出力する,出力しない,出力する(数量0は出力しない(諸雑費でも出力する)),出力する(数量0は出力しない),出力する(支給品費は出力しない),出力しない(支給品費もしない),出力する(数量0、支給品費は出力しない(諸雑費でも出力する)),出力する(数量0、支給品費は出力しない)[:]金額0円行の出力する、しないを指定します。「出力する(数量0は出力しない(諸雑費でも出力する))」は、数量が0以外の場合に出力します。「出力する(数量0は出力しない)」は、支給品の場合など金額表示は表示しているが数量を0にして金額の積み上げ対象にしない行を表示する場合に使用します。"
					strVScroll = strVScroll & ";" & "経費明細金額0円行の出力=出力する[:]combobox[:]出力する,出力しない,出力する(数量0は出力しない(諸雑費でも出力する)),出力する(数量0は出力しない),出力する(支給品費は出力しない),出力しない(支給品費もしない),出力する(数量0、支給品費は出力しない(諸雑費でも出力する)),出力する(数量0、支給品費は出力しない)[:]金額0円行の出力する、しないを指定します。「出力する(数量0は出力しない(諸雑費でも出力する))」は、数量が0以外の場合に出力します。「出力する(数量0は出力しない)」は、支給品の場合など金額表示は表示しているが数量を0にして金額の積み上げ対象にしない行を表示する場合に使用します。"
					strVScroll = strVScroll & ";" & "経費明細の追加明細出力初期値=出力する[:]combobox[:]出力する,出力しない[:]経費区分で経費明細が追加される、もしくは　オリジナル名称が変更されたときの出力フラグの初期値を設定する。"
					strVScroll = strVScroll & ";" & "メモ行の出力=True[:]CheckBox[:][:]メモ行を表示する、しないを指定します。"
					strVScroll = strVScroll & ";" & "編集コード同一時の出力=する[:]combobox[:]する,しない[:]編集コードに同じコードが設定され、名称、規格、単位、単価が同じとき、重複して出力するかどうかを指定します。"
					strVScroll = strVScroll & ";" & "運転単価表を除いて出力する=False[:]CheckBox[:][:]運転単価表行を出力しません。"
					strVScroll = strVScroll & ";" & "指定文字を名称に含む行を非表示=False[:]text[:][:]「契約保証費」行を出力しないときは　契約保証費　または　契約保証　とします。複数の行を指定したいときは、 契約保証費,工事価格　のようにカンマで区切ります。定義で名称を置換しているときは実際に表示される文字と照合する文字が異なることがあります。"
					' This row differs from the previous one only in matching. Per its help text,
					' with rows 工事費計 and 直接工事費計, a partial match on 工事費計 hits both rows, while
					' this exact match hits only the first.
					strVScroll = strVScroll & ";" & "指定文字に一致の名称行を非表示=False[:]text[:][:]上記の指定が、部分一致に対して、この設定は名称と、登録した指定文字の完全一致で対象行を特定します。「工事費計」と「直接工事費計」の行がある時、指定文字「工事費計」の部分一致では2行が選択されますが、こちらの完全一致を使えば、「工事費計」行のみを選択して非表示にすることができます。"

					strVScroll = strVScroll & ";" & "経費率式を出力する=True[:]CheckBox[:][:]経費明細の率計算式を表示するかどうか指定します。表示しない場合は経費明細の規格が表示されないことになります。"
					strVScroll = strVScroll & ";" & "直接工事費で小計をとるレベル=指定しない[:]combobox[:]指定しない,0,1,2,3,4[:]直工の指定したレベルで小計をとります。"
					strVScroll = strVScroll & ";" & "経費明細で小計をとるレベル=指定しない[:]combobox[:]指定しない,0,1,2,3,4[:]経費の指定したレベルで小計をとります。"
					strVScroll = strVScroll & ";" & "直接工事費で中計をとるレベル=指定しない[:]combobox[:]指定しない,0,1,2,3,4[:]直工の指定したレベルで中計をとります。"
					strVScroll = strVScroll & ";" & "経費明細で中計をとるレベル=指定しない[:]combobox[:]指定しない,0,1,2,3,4[:]経費の指定したレベルで中計をとります。"
					' Only the direct-cost grand-total row offers the extra choice "0 直接工事費". The
					' expense counterpart stops at level 4.
					strVScroll = strVScroll & ";" & "直接工事費で大計をとるレベル=指定しない[:]combobox[:]指定しない,0,1,2,3,4,0 直接工事費[:]直工の指定したレベルで大計をとります。"
					strVScroll = strVScroll & ";" & "経費明細で大計をとるレベル=指定しない[:]combobox[:]指定しない,0,1,2,3,4[:]経費の指定したレベルで大計をとります。"
					strVScroll = strVScroll & ";" & "直接工事費でグループ化のレベル=指定しない[:]combobox[:]指定しない,0,1,2,3,4[:]直工の指定したレベルででグループ化をします。※合算にも対応するときは「合算時の特殊な処理」に⇒『｢経費詳細｣定義を個別・合算の両方に使用する』　を指定してください。"
					' The expense grouping row offers only 指定しない, so the user cannot pick any
					' level from this list.
					strVScroll = strVScroll & ";" & "経費積上でグループ化のレベル=指定しない[:]combobox[:]指定しない[:]「注意」：この項目は、未対応です。　経費の指定したレベルででグループ化をします。"
					strVScroll = strVScroll & ";" & "直接工事費で改ページするレベル=指定しない[:]combobox[:]指定しない,0,1,2,3,4[:]直工の指定したレベルで改ページします。"
					strVScroll = strVScroll & ";" & "直接工事費で改ページする上位のレベル=0[:]combobox[:]0,1,2,3,4[:]直工で改ページを指定したときに出力するそれより上位のレベルの指定したレベルの出力の有無「1」で1つ上のレベルまで出力します。"
					strVScroll = strVScroll & ";" & "経費明細で改ページするレベル=指定しない[:]combobox[:]指定しない,0,1,2,3,4[:]経費の指定したレベルで改ページします。"
					strVScroll = strVScroll & ";" & "経費明細で改ページする上位のレベル=0[:]combobox[:]0,1,2,3,4[:]経費で改ページを指定したときに出力するそれより上位のレベルの指定したレベルの出力の有無「1」で1つ上のレベルまで出力します。"
					strVScroll = strVScroll & ";" & "直接工事費で行間に空白行を追加するレベル=指定しない[:]combobox[:]指定しない,0,1,2,3,4[:]直工の指定したレベルで行間に空白行を追加します。"
					strVScroll = strVScroll & ";" & "経費明細で行間に空白行を追加するレベル=指定しない[:]combobox[:]指定しない,0,1,2,3,4[:]経費の指定したレベルで行間に空白行を追加します。"
					strVScroll = strVScroll & ";" & "工事費単位で改ページする=True[:]checkbox[:][:]複数工事(本体附帯工事を合わせた設計書など)のとき、工事単位での改頁を指定します。最終工事の後には全工事の合計行を表示します。"

					' Checkbox defaults are written as the literals True and False, matching what
					' Boolean.ToString produces in the rows further down.
					strVScroll = strVScroll & ";" & "前の工種別内訳の設定を引き継ぐ=True[:]checkbox[:][:]パターン内に複数の工種別内訳があるとき、前（最左）の「経費明細」の名称編集、規格編集等の設定を引き継ぎます。レベル指定など引き継がない設定もあります。"

					strVScroll = strVScroll & ";" & "特殊な様式=指定しない[:]combobox[:]指定しない,単価契約,東京都水道　配管材料　以外,東京都水道　配管材料　のみ,発注者エクセルに上書き[:]特殊な様式の指定が必要な時指定します。"
					strVScroll = strVScroll & ";" & "合算時の特殊な処理=指定しない[:]combobox[:]指定しない,合算の時[契約保証費]行を除く,｢経費詳細｣定義を個別・合算の両方に使用する,｢経費詳細｣定義を個別にのみ使用する,｢経費詳細｣定義を合算にのみ使用する[:]合算時の特殊な処理の指定が必要な時指定します。経費詳細を使用する時対応する経費明細の定義は、「経費区分_経費帳票対応」の指定があればそちらを、ないときはこのテンプレートに登録された経費詳細定義を使用します。「設定しない」のときは、従来の合算項目を追加します。「経費詳細定義を使用」の状態で、「経費詳細定義」を開いて保存すると合算項目の「出力」指定が初期化されるので注意してください。"
					' A free-text row whose value follows the pattern|definition mapping format
					' described in its help text. Entries in that value are separated by [区切].
					strVScroll = strVScroll & ";" & "経費区分_経費帳票対応=[:]text[:][:]設計書で使用する経費区分と、経費明細の帳票の対応を定義します。書式に注意してください。経費帳票指定:帳票パターンID|帳票定義ID　（帳票パターンIDを省略すると、選択している帳票パターン内の定義を使用します。）　例 機械設備:標準_経費_機械設備|標準_経費_機械設備[区切]公共建築:標準_経費_公共建築　合算の定義の場合は、＜経費帳票指定＞_合算とします。　例：広島県土木3_合算:標準5010104|標準_経費_広島県土木3_標準3400001_工事費内訳書"

					strVScroll = strVScroll & ";" & "開始ページ=[:]text[:][:]指定するとこの帳票の開始ページは常にこのページになります。指定しない場合は、直前に表示されたページに続けたページ番号を振ります。"
					strVScroll = strVScroll & ";" & "工事の点在=しない[:]combobox[:]しない,全体,点在[:]全体：工事全体を出力します。点在：点在した子工事を出力します。【注意】帳票パターン情報への登録も必要です。"
					strVScroll = strVScroll & ";" & "レベル指定セルのマージ=する[:]combobox[:]する,しない[:]工種別内訳の名称列でレベル５等に点線や薄い縦罫線があるとき、罫線までのレベルの文字が長く折り返す問題に対してしないを選択します。"

					' Numeric record fields are joined with &, which converts them to text. For
					' example, 開始レコード1=1 and 終了レコード1=10 give ten details on page 1.
					strVScroll = strVScroll & ";" & "出力範囲1=" & recTemplateProperty.出力範囲1 & "[:]text[:][:]定義に関する項目：テンプレートの１ページ目エクセルシート上のセル範囲です。工種別内訳では1ページ目とそれ以降を別に指定することができます。"
					strVScroll = strVScroll & ";" & "開始レコード1=" & recTemplateProperty.開始レコード1 & "[:]Number[:][:]定義に関する項目：1ページ目の最初に出力するレコード番号です。通常1です。終了レコード=10の時の表示明細数は10明細となります。"
					strVScroll = strVScroll & ";" & "終了レコード1=" & recTemplateProperty.終了レコード1 & "[:]Number[:][:]定義に関する項目：1ページ目の最後に出力するレコード番号です。"
					strVScroll = strVScroll & ";" & "明細当行数1=" & recTemplateProperty.明細当行数1 & "[:]Number[:][:]定義に関する項目：1ページ目の1明細当たりの行数です。"
					strVScroll = strVScroll & ";" & "出力範囲2=" & recTemplateProperty.出力範囲2 & "[:]text[:][:]定義に関する項目：テンプレートの２ページ目エクセルシート上のセル範囲です。工種別内訳では1ページ目とそれ以降（２ページ目として定義）を別に指定することができます。"
					' The second page normally continues from the first. For example, with
					' 終了レコード1=10 this row would usually hold 11.
					strVScroll = strVScroll & ";" & "開始レコード2=" & recTemplateProperty.開始レコード2 & "[:]Number[:][:]定義に関する項目：2ページ目の最初に出力するレコード番号です。通常「終了レコード1」の次のレコード番号を登録します。"
					strVScroll = strVScroll & ";" & "終了レコード2=" & recTemplateProperty.終了レコード2 & "[:]Number[:][:]定義に関する項目：2ページ目の最後に出力するレコード番号です。"
					strVScroll = strVScroll & ";" & "明細当行数2=" & recTemplateProperty.明細当行数2 & "[:]Number[:][:]定義に関する項目：2ページ目の1明細当たりの行数です。"
					strVScroll = strVScroll & ";" & "出力範囲3=" & recTemplateProperty.出力範囲3 & "[:]text[:][:]定義に関する項目：テンプレートの３ページ目エクセルシート上のセル範囲です。工種別内訳では1ページ目とそれ以降（２ページ目として定義）を別に指定することができます。"
					strVScroll = strVScroll & ";" & "開始レコード3=" & recTemplateProperty.開始レコード3 & "[:]Number[:][:]定義に関する項目：3ページ目の最後に出力するレコード番号です。通常「終了レコード1」の次のレコード番号を登録します。"
					strVScroll = strVScroll & ";" & "終了レコード3=" & recTemplateProperty.終了レコード3 & "[:]Number[:][:]定義に関する項目：3ページ目の最後に出力するレコード番号です。"
					strVScroll = strVScroll & ";" & "明細当行数3=" & recTemplateProperty.明細当行数3 & "[:]Number[:][:]定義に関する項目：3ページ目の1明細当たりの行数です。"

					' Output columns are given as a column range such as A:C and apply to Excel
					' and PDF output.
					strVScroll = strVScroll & ";" & "Excel出力列=" & recTemplateProperty.Excel出力列 & "[:]text[:][:]定義に関する項目：入力例'A:C'　エクセルやPDF出力の時、出力する列を指定します。"

					gcss = GcSSFiledKomoku
					gcssH = GcSSFiledKomokuH

				' Kind 2 covers breakdown and unit-price tables. Its list adds ordering, per-table
				' output switches and PDF row-fitting rows on top of the shared zero-amount rows.
				Case "2", "内訳表_単価表形式"       'テンプレートが表紙、工種別内訳書、内訳書の時Tap
					TabItemKyotu.Visibility = System.Windows.Visibility.Hidden
					TabItemHyoshi.Visibility = System.Windows.Visibility.Visible
					TabItemItiran.Visibility = System.Windows.Visibility.Hidden
					TabItemKeihi.Visibility = System.Windows.Visibility.Hidden

					'表題出力
					strVScroll = "諸雑費表示単位=式[:]combobox[:]式,%[:]単価表等の諸雑費行の単位を選択します。%を選択した場合、単位は%　数量は1⇒8　等の率が表示されます。"
					strVScroll = strVScroll & ";" & "諸雑費対象行を出力する=False[:]checkbox[:][:]諸雑費に明細の合計にかかる率が指定されているとき、帳票によっては諸雑費の対象行をa b　などで　諸雑費行にΣa　などと表示する場合があります。これを非表示にすることができます。"
					strVScroll = strVScroll & ";" & "直接工事費金額0円行の出力=出力する[:]combobox[:]出力する,出力しない,出力する(数量0は出力しない(諸雑費でも出力する)),出力する(数量0は出力しない),出力する(支給品費は出力しない),出力しない(支給品費もしない),出力する(数量0、支給品費は出力しない(諸雑費でも出力する)),出力する(数量0、支給品費は出力しない)[:]金額0円行の出力する、しないを指定します。「出力する(数量0は出力しない(諸雑費でも出力する))」は、数量が0以外の場合に出力します。「出力する(数量0は出力しない)」は、支給品の場合など金額表示は表示しているが数量を0にして金額の積み上げ対象にしない行を表示する場合に使用します。"
					strVScroll = strVScroll & ";" & "経費明細金額0円行の出力=出力する[:]combobox[:]出力する,出力しない,出力する(数量0は出力しない(諸雑費でも出力する)),出力する(数量0は出力しない),出力する(支給品費は出力しない),出力しない(支給品費もしない),出力する(数量0、支給品費は出力しない(諸雑費でも出力する)),出力する(数量0、支給品費は出力しない)[:]金額0円行の出力する、しないを指定します。「出力する(数量0は出力しない(諸雑費でも出力する))」は、数量が0以外の場合に出力します。「出力する(数量0は出力しない)」は、支給品の場合など金額表示は表示しているが数量を0にして金額の積み上げ対象にしない行を表示する場合に使用します。"
					strVScroll = strVScroll & ";" & "開始ページ=[:]text[:][:]指定するとこの帳票の開始ページは常にこのページになります。指定しない場合は、直前に表示されたページに続けたページ番号を振ります。"
					strVScroll = strVScroll & ";" & "メモ行の出力=True[:]CheckBox[:][:]メモ行として入力された明細の出力する、しないを指定します。"
					strVScroll = strVScroll & ";" & "編集コード同一時の出力=する[:]combobox[:]する,しない[:]編集コードに同じコードが設定され、名称、規格、単位、単価が同じとき、重複して出力するかどうかを指定します。"

					' This order row offers more choices than the kind-3 version, which lacks
					' レベル順. Free text such as a code length in brackets is allowed because the
					' editor is editable.
					strVScroll = strVScroll & ";" & "出力順=コード順[:]EditableCombobox[:]コード順,コード順　内訳表_明細書_代価表_単価表_機械運転単価表,階層順,レベル順[:]出力順を指定します。階層順とは設計書階層の順、コード順とはコード番号順です。9号内訳表と11号内訳表では9号内訳表が先に表示されます。コード順の時「コード順　特単表_内訳表_単価表」等とすれば、特単表⇒内訳表⇒単価表の順で出力します。「コード順　_内訳表[6]_代価表_機械運転[8]」または「コード順 [6]」の様にすればコードの文字数を指定できます。"
					strVScroll = strVScroll & ";" & "内訳書を出力する=False[:]checkbox[:][:]内訳表、標準単価表、特別単価表、機械運転単価表の出力を指定します。"
					strVScroll = strVScroll & ";" & "標準単価表を出力する=False[:]checkbox[:][:]　　上の続き　「帳票変更」をクリックして表示された帳票の一覧でも指定できますが、"
					strVScroll = strVScroll & ";" & "特別単価表を出力する=False[:]checkbox[:][:]　　上の続き　その場合は、都度設定が必要となります。内標準単価表の出力を指定します。"
					strVScroll = strVScroll & ";" & "機械運転単価表を出力する=False[:]checkbox[:][:]"

					strVScroll = strVScroll & ";" & "工事費単位で改ページする=False[:]checkbox[:][:]複数工事(本体附帯工事を合わせた設計書など)のとき、工事単位での改頁を指定します。最終工事の後には全工事の合計行を表示します。"

					strVScroll = strVScroll & ";" & "算定数1の時表末1(合計行)を表示しない=False[:]checkbox[:][:]明細に合計行(表末1)と単位当行(表末2)のある帳票で指定します。非表示は、その行の意味にかかわらず表末1が対象になるので注意してください。"
					strVScroll = strVScroll & ";" & "特殊な様式=指定しない[:]combobox[:]指定しない,リビック中科目別内訳,リビック別紙明細,リビック代価表,（内数）処分費,（内数）管材費,（内数）処分費・（内数）管材費,（内数）処分費・（内数）管材費　単価契約,（内数）処分費・（内数）管材費　単価契約SA明細出力無,コードのに[第SA]が含まれる時のみ出力,コードに[第]が含まれる時のみ出力,（内数）処分費・（内数）管材費・コードの先頭が[第SA]の時のみ出力,（内数）処分費・（内数）管材費・コードの先頭が[第SA]以外の時のみ出力,名称に明細表が含まれる場合に出力_明細表は表末2を出力しない,名称に副明細表が含まれない場合に出力,川崎市,ARIC_S単,ARIC_B単,ARIC_T単,ARIC_T単 C単,ARIC_X単,発注者エクセルに上書き[:]特殊な様式の指定が必要な時指定します。[単価契約]が選択されたときは、明細ユーザー集計区分に「単価契約」の登録があるとき出力対象にします。"

					' Unlike kind 1, the level choices include ranges such as 1-3 and named detail
					' types, because, per the help text, building work cannot be addressed by
					' level number.
					strVScroll = strVScroll & ";" & "直工積上レベル=指定しない[:]combobox[:]指定しない,0,1,1-2,1-3,1-4,2,2-3,2-4,3,3-4,4,5,6,工事,種目,科目,中科目,細目,別紙明細,代価表,費目,工種,種別,内訳書,下位内訳書[:]指定したレベルが出力の対象になります。「建築」では、レベルが特定できないため明細種類（種目別内訳など）で指定します。"
					strVScroll = strVScroll & ";" & "経費積上レベル=指定しない[:]combobox[:]指定しない,0,1,1-2,1-3,1-4,2,2-3,2-4,3,3-4,4,5,6,工事,種目,科目,中科目,細目,別紙明細,代価表,費目,工種,種別,内訳書,下位内訳書[:]指定したレベルが出力の対象になります。「建築」では、レベルが特定できないため明細種類（種目別内訳など）で指定します。"

					strVScroll = strVScroll & ";" & "工事の点在=しない[:]combobox[:]しない,全体,点在[:]全体：工事全体を出力します。点在：点在した子工事を出力します。【注意】帳票パターン情報への登録も必要です。"
					strVScroll = strVScroll & ";" & "レベル指定セルのマージ=する[:]combobox[:]する,しない[:]工種別内訳の名称列でレベル５等に点線や薄い縦罫線があるとき、罫線までのレベルの文字が長く折り返す問題に対してしないを選択します。"
					' This row has an empty default even though its choices are する and しない, so the
					' grid shows no selection until the user picks one.
					strVScroll = strVScroll & ";" & "変更設計で変更時のみ出力する=[:]combobox[:]する,しない[:]変更設計で当初設計（前回設計）と相違がないときその単価表は出力しない。"

					strVScroll = strVScroll & ";" & "出力範囲1=" & recTemplateProperty.出力範囲1 & "[:]text[:][:]定義に関する項目：テンプレート上のセル範囲です。下に別のテンプレートを置いて、条件にっよって切り替えて表示することができます"
					strVScroll = strVScroll & ";" & "出力範囲2=" & recTemplateProperty.出力範囲2 & "[:]text[:][:]定義に関する項目：テンプレート上のセル範囲です。下に別のテンプレートを置いて、条件にっよって切り替えて表示することができます"
					strVScroll = strVScroll & ";" & "出力範囲2の出力条件=指定しない[:]combobox[:]指定しない,施工パッケージ,施工パッケージ(その他非表示)[:]出力範囲2が指定されている時のみ有効です。「施工パッケージ(その他非表示)」を選択すると「その他行」を出力しません。「その他行」を出力するときは「施工パッケージ」を選択してください。　"

					strVScroll = strVScroll & ";" & "Excel出力列=" & recTemplateProperty.Excel出力列 & "[:]text[:][:]定義に関する項目：入力例'A:C'　エクセルやPDF出力の時、出力する列を指定します。"
					strVScroll = strVScroll & ";" & "開始レコード1=" & recTemplateProperty.開始レコード1 & "[:]Number[:][:]定義に関する項目：最初に出力するレコード番号です。通常1です。"
					strVScroll = strVScroll & ";" & "終了レコード1=" & recTemplateProperty.終了レコード1 & "[:]Number[:][:]定義に関する項目：最後に出力するレコード番号です。開始レコード=1　終了レコード=10の時の表示明細数は10明細となります。"
					strVScroll = strVScroll & ";" & "明細当行数1=" & recTemplateProperty.明細当行数1 & "[:]Number[:][:]定義に関する項目：1明細当たりの行数です。"

					' Boolean record flags are written with ToString, so the defaults read True or
					' False like the literal checkbox defaults above.
					strVScroll = strVScroll & ";" & "１ページに複数の単価表を出力する=" & recTemplateProperty.Is1ページ複数単価表.ToString & "[:]checkbox[:][:]定義に関する項目：ページ長から計算してできる限り複数の帳票を1ページに出力します。PDFで公開された設計書と同じイメージで表示したいときは、「PDF読込の表に行を合わせる」を指定します。"
					strVScroll = strVScroll & ";" & "未入力明細行は非表示にする=" & recTemplateProperty.Is未入力明細非表示.ToString & "[:]checkbox[:][:]定義に関する項目：まだ入力が完了していない明細の表示する、しないを選択します。"

					strVScroll = strVScroll & ";" & "明細範囲1=" & recTemplateProperty.明細範囲1 & "[:]text[:][:]定義に関する項目：テンプレート上の明細の範囲を指定します。"
					strVScroll = strVScroll & ";" & "PDF読込の表に行を合わせる=" & recTemplateProperty.IsPDF読込の表に合わせる.ToString & "[:]checkbox[:][:]定義に関する項目：予め調査して設定を行っている場合一部の設計書に利用できます。この機能が利用可能かどうかはサポートまでお問い合わせください。"
					' Row names do not always match record fields: 基本行数 shows 明細行標準行数, and 基本行高さ
					' shows 明細行高さ初期値.
					strVScroll = strVScroll & ";" & "基本行数=" & recTemplateProperty.明細行標準行数 & "[:]Number[:][:]定義に関する項目：「PDF読込の表に行を合わせる」の1明細当たりの最小の行数です。"
					strVScroll = strVScroll & ";" & "基本行高さ=" & recTemplateProperty.明細行高さ初期値 & "[:]Number[:][:]定義に関する項目：「PDF読込の表に行を合わせる」1行の基準の高さです。"

					gcss = GcSSFiledKomoku
					gcssH = GcSSFiledKomokuH

				' For kind 3, strVScroll is still empty here, so the first entry is appended
				' without a leading ";" and the list starts cleanly.
				Case "3"    '内訳書

					TabItemKyotu.Visibility = System.Windows.Visibility.Hidden
					TabItemHyoshi.Visibility = System.Windows.Visibility.Visible
					TabItemItiran.Visibility = System.Windows.Visibility.Hidden
					TabItemKeihi.Visibility = System.Windows.Visibility.Hidden

					'表題出力
					strVScroll = strVScroll & "直接工事費金額0円行の出力=出力する[:]combobox[:]出力する,出力しない,出力する(数量0は出力しない(諸雑費でも出力する)),出力する(数量0は出力しない),出力する(支給品費は出力しない),出力しない(支給品費もしない),出力する(数量0、支給品費は出力しない(諸雑費でも出力する)),出力する(数量0、支給品費は出力しない)[:]金額0円行の出力する、しないを指定します。「出力する(数量0は出力しない(諸雑費でも出力する))」は、数量が0以外の場合に出力します。「出力する(数量0は出力しない)」は、支給品の場合など金額表示は表示しているが数量を0にして金額の積み上げ対象にしない行を表示する場合に使用します。"
					strVScroll = strVScroll & ";" & "経費明細金額0円行の出力=出力する[:]combobox[:]出力する,出力しない,出力する(数量0は出力しない(諸雑費でも出力する)),出力する(数量0は出力しない),出力する(支給品費は出力しない),出力しない(支給品費もしない),出力する(数量0、支給品費は出力しない(諸雑費でも出力する)),出力する(数量0、支給品費は出力しない)[:]金額0円行の出力する、しないを指定します。「出力する(数量0は出力しない(諸雑費でも出力する))」は、数量が0以外の場合に出力します。「出力する(数量0は出力しない)」は、支給品の場合など金額表示は表示しているが数量を0にして金額の積み上げ対象にしない行を表示する場合に使用します。"
					strVScroll = strVScroll & ";" & "開始ページ=[:]text[:][:]指定するとこの帳票の開始ページは常にこのページになります。指定しない場合は、直前に表示されたページに続けたページ番号を振ります。"
					strVScroll = strVScroll & ";" & "出力順=コード順[:]EditableCombobox[:]コード順,コード順　内訳表_明細書_代価表_単価表_機械運転単価表,階層順[:]出力順を指定します。階層順とは設計書階層の順、コード順とはコード番号順です。9号内訳表と11号内訳表では9号内訳表が先に表示されます。コード順の時「コード順　特単表_内訳表_単価表」等とすれば、特単表⇒内訳表⇒単価表の順で出力します。「コード順　_内訳表[6]_代価表_機械運転[8]」または「コード順 [6]」の様にすればコードの文字数を指定できます。"
					strVScroll = strVScroll & ";" & "内訳書を出力する=False[:]checkbox[:][:]内訳表、標準単価表、特別単価表、機械運転単価表 や　基礎単価等の出力を指定します。"
					strVScroll = strVScroll & ";" & "標準単価表を出力する=False[:]checkbox[:][:]　　上の続き　「帳票変更」をクリックして表示された帳票の一覧でも指定できます。"
					strVScroll = strVScroll & ";" & "特別単価表を出力する=False[:]checkbox[:][:]"
					strVScroll = strVScroll & ";" & "機械運転単価表を出力する=False[:]checkbox[:][:]"
					strVScroll = strVScroll & ";" & "標準基礎単価を出力する=False[:]checkbox[:][:]"
					strVScroll = strVScroll & ";" & "特殊基礎単価を出力する=False[:]checkbox[:][:]"
					strVScroll = strVScroll & ";" & "標準損料単価を出力する=False[:]checkbox[:][:]"
					strVScroll = strVScroll & ";" & "特殊損料単価を出力する=False[:]checkbox[:][:]"
					strVScroll = strVScroll & ";" & "専用単価を出力する=False[:]checkbox[:][:]"
					strVScroll = strVScroll & ";" & "工事費単位で改ページする=False[:]checkbox[:][:]複数工事(本体附帯工事を合わせた設計書など)のとき、工事単位での改頁を指定します。最終工事の後には全工事の合計行を表示します。"
					' The choice list for this row ends with a trailing comma after the last
					' choice.
					strVScroll = strVScroll & ";" & "特殊な様式=指定しない[:]combobox[:]指定しない,変更設計のコード順の場合、枠１と枠２を同じコードの明細で出力,[:]特殊な様式の指定が必要な時指定します。"

					' Kind 3 exposes only the first range and its record numbers. No second-page
					' or PDF rows are built.
					strVScroll = strVScroll & ";" & "出力範囲1=" & recTemplateProperty.出力範囲1 & "[:]text[:][:]定義に関する項目：テンプレート上のセル範囲です。下に別のテンプレートを置いて、条件にっよって切り替えて表示することができます"


					strVScroll = strVScroll & ";" & "開始レコード1=" & recTemplateProperty.開始レコード1 & "[:]Number[:][:]定義に関する項目：最初に出力するレコード番号です。通常1です。"
					strVScroll = strVScroll & ";" & "終了レコード1=" & recTemplateProperty.終了レコード1 & "[:]Number[:][:]定義に関する項目：最後に出力するレコード番号です。開始レコード=1　終了レコード=10の時の表示明細数は10明細となります。"
					strVScroll = strVScroll & ";" & "明細当行数1=" & recTemplateProperty.明細当行数1 & "[:]Number[:][:]定義に関する項目：1明細当たりの行数です。"

					gcss = GcSSFiledKomoku
					gcssH = GcSSFiledKomokuH


				Case Else
					' The message shows the unknown kind value. Returning here skips the item
					' loading, so the item grids keep whatever they showed before.
					MessageBox.Show("未対応 ⇒lstTemplateProperty(_strTemplateID).帳票種類=" & recTemplateProperty.帳票種類)
					Return
			End Select

			' Loads the template item properties into lstK. intInit is passed through, where 0
			' means initialize and 1 means the named report matches, and the two code dictionaries
			' are passed by reference. A failure only shows a message, and the code continues with
			' whatever lstK holds.
			Dim lstK As New List(Of TemplateKomokuProperty)
			If clsVmodel.G2_SS_SetTemplateKomokuProperty(intInit, 0, recTemplateProperty, lstK, dic基本項目, dic追加項目) = False Then
				MessageBox.Show("テンプレートの項目プロパティーの読み込みに失敗しました。")
			End If

			' Sorting by section, page, item name and frame gives the item grid a stable grouped
			' order before it is passed to the grid setup and display routines.
			Dim lstNiniKomoku = (From c In lstK
									 Order By c.セクション, c.ページ, c.項目名, c.枠
									 Select c).ToList

			' The header grid is filled only after strVScroll is complete for the chosen kind.
			If clsViewModelSetei.gcSSSetei_head(gcssH, strVScroll, recTemplateProperty, recTemplateProperty.定義情報, _dicコード付替) = False Then
				MessageBox.Show("詳細設定の表題の表示に失敗しました")
			End If

			'フィールド名に表示からしない
			For I = 0 To gcssH.RowCount - 1
				' Finds the 経費区分_経費帳票対応 row by the text in column 1. If its value cell in column 2
				' is unset or still a text cell, that cell is replaced with a template cell built
				' from the ParameterDataTemplate and ParameterEditDataTemplate resources. If the
				' display resource is not found, the cell stays as it was.
				If gcssH(I, 1).Value = "経費区分_経費帳票対応" Then
					Dim CT = gcssH(I, 2).CellType
					If CT Is Nothing OrElse TypeOf CT Is GrapeCity.Windows.SpreadGrid.TextCellType Then
						Dim dt1 As DataTemplate = TryCast(TryFindResource("ParameterDataTemplate"), DataTemplate)
						Dim dt2 As DataTemplate = TryCast(TryFindResource("ParameterEditDataTemplate"), DataTemplate)
						If dt1 Is Nothing = False Then
							Dim CP = New GrapeCity.Windows.SpreadGrid.DataTemplateCellType
							CP.DisplayElementTemplate = dt1
							CP.EditElementTemplate = dt2
							gcssH(I, 2).CellType = CP
						End If
					End If
				End If
			Next

			' Setup must run before display: the first call prepares the item grids from the row
			' list and sorted items, and the second fills in values using the settings, constants,
			' code dictionaries and both U000_U040 lists. Each failure only shows a message.
			If clsViewModelSetei.gcSSSettei(gcss, GcSSNiniKomoku, strVScroll, lstNiniKomoku, recTemplateProperty, dic設定値) = False Then
				MessageBox.Show("詳細設定の明細定義の画面設定に失敗しました")
			End If
			If clsViewModelSetei.gcSSSetei_Disp(gcss, GcSSNiniKomoku, strVScroll, lstNiniKomoku, recTemplateProperty, dic設定値, dic定数, dic基本項目, dic追加項目, lstU000_U040_Kijyun, lstU000_U040_Taisyo) = False Then
				MessageBox.Show("詳細設定の明細定義の画面表示に失敗しました")
			End If

			' The tab and the item-exists flag are set even if the calls above reported failure.
			TabControlSettei.SelectedIndex = 1
			_IsKomokuExist = True

			' Re-runs the size handler so the grids fit the newly loaded content.
			GcSpread_SizeChanged()

			' In preview, basic-info and cover modes, the template is read into the first image
			' sheet at its smallest page extent and the sheet is left editable. All other modes
			' lock the sheet. The management class and template ID come from the
			' _recTemplateProperty field, not from the parameter.
			If _strMode = "プレビュー" OrElse _strMode = "基本情報" OrElse _strMode = "表紙形式" Then
				Dim clsV As New H2_Insatu_ViewModel
				clsV.TemplateRead(GcSSImage_01, _strWorkExcelFileFullPath, strExcelFilePath,
					   _recTemplateProperty.管理区分, _strPaternID, _recTemplateProperty.テンプレートID, "最小ページ")
				GcSSImage_01.Locked = False
			Else
				GcSSImage_01.Locked = True
			End If

			' In maintenance mode with several unit-price tables per page, the second range takes
			' precedence over the first. If neither range is set, nothing is hidden.
			If _strMode = "保守" AndAlso recTemplateProperty.Is1ページ複数単価表 Then
				Dim intTempNo As Integer
				If String.IsNullOrWhiteSpace(recTemplateProperty.出力範囲2) = False Then
					intTempNo = 2
				ElseIf String.IsNullOrWhiteSpace(recTemplateProperty.出力範囲1) = False Then
					intTempNo = 1
				Else
					intTempNo = 0
				End If
				If intTempNo > 0 Then
					Dim Row As Integer
					' TemplateSize returns the template's row height through Row. A failed call or
					' a non-positive height ends the method with the sheet unchanged.
					If H2_Insatu_ViewModel1.TemplateSize(intTempNo, recTemplateProperty, 0, 0, Row, 0) = False Then Exit Sub
					If Row <= 0 Then Exit Sub
					' Int truncates the quotient. For example, with RowCount 119 and Row 40,
					' 119/40 = 2.975 gives 2 copies, so rows 40 to 118 are hidden and only the
					' first template block stays visible. A sheet holding fewer than two copies is
					' left as it is.
					Dim intMax = CInt(Int(GcSSImage_01.RowCount / Row))
					If intMax >= 2 Then
						For i = Row To GcSSImage_01.RowCount - 1
							GcSSImage_01.Rows(i).IsVisible = False
						Next
					End If
				End If
			End If
		End If
	End Sub
#End Region

End Class
