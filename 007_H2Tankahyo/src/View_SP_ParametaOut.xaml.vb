' Lets a user export the extra 施工パッケージ parameters kept in the M900_M_予備1 column of the standard
' T154 and user T254 tables to a tab-separated text file, and read such a file back into both
' tables. The Loaded handler picks the export or import layout from strMode, fills dic設定 from a
' settings file under D:\CT_EH\sys when it carries no strMode key, and publishes the mdb paths and
' settings through globals. Export filters rows by code prefix and base date and appends one line
' per parameter entry. Import groups consecutive lines by code, rebuilds each group with
' 書出データtoDBデータ, stores it back with PrmSet, and then updates each table once. When the data-check
' box is ticked, import also appends mismatches to two check files in the chosen folder, which it
' deletes at the start.
Imports System.Windows
Imports System.Windows.Threading
Imports H2Classes.Model
Imports H2.Tankahyo.H2_ViewModelClass
Imports H2.Tankahyo.H2_SP_JyokenJIdo
Imports H2.Tankahyo.H2_SP_Yobidashi
''' <summary>
''' View_SP_ParametaOut.xaml の相互作用ロジック
''' </summary>
Public Class View_SP_ParametaOut
	''' <summary>
	''' Shared services come from Application.Current.Properties; TryCast leaves a field Nothing
	''' when its key is absent or holds another type.
	''' </summary>
	Dim myEventlog As SkClasses.Common.SkLog.SKEventLog = TryCast(Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)
	Dim myFilelog As SkClasses.Common.SkLog.SKFileLog = TryCast(Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)
	Dim Global_Protect As SkProtection.SkProtection.SkProtection_GI = TryCast(Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)
	''' <summary>
	''' Supplies the connection strings CS_User and CS_Hyoujyun that the import hands to the two
	''' DataManagers.
	''' </summary>
	Dim Global_Variable As H2Classes.Model.Global_Variable = TryCast(Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)
	Dim Global_CultureInfo As System.Globalization.CultureInfo = TryCast(Application.Current.Properties("ci"), System.Globalization.CultureInfo)
	''' <summary>
	''' Helper shared by Loaded and 書出データtoDBデータ for skReplace, PrmGet and KeywordHenkanToKey calls.
	''' </summary>
	Dim skData As New SkClasses.Common.SkStringMath.SkStringData
	''' <summary>
	''' Must be set before the window loads to one of the two mode strings tested in Loaded; any
	''' other value shows a message and stops setup.
	''' </summary>
	Public Property strMode As String
	''' <summary>
	''' Callers may pass settings here; if the dictionary already has a "strMode" key, the settings
	''' file is not read. By the time Loaded indexes it, it must hold 標準mdb and ﾕｰｻﾞｰmdb.
	''' </summary>
	Public Property dic設定 As New Generic.Dictionary(Of String, Object)
	''' <summary>
	''' Sets the button layout for the mode, loads settings, copies the mdb paths into globals and
	''' text boxes, and shares the settings dictionary through gdic設定.
	''' </summary>
	Private Sub View_SP_ParametaOut_Loaded() Handles Me.Loaded

		' Root for the mode-specific settings file. Example: export mode reads
		' D:\CT_EH\sys\h2Tankahyo_VB6toWPF_追加設定パラメータの書出.txt.
		Dim strDefaultFullPath As String = "D:\CT_EH\"

		Dim str内容 As String = ""
		Dim myDic As New SkClasses.Common.Dictionary

		Select Case strMode
			Case "追加設定パラメータの書出"
				strDefaultFullPath = System.IO.Path.Combine(strDefaultFullPath, "sys", "h2Tankahyo_VB6toWPF_追加設定パラメータの書出.txt")
				Me.Button_書出実行.Visibility = Windows.Visibility.Visible
				Me.Button_読込実行.Visibility = Windows.Visibility.Collapsed
				Me.TextBlock_フォルダータイトル.Text = "書出フォルダー"
				' The data-check box is hidden only in export mode, because only the import
				' helpers consult it.
				Me.CheckBox_データチェック.Visibility = Windows.Visibility.Hidden
			Case "追加設定パラメータの読込"
				strDefaultFullPath = System.IO.Path.Combine(strDefaultFullPath, "sys", "h2Tankahyo_VB6toWPF_追加設定パラメータの読込.txt")
				Me.Button_書出実行.Visibility = Windows.Visibility.Collapsed
				Me.Button_読込実行.Visibility = Windows.Visibility.Visible
				Me.TextBlock_フォルダータイトル.Text = "読込フォルダー"
			Case Else
				MessageBox.Show("モードが不正です")
				Exit Sub
		End Select

		Dim skfile As New SkClasses.Common.SkFile.SkFile
		'２　設定ファイルからの読み込みとセット
		If IsNothing(dic設定) OrElse dic設定.ContainsKey("strMode") = False Then
			If System.IO.File.Exists(strDefaultFullPath) = True Then
				Dim strData As String = ""
				skfile.Textfile_Input(strDefaultFullPath, strData)
				dic設定.Clear()
				' Each non-blank line holds a key, a space and a value. The key is passed to
				' skReplace with an empty replacement and the rest is trimmed. Keys not listed
				' below are ignored, and a repeated listed key makes Dictionary.Add throw.
				For Each line As String In Split(strData, vbCrLf)
					If String.IsNullOrWhiteSpace(line) = False Then
						Dim strKey As String = line.Substring(0, line.IndexOf(" ")).Trim()
						Select Case strKey
							Case "strMode" : dic設定.Add("strMode", skData.skReplace(line, "strMode", "").Trim())
							Case "prokubu" : dic設定.Add("prokubu", skData.skReplace(line, "prokubu", "").Trim())
							Case "bukakarinenngetu" : dic設定.Add("bukakarinenngetu", skData.skReplace(line, "bukakarinenngetu", "").Trim())
							Case "標準mdb" : dic設定.Add("標準mdb", skData.skReplace(line, "標準mdb", "").Trim())
							Case "ﾕｰｻﾞｰmdb" : dic設定.Add("ﾕｰｻﾞｰmdb", skData.skReplace(line, "ﾕｰｻﾞｰmdb", "").Trim())
						End Select
					End If
				Next
			End If
		End If
		' The EH判定 result goes into the global gblnEH公土研, which both handlers later use to decide
		' whether the region name gets an "EH" prefix.
		If New H2Classes_Classes.プログラムモード判定().EH判定(myDic.ValueGet(dic設定, "prokubu", ""), "") = True Then
			gblnEH公土研 = True
		Else
			gblnEH公土研 = False
		End If
		' Direct indexing needs both mdb keys to be present. Otherwise Dictionary raises
		' KeyNotFoundException, and this handler has no Try around it.
		gstr標準mdb = dic設定("標準mdb")
		gstrﾕｰｻﾞｰmdb = dic設定("ﾕｰｻﾞｰmdb")

		Me.TextBox_基準日.Text = myDic.ValueGet(dic設定, "bukakarinenngetu", "")
		' The update date defaults to today; the import stamps it into D010_更新日 of every user row
		' it rewrites.
		Me.TextBox_更新日.Text = Format(DateTime.Now, "yyyy/MM/dd")

		Me.TextBox_標準MDBパス.Text = gstr標準mdb
		Me.TextBox_ﾕｰｻﾞｰMDBパス.Text = gstrﾕｰｻﾞｰmdb

		' The empty first entry means no region, which selects the base file name and key in both
		' handlers.
		ComboBox_地区名.ItemsSource = New String() {"", "東京都", "神奈川県", "横浜市", "広島県", "広島市"}

		' _dic設定 is the backing field of dic設定. Assigning it to gdic設定 shares the same dictionary
		' object, so the two flags set here are visible through the global.
		myDic.ValueSet(_dic設定, "条件選択名変更一覧機能使用フラグ", "")
		myDic.ValueSet(_dic設定, "材料の条件コンボリスト追加機能使用フラグ", "全て使用する")
		gdic設定 = _dic設定
	End Sub
	''' <summary>
	''' Writes the header and then the parameter lines of matching standard rows, followed by those
	''' of matching user rows, to 施工P追加パラメータ[_region].txt in the chosen folder.
	''' </summary>
	Private Sub Button_書出実行_Click(sender As Object, e As RoutedEventArgs)
		Try
			' Edited paths replace the globals before the tables are loaded; a blank user path
			' falls back to the fixed default.
			gstrﾕｰｻﾞｰmdb = TextBox_ﾕｰｻﾞｰMDBパス.Text
			gstr標準mdb = TextBox_標準MDBパス.Text
			If String.IsNullOrWhiteSpace(gstrﾕｰｻﾞｰmdb) Then
				gstrﾕｰｻﾞｰmdb = "C:\CT_EH\ﾕｰｻﾞｰ\Ctﾕｰｻﾞｰ東京P2.MDB"
			End If
			Dim str保存先フォルダー As String = TextBox_フォルダー.Text.Trim()
			'
			If String.IsNullOrWhiteSpace(str保存先フォルダー) = True OrElse IO.Directory.Exists(str保存先フォルダー) = False Then
				MessageBox.Show("指定のフォルダー存在しません。(例：c:\work\)→" & str保存先フォルダー)
				Exit Sub
			End If
			If IsDate(TextBox_基準日.Text) = False Then
				MessageBox.Show("基準日の指定が正しくありません。(例：2018/2/22) →" & TextBox_基準日.Text)
				Exit Sub
			End If
			' A blank code becomes "B3", which matches every row that passes the B3 prefix test
			' below.
			If String.IsNullOrWhiteSpace(TextBox_コード.Text) Then
				TextBox_コード.Text = "B3"
			End If
			If TextBox_コード.Text.StartsWith("B3") = False Then
				MessageBox.Show("コード指定の先頭 B3 で始まっていません。(例：B3K0　B3k2　等) →" & TextBox_コード.Text)
				Exit Sub
			End If

			Dim str地区名 As String = ComboBox_地区名.Text.Trim()

			' "EH" is added only when a region is chosen, as in the import handler. With no region,
			' the file is 施工P追加パラメータ.txt and the key is 施工パッケージ追加.
			If Not String.IsNullOrWhiteSpace(str地区名) AndAlso gblnEH公土研 = True Then
				str地区名 = "EH" & str地区名
			End If

			' Example: region 東京都 in EH mode gives 施工P追加パラメータ_EH東京都.txt and the parameter key
			' 施工パッケージ追加EH東京都.
			Dim str読み込みファイル As String = "施工P追加パラメータ"
			If String.IsNullOrWhiteSpace(str地区名) = False Then
				str読み込みファイル = str読み込みファイル & "_" & str地区名
			End If
			str読み込みファイル = str読み込みファイル & ".txt"
			' Built with Path.Combine, so this names the same file that the writes below target.
			If System.IO.File.Exists(System.IO.Path.Combine(str保存先フォルダー, str読み込みファイル)) Then
				' Removed first because the header and every group are appended, so an older file
				' would otherwise keep its lines.
				System.IO.File.Delete(System.IO.Path.Combine(str保存先フォルダー, str読み込みファイル))
			End If

			Dim vm As New ViewModel_SP_Kensaku
			Dim sk As New SkClasses.Common.SkStringMath.SkStringData
			Dim skfile As New SkClasses.Common.SkFile.SkFile
			Dim vmjyō As New ViewModel_Hosyu_Jyoken
			' Only lstCsvP is read after each Get_Parameter call, and it is cleared before each
			' call.
			Dim lstCsvP As New List(Of SP_CsvPlus)

			Dim lstjyōKeisu As New List(Of JyokenClass)
			Dim lstSp_Jyō As New List(Of Sp_JyokenClass)
			Dim lstSp_Kōseihi As New List(Of SP_KoseihiClass)
			Dim lstsp_Ichirann As New List(Of SP_ItiranClass)
			Dim strChoice_Code As String = ""

			Dim dic選択項目 As New Generic.Dictionary(Of String, Object)
			'----------------------------------------------------------------------------------------------------------------------------------------

			Dim ds_H As DataSet_Hyoujyun = vm.get標準mdb_T154()
			Dim ds_U As DataSet_User = vm.getﾕｰｻﾞｰmdb_T254()
			Dim lst_H_T154 As New List(Of DataSet_Hyoujyun.T154Row)
			Dim lst_U_T154 As New List(Of DataSet_User.T254Row)

			Dim D000_運用開始年月 As Date = CDate(TextBox_基準日.Text)
			' Maps A000 to row position for every standard row with the code prefix, including
			' rows outside the date window, so that user rows can be joined by A000. A repeated
			' A000 makes Add throw.
			Dim dic_A000_index As New Generic.Dictionary(Of String, Integer) ' 標準
			Dim strTargetPath As String = "施工パッケージ追加" & str地区名

			For i = 0 To ds_H.T154.Count - 1
				If ds_H.T154(i).A004_単価表標準ID.StartsWith(TextBox_コード.Text) Then
					dic_A000_index.Add(ds_H.T154(i).A000_単価表カウントID, i)
					' The window is inclusive at both ends. Example: base date 2018/2/22 keeps a
					' row with D000 2018/1/1 and D001 2018/2/22.
					If ds_H.T154(i).D000_運用開始年月 <= D000_運用開始年月 AndAlso
						ds_H.T154(i).D001_有効終了年月 >= D000_運用開始年月 Then
						lst_H_T154.Add(ds_H.T154(i))

					End If
				End If

			Next
			For Each rowU In ds_U.T254
				' A user row is kept only when its A000 is in the index and its own window
				' contains the base date. The standard row's window is not checked here.
				If dic_A000_index.ContainsKey(rowU.A000_単価表カウントID) AndAlso
					ds_H.T154(dic_A000_index(rowU.A000_単価表カウントID)).A004_単価表標準ID.StartsWith(TextBox_コード.Text) AndAlso
					rowU.D000_運用開始年月 <= D000_運用開始年月 AndAlso
					rowU.D001_有効終了年月 >= D000_運用開始年月 Then
					lst_U_T154.Add(rowU)
				End If
			Next

			' 17 tab-separated column titles; the import compares its first line with this same
			' text and checks every line for the same count.
			Dim strMes As String = ""

			strMes &= "DB区分" & vbTab
			strMes &= "No" & vbTab
			strMes &= "標準コード" & vbTab
			strMes &= "コード" & vbTab
			strMes &= "単価表名称" & vbTab
			strMes &= "条件番号" & vbTab
			strMes &= "表示順" & vbTab
			strMes &= "List順" & vbTab
			strMes &= "判定式" & vbTab
			strMes &= "表示項目名" & vbTab
			strMes &= "基準項目名" & vbTab
			strMes &= "基準項目名パス" & vbTab
			strMes &= "パラメータ" & vbTab
			strMes &= "基準明細コード" & vbTab
			strMes &= "置換明細コード" & vbTab
			strMes &= "一覧定義リスト" & vbTab
			strMes &= "一覧定義_選択列" & vbCrLf

			skfile.Textfile_Append(System.IO.Path.Combine(str保存先フォルダー, str読み込みファイル), strMes)

			' PrmGet reads two keyed values from M900: "施工パッケージ" gives the work category passed to
			' Get_Parameter, and strTargetPath gives the condition name. Rows with no condition
			' name for this region produce no lines.
			For Each rowH In lst_H_T154
				If rowH.IsM900_M_予備1Null = False Then
					Dim str工事区分 As String = sk.PrmGet(rowH.M900_M_予備1, "施工パッケージ")
					Dim str条件名 As String = sk.PrmGet(rowH.M900_M_予備1, strTargetPath)

					If String.IsNullOrWhiteSpace(str条件名) = False Then

						lstCsvP.Clear()
						vmjyō.Get_Parameter(lstjyōKeisu, lstSp_Jyō, lstSp_Kōseihi, lstsp_Ichirann, lstCsvP, str工事区分, str条件名, strChoice_Code, dic選択項目)
						'-----------------------------------------------------------------------------------------
						Dim strMes2 As String = ""
						For Each rowCsvP As SP_CsvPlus In lstCsvP
							strMes2 &= "標準" & vbTab
							strMes2 &= rowCsvP.No & vbTab

							' Standard lines put A004 in both code columns; the import groups on
							' column 2 and strips "EH_" from it to find the row again.
							strMes2 &= rowH.A004_単価表標準ID & vbTab
							strMes2 &= rowH.A004_単価表標準ID & vbTab
							strMes2 &= rowH.A011_名称 & vbTab

							strMes2 &= rowCsvP.条件番号 & vbTab
							strMes2 &= rowCsvP.表示順 & vbTab
							strMes2 &= rowCsvP.List順 & vbTab
							strMes2 &= rowCsvP.判定式 & vbTab
							strMes2 &= rowCsvP.表示項目名 & vbTab
							strMes2 &= rowCsvP.基準項目名 & vbTab
							strMes2 &= rowCsvP.基準項目名パス & vbTab
							strMes2 &= rowCsvP.パラメータ & vbTab
							strMes2 &= rowCsvP.基準明細コード & vbTab
							strMes2 &= rowCsvP.置換明細コード & vbTab
							strMes2 &= rowCsvP.一覧定義 & vbTab
							strMes2 &= rowCsvP.一覧定義_選択列 & vbCrLf
						Next
						' Each row's lines are appended as soon as they are built, so an exception
						' part-way leaves a partial file.
						skfile.Textfile_Append(System.IO.Path.Combine(str保存先フォルダー, str読み込みファイル), strMes2)

						'-----------------------------------------------------------------------------------------
					End If
				End If
			Next
			For Each rowU In lst_U_T154
				If rowU.IsM900_M_予備1Null = False Then
					Dim str工事区分 As String = sk.PrmGet(rowU.M900_M_予備1, "施工パッケージ")
					Dim str条件名 As String = sk.PrmGet(rowU.M900_M_予備1, strTargetPath)

					If String.IsNullOrWhiteSpace(str条件名) = False Then

						lstCsvP.Clear()
						vmjyō.Get_Parameter(lstjyōKeisu, lstSp_Jyō, lstSp_Kōseihi, lstsp_Ichirann, lstCsvP, str工事区分, str条件名, strChoice_Code, dic選択項目)
						'-----------------------------------------------------------------------------------------
						Dim strMes2 As String = ""
						For Each rowCsvP As SP_CsvPlus In lstCsvP
							strMes2 &= "ﾕｰｻﾞｰ" & vbTab
							strMes2 &= rowCsvP.No & vbTab

							' For user lines, column 2 takes the 単価表コード from the parsed parameter
							' rather than A004. The import looks up that value in dic_U_index,
							' which is keyed by standard A004.
							strMes2 &= rowCsvP.単価表コード & vbTab
							strMes2 &= rowU.A004_単価表標準ID & vbTab
							strMes2 &= rowU.A011_名称 & vbTab

							strMes2 &= rowCsvP.条件番号 & vbTab
							strMes2 &= rowCsvP.表示順 & vbTab
							strMes2 &= rowCsvP.List順 & vbTab
							strMes2 &= rowCsvP.判定式 & vbTab
							strMes2 &= rowCsvP.表示項目名 & vbTab
							strMes2 &= rowCsvP.基準項目名 & vbTab
							strMes2 &= rowCsvP.基準項目名パス & vbTab
							strMes2 &= rowCsvP.パラメータ & vbTab
							strMes2 &= rowCsvP.基準明細コード & vbTab
							strMes2 &= rowCsvP.置換明細コード & vbTab

							strMes2 &= rowCsvP.一覧定義 & vbTab
							strMes2 &= rowCsvP.一覧定義_選択列 & vbCrLf


						Next
						skfile.Textfile_Append(System.IO.Path.Combine(str保存先フォルダー, str読み込みファイル), strMes2)

						'-----------------------------------------------------------------------------------------
					End If
				End If
			Next

			'-------------------------------------------------------------------

			MessageBox.Show("施工P追加パラメータを書き出しました。→" & System.IO.Path.Combine(str保存先フォルダー, str読み込みファイル))


		Catch ex As Exception
			' Failures go to both the event log and the file log as warnings with id 1, then to a
			' message box.
			myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
			myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
			MessageBox.Show(ex.Message, "書出データtoDBデータ に失敗しました。")
		End Try
	End Sub
	''' <summary>
	''' Reads the file, checks header and column counts, splits the lines into standard and user
	''' buffers, rebuilds each code group into M900 text, and saves each table once at the end.
	''' </summary>
	Private Sub Button_読込実行_Click(sender As Object, e As RoutedEventArgs)
		Try
			'１　パラメータデータの読込を行い、その内容を元に 書出処理[Button_書出実行_Click]とほぼ同じ処理を行う
			'３  現在のユーザーDBの選択項目、指定しているものと照合
			'　　選択項目の全てをチェックするものは処理が長すぎる為×

			'４　データの上書き処理

			Dim strCurPath As String = ""
			Dim vm As New H2_ViewModelClass
			Dim vmJ As New H2_SP_JyokenJIdo
			gstrﾕｰｻﾞｰmdb = TextBox_ﾕｰｻﾞｰMDBパス.Text
			gstr標準mdb = TextBox_標準MDBパス.Text
			If String.IsNullOrWhiteSpace(gstrﾕｰｻﾞｰmdb) Then
				gstrﾕｰｻﾞｰmdb = "C:\CT_EH\ﾕｰｻﾞｰ\Ctﾕｰｻﾞｰ東京P2.MDB"
			End If
			Dim str保存先フォルダー As String = TextBox_フォルダー.Text.Trim()

			'
			If IsDate(TextBox_更新日.Text) = False Then
				MessageBox.Show("指定された日付の形式が正しくありません。→" & TextBox_更新日.Text)

				Exit Sub
			End If
			' Stamped into D010_更新日 of every user row that the import rewrites.
			Dim datUpdate As Date = CDate(TextBox_更新日.Text)

			If String.IsNullOrWhiteSpace(str保存先フォルダー) = True OrElse IO.Directory.Exists(str保存先フォルダー) = False Then
				MessageBox.Show("指定のフォルダー存在しません。(例：c:\work\)→" & str保存先フォルダー)
				Exit Sub
			End If
			If IsDate(TextBox_基準日.Text) = False Then
				MessageBox.Show("基準日の指定が正しくありません。(例：2018/2/22) →" & TextBox_基準日.Text)
				Exit Sub
			End If
			If String.IsNullOrWhiteSpace(TextBox_コード.Text) Then
				TextBox_コード.Text = "B3"
			End If
			If TextBox_コード.Text.StartsWith("B3") = False Then
				MessageBox.Show("コード指定の先頭 B3 で始まっていません。(例：B3K0　B3k2　等) →" & TextBox_コード.Text)
				Exit Sub
			End If

			Dim str地区名 As String = ComboBox_地区名.Text.Trim()

			If Not String.IsNullOrWhiteSpace(str地区名) AndAlso gblnEH公土研 = True Then
				str地区名 = "EH" & str地区名
			End If

			Dim str読み込みファイル As String = "施工P追加パラメータ"
			If String.IsNullOrWhiteSpace(str地区名) = False Then
				str読み込みファイル = str読み込みファイル & "_" & str地区名
			End If
			str読み込みファイル = str読み込みファイル & ".txt"
			' The file name is built exactly as in the export, so the region and EH prefix must
			' match those used when it was written.
			If System.IO.File.Exists(System.IO.Path.Combine(str保存先フォルダー, str読み込みファイル)) = False Then
				MessageBox.Show("読み込みファイルがありません。⇒" & System.IO.Path.Combine(str保存先フォルダー, str読み込みファイル))
				Exit Sub
			End If

			'新しくファイル作成しますよね？起動時に消しといて
			Dim path As String = System.IO.Path.Combine(str保存先フォルダー, "基準名照合チェック.txt")
			If System.IO.File.Exists(path) = True Then
				System.IO.File.Delete(path)
			End If
			'新しくファイル作成しますよね？起動時に消しといて
			Dim fullPath As String = System.IO.Path.Combine(str保存先フォルダー, "コンボリスト連番チェック.txt")
			If System.IO.File.Exists(fullPath) = True Then
				System.IO.File.Delete(fullPath)
			End If
			' Connection strings are set again just before each update call.
			Dim dbU As New H2Classes.Model.DataManager_User(Global_Variable.CS_User)
			Dim dbH As New H2Classes.Model.DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)

			Dim vmKensaku As New ViewModel_SP_Kensaku
			Dim sk As New SkClasses.Common.SkStringMath.SkStringData
			Dim myDic As New SkClasses.Common.Dictionary
			Dim skfile As New SkClasses.Common.SkFile.SkFile
			Dim vmjyō As New ViewModel_Hosyu_Jyoken
			Dim lstCsvP As New List(Of SP_CsvPlus)

			Dim lstjyōKeisu As New List(Of JyokenClass)
			Dim lstSp_Jyō As New List(Of Sp_JyokenClass)
			Dim lstSp_Kōseihi As New List(Of SP_KoseihiClass)
			Dim lstsp_Ichirann As New List(Of SP_ItiranClass)
			Dim strChoice_Code As String = ""

			'----------------------------------------------------------------------------------------------------------------------------------------

			Dim ds_H As DataSet_Hyoujyun = vmKensaku.get標準mdb_T154()
			Dim ds_U As DataSet_User = vmKensaku.getﾕｰｻﾞｰmdb_T254()
			Dim lst_H_T154 As New List(Of DataSet_Hyoujyun.T154Row)
			Dim lst_U_T154 As New List(Of DataSet_User.T254Row)

			Dim D000_運用開始年月 As Date = CDate(TextBox_基準日.Text)
			Dim dic_A000_index As New Generic.Dictionary(Of String, Integer) ' 標準
			' Keys are standard A004 values joined through A000, and values are user row
			' positions, so a user line is found by the same code as a standard line.
			Dim dic_U_index As New Generic.Dictionary(Of String, Integer) ' Koushin
			Dim strTargetPath As String = "施工パッケージ追加" & str地区名

			' The name check below runs only for user rows whose M900 has a non-empty value under
			' this key.
			Dim strName As String = "施工パッケージ条件名" & str地区名
			'読み込み------------------------------------------------------------------------------------
			Dim strMes As String = ""
			' The whole file is read at once; after splitting on CRLF it must have at least a
			' header and one more line.
			skfile.Textfile_Input(System.IO.Path.Combine(str保存先フォルダー, str読み込みファイル), strMes)
			If Split(strMes, vbCrLf).Count < 2 Then
				MessageBox.Show("指定されたファイルに有効なデータがありません。⇒" & System.IO.Path.Combine(str保存先フォルダー, str読み込みファイル))
				Exit Sub
			End If

			Text_実行状況.Text = "標準.mdbの準備開始"
			DoEvents()

			' Holds only in-window standard rows. A standard group whose code is missing here
			' raises KeyNotFoundException, which the outer Catch reports before any table is
			' saved.
			Dim dic_A004_STD_Name_index As New Generic.Dictionary(Of String, Integer) ' 標準

			For i = 0 To ds_H.T154.Count - 1
				If ds_H.T154(i).A004_単価表標準ID.StartsWith(TextBox_コード.Text) Then
					dic_A000_index.Add(ds_H.T154(i).A000_単価表カウントID, i)
					If ds_H.T154(i).D000_運用開始年月 <= D000_運用開始年月 AndAlso
						ds_H.T154(i).D001_有効終了年月 >= D000_運用開始年月 Then
						dic_A004_STD_Name_index.Add(ds_H.T154(i).A004_単価表標準ID, i)
						lst_H_T154.Add(ds_H.T154(i))


					End If
				End If

			Next
			Text_実行状況.Text = "ユーザー.mdbの準備開始"
			DoEvents()
			For i = 0 To ds_U.T254.Count - 1
				Dim rowU As DataSet_User.T254Row = ds_U.T254(i)
				If dic_A000_index.ContainsKey(rowU.A000_単価表カウントID) AndAlso
					ds_H.T154(dic_A000_index(rowU.A000_単価表カウントID)).A004_単価表標準ID.StartsWith(TextBox_コード.Text) AndAlso
					rowU.D000_運用開始年月 <= D000_運用開始年月 AndAlso
					rowU.D001_有効終了年月 >= D000_運用開始年月 Then

					' Add throws if two in-window user rows map to the same standard A004.
					dic_U_index.Add(ds_H.T154(dic_A000_index(rowU.A000_単価表カウントID)).A004_単価表標準ID, i)
					lst_U_T154.Add(rowU)
				End If
			Next


			Dim chkTitleMes As String = ""
			chkTitleMes &= "DB区分" & vbTab
			chkTitleMes &= "No" & vbTab
			chkTitleMes &= "標準コード" & vbTab
			chkTitleMes &= "コード" & vbTab
			chkTitleMes &= "単価表名称" & vbTab
			chkTitleMes &= "条件番号" & vbTab
			chkTitleMes &= "表示順" & vbTab
			chkTitleMes &= "List順" & vbTab
			chkTitleMes &= "判定式" & vbTab
			chkTitleMes &= "表示項目名" & vbTab
			chkTitleMes &= "基準項目名" & vbTab
			chkTitleMes &= "基準項目名パス" & vbTab
			chkTitleMes &= "パラメータ" & vbTab
			chkTitleMes &= "基準明細コード" & vbTab
			chkTitleMes &= "置換明細コード" & vbTab
			chkTitleMes &= "一覧定義リスト" & vbTab
			chkTitleMes &= "一覧定義_選択列" & vbCrLf

			' Trim drops the trailing CRLF so the built header can be compared with the first file
			' line. On a mismatch the user may still continue.
			If chkTitleMes.Trim() <> (Split(strMes, vbCrLf)(0)) Then
				If MessageBox.Show("先頭行のタイトルが、既定のタイトル名と一致しません。継続しますか？" & vbCrLf _
								& "既定のヘダー　　　：" & chkTitleMes & vbCrLf _
								& "読込データのヘダー：" & Split(strMes, vbCrLf)(0), "ヘダーチェック", MessageBoxButton.YesNo) = MessageBoxResult.No Then
					Exit Sub
				End If
			End If

			'チェック
			If Split(Split(strMes, vbCrLf)(1), vbTab).Count <> Split(chkTitleMes, vbTab).Count Then
				MessageBox.Show("データの項目数が不一致です。⇒" & 1 & "行目:" & Split(strMes, vbCrLf)(1))
				Exit Sub

			End If

			Dim str書き出し標準 As String = ""
			Dim str書き出しユーザー As String = ""

			For i = 1 To Split(strMes, vbCrLf).Count - 1

				' Double quotes are removed before splitting. Blank lines are skipped, and each
				' other line goes by column 0 into one of two CRLF-joined buffers, keeping file
				' order.
				Dim str行 As String = sk.skReplace(Split(strMes, vbCrLf)(i), Chr(34), "")
				Dim arrRow() As String = Split(str行, vbTab)
				If String.IsNullOrWhiteSpace(Split(strMes, vbCrLf)(i)) Then

				Else
					' The count is taken on the quote-stripped line, so quotes around fields do
					' not change it.
					If Split(str行, vbTab).Count <> Split(chkTitleMes, vbTab).Count Then
						MessageBox.Show("データの項目数が不一致です。⇒" & i & "行目:" & Split(strMes, vbCrLf)(i))
						Exit Sub
					End If

					Select Case arrRow(0)
						Case "標準"
							If String.IsNullOrWhiteSpace(str書き出し標準) = False Then
								str書き出し標準 &= vbCrLf
							End If
							str書き出し標準 &= str行
						Case "ﾕｰｻﾞｰ"
							If String.IsNullOrWhiteSpace(str書き出しユーザー) = False Then
								str書き出しユーザー &= vbCrLf
							End If
							str書き出しユーザー &= str行
						Case Else
							MessageBox.Show("データ不正　" & i & "行目：" & Split(strMes, vbCrLf)(i))
							Exit Sub
					End Select
				End If
			Next

			Dim str書き出しコード As String = ""
			Dim str書き出し単価表名 As String = ""
			Dim str書き出し内容 As String = ""
			Dim str書き出しデータ As String = ""
			Dim str一時保存Mem1 As String = ""
			Dim str一時保存条件名 As String = ""
			Text_実行状況.Text = "標準.mdbの実行"
			DoEvents()
			If String.IsNullOrWhiteSpace(str書き出し標準) = False AndAlso Split(str書き出し標準, vbCrLf).Count > 0 Then
				str書き出しコード = Split(Split(str書き出し標準, vbCrLf)(0), vbTab)(2)
				str書き出し単価表名 = Split(Split(str書き出し標準, vbCrLf)(0), vbTab)(4)
				str書き出し内容 = ""
				str書き出しデータ = ""
				str一時保存Mem1 = ""
				str一時保存条件名 = ""
				For i = 0 To Split(str書き出し標準, vbCrLf).Count - 1
					Dim arrRow() As String = Split(Split(str書き出し標準, vbCrLf)(i), vbTab)

					If i = 0 Then
						str書き出しコード = arrRow(2)
						str書き出し単価表名 = arrRow(4)
						str一時保存条件名 = ""
					End If

					Select Case arrRow(0)
						Case "標準"
							If str書き出しコード <> arrRow(2) Then
								' Stripping "EH_" turns the file code back into the A004 used as
								' the index key.
								Dim str書き出しキー As String = sk.skReplace(str書き出しコード, "EH_", "")
								str一時保存Mem1 = ds_H.T154(dic_A004_STD_Name_index(str書き出しキー)).M900_M_予備1

								' A table name containing [削除] stores an empty value under
								' strTargetPath instead of a rebuilt one.
								If str書き出し単価表名.Contains("[削除]") Then

									str書き出しデータ = ""
								Else
									' The standard row's own M900 supplies the 施工パッケージ definition
									' for the conversion.
									str書き出しデータ = 書出データtoDBデータ(str一時保存条件名, str書き出しコード, str書き出し単価表名, str一時保存Mem1)
								End If

								' PrmSet receives "key=value" text and its result replaces the
								' row's M900.
								str一時保存Mem1 = sk.PrmSet(str一時保存Mem1, strTargetPath & "=" & str書き出しデータ)
								ds_H.T154(dic_A004_STD_Name_index(str書き出しキー)).M900_M_予備1 = str一時保存Mem1
								str書き出しコード = arrRow(2)
								str書き出し単価表名 = arrRow(4)
								' The current line starts the next pending group.
								str一時保存条件名 = Split(str書き出し標準, vbCrLf)(i)
								str書き出しデータ = ""
							Else
								If String.IsNullOrWhiteSpace(str一時保存条件名) = False Then
									str一時保存条件名 &= vbCrLf
								End If
								str一時保存条件名 &= Split(str書き出し標準, vbCrLf)(i)
							End If

						Case Else
							MessageBox.Show("データ不正　標準")
							Exit Sub
					End Select
				Next
				' The loop flushes only on a code change, so the last group is stored here.
				If String.IsNullOrWhiteSpace(str一時保存条件名) = False Then
					Dim str書き出しキー As String = sk.skReplace(str書き出しコード, "EH_", "")
					str一時保存Mem1 = ds_H.T154(dic_A004_STD_Name_index(str書き出しキー)).M900_M_予備1

					If str書き出し単価表名.Contains("[削除]") Then

						str書き出しデータ = ""
					Else
						str書き出しデータ = 書出データtoDBデータ(str一時保存条件名, str書き出しコード, str書き出し単価表名, str一時保存Mem1)
					End If
					str一時保存Mem1 = sk.PrmSet(str一時保存Mem1, strTargetPath & "=" & str書き出しデータ)
					ds_H.T154(dic_A004_STD_Name_index(str書き出しキー)).M900_M_予備1 = str一時保存Mem1
				End If


				dbH._strConnectionString = Global_Variable.CS_Hyoujyun
				' Changes are accepted only when T154_Update returns True; otherwise they stay
				' pending in ds_H.
				If dbH.T154_Update(ds_H) = True Then
					ds_H.T154.AcceptChanges()
				End If
			End If

			Text_実行状況.Text = "ユーザー.mdbの実行"
			DoEvents()
			' User lines use the same grouping, but the target row comes from dic_U_index. The
			' conversion uses the joined standard row's M900, and each rewritten row also gets the
			' update date.
			If String.IsNullOrWhiteSpace(str書き出しユーザー) = False AndAlso Split(str書き出しユーザー, vbCrLf).Count > 0 Then
				str書き出しコード = ""
				str書き出し単価表名 = ""
				str書き出し内容 = ""
				str書き出しデータ = ""
				str一時保存Mem1 = ""
				str一時保存条件名 = ""

				Dim arrRow_Kari() As String = Split(str書き出しユーザー, vbCrLf)
				Dim tmp_strMaterialname As String = ""
				For i = 0 To Split(str書き出しユーザー, vbCrLf).Count - 1
					Dim str書き出しデータ_matomete As String = Split(str書き出しユーザー, vbCrLf)(i)
					Dim arrRow_lines(34) As Object
					Dim arrRow() As String = Split(str書き出しデータ_matomete, vbTab)
					If i = 0 Then
						str書き出しコード = arrRow(2)
						str書き出し単価表名 = arrRow(4)
						str一時保存条件名 = ""
					End If

					Select Case arrRow(0)
						Case "ﾕｰｻﾞｰ"
							If str書き出しコード <> arrRow(2) Then
								Dim str書き出しキー As String = sk.skReplace(str書き出しコード, "EH_", "")
								' If the pending code has no user row, its group is skipped and this
								' line starts the next group.
								' tmp_strMaterialname keeps the last reported arrRow(2), so the
								' message is not repeated for consecutive lines with the same
								' code.
								If dic_U_index.ContainsKey(str書き出しキー) = False Then
									If String.IsNullOrWhiteSpace(tmp_strMaterialname) OrElse tmp_strMaterialname <> arrRow(2) Then
										MessageBox.Show("ﾕｰｻﾞｰ.mdbと標準.mdbのバージョンが不一致の可能性があります。標準.mdbのA000とﾕｰｻﾞｰ.mdb　の　A000　が一致しているか確認してください。⇨" & arrRow(2))
									End If
									tmp_strMaterialname = arrRow(2)
									str書き出しコード = arrRow(2)
									str書き出し単価表名 = arrRow(4)
									str一時保存条件名 = Split(str書き出しユーザー, vbCrLf)(i)
									Continue For
								End If

								' The stored value is read from and written to the user row, while
								' the condition definition comes from the standard row found
								' through the user row's A000.
								str一時保存Mem1 = ds_U.T254(dic_U_index(str書き出しキー)).M900_M_予備1

								Dim int_x As Integer = dic_A000_index(ds_U.T254(dic_U_index(sk.skReplace(str書き出しコード, "EH_", ""))).A000_単価表カウントID)
								Dim str標準 As String = ds_H.T154(int_x).M900_M_予備1

								' Here the conversion runs before the [削除] test, so its data check
								' still writes to 基準名照合チェック.txt for deleted names.
								str書き出しデータ = 書出データtoDBデータ(str一時保存条件名, str書き出しコード, str書き出し単価表名, str標準)

								' The value already stored for this key feeds dic追加コンボリスト_準備,
								' whose result replaces the global gdic追加コンボリスト.
								Dim str書き出し値 As String = sk.KeywordHenkanToKey(sk.PrmGet(str一時保存Mem1, strTargetPath))
								Dim lstLine As New List(Of SP_CsvPlus)
								gdic追加コンボリスト = vmJ.dic追加コンボリスト_準備("追加情報保存読込", lstLine, str書き出し値, glstsp_Keisu)
								If String.IsNullOrWhiteSpace(sk.PrmGet(str一時保存Mem1, strName)) = False Then
									Dim str一時保存行 As String = ""
									Dim item As Integer() = New Integer(20) {}
									Dim strkoumoku As String = sk.PrmGet(str標準, "施工パッケージ")
									Dim dic項目選択は固定をしたい為 As New Generic.Dictionary(Of String, String)
									lstjyōKeisu.Clear()
									' Rebuilds glstsp_Keisu from the standard 施工パッケージ lines.
									' 書出データ条件名称照合チェック clones this global at every level, so it
									' must be set first.
									For Each line In Split(strkoumoku, vbCrLf)
										vmJ.条件追加(item, line, str一時保存行, lstjyōKeisu, dic項目選択は固定をしたい為, str地区名)
									Next
									glstsp_Keisu = lstjyōKeisu

									Dim lstJyōken_Choiced As New List(Of JyokenClass)
									lstJyōken_Choiced = New JyokenClass().JyokenClassClone_list(glstsp_Keisu)
									Dim lstLn_Choiced As New List(Of ListClass)
									Dim str書き込み内容 As String = sk.PrmGet(str一時保存Mem1, strName)

									Dim str条件名対応結果 As String = ""
									vm.施工P条件名対応(str書き込み内容, gdic設定, str条件名対応結果)
									Dim lstJyōkenMeisai_Chioced As New List(Of Jyoken_Meisai)

									' 21 blank, collapsed rows, indices 0 to 20, matching maxrow;
									' the recursive check writes its selections into them.
									Dim maxrow As Integer
									Dim strjyōken(100) As String
									maxrow = 20
									For k = 0 To maxrow Step 1
										strjyōken(k) = ""
										Dim vis_hide As String = "Collapsed"
										lstJyōkenMeisai_Chioced.Add(New Jyoken_Meisai(k, "", "", "", "", "", vis_hide, "", ""))
									Next
									' The check starts at level 0. strCurPath receives the last
									' logged line, and the return value is not used.
									Dim intGyo As Integer = 0
									書出データ条件名称照合チェック(intGyo, maxrow, strjyōken, lstJyōkenMeisai_Chioced, lstJyōken_Choiced, strCurPath, str書き出し単価表名, str書き出しキー)
								End If
								' For user rows a [削除] name stores an empty value under
								' strTargetPath, as for standard rows.
								If str書き出し単価表名.Contains("[削除]") Then
									str書き出しデータ = ""
								End If
								str一時保存Mem1 = sk.PrmSet(str一時保存Mem1, strTargetPath & "=" & str書き出しデータ)

								' The rewritten M900 and the update date both go into the same
								' user row.
								ds_U.T254(dic_U_index(sk.skReplace(str書き出しコード, "EH_", ""))).M900_M_予備1 = str一時保存Mem1

								ds_U.T254(dic_U_index(sk.skReplace(str書き出しコード, "EH_", ""))).D010_更新日 = datUpdate

								str書き出しコード = arrRow(2)
								str書き出し単価表名 = arrRow(4)
								str書き出しデータ = ""
								str一時保存条件名 = Split(str書き出しユーザー, vbCrLf)(i)

								Trace.WriteLine(Now.ToString("2-0 yyyy/MM/dd/ HH:mm:ss") & "  " & str書き出しキー)

							Else
								If String.IsNullOrWhiteSpace(str一時保存条件名) = False Then
									str一時保存条件名 &= vbCrLf
								End If
								str一時保存条件名 &= Split(str書き出しユーザー, vbCrLf)(i)
							End If

						Case Else
							MessageBox.Show("データ不正　ﾕｰｻﾞｰ")
							Exit Sub
					End Select

					' Progress per line is shown as code:name:current/total, and DoEvents lets it
					' render during the loop.
					Text_実行状況.Text = str書き出しコード & ":" & str書き出し単価表名 & "：" & (i + 1) & "/" & Split(str書き出しユーザー, vbCrLf).Count
					DoEvents()
				Next
				' The final flush needs a matching user row, so a trailing group without one is
				' dropped without a message; the name check is not run for it.
				If String.IsNullOrWhiteSpace(str一時保存条件名) = False AndAlso
					String.IsNullOrWhiteSpace(str書き出しコード) = False AndAlso
					dic_U_index.ContainsKey(sk.skReplace(str書き出しコード, "EH_", "")) Then
					Dim str書き出しキー As String = sk.skReplace(str書き出しコード, "EH_", "")
					str一時保存Mem1 = ds_U.T254(dic_U_index(sk.skReplace(str書き出しコード, "EH_", ""))).M900_M_予備1
					Dim int_x As Integer = dic_A000_index(ds_U.T254(dic_U_index(sk.skReplace(str書き出しコード, "EH_", ""))).A000_単価表カウントID)
					Dim str標準 As String = ds_H.T154(int_x).M900_M_予備1

					If str書き出し単価表名.Contains("[削除]") Then

						str書き出しデータ = ""
					Else
						str書き出しデータ = 書出データtoDBデータ(str一時保存条件名, str書き出しコード, str書き出し単価表名, str標準)
					End If

					str書き出しデータ = sk.PrmSet(str一時保存Mem1, strTargetPath & "=" & str書き出しデータ)
					ds_U.T254(dic_U_index(sk.skReplace(str書き出しコード, "EH_", ""))).M900_M_予備1 = str書き出しデータ
					ds_U.T254(dic_U_index(sk.skReplace(str書き出しコード, "EH_", ""))).D010_更新日 = datUpdate
				End If


				dbU._strConnectionString = Global_Variable.CS_User
				' As with the standard table, changes are accepted only when the update reports
				' success.
				If dbU.T254_Update(ds_U) = True Then
					ds_U.T254.AcceptChanges()
				End If
			End If

			MessageBox.Show("施工P追加パラメータを書き戻しました。→" & System.IO.Path.Combine(str保存先フォルダー, str読み込みファイル))

		Catch ex As Exception
			myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
			myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
			MessageBox.Show(ex.Message, "読込実行 に失敗しました。")
		End Try
	End Sub
	''' <summary>
	''' データをDB形式のデータに変換 
	''' </summary>
	''' <param name="strMojiretu">整え範囲の文字列　[選択項目]～「単価項目一覧ver3定義2」まで</param>
	''' <param name="str単価表コード">書出先DBの単価表コード</param>
	''' <param name="str単価表名">書出先DBの単価表コード名</param>
	''' <param name="strM900_基準">書出先DBのM900_M_予備1　（工事区分毎の条件、名前、内容等が含まれる）</param>
	''' <returns></returns>
	Private Function 書出データtoDBデータ(ByVal strMojiretu As String,
									ByVal str単価表コード As String,
									 ByVal str単価表名 As String,
									 ByVal strM900_基準 As String) As String
		' Turns one code group of file lines into the text stored under strTargetPath. Each line
		' becomes an SP_CsvPlus, and Set_CsvPlusParameter serializes the list. On an exception it
		' returns "", which callers then store as an empty value.
		Try
			'lstJyōken = [コンボリスト]列　既存の物　
			Dim str工事区分 As String = skData.KeywordHenkanToKey(skData.PrmGet(strM900_基準, "施工パッケージ"))
			Dim str一時保存行 As String = ""
			Dim item As Integer() = New Integer(20) {}
			Dim lstJyōken_Choiced_ As New List(Of JyokenClass)
			Dim vmJ As New H2_SP_JyokenJIdo
			Dim vmjyō = New ViewModel_Hosyu_Jyoken
			For Each line In Split(str工事区分, vbCrLf)
				vmJ.条件追加(item, line, str一時保存行, lstJyōken_Choiced_, Nothing, "")
			Next

			Dim lstCsvP As New List(Of SP_CsvPlus)

			' Columns 0 and 3 are ignored. Column 2 loses "EH_", and columns 5 to 16 map in order
			' to the condition fields, so each line needs all 17 columns.
			For Each line In Split(strMojiretu, vbCrLf)
				Dim arrRow() As String = Split(line, vbTab)
				Dim rowCsvP As New SP_CsvPlus
				rowCsvP.単価表コード = skData.skReplace(arrRow(2), "EH_", "")
				rowCsvP.No = arrRow(1)
				rowCsvP.単価表名 = arrRow(4)

				rowCsvP.条件番号 = arrRow(5)
				rowCsvP.表示順 = arrRow(6)
				rowCsvP.List順 = arrRow(7)
				rowCsvP.判定式 = arrRow(8)
				rowCsvP.表示項目名 = arrRow(9)
				rowCsvP.基準項目名 = arrRow(10)
				rowCsvP.基準項目名パス = arrRow(11)
				rowCsvP.パラメータ = arrRow(12)
				rowCsvP.基準明細コード = arrRow(13)
				rowCsvP.置換明細コード = arrRow(14)
				rowCsvP.一覧定義 = arrRow(15)
				rowCsvP.一覧定義_選択列 = arrRow(16)
				lstCsvP.Add(rowCsvP)


				' The check runs only when the box is ticked, 条件番号 is numeric and 基準項目名 is not
				' blank.
				If CheckBox_データチェック.IsChecked = True AndAlso
					IsNumeric(rowCsvP.条件番号) = True Then


					If String.IsNullOrWhiteSpace(rowCsvP.基準項目名) = False Then
						Dim strOut As String = ""
						' Make_Dic選択項目 returns candidate names one per line in strOut. Full-width
						' spaces are removed and the result trimmed before an exact comparison
						' with the file's 基準項目名.
						vmjyō.Make_Dic選択項目(rowCsvP.条件番号, "基準項目名", lstJyōken_Choiced_, strOut)
						Dim bln一致あり As Boolean = False
						For Each lineOut In Split(strOut, vbCrLf)
							Dim strX As String = skData.skReplace(lineOut, "　", "").Trim()
							Dim str基準項目名 As String = skData.skReplace(lineOut, " ", "")
							If strX = rowCsvP.基準項目名 Then
								bln一致あり = True
							End If
						Next

						' With no match, the code without "EH_", the table name and the unmatched
						' name are appended to 基準名照合チェック.txt in the folder currently typed in the
						' text box.
						If bln一致あり = False Then
							Dim str書き出し As String = ""
							str書き出し = skData.skReplace(str単価表コード, "EH_", "") & vbTab _
							& str単価表名 & vbTab _
							& rowCsvP.基準項目名 & vbCrLf

							Dim skfile As New SkClasses.Common.SkFile.SkFile
							skfile.Textfile_Append(System.IO.Path.Combine(TextBox_フォルダー.Text.Trim(), "基準名照合チェック.txt"), str書き出し)

						End If

					Else

					End If
				End If
				'------------------------------------------
			Next
			Dim strOut_sub As String = ""
			' The code passed here also has "EH_" removed, matching the 単価表コード set on every row.
			vmjyō.Set_CsvPlusParameter(lstCsvP, strOut_sub, skData.skReplace(str単価表コード, "EH_", ""), str単価表名)
			Return strOut_sub
		Catch ex As Exception
			myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
			myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
			MessageBox.Show(ex.Message, "書出データtoDBデータ に失敗しました。")
			Return ""
		End Try
	End Function

	Private Function 書出データ条件名称照合チェック(ByVal intGyo As Integer,
												   ByVal intMaxRow As Integer,
												   ByVal strJyōken() As String,
												   ByVal lstJyōkenMeisai As List(Of Jyoken_Meisai),
												   ByVal lstJyōken As List(Of JyokenClass),
												   ByRef strMes As String,
												   ByVal str単価表名 As String,
												   ByVal strコード As String) As Boolean
		' Walks every combination of combo-list choices depth-first. At each level it narrows the
		' conditions by the selections above, lists the options and logs out-of-order numbering,
		' then recurses once per option. The work grows with the product of the option counts per
		' level.
		Try
			' With the data-check box unticked, nothing is walked and True is returned.
			If CheckBox_データチェック.IsChecked = False Then
				Return True
			End If
			Trace.WriteLine(strコード & ":" & intGyo)
			Dim mySkFile As New SkClasses.Common.SkFile.SkFile
			Dim vm = New H2_ViewModelClass()
			' Clears this level and every deeper row so choices from an earlier branch do not
			' leak. lstJyōkenMeisai and strJyōken are shared by the caller and all recursion
			' levels.
			For i = intGyo To intMaxRow Step 1
				strJyōken(i) = ""
				Dim vis_hide As String = "Collapsed"

				lstJyōkenMeisai(i) = New Jyoken_Meisai(i, "", "", "", "", "", vis_hide, "", "")
			Next
			' Each call starts from a fresh clone of the global glstsp_Keisu and narrows it with
			' the selections stored in the rows above.
			lstJyōken = New JyokenClass().JyokenClassClone_list(glstsp_Keisu)

			lstJyōken = vm.Jyoken_Shiborikomi(intGyo, strJyōken, lstJyōken, lstJyōkenMeisai, _dic設定)


			Dim str条件名称 As String = vm.get_JyokenName(intGyo, lstJyōken, lstJyōkenMeisai)
			lstJyōkenMeisai(intGyo).タイトル = str条件名称

			Dim lstLn_Choiced As New List(Of ListClass)
			lstLn_Choiced = vm.get_JyokenList_sub(intGyo, lstJyōken, lstLn_Choiced, lstJyōkenMeisai)
			lstLn_Choiced = vm.東京都対応_条件リスト(intGyo, lstLn_Choiced, lstJyōkenMeisai)


			' Options whose Disp is longer than 3 characters and starts with two digits must rise
			' strictly. The first sets the floor to its number minus 1. Example: "01…", "02…",
			' "02…" gives 0, then 1, then 2, and the third is logged because 2 is not greater than
			' 2.
			Dim 保険用_最大数 As Integer = -1
			For i = 0 To lstLn_Choiced.Count - 1
				' Only the top level reports progress, to keep the screen updates to one per root
				' option.
				If intGyo = 0 Then
					Text_実行状況_条件リスト.Text = lstLn_Choiced(i).Disp & ":" & i + 1 & "/" & lstLn_Choiced.Count
					DoEvents()
				End If

				If lstLn_Choiced(i).Disp.Length > 3 Then
					If IsNumeric(lstLn_Choiced(i).Disp.Substring(0, 2)) = True Then
						If 保険用_最大数 = -1 Then
							保険用_最大数 = CInt(lstLn_Choiced(i).Disp.Substring(0, 2)) - 1
						End If
						If CInt(lstLn_Choiced(i).Disp.Substring(0, 2)) > 保険用_最大数 Then
							保険用_最大数 = CInt(lstLn_Choiced(i).Disp.Substring(0, 2))
						Else

							' The log line carries the code, table name, level, offending option
							' and the title:choice path of rows 0 to this level, joined by "[改行]".
							Dim a = ""
							For j = 0 To intGyo Step 1

								a &= j.ToString & ":" & lstJyōkenMeisai(j).タイトル & ":" & lstJyōkenMeisai(j).選択条件 & "[改行]"
							Next
							strMes = strコード & vbTab & str単価表名 & vbTab & intGyo & vbTab & lstLn_Choiced(i).Disp & vbTab & a & vbCrLf
							mySkFile.Textfile_Append(System.IO.Path.Combine(TextBox_フォルダー.Text.Trim(), "コンボリスト連番チェック.txt"), strMes)

						End If
					End If
				End If
			Next


			' Each option is selected in turn at this level before descending, so deeper levels
			' see this branch's choice.
			For i = 0 To lstLn_Choiced.Count - 1
				lstJyōkenMeisai(intGyo).選択番号 = i
				lstJyōkenMeisai(intGyo).選択条件 = lstLn_Choiced(i).Name

				書出データ条件名称照合チェック(intGyo + 1, intMaxRow, strJyōken, lstJyōkenMeisai, lstJyōken, strMes, str単価表名, strコード)
			Next

			Return True

		Catch ex As Exception
			myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
			myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
			MessageBox.Show(ex.Message, "書出データtoDBデータ に失敗しました。")
			Return False
		End Try

	End Function

	''' <summary>
	''' Closes the window; nothing is written.
	''' </summary>
	Private Sub Button_Cancel_Click(sender As Object, e As RoutedEventArgs)
		Me.Close()
	End Sub
	'フリーズしたようになる場合、外部でのループ発生
	Private Sub DoEvents()
		' 空のフレームを作成する  
		Dim frame As New DispatcherFrame()

		' dispatcher にフレームの終了を指示する、デリゲートを追加する  
		Dim callback As New DispatcherOperationCallback(
			Function(obj As Object) As Object
				' Ending the frame makes PushFrame below return.
				DirectCast(obj, DispatcherFrame).Continue = False
				Return Nothing

			End Function
		)
		' Queued at Background priority, below rendering and input, so the frame ends only after
		' pending higher-priority work runs. This lets status text changes draw during the long
		' synchronous handlers.
		Dispatcher.CurrentDispatcher.BeginInvoke(DispatcherPriority.Background, callback, frame)

		' dispatcher にフレームの終了が指示されるまで、フレームに入る  
		Dispatcher.PushFrame(frame)
	End Sub
End Class
