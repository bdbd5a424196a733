' Turns a condition row into the short display name of its chosen condition, and also offers a
' file-open dialog, a check that an input price is written as an arithmetic expression, and a
' check that a real-number input falls outside the limits of a list of entries. The name
' conversion takes a row index and reads the shared glstJyokenMeisai, gdicGakusyu, gdic参照コード and
' gdic設定. It strips markers, then substitutes learned variable values and reference-code text,
' then shortens the name through the Tokyo condition table. The range check writes its failure
' text to gstr失敗理由.
Option Explicit On

Imports System.Windows
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2.Kiniri.H2_KiniriEntity
Imports H2.Select
Imports H2.Tankahyo.H2_SP_Yobidashi
Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath

Partial Public Class H2_ViewModelClass

	''' <summary>
	''' 選択条件の名称を返す
	'''   「名数元データを返す関数」と「必要な加工をする関数」を作成する
	'''   タイトル解析関数1   → Sub
	'''   タイトル加工関数1
	''' </summary>
	''' <param name="strTitle"></param>
	''' <returns></returns>
	Public Function CnvJyokenSentaku_sub(strTitle As String) As String
		Try
			Dim sksdata As New skStringData
			Dim skmath As New skStringMath
			Dim myRowNo As Integer = 0
			' strTitle is a row index into glstJyokenMeisai, not the title text, so non-numeric
			' input returns "".
			If IsNumeric(strTitle) = False Then Return ""

			'-------------------------------------------------
			'   名称取得
			'-------------------------------------------------
			myRowNo = CInt(strTitle)

			'2020/02/08 開始
			strTitle = glstJyokenMeisai(CInt(strTitle)).選択条件

			'末尾数値を切り離し
			If Mid(strTitle, 1, 1) = "×" Then
				strTitle = Mid(strTitle, 2)
			End If

			' Split returns the whole string when "[,]" is absent, so text without the separator
			' is kept whole.
			strTitle = Split(strTitle, "[,]")(0)

			'ここに来た時点で[_]を除去とする
			If Split(strTitle, "[_]").Count > 1 Then
				' Only the second "[_]" segment survives, so "A[_]B[_]C" becomes "B".
				strTitle = Split(strTitle, "[_]")(1)
			End If

			If Split(strTitle, "[絞込").Count > 1 Then
				strTitle = Split(strTitle, "[絞込")(0)
			End If

			'2020/02/08 開始
			'【変数_学習して置換】の処理を追加
			If Split(strTitle, "[変数_").Count > 1 Then
				' Full-width spaces become ordinary spaces and two known phrases get a space, so
				' the variable token after "[変数_" ends at a space.
				strTitle = sksdata.skReplace(strTitle, "　", " ")
				strTitle = sksdata.skReplace(strTitle, "締固め密度国", "締固め密度 国")
				strTitle = sksdata.skReplace(strTitle, "厚み補正国", "厚み補正 国")
				Dim myStr As String = Split(Split(strTitle, "[変数_")(1), " ")(0)
				Dim myDat As String = ""
				For Each w1 In gdicGakusyu
					' Keys are matched by substring, so the first learned key containing the token
					' in dictionary order wins.
					If w1.Key.Contains(myStr) Then
						myDat = w1.Value
						'対応する追加語句を求める
						Dim myStr2 As String = Split(strTitle, "[変数_" & myStr)(1)	'対象を探す
						Dim myStr3 As String = ""
						If myStr2.Trim.IndexOf("]") < myStr2.Trim.Length - 1 Then
							' Starts two characters past the first "]", skipping the bracket and
							' the character after it.
							myStr3 = myStr2.Substring(myStr2.Trim.IndexOf("]") + 2)
						End If
						myStr2 = myStr2.Substring(0, myStr2.IndexOf("]") + 1)
						Dim strRtn As String = "_" & 条件選択名数値項目編集(Split(strTitle, myStr)(0) & myStr & " " & myDat & "]" & myStr3)
						If Split(strRtn, "[|]").Count > 1 Then strRtn = Split(strRtn, "[|]")(1)
						' The title becomes the text before "[変数_token" and any "[|]", plus the
						' learned value in brackets with underscores turned into spaces: "厚さ[変数_X
						' Y]" with learned value "10_cm" gives "厚さ[10 cm]".
						strTitle = Split(Split(strTitle, "[変数_" & myStr)(0), "[|]")(0) & "[" & sksdata.skReplace(myDat, "_", " ") & "]"
						Exit For
					End If
				Next
			End If

			'2020/02/08 プログラム格納解除　参照単価をタイトルに適用
			If Split(strTitle, "_").Count > 1 Then
				' Titles of the form "あり_code" are rebuilt from the "[,]" fields of that code's
				' reference record.
				If Split(strTitle, "_")(0) = "あり" Then
					If gdic参照コード.ContainsKey(Split(strTitle, "_")(1).Trim) Then
						Dim Str() As String = Split(gdic参照コード(Split(strTitle, "_")(1).Trim), "[,]")
						' Builds "あり" + first character of field 3 + 【field 7】 + the rest of field
						' 3 + field 4, then "[見積単価]" when field 6 is "[-1]", else field 6 itself.
						' With fields 3="AB", 4="C" and 7="X", this gives "ありA【X】BC[見積単価]".
						If Str.Length > 7 AndAlso Not String.IsNullOrEmpty(Str(6)) AndAlso Str(6).Trim = "[-1]" Then
							strTitle = "あり" & Str(3).Substring(0, 1) & "【" & Str(7) & "】" & Str(3).Substring(1) & Str(4) & "[見積単価]"
						Else
							strTitle = "あり" & Str(3).Substring(0, 1) & "【" & Str(7) & "】" & Str(3).Substring(1) & Str(4) & Str(6)
						End If
					End If
				End If
			End If

			'2020/02/08 終了

			'-------------------------------------------------
			'   条件名称変更(名称短縮・補正なし)
			'-------------------------------------------------
			Dim dic条件対応表 As Dictionary(Of String, Object) = CType(gdic設定("東京都_条件対応表"), Dictionary(Of String, Object))
			' The mapping below starts from the row's raw タイトル, not from the processed strTitle.
			Dim myTitle As String = glstJyokenMeisai(myRowNo).タイトル
			If dic条件対応表.Count > 0 Then
				For Each w2 In dic条件対応表
					' An entry matches when the part after "_" in its second "[,]" field equals
					' the title before "(実数入力". The entry's key then replaces the title.
					If Split(CStr(w2.Value), "[,]").Count > 1 AndAlso Split(Split(CStr(w2.Value), "[,]")(1), "_").Count > 1 AndAlso Split(Split(CStr(w2.Value), "[,]")(1), "_")(1).Trim = Split(myTitle, "(実数入力")(0).Trim Then
						myTitle = w2.Key
						Exit For
					End If
				Next
				'選択条件名取得
				Dim myWaku As String = get_東京都条件対応_タイトル(myTitle, myRowNo, glstJyokenMeisai)
				' Only the first character of the frame name is passed on.
				If myWaku.Length > 0 Then
					'名称短縮
					myWaku = myWaku.Substring(0, 1)
				End If
				strTitle = get_JyokenList_名称_sub(myWaku, strTitle, glstJyokenMeisai)
			End If

			'「全ての費用」は使用せず、「全て計上」で統一,H29_広島のみ
			If strTitle = "全ての費用" AndAlso gdic設定("適用基準単価") = "広島市" Then
				strTitle = "全て計上"
			End If

			Return strTitle

		Catch ex As Exception
			' Any failure is logged to both the event log and the file log, and the name becomes
			' "".
			myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
			myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
			Return ""
		End Try
	End Function
	''' <summary>
	''' Returns the selected paths, or an empty array when the dialog is cancelled.
	''' </summary>
	Public Function File選択(strPath As String, Optional str拡張子 As String = "", Optional blnMultiselect As Boolean = False) As String()
		Try
			Dim ofd As New System.Windows.Forms.OpenFileDialog()

			'ダイアログボックスのタイトル
			ofd.Title = "ファイルを選択してください"
			'初期表示するファイル名
			ofd.FileName = ""
			'最初の表示場所
			ofd.InitialDirectory = strPath
			'[ファイルの種類]に表示する文字列と拡張子
			If Not String.IsNullOrWhiteSpace(str拡張子) Then
				' For example, "csv" gives "csvファイル|*.csv|すべてのファイル|*.*".
				ofd.Filter = str拡張子 & "ファイル|*." & str拡張子 & "|すべてのファイル|*.*"
			Else
				ofd.Filter = "TXTファイル|*.txt|すべてのファイル|*.*"
			End If
			'[ファイルの種類]の初期表示インデックス
			ofd.FilterIndex = 0
			'ダイアログを閉じる前に現ディレクトリを復元するか
			ofd.RestoreDirectory = True
			'ファイルが存在しない時に警告するか
			ofd.CheckFileExists = True
			'パスが存在しない時に警告するか
			ofd.CheckPathExists = True
			'リンク先を参照するかどうか
			ofd.DereferenceLinks = True
			'複数選択するかどうか
			If IsNothing(blnMultiselect) = False Then
				ofd.Multiselect = blnMultiselect
			Else
				ofd.Multiselect = False
			End If
			'既定の拡張子
			If Not String.IsNullOrWhiteSpace(str拡張子) Then
				ofd.DefaultExt = str拡張子
			Else
				ofd.DefaultExt = "TXT"
			End If
			'ユーザーが拡張子を指定しない時に自動的に追加するか
			ofd.AddExtension = True

			'ダイアログを表示する
			ofd.ShowDialog()
			'選択したファイル名を返す
			Return ofd.FileNames
		Catch ex As Exception
			Throw ex
		End Try
	End Function
	''' <summary>
	''' (施工量補正)入力単価に条件式があるか確認する
	''' </summary>
	''' <param name="M014"></param>
	''' <returns></returns>
	Public Function CheckNyryokuTankaAndKeisansiki(M014 As String) As Boolean
		Try
			If String.IsNullOrWhiteSpace(M014) Then Return False
			' A number followed by one or more whitespace-surrounded operator-and-number pairs.
			' "10 * 1.5" matches, but "10*1.5" and a plain "10" do not.
			Dim ptns As String = "^\d+(\.\d+)?(\s+[+-/*]\s+\d+(\.\d+)?)+$"
			If Text.RegularExpressions.Regex.IsMatch(M014.Trim, ptns) = True Then
				Return True
			Else
				Return False
			End If
		Catch ex As Exception
			' Errors count as no expression.
			If myFilelog IsNot Nothing Then myFilelog.Append(ex.Message, EventLogEntryType.Error, 0)
			Return False
		End Try
	End Function
	''' <summary>
	''' 施工量補正の入力条件が制限を超えているか（学習後）
	''' </summary>
	''' <param name="lst"></param>
	''' <param name="intGyo_Jyoken"></param>
	''' <param name="lstJyokenMeisai"></param>
	''' <param name="strGakusyuvalue"></param>
	''' <param name="dic設定"></param>
	''' <returns></returns>
	Public Function Check_JisuNyuryoku_RangeOver(lst As List(Of ListClass),
												 intGyo_Jyoken As Integer,
												 lstJyokenMeisai As List(Of Jyoken_Meisai),
												 strGakusyuvalue As String,
												 dic設定 As Dictionary(Of String, Object)) As Boolean
		Try
			If lst Is Nothing OrElse lst.Count <= 0 Then Return False
			' strGakusyuvalue must look like "label:number", and the part after the first colon is
			' the input, so "x:12.5" gives 12.5.
			If String.IsNullOrWhiteSpace(strGakusyuvalue) OrElse Split(strGakusyuvalue, ":").Length <= 1 OrElse Not IsNumeric(Split(strGakusyuvalue, ":")(1)) Then Return False

			Dim inptk As Decimal = CDec(Split(strGakusyuvalue, ":")(1))
			Dim i As Integer = 0
			Dim minOpe As String = String.Empty
			Dim maxOpe As String = String.Empty
			Dim josin As Decimal
			Dim kagen As Decimal
			Dim josin_flg As Boolean = False
			Dim kagen_flg As Boolean = False

			'2018/06/06 開始
			Dim josinMin As Decimal = -9999999999D
			' The sentinels are replaced by the tightest upper and lower limits that the input
			' failed.
			Dim kagenMax As Decimal = 9999999999D
			Dim josinOpe As String = Nothing
			Dim kagenOpe As String = Nothing
			'2018/06/06 終了
			Dim strSikFalseriyuu As String = Nothing

			For i = 0 To lst.Count - 1
				'初期化
				josin_flg = False
				kagen_flg = False

				'リストから最大値、最小値、上限、下限を取得する
				If lst(i).GetJogenKagen(josin, minOpe, kagen, maxOpe) = True Then
					'入力値が最小値範囲外なら
					Select Case minOpe
						' A flag is True when the input satisfies that bound. For example, with
						' "≦" and josin 10, an input of 10 passes.
						Case "≦"
							If inptk <= josin Then
								josin_flg = True
							End If
						Case "<", "＜"
							If inptk < josin Then
								josin_flg = True
							End If
						Case Else
							' An unknown or empty operator counts the bound as satisfied.
							josin_flg = True
					End Select

					'入力値が最大値範囲外なら
					Select Case maxOpe
						Case "≧"
							If inptk >= kagen Then
								kagen_flg = True
							End If
						Case ">", "＞"
							If inptk > kagen Then
								kagen_flg = True
							End If
						Case Else
							kagen_flg = True
					End Select
				Else
					' An entry without readable limits counts as satisfied on both sides, which
					' ends the loop.
					josin_flg = True
					kagen_flg = True
				End If

				If josin_flg = True AndAlso kagen_flg = True Then
					' The first entry whose two bounds both hold means the input is in range.
					Exit For
				Else
					'選んだ数値がより制限に近いものなら
					If josin_flg = False AndAlso josin < 9999999999D AndAlso josin > josinMin Then
						josinMin = josin
						josinOpe = minOpe
					End If
					If kagen_flg = False AndAlso kagen > -9999999999D AndAlso kagen < kagenMax Then
						kagenMax = kagen
						kagenOpe = maxOpe
					End If
				End If
			Next

			'範囲内なら処理をスキップ
			If josin_flg = False OrElse kagen_flg = False Then
				' A failure reason is written only when 自動積み上げ is "する". The True result does not
				' depend on it.
				If dic設定("自動積み上げ") = "する" Then
					If josin_flg = True AndAlso kagenOpe = "≧" AndAlso inptk < kagenMax Then
						' For example, kagenMax 5 with "≧" and input 3 gives "( 実数入力値3 ＜ 下限値5 )".
						strSikFalseriyuu = String.Format(":実数入力値が範囲外です。( 実数入力値{0} ＜ 下限値{1} )", inptk, kagenMax)
					ElseIf josin_flg = True AndAlso (kagenOpe = ">" OrElse kagenOpe = "＞") AndAlso inptk <= kagenMax Then
						strSikFalseriyuu = String.Format(":実数入力値が範囲外です。( 実数入力値{0} ≦ 下限値{1} )", inptk, kagenMax)
					ElseIf kagen_flg = True AndAlso josinOpe = "≦" AndAlso inptk > josinMin Then
						strSikFalseriyuu = String.Format(":実数入力値が範囲外です。( 実数入力値{0} ≧ 上限値{1} )", inptk, josinMin)
					ElseIf kagen_flg = True AndAlso (josinOpe = "<" OrElse josinOpe = "＜") AndAlso inptk >= josinMin Then
						strSikFalseriyuu = String.Format(":実数入力値が範囲外です。( 実数入力値{0} ＞ 上限値{1} )", inptk, josinMin)
					End If
					If String.IsNullOrEmpty(strSikFalseriyuu) Then
						' Falls back to a generic message when no specific case matched.
						gstr失敗理由 = lstJyokenMeisai(intGyo_Jyoken).タイトル & String.Format(":実数入力値{0}が範囲外です。", inptk)
					Else
						gstr失敗理由 = lstJyokenMeisai(intGyo_Jyoken).タイトル & strSikFalseriyuu
					End If
				End If
				Return True
			Else
				Return False
			End If
		Catch ex As Exception
			' Errors are treated as in range.
			If myFilelog IsNot Nothing Then myFilelog.Append(ex.Message, EventLogEntryType.Error, 0)
			Return False
		End Try
	End Function

End Class
