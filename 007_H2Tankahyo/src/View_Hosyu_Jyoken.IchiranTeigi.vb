' Window-side logic for choosing and editing the list definitions that feed the CSV Plus grid. The
' code, keyword and definition searches each put conditions into a settings dictionary and run a
' view-model search. They then pass the result rows and statistics to 検索結果表示, which fills the
' results grid and the status labels. Double-clicking a result writes its A010 into the active CSV
' Plus cell, while 一覧定義_SS更新 rewrites that cell's comma-separated 区分=タイトル[:]codes entries from the
' code grid. Most handlers catch exceptions and log them as warnings to both the event log and the
' file log, and OK and Cancel close the dialog through DialogResult.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports GrapeCity.Windows.SpreadGrid
Imports H2.Select
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports SkClasses.WPF.Windows.Controls
Imports SkClasses.WPF.Windows.SpreadGrid

Partial Public Class View_Hosyu_Jyoken
    Inherits System.Windows.Window


#Region "コンボボックス【基準コード】【CSV Plus項目】【区分】"
#End Region
#Region "str一覧定義_全 "
#End Region
#Region "_str一覧定義_選択"
#End Region

#Region "_lstKensakuTaisyoMeisai"
#End Region

#Region "_lst検索対象 "
#End Region


    ''' <summary>
    ''' Rewrites the active CSV Plus cell, which holds comma-separated entries shaped
    ''' 区分=タイトル[:]codes, so that the entry for strKubun matches the code grid. An existing entry
    ''' keeps its position, and a missing one is appended at the end. Example: the cell
    ''' "D01=A[:]x,B02=B[:]y" with strKubun "B02 : text" replaces only the second entry, giving
    ''' "D01=A[:]x,B02=&lt;title&gt;[:]&lt;codes&gt;".
    ''' </summary>
    Private Sub 一覧定義_SS更新(strKubun As String, GcSpreadGrid_コード_一覧定義1 As ExGcSpreadGrid, TextBox_コード_一覧定義_旧_Text As String, strタイトル名 As String)
        Try

            ' The length test runs on the raw combo text, before the description after ":" is cut
            ' off, so any value shorter than three characters is ignored.
            If strKubun.Length < 3 Then Exit Sub

            '区分のみにする
            strKubun = Split(strKubun, ":")(0).Trim


            ' Only the definition-selection column holds these entries, so nothing happens while
            ' any other column is active.
            If GcSpreadGrid_CsvPlus.ActiveColumn.Name.Trim <> "一覧定義_選択列" Then
                Exit Sub
            End If

            If String.IsNullOrWhiteSpace(strKubun) Then
                MessageBox.Show("基準コードが選択されていません。基準コードを指定して一覧定義を選択してください。　例　D019050216021000000000　B0K00000-CB000000-02　")
                Exit Sub
            End If


            'ABC=XXX
            'BCD=SSS[:]
            ' の時
            Dim arr = Split(GcSpreadGrid_CsvPlus.ActiveCell.Value, ",")
            ' blnFlg records whether an entry for this 区分 already existed; if it stays False, a
            ' new entry is appended below.
            Dim blnFlg As Boolean = False
            For i As Integer = 0 To arr.Count - 1
                ' An entry matches only when it splits into exactly two parts on "=" and its
                ' trimmed key equals the 区分. An entry whose text holds a second "=" does not
                ' match, so a new entry is appended instead.
                If Split(arr(i), "=").Count = 2 AndAlso
                    Not String.IsNullOrWhiteSpace(strKubun) AndAlso
                    Split(arr(i), "=")(0).Trim = strKubun.Trim Then

                    ' A missing or empty code grid blanks the entry, and the rebuild loop below
                    ' drops blank entries, so the 区分 disappears from the cell.
                    If IsNothing(GcSpreadGrid_コード_一覧定義1) OrElse
                        GcSpreadGrid_コード_一覧定義1.RowCount = 0 Then
                        arr(i) = ""
                    Else
                        Dim cols As String = ""
                        'エンジニアリング会社　土研　定義の確認
                        If H2_SP_Yobidashi.gblnEH公土研 Then
                            Dim tmp定義 As String = TextBox_コード_一覧定義_旧_Text
                            If String.IsNullOrWhiteSpace(tmp定義) Then
                                arr(i) = ""
                            Else
                                Dim aa = Split(tmp定義, vbCrLf)
                                For Each item In aa
                                    If Not String.IsNullOrWhiteSpace(item) Then
                                        If Not String.IsNullOrWhiteSpace(cols) Then cols = cols & ":"
                                        cols = cols & Split(item, ":")(0).Trim
                                    End If
                                Next
                            End If
                        Else
                            ' Otherwise the codes come from the grid's bound items. The dictionary
                            ' keeps only the first item for each A001, so a repeated A001 is
                            ' written once. Each code is A006, A007, A008 and A001 joined with no
                            ' separator, then "[条件]" and the condition when one is set.
                            Dim dic一覧定義 As New Dictionary(Of String, String)

                            For Each Item In GcSpreadGrid_コード_一覧定義1.ItemsSource

                                If Not dic一覧定義.ContainsKey(Item.A001) Then
                                    If Not String.IsNullOrWhiteSpace(cols) Then cols = cols & ":"
                                    cols = cols & Item.A006 & Item.A007 & Item.A008 & Item.A001

                                    If Not String.IsNullOrWhiteSpace(Item.条件) Then
                                        cols = cols & "[条件]" & Item.条件
                                    End If
                                    dic一覧定義.Add(Item.A001, "")
                                End If
                            Next
                        End If 'エンジニアリング会社　土研　定義の確認
                        If Not String.IsNullOrWhiteSpace(arr(i)) Then arr(i) = strKubun.Trim & "=" & strタイトル名 & "[:]" & cols

                    End If
                    blnFlg = True
                    Exit For
                End If
            Next

            ' The cell is cleared and rebuilt from the array by joining only non-blank entries
            ' with commas, so blanked entries vanish without leaving empty items between commas.
            GcSpreadGrid_CsvPlus.ActiveCell.Value = ""

            For Each col In arr
                If Not String.IsNullOrWhiteSpace(col) Then
                    If Not String.IsNullOrWhiteSpace(GcSpreadGrid_CsvPlus.ActiveCell.Value) Then
                        GcSpreadGrid_CsvPlus.ActiveCell.Value &= ","
                    End If
                    GcSpreadGrid_CsvPlus.ActiveCell.Value &= col
                End If
            Next


            ' A new entry's codes are the first cell of each code-grid row joined with ":". They
            ' carry none of the A006–A008 prefixes or conditions used when an entry is replaced.
            ' An empty title falls back to the row's 表示項目名 value.
            If Not blnFlg Then


                If Not String.IsNullOrWhiteSpace(GcSpreadGrid_CsvPlus.ActiveCell.Value) Then
                    GcSpreadGrid_CsvPlus.ActiveCell.Value &= ","
                End If

                If String.IsNullOrWhiteSpace(strタイトル名) Then strタイトル名 = GcSpreadGrid_CsvPlus.ActiveRow.Cells(GcSpreadGrid_CsvPlus.Columns("表示項目名").Index).Value

                Dim strコード As String = ""

                For Each row In GcSpreadGrid_コード_一覧定義1.Rows
                    If Not String.IsNullOrWhiteSpace(strコード) Then
                        strコード &= ":"
                    End If
                    strコード &= row.Cells(0).Value
                Next

                GcSpreadGrid_CsvPlus.ActiveCell.Value &= strKubun.Trim & "=" & strタイトル名 & "[:]" & strコード
            End If

        Catch ex As Exception

            'ログ出力
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)

        End Try
    End Sub

    Private Sub ComboBox_一覧定義選択_SelectionChanged(sender As Object, e As EventArgs)
        Try

            ' The selected item's Name is the definition name that the search uses.
            ComboBox_一覧定義選択_sub(ComboBox_一覧定義選択.SelectedItem.Name)

        Catch ex As Exception
            'ログ出力
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)

        End Try

    End Sub
#Region "一覧定義コンボボックスから項目を選択サブ"
    ''' <summary>
    ''' 一覧定義コンボボックスから項目を選択サブ
    ''' </summary>
    ''' <param name="str定義名"></param>
    Private Sub ComboBox_一覧定義選択_sub(str定義名 As String)

        Try
            If IsNothing(GcSpreadGrid_CsvPlus.ActiveColumn.Name) Then Exit Sub

            'Return 対象で一覧取得
            Dim strKubun As String
            If Not IsNothing(ComboBox_spKubun.SelectedItem) Then
                strKubun = ComboBox_spKubun.SelectedItem.trim
            End If

            Dim kensaku As New ViewModel_Hosyu_kisoItiran

            Dim str使用KeyWord As String = ""
            Dim str評価順 As String = ""
            Dim str所要時間 As String = ""
            Dim str検索エンジン As String = ""


            Dim lst検索結果 As List(Of KensakuTaisyoMeisai_Model) = New List(Of KensakuTaisyoMeisai_Model)

            ' 検索項目区分 in _dic設定 is set to empty before the definition named str定義名 is searched
            ' against _lst検索対象.
            Dim _dic As New Dictionary
            _dic.ValueSet(_dic設定, "検索項目区分", "")
            lst検索結果 = kensaku.一覧定義検索(_dic設定, str定義名.Trim, _str一覧定義_全, _lst検索対象, str評価順, str検索エンジン, str使用KeyWord, str所要時間, _dic階層All)

            検索結果表示(str使用KeyWord, str評価順, str所要時間, lst検索結果)

            Label_検索エンジン.Content = "Label_検索エンジン:" & str検索エンジン

            ' The code grid is cleared only when it has more than one row; a grid with a single
            ' row is left as it is.
            If GcSpreadGrid_コード_一覧定義.RowCount > 1 Then
                GcSpreadGrid_コード_一覧定義.Rows.Clear()
            End If


            ' The title becomes the definition name with the prefix "定義_", e.g. "定義_ABC" for ABC.
            TextBox_タイトル名.Text = "定義_" & str定義名

        Catch ex As Exception

            'ログ出力
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
        End Try

    End Sub
#End Region 'コンボボックスで選択された定義名でSSデータ取得サブ

    Private Sub Button_定義編集_作成_Click(sender As Object, e As RoutedEventArgs)

        一覧定義編集()
    End Sub

#Region "Grid【コード】 に対象データ検索結果を追加する"
    Private Sub TextBox_検索コード_PreviewKeyDown(sender As Object, e As KeyEventArgs)
        Try

            'Textbox　で　Enterが押された時

            If e.Key = Key.Enter Then

                Dim _dic As New Dictionary
                Dim kensaku As New ViewModel_Kensaku
                Dim kihon As New ViewModel_Hosyu_kisoItiran


                ' The text of the control that raised the key event is copied into TextBox_検索コード
                ' before the search, so the box and the query hold the same code.
                TextBox_検索コード.Text = e.OriginalSource.text

                Dim str使用KeyWord As String = ""
                Dim str評価順 As String = ""
                Dim str所要時間 As String = ""

                Dim lst検索結果 As List(Of KensakuTaisyoMeisai_Model) = New List(Of KensakuTaisyoMeisai_Model)

                検索コード(TextBox_検索コード.Text, lst検索結果, str使用KeyWord, str評価順, str所要時間)

                検索結果表示(str使用KeyWord, str評価順, str所要時間, lst検索結果)

            End If

        Catch ex As Exception

            'ログ出力
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)

        End Try
    End Sub
#Region "一覧定義コンボボックスからコード検索"
    ''' <summary>
    ''' 一覧定義コンボボックスからコード検索
    ''' </summary>
    ''' <param name="strコード"></param>
    ''' <param name="lst結果"></param>
    ''' <param name="str使用KeyWord"></param>
    ''' <param name="str評価順"></param>
    ''' <param name="str所要時間"></param>
    Private Sub 検索コード(
        strコード As String,
        ByRef lst結果 As List(Of KensakuTaisyoMeisai_Model),
        Optional ByRef str使用KeyWord As String = "",
        Optional ByRef str評価順 As String = "",
        Optional ByRef str所要時間 As String = "")

        Try
            Dim _dic As New Dictionary
            Dim kensaku As New ViewModel_Kensaku


            Dim kihon As New ViewModel_Hosyu_kisoItiran

            Dim strKeyWord変換 As String = "キーワード分解"

            Dim str検索区分 As String = ""
            Dim str検索エンジン As String = ""

            ' The settings are set to keyword splitting with an empty 階層. The query is a
            ' semicolon-separated key=value string in which 区分 is fixed to コード, the trimmed code
            ' is the keyword, and 階層, 除外キーワード and 単位 are left empty.
            _dic.ValueSet(dic設定, "検索方法", strKeyWord変換)
            _dic.ValueSet(dic設定, "階層", str検索区分)
            _dic.ValueSet(dic設定, "評価順", str評価順)
            lst結果 = kensaku.一覧定義検索実行(_lst検索対象, "区分=コード;;階層=;キーワード=" & strコード.Trim & ";除外キーワード=;単位=", str検索エンジン, str使用KeyWord, str所要時間, dic設定, _dic階層All)

        Catch ex As Exception

            'ログ出力
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)

        End Try
    End Sub
#End Region

    Private Sub TextBox_検索キーワード_PreviewKeyDown(sender As Object, e As KeyEventArgs)
        Try

            Dim _dic As New Dictionary
            'Textbox　で　Enterが押された時

            If e.Key = Key.Enter Then
                Dim kensaku As New ViewModel_Kensaku
                Dim kihon As New ViewModel_Hosyu_kisoItiran

                ' One handler serves both the keyword box and the exclusion box. The sender's name
                ' decides which box receives the typed text, and both boxes are then read for the
                ' query.
                If sender.name = "TextBox_検索キーワード" Then
                    TextBox_検索キーワード.Text = e.OriginalSource.text
                ElseIf sender.name = "TextBox_除外検索キーワード" Then
                    TextBox_除外検索キーワード.Text = e.OriginalSource.text

                End If

                Dim str使用KeyWord As String = ""
                Dim str評価順 As String = ""
                Dim str所要時間 As String = ""
                Dim strKeyWord変換 As String = "キーワード分解"


                Dim lst検索結果 As List(Of KensakuTaisyoMeisai_Model) = New List(Of KensakuTaisyoMeisai_Model)

                Dim str検索区分 As String = ""
                Dim str検索エンジン As String = ""

                _dic.ValueSet(dic設定, "検索方法", strKeyWord変換)
                _dic.ValueSet(dic設定, "階層", str検索区分)
                _dic.ValueSet(dic設定, "評価順", str評価順)
                ' When TextBox_検索コード holds text, 検索項目区分 is set to コード; otherwise it is cleared.
                If String.IsNullOrWhiteSpace(TextBox_検索コード.Text) Then
                    _dic.ValueSet(dic設定, "検索項目区分", "")
                Else
                    _dic.ValueSet(dic設定, "検索項目区分", "コード")
                End If
                ' The keyword is trimmed but the exclusion keyword is passed as typed. 区分 is empty
                ' here, unlike in the code search.
                lst検索結果 = kensaku.一覧定義検索実行(_lst検索対象, "区分=;階層=;キーワード=" & TextBox_検索キーワード.Text.Trim & ";除外キーワード=" & TextBox_除外検索キーワード.Text & ";単位=", str検索エンジン, str使用KeyWord, str所要時間, dic設定, _dic階層All)

                検索結果表示(str使用KeyWord, str評価順, str所要時間, lst検索結果)

                ' This shows the engine name returned in str検索エンジン.
                Label_検索エンジン.Content = "検索エンジン：" & str検索エンジン

            End If

        Catch ex As Exception

            'ログ出力
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)

        End Try
    End Sub
#End Region

#Region "ExDataGrid検索データから項目を選択"
    Private Sub ExDataGrid_検索結果_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        Try

            ' Double-clicking a result copies its A010 into whichever CSV Plus cell is active; a
            ' row without A010 changes nothing.
            If Not IsNothing(ExDataGrid_検索結果.CurrentItem.A010) Then
                GcSpreadGrid_CsvPlus.ActiveCell.Value = ExDataGrid_検索結果.CurrentItem.A010
            End If
        Catch ex As Exception
            'ログ出力
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)

        End Try
    End Sub
#End Region

#Region "対象データ検索結果を表示する　条件項目を作成"
    ''' <summary>対象データ検索結果を表示する　条件項目を作成</summary>
    Private Sub 検索結果表示(str使用KeyWord As String, str評価順 As String, str所要時間 As String, lst結果 As List(Of KensakuTaisyoMeisai_Model))
        Try


            Dim kihon As New ViewModel_Hosyu_kisoItiran


            '階層

            For Each sy In lst結果
                ' 階層名 is taken from the 階層 parameter of M900 when M900 is present; items without
                ' M900 keep their current 階層名.
                If Not IsNothing(sy.M900) Then
                    sy.階層名 = skData.PrmGet(sy.M900, "階層")
                End If
            Next

            ' Results are copied into new rec結果_w rows with チェック set to False, and the results
            ' grid binds to these copies.
            Dim lst結果_w As New List(Of rec結果_w)

            For Each sy In lst結果
                Dim rec結果 As New rec結果_w

                rec結果.チェック = False
                rec結果.階層名 = sy.階層名
                rec結果.A010 = sy.A010
                rec結果.名称 = sy.名称
                rec結果.規格 = sy.規格
                rec結果.単位 = sy.単位

                lst結果_w.Add(rec結果)
            Next

            ExDataGrid_検索結果.ItemsSource = lst結果_w


            TextBox_有効キーワード.Text = str使用KeyWord
            Label_所用時間.Content = str所要時間

            ' The shown path is the Ct標準 folder under the OEM folder for the current protect kind.
            ' When _lstKensakuTaisyoMeisai is Nothing, the label names the T116 file and warns
            ' that the data is missing or invalid; otherwise it shows the T116 row count.
            Dim strPath As String = Path.Combine(New ViewModel_Path().getOEM_Registry_Name_Folder(Global_Protect.ProKubu), "Ct標準")


            If _lstKensakuTaisyoMeisai Is Nothing Then
                Label_対象データ.Content = "P区分:" & Global_Protect.ProKubu & "  検索対象:" & Path.Combine(strPath, "T116_基礎単価_明細.txt") & "  ※対象データがないかまたは不正です。"
            Else
                Label_対象データ.Content = "P区分:" & Global_Protect.ProKubu & "  検索対象:" & strPath & "　　T116件数:" & _lstKensakuTaisyoMeisai.Count
            End If

        Catch ex As Exception
            'ログ出力
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)

        End Try

    End Sub
