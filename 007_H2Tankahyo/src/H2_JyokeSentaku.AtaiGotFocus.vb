' Handles focus entering a value combo box in the condition grid dgrJyoken. It builds the
' candidate list for the current row, then either fills the row itself and moves on, or opens the
' dropdown with the earlier choice preselected. Rows must be filled top to bottom, so an earlier
' visible row with an empty condition takes the focus instead. ComboBoxList supplies the base
' list; for rows whose title contains 一覧, the list is extended or replaced through the view model.
' The list's size and first entry decide among real-number input, the unit-price dialog, advancing
' via JyokenNext and an open dropdown, all working on shared window fields such as
' _lstJyokenMeisai, _dic設定 and _int条件再設定F.
Option Explicit On

Imports H2.Tankahyo
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Threading
Imports DORVEVIA.Select.H2_SP_KariSekkeiSyubetu
Imports DORVEVIA.Tankahyo.H2_Functions
Imports DORVEVIA.Tankahyo.H2_SP_KariSekkeiSyubetu
Imports H2Classes.Model
Imports H2Classes.ServerAccess
Imports H2Classes.TankaLibrary.Classes
Imports SkClasses.WPF.Windows.Controls

Partial Public Class H2_JyokeSentaku
    Inherits System.Windows.Window

' (fields and controls of this piece stand in H2_JyokeSentaku.xaml.vb and the XAML)

