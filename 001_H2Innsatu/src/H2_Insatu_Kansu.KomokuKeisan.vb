Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2Classes.Win.SKPDFViewer
Imports SkClasses.Win.SkGcSpread
Imports H2.Kihon
Imports skclasses.WPF.Gakusyu

Partial Public Class H2_Insatu_Kansu

	''' <summary>
	''' Computes the printed text for one template item from its formula keyword. strAtai
	''' receives the text to print, and some branches also set or clear strValue. strRecValue
	''' holds the row parameters read through skdata.PrmGet. The checks run in order: level
	''' names, detail kinds, constants, the coefficient prefix, then exact keywords.
	''' </summary>
	Friend Function SyuturyokuKomokuKeisan(str項目計算式キーワード As String, lstU000_U040_Waku_1 As List(Of H2Classes.Model.Row_U000_U040), lstU000_U040_Waku_2 As List(Of H2Classes.Model.Row_U000_U040), recU000_U040_Waku_1 As H2Classes.Model.Row_U000_U040, recU000_U040_Waku_2 As H2Classes.Model.Row_U000_U040, lstHyomatuProperty As List(Of HyomatuProperty), recTemplateProperty As TemplateProperty, RecTemplateKomokuProperty As TemplateKomokuProperty, ByRef strValue As String, ByRef strAtai As String, strRecValue As String) As Boolean
		' Every step from the placeholder set-up to the final Return sits inside this Try. An
		' exception from a helper, from skdata.PrmGet, from a conversion, from an index into a
		' split array or from a dictionary read therefore leaves through the Catch at the end, and
		' that is the only way this function returns False.
		Try
			' When both records are Nothing, both are replaced by this one instance. A helper
			' that writes to one record therefore also changes the other.
			Dim recEmpty As New H2Classes.Model.Row_U000_U040
			' The second record stays Nothing when this item's 項目計算式 contains "空白は0固定". The
			' test reads the template item, not the keyword argument. Leaving it Nothing is
			' the only difference between the "_空白は0固定" cases below and their plain twins,
			' which make the same call.
			If recU000_U040_Waku_2 Is Nothing AndAlso Not RecTemplateKomokuProperty.項目計算式.Contains("空白は0固定") Then
				' Assigning to the parameter only replaces the local reference. The records are
				' passed ByVal, so the caller's own variables still hold Nothing after this
				' function returns, and only the helpers called below see the placeholder.
				recU000_U040_Waku_2 = recEmpty
				' The placeholder's 区分 is set to an empty string so that a helper reading
				' U040_A006_区分 from a missing record gets "" rather than whatever value a freshly
				' constructed Row_U000_U040 starts with.
				recU000_U040_Waku_2.U040_A006_区分 = ""
			End If
			' The first record is always replaced when Nothing, whatever the formula says.
			If recU000_U040_Waku_1 Is Nothing Then
				' This check runs after the second-record check. A call with both records Nothing
				' and a formula containing "空白は0固定" therefore reaches the helpers with a
				' placeholder first record and a Nothing second record, so those helpers must
				' accept Nothing in the second position.
				recU000_U040_Waku_1 = recEmpty
				recU000_U040_Waku_1.U040_A006_区分 = ""
			End If

			' Both paths of the level-name block overwrite this before use, so the zero is only an
			' initial value and never selects a name by itself.
			Dim intLevel As Integer = 0
			' This stays False until the 表題 parameter is read further down. The level-name and
			' detail-kind branches return before that read, so they never see this flag.
			Dim bln表題 As Boolean
			Dim strKey As String
			Dim strLevelKey As String
			Dim strLevelNames As String

			'レベル名称
			If LCase(StrConv(str項目計算式キーワード, VbStrConv.Wide)).Contains(LCase(StrConv("標準_レベル名称", VbStrConv.Wide))) Then
				' Both the keyword and the key are widened and lower-cased before the Replace
				' below. For example, "標準_レベル名称3" becomes "標準＿レベル名称３" and the key becomes
				' "標準＿レベル名称", so the Replace strips the key whatever width or case the template
				' used and leaves "３" as the suffix to test.
				strKey = LCase(StrConv(str項目計算式キーワード, VbStrConv.Wide))
				' The key gets the same conversion as the keyword. Without it, the Replace below
				' would miss a template written in a different width, and the leftover text would
				' never pass the numeric test.
				strLevelKey = LCase(StrConv("標準_レベル名称", VbStrConv.Wide))
				' A suffix after the key text selects the level directly. Otherwise the
				' record's 階層の深さ minus one is used as a zero-based index, e.g. depth 3 gives
				' index 2, the third name.
				If IsNumeric(Replace(strKey, strLevelKey, "")) Then
					' A suffix is used as the index as it stands, with no minus one. Suffix 0
					' picks the first name and suffix 1 the second, whereas the depth path below
					' maps depth 1 to the first name.
					intLevel = CInt(Replace(strKey, strLevelKey, ""))
				Else
					' An empty or non-numeric 階層の深さ makes CInt throw, which ends in the Catch
					' and returns False.
					intLevel = CInt(skdata.PrmGet(strRecValue, "階層の深さ")) - 1
				End If
				' The parameter is read once here for the split. The fallback branch reads the
				' same parameter again and prints it raw.
				strLevelNames = skdata.PrmGet(strRecValue, "レベル名称")
				' Names are separated by the literal "[レベル名称]". "A[レベル名称]B[レベル名称]C" splits
				' into three parts, so indexes 0 to 2 print a name and index 3 or above takes
				' this fallback.
				If Split(strLevelNames, "[レベル名称]").Count <= intLevel Then
					' Past the last name, the whole unsplit レベル名称 parameter is printed only
					' when the trimmed 補正レベル equals the requested level. Otherwise both
					' outputs are cleared.
					If Trim(skdata.PrmGet(strRecValue, "補正レベル")) = Trim(intLevel.ToString()) Then
						' For example, with レベル名称 "A[レベル名称]B", level 2 and 補正レベル "2", the full
						' text "A[レベル名称]B" is printed with its separator, because no split is
						' applied on this path.
						strAtai = skdata.PrmGet(strRecValue, "レベル名称")
					Else
						strAtai = ""
						strValue = ""
					End If
				Else
					' strValue is left as the caller passed it on this path.
					strAtai = Split(strLevelNames, "[レベル名称]")(intLevel)
				End If
				' Every level-name request returns True, even when the printed name is blank.
				Return True
			End If

			'明細種類
			If str項目計算式キーワード.Contains("標準_明細種類_") Then
				' Each entry has the form "code[:]name", and entries are separated by
				' "[明細種類]".
				Dim ary明細種類 As String() = Split(New H2Classes.ViewModel.パラメータセンタ.ViewModel_直工機能設定().get明細種類(skdata.PrmGet(strRecValue, "明細種類"), _dic定数), "[明細種類]")
				' Unlike the other branches, the Contains test above and the comparison below both
				' use the keyword as written, without width or case conversion, so a half-width
				' and a full-width spelling of the same code do not match. Entries are checked in
				' the order get明細種類 returns them, and the first match returns at once, so when two
				' entries share a code only the earlier name is printed.
				For Each str明細種類 As String In ary明細種類
					' Count > 1 skips entries without "[:]" so that index 1 exists. After
					' trimming, the keyword must equal "標準_明細種類_" + code + "名". For example,
					' entry "3[:]材料" answers "標準_明細種類_3名" with "材料".
					If Split(str明細種類, "[:]").Count > 1 AndAlso str項目計算式キーワード.Trim() = ("標準_明細種類_" + Split(str明細種類, "[:]")(0) + "名").Trim() Then
						' Only the text between the first and the second "[:]" is taken. For
						' example, the entry "3[:]材料[:]補足" prints "材料" and ignores the rest.
						strAtai = Split(str明細種類, "[:]")(1)
						' strValue is cleared on a match, so only strAtai carries the detail-kind
						' name back to the caller.
						strValue = ""
						Return True
					End If
				Next
				' When no entry matches, the item prints blank and still counts as success.
				strAtai = ""
				strValue = ""
				' A keyword that contains "標準_明細種類_" always ends here or in the match above, so
				' such a keyword never reaches the constant, coefficient or Select Case handling
				' below, even if it also contains "定数_".
				Return True
			End If

			' Only the exact text "True" sets the flag; "true" or "1" leave it False. It is
			' read here because the two branches above never use it.
			If skdata.PrmGet(strRecValue, "表題") = "True" Then
				bln表題 = True
			Else
				' Because the comparison is case-sensitive and exact, an empty 表題 parameter also
				' gives False here.
				bln表題 = False
			End If

			'定数
			If LCase(StrConv(str項目計算式キーワード, VbStrConv.Wide)).Contains(LCase(StrConv("定数_", VbStrConv.Wide))) Then
				' The original keyword is passed, not its converted form, so 定数 sees the
				' template's own width and case. The test above is a Contains, so "定数_" anywhere
				' in the keyword routes here, ahead of the coefficient prefix and every Select
				' Case label.
				strAtai = 定数(str項目計算式キーワード)
				' The result of 定数 is not checked, so this branch returns True whatever text it
				' produced.
				Return True
			End If

			' This is assigned and read only inside the coefficient branch below.
			Dim str係数 As String
			' This is matched by prefix before the Select because the coefficient is part of
			' the keyword. The coefficient is the text after the last underscore, e.g.
			' "標準_明細被集対象[1][2]_係数付き_枠_1.05" gives "1.05", so a coefficient cannot itself
			' contain an underscore.
			If LCase(StrConv(str項目計算式キーワード, VbStrConv.Wide)).StartsWith(LCase(StrConv("標準_明細被集対象[1][2]_係数付き_枠_", VbStrConv.Wide))) Then
				' The substring is taken from the original keyword, although the prefix test used
				' converted forms. A keyword ending in an underscore makes LastIndexOf find that
				' last character, so the coefficient passed on is the empty string.
				str係数 = str項目計算式キーワード.Substring(str項目計算式キーワード.LastIndexOf("_") + 1)
				' A successful coefficient calculation returns at once and skips the Select
				' below.
				If 項目計算_標準_明細被集対象12_係数付き_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, recTemplateProperty, str係数, strAtai) Then
					' Only strAtai is passed to this helper, so strValue keeps the caller's value
					' on the coefficient path.
					Return True
				End If
				' After the message, the function returns True, as the cases below do after a
				' helper failure, so the Select Case is skipped.
				System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
				Return True
			End If

			' Each label goes through the same width and case conversion as the keyword, so
			' the match ignores width and case. Keywords taken by the branches above never
			' reach this point.
			Select Case LCase(StrConv(str項目計算式キーワード, VbStrConv.Wide))
				'表題
				Case LCase(StrConv("標準_表題コード_枠", VbStrConv.Wide))
					' This pattern repeats in the cases below: a helper returning False only
					' shows the keyword to the user, and the function still returns True
					' afterwards.
					If Not 項目計算_標準_表題コード_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						' WPF MessageBox.Show blocks until the user closes it. Each failing item
						' therefore pauses processing with its own box before the function goes on
						' to return True.
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表題名称_枠", VbStrConv.Wide))
					' The 表題 code and name helpers receive only the two records and the two output
					' strings, so their output depends on the records alone and not on the
					' template or the row parameters.
					If Not 項目計算_標準_表題名称_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表題名称規格_枠", VbStrConv.Wide))
					' Unlike the plain name case above, this helper also receives the template and
					' strRecValue, so template settings and row parameters can reach the printed
					' name-with-spec. The template comes first in its argument list, before the
					' records.
					If Not 項目計算_標準_表題名称規格_枠(recTemplateProperty, recU000_U040_Waku_1, recU000_U040_Waku_2, strRecValue, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表題名称_労務補正付き", VbStrConv.Wide))
					' This helper takes the same four arguments as the plain 表題 name helper. Only
					' the keyword suffix selects the labour-correction version.
					If Not 項目計算_標準_表題名称_労務補正付き(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表題規格_枠", VbStrConv.Wide))
					If Not 項目計算_標準_表題規格_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表題算定数量_枠1_枠2", VbStrConv.Wide))
					' The template item is passed as the last argument, after the outputs. The
					' plain 表題 name and code helpers above do not receive it.
					If Not 項目計算_標準_表題算定数量_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表題単位当り金額_枠1_枠2", VbStrConv.Wide))
					' The 表題 unit-amount and total keywords reuse the 表末 helpers. The Boolean
					' is True for the "_枠1_枠2" form and False for the bare one.
					If Not 項目計算_標準_表末単位当り金額_枠1_枠2(lstHyomatuProperty, strAtai, recU000_U040_Waku_1, recU000_U040_Waku_2, True, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表題単位当り金額", VbStrConv.Wide))
					' This is the same helper with the same arguments as the 表末単位当り金額 case further
					' down, so the bare 表題 and 表末 unit-amount keywords print the same value for
					' the same inputs. strValue is not passed and keeps the caller's value.
					If Not 項目計算_標準_表末単位当り金額_枠1_枠2(lstHyomatuProperty, strAtai, recU000_U040_Waku_1, recU000_U040_Waku_2, False, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表題合計金額_枠1_枠2", VbStrConv.Wide))
					' This call is identical to the 表末合計金額_枠1_枠2 case near the end of the Select.
					' Neither call receives strValue.
					If Not 項目計算_標準_表末合計金額_枠1_枠2(lstHyomatuProperty, strAtai, recU000_U040_Waku_1, recU000_U040_Waku_2, True, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表題合計金額", VbStrConv.Wide))
					If Not 項目計算_標準_表末合計金額_枠1_枠2(lstHyomatuProperty, strAtai, recU000_U040_Waku_1, recU000_U040_Waku_2, False, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表題歩掛年月_枠", VbStrConv.Wide))
					' The 表題 and 明細 歩掛年月 helpers take the same arguments in the same order,
					' including the template item as the last argument.
					If Not 項目計算_標準_表題歩掛年月_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表題資料ページ_枠", VbStrConv.Wide))
					' The 資料ページ helper for 表題 takes only the records and outputs, like the three
					' 明細 資料ページ variants further down.
					If Not 項目計算_標準_表題資料ページ_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表題ページ", VbStrConv.Wide))
					' The page counters come from 印刷変数_ functions and are turned into text with
					' CStr. No result is checked on these print-variable cases, so they never show
					' the error message, and strValue is left untouched.
					strAtai = CStr(印刷変数_page())
				Case LCase(StrConv("標準_表題ページ_ハイフン", VbStrConv.Wide))
					' These literal pieces let a template build a page label, such as "(" page
					' "-" in-table page ")", from separate items.
					strAtai = "-"
				Case LCase(StrConv("標準_括弧閉じ", VbStrConv.Wide))
					strAtai = ")"
				Case LCase(StrConv("標準_括弧開始", VbStrConv.Wide))
					strAtai = "("
				Case LCase(StrConv("標準_表題表内ページ", VbStrConv.Wide))
					' The in-table page comes from 印刷変数_Hpage, while the plain page case above
					' uses 印刷変数_page. A template that combines the two needs both items.
					strAtai = CStr(印刷変数_Hpage())
				Case LCase(StrConv("標準_設計番号", VbStrConv.Wide))
					strAtai = CStr(印刷変数_設計番号())
				Case LCase(StrConv("標準_工事内ページ", VbStrConv.Wide))
					' The design number and the page within the whole project are read from their
					' own print-variable functions and do not depend on either record.
					strAtai = CStr(印刷変数_工事内ページ())
				Case LCase(StrConv("標準_表題SP機械構成比_枠", VbStrConv.Wide))
					' The four SP composition-ratio helpers for 表題 share one argument shape, the
					' records followed by strValue and strAtai. Only the 標準単価 variant below also
					' takes the template item.
					If Not 項目計算_標準_表題SP機械構成比_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表題SP労務構成比_枠", VbStrConv.Wide))
					If Not 項目計算_標準_表題SP労務構成比_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表題SP材料構成比_枠", VbStrConv.Wide))
					If Not 項目計算_標準_表題SP材料構成比_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表題SP市場単価構成比_枠", VbStrConv.Wide))
					If Not 項目計算_標準_表題SP市場単価構成比_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表題SP標準単価_枠", VbStrConv.Wide))
					If Not 項目計算_標準_表題SP標準単価_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_グループ金額合計", VbStrConv.Wide))
					' This helper receives neither record. The group total is built from
					' strRecValue and the template item only, so the placeholder records set up at
					' the top play no part here.
					If Not 項目計算_標準_グループ金額合計(strAtai, strRecValue, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If

				'明細
				Case LCase(StrConv("標準_明細被集計パーセント_枠", VbStrConv.Wide))
					' The percent helper gets lstHyomatuProperty alongside the records and writes
					' only strAtai. strValue is not passed and stays as the caller gave it.
					If Not 項目計算_標準_明細被集計パーセント_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, lstHyomatuProperty, strAtai, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				' The conversion makes Latin letters match regardless of case and width. For
				' example, a template keyword "標準_明細被集対象AB_枠" also lands here, because both sides
				' widen and lower-case to the same text.
				Case LCase(StrConv("標準_明細被集対象ab_枠", VbStrConv.Wide))
					If Not 項目計算_標準_明細被集対象ab_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, recTemplateProperty, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細被集対象ab_枠_官庁", VbStrConv.Wide))
					' The 官庁 variant takes the same four arguments as the plain ab helper: the
					' records, the template and strAtai, with no strValue.
					If Not 項目計算_標準_明細被集対象ab_枠_官庁(recU000_U040_Waku_1, recU000_U040_Waku_2, recTemplateProperty, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細被集対象[1][2]_枠", VbStrConv.Wide))
					' The argument list matches the coefficient helper except for the missing
					' coefficient. The two keywords differ by "_係数付き", and a keyword with that
					' prefix never reaches this Select.
					If Not 項目計算_標準_明細被集対象12_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, recTemplateProperty, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細行番号", VbStrConv.Wide))
					' The line number comes from 印刷変数_H_Line through CStr and does not depend on
					' the records or the row parameters.
					strAtai = CStr(印刷変数_H_Line())
				Case LCase(StrConv("標準_明細ページ通し行番号", VbStrConv.Wide))
					' The through line number is read from the shared constants dictionary by
					' key, not from a print-variable function.
					strAtai = CStr(_dic定数("ページ通し行番号"))
				Case LCase(StrConv("標準_明細歩掛年月_枠", VbStrConv.Wide))
					If Not 項目計算_標準_明細歩掛年月_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細コード_枠", VbStrConv.Wide))
					' The 明細 code helper takes only the records and outputs, so template settings
					' cannot change the code printed through this keyword.
					If Not 項目計算_標準_明細コード_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細区分_枠", VbStrConv.Wide))
					If Not 項目計算_標準_明細区分_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細付替コード", VbStrConv.Wide))
					If Not 項目計算_標準_明細付替コード(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細コード官庁用_枠", VbStrConv.Wide))
					If Not 項目計算_標準_明細コード官庁用_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細名称_枠", VbStrConv.Wide))
					' The plain 明細 name helper takes the same arguments as the 官庁 and 交通誘導警備員 name
					' variants below. Only the keyword selects the variant.
					If Not 項目計算_標準_明細名称_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細名称_枠_交通誘導警備員は空白", VbStrConv.Wide))
					' The 交通誘導警備員 variants of name, quantity, unit price and unit each have a
					' helper of their own. The 空白は0固定 variants, by contrast, reuse the plain
					' helpers.
					If Not 項目計算_標準_明細名称_枠_交通誘導警備員は空白(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細名称_労務補正付き", VbStrConv.Wide))
					If Not 項目計算_標準_明細名称_労務補正付き(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細名称規格_枠", VbStrConv.Wide))
					' The 明細 and 表題 spec-name helpers take the same six arguments in the same
					' order: the template first, then the records and strRecValue before the
					' outputs.
					If Not 項目計算_標準_明細名称規格_枠(recTemplateProperty, recU000_U040_Waku_1, recU000_U040_Waku_2, strRecValue, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細名称官庁用_枠", VbStrConv.Wide))
					If Not 項目計算_標準_明細名称官庁用_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細メモ_枠", VbStrConv.Wide))
					If Not 項目計算_標準_明細メモ_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細規格_枠", VbStrConv.Wide))
					' The spec helpers for 明細, with and without 官庁用, take only the records and
					' outputs.
					If Not 項目計算_標準_明細規格_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細規格官庁用_枠", VbStrConv.Wide))
					If Not 項目計算_標準_明細規格官庁用_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If

				'金額
				Case LCase(StrConv("標準_明細金額_枠1_枠2", VbStrConv.Wide))
					' The Boolean follows the same convention: True for the "_枠1_枠2" keyword,
					' False for the bare one. The 表題 flag read above is passed along.
					If Not 項目計算_標準_明細金額_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, recTemplateProperty, True, bln表題, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細金額", VbStrConv.Wide))
					' False selects the bare form. This exact call is repeated for the 空白は0固定 and
					' 表末明細金額 keywords.
					If Not 項目計算_標準_明細金額_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, recTemplateProperty, False, bln表題, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				' This is the same call as 標準_明細金額. The "0固定" behaviour comes only from the
				' second record being left Nothing at the top of the function.
				Case LCase(StrConv("標準_明細金額_空白は0固定", VbStrConv.Wide))
					If Not 項目計算_標準_明細金額_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, recTemplateProperty, False, bln表題, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細金額_枠1_枠2_空白は0固定", VbStrConv.Wide))
					If Not 項目計算_標準_明細金額_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, recTemplateProperty, True, bln表題, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細金額_スクラップ費0円_枠1_枠2", VbStrConv.Wide))
					' For the スクラップ費0円 form, the Boolean comes before the template, the reverse of
					' the plain amount helper, and no bln表題 is passed.
					If Not 項目計算_標準_明細金額_スクラップ費0円_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, True, recTemplateProperty, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細金額_マイナス▲_枠1_枠2", VbStrConv.Wide))
					' The マイナス▲ amount helper takes no Boolean flag. This function applies no ▲
					' replacement of its own for this keyword, unlike the 表末 マイナス▲ cases further
					' down.
					If Not 項目計算_標準_明細金額_マイナス三角_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, recTemplateProperty, bln表題, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細金額_処分費超過額_枠1_枠2", VbStrConv.Wide))
					' The 処分費超過額 helper gets the template and item but neither a flag nor bln表題.
					If Not 項目計算_標準_明細金額_処分費超過額_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, recTemplateProperty, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("広島市上水_明細金額_枠1_枠2", VbStrConv.Wide))
					' The 広島市上水 amount keyword uses a helper named after its own keyword, with the
					' same arguments as the 処分費超過額 helper.
					If Not 項目計算_広島市上水_明細金額_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, recTemplateProperty, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If

				'数量
				Case LCase(StrConv("標準_明細数量_枠1_枠2", VbStrConv.Wide))
					' Among all the cases here, only the plain quantity helper, the unit helper
					' and the parent-code helper receive the two record lists. Here the lists come
					' first, before the records.
					If Not 項目計算_標準_明細数量_枠1_枠2(lstU000_U040_Waku_1, lstU000_U040_Waku_2, recU000_U040_Waku_1, recU000_U040_Waku_2, recTemplateProperty, strValue, strAtai, True, bln表題, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細数量_枠1_枠2_交通誘導警備員は1固定", VbStrConv.Wide))
					' This variant is given the records and the template but not the lists. The
					' template comes before the outputs, as in the plain quantity helper.
					If Not 項目計算_標準_明細数量_枠1_枠2_交通誘導警備員は1固定(recU000_U040_Waku_1, recU000_U040_Waku_2, recTemplateProperty, strValue, strAtai, True, bln表題, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細数量_枠1_枠2_空白は0固定", VbStrConv.Wide))
					' This is the same call as the plain _枠1_枠2 quantity case. The difference
					' lies only in how the second record was set up at the top.
					If Not 項目計算_標準_明細数量_枠1_枠2(lstU000_U040_Waku_1, lstU000_U040_Waku_2, recU000_U040_Waku_1, recU000_U040_Waku_2, recTemplateProperty, strValue, strAtai, True, bln表題, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細数量", VbStrConv.Wide))
					' False selects the bare form. This keyword has no _枠1_枠2 suffix, and the same
					' call serves 標準_明細数量_空白は0固定 below.
					If Not 項目計算_標準_明細数量_枠1_枠2(lstU000_U040_Waku_1, lstU000_U040_Waku_2, recU000_U040_Waku_1, recU000_U040_Waku_2, recTemplateProperty, strValue, strAtai, False, bln表題, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細数量_交通誘導警備員は1固定", VbStrConv.Wide))
					If Not 項目計算_標準_明細数量_枠1_枠2_交通誘導警備員は1固定(recU000_U040_Waku_1, recU000_U040_Waku_2, recTemplateProperty, strValue, strAtai, False, bln表題, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細数量_空白は0固定", VbStrConv.Wide))
					If Not 項目計算_標準_明細数量_枠1_枠2(lstU000_U040_Waku_1, lstU000_U040_Waku_2, recU000_U040_Waku_1, recU000_U040_Waku_2, recTemplateProperty, strValue, strAtai, False, bln表題, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細数量率後", VbStrConv.Wide))
					' The 率後 and 率 quantity helpers are called only with False. No _枠1_枠2 keyword
					' for them is routed in this Select.
					If Not 項目計算_標準_明細数量率後_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, recTemplateProperty, strValue, strAtai, False, bln表題, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細数量率", VbStrConv.Wide))
					If Not 項目計算_標準_明細数量率_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, recTemplateProperty, strValue, strAtai, False, bln表題, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細数量_マイナス▲_枠1_枠2", VbStrConv.Wide))
					' This follows the shape of the マイナス▲ amount helper but puts the template
					' before the outputs, the same order as the other quantity helpers.
					If Not 項目計算_標準_明細数量_マイナス三角_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, recTemplateProperty, strValue, strAtai, bln表題, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If

				'単価
				Case LCase(StrConv("標準_明細単価_枠1_枠2", VbStrConv.Wide))
					' True selects the _枠1_枠2 form. The unit-price helper shares the argument
					' order of the amount helper, with the template after the outputs.
					If Not 項目計算_標準_明細単価_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, recTemplateProperty, True, bln表題, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細単価_枠1_枠2_交通誘導警備員は空白", VbStrConv.Wide))
					' The 交通誘導警備員 unit-price helper takes exactly the arguments of the plain
					' unit-price helper, and both the _枠1_枠2 and the bare keyword reach it.
					If Not 項目計算_標準_明細単価_枠1_枠2_交通誘導警備員は空白(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, recTemplateProperty, True, bln表題, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細単価", VbStrConv.Wide))
					If Not 項目計算_標準_明細単価_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, recTemplateProperty, False, bln表題, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細単価_空白は0固定", VbStrConv.Wide))
					If Not 項目計算_標準_明細単価_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, recTemplateProperty, False, bln表題, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細単価_枠1_枠2_空白は0固定", VbStrConv.Wide))
					If Not 項目計算_標準_明細単価_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, recTemplateProperty, True, bln表題, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細単価_交通誘導警備員は空白", VbStrConv.Wide))
					If Not 項目計算_標準_明細単価_枠1_枠2_交通誘導警備員は空白(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, recTemplateProperty, False, bln表題, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細単価率後_枠1_枠2", VbStrConv.Wide))
					' 単価率後 has both forms, True for the _枠1_枠2 keyword and False for the bare
					' keyword just below.
					If Not 項目計算_標準_明細単価率後_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, recTemplateProperty, True, bln表題, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細単価率後", VbStrConv.Wide))
					If Not 項目計算_標準_明細単価率後_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, recTemplateProperty, False, bln表題, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細単価率", VbStrConv.Wide))
					' This helper gets no bln表題, unlike 単価率後 above, so the 表題 parameter read
					' earlier does not reach it from here.
					If Not 項目計算_標準_明細単価率_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, recTemplateProperty, False, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細係数", VbStrConv.Wide))
					' 明細係数 is a plain keyword matched in the Select. It is separate from the
					' coefficient prefix handled before the Select and receives no coefficient
					' text.
					If Not 項目計算_標準_明細係数(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, recTemplateProperty, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細単価_マイナス▲_枠1_枠2", VbStrConv.Wide))
					If Not 項目計算_標準_明細単価_マイナス三角_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, recTemplateProperty, bln表題, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If

				'単位・備考
				Case LCase(StrConv("標準_明細単位_枠", VbStrConv.Wide))
					' The unit helper takes the lists first, then the records, the template and
					' the outputs, the same order as the plain quantity helper.
					If Not 項目計算_標準_明細単位_枠(lstU000_U040_Waku_1, lstU000_U040_Waku_2, recU000_U040_Waku_1, recU000_U040_Waku_2, recTemplateProperty, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細単位_枠_交通誘導警備員は式固定", VbStrConv.Wide))
					' The 式固定 unit variant is not given the lists, only the records, the template
					' and the outputs.
					If Not 項目計算_標準_明細単位_枠_交通誘導警備員は式固定(recU000_U040_Waku_1, recU000_U040_Waku_2, recTemplateProperty, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細備考_枠", VbStrConv.Wide))
					If Not 項目計算_標準_明細備考_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細備考", VbStrConv.Wide))
					' 備考 with and without the _枠 suffix go to different helpers that take the same
					' four arguments.
					If Not 項目計算_標準_明細備考(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細明細備考_枠", VbStrConv.Wide))
					' 明細明細備考 has a helper of its own, separate from the two 備考 helpers above, with
					' the same argument shape.
					If Not 項目計算_標準_明細明細備考_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細資料ページ_標単_枠", VbStrConv.Wide))
					If Not 項目計算_標準_明細資料ページ_標単_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細資料ページ_標基_枠", VbStrConv.Wide))
					If Not 項目計算_標準_明細資料ページ_標基_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細資料ページ_標単_標基_枠", VbStrConv.Wide))
					' The three 資料ページ keywords name 標単, 標基 or both, and each has its own helper
					' with the same four arguments.
					If Not 項目計算_標準_明細資料ページ_標単_標基_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_採用単価名_枠", VbStrConv.Wide))
					' The 採用単価名 helper gets lstHyomatuProperty in place of strValue, so only
					' strAtai is returned from this case.
					If Not 項目計算_標準_採用単価名_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, lstHyomatuProperty, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細オリジナルコード_枠", VbStrConv.Wide))
					If Not 項目計算_標準_明細オリジナルコード_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細親コード_枠", VbStrConv.Wide))
					' Here the records come before the lists, the reverse of the quantity and unit
					' helpers, and strRecValue is passed as well.
					If Not 項目計算_標準_明細親コード_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, lstU000_U040_Waku_1, lstU000_U040_Waku_2, strRecValue, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細予備_取り出し_枠", VbStrConv.Wide))
					' The field name's last "_" suffix is dropped before the lookup, e.g.
					' "ABC_2" becomes "ABC". A name with no underscore, or with one only at
					' position 0, is used whole.
					Dim strField As String = RecTemplateKomokuProperty.フィールド名
					Dim intPos As Integer = strField.LastIndexOf("_"c)
					If intPos > 0 Then
						strField = strField.Substring(0, intPos)
					End If
					' The trimmed field name takes the place of strValue in this call, so strValue
					' keeps the caller's value and only strAtai is written.
					If Not 項目計算_標準_明細予備_取り出し_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strField, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If

				'コード
				Case LCase(StrConv("標準_コード_内訳_枠", VbStrConv.Wide))
					' The code helpers in this group all share one four-argument shape, the
					' records and the two outputs. The keyword alone decides which helper builds
					' the code.
					If Not 項目計算_標準_コード_内訳_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_コード_標単_特単_機械_枠", VbStrConv.Wide))
					If Not 項目計算_標準_コード_標単_特単_機械_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_コード_内訳_標単_特単_機械_枠", VbStrConv.Wide))
					If Not 項目計算_標準_コード_内訳_標単_特単_機械_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_コード_内訳_特単_枠", VbStrConv.Wide))
					If Not 項目計算_標準_コード_内訳_特単_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_コード_標単_機械_枠", VbStrConv.Wide))
					If Not 項目計算_標準_コード_標単_機械_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_コード_内訳_標単_特単_標基_特基_機械_損料_枠", VbStrConv.Wide))
					If Not 項目計算_標準_コード_内訳_標単_特単_標基_特基_機械_損料_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_コード_標単_特単_標基_特基_機械_損料_枠", VbStrConv.Wide))
					If Not 項目計算_標準_コード_標単_特単_標基_特基_機械_損料_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_コード_内訳付替_標単オリジナル_特単付替_標基オリジナル_特基付替_損料オリジナル_枠", VbStrConv.Wide))
					If Not 項目計算_標準_コード_内訳付替_標単オリジナル_特単付替_標基オリジナル_特基付替_損料オリジナル_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_コード_内訳付替_標単オリジナル_特単付替_枠", VbStrConv.Wide))
					If Not 項目計算_標準_コード_内訳付替_標単オリジナル_特単付替_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_コード_特単付替_枠", VbStrConv.Wide))
					If Not 項目計算_標準_コード_特単付替_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_コード_内訳オリジナル_標単オリジナル_特単オリジナル_標基付替_特基付替_損料付替_枠", VbStrConv.Wide))
					If Not 項目計算_標準_コード_内訳オリジナル_標単オリジナル_特単オリジナル_標基付替_特基付替_損料付替_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_コード_内訳オリジナル_標単オリジナル_特単無_標基付替_特基付替_損料付替_枠", VbStrConv.Wide))
					If Not 項目計算_標準_コード_内訳オリジナル_標単オリジナル_特単無_標基付替_特基付替_損料付替_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("広島市上水_明細コード_枠", VbStrConv.Wide))
					' The 広島市上水 code keyword is served by 項目計算_quaradex_明細コード_枠, whose name
					' differs from its keyword, while the 広島市上水 amount keyword above uses a helper
					' named after itself.
					If Not 項目計算_quaradex_明細コード_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If

				'労務費・処分費
				Case LCase(StrConv("標準_労務費一括割増_昼1夜1_枠", VbStrConv.Wide))
					If Not 項目計算_標準_労務費一括割増_昼1夜1_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_労務費一括割増_枠", VbStrConv.Wide))
					' The 昼1夜1 and plain 一括割増 framed helpers take the same four arguments, and
					' 標準_明細労務費一括割増 below has a further helper of its own.
					If Not 項目計算_標準_労務費一括割増_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細管材費", VbStrConv.Wide))
					If Not 項目計算_標準_明細管材費(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細労務費一括割増", VbStrConv.Wide))
					If Not 項目計算_標準_明細労務費一括割増(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細処分費他", VbStrConv.Wide))
					If Not 項目計算_標準_明細処分費他(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細区分A006_枠", VbStrConv.Wide))
					' The A006 区分 helper reads from the records only. A missing record reaches it
					' as the placeholder whose 区分 was set to "" at the top.
					If Not 項目計算_標準_明細区分A006_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If

				'SP
				Case LCase(StrConv("標準_明細SP構成名_枠", VbStrConv.Wide))
					If Not 項目計算_標準_明細SP構成名_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細SP構成比_枠", VbStrConv.Wide))
					If Not 項目計算_標準_明細SP構成比_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細SP構成比_基準のみ_枠", VbStrConv.Wide))
					If Not 項目計算_標準_明細SP構成比_基準のみ_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細SP構成比_地区のみ_枠", VbStrConv.Wide))
					If Not 項目計算_標準_明細SP構成比_地区のみ_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細SP地区単価_枠", VbStrConv.Wide))
					' Of the SP detail helpers, only the 地区単価 and 基準単価 ones also take the template
					' item. The name, spec and ratio helpers take the records and outputs alone.
					If Not 項目計算_標準_明細SP地区単価_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細SP基準単価_枠", VbStrConv.Wide))
					If Not 項目計算_標準_明細SP基準単価_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細SP基準名称_枠", VbStrConv.Wide))
					If Not 項目計算_標準_明細SP基準名称_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細SP基準規格_枠", VbStrConv.Wide))
					If Not 項目計算_標準_明細SP基準規格_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If

				'選択条件一覧
				Case LCase(StrConv("標準_選択条件一覧_単価計算式", VbStrConv.Wide))
					' The three 選択条件一覧 formula helpers take only the records and outputs.
					If Not 項目計算_標準_選択条件一覧_単価計算式(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_選択条件一覧_数量計算式", VbStrConv.Wide))
					If Not 項目計算_標準_選択条件一覧_数量計算式(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_選択条件一覧_数量_単価計算式", VbStrConv.Wide))
					If Not 項目計算_標準_選択条件一覧_数量_単価計算式(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_レベル", VbStrConv.Wide))
					' 標準_レベル reaches this case because it does not contain "標準_レベル名称", so the
					' level-name branch at the top never takes it.
					If Not 項目計算_標準_レベル(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細階層行", VbStrConv.Wide))
					' The hierarchy-row helper receives bln表題 as its last argument. It is the only
					' helper with the four-argument record-and-output shape that also gets the
					' flag.
					If Not 項目計算_標準_明細階層行(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, bln表題) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細経費有り無し", VbStrConv.Wide))
					If Not 項目計算_標準_明細経費有り無し(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_明細被集計足し算文字列式", VbStrConv.Wide))
					If Not 項目計算_標準_明細被集計足し算文字列式(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If

				'部材集計
				Case LCase(StrConv("標準_部材集計_管材費_金額", VbStrConv.Wide))
					' The arguments are the material class, "金額" or "単価", "明細" or "表題" for the
					' row kind, and True only for the "_枠1_枠2" forms.
					If Not 項目計算_標準_部材集計(recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, "管材費", strAtai, "金額", "明細", False) Then
						' The 管材費 keywords have no _枠1_枠2 form here, so every 管材費 call in this
						' group passes False as the last argument.
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_部材集計_管材費_単価", VbStrConv.Wide))
					If Not 項目計算_標準_部材集計(recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, "管材費", strAtai, "単価", "明細", False) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表題_部材集計_管材費_金額", VbStrConv.Wide))
					If Not 項目計算_標準_部材集計(recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, "管材費", strAtai, "金額", "表題", False) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表題_部材集計_管材費_単価", VbStrConv.Wide))
					If Not 項目計算_標準_部材集計(recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, "管材費", strAtai, "単価", "表題", False) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_部材集計_特殊製品費_金額", VbStrConv.Wide))
					If Not 項目計算_標準_部材集計(recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, "特殊製品費", strAtai, "金額", "明細", False) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_部材集計_特殊製品費_単価", VbStrConv.Wide))
					If Not 項目計算_標準_部材集計(recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, "特殊製品費", strAtai, "単価", "明細", False) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表題_部材集計_特殊製品費_金額", VbStrConv.Wide))
					If Not 項目計算_標準_部材集計(recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, "特殊製品費", strAtai, "金額", "表題", False) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表題_部材集計_特殊製品費_単価", VbStrConv.Wide))
					If Not 項目計算_標準_部材集計(recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, "特殊製品費", strAtai, "単価", "表題", False) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_部材集計_特殊製品費_金額_枠1_枠2", VbStrConv.Wide))
					' The 特殊製品費 _枠1_枠2 forms differ from the four 特殊製品費 cases above only in the
					' final True.
					If Not 項目計算_標準_部材集計(recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, "特殊製品費", strAtai, "金額", "明細", True) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_部材集計_特殊製品費_単価_枠1_枠2", VbStrConv.Wide))
					If Not 項目計算_標準_部材集計(recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, "特殊製品費", strAtai, "単価", "明細", True) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表題_部材集計_特殊製品費_金額_枠1_枠2", VbStrConv.Wide))
					If Not 項目計算_標準_部材集計(recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, "特殊製品費", strAtai, "金額", "表題", True) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表題_部材集計_特殊製品費_単価_枠1_枠2", VbStrConv.Wide))
					If Not 項目計算_標準_部材集計(recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, "特殊製品費", strAtai, "単価", "表題", True) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				' The 管材費区分 keywords pass exactly the same arguments as the matching 部材集計_管材費
				' keywords above, so both names print the same value.
				Case LCase(StrConv("標準_管材費区分_管材費_金額", VbStrConv.Wide))
					If Not 項目計算_標準_部材集計(recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, "管材費", strAtai, "金額", "明細", False) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_管材費区分_管材費_単価", VbStrConv.Wide))
					If Not 項目計算_標準_部材集計(recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, "管材費", strAtai, "単価", "明細", False) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表題_管材費区分_管材費_金額", VbStrConv.Wide))
					If Not 項目計算_標準_部材集計(recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, "管材費", strAtai, "金額", "表題", False) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表題_管材費区分_管材費_単価", VbStrConv.Wide))
					If Not 項目計算_標準_部材集計(recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, "管材費", strAtai, "単価", "表題", False) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_特殊製品区分_特殊製品_金額", VbStrConv.Wide))
					' Here the class string is "特殊製品", not the "特殊製品費" used by the 部材集計
					' keywords, so the helper receives a different class.
					If Not 項目計算_標準_部材集計(recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, "特殊製品", strAtai, "金額", "明細", False) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_特殊製品区分_特殊製品_単価", VbStrConv.Wide))
					' The 特殊製品区分 cases pass False only. No _枠1_枠2 form exists for the "特殊製品"
					' class.
					If Not 項目計算_標準_部材集計(recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, "特殊製品", strAtai, "単価", "明細", False) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表題_特殊製品区分_特殊製品_金額", VbStrConv.Wide))
					If Not 項目計算_標準_部材集計(recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, "特殊製品", strAtai, "金額", "表題", False) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表題_特殊製品区分_特殊製品_単価", VbStrConv.Wide))
					If Not 項目計算_標準_部材集計(recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, "特殊製品", strAtai, "単価", "表題", False) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If

				'表末
				Case LCase(StrConv("標準_表末テキスト_合計", VbStrConv.Wide))
					If Not 項目計算_標準_表末テキスト_合計(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表末テキスト_合計_内数", VbStrConv.Wide))
					' Of the two total-text keywords, only the 内数 variant also receives
					' strRecValue.
					If Not 項目計算_標準_表末テキスト_合計_内数(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, strRecValue) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表末テキスト_単位当たり", VbStrConv.Wide))
					If Not 項目計算_標準_表末テキスト_単位当たり(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				' The 表題 and 表末 unit keywords share one case and print the same value.
				Case LCase(StrConv("標準_表題単位", VbStrConv.Wide)), LCase(StrConv("標準_表末単位", VbStrConv.Wide))
					' Neither record is passed. The unit comes from lstHyomatuProperty alone.
					If Not 項目計算_標準_表末単位(lstHyomatuProperty, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表末テキスト_円_単位", VbStrConv.Wide))
					' The 円_単位 text uses only lstHyomatuProperty and strAtai, the same inputs as
					' the unit case above.
					If Not 項目計算_標準_表末テキスト_円_単位(lstHyomatuProperty, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表末単位当り金額_上位階層_枠1_枠2", VbStrConv.Wide))
					' This unit-amount variant gets the records and the item but not
					' lstHyomatuProperty, unlike the other 単位当り金額 keywords.
					If Not 項目計算_標準_表末単位当り金額_上位階層_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表末_表題合計金額", VbStrConv.Wide))
					' This helper receives strValue and strAtai as well as the template and the
					' item. The マイナス▲ case below calls it the same way and then rewrites strAtai.
					If Not 項目計算_標準_表末_表題合計金額(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, recTemplateProperty, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表末_表題合計金額_マイナス▲", VbStrConv.Wide))
					' Only a result that starts with "-" is changed. Replace then swaps every
					' hyphen in it, e.g. "-12,000" becomes "▲12,000".
					If 項目計算_標準_表末_表題合計金額(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, recTemplateProperty, RecTemplateKomokuProperty) Then
						If strAtai.StartsWith("-") Then
							strAtai = strAtai.Replace("-", "▲")
						End If
					Else
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表末テキスト_1", VbStrConv.Wide))
					' テキスト_1 also gets the template item. The 契約保証費計 and 工事費計 text cases below
					' take only lstHyomatuProperty and strAtai.
					If Not 項目計算_標準_表末テキスト_1(lstHyomatuProperty, strAtai, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表末テキスト_契約保証費計", VbStrConv.Wide))
					If Not 項目計算_標準_表末テキスト_契約保証費計(lstHyomatuProperty, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表末テキスト_工事費計", VbStrConv.Wide))
					If Not 項目計算_標準_表末テキスト_工事費計(lstHyomatuProperty, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表末単位当り金額_枠1_枠2", VbStrConv.Wide))
					If Not 項目計算_標準_表末単位当り金額_枠1_枠2(lstHyomatuProperty, strAtai, recU000_U040_Waku_1, recU000_U040_Waku_2, True, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表末単位当り金額", VbStrConv.Wide))
					If Not 項目計算_標準_表末単位当り金額_枠1_枠2(lstHyomatuProperty, strAtai, recU000_U040_Waku_1, recU000_U040_Waku_2, False, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表末単位当り金額_内数_枠1_枠2", VbStrConv.Wide))
					' The 内数 forms pass strRecValue between strAtai and the records and carry no
					' Boolean flag.
					If Not 項目計算_標準_表末単位当り金額_内数_枠1_枠2(lstHyomatuProperty, strAtai, strRecValue, recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表末合計金額_枠1_枠2", VbStrConv.Wide))
					If Not 項目計算_標準_表末合計金額_枠1_枠2(lstHyomatuProperty, strAtai, recU000_U040_Waku_1, recU000_U040_Waku_2, True, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表末合計金額_マイナス▲_枠1_枠2", VbStrConv.Wide))
					If 項目計算_標準_表末合計金額_枠1_枠2(lstHyomatuProperty, strAtai, recU000_U040_Waku_1, recU000_U040_Waku_2, True, RecTemplateKomokuProperty) Then
						' This is the same ▲ treatment as the 表題合計金額 case, applied after the
						' _枠1_枠2 total. When the helper fails, strAtai is left as the helper set
						' it and the message is shown.
						If strAtai.StartsWith("-") Then
							strAtai = strAtai.Replace("-", "▲")
						End If
					Else
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表末明細金額_枠1_枠2", VbStrConv.Wide))
					' The table-end detail amount reuses the detail amount helper in its bare
					' (False) form.
					If Not 項目計算_標準_明細金額_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, recTemplateProperty, False, bln表題, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表末合計金額", VbStrConv.Wide))
					If Not 項目計算_標準_表末合計金額_枠1_枠2(lstHyomatuProperty, strAtai, recU000_U040_Waku_1, recU000_U040_Waku_2, False, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表末合計金額_マイナス▲", VbStrConv.Wide))
					If 項目計算_標準_表末合計金額_枠1_枠2(lstHyomatuProperty, strAtai, recU000_U040_Waku_1, recU000_U040_Waku_2, False, RecTemplateKomokuProperty) Then
						' The same ▲ rewrite is applied to the bare total form, which differs from
						' the case above only in the False flag.
						If strAtai.StartsWith("-") Then
							strAtai = strAtai.Replace("-", "▲")
						End If
					Else
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表末合計金額_内数_枠1_枠2", VbStrConv.Wide))
					If Not 項目計算_標準_表末合計金額_内数_枠1_枠2(lstHyomatuProperty, strAtai, strRecValue, recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表末合計明細金額_内数_枠1_枠2", VbStrConv.Wide))
					' The 合計明細金額 内数 helper has the same argument list as the 合計金額 内数 helper above.
					If Not 項目計算_標準_表末合計明細金額_内数_枠1_枠2(lstHyomatuProperty, strAtai, strRecValue, recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_表末算定数量_枠1_枠2", VbStrConv.Wide))
					' This is the only 表末 helper in the Select that receives strValue together
					' with lstHyomatuProperty, with strValue placed before strAtai.
					If Not 項目計算_標準_表末算定数量_枠1_枠2(lstHyomatuProperty, strValue, strAtai, recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If

				'文字列
				Case LCase(StrConv("標準_選択条件一覧文字列", VbStrConv.Wide))
					' The selection-condition string helpers take only the records and outputs.
					' The 条件のみ variant below is a separate helper.
					If Not 項目計算_標準_選択条件一覧文字列(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_選択条件一覧文字列_条件のみ", VbStrConv.Wide))
					If Not 項目計算_標準_選択条件一覧文字列_条件のみ(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_積算地区単価計算式文字列", VbStrConv.Wide))
					If Not 項目計算_標準_積算地区単価計算式文字列(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("標準_PDF条件詳細文字列", VbStrConv.Wide))
					' The PDF condition detail string has its own helper with the same four
					' arguments as the other string keywords.
					If Not 項目計算_標準_PDF条件詳細文字列(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If

				'単価契約
				Case LCase(StrConv("単価契約_明細数量_枠1_枠2", VbStrConv.Wide))
					' The argument order differs among the 単価契約 helpers. The quantity helper and
					' both amount helpers put the template before strValue and strAtai, while the
					' unit-price helper puts it after them.
					If Not 項目計算_単価契約_明細数量_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, recTemplateProperty, strValue, strAtai, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("単価契約_明細単価_枠1_枠2", VbStrConv.Wide))
					If Not 項目計算_単価契約_明細単価_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, strValue, strAtai, recTemplateProperty, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("単価契約_明細金額_枠1_枠2", VbStrConv.Wide))
					If Not 項目計算_単価契約_明細金額_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, recTemplateProperty, strValue, strAtai, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("単価契約_明細金額_共通仮設費無し_枠1_枠2", VbStrConv.Wide))
					If Not 項目計算_単価契約_明細金額_共通仮設費無し_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, recTemplateProperty, strValue, strAtai, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("神奈川_コード_県土整備局_名称", VbStrConv.Wide))
					' The 神奈川 keywords take the same argument list as the 単価契約 quantity helper:
					' the records, the template, the outputs and the item.
					If Not 項目計算_神奈川_コード_県土整備局_名称(recU000_U040_Waku_1, recU000_U040_Waku_2, recTemplateProperty, strValue, strAtai, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If
				Case LCase(StrConv("神奈川_コード_県土整備局_摘要", VbStrConv.Wide))
					If Not 項目計算_神奈川_コード_県土整備局_摘要(recU000_U040_Waku_1, recU000_U040_Waku_2, recTemplateProperty, strValue, strAtai, RecTemplateKomokuProperty) Then
						System.Windows.MessageBox.Show("項目計算式のエラーです " + str項目計算式キーワード)
					End If

				'表紙
				Case LCase(StrConv("標準_表紙_工事名(点在)", VbStrConv.Wide))
					' Without 点在設計番号, strAtai is not assigned at all and keeps the caller's
					' value.
					If _dic定数.ContainsKey("点在設計番号") Then
						' The entry for the current design is found by appending the 点在設計番号
						' value to the key. When that entry is missing, the stored 項目値 is
						' printed unchanged.
						If _dic定数.ContainsKey("点在設計_工事名_" & _dic定数("点在設計番号")) Then
							' CStr turns the stored object into text before the tag search below.
							Dim str工事名 As String = CStr(_dic定数("点在設計_工事名_" & _dic定数("点在設計番号")))
							Dim strTag As String = "[工事件名]"
							' Only the text after "[工事件名]" is printed, e.g. "…[工事件名]XYZ" gives
							' "XYZ". Without the tag the item prints blank.
							Dim intIdx As Integer = str工事名.IndexOf(strTag)
							' IndexOf returns -1 when the tag is absent, so any found position,
							' including 0, counts as present.
							If intIdx > -1 Then
								' Writing to 項目値 changes the template item object itself, so
								' the value stays there for any later use of the same item.
								RecTemplateKomokuProperty.項目値 = str工事名.Substring(intIdx + strTag.Length)
							Else
								RecTemplateKomokuProperty.項目値 = ""
							End If
						End If
						' The value printed is whatever 項目値 holds at this point. When the
						' per-design key is missing, that is the value the item already carried.
						strAtai = RecTemplateKomokuProperty.項目値
					End If
				Case LCase(StrConv("標準_表紙_工事合計(点在)", VbStrConv.Wide))
					' Unlike the name case above, strAtai is always set from 項目値. 項目値 keeps
					' its previous content when either key is missing.
					If _dic定数.ContainsKey("点在設計番号") AndAlso _dic定数.ContainsKey("点在設計_本工事費計_" & _dic定数("点在設計番号")) Then
						' The stored total is converted with CStr and written into 項目値 before it
						' is printed.
						RecTemplateKomokuProperty.項目値 = CStr(_dic定数("点在設計_本工事費計_" & _dic定数("点在設計番号")))
					End If
					strAtai = RecTemplateKomokuProperty.項目値
				Case LCase(StrConv("工事名1", VbStrConv.Wide))
					' 工事名1 involves no calculation: the stored 項目値 is printed directly, and
					' strValue is untouched.
					strAtai = RecTemplateKomokuProperty.項目値
				' This label is not passed through StrConv or LCase. It has no half-width or
				' Latin characters, so it still equals the converted keyword. It copies the
				' incoming strAtai into strValue and leaves strAtai unchanged.
				Case "設定しない"
					strValue = strAtai
				' Labels are tested in order and the first equal one wins, so this branch only
				' catches converted text that equals none of the labels above.
				Case Else
					' An unknown keyword only shows this message. strAtai and strValue are not
					' touched, and the function still returns True.
					System.Windows.MessageBox.Show("項目計算式関数[" + str項目計算式キーワード + "]の定義がh2_kansu上に有りません")
			End Select

			' This line is reached even when a helper reported failure or the keyword was
			' unknown. Those paths only show a message box, so the caller gets True for them
			' as well.
			Return True
		Catch ex As Exception
			' Only an exception gives False. It is logged to the event log and the file log
			' and no message is shown. strValue and strAtai keep whatever was written before
			' the throw.
			myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
			' Only ex.Message is passed to both logs, with a warning type and the event id 1, so
			' the same text is recorded in each.
			myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
			Return False
		End Try
	End Function

End Class
