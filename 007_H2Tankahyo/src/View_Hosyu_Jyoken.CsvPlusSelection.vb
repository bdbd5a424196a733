' Reacts to selection changes in GcSpreadGrid_CsvPlus by tidying the row just left or entered and
' then filling the side panel for whichever column is now active. First, a row with a blank 基準項目名
' takes its 条件番号 from the row above and gets a fresh editable combo cell. Next, the active column
' name picks which tab, panel and search run, and comma, "=" and "[:]" separated cell text is
' taken apart into controls. _intRoeOld carries the previous active row from one call to the next,
' and gblnEH公土研 switches between two layouts. The helper 検索 adds single search hits to a list the
' handler builds up.
Imports System.Windows
Imports System.Windows.Markup
Imports GrapeCity.Windows.SpreadGrid
Imports System.Windows.Resources
Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports H2Classes.Model
Imports H2Classes.ViewModel

Partial Public Class View_Hosyu_Jyoken
    Inherits System.Windows.Window

#Region "初期設定"


    ''' <summary>
    ''' Windowプロパティ設定　Dictionary
    ''' </summary>



#End Region






#Region "イベント"


    Private Sub GcSpreadGrid_CsvPlus_SelectionChanged(sender As Object, e As EventArgs)

        Try

            Dim vm As New ViewModel_Kensaku
            Dim lstKensakuTaisyoMeisai_Model As New List(Of KensakuTaisyoMeisai_Model)
            Dim skDic As New SkClasses.Common.Dictionary

            ' In Visual Basic, comparing a string to Nothing with = is also True for "", so the
            ' handler stops when the first column's name is unset or empty.
            If GcSpreadGrid_CsvPlus.Columns(0).Name = Nothing Then Exit Sub
            If GcSpreadGrid_CsvPlus.ActiveRowIndex < 0 Then Exit Sub    '2021-08-13
            ' A Nothing in 一覧定義_選択列 becomes a single space. Its length of 1 fails the length > 2
            ' test further down, and splitting " " on "=" gives one part, so that path clears the
            ' cell to "".
            If IsNothing(GcSpreadGrid_CsvPlus.Cells(GcSpreadGrid_CsvPlus.ActiveRowIndex, "一覧定義_選択列").Value) Then
                GcSpreadGrid_CsvPlus.Cells(GcSpreadGrid_CsvPlus.ActiveRowIndex, "一覧定義_選択列").Value = " "
            End If
            ComboBox_spKubun.IsDropDownOpen = False


            Dim w_ViewModel_Hosyu_Jyoken As New ViewModel_Hosyu_Jyoken

            Dim intSqlLineF As Integer = -1
            ' The row just left is checked first. For example, moving from row 3 with a blank
            ' 基準項目名 to row 5 copies row 2's 条件番号 into row 3 and sets intSqlLineF to 3. Row 0 is
            ' never changed, because it has no row above to copy from.
            If _intRoeOld > 0 AndAlso (GcSpreadGrid_CsvPlus.ActiveRowIndex <> _intRoeOld And String.IsNullOrWhiteSpace(GcSpreadGrid_CsvPlus.Cells(_intRoeOld, "基準項目名").Value)) Then
                GcSpreadGrid_CsvPlus.Cells(_intRoeOld, "条件番号").Value = GcSpreadGrid_CsvPlus.Cells(_intRoeOld - 1, "条件番号").Value
                intSqlLineF = _intRoeOld
            ElseIf GcSpreadGrid_CsvPlus.ActiveRowIndex > 0 AndAlso (GcSpreadGrid_CsvPlus.ActiveRowIndex <> _intRoeOld And String.IsNullOrWhiteSpace(GcSpreadGrid_CsvPlus.Cells(GcSpreadGrid_CsvPlus.ActiveRowIndex, "基準項目名").Value)) Then
                GcSpreadGrid_CsvPlus.Cells(GcSpreadGrid_CsvPlus.ActiveRowIndex, "条件番号").Value = GcSpreadGrid_CsvPlus.Cells(GcSpreadGrid_CsvPlus.ActiveRowIndex - 1, "条件番号").Value
                intSqlLineF = GcSpreadGrid_CsvPlus.ActiveRowIndex
            End If
            ' The current row is saved so the next call can treat it as the row just left.
            _intRoeOld = GcSpreadGrid_CsvPlus.ActiveRowIndex

            ' intSqlLineF stays -1 unless one of the two branches above copied a 条件番号, so the
            ' combo cell is rebuilt only for that row.
            If intSqlLineF > -1 Then
                Dim str選択項目1 As String = ""

                w_ViewModel_Hosyu_Jyoken.Make_Dic選択項目(GcSpreadGrid_CsvPlus.Cells(intSqlLineF, "条件番号").Value, "基準項目名", _lstJyokenClass, str選択項目1)

                Dim combobox2 As New ComboBoxCellType
                combobox2.AutoOpenDropDown = True
                combobox2.IsEditable = True
                ' The choices are str選択項目1 split on vbCrLf, so each line becomes one drop-down
                ' item.
                combobox2.ItemsSource = Split(str選択項目1, vbCrLf)
                GcSpreadGrid_CsvPlus.Cells(intSqlLineF, "基準項目名").CellType = combobox2

            End If

            Dim strパラメータ As String = GcSpreadGrid_CsvPlus.Cells(GcSpreadGrid_CsvPlus.ActiveRowIndex, "パラメータ").Value
            ' The edit text shows the パラメータ value only while that column is active; any other
            ' column clears it.
            If GcSpreadGrid_CsvPlus.ActiveRowIndex > -1 AndAlso GcSpreadGrid_CsvPlus.ActiveColumn.Name = "パラメータ" Then
                TextBlock_編集.Text = strパラメータ
                Dim 補正 As String = TextBlock_編集.Text        '2021-05-23
            Else
                TextBlock_編集.Text = ""
            End If

            Dim vm_kiso As New ViewModel_Hosyu_kisoItiran
            ' The active column name picks the tab index and which panels show. Any column not
            ' named here hides TabControl_設定 altogether.
            If GcSpreadGrid_CsvPlus.ActiveColumn.Name = "パラメータ" Then
                TabControl_設定.Visibility = Visibility.Visible
                TabControl_設定.SelectedIndex = 2
            ElseIf GcSpreadGrid_CsvPlus.ActiveColumn.Name = "一覧定義" Then
                TabControl_設定.Visibility = Visibility.Visible
                TabControl_設定.SelectedIndex = 0
                StackPanel_一覧定義選択.Visibility = Visibility.Visible
                TextBox_検索コード.Text = ""

                If GcSpreadGrid_CsvPlus.ActiveCell.Value IsNot Nothing Then
                    Dim str階層APP As String = ""
                    Dim str階層SM As String = ""
                    Dim str階層SS As String = "" '2020-06-23
                    Dim strシート名 As String = ""

                    Label_spKubun.Visibility = Visibility.Collapsed
                    ComboBox_spKubun.Visibility = Visibility.Collapsed
                    ComboBox_spKubun.Visibility = Visibility.Collapsed


                    ' The trimmed cell text is searched. The hierarchy strings are handed in
                    ' empty, and whatever they hold afterwards goes to 検索結果表示 along with the hits.
                    lstKensakuTaisyoMeisai_Model = vm_kiso.一覧定義検索(_dic設定, GcSpreadGrid_CsvPlus.ActiveCell.Value.trim, _str一覧定義_全, _lst検索対象, str階層SM, strシート名, str階層APP, str階層SS, _dic階層All)
                    検索結果表示(str階層APP, str階層SM, str階層SS, lstKensakuTaisyoMeisai_Model)
                End If
            ElseIf GcSpreadGrid_CsvPlus.ActiveColumn.Name = "一覧定義_選択列" Then      '2021-12-09 SPコード毎選択リストに対応
                TabControl_設定.Visibility = Visibility.Visible
                StackPanel_一覧定義選択.Visibility = Visibility.Visible
                TextBox_検索コード.Text = ""

                ' With gblnEH公土研 set, the cell is shown in the _旧 controls and no search runs.
                ' Otherwise the other branch parses the cell and runs searches.
                If gblnEH公土研 Then
                    TabControl_設定.SelectedIndex = 1
                    ' The flag is raised before each of the three controls is cleared and lowered
                    ' only after the last one.
                    _blnTextBox_コード_一覧定義_TextChangedF = True
                    ComboBox_spKubun_旧.Text = ""
                    _blnTextBox_コード_一覧定義_TextChangedF = True
                    TextBox_タイトル名_旧.Text = ""
                    _blnTextBox_コード_一覧定義_TextChangedF = True
                    TextBox_コード_一覧定義_旧.Text = ""
                    _blnTextBox_コード_一覧定義_TextChangedF = False

                    '2021-11-19
                    If GcSpreadGrid_CsvPlus.ActiveCell.Value IsNot Nothing AndAlso GcSpreadGrid_CsvPlus.ActiveCell.Value.length > 2 Then
                        Dim strA As String = Split(GcSpreadGrid_CsvPlus.ActiveCell.Value.trim, ",")(0)
                        If Not String.IsNullOrWhiteSpace(Split(strA, "=")(0)) Then
                            ComboBox_spKubun_旧.SelectedItem = Split(strA, "=")(0)
                            For Each item In ComboBox_spKubun_旧.ItemsSource
                                If item.Name = Split(strA, "=")(0) Then
                                    ComboBox_spKubun_旧.Text = item.Disp
                                    Exit For
                                End If
                            Next

                            If Split(strA, "=").Count > 1 Then
                                strA = Split(strA, "=")(1)
                                ' Visual Basic's Split treats "[:]" as a literal three-character
                                ' delimiter, not a pattern.
                                If Split(strA, "[:]").Count > 1 Then

                                    TextBox_タイトル名_旧.Text = Split(strA, "[:]")(0)
                                    TextBox_コード_一覧定義_旧.Text = skData.skReplace(Split(strA, "[:]")(1), ":", vbCrLf)
                                End If
                            End If
                        End If
                    End If
                Else
                    If GcSpreadGrid_CsvPlus.ActiveCell.Value IsNot Nothing Then
                        TabControl_設定.SelectedIndex = 0
                        Label_spKubun.Visibility = Visibility.Visible
                        ComboBox_spKubun.Visibility = Visibility.Visible

                        Dim str階層APP As String = ""
                        Dim str階層SM As String = ""
                        Dim str階層SS As String = "" '2020-06-23
                        Dim strシート名 As String = ""

                        Dim w1 As String() = Split(GcSpreadGrid_CsvPlus.ActiveCell.Value, ",")

                        Dim strフラグ_コード作成 As String = ""

                        ' Only a first comma part with exactly one "=" is parsed. Anything else,
                        ' such as the " " placed earlier, clears the title, the combo, the code
                        ' grid and the cell.
                        If Split(w1(0), "=").Count = 2 Then
                            strフラグ_コード作成 = Split(w1(0), "=")(1)

                            ' Values starting with "定義_" go through ComboBox_一覧定義選択_sub with that
                            ' prefix removed. Title, combo and search are set just below either
                            ' way.
                            If strフラグ_コード作成.StartsWith("定義_") Then
                                '2022-01-08　旧データ対応
                                Me.ComboBox_一覧定義選択_sub(skData.skReplace(strフラグ_コード作成, "定義_", ""))
                                TextBox_タイトル名.Text = Split(strフラグ_コード作成, "[:]")(0)
                            Else
                                If Split(strフラグ_コード作成, "[:]").Count > 1 Then
                                    Dim lstKensakuTaisyoMeisai_Model1 As New List(Of KensakuTaisyoMeisai_Model)
                                    Dim w11 As String() = Split(Split(strフラグ_コード作成, "[:]")(1), ":")


                                    ' Each code entry must be at least 4 characters after
                                    ' trimming, and its first 3 are dropped. For example
                                    ' "abcXYZ[条件]c" calls 検索("XYZ", list, "c").
                                    For Each ww In w11
                                        If String.IsNullOrWhiteSpace(ww) OrElse ww.Trim.Length < 4 Then Continue For
                                        Dim str条件 As String = ""
                                        If (Split(ww, "[条件]").Count = 2) Then
                                            str条件 = Split(ww, "[条件]")(1)
                                            ww = Split(ww, "[条件]")(0)
                                        End If
                                        lstKensakuTaisyoMeisai_Model1 = 検索(ww.Trim.Substring(3), lstKensakuTaisyoMeisai_Model1, str条件)


                                    Next
                                    ' The grid is bound to the list built up across the loop; each
                                    ' 検索 call returns the list it was given, with at most one item
                                    ' added.
                                    GcSpreadGrid_コード_一覧定義.ItemsSource = lstKensakuTaisyoMeisai_Model1
                                End If
                            End If

                            ComboBox_spKubun.Text = Split(w1(0), "=")(0)
                            TextBox_タイトル名.Text = Split(strフラグ_コード作成, "[:]")(0)

                            lstKensakuTaisyoMeisai_Model = vm_kiso.一覧定義検索(_dic設定, strフラグ_コード作成.Trim, _str一覧定義_全, _lst検索対象, str階層SM, strシート名, str階層APP, str階層SS, _dic階層All)
                            検索結果表示(str階層APP, str階層SM, str階層SS, lstKensakuTaisyoMeisai_Model)
                        Else
                            TextBox_タイトル名.Text = ""
                            ComboBox_spKubun.Text = ""
                            Dim lstKensakuTaisyoMeisai_Model1 As New List(Of KensakuTaisyoMeisai_Model)
                            GcSpreadGrid_コード_一覧定義.ItemsSource = lstKensakuTaisyoMeisai_Model1
                            GcSpreadGrid_CsvPlus.ActiveCell.Value = ""
                        End If
                    End If
                End If
            ElseIf GcSpreadGrid_CsvPlus.ActiveColumn.Name = "置換明細コード" Then
                TabControl_設定.Visibility = Visibility.Visible
                TabControl_設定.SelectedIndex = 0
                StackPanel_一覧定義選択.Visibility = Visibility.Collapsed
                TextBox_検索コード.Text = GcSpreadGrid_CsvPlus.ActiveCell.Value

                If GcSpreadGrid_CsvPlus.ActiveCell.Value IsNot Nothing AndAlso _lstKensakuTaisyoMeisai IsNot Nothing Then

                    Dim str階層APP As String = ""
                    Dim str階層SM As String = ""
                    Dim strシート名 As String = ""
                    ' The search is driven through dic設定, with method "M" and empty 階層 and 評価順.
                    ' The keyword is the trimmed code: for "ABC" the query is
                    ' "区分=コード;階層=;キーワード=ABC;除外キーワード=;単位".
                    Dim str検索方法 As String = "M"
                    Dim str階層 As String = ""
                    Dim str評価順 As String = ""

                    skDic.ValueSet(dic設定, "検索方法", str検索方法)
                    skDic.ValueSet(dic設定, "階層", str階層)
                    skDic.ValueSet(dic設定, "評価順", str評価順)

                    lstKensakuTaisyoMeisai_Model = vm.一覧定義検索実行(_lst検索対象, "区分=コード;階層=;キーワード=" & TextBox_検索コード.Text.Trim & ";除外キーワード=;単位", strシート名, str階層APP, str階層SM, dic設定, _dic階層All)
                    検索結果表示(str階層APP, str評価順, str階層SM, lstKensakuTaisyoMeisai_Model)
                End If
            Else
                TabControl_設定.Visibility = Visibility.Collapsed
            End If

            ' The result grids replace the edit text for the three search columns, unless
            ' gblnEH公土研 is set; in that case their visibility is left as it was.
            If GcSpreadGrid_CsvPlus.ActiveColumn.Name = "置換明細コード" OrElse GcSpreadGrid_CsvPlus.ActiveColumn.Name = "一覧定義" _
                OrElse GcSpreadGrid_CsvPlus.ActiveColumn.Name = "一覧定義_選択列" Then
                If Not gblnEH公土研 Then
                    ExDataGrid_検索結果.Visibility = Visibility.Visible
                    Grid_検索結果.Visibility = Visibility.Visible
                    TextBlock_編集.Visibility = Visibility.Collapsed
                End If
            Else
                ExDataGrid_検索結果.Visibility = Visibility.Collapsed
                Grid_検索結果.Visibility = Visibility.Collapsed
                TextBlock_編集.Visibility = Visibility.Visible

            End If
            TextBlock_項目名.Text = GcSpreadGrid_CsvPlus.ActiveColumn.Name.Substring(0)
            TextBlock_説明.Text = w_ViewModel_Hosyu_Jyoken.Disp説明(GcSpreadGrid_CsvPlus.ActiveColumn.Name)

        Catch ex As Exception
            ' A failure is logged to both the event log and the file log and reported in a message
            ' box, and the handler then returns normally.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("GcSpreadGrid_CsvPlus_SelectionChanged　に失敗しました")
        End Try

    End Sub


    ''' <summary>
    ''' Looks up one code and, when it matches, adds the first hit to the caller's list and returns
    ''' that same list.
    ''' </summary>
    Private Function 検索(ByVal strRec As String, lstKensakuTaisyoMeisai_Model As List(Of KensakuTaisyoMeisai_Model), Optional str条件 As String = "") As List(Of KensakuTaisyoMeisai_Model)

        Try
            Dim lstKensakuTaisyoMeisai_Model2 As New List(Of KensakuTaisyoMeisai_Model)
            Dim str検索語句 As String = strRec
            Dim str評価順 As String = ""
            Dim str検索方法 As String = ""
            Dim str階層 As String = ""

            検索コード(str検索語句, lstKensakuTaisyoMeisai_Model2, str検索方法, str評価順, str階層)

            ' Only codes longer than 5 characters are added, so "XYZ" (length 3) finds nothing to
            ' add even when 検索コード returns hits.
            If lstKensakuTaisyoMeisai_Model2.Count > 0 AndAlso strRec.Length > 5 Then
                lstKensakuTaisyoMeisai_Model2(0).A001 = strRec
                ' Three spaces are appended so the three one-character Substring calls never run
                ' past the end. For example, "" gives " ", " ", " " and "xy" gives "x", "y", " ".
                Dim wA6_7_8 As String = skData.PrmGet(lstKensakuTaisyoMeisai_Model2(0).M900, "A6_7_8") & "   "
                lstKensakuTaisyoMeisai_Model2(0).A006 = wA6_7_8.Substring(0, 1)
                lstKensakuTaisyoMeisai_Model2(0).A007 = wA6_7_8.Substring(1, 1)
                lstKensakuTaisyoMeisai_Model2(0).A008 = wA6_7_8.Substring(2, 1)
                lstKensakuTaisyoMeisai_Model2(0).条件 = str条件
                lstKensakuTaisyoMeisai_Model.Add(lstKensakuTaisyoMeisai_Model2(0))
            End If


            Return lstKensakuTaisyoMeisai_Model
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("検索　に失敗しました")
        End Try

        ' Reached only after an exception. The loop in the handler assigns this empty list back,
        ' so it keeps only the hits added after that point.
        Return New List(Of KensakuTaisyoMeisai_Model)
    End Function

#End Region


End Class