#Region "Atai_cbx_GotFocus(実装)"
    ''' <summary>
    ''' sender is used late-bound as the combo box: Visibility, IsEditable, ItemsSource and
    ''' IsDropDownOpen are set on it directly.
    ''' </summary>
    Private Sub Atai_cbx_GotFocus(sender As Object, e As RoutedEventArgs)
        Try

            ' Index to preselect in the opened dropdown; stays -1 when there is no previous value
            ' or no entry matches it.
            Dim intSelIndex As Integer = -1

            ' No list is built while _intClose is 1 or in the chikan and syousai result modes;
            ' AndAlso binds tighter than Or, so the null test guards only the mode checks.
            If _intClose = 1 Or _resultMode IsNot Nothing AndAlso (_resultMode = "chikan" Or _resultMode.Contains("syousai")) Then
                Return
            End If

            'add beg 2021/11/28 要望対応
            If IsNothing(dgrJyoken.CurrentItem) Then
                Return
            End If
            'add end 2021/11/28

            Dim _intKomoku As Integer = dgrJyoken.CurrentItem.行

            ' The row's previous condition, used later to preselect an entry; left empty when
            ' gblnEH公土研 is set or the row number is past the end of _lstJyokenMeisai.
            Dim _strPrev As String = ""
            If (gblnEH公土研 = False) AndAlso _lstJyokenMeisai.Count > _intKomoku Then
                _strPrev = _lstJyokenMeisai(_intKomoku).選択条件
            End If

            Dim H2_ViewModel As H2_ViewModelClass = New H2_ViewModelClass
            Dim lst As New List(Of ListClass)

            If dgrJyoken.CurrentItem Is Nothing Then
                Return
            End If

            ' Rows with a blank title get no combo list.
            If dgrJyoken.CurrentItem.タイトル = "" Then
                Return
            End If
            ' Enforces top-down entry: the first row above the current one with an empty condition
            ' and a visible combo gets the focus at column 2, e.g. focusing row 5 while row 3 is
            ' blank jumps back to row 3.
            For i As Integer = 0 To _lstJyokenMeisai.Count - 1
                If dgrJyoken.CurrentItem.行 = i Then
                    Exit For
                End If
                If dgrJyoken.Items(i).選択条件 = "" And dgrJyoken.Items(i).CbxDisp = "Visible" Then
                    H2_ViewModel.DataGridSelectCell(dgrJyoken, i, 2, True)
                    Return
                End If
            Next

            ' iAdd is zero, so intIndex equals the row number; it is still passed on to 実数入力 and
            ' JyokenNext.
            Dim intIndex As Integer = dgrJyoken.CurrentItem.行
            Dim iAdd As Integer = 0
            intIndex -= iAdd

            ' Rows beyond _intMaxRow_Jyoken get no base list from ComboBoxList.
            If intIndex <= _intMaxRow_Jyoken Then
                ComboBoxList(intIndex, lst) '(行数)
            End If


            Dim strJyokenName As String
            ' For 一覧 rows the selection definitions are re-evaluated and package details reloaded
            ' first; a failed load only shows a message, and processing goes on.
            If InStr(dgrJyoken.CurrentItem.タイトル, "一覧") <> 0 Then
                '判定式を評価して条件の一覧定義選択を再評価
                H2_ViewModel.判定式を評価して条件の一覧定義選択を再評価(_lstJyokenMeisai, _dic設定)
                Dim obj As New H2_SP_JyokenJIdo
                Dim dic1 As New Dictionary(Of String, String)
                If Not obj.Yomikomi_SekoP_Meisai(dic1, _lstTankahyoMeisai, _dic設定) Then
                    MessageBox.Show("施工パッケージ明細データ読込(SekoP_MeisaiYomikomi)に失敗しました")
                End If

                ' With the display flag at 0, a single 単価の選択 entry is appended, which later opens
                ' the unit-price dialog; otherwise KisoItiranHyoji's result replaces the list.
                If _dic設定("単価一覧コンボリスト表示機能使用フラグ") = 0 Then
                    lst.Add(New ListClass(1, "単価の選択", "単価の選択"))
                Else
                    If Not dgrJyoken.CurrentItem Is Nothing Then
                        strJyokenName = ""
                        lst = H2_ViewModel.KisoItiranHyoji("一覧確認", strJyokenName, dgrJyoken.CurrentItem.タイトル, _strHacyusya, 0, _lstKisotankaItiran, _lstJyoken, _lstTankahyoShiki, _lstTankahyoHyodai, _lstTankahyoMeisai, _lstTankahyoHensu, _lstKisoTanka, _lstJyokenMeisai, Me._IsEnableItiranSentakuGakysyu, Me._strJyoken, Me._intMaxRow_Jyoken, Me._dicSelectedJoken, Me._dicHosei, Me._dicShiki_Hosei_Moji, Me._dicAtaiKijyun, Me._dicAtaiTiku, Me._dic設定, gdic発注者別_基準単価, _intKomoku)

                    End If
                End If
            End If

            ' An empty list hides the combo and makes it read-only, so the row takes no input.
            If lst.Count = 0 Then
                sender.Visibility = Visibility.Hidden
                sender.IsEditable = False
                Return
            Else
                sender.IsEditable = True
                sender.Visibility = Visibility.Visible
            End If

            ' Real-number-input case; for 下層路盤 price tables, any list whose first entry starts
            ' with 実数入力 qualifies.
            If (lst.Count = 1 And InStr(lst(0).Name, "実数入力")) <> 0 OrElse (H2_ViewModel.下層路盤_判定(gstr単価表コード) AndAlso lst(0).Name.StartsWith("実数入力")) Then

                実数入力(intIndex, iAdd, lst(0))

                If H2_ViewModel.下層路盤_判定(gstr単価表コード) Then
                    ' The condition needs a colon before "(実数入力": from "A:B(実数入力…" the segment B
                    ' is passed to 実数入力判定 with a rebuilt list; without a colon the indexing throws
                    ' and the catch block logs it.
                    Dim str選択条件() As String = Split(_lstJyokenMeisai(intIndex).選択条件, "(実数入力")
                    Dim str選択条件最後 As String = Split(str選択条件(0), ":")(1)

                    Dim obj As New H2_SP_JyokenJIdo
                    Call ComboBoxList(intIndex, lst)
                    Call obj.実数入力判定(lst, Me._lstJyokenMeisai, str選択条件最後, _intKomoku, "", _dic設定)
                    Me._int条件再設定F = 1

                End If

                ' If _int条件再設定F is still 0, intIndex is forced to 18 so JyokenNext continues from
                ' index 19; otherwise it continues from the next row.
                If _int条件再設定F = 0 Then
                    intIndex = 18
                    JyokenNext(_strHacyusya, intIndex + 1, iAdd)
                Else
                    JyokenNext(_strHacyusya, intIndex + 1, iAdd)
                End If
                Return

            ElseIf lst.Count = 1 And InStr(lst(0).Name, "単価の選択") And _dic設定("単価一覧コンボリスト表示機能使用フラグ") = 0 Then
                If Not dgrJyoken.CurrentItem Is Nothing Then

                    ' Shows the unit-price list with an empty mode; 各種選択 then applies the row's
                    ' condition, the stored old value is cleared and the cell in row
                    ' Jyoken_Saisyugyo is selected.
                    Call H2_ViewModel.KisoItiranHyoji("", "", dgrJyoken.CurrentItem.タイトル, _strHacyusya, 0, _lstKisotankaItiran, _lstJyoken, _lstTankahyoShiki, _lstTankahyoHyodai, _lstTankahyoMeisai, _lstTankahyoHensu, _lstKisoTanka, _lstJyokenMeisai, Me._IsEnableItiranSentakuGakysyu, Me._strJyoken, Me._intMaxRow_Jyoken, Me._dicSelectedJoken, Me._dicHosei, Me._dicShiki_Hosei_Moji, Me._dicAtaiKijyun, Me._dicAtaiTiku, Me._dic設定, gdic発注者別_基準単価, _intKomoku)

                    Call H2_ViewModel.各種選択(_lstTankahyoMeisai, _lstJyokenMeisai, _lstJyoken, _lstKisoTanka, intIndex, _lstJyokenMeisai(intIndex).選択条件, "0", _lstJyokenMeisai(intIndex).選択条件, _resultMode, _dic設定, TabControl1.SelectedIndex)
                    _strJyoken_Old(intIndex) = ""
                    H2_ViewModel.DataGridSelectCell(dgrJyoken, Jyoken_Saisyugyo, 1, False)


                    ' Reads the following entry of _lstJyokenMeisai. If it is another 一覧 row or
                    ' untitled while list-selection learning is off, the reset flag is set and
                    ' processing jumps to index 19.
                    If _lstJyokenMeisai(intIndex + 1).タイトル.Contains("の一覧") OrElse String.IsNullOrWhiteSpace(_lstJyokenMeisai(intIndex + 1).タイトル) Then
                        If Me._IsEnableItiranSentakuGakysyu = False Then
                            _int条件再設定F = 1
                            intIndex = 18
                            JyokenNext(_strHacyusya, intIndex + 1, iAdd)
                            Return
                        End If
                    End If
                    JyokenNext(_strHacyusya, intIndex + 1, iAdd)
                    Return
                End If

            Else
                ' A single entry without 各種 is a fixed value: nothing is shown and focus advances
                ' to the next row.
                If lst.Count = 1 AndAlso lst(0).Name.Contains("各種") = False Then ' 値の設定 の場合
                    JyokenNext(_strHacyusya, intIndex + 1, iAdd)
                Else

                    ' Only the first entry loses its ★定 marker, in both Disp and Name.
                    If lst.Count > 0 AndAlso Not IsNothing(lst(0).Disp) Then
                        lst(0).Disp = skData.skReplace(lst(0).Disp, "★定", "")
                        lst(0).Name = skData.skReplace(lst(0).Name, "★定", "")
                    End If

                    sender.ItemsSource = lst
                    '値が入っている場合
                    If String.IsNullOrEmpty(_strPrev) = False Then

                        Dim str = ""
                        Dim lstPrev As ListClass = Nothing

                        ' For 一覧 rows a stored "a:b" is matched as display text "a/b"; a leading
                        ' colon gives "/b" and a trailing one "a/". The direct-price entry matches
                        ' any stored value containing both 各種 and 直接単価入力.
                        If Not dgrJyoken.CurrentItem Is Nothing AndAlso InStr(dgrJyoken.CurrentItem.タイトル, "一覧") <> 0 Then
                            If _strPrev.Contains(":") Then
                                Dim intFind As Integer = _strPrev.IndexOf(":")
                                Select Case intFind
                                    Case 0
                                        str = "/" & _strPrev.Substring(intFind + 1, _strPrev.Length - intFind - 1)
                                    Case _strPrev.Length - 1
                                        str = _strPrev.Substring(0, intFind) & "/"
                                    Case Else
                                        str = _strPrev.Substring(0, intFind) & "/" & _strPrev.Substring(intFind + 1, _strPrev.Length - intFind - 1)
                                End Select
                            Else

                                str = _strPrev

                            End If
                            For Each itm In lst
                                If itm.Disp = str Then
                                    lstPrev = itm
                                    Exit For
                                Else
                                    If IsNothing(itm.Disp) = False AndAlso itm.Disp.Trim = "(各種) 直接単価入力" AndAlso str.Contains("各種") AndAlso str.Contains("直接単価入力") Then
                                        lstPrev = itm
                                        Exit For
                                    End If
                                End If
                            Next
                        Else
                            ' Other rows compare only the text before the first "[,]", so "X[,]1"
                            ' matches an entry named "X[,]2".
                            str = Split(_strPrev, "[,]")(0)
                            For Each itm In lst
                                If Split(itm.Name, "[,]")(0) = str Then
                                    lstPrev = itm
                                    Exit For
                                End If
                            Next
                        End If

                        If lstPrev IsNot Nothing Then
                            intSelIndex = lst.IndexOf(lstPrev)
                        End If
                    End If

                    ' The PDF condition display is set up only when the star-removal dictionary
                    ' has entries, the document-detail flag is する and the detail button is not yet
                    ' visible.
                    If Me._dic設定.ContainsKey("dic星消去_発注図書明細チェック") AndAlso TypeOf Me._dic設定("dic星消去_発注図書明細チェック") Is Dictionary(Of String, String) Then
                        If Me._dic設定("dic星消去_発注図書明細チェック").count > 0 AndAlso Me._dic設定("発注図書の明細表示機能使用フラグ") = "する" Then
                            If Me.Button_発注図書明細_明細.Visibility <> Visibility.Visible Then
                                Call PDF条件表示設定()
                            End If
                        End If
                    End If
                    ' Atai_cbx_GotFocusOpen applies intSelIndex at SystemIdle priority, after the
                    ' dispatcher finishes higher-priority work such as rendering the opened
                    ' dropdown.
                    sender.IsDropDownOpen = True
                    Dispatcher.BeginInvoke(New Action(Sub() Atai_cbx_GotFocusOpen(sender, intSelIndex)), DispatcherPriority.SystemIdle)
                End If

            End If

        Catch ex As Exception
            ' Only the message goes to the event log and the file log; the handler then returns
            ' without rethrowing.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

    End Sub
#End Region

End Class
