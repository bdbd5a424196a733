' Works out a unit price for one condition record and one orderer, and finds T040 records by their
' SP kubun. TankaKeisan first looks the orderer code from recJyoken.Tanka up in dic発注者別_基準単価. If
' that misses, it uses an explicit T value. Failing that, it takes the average of the B_ and K_
' prices, which HacyusyabetuTanaka routes to an orderer-specific truncation rule.
' getJyoken_Property turns a code key into the matching SP code property, and getT040_SPKubun
' scans tab-delimited T040 records for a matching SPkubun inside their M900 parameter.
Option Explicit On
Imports SkClasses
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common.SkStringMath

Partial Public Class H2_ViewModelClass
	''' <summary>
	''' Returns the zero-based position of the first record whose M900 SPkubun equals strSPkubun, or
	''' -1 when none matches, and fills the ByRef outputs from that record.
	''' </summary>
	Public Function getT040_SPKubun(dicT040 As Dictionary(Of String, String), strSPkubun As String, ByRef strSPKijyun_Code As String, ByRef strSPKijyun_DCode As String, ByRef strSPKijyun_KCode As String, ByRef strA001 As String, ByRef strA004 As String, ByRef strName As String, ByRef strKikaku As String, ByRef strTani As String, ByRef strTanka As String, ByRef strRec As String, ByRef strSpTanka As String, lstKisoTanka As List(Of KisoTanka), lstJyokenMeisai As List(Of Jyoken_Meisai), ByRef dic設定 As Dictionary(Of String, Object)) As Integer
		Dim intCntK As Integer = 0
		Dim intSelect As Integer = -1
		Dim sd As New SkStringData
		Dim srm As New SkStringMath
		' Declared outside the loop, so after it ends this holds the matched record's M900. With
		' no match it holds the last record's M900, and with an empty dictionary it stays "". The
		' three SPKijyun outputs below are read from it in every case.
		Dim strM900 As String = ""
		For Each kvp As KeyValuePair(Of String, String) In dicT040
			strM900 = sd.PrmGet(kvp.Value, "M900", vbTab)
			' M900 is read with vbTab, but its own sub-values are read with PrmGet's default
			' separator.
			If sd.PrmGet(strM900, "SPkubun") = strSPkubun Then
				intSelect = intCntK
				strA001 = sd.PrmGet(kvp.Value, "A001", vbTab)
				strA004 = sd.PrmGet(kvp.Value, "A004", vbTab)
				strName = get_T040_A011_名称(kvp.Value, lstKisoTanka, dic設定, "")
				strKikaku = get_T040_A012_規格(kvp.Value, lstKisoTanka, dic設定, lstJyokenMeisai, "")
				strTani = sd.KeywordHenkanToKey(sd.PrmGet(kvp.Value, "A014", vbTab))
				strTanka = sd.PrmGet(kvp.Value, "C011", vbTab)
				strSpTanka = sd.PrmGet(strM900, "spTanka")
				Dim objH2SP As New H2_SP_Keisan
				' Exit For makes the first match win, so later records with the same SPkubun are
				' ignored.
				strRec = kvp.Value
				Exit For
			End If
			intCntK += 1
		Next
		' Runs whether or not a match was found, so callers must check the return value before
		' trusting these codes.
		strSPKijyun_Code = sd.PrmGet(strM900, "SPKijyun_Code")
		strSPKijyun_DCode = sd.PrmGet(strM900, "SPKijyun_DCode")
		strSPKijyun_KCode = sd.PrmGet(strM900, "SPKijyun_KCode")
		Return intSelect
	End Function
	Public Function TankaKeisan(strHacyusya As String, recJyoken As JyokenClass, rec_Code_Key As String, dic発注者別_基準単価 As Dictionary(Of String, String), dic設定 As Dictionary(Of String, Object), lstJyokenMeisai As List(Of Jyoken_Meisai)) As String
		Try
			Dim sd As New SkStringData
			'発注者別単価も違いを 「SP」単価から取り出し
			Dim rec_Code_SP As String = getJyoken_Property("_" & rec_Code_Key & "_SP_Code", recJyoken)
			' The orderer code is the comma-separated "C_" & key entry of recJyoken.Tanka, for
			' example "C_Z1".
			Dim strHacyusya_code As String = sd.PrmGet(recJyoken.Tanka, "C_" & rec_Code_Key, ",")
			'z1を分解して単価表コードの分解してする
			Dim lstJyokenClass As New List(Of JyokenClass)
			lstJyokenClass.Add(recJyoken)
			Dim dicCnvCode As New Dictionary(Of String, String)
			' Only the Z1 key goes through 歩車道境界ブロック_変換, which receives the single-element list
			' built above.
			If rec_Code_Key = "Z1" Then 歩車道境界ブロック_変換(dic設定, lstJyokenClass, lstJyokenMeisai, strHacyusya_code)
			' An explicit price under key & "T" (for example "Z1T") is returned unchanged when the
			' dictionary lookup below misses.
			Dim strHacyusya_code_Tanaka As String = sd.PrmGet(recJyoken.Tanka, rec_Code_Key & "T", ",")
			' 伝票集計用に補正をする 
			Dim srmath As New SkClasses.Common.SkStringMath.SkStringMath
			' Lookup order is the exact code first, then the code without its last character, and
			' only when the code is longer than two characters. For example "ABC1" not found falls
			' back to "ABC". The "単価" parameter of the entry found is returned.
			If dic発注者別_基準単価.ContainsKey(strHacyusya_code) Then
				Return sd.PrmGet(dic発注者別_基準単価(strHacyusya_code), "単価")
			ElseIf strHacyusya_code.Length > 2 AndAlso dic発注者別_基準単価.ContainsKey(strHacyusya_code.Substring(0, strHacyusya_code.Length - 1)) Then
				Return sd.PrmGet(dic発注者別_基準単価(strHacyusya_code.Substring(0, strHacyusya_code.Length - 1)), "単価")
			Else
				'発注者別単価にコードがない場合は「SP」単価から取り出し
				If (dic発注者別_基準単価.ContainsKey(strHacyusya_code) AndAlso (H2_SP_Yobidashi.gstr単価表コード.Substring(0, 4) = "B3K0" Or "広島市　広島県　呉市　佐賀県".Contains(strHacyusya) = False Or String.IsNullOrWhiteSpace(strHacyusya))) Then
					Return sd.PrmGet(dic発注者別_基準単価(strHacyusya_code), "単価")
				ElseIf strHacyusya_code.Length > 2 AndAlso (dic発注者別_基準単価.ContainsKey(strHacyusya_code.Substring(0, strHacyusya_code.Length - 1)) AndAlso (H2_SP_Yobidashi.gstr単価表コード.Substring(0, 4) = "B3K0" Or "広島市　広島県　呉市　佐賀県".Contains(strHacyusya) = False Or String.IsNullOrWhiteSpace(strHacyusya))) Then
					Return sd.PrmGet(dic発注者別_基準単価(strHacyusya_code.Substring(0, strHacyusya_code.Length - 1)), "単価")
				End If
			End If
			' With no explicit price, the price is derived from the B_ and K_ values instead.
			If strHacyusya_code_Tanaka = "" Then
				'規客の単価追加
				Dim strK_Tanka As String = sd.PrmGet(recJyoken.Tanka, "K_" & rec_Code_Key & "T", ",")
				Dim strB_Tanka As String = sd.PrmGet(recJyoken.Tanka, "B_" & rec_Code_Key & "T", ",")
				Dim decB_tanka As Decimal = 0
				Dim decK_tanka As Decimal = 0
				Dim intB_tanka_keta As Integer = 0
				Dim intK_tanka_keta As Integer = 0
				' Each price string may be "value:value[:tag]". Only the first part is parsed as a
				' number, and non-numeric or empty text becomes 0.
				If IsNumeric(Split(strB_Tanka, ":")(0)) Then
					decB_tanka = CDec(Split(strB_Tanka, ":")(0))
				Else
					decB_tanka = 0
				End If
				If IsNumeric(Split(strK_Tanka, ":")(0)) Then
					decK_tanka = CDec(Split(strK_Tanka, ":")(0))
				Else
					decK_tanka = 0
				End If
				' The digit count comes from the second part when there is one. The exception is a
				' D0MZ SP code (characters 4–7) with an orderer containing 広島市 or 三原市, which uses
				' the first part. A one-part string is measured whole. An SP code shorter than
				' seven characters throws here and ends in the Catch, which returns "".
				If Split(strB_Tanka, ":").Count > 1 Then
					If LCase(rec_Code_SP.Substring(3, 4)) = LCase("D0MZ") Then
						If strHacyusya.Contains("広島市") Or strHacyusya.Contains("三原市") Then
							intB_tanka_keta = srmath.CalcYukoketa(Split(strB_Tanka, ":")(0))
						Else
							intB_tanka_keta = srmath.CalcYukoketa(Split(strB_Tanka, ":")(1))
						End If
					Else
						intB_tanka_keta = srmath.CalcYukoketa(Split(strB_Tanka, ":")(1))
					End If
				Else
					intB_tanka_keta = srmath.CalcYukoketa(strB_Tanka)
				End If
				If Split(strK_Tanka, ":").Count > 1 Then
					If LCase(rec_Code_SP.Substring(3, 4)) = LCase("D0MZ") Then		'宮島船賃の場合広島市以外も広島市と同じ補正をする
						If strHacyusya.Contains("広島市") Or strHacyusya.Contains("三原市") Then
							intK_tanka_keta = srmath.CalcYukoketa(Split(strK_Tanka, ":")(0))
						Else
							intK_tanka_keta = srmath.CalcYukoketa(Split(strK_Tanka, ":")(1))
						End If
					Else
						intK_tanka_keta = srmath.CalcYukoketa(Split(strK_Tanka, ":")(1))
					End If
				Else
					intK_tanka_keta = srmath.CalcYukoketa(strK_Tanka)
				End If
				' The orderer is trimmed and converted to wide form, so half-width input still
				' matches. If either price has exactly three parts whose tag is 合計 or starts with
				' * or /, both digit counts become 3.
				If StrConv(Trim(strHacyusya), vbWide) = "横浜市" Then
					Dim strB() As String = Split(strB_Tanka, ":")
					If strB.Length = 3 AndAlso (strB(2) = "合計" Or strB(2).StartsWith("*") Or strB(2).StartsWith("/")) Then
						intB_tanka_keta = 3
						intK_tanka_keta = 3
					End If
					Dim strK() As String = Split(strK_Tanka, ":")
					If strK.Length = 3 AndAlso (strK(2) = "合計" Or strK(2).StartsWith("*") Or strK(2).StartsWith("/")) Then
						intB_tanka_keta = 3
						intK_tanka_keta = 3
					End If
				End If
				' When both prices are 0 the result stays "". Otherwise it is the decimal result
				' in ToString form.
				If decB_tanka = 0 And decK_tanka = 0 Then
					strHacyusya_code_Tanaka = ""
				Else
					strHacyusya_code_Tanaka = HacyusyabetuTanaka(strHacyusya, rec_Code_SP, decB_tanka, intB_tanka_keta, decK_tanka, intK_tanka_keta, recJyoken, dic設定).ToString
				End If
			End If
			Return strHacyusya_code_Tanaka
		Catch ex As Exception
			' Any failure is logged to the event log and the file log, and returns "", the same as
			' finding no price.
			myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
			myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
			Return ""
		End Try
	End Function
	Private Function HacyusyabetuTanaka(strHacyusya As String, strCode As String, decB_tanka As Decimal, intB_tanka_Keta As Integer, decK_tanka As Decimal, intK_tanka_Keta As Integer, recJyoken As JyokenClass, dic設定 As Dictionary(Of String, Object)) As Decimal
		Try
			Dim sd As New SkStringData
			Dim 賃料有効桁 As Integer
			Dim 損料有効桁 As Integer
			Dim 労務有効桁 As Integer
			Dim その他最小有効桁 As Integer
			' Each setting is taken from H2_SP_Yobidashi.gdicKeisan only when its key exists and
			' its value is numeric. Otherwise it stays 0.
			If H2_SP_Yobidashi.gdicKeisan.ContainsKey("施工パッケージ賃料有効桁") AndAlso IsNumeric(H2_SP_Yobidashi.gdicKeisan("施工パッケージ賃料有効桁")) Then
				賃料有効桁 = CInt(H2_SP_Yobidashi.gdicKeisan("施工パッケージ賃料有効桁"))
			End If
			If H2_SP_Yobidashi.gdicKeisan.ContainsKey("施工パッケージ損料有効桁") AndAlso IsNumeric(H2_SP_Yobidashi.gdicKeisan("施工パッケージ損料有効桁")) Then
				損料有効桁 = CInt(H2_SP_Yobidashi.gdicKeisan("施工パッケージ損料有効桁"))
			End If
			If H2_SP_Yobidashi.gdicKeisan.ContainsKey("施工パッケージ労務有効桁") AndAlso IsNumeric(H2_SP_Yobidashi.gdicKeisan("施工パッケージ労務有効桁")) Then
				労務有効桁 = CInt(H2_SP_Yobidashi.gdicKeisan("施工パッケージ労務有効桁"))
			End If
			If H2_SP_Yobidashi.gdicKeisan.ContainsKey("施工パッケージその他最小有効桁") AndAlso IsNumeric(H2_SP_Yobidashi.gdicKeisan("施工パッケージその他最小有効桁")) Then
				その他最小有効桁 = CInt(H2_SP_Yobidashi.gdicKeisan("施工パッケージその他最小有効桁"))
			End If
			' Checks run in order: any orderer containing 広島市, then a D0MZ code with 三原市, then an
			' exact trimmed match of the three 佐賀県 names. Everything else uses the standard digits
			' (3, -1, -1, 3). So 広島市 wins even for D0MZ codes.
			If strHacyusya.Contains("広島市") Then
				Return HacyusyabetuTanak_広島市(0, strCode, decB_tanka, intB_tanka_Keta, decK_tanka, intK_tanka_Keta)
			ElseIf LCase(strCode.Substring(3, 4)) = LCase("D0MZ") AndAlso strHacyusya.Contains("三原市") Then	'宮島船賃の場合広島市以外も広島市と同じ補正をする
				Return HacyusyabetuTanak_広島市(0, strCode, decB_tanka, intB_tanka_Keta, decK_tanka, intK_tanka_Keta)
			ElseIf strHacyusya.Trim = Trim("佐賀県土木") Or strHacyusya.Trim = Trim("佐賀県森林土木") Or strHacyusya.Trim = Trim("佐賀県農業土木") Then
				Return HacyusyabetuTanak_佐賀県(strCode, decB_tanka, intB_tanka_Keta, decK_tanka, intK_tanka_Keta)
			Else
				Return HacyusyabetuTanak_計算(3, -1, -1, 3, strCode, decB_tanka, intB_tanka_Keta, decK_tanka, intK_tanka_Keta)
			End If
		Catch ex As Exception
			myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
			myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
			System.Windows.MessageBox.Show("HacyusyabetuTanakの計算に失敗しました " & vbCrLf & ex.Message)
			Return 0
		End Try
	End Function
	''' <summary>
	''' If either price is 0 the other is returned untouched, with no truncation. Otherwise the
	''' average (B+K)/2 is truncated by HasuSyori at a digit count chosen by the branches in order.
	''' A negative digit argument switches its branch off.
	''' </summary>
	Private Function HacyusyabetuTanak_計算(int賃料有効桁 As Integer, int損料有効桁 As Integer, int労務有効桁 As Integer, intその他最小有効桁 As Integer, strCode As String, decB_tanka As Decimal, intB_tanka_Keta As Integer, decK_tanka As Decimal, intK_tanka_Keta As Integer) As Decimal
		Try
			Dim srmath As New SkClasses.Common.SkStringMath.SkStringMath
			Dim intKeta As Integer = 0
			If decB_tanka = 0 Then
				Return decK_tanka
			ElseIf decK_tanka = 0 Then
				Return decB_tanka
			ElseIf int賃料有効桁 >= 0 AndAlso LCase(strCode.Substring(3, 4)) = LCase("D0MZ") Then	   '宮島船賃
				Return CDec(srmath.HasuSyori("", "切り捨て", int賃料有効桁, (decB_tanka + decK_tanka) / 2))
			ElseIf int損料有効桁 >= 0 AndAlso LCase(strCode.Substring(3, 4)) = LCase("H") Then    'H*
				Return CDec(srmath.HasuSyori("", "切り捨て", int損料有効桁, (decB_tanka + decK_tanka) / 2))
			ElseIf int労務有効桁 >= 0 AndAlso LCase(strCode.Substring(3, 4)) = LCase("D081") Then	 'D081
				Return CDec(srmath.HasuSyori("", "切り捨て", int労務有効桁, (decB_tanka + decK_tanka) / 2))
			ElseIf intB_tanka_Keta <= intその他最小有効桁 And intK_tanka_Keta <= intその他最小有効桁 Then
				Return CDec(srmath.HasuSyori("", "切り捨て", intその他最小有効桁, (decB_tanka + decK_tanka) / 2))
			Else
				If intB_tanka_Keta > intK_tanka_Keta Then
					intKeta = intB_tanka_Keta
				Else
					intKeta = intK_tanka_Keta
				End If
				Return CDec(srmath.HasuSyori("", "切り捨て", intKeta, (decB_tanka + decK_tanka) / 2))
			End If
		Catch ex As Exception
			myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
			myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
			System.Windows.MessageBox.Show("HacyusyabetuTanak_標準 に失敗しました " & vbCrLf & ex.Message)
			Return 0
		End Try
	End Function
	''' <summary>
	''' Adds an optional second step. After the normal result, a true flag truncates it again with
	''' HasuSyori at 0 places.
	''' </summary>
	Private Function HacyusyabetuTanak_計算(int賃料有効桁 As Integer, int損料有効桁 As Integer, int労務有効桁 As Integer, intその他最小有効桁 As Integer, strCode As String, decB_tanka As Decimal, intB_tanka_Keta As Integer, decK_tanka As Decimal, intK_tanka_Keta As Integer, bln小数位切り捨て As Boolean) As Decimal
		Dim decRet As Decimal = HacyusyabetuTanak_計算(int賃料有効桁, int損料有効桁, int労務有効桁, intその他最小有効桁, strCode, decB_tanka, intB_tanka_Keta, decK_tanka, intK_tanka_Keta)
		' The existing comment ties this extra truncation to estimates that must also account for
		' the decimal places of construction days.
		If bln小数位切り捨て Then		'	見積　施工日数の小数位も加味するため
			Dim srmath As New SkClasses.Common.SkStringMath.SkStringMath
			Return CDec(srmath.HasuSyori("切り捨て", 0, decRet))
		End If
		Return decRet
	End Function
	''' <summary>
	''' Ignores int賃料有効桁 and strCode. It always truncates the average at the larger of the two digit
	''' counts, with no minimum. For example, counts 3 and 4 use 4.
	''' </summary>
	Private Function HacyusyabetuTanak_広島市(int賃料有効桁 As Integer, strCode As String, decB_tanka As Decimal, intB_tanka_Keta As Integer, decK_tanka As Decimal, intK_tanka_Keta As Integer) As Decimal
		Try
			Dim srmath As New SkClasses.Common.SkStringMath.SkStringMath
			Dim intKeta As Integer = 0
			If decB_tanka = 0 Then
				Return decK_tanka
			ElseIf decK_tanka = 0 Then
				Return decB_tanka
			Else
				If intB_tanka_Keta > intK_tanka_Keta Then
					intKeta = intB_tanka_Keta
				Else
					intKeta = intK_tanka_Keta
				End If
				Return CDec(srmath.HasuSyori("", "切り捨て", intKeta, (decB_tanka + decK_tanka) / 2))
			End If
		Catch ex As Exception
			myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
			myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
			System.Windows.MessageBox.Show("HacyusyabetuTanak_広島市 に失敗しました " & vbCrLf & ex.Message)
			Return 0
		End Try
	End Function
	''' <summary>
	''' Turns every special branch off (-1), so only the minimum-3 or larger-count rule applies,
	''' followed by the decimal truncation.
	''' </summary>
	Private Function HacyusyabetuTanak_佐賀県(strCode As String, decB_tanka As Decimal, intB_tanka_Keta As Integer, decK_tanka As Decimal, intK_tanka_Keta As Integer) As Decimal
		Return HacyusyabetuTanak_計算(-1, -1, -1, 3, strCode, decB_tanka, intB_tanka_Keta, decK_tanka, intK_tanka_Keta, True)
	End Function

	''' <summary>
	''' Both sides are passed through LCase, so matching ignores case. The keys K1–K10, R1–R10 and
	''' Z1–Z10 are each covered, but S only as S1–S3.
	''' </summary>
	Private Function getJyoken_Property(strFikedName As String, recJyoken As H2Classes.Model.JyokenClass) As String
		Try
			Select Case LCase(strFikedName)
				Case LCase("_K1_SP_Code")
					Return recJyoken.K1_SP_code
				Case LCase("_K2_SP_Code")
					Return recJyoken.K2_SP_code
				Case LCase("_K3_SP_Code")
					Return recJyoken.K3_SP_code
				Case LCase("_K4_SP_Code")
					Return recJyoken.K4_SP_code
				Case LCase("_K5_SP_Code")
					Return recJyoken.K5_SP_code
				Case LCase("_K6_SP_Code")
					Return recJyoken.K6_SP_code
				Case LCase("_K7_SP_Code")
					Return recJyoken.K7_SP_code
				Case LCase("_K8_SP_Code")
					Return recJyoken.K8_SP_code
				Case LCase("_K9_SP_Code")
					Return recJyoken.K9_SP_code
				Case LCase("_K10_SP_Code")
					Return recJyoken.K10_SP_code
				Case LCase("_R1_SP_Code")
					Return recJyoken.R1_SP_code
				Case LCase("_R2_SP_Code")
					Return recJyoken.R2_SP_code
				Case LCase("_R3_SP_Code")
					Return recJyoken.R3_SP_code
				Case LCase("_R4_SP_Code")
					Return recJyoken.R4_SP_code
				Case LCase("_R5_SP_Code")
					Return recJyoken.R5_SP_code
				Case LCase("_R6_SP_Code")
					Return recJyoken.R6_SP_code
				Case LCase("_R7_SP_Code")
					Return recJyoken.R7_SP_code
				Case LCase("_R8_SP_Code")
					Return recJyoken.R8_SP_code
				Case LCase("_R9_SP_Code")
					Return recJyoken.R9_SP_code
				Case LCase("_R10_SP_Code")
					Return recJyoken.R10_SP_code
				Case LCase("_Z1_SP_Code")
					Return recJyoken.Z1_SP_code
				Case LCase("_Z2_SP_Code")
					Return recJyoken.Z2_SP_code
				Case LCase("_Z3_SP_Code")
					Return recJyoken.Z3_SP_code
				Case LCase("_Z4_SP_Code")
					Return recJyoken.Z4_SP_code
				Case LCase("_Z5_SP_Code")
					Return recJyoken.Z5_SP_code
				Case LCase("_Z6_SP_Code")
					Return recJyoken.Z6_SP_code
				Case LCase("_Z7_SP_Code")
					Return recJyoken.Z7_SP_code
				Case LCase("_Z8_SP_Code")
					Return recJyoken.Z8_SP_code
				Case LCase("_Z9_SP_Code")
					Return recJyoken.Z9_SP_code
				Case LCase("_Z10_SP_Code")
					Return recJyoken.Z10_SP_code
				Case LCase("_S1_SP_Code")
					Return recJyoken.S1_SP_code
				Case LCase("_S2_SP_Code")
					Return recJyoken.S2_SP_code
				Case LCase("_S3_SP_Code")
					Return recJyoken.S3_SP_code
				' Unknown names show the name in a message box and return "", which the substring
				' tests in TankaKeisan then turn into an exception.
				Case Else
					System.Windows.MessageBox.Show("プロパティー名が不正です⇒ " & strFikedName)
					Return ""
			End Select
		Catch ex As Exception
			myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
			myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
			Return ""
		End Try

	End Function

End Class
