' Picks the 歩掛 row that applies to a requested date and the current 発注者マスター rules, then fills the
' year and date ComboBoxes from it and pushes the choice into the view models. The main function
' first looks the date up in lst歩掛年月日全て. If that fails, it derives a row from the ordering party's
' rule strings, using 歩掛によるルール適用する to decide whether the rule-based lookup is allowed. It can then
' cap the result at the last entry of Gloval_Protect.BukaNen, and finally syncs the history
' ComboBox through 履歴SelectとNew判定. The SelectionChanged handlers are detached for the whole update
' and re-attached later through the Dispatcher, so programmatic selections do not re-enter the
' handlers.
Option Strict On
Imports System.Windows
Imports System.Windows.Threading
Imports H2Classes.Model
Imports H2Classes.ViewModel

Partial Public Class Kihon_View
    Inherits System.Windows.Window


    ''' <summary>
    ''' Returns True when the lookup and ComboBox update finish, and False on a parse failure or an
    ''' exception. DropDownOpen is ByRef: when nothing applies and it is True, the year drop-down is
    ''' opened once and the flag is reset to False, so the caller can see the request was used.
    ''' </summary>
    Private Function ComboBox_歩掛年月日_filter_and_Select(selectInstance As Date, ByRef DropDownOpen As Boolean) As Boolean

        Try
            ' The False argument ignores the user's regional overrides, and the calendar is fixed
            ' to Gregorian, so every "yyyy/MM/dd" string below parses the same way on any machine.
            Dim myFCulture = New System.Globalization.CultureInfo("ja-JP", False)
            myFCulture.DateTimeFormat.Calendar = New System.Globalization.GregorianCalendar()
            Dim appropriate_year As H2Classes.Model.Row_歩掛年月日 = Nothing

            ' Detached so that setting SelectedItem and ItemsSource below does not fire the
            ' selection handlers; both are re-attached at the end of the Try and in the Catch.
            RemoveHandler ComboBox_歩掛年度.SelectionChanged, AddressOf ComboBox_歩掛年度_SelectionChanged
            RemoveHandler ComboBox_歩掛年月日.SelectionChanged, AddressOf ComboBox_歩掛年月日_SelectionChanged

            ' A row matches only if its own date is on or before selectInstance and selectInstance
            ' lies inside its 開始–終了 range; the first match in list order wins.
            Dim filtered_lst As IEnumerable(Of Row_歩掛年月日) = _Kihon_ViewModel_歩掛年月日.lst歩掛年月日全て.Select(Function(c) c).Where(Function(c) c.歩掛年月日 <= selectInstance And c.歩掛年月日_開始年月日 <= selectInstance And selectInstance <= c.歩掛年月日_終了年月日)
            If filtered_lst.Count > 0 Then
                appropriate_year = filtered_lst.First
            Else
                '該当する歩掛年月日データがない場合。
                Dim DemandYmd As Date
                ' Turns a yyyyMM integer into the first day of that month, e.g. 201510 & "01" →
                ' 20151001 → "2015/10/01". The TryParse result is not checked, so a bad value
                ' leaves DemandYmd at Date.MinValue and the month tests below fail.
                Date.TryParse(Format(CInt(_Kihon_ViewModel.Selected_単価適用日 & "01"), "0000/00/00"), myFCulture, Globalization.DateTimeStyles.AssumeLocal, DemandYmd)

                Dim work_ViewModel歩掛年月日 As New H2Classes.ViewModel.ViewModel_Haccyuusya
                Dim s歩掛年度ルール As String = _Kihon_ViewModel.Selected_発注者マスター.歩掛年度ルール
                Dim s表示設定_ルール As String = _Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール
                Dim s発注者KEYWORD = _Kihon_ViewModel.Selected_発注者マスター.KeyWord
                Dim i単価適用日 As Integer = _Kihon_ViewModel.Selected_単価適用日
                '発注者マスターのデフォルトの表示年度では仮で始まり日と終わり日を作成して返すため、作成されたRow_歩掛年月日の始まり日を取得する。
                Dim appropriate_year_start_ymdtemp As Date = Nothing
                Dim appropriate_year_end_ymdtemp As Date = Nothing
                Dim appropriate_year_year_font = ""
                Dim appropriate_year_sort_index = 0
                ' Only the Boolean result is used by the branches below: True means the ordering
                ' party's rules produced a range for 単価適用日.
                Dim 該当歩掛年月日 = work_ViewModel歩掛年月日.Get歩掛年月日_開始日_終了日_Fromルール(s歩掛年度ルール, s表示設定_ルール, s発注者KEYWORD, i単価適用日, "",
                                                                        appropriate_year_start_ymdtemp, appropriate_year_end_ymdtemp, appropriate_year_year_font, appropriate_year_sort_index)
                ' This branch needs all of these: no rule-derived range, a non-blank 歩掛年度ルール other
                ' than "画面指定", a display rule starting with "国交省" or "広島県", and a demand month
                ' from October through March of 2015 or later.
                If 該当歩掛年月日 = False AndAlso Not String.IsNullOrWhiteSpace(_Kihon_ViewModel.Selected_発注者マスター.歩掛年度ルール) _
                        And _Kihon_ViewModel.Selected_発注者マスター.歩掛年度ルール <> "画面指定" And (_Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール.StartsWith("国交省") Or _Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール.StartsWith("広島県")) _
                        And (DemandYmd.Year >= 2015 And (DemandYmd.Month >= 10 Or (1 <= DemandYmd.Month And DemandYmd.Month <= 3))) Then '国交省ルールは平成27年10月から始まり、途中から開始(従来の3月14日からではなく)。広島県はその1年後。
                    Dim 国交省Filter_start As Date
                    Dim 国交省Filter_end As Date
                    Dim 国交省index As Integer = _Kihon_ViewModel.Selected_単価適用日
                    ' Only a six-digit yyyyMM 単価適用日 is handled; any other length leaves
                    ' appropriate_year as Nothing.
                    If 国交省index.ToString.Length = 6 Then
                        Dim 国交省年月日 As Date
                        If Not Date.TryParse(_Kihon_ViewModel.Selected_単価適用日.ToString.Substring(0, 4) & "/" & _Kihon_ViewModel.Selected_単価適用日.ToString.Substring(4, 2) & "/01", myFCulture, Globalization.DateTimeStyles.AssumeLocal, 国交省年月日) Then
                            Return False
                        End If
                        ' For "国交省" display rules, a March demand month deliberately selects
                        ' nothing. A "広島県" rule in March goes on to the January–March window.
                        If _Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール.StartsWith("国交省") And 国交省年月日.Month = 3 Then '平成29年になり、国交省ルールの場合は終わりが平成28年3月31日から平成29年3月14日に変更された。
                            appropriate_year = Nothing
                        Else
                            ' Builds a half-year search window from the demand month. 201511 gives
                            ' 2015/10/01–2016/03/14, 201601 gives 2015/10/01–2016/03/14, and any
                            ' April–September month gives 04/01–09/30 of the same year.
                            If 10 <= 国交省年月日.Month And 国交省年月日.Month <= 12 Then
                                Date.TryParse(CStr(国交省年月日.Year) + "/10/01", myFCulture, Globalization.DateTimeStyles.AssumeLocal, 国交省Filter_start)
                                Date.TryParse(CStr(国交省年月日.Year + 1) + "/03/14", myFCulture, Globalization.DateTimeStyles.AssumeLocal, 国交省Filter_end)
                            ElseIf 1 <= 国交省年月日.Month And 国交省年月日.Month <= 3 Then
                                Dim 前年 = 国交省年月日.AddYears(-1)
                                Date.TryParse(CStr(前年.Year) + "/10/01", myFCulture, Globalization.DateTimeStyles.AssumeLocal, 国交省Filter_start)
                                Date.TryParse(CStr(国交省年月日.Year) + "/03/14", myFCulture, Globalization.DateTimeStyles.AssumeLocal, 国交省Filter_end)
                            Else 'month 4から
                                Date.TryParse(国交省年月日.Year & "/04/01", myFCulture, Globalization.DateTimeStyles.AssumeLocal, 国交省Filter_start)
                                Date.TryParse(国交省年月日.Year & "/09/30", myFCulture, Globalization.DateTimeStyles.AssumeLocal, 国交省Filter_end)
                            End If
                            ' The first row whose date falls inside the window becomes the
                            ' candidate; if none does, appropriate_year stays Nothing.
                            Dim tr As Row_歩掛年月日 = _Kihon_ViewModel_歩掛年月日.lst歩掛年月日全て.Where(Function(c) 国交省Filter_start <= c.歩掛年月日 And 国交省Filter_end >= c.歩掛年月日).FirstOrDefault
                            If tr IsNot Nothing Then
                                appropriate_year = tr
                            End If
                        End If
                    End If
                ElseIf 該当歩掛年月日 = False AndAlso ((_Kihon_ViewModel.Selected_単価適用日.ToString.Length = 6 AndAlso _Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール.StartsWith("広島市")) And _Kihon_ViewModel.Selected_発注者マスター.歩掛年度ルール = "広島市委託" _
                       And ((201812 <= _Kihon_ViewModel.Selected_単価適用日 And (DemandYmd.Month = 12 Or (1 <= DemandYmd.Month And DemandYmd.Month <= 7))) Or (201712 <= _Kihon_ViewModel.Selected_単価適用日 And _Kihon_ViewModel.Selected_単価適用日 <= 201811 And (DemandYmd.Month = 12 Or (1 <= DemandYmd.Month And DemandYmd.Month <= 6)))) _
                       Or (_Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール.StartsWith("福山市") And DemandYmd.Month <> 3)) Then '2017/12から2018/07までもしくは2017/12から2018/06まではありえない。2017/12以降は必ず歩掛年月がある。
                    appropriate_year = Nothing
                ElseIf (該当歩掛年月日 = True OrElse 歩掛によるルール適用する()) Then
                    Dim 歩掛年月日ルール As New Row_歩掛年月日
                    ' Fills 歩掛年月日ルール from the master's year, month and display rules, its ID, and
                    ' the selected 工種別歩掛年度.
                    Dim i As Boolean = _Kihon_ViewModel_歩掛年月日.ルールによる歩掛年月日の取得(歩掛年月日ルール, _Kihon_ViewModel.Selected_発注者マスター.歩掛年度, _Kihon_ViewModel.Selected_発注者マスター.歩掛年度ルール,
                                                                          _Kihon_ViewModel.Selected_発注者マスター.歩掛年月ルール, _Kihon_ViewModel.Selected_単価適用日, _Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール,
                                                                          False, CInt(_Kihon_ViewModel.Selected_発注者マスター.ID), _Kihon_ViewModel.Selected_工種別歩掛年度, _Kihon_ViewModel.Selected_発注者マスター.KeyWord)
                    ' The rule-built row is accepted only if at least one real row in lst歩掛年月日全て
                    ' has a date inside its start–end range.
                    If _Kihon_ViewModel_歩掛年月日.lst歩掛年月日全て.Where(Function(c) 歩掛年月日ルール.歩掛年月日_開始年月日 <= c.歩掛年月日 And 歩掛年月日ルール.歩掛年月日_終了年月日 >= c.歩掛年月日).Count > 0 Then
                        appropriate_year = 歩掛年月日ルール
                    End If

                    If appropriate_year Is Nothing Then

                        Dim tr As Row_歩掛年月日 = _Kihon_ViewModel_歩掛年月日.lst歩掛年月日全て.Where(Function(c) c.歩掛年月日 <= selectInstance And c.歩掛年月日_開始年月日 <= selectInstance And selectInstance <= c.歩掛年月日_終了年月日).FirstOrDefault
                        If tr IsNot Nothing Then
                            MessageBox.Show("設定されている歩掛年月日" & selectInstance.ToString("yyyy/MM/dd") & "は、データ上にありません。")
                            appropriate_year = tr
                        End If
                    End If

                End If
            End If

            ' Caps the choice at the last entry of Gloval_Protect.BukaNen, read as a six-digit
            ' value: the year followed by "03", "15" or a month number.
            If _Kihon_ViewModel.Selected_発注者マスター.歩掛年月ルール = "権限のある歩掛年月のみを表示" Then
                Dim tempStr歩掛年度 As String = Gloval_Protect.BukaNen(Gloval_Protect.BukaNen.Length - 1)
                If IsNumeric(tempStr歩掛年度) And tempStr歩掛年度.Length = 6 Then
                    Dim 年月日Filter_current As Date
                    Dim Filter年度始まり = CInt(tempStr歩掛年度.Substring(0, 4))
                    Dim Filter月始まり As Integer
                    Dim Filter月終わり As Integer
                    ' Builds a cutoff date from that value. "201503" → 2015/3/15 minus one day =
                    ' 2015/03/14. "201515" → 2015/4/1 minus one day = 2015/03/31. "201510" →
                    ' 2015/11/1 minus one day = 2015/10/31.
                    Select Case tempStr歩掛年度.Substring(4, 2)
                        Case "03"
                            Filter月始まり = CInt("03")
                            Filter月終わり = CInt("15")
                        Case "15"
                            Filter月始まり = CInt("04")
                            Filter月終わり = CInt("01")
                        Case Else
                            Filter月始まり = CInt(tempStr歩掛年度.Substring(4, 2))
                            Filter月始まり = Filter月始まり + 1
                            Filter月終わり = CInt("01")
                    End Select
                    Dim Filter歩掛年月 As String = CStr(Filter年度始まり) & "/" & CStr(Filter月始まり) & "/" & CStr(Filter月終わり)
                    年月日Filter_current = Date.Parse(Filter歩掛年月, myFCulture)
                    年月日Filter_current = 年月日Filter_current.AddDays(-1)
                    ' The chosen row is replaced only when its date is later than the cutoff and
                    ' some row's range contains the cutoff; otherwise it is kept.
                    If appropriate_year IsNot Nothing AndAlso (appropriate_year.歩掛年月日 <> Nothing And 年月日Filter_current < appropriate_year.歩掛年月日) Then
                        Dim temp_appropriate_year As Row_歩掛年月日 = _Kihon_ViewModel_歩掛年月日.lst歩掛年月日全て.Where(Function(c) c.歩掛年月日 <= 年月日Filter_current And c.歩掛年月日_開始年月日 <= 年月日Filter_current And 年月日Filter_current <= c.歩掛年月日_終了年月日).FirstOrDefault
                        If temp_appropriate_year IsNot Nothing Then
                            appropriate_year = temp_appropriate_year
                        End If
                    End If
                End If
            End If

            If appropriate_year IsNot Nothing Then
                Dim mySkstringMath = New SkClasses.Common.SkStringMath.SkStringMath
                Dim lst歩掛年度search As IEnumerable(Of Row_歩掛年月日) = _Kihon_ViewModel_歩掛年月日.lst歩掛年度のみ.Select(Function(c) c)
                ' For these rule cases the year list drops the chosen date itself (strict <), so
                ' the newest year before it is offered. In all other cases a year dated exactly on
                ' the chosen date is kept.
                If (Not String.IsNullOrWhiteSpace(_Kihon_ViewModel.Selected_発注者マスター.get基準_単価名)) OrElse
                (_Kihon_ViewModel.Selected_発注者マスター.歩掛年度ルール = "国交省") OrElse
                appropriate_year.歩掛年度.EndsWith("改訂)") OrElse
                _Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール.StartsWith("広島県") OrElse
                _Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール.StartsWith("岡山") OrElse
                (_Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール = "広島市水道2014/09以前63パッケージ版_2014/10以降209(207)パッケージ版" And (201607 <= _Kihon_ViewModel.Selected_単価適用日 And _Kihon_ViewModel.Selected_単価適用日 <= 201609)) OrElse
                (_Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール.StartsWith("広島市") And appropriate_year.歩掛年月日 >= #10/1/2017#) Then '広島市2015/04-2016/10以降v7はv3がベース。歩掛年度は横並びだが国交省などとv3のルールは基準単価に準じる。すべての歩掛年度を表示
                    lst歩掛年度search = lst歩掛年度search.Where(Function(c) c.歩掛年月日 < appropriate_year.歩掛年月日)
                Else
                    lst歩掛年度search = lst歩掛年度search.Where(Function(c) c.歩掛年月日 <= appropriate_year.歩掛年月日)
                End If
                If lst歩掛年度search.Count > 0 Then
                    ' TryCast yields Nothing if ItemsSource is not a List(Of Row_歩掛年月日); then no
                    ' year item is matched and the year ComboBox keeps its selection.
                    Dim lst歩掛年月日 = TryCast(ComboBox_歩掛年度.ItemsSource, List(Of H2Classes.Model.Row_歩掛年月日))
                    Dim lst歩掛年月日search As IEnumerable(Of Row_歩掛年月日) = _Kihon_ViewModel_歩掛年月日.lst歩掛年月日全て.Select(Function(c) c)
                    Dim searchitem As Row_歩掛年月日 = Nothing
                    If lst歩掛年月日 IsNot Nothing Then
                        For Each item As Row_歩掛年月日 In lst歩掛年月日
                            If item.歩掛年度 = lst歩掛年度search.First.歩掛年度 Then
                                searchitem = item
                                Exit For
                            End If
                        Next
                        If searchitem Is Nothing Then
                            ' If no exact name match exists, the name is cut at the character
                            ' before "(" and trimmed, e.g. "平成27年度 (改訂)" becomes "平成27年度", and the
                            ' search is repeated.
                            Dim searchLength As Integer = lst歩掛年度search.First.歩掛年度.IndexOf("(") '広島県
                            If searchLength > 0 Then
                                Dim TrimStr歩掛年度 As String = lst歩掛年度search.First.歩掛年度.Substring(0, searchLength - 1).Trim
                                For Each item As Row_歩掛年月日 In lst歩掛年月日
                                    If item.歩掛年度 = TrimStr歩掛年度 Then
                                        searchitem = item
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    End If
                    If Not searchitem Is Nothing Then
                        ComboBox_歩掛年度.SelectedItem = searchitem
                        _Kihon_ViewModel.Selected_歩掛年度 = lst歩掛年度search.First.歩掛年度
                    End If
                    Dim lst歩掛年月日全て_search As IEnumerable(Of Row_歩掛年月日) = _Kihon_ViewModel_歩掛年月日.lst歩掛年月日全て.Select(Function(c) c)

                    ' This is the same strict-versus-inclusive choice as for the year list. It
                    ' adds the combined 土木+水道 year patterns, a few named package display rules,
                    ' and "広島市" rules from 201707 on.
                    If (Not String.IsNullOrWhiteSpace(_Kihon_ViewModel.Selected_発注者マスター.get基準_単価名)) OrElse
                (_Kihon_ViewModel.Selected_発注者マスター.歩掛年度ルール = "国交省") OrElse
                appropriate_year.歩掛年度.EndsWith("改訂)") OrElse
                appropriate_year.歩掛年度 Like ("平成*年度土木+平成*年度水道") OrElse
                appropriate_year.歩掛年度 Like ("平成*年度土木(経費)+平成*年度水道") OrElse
                _Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール.StartsWith("広島県") OrElse
                _Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール.StartsWith("岡山") OrElse
                _Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール = "上水早着版" Or
                _Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール = "三原市_単価適用日_2016/04以降319パッケージ版" _
                Or _Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール = "福山市_単価適用日_2016/04以降319パッケージ版" Or (_Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール.StartsWith("広島市") And _Kihon_ViewModel.Selected_単価適用日 >= 201707) Then '広島市 2017/7までは猶予あり。以降v7に切替。
                        lst歩掛年月日全て_search = lst歩掛年月日全て_search.Where(Function(c) c.歩掛年月日 < appropriate_year.歩掛年月日)
                    Else
                        lst歩掛年月日全て_search = lst歩掛年月日全て_search.Where(Function(c) c.歩掛年月日 <= appropriate_year.歩掛年月日)
                    End If
                    If lst歩掛年月日全て_search.Count > 0 Then
                        ' The date ComboBox shows only the rows that survive the filter, labelled
                        ' by DispLabel.
                        ComboBox_歩掛年月日.ItemsSource = lst歩掛年月日全て_search.ToList
                        ComboBox_歩掛年月日.DisplayMemberPath = "DispLabel"
                        ' The item preselected in the date ComboBox is the first row of the chosen
                        ' year, but the view model receives appropriate_year itself. The 経費区分
                        ' selector is then reloaded for that date.
                        Dim CBFirst = lst歩掛年月日全て_search.Where(Function(c) c.歩掛年度 = lst歩掛年度search.First.歩掛年度).FirstOrDefault
                        If CBFirst IsNot Nothing Then
                            ComboBox_歩掛年月日.SelectedItem = CBFirst
                        End If
                        _Kihon_ViewModel.Selected_歩掛年月日 = appropriate_year
                        Select_View_ComboBox_経費区分.ViewModel.歩掛年月日 = appropriate_year.歩掛年月日
                        Select_View_ComboBox_経費区分.getItemsSource()
                    End If
                Else
                    ' No earlier year qualifies, so both ComboBoxes and the view-model selections
                    ' are cleared.
                    ComboBox_歩掛年度.SelectedItem = Nothing
                    ComboBox_歩掛年月日.SelectedItem = Nothing
                    _Kihon_ViewModel.Selected_歩掛年月日 = Nothing
                    _Kihon_ViewModel.Selected_工種別歩掛年度 = Nothing
                End If
                If appropriate_year Is Nothing Then
                    If DropDownOpen = True Then
                        Dispatcher.BeginInvoke(New Action(Sub() ComboBox_歩掛年度.IsDropDownOpen = True), DispatcherPriority.Loaded)
                        DropDownOpen = False
                    End If
                End If
            Else
                ' No row applies: clear everything and, if requested, open the year drop-down
                ' after layout so the user can pick one by hand.
                ComboBox_歩掛年度.SelectedItem = Nothing
                ComboBox_歩掛年月日.SelectedItem = Nothing
                _Kihon_ViewModel.Selected_歩掛年月日 = Nothing
                _Kihon_ViewModel.Selected_工種別歩掛年度 = Nothing

                If DropDownOpen = True Then
                    Dispatcher.BeginInvoke(New Action(Sub() ComboBox_歩掛年度.IsDropDownOpen = True), DispatcherPriority.Loaded)
                    DropDownOpen = False
                End If
            End If
            履歴SelectとNew判定()
            ' Re-attaching at Loaded priority lets selection events queued by the updates above
            ' run while the handlers are still detached. Removing before adding keeps each handler
            ' subscribed only once.
            Dispatcher.BeginInvoke(New Action(Sub()
                                                  RemoveHandler ComboBox_歩掛年度.SelectionChanged, AddressOf ComboBox_歩掛年度_SelectionChanged
                                                  AddHandler ComboBox_歩掛年度.SelectionChanged, AddressOf ComboBox_歩掛年度_SelectionChanged
                                                  RemoveHandler ComboBox_歩掛年月日.SelectionChanged, AddressOf ComboBox_歩掛年月日_SelectionChanged
                                                  AddHandler ComboBox_歩掛年月日.SelectionChanged, AddressOf ComboBox_歩掛年月日_SelectionChanged
                                              End Sub), DispatcherPriority.Loaded)
            Return True
        Catch ex As Exception
            ' Logs the message to both the event log and the file log as a warning, restores the
            ' handlers the same way as the success path, and reports failure to the caller.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Dispatcher.BeginInvoke(New Action(Sub()
                                                  RemoveHandler ComboBox_歩掛年度.SelectionChanged, AddressOf ComboBox_歩掛年度_SelectionChanged
                                                  AddHandler ComboBox_歩掛年度.SelectionChanged, AddressOf ComboBox_歩掛年度_SelectionChanged
                                                  RemoveHandler ComboBox_歩掛年月日.SelectionChanged, AddressOf ComboBox_歩掛年月日_SelectionChanged
                                                  AddHandler ComboBox_歩掛年月日.SelectionChanged, AddressOf ComboBox_歩掛年月日_SelectionChanged
                                              End Sub), DispatcherPriority.Loaded)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Returns False for the listed rule and date combinations, or whenever a base price name
    ''' (get基準_単価名) is set, and True otherwise. The caller takes the rule-based branch only on True,
    ''' after the explicit no-match cases have been ruled out.
    ''' </summary>
    Private Function 歩掛によるルール適用する() As Boolean
        Dim int単価適用日 As Integer = _Kihon_ViewModel.Selected_単価適用日
        Dim DemandYmd_tmp As String = int単価適用日 & "01"
        Dim DemandYmd As Date
        ' This uses the current culture rather than ja-JP, e.g. 201604 → "2016/04/01"; an
        ' unparsable value leaves Date.MinValue.
        Date.TryParse(Format(CInt(DemandYmd_tmp), "0000/00/00"), DemandYmd)
        ' The rule-string cases count only when 歩掛年度ルール is non-blank. Inside the parentheses, VB
        ' applies And before Or, so each line is its own alternative; the base price name test
        ' stands outside that requirement.
        If (Not String.IsNullOrWhiteSpace(_Kihon_ViewModel.Selected_発注者マスター.歩掛年度ルール) _
                AndAlso ((_Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール.StartsWith("広島県") Or _Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール.StartsWith("国交省")) And (201510 <= _Kihon_ViewModel.Selected_単価適用日 And _Kihon_ViewModel.Selected_単価適用日 <= 201603) _
                Or (_Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール.StartsWith("国交省") And (DemandYmd.Year >= 2015 And (DemandYmd.Month >= 10 Or (1 <= DemandYmd.Month And DemandYmd.Month <= 3)))) _
                Or (_Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール.StartsWith("広島市") And 201504 <= _Kihon_ViewModel.Selected_単価適用日 And _Kihon_ViewModel.Selected_単価適用日 <= 201509) _
                Or (_Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール.StartsWith("広島市") And _Kihon_ViewModel.Selected_発注者マスター.歩掛年度ルール = "広島市委託") And (201712 <= _Kihon_ViewModel.Selected_単価適用日 And (DemandYmd.Month = 12 Or (1 <= DemandYmd.Month And DemandYmd.Month <= 6))) _
                Or (_Kihon_ViewModel.Selected_発注者マスター.歩掛年月ルール = "広島県農林") And (201910 <= _Kihon_ViewModel.Selected_単価適用日 And _Kihon_ViewModel.Selected_単価適用日 <= 201910) _
                Or (_Kihon_ViewModel.Selected_発注者マスター.歩掛年度ルール = "画面指定") _
                Or _Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール = "上水早着版")) _
                Or (Not String.IsNullOrWhiteSpace(_Kihon_ViewModel.Selected_発注者マスター.get基準_単価名)) Then
            Return False 'つかわない。
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Selects the history entry whose date equals the current Selected_歩掛年月日, or clears the
    ''' history selection if none matches, then sets the New button's visibility. Nothing happens
    ''' when no date is selected.
    ''' </summary>
    Private Sub 履歴SelectとNew判定()
        If _Kihon_ViewModel.Selected_歩掛年月日 IsNot Nothing Then
            Dim lst歩掛年月日全てSearch As IEnumerable(Of Row_歩掛年月日) = _Kihon_ViewModel_歩掛年月日.lst歩掛年度_履歴.Where(Function(c) c.歩掛年月日 = _Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日)
            ' The history handler is detached around the programmatic selection so that syncing
            ' does not trigger a history-driven reload.
            RemoveHandler ComboBox_歩掛年度_履歴.SelectionChanged, AddressOf ComboBox_歩掛年月日_履歴_SelectionChanged
            If lst歩掛年月日全てSearch.Count > 0 Then
                ComboBox_歩掛年度_履歴.SelectedItem = lst歩掛年月日全てSearch.First
            Else
                ComboBox_歩掛年度_履歴.SelectedItem = Nothing
            End If
            AddHandler ComboBox_歩掛年度_履歴.SelectionChanged, AddressOf ComboBox_歩掛年月日_履歴_SelectionChanged
            Button_歩掛年月日_New.Visibility = 歩掛年月日_Newボタンを出すか否か(_Kihon_ViewModel.Selected_歩掛年月日)
        End If
    End Sub

End Class