#End Region

    Private Sub GcSpreadGrid_CsvPlus_DragEnded(sender As Object, e As GrapeCity.Windows.SpreadGrid.DragEventArgs)
        Dim skHensyu As New H2_ViewModelClass
        Dim spread As GcSpreadGrid = TryCast(sender, GcSpreadGrid)
        ' The drag fill is handed to DragFillMoji together with the active row. This handler has
        ' no Try, so exceptions from that call are not logged here.
        skHensyu.DragFillMoji(spread, e, spread.ActiveRowIndex)
    End Sub

    Private Sub Button_行追加_Click(sender As Object, e As RoutedEventArgs)

        Try

            ' Only whole numbers from 1 to 100 pass, e.g. "2.5" and "0" are rejected.
            If Not IsNumeric(TextBox_追加行数.Text) OrElse CDbl(TextBox_追加行数.Text) <> Fix(CDbl(TextBox_追加行数.Text)) OrElse CDbl(TextBox_追加行数.Text) < 1 OrElse CDbl(TextBox_追加行数.Text) > 100 Then
                MessageBox.Show("入力された行数が不正です。1以上、100以下の数値を入力してください。")
                Exit Sub
            End If

            ' Adds the requested number of blank SP_CsvPlus records to the end of the shared list;
            ' e.g. "3" appends three rows after the existing ones.
            For i As Integer = 1 To CInt(TextBox_追加行数.Text)

                Dim rec As New SP_CsvPlus
                lstSP_CsvPlus.Add(rec)
            Next
            ' Detaching the list and attaching it again makes the grid read the list afresh and
            ' show the added rows.
            If Not IsNothing(GcSpreadGrid_CsvPlus.ItemsSource) Then
                GcSpreadGrid_CsvPlus.ItemsSource = Nothing
            End If
            GcSpreadGrid_CsvPlus.ItemsSource = lstSP_CsvPlus

        Catch ex As Exception
            'ログ出力
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
        End Try

    End Sub

#Region "CSVPlus項目を選択して閉じる"
    ''' <summary>
    ''' Stores the chosen definition name and closes with True. With nothing selected, a message
    ''' is shown and the dialog stays open.
    ''' </summary>
    Private Sub Button_OK_定義選択_Click(sender As Object, e As RoutedEventArgs)
        Try


            '未選択確認
            If IsNothing(ComboBox_一覧定義選択.SelectedItem) OrElse String.IsNullOrWhiteSpace(ComboBox_一覧定義選択.SelectedItem.Name) Then
                MessageBox.Show("一覧定義が選択されていません。")
                Exit Sub
            End If
            _str一覧定義_選択 = ComboBox_一覧定義選択.SelectedItem.Name

            ' Setting DialogResult closes the window when it was opened with ShowDialog.
            Me.DialogResult = True
        Catch ex As Exception
            'ログ出力
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)

        End Try

    End Sub
#End Region

    Private Sub Button_Cancel_定義選択_Click(sender As Object, e As RoutedEventArgs)

        ' Closing with False leaves _str一覧定義_選択 unchanged.
        Me.DialogResult = False

    End Sub

End Class
