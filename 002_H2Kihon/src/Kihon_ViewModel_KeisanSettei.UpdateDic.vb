' Translates the rows of _KeisanSettei_MeisaiCollection into entries of the caller's settings
' dictionary dic設定Prm, with one Update_Dic_* method per key layout. Each method walks the rows and
' picks a case by a category or ID column. Rounding rows go through Get端数丸め桁端数処理, which splits a
' setting into a rounding-digit string and a rounding-method string; a method that is not numeric
' is converted with KeywordHenkanToWord before it is stored. Decimal-rounding rows share the
' lazily loaded T400 list held in _lstT400端数処理有効桁, and a 諸雑費 digits row reads the 表題端数処理 value
' written earlier in the same pass, so row order matters. On an exception each method stores the
' message under "errormessage" and returns False, and entries already written stay in the
' dictionary.
Option Strict Off
Option Explicit On

Imports SkClasses.Common.String
Imports SkClasses.Common.SkStringMath
Imports System.ComponentModel
Imports H2Classes.Model
Imports H2Classes.ViewModel

Partial Public Class Kihon_ViewModel_KeisanSettei
	Implements INotifyPropertyChanged, IDisposable

	''' <summary>
	''' Returns the rounding digit and the rounding method for one row through the two ByRef
	''' strings, and returns False only when an exception occurs, in which case the outputs may be
	''' partly set. A blank 設定値 gives two empty strings, "計算式" passes the row's 条件式 as the method,
	''' and "処理しない" gives the method "数値". An alias known to _vm明細種類別端数処理 becomes the method; any
	''' other value is looked up in 端数処理List, and a value not found there also yields two empty
	''' strings.
	''' </summary>
	Private Function Get端数丸め桁端数処理(ByRef strHasuKeta As String, ByRef strHasusyori As String, rKeisansettei As Row_KeisanSettei_Meisai, 端数処理List As 端数処理ItemsWith有効桁And五捨五入) As Boolean
		Try
			If String.IsNullOrWhiteSpace(rKeisansettei.設定値) = True Then
				strHasuKeta = ""
				strHasusyori = ""
			ElseIf rKeisansettei.設定値 = "計算式" Then
				strHasuKeta = ""
				strHasusyori = rKeisansettei.条件式
			ElseIf rKeisansettei.設定値 = "処理しない" Then
				strHasuKeta = ""
				strHasusyori = "数値"
			Else
				' Aliases are checked before the list lookup, so a value that is both an alias and
				' a list key comes back as its alias expression.
				Dim strエイリアス関数計算式 As String = _vm明細種類別端数処理.Getエイリアス関数計算式(rKeisansettei.設定値)
				If strエイリアス関数計算式 = "" Then
					'通常の処理
					Dim intHasusyori As Integer
					If 端数処理List.ContainsKey(rKeisansettei.設定値) Then
						Dim tmp As 端数処理Parameter = 端数処理List(rKeisansettei.設定値)
						Dim strHasusyori_OldValue As String
						' The method is converted to its stored numeric code, and a failed
						' conversion or an unparsable code falls back to 0. The 1000 offset for
						' 端数処理後ゼロ自動位下げ is added only when parsing succeeds, so code "3" with the
						' flag set becomes 1003.
						If HasusyoriConvertToOldData("端数処理方法", tmp.端数処理方法, strHasusyori_OldValue) Then
							If Integer.TryParse(strHasusyori_OldValue, intHasusyori) = False Then
								intHasusyori = 0
							ElseIf tmp.端数処理後ゼロ自動位下げ Then
								intHasusyori = intHasusyori + 1000
							End If
						Else
							intHasusyori = 0
						End If

						' A digit up to 10000 is stored negated and a larger one is stored
						' unchanged, so 丸め桁 2 gives "-2" and 10001 gives "10001". The numbers
						' become strings implicitly under Option Strict Off.
						If tmp.端数処理丸め桁 > 10000 Then
							strHasuKeta = tmp.端数処理丸め桁
						Else
							strHasuKeta = -tmp.端数処理丸め桁
						End If
						strHasusyori = intHasusyori
					Else
						strHasuKeta = ""
						strHasusyori = ""
					End If
				Else
					strHasuKeta = ""
					strHasusyori = strエイリアス関数計算式
				End If
			End If
		Catch ex As Exception
			Return False
		End Try
		Return True
	End Function
	''' <summary>
	''' Writes rounding keys prefixed with 分類１ and, when present, 集計区分. Before doing so it refreshes
	''' the "Data" entry with the serialized calculation settings, filtered down to the special
	''' rounding part.
	''' </summary>
	Public Overridable Function Update_Dic_ForEH_MeisaiSyuruiBetsu(ByRef dic設定Prm As Dictionary(Of String, Object)) As Boolean
		Dim SkStringCnv As New SkClasses.Common.SkStringMath.SkStringData
		Dim sk As New SkClasses.Common.Dictionary
		Dim strRet端数処理 As String
		Dim strM035Data As String
		Dim strKey1 As String = ""
		Dim strKey2 As String = ""
		Dim strValue1 As String = ""
		Dim strValue2 As String = ""
		Dim intHasu As Integer
		Dim lds As New KeisanSettei_LoadAndSave
		Dim rkeisanSettei_Header As Row_KeisanSettei_Header
		Dim jsonData As String = ""
		Dim H2_hasusyoriCollection As New 端数処理ItemsWith有効桁And五捨五入
		Try

			' When a header is loaded, the current rows are attached to it and serialized. Only
			' the part kept by GetM035Only特殊端数設定のみ is stored as "Data".
			If (_Row_KeisanSettei_Header IsNot Nothing) Then
				rkeisanSettei_Header = _Row_KeisanSettei_Header   '2020/08/10
				_Row_KeisanSettei_Header.Row_KeisanSettei_Meisai1 = _KeisanSettei_MeisaiCollection.ToList '2020/08/10

				'2020/08/10
				If lds.Keisansetei_Hozon_Main(jsonData, _Row_KeisanSettei_Header) Then
					strM035Data = GetM035Only特殊端数設定のみ(jsonData)
					sk.ValueSet(dic設定Prm, "Data", strM035Data)
				End If
			End If

			' "Data" is then read back, possibly the value just written. An empty or unreadable
			' value starts from a new header; the current rows are attached again and the filtered
			' result overwrites "Data" whenever saving succeeds.
			jsonData = CStr(sk.ValueGet(dic設定Prm, "Data", ""))
			If String.IsNullOrEmpty(jsonData) Then
				rkeisanSettei_Header = New Row_KeisanSettei_Header
			ElseIf lds.Keisansetei_Read_Main(jsonData, rkeisanSettei_Header) = False Then
				rkeisanSettei_Header = New Row_KeisanSettei_Header
			End If
			rkeisanSettei_Header.Row_KeisanSettei_Meisai1 = _KeisanSettei_MeisaiCollection.ToList
			If lds.Keisansetei_Hozon_Main(jsonData, rkeisanSettei_Header) Then
				strM035Data = GetM035Only特殊端数設定のみ(jsonData)
				sk.ValueSet(dic設定Prm, "Data", strM035Data)
			End If

			' Dispatches on 分類２. Unit-price and quantity rows produce no entries in this method.
			For Each rKeisansettei As Row_KeisanSettei_Meisai In _KeisanSettei_MeisaiCollection
				Select Case rKeisansettei.分類２
					Case "明細_単価"
						Continue For
					Case "明細_金額"
						' Keys are built as 分類１, then 明細, then the optional 集計区分, then a suffix;
						' for example 分類１ "X" with a blank 集計区分 gives "X明細丸め桁" and "X明細端数処理".
						If String.IsNullOrWhiteSpace(rKeisansettei.集計区分) Then
							strKey1 = rKeisansettei.分類１ & "明細丸め桁"
							strKey2 = rKeisansettei.分類１ & "明細端数処理"
						Else
							strKey1 = rKeisansettei.分類１ & "明細" & rKeisansettei.集計区分 & "丸め桁"
							strKey2 = rKeisansettei.分類１ & "明細" & rKeisansettei.集計区分 & "端数処理"
						End If
						If Get端数丸め桁端数処理(strValue1, strValue2, rKeisansettei, H2_hasusyoriCollection) Then
							' A numeric result is stored here as an Integer, while the other two
							' methods store the string. A digit that is not numeric stores "", and
							' a method that is not numeric (an alias or formula) goes through
							' KeywordHenkanToWord.
							If Integer.TryParse(strValue1, intHasu) Then
								strRet端数処理 = SkStringCnv.PrmSet(strRet端数処理, strKey1 & "=" & intHasu)
								sk.ValueSet(dic設定Prm, strKey1, intHasu)
							Else
								strRet端数処理 = SkStringCnv.PrmSet(strRet端数処理, strKey1 & "=")
								sk.ValueSet(dic設定Prm, strKey1, "")
							End If

							If Integer.TryParse(strValue2, intHasu) Then
								strRet端数処理 = SkStringCnv.PrmSet(strRet端数処理, strKey2 & "=" & intHasu)
								sk.ValueSet(dic設定Prm, strKey2, intHasu)
							Else
								strValue2 = SkStringCnv.KeywordHenkanToWord(strValue2)
								strRet端数処理 = SkStringCnv.PrmSet(strRet端数処理, strKey2 & "=" & strValue2)
								sk.ValueSet(dic設定Prm, strKey2, strValue2)
							End If

						Else
							' If the helper threw, both keys are cleared rather than left holding
							' earlier values.
							strRet端数処理 = SkStringCnv.PrmSet(strRet端数処理, strKey1 & "=")
							strRet端数処理 = SkStringCnv.PrmSet(strRet端数処理, strKey2 & "=")
							sk.ValueSet(dic設定Prm, strKey1, "")
							sk.ValueSet(dic設定Prm, strKey2, "")
						End If

					Case "明細_数量"
						Continue For
					Case "表題_単位当たり"
						'項目一覧2020/07/29) 小数と諸雑費はT400マスターから選択する（2020/09/09）
						Select Case rKeisansettei.分類３
							Case "小数端数処理"
								' The T400 list is fetched once and cached in the field for later
								' rows and later calls.
								If _lstT400端数処理有効桁 Is Nothing Then _lstT400端数処理有効桁 = Get_端数処理選択リストFromT400()
								' When the conversion succeeds, the code is stored as an integer
								' string, with 0 used if it cannot be parsed. Otherwise the row is
								' read through Get端数明細種類別小数端数処理 and converted, and "" is stored if
								' that also fails.
								If HasusyoriConvertToOldData("明細種類別小数端数処理", rKeisansettei.設定値, strValue2, _lstT400端数処理有効桁) Then
									If Integer.TryParse(strValue2, intHasu) = False Then intHasu = 0
									strValue1 = intHasu.ToString
								Else
									strValue1 = ""
									If Get端数明細種類別小数端数処理(strValue1, rKeisansettei) Then
										strValue1 = SkStringCnv.KeywordHenkanToWord(strValue1)
									Else
										strValue1 = ""
									End If
									intHasu = 0
								End If
								If String.IsNullOrWhiteSpace(rKeisansettei.集計区分) Then
									strRet端数処理 = SkStringCnv.PrmSet(strRet端数処理, rKeisansettei.分類１ & "表題端数処理" & "=" & strValue1)
									sk.ValueSet(dic設定Prm, rKeisansettei.分類１ & "表題端数処理", strValue1)
								Else
									strRet端数処理 = SkStringCnv.PrmSet(strRet端数処理, rKeisansettei.分類１ & "表題" & rKeisansettei.集計区分 & "端数処理" & "=" & strValue1)
									sk.ValueSet(dic設定Prm, rKeisansettei.分類１ & "表題" & rKeisansettei.集計区分 & "端数処理", strValue1)
								End If
							Case "諸雑費有効桁"
								Dim strKeyHasuuKeta As String
								If String.IsNullOrWhiteSpace(rKeisansettei.集計区分) Then
									strKeyHasuuKeta = rKeisansettei.分類１ & "表題有効桁数"
								Else
									strKeyHasuuKeta = rKeisansettei.分類１ & "表題" & rKeisansettei.集計区分 & "有効桁数"
								End If
								' Only Nothing counts as absent here, not whitespace, and a
								' present value is stored trimmed. Digits are written only when
								' the matching 表題端数処理 entry already holds an integer, so the
								' 小数端数処理 row for the same 分類１/集計区分 must come earlier in the
								' collection. A formula or empty method clears the digits.
								If rKeisansettei.設定値 Is Nothing Then
									strRet端数処理 = SkStringCnv.PrmSet(strRet端数処理, strKeyHasuuKeta & "=")
									sk.ValueSet(dic設定Prm, strKeyHasuuKeta, "")
								Else
									Dim strKeyHasu As String
									If String.IsNullOrWhiteSpace(rKeisansettei.集計区分) Then
										strKeyHasu = CStr(sk.ValueGet(dic設定Prm, rKeisansettei.分類１ & "表題端数処理", ""))
									Else
										strKeyHasu = CStr(sk.ValueGet(dic設定Prm, rKeisansettei.分類１ & "表題" & rKeisansettei.集計区分 & "端数処理", ""))
									End If
									If Integer.TryParse(strKeyHasu, intHasu) = False Then
										strRet端数処理 = SkStringCnv.PrmSet(strRet端数処理, strKeyHasuuKeta & "=")
										sk.ValueSet(dic設定Prm, strKeyHasuuKeta, "")
									Else
										strRet端数処理 = SkStringCnv.PrmSet(strRet端数処理, strKeyHasuuKeta & "=" & rKeisansettei.設定値.Trim)
										sk.ValueSet(dic設定Prm, strKeyHasuuKeta, rKeisansettei.設定値.Trim)
									End If
								End If
						End Select

					Case "基礎単価・損料単価"
						If String.IsNullOrWhiteSpace(rKeisansettei.集計区分) Then
							strKey1 = rKeisansettei.分類１ & "基礎単価損料単価丸め桁"
							strKey2 = rKeisansettei.分類１ & "基礎単価損料単価端数処理"
						Else
							strKey1 = rKeisansettei.分類１ & "明細" & rKeisansettei.集計区分 & "基礎単価損料単価丸め桁"
							strKey2 = rKeisansettei.分類１ & "明細" & rKeisansettei.集計区分 & "基礎単価損料単価端数処理"
						End If
						' This category writes only strKey2. "計算式" stores the converted 条件式, and
						' any other value is stored as is.
						If rKeisansettei.設定値 = "計算式" Then
							If Get端数丸め桁端数処理(strValue1, strValue2, rKeisansettei, H2_hasusyoriCollection) Then
								strValue2 = SkStringCnv.KeywordHenkanToWord(strValue2)
								sk.ValueSet(dic設定Prm, strKey2, strValue2)
							Else
								sk.ValueSet(dic設定Prm, strKey2, "")
							End If
						Else
							sk.ValueSet(dic設定Prm, strKey2, rKeisansettei.設定値)
						End If
				End Select
			Next
		Catch ex As Exception
			sk.ValueSet(dic設定Prm, "errormessage", ex.Message)
			Return False
		End Try
		Return True
	End Function
	''' <summary>
	''' Holds the T400 rows for decimal rounding. It is Nothing until first needed and then shared
	''' by all three methods for the life of the instance.
	''' </summary>
	Dim _lstT400端数処理有効桁 As List(Of Row_T400)
	''' <summary>
	''' Flat-key variant of Update_Dic_ForEH_MeisaiSyuruiBetsu. It dispatches on 名称_ID, uses keys
	''' without the 分類１/集計区分 prefixes, and stores numeric values as strings.
	''' </summary>
	Public Overridable Function Update_Dic_明細_項目別(ByRef dic設定Prm As Dictionary(Of String, Object)) As Boolean
		Dim SkStringCnv As New SkClasses.Common.SkStringMath.SkStringData
		Dim strKey1 As String = ""
		Dim strKey2 As String = ""
		Dim sk As New SkClasses.Common.Dictionary

		Dim strValue1 As String = ""
		Dim strValue2 As String = ""
		Dim intHasu As Integer
		Dim st As String = ""
		Try
			For Each rKeisansettei As Row_KeisanSettei_Meisai In _KeisanSettei_MeisaiCollection
				Select Case rKeisansettei.名称_ID
					Case "明細_金額_端数処理"
						strKey1 = "明細丸め桁"
						strKey2 = "明細端数処理"
						' A fresh collection is built for each matching row and passed to the
						' helper for the lookup.
						Dim hasusyoriCollection As New 端数処理ItemsWith有効桁And五捨五入
						If Get端数丸め桁端数処理(strValue1, strValue2, rKeisansettei, hasusyoriCollection) Then
							If Integer.TryParse(strValue1, intHasu) Then
								sk.ValueSet(dic設定Prm, strKey1, strValue1)
							Else
								sk.ValueSet(dic設定Prm, strKey1, "")
							End If

							If Integer.TryParse(strValue2, intHasu) Then
								sk.ValueSet(dic設定Prm, strKey2, strValue2)
							Else
								strValue2 = SkStringCnv.KeywordHenkanToWord(strValue2)
								sk.ValueSet(dic設定Prm, strKey2, strValue2)
							End If

						Else
							sk.ValueSet(dic設定Prm, strKey1, "")
							sk.ValueSet(dic設定Prm, strKey2, "")
						End If

					Case "明細_数量_端数処理"
						strKey2 = "数量端数処理"
						sk.ValueSet(dic設定Prm, strKey2, rKeisansettei.設定値)

					Case "明細_単価_端数処理"
						strKey2 = "単価端数処理"
						st = rKeisansettei.設定値
						' Reverse lookup: stores the first key in the function list whose value
						' equals 設定値, or "" when none matches.
						Dim hasusyoriAliadList As Dictionary(Of String, String) = _vm明細種類別端数処理.Get端数処理関数一覧
						st = ""
						For Each data As KeyValuePair(Of String, String) In hasusyoriAliadList
							If data.Value = rKeisansettei.設定値 Then
								st = data.Key
								Exit For
							End If
						Next
						sk.ValueSet(dic設定Prm, strKey2, st)

					Case "表題_単位当たり_小数端数処理"
						strKey2 = "表題端数処理"
						If _lstT400端数処理有効桁 Is Nothing Then _lstT400端数処理有効桁 = Get_端数処理選択リストFromT400()
						If HasusyoriConvertToOldData("明細種類別小数端数処理", rKeisansettei.設定値, strValue2, _lstT400端数処理有効桁) Then
							If Integer.TryParse(strValue2, intHasu) = False Then intHasu = 0
							strValue1 = intHasu.ToString
						Else
							Dim rv As String = ""
							If Get端数明細種類別小数端数処理(rv, rKeisansettei) Then
								strValue1 = SkStringCnv.KeywordHenkanToWord(rv)
							Else
								strValue1 = ""
							End If
							intHasu = 0
						End If
						sk.ValueSet(dic設定Prm, strKey2, strValue1)

					Case "表題_単位当たり_諸雑費有効桁"
						' "表題有効桁数" depends on the "表題端数処理" value already written in this pass or
						' present beforehand. When that value is an integer, Get設定値ToInteger
						' supplies the stored digits.
						If String.IsNullOrWhiteSpace(rKeisansettei.設定値) Then
							sk.ValueSet(dic設定Prm, "表題有効桁数", "")
						Else
							Dim strKeyHasu As String = CStr(sk.ValueGet(dic設定Prm, "表題端数処理", ""))
							If Integer.TryParse(strKeyHasu, intHasu) = False Then
								sk.ValueSet(dic設定Prm, "表題有効桁数", "")
							Else
								sk.ValueSet(dic設定Prm, "表題有効桁数", rKeisansettei.Get設定値ToInteger.ToString)
							End If
						End If
				End Select
			Next
		Catch ex As Exception
			sk.ValueSet(dic設定Prm, "errormessage", ex.Message)
			Return False
		End Try
		Return True
	End Function
	''' <summary>
	''' Writes the same flat keys, adds the quantity-rate and unit-price-rate rounding keys, and
	''' adds the two 諸雑費 total flags and the title total rounding.
	''' </summary>
	Public Overridable Function Update_Dic_明細(ByRef dic設定Prm As Dictionary(Of String, Object)) As Boolean
		Dim SkStringCnv As New SkClasses.Common.SkStringMath.SkStringData
		Dim sk As New SkClasses.Common.Dictionary
		Dim strRet小数端数処理 As String
		Dim strKey1 As String = ""
		Dim strKey2 As String = ""
		Dim strValue1 As String = ""
		Dim strValue2 As String = ""
		Dim intHasu As Integer
		Dim H2_hasusyoriCollection As New 端数処理ItemsWith有効桁And五捨五入
		Try

			For Each rKeisansettei As Row_KeisanSettei_Meisai In _KeisanSettei_MeisaiCollection
				Select Case rKeisansettei.名称_ID
					Case "明細種類"
						Continue For

					' 明細_単価 and 明細_数量 IDs match here but leave through the inner Case Else, so
					' they write nothing.
					Case "明細_単価_端数処理", "明細_金額_端数処理", "数量率_端数処理", "単価率_端数処理", "明細_数量_端数処理"
						Select Case rKeisansettei.名称_ID
							Case "明細_金額_端数処理"
								strKey1 = "明細丸め桁"
								strKey2 = "明細端数処理"
							Case "数量率_端数処理"
								strKey1 = "数量率丸め桁"
								strKey2 = "数量率端数処理"
							Case "単価率_端数処理"
								strKey1 = "単価率丸め桁"
								strKey2 = "単価率端数処理"
							Case Else
								Continue For
						End Select
						' A numeric digit or method is stored as the original string. A
						' non-numeric digit becomes "", and a non-numeric method is converted by
						' KeywordHenkanToWord.
						If Get端数丸め桁端数処理(strValue1, strValue2, rKeisansettei, H2_hasusyoriCollection) Then
							If Integer.TryParse(strValue1, intHasu) Then
								sk.ValueSet(dic設定Prm, strKey1, strValue1)
							Else
								sk.ValueSet(dic設定Prm, strKey1, "")
							End If

							If Integer.TryParse(strValue2, intHasu) Then
								sk.ValueSet(dic設定Prm, strKey2, strValue2)
							Else
								strValue2 = SkStringCnv.KeywordHenkanToWord(strValue2)
								sk.ValueSet(dic設定Prm, strKey2, strValue2)
							End If

						Else
							sk.ValueSet(dic設定Prm, strKey1, "")
							sk.ValueSet(dic設定Prm, strKey2, "")
						End If

					Case "表題_単位当たり_小数端数処理"
						If _lstT400端数処理有効桁 Is Nothing Then _lstT400端数処理有効桁 = Get_端数処理選択リストFromT400()
						' Same fallback as the other decimal-rounding cases: the converted code,
						' or 0 if it cannot be parsed; otherwise the converted formula, or "".
						If HasusyoriConvertToOldData("明細種類別小数端数処理", rKeisansettei.設定値, strRet小数端数処理, _lstT400端数処理有効桁) Then
							If Integer.TryParse(strRet小数端数処理, intHasu) = False Then intHasu = 0
							strValue1 = intHasu.ToString
						Else
							Dim rv As String = ""
							If Get端数明細種類別小数端数処理(rv, rKeisansettei) Then
								strValue1 = SkStringCnv.KeywordHenkanToWord(rv)
							Else
								strValue1 = ""
							End If
							intHasu = 0
						End If
						sk.ValueSet(dic設定Prm, "表題端数処理", strValue1)

					Case "表題_単位当たり_諸雑費有効桁"
						If String.IsNullOrWhiteSpace(rKeisansettei.設定値) Then
							sk.ValueSet(dic設定Prm, "表題有効桁数", "")
						Else
							Dim strKeyHasu As String = CStr(sk.ValueGet(dic設定Prm, "表題端数処理", ""))
							If Integer.TryParse(strKeyHasu, intHasu) = False Then
								sk.ValueSet(dic設定Prm, "表題有効桁数", "")
							Else
								sk.ValueSet(dic設定Prm, "表題有効桁数", rKeisansettei.Get設定値ToInteger.ToString)
							End If
						End If

					' Flag encoding: a blank value stores "", a Get設定値ToVB6Boolean result of 1
					' stores "1", and any other result stores "0".
					Case "諸雑費行までの合計額"
						If String.IsNullOrWhiteSpace(rKeisansettei.設定値) Then
							sk.ValueSet(dic設定Prm, "諸雑費行までの合計額", "")
						Else
							If rKeisansettei.Get設定値ToVB6Boolean = 1 Then
								sk.ValueSet(dic設定Prm, "諸雑費行までの合計額", "1")
							Else
								sk.ValueSet(dic設定Prm, "諸雑費行までの合計額", "0")
							End If
						End If

					' Same three-way encoding as the previous flag, under its own key.
					Case "諸雑費行「率または端数処理」までの合計額"
						If String.IsNullOrWhiteSpace(rKeisansettei.設定値) Then
							sk.ValueSet(dic設定Prm, "諸雑費行「率または端数処理」までの合計額", "")
						Else
							If rKeisansettei.Get設定値ToVB6Boolean = 1 Then
								sk.ValueSet(dic設定Prm, "諸雑費行「率または端数処理」までの合計額", "1")
							Else
								sk.ValueSet(dic設定Prm, "諸雑費行「率または端数処理」までの合計額", "0")
							End If
						End If

					' The title total rounding setting is copied without conversion.
					Case "表題_合計金額_端数処理"
						sk.ValueSet(dic設定Prm, "表題_合計金額_端数処理", rKeisansettei.設定値)
				End Select
			Next
		Catch ex As Exception
			' Entries written before the exception remain in the dictionary next to the error
			' message.
			sk.ValueSet(dic設定Prm, "errormessage", ex.Message)
			Return False
		End Try
		Return True
	End Function
End Class
