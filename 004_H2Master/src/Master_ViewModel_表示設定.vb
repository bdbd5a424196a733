' Prepares the rows of a display-settings screen and turns the user's choices back into a
' comma-separated settings string. getItemsSource loads rows for three category labels through
' ViewModel_表示設定 and marks each row shown or hidden, with a priority taken from 設定文字列. Depending
' on 表示設定_ルール and the selected dates, it can then show one of five package rows and hide the other
' four. Update設定文字列 reverses the first step by joining the shown rows' stored strings in priority
' order. Callers set 設定文字列, the rule and the selections before getItemsSource, and call
' Update設定文字列 after the user edits rows.
Imports System.Windows
Imports H2.Master.Master_WIN_表示設定
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common
Imports SkClasses.WPF
Imports SkClasses.WPF.MinimalPrism
Imports SkClasses.WPF.MinimalPrism.Extensions

Public Class Master_ViewModel_表示設定
	''' <summary>
	''' The loggers and Global_Variable come from application-wide properties; TryCast leaves a
	''' field Nothing when the key is missing or holds another type.
	''' </summary>
	Private myEventlog As SkClasses.Common.SkLog.SKEventLog = TryCast(System.Windows.Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)

	Private myFilelog As SkClasses.Common.SkLog.SKFileLog = TryCast(System.Windows.Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)
	Protected Global_Variable As Global_Variable = TryCast(System.Windows.Application.Current.Properties("variable"), Global_Variable)


	''' <summary>
	''' Field initializers run in declaration order, so Global_Variable must stay above this line or
	''' CS_Sonota would be read from Nothing.
	''' </summary>
	Private _dm_Sonota As DataManager_Sonota = New DataManager_Sonota(Global_Variable.CS_Sonota)

	''' <summary>
	''' Comma-separated DB保存文字 values in display order; getItemsSource parses it and Update設定文字列
	''' rebuilds it.
	''' </summary>
	Public 設定文字列 As String = ""
	Public lst県コード As New List(Of Integer)
	''' <summary>
	''' Rows bound to the screen; getItemsSource clears and refills this list on each call.
	''' </summary>
	Friend _lst表示設定 As New List(Of Row_表示設定)
	Friend lst区分 As New List(Of String)


	Friend 絞り込み条件 As String
	Public 表示設定_ルール As String
	''' <summary>
	''' Compared only against six-digit integer literals in two of the rule groups; the default 0
	''' falls below every threshold.
	''' </summary>
	Public Selected単価適用年月 As Integer = 0
	''' <summary>
	''' When Nothing, every date-based rule leaves the package rows as the settings string set them.
	''' </summary>
	Public Selected_歩掛年月日 As Row_歩掛年月日

	Public 歩掛年度ルール As String

	Public Sub New()
		' getItemsSource later matches the first and third labels by their exact text, so they
		' must stay identical.
		lst区分.Add("基礎単価表示")
		lst区分.Add("単価表表示")
		lst区分.Add("施工パッケージ表示")
	End Sub

	Public Function getItemsSource() As Boolean

		Try
			Me._lst表示設定.Clear()
			Dim mylist As New ViewModel_表示設定
			Call mylist.get表示設定(Me._lst表示設定, lst区分, 絞り込み条件, lst県コード)

			' Maps each settings entry to a priority: entries naming a 基礎単価表示 row get 1, 2, 3 in
			' order, others get 999. Example: "A,X,B" with A and B such rows gives A→1, X→999,
			' B→2. A repeated entry makes Add throw, which the Catch logs, skipping the rest of
			' the method.
			Dim str設定リスト As New Dictionary(Of String, Integer)
			Dim cnt As Integer

			' An empty string still splits into one empty entry.
			If 設定文字列 IsNot Nothing Then
				cnt = 1
				For Each str As String In 設定文字列.Split(",").ToList
					If Me._lst表示設定.Where(Function(c) c.区分 = "基礎単価表示" And c.DB保存文字 = str).FirstOrDefault Is Nothing Then
						str設定リスト.Add(str, 999)
					Else
						str設定リスト.Add(str, cnt)
						cnt = cnt + 1
					End If
				Next
			End If

			' Matching here ignores 区分, so a row of another category whose DB保存文字 appears in the
			' string is shown with priority 999.
			For Each row In Me._lst表示設定
				If str設定リスト.ContainsKey(row.DB保存文字) Then
					'IDとDB保存文字が一致したら表示して優先度設定
					row.表示_非表示 = True
					row.優先度 = str設定リスト(row.DB保存文字)
				Else
					'一致しなければチェックオフで優先度999にしておく
					row.表示_非表示 = False
					row.優先度 = 999

				End If
			Next

			' Each lookup falls back to a new detached row so the assignments below never hit
			' Nothing; changes to a fallback row are not in the list.
			Dim sekorow1 = Me._lst表示設定.Where(Function(c) c.区分 = "施工パッケージ表示")

			Dim rowTanka As Row_表示設定 = sekorow1.Where(Function(a) a.DB保存文字 = "201610版").FirstOrDefault
			If rowTanka Is Nothing Then rowTanka = New Row_表示設定
			Dim row318P As Row_表示設定 = sekorow1.Where(Function(a) a.DB保存文字 = "201510版").FirstOrDefault
			If row318P Is Nothing Then row318P = New Row_表示設定
			Dim row209P As Row_表示設定 = sekorow1.Where(Function(a) a.DB保存文字 = "207P版").FirstOrDefault
			If row209P Is Nothing Then row209P = New Row_表示設定
			Dim row63P As Row_表示設定 = sekorow1.Where(Function(a) a.DB保存文字 = "63P版").FirstOrDefault
			If row63P Is Nothing Then row63P = New Row_表示設定
			Dim rowSekou As Row_表示設定 = sekorow1.Where(Function(a) a.DB保存文字 = "積上").FirstOrDefault
			If rowSekou Is Nothing Then rowSekou = New Row_表示設定

			' Rules not listed in either Case leave the rows as the settings string set them.
			Select Case 表示設定_ルール
				Case "広島県2014/07以前63パッケージ版_2014/08以降209(207)パッケージ版", "広島市2014/09以前63パッケージ版_2014/10以降209(207)パッケージ版",
						"広島市水道2014/09以前63パッケージ版_2014/10以降209(207)パッケージ版", "三原市_単価適用日_2016/04以降319パッケージ版",
						"福山市_単価適用日_2016/04以降319パッケージ版", "岡山歩掛25年度以前63パッケージ版_26年度以降209(207)パッケージ版"

					Dim date_刈田_上水_譲渡 As Date
					Dim date_約40市場_下水_5市場_倉敷市_一般歩掛制 As Date
					Dim date_約40市場_下水_5市場_倉敷市_公開歩掛制 As Date
					Dim date_下水開始日 As Date

					' Each inner case fills the four thresholds; a far-future value disables its
					' branch in the ladder below.
					Select Case 表示設定_ルール
						Case "広島県2014/07以前63パッケージ版_2014/08以降209(207)パッケージ版", "岡山歩掛25年度以前63パッケージ版_26年度以降209(207)パッケージ版"
							If Selected_歩掛年月日 Is Nothing OrElse Selected_歩掛年月日.歩掛年月日 < #4/1/2017# Then
								date_刈田_上水_譲渡 = #10/1/2016#
								date_約40市場_下水_5市場_倉敷市_公開歩掛制 = #10/1/2099#
							Else
								date_刈田_上水_譲渡 = #10/1/2099#
								date_約40市場_下水_5市場_倉敷市_公開歩掛制 = #4/1/2017#
							End If
							date_約40市場_下水_5市場_倉敷市_一般歩掛制 = #8/1/2014#
							date_下水開始日 = #10/1/2015#

						Case "広島市2014/09以前63パッケージ版_2014/10以降209(207)パッケージ版",
						"広島市水道2014/09以前63パッケージ版_2014/10以降209(207)パッケージ版"
							' This first assignment can be overridden by the 歩掛 check that follows
							' whenever the date is Nothing or at or after its literal.
							If Selected単価適用年月 >= 201611 Then
								date_刈田_上水_譲渡 = #10/1/2016#
							Else
								date_刈田_上水_譲渡 = #10/1/2099#
							End If

							If Selected_歩掛年月日 Is Nothing OrElse Selected_歩掛年月日.歩掛年月日 >= #4/1/2017# Then
								date_刈田_上水_譲渡 = #10/1/2099#
								date_約40市場_下水_5市場_倉敷市_公開歩掛制 = #4/1/2017#
							Else
								date_約40市場_下水_5市場_倉敷市_公開歩掛制 = #7/1/2016#
							End If
							date_約40市場_下水_5市場_倉敷市_一般歩掛制 = #10/1/2014#
							date_下水開始日 = #10/1/2015#
						Case "三原市_単価適用日_2016/04以降319パッケージ版", "福山市_単価適用日_2016/04以降319パッケージ版"
							date_約40市場_下水_5市場_倉敷市_一般歩掛制 = #10/1/2014#
							date_下水開始日 = #3/20/2016#

							If Selected単価適用年月 >= 201610 Then
								date_刈田_上水_譲渡 = #10/1/2016#
							Else
								date_刈田_上水_譲渡 = #10/1/2099#
							End If

							If Selected_歩掛年月日 Is Nothing OrElse Selected_歩掛年月日.歩掛年月日 >= #4/1/2017# Then
								date_刈田_上水_譲渡 = #10/1/2099#
								date_約40市場_下水_5市場_倉敷市_公開歩掛制 = #4/1/2017#
							Else
								date_約40市場_下水_5市場_倉敷市_公開歩掛制 = #4/1/2016#
							End If

					End Select
					' Comparing a Date with Nothing tests for the default value; each inner case
					' sets this threshold, so in practice this exits only when no 歩掛 date is
					' selected.
					If date_約40市場_下水_5市場_倉敷市_一般歩掛制 = Nothing Or Selected_歩掛年月日 Is Nothing Then
						Exit Select
					Else
						' The first threshold the selected date reaches decides. For example, a
						' date below the 刈田 and 公開歩掛制 thresholds but at or after date_下水開始日 shows
						' only row318P.
						If date_刈田_上水_譲渡 <= Selected_歩掛年月日.歩掛年月日 Then
							rowTanka.表示_非表示 = True
							row318P.表示_非表示 = False
							row209P.表示_非表示 = False
							row63P.表示_非表示 = False
							rowSekou.表示_非表示 = False
							Exit Select
						ElseIf date_約40市場_下水_5市場_倉敷市_公開歩掛制 <= Selected_歩掛年月日.歩掛年月日 Then
							rowTanka.表示_非表示 = False
							row318P.表示_非表示 = False
							row209P.表示_非表示 = True
							row63P.表示_非表示 = False
							rowSekou.表示_非表示 = False
							Exit Select
						ElseIf date_下水開始日 <= Selected_歩掛年月日.歩掛年月日 Then
							rowTanka.表示_非表示 = False
							row318P.表示_非表示 = True
							row209P.表示_非表示 = False
							row63P.表示_非表示 = False
							rowSekou.表示_非表示 = False
							Exit Select
						ElseIf date_約40市場_下水_5市場_倉敷市_一般歩掛制 <= Selected_歩掛年月日.歩掛年月日 Then
							rowTanka.表示_非表示 = False
							row318P.表示_非表示 = False
							row209P.表示_非表示 = True
							row63P.表示_非表示 = False
							rowSekou.表示_非表示 = False
							Exit Select
						ElseIf Date.Compare(#10/1/2013#, Selected_歩掛年月日.歩掛年月日) <= 0 Then
							rowTanka.表示_非表示 = False
							row318P.表示_非表示 = False
							row209P.表示_非表示 = False
							row63P.表示_非表示 = True
							rowSekou.表示_非表示 = False
							Exit Select
						Else
							rowTanka.表示_非表示 = False
							row318P.表示_非表示 = False
							row209P.表示_非表示 = False
							row63P.表示_非表示 = False
							rowSekou.表示_非表示 = True
							Exit Select
						End If
					End If

				Case "国交省2015/10以前209(207)パッケージ版_2015/10以降319パッケージ版", "上水早着版"
					If Not Selected_歩掛年月日 Is Nothing Then
						Dim 歩掛年2桁 As Integer
						Dim flg年度 As Boolean


						Select Case 表示設定_ルール
							Case "上水早着版"
								' Parses two characters from index 2 of 歩掛年度; a string shorter
								' than four characters throws and is logged, and a non-numeric
								' pair leaves the rows unchanged. A parsed 25 shows row63P, 26
								' shows row209P.
								flg年度 = Integer.TryParse(Selected_歩掛年月日.歩掛年度.Substring(2, 2), 歩掛年2桁)
								If flg年度 = True Then
									If 歩掛年2桁 <= 25 Then
										rowTanka.表示_非表示 = False
										row318P.表示_非表示 = False
										row209P.表示_非表示 = False
										row63P.表示_非表示 = True
										rowSekou.表示_非表示 = False
										Exit Select
									Else
										rowTanka.表示_非表示 = False
										row318P.表示_非表示 = False
										row209P.表示_非表示 = True
										row63P.表示_非表示 = False
										rowSekou.表示_非表示 = False
										Exit Select
									End If

								End If
							Case "国交省2015/10以前209(207)パッケージ版_2015/10以降319パッケージ版"
								' Branches are checked newest first; this test holds whenever the
								' selected date is at or after the earlier of the two literals.
								If Date.Compare(#3/25/2017#, Selected_歩掛年月日.歩掛年月日) <= 0 Or Date.Compare(#3/25/2018#, Selected_歩掛年月日.歩掛年月日) <= 0 Then
									rowTanka.表示_非表示 = False
									row318P.表示_非表示 = False
									row209P.表示_非表示 = True
									row63P.表示_非表示 = False
									rowSekou.表示_非表示 = False
								ElseIf Date.Compare(#10/1/2016#, Selected_歩掛年月日.歩掛年月日) <= 0 Then
									rowTanka.表示_非表示 = True
									row318P.表示_非表示 = False
									row209P.表示_非表示 = False
									row63P.表示_非表示 = False
									rowSekou.表示_非表示 = False
								ElseIf Date.Compare(#3/25/2016#, Selected_歩掛年月日.歩掛年月日) <= 0 Then
									rowTanka.表示_非表示 = False
									row318P.表示_非表示 = False
									row209P.表示_非表示 = True
									row63P.表示_非表示 = False
									rowSekou.表示_非表示 = False
								ElseIf Date.Compare(#10/1/2015#, Selected_歩掛年月日.歩掛年月日) <= 0 And Date.Compare(Selected_歩掛年月日.歩掛年月日, #3/24/2016#) <= 0 Then
									rowTanka.表示_非表示 = False
									row318P.表示_非表示 = True
									row209P.表示_非表示 = False
									row63P.表示_非表示 = False
									rowSekou.表示_非表示 = False
								ElseIf Date.Compare(#10/1/2013#, Selected_歩掛年月日.歩掛年月日) <= 0 And Date.Compare(Selected_歩掛年月日.歩掛年月日, #9/30/2015#) <= 0 Then
									rowTanka.表示_非表示 = False
									row318P.表示_非表示 = False
									row209P.表示_非表示 = True
									row63P.表示_非表示 = False
									rowSekou.表示_非表示 = False
								ElseIf Date.Compare(#10/1/2012#, Selected_歩掛年月日.歩掛年月日) <= 0 And Date.Compare(Selected_歩掛年月日.歩掛年月日, #9/30/2013#) <= 0 Then
									rowTanka.表示_非表示 = False
									row318P.表示_非表示 = False
									row209P.表示_非表示 = False
									row63P.表示_非表示 = True
									rowSekou.表示_非表示 = False
								Else
									rowTanka.表示_非表示 = False
									row318P.表示_非表示 = False
									row209P.表示_非表示 = False
									row63P.表示_非表示 = False
									rowSekou.表示_非表示 = True
								End If


						End Select

					End If


			End Select

		Catch ex As Exception

			' Errors are logged as warnings and swallowed; the count check still runs, so a partly
			' processed list can be reported as success.
			myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
			myFilelog.Append(ex.Message, EventLogEntryType.Warning)

		End Try

		' Success means only that rows were loaded, not that the rule processing finished.
		If _lst表示設定.Count > 0 Then
			Return True
		Else
			MessageBox.Show("その他.mdbに、表示設定のデータがセットされていないため、設定画面を表示できません。")
			Return False
		End If
	End Function

	Public Function Update設定文字列()
		Try
			' Rows with priority 999 sort last, and OrderBy keeps list order for equal priorities.
			Dim hoge = Me._lst表示設定.Where(Function(c) c.表示_非表示 = True).OrderBy(Function(c) c.優先度).Select(Function(c) c.DB保存文字)
			' No shown rows yields an empty string.
			Me.設定文字列 = String.Join(",", hoge.ToList())

		Catch ex As Exception
			myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
			myFilelog.Append(ex.Message, EventLogEntryType.Warning)
		End Try
	End Function

End Class
