' Toggles the report-editing panels of the print screen between an open and a closed layout by
' setting visibility, labels, column widths, row heights, borders and guide text directly on the
' WPF and SpreadGrid controls passed in. It also turns the display-mode constant into two estimate
' slot numbers written back into the shared constants dictionary, rebuilds a dictionary in the
' order of IDs in a grid column, converts a generic list to a DataTable by reflection, and
' validates template range sizes. The three Boolean functions catch exceptions, log them as
' warnings to myEventlog and myFilelog, and return False.
Imports System.ComponentModel
Imports GrapeCity.Windows.SpreadGrid
Imports Microsoft.Windows.Controls.Ribbon
Imports SkClasses.Common
Imports System.Data
Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Media

Partial Public Class H2_Insatu_ViewModel
    Implements INotifyPropertyChanged, IDisposable

    ''' <summary>
    ''' 定義変更チェックのツールバークリック時
    ''' </summary>
    ''' <param name="GridSplitter11"></param>
    ''' <param name="RowDefinition_TeigiItiran"></param>
    ''' <param name="RibbonToggleButton_PaternHenko">チェックボックス</param>
    ''' <param name="CheckBox_TeigiHenko">定義部の変更ボタン</param>
    ''' <param name="StackPanel_ChyohyoPatern"></param>
    ''' <param name="Label_ChyohyoPatern"></param>
    ''' <param name="Grid_CyohyoPatan">帳票部</param>
    ''' <param name="Grid_ChyohyoPaternHenko">変更の帳票部</param>
    ''' <param name="GcSSTeigi">定義部</param>
    ''' <param name="RibbonButton_PaternHosyu">登録ボタン</param>
    Public Sub RibbonCheckBox_PaternHenkoCheck(ByRef GridSplitter11 As GridSplitter, ByRef RowDefinition_TeigiItiran As RowDefinition,
                                               RibbonToggleButton_PaternHenko As RibbonToggleButton, CheckBox_TeigiHenko As CheckBox,
                                               ByRef StackPanel_ChyohyoPatern As StackPanel, ByRef Grid_ChyohyoPaternHenko As Grid, ByRef GcSSTeigi As GcSpreadGrid,
                                               ByRef Group01_16 As RibbonGroup, ByRef RibbonButton_PaternHosyu As RibbonButton, ByRef Grid_CyohyoPatan As Grid,
                                               ByRef Label_ChyohyoPatern As Label,
                                               lstTemplateProperty As List(Of TemplateProperty), dic帳票 As Dictionary(Of String, Object),
                                               strパターンID As String)

        ' If either control is missing, nothing is changed, including the definition checkbox
        ' handling below.
        If Grid_ChyohyoPaternHenko Is Nothing OrElse GcSSTeigi Is Nothing Then Exit Sub

        ' Runs in both the open and the closed state, before any of the layout changes that
        ' follow.
        CheckBox_TeigiHenkoChecked(CheckBox_TeigiHenko, GcSSTeigi, Group01_16)

        RowDefinition_TeigiItiran.Height = GridLength.Auto

        ' IsChecked is a nullable Boolean, so an indeterminate (Nothing) state takes the closing
        ' branch.
        If RibbonToggleButton_PaternHenko.IsChecked Then
            'チェックされている場合
            GridSplitter11.IsEnabled = True

            '帳票変更部を開く
            Grid_ChyohyoPaternHenko.Visibility = Visibility.Visible
            ' The open branch does not touch Group01_16, StackPanel_ChyohyoPatern or
            ' Label_ChyohyoPatern; only the closing branch sets them.
            RibbonButton_PaternHosyu.Visibility = Visibility.Visible
            Grid_CyohyoPatan.Visibility = Visibility.Visible

            RibbonToggleButton_PaternHenko.Label = "帳票変更(閉じる)"

            'デフォルトのデータ設定
            If dic帳票.ContainsKey(strパターンID) Then

                ' For each template index i, fills row i of the definition grid from
                ' dic帳票(strパターンID), looked up by that template's テンプレートID through late binding on
                ' the Object value.
                Dim myModel As New H2_Insatu_ViewModelPatern
                For i As Integer = 0 To lstTemplateProperty.Count - 1
                    myModel.gcSSTeigiSentaku_Set_sub(i, lstTemplateProperty(i), GcSSTeigi, dic帳票(strパターンID)(lstTemplateProperty(i).テンプレートID))
                Next

                Exit Sub
            End If

        Else

            ' Closing state: disables the splitter, collapses the edit area, the ribbon group, the
            ' register button and the report grid, and shows the pattern panel and its label
            ' again.
            GridSplitter11.IsEnabled = False
            '帳票変更ボタンの表示を非表示に変更
            Grid_ChyohyoPaternHenko.Visibility = Visibility.Collapsed
            Group01_16.Visibility = Visibility.Collapsed
            RibbonButton_PaternHosyu.Visibility = Visibility.Collapsed
            StackPanel_ChyohyoPatern.Visibility = Visibility.Visible
            Grid_CyohyoPatan.Visibility = Visibility.Collapsed
            Label_ChyohyoPatern.Visibility = Visibility.Visible

            RibbonToggleButton_PaternHenko.Label = "帳票変更(開く)"
        End If

    End Sub

    ''' <summary>
    ''' 付替定義変更より、定義部のデータグリッド(上部)を変更
    ''' </summary>
    ''' <param name="dicコード付替"></param>
    ''' <param name="gcssPatern"></param>
    ''' <param name="gcssTeigi"></param>
    ''' <param name="CheckBox_TukekaeTeigiHenko"></param>
    ''' <param name="StackPanel_TukekaeSyosai"></param>
    ''' <param name="Grid_TukekaeTeigiSyosai"></param>
    ''' <param name="Grid_ColumnDefinition_TabContorl0"></param>
    Public Sub CheckBox_TukekaeTeigiHenkoChecked(dicコード付替 As Dictionary(Of String, Object),
                                                 ByRef gcssPatern As GcSpreadGrid, ByRef gcssTeigi As GcSpreadGrid,
                                                 CheckBox_TukekaeTeigiHenko As CheckBox, ByRef StackPanel_TukekaeSyosai As StackPanel,
                                                 ByRef Grid_TukekaeTeigiSyosai As Grid, ByRef Grid_ColumnDefinition_TabContorl0 As ColumnDefinition)
        Dim i As Integer
        Dim J As Integer
        Dim k As Integer

        ' An empty replacement-pattern dictionary only shows a message; the grid is left
        ' unchanged.
        If dicコード付替.Count = 0 Then
            MessageBox.Show("コード付替パターンが存在しません。パターンを読み込んでください。")
            Exit Sub
        End If

        ' The layout below addresses columns up to index 20, but the early return covers only a
        ' grid of exactly 10 columns.
        If gcssTeigi.ColumnCount = 10 Then Exit Sub

        ' k is the first column of one block of eight layout columns (k+2 to k+9); the same layout
        ' is applied with k = 10 for the right-hand table and k = 0 for the left-hand one.
        k = 10

        If CheckBox_TukekaeTeigiHenko.IsChecked Then

            StackPanel_TukekaeSyosai.Visibility = Visibility.Visible
            Grid_TukekaeTeigiSyosai.Visibility = Visibility.Visible
            gcssPatern.Visibility = Visibility.Visible

            '行の処理 2 - 9
            For i = 2 To 9
                ' Rows 2 to 9 are shown at height 20 here; the closing branch hides them with
                ' height 0.
                gcssTeigi.Rows(i).Height = 20
            Next

            k = 10
            ' Widths per block are 20, 120, 60, 60, 20, 120, 60, 60; for k = 10 this covers
            ' columns 12 to 19.
            gcssTeigi.Columns(k + 2).Width = 20
            gcssTeigi.Columns(k + 3).Width = 120
            For J = 4 To 5
                gcssTeigi.Columns(k + J).Width = 60
            Next
            gcssTeigi.Columns(k + 6).Width = 20
            gcssTeigi.Columns(k + 7).Width = 120
            For J = 8 To 9
                gcssTeigi.Columns(k + J).Width = 60
            Next
            '罫線
            gcssTeigi.SetBorder(New CellRange(12, k + 2, 1, 2), Nothing, SetBorderOptions.Outline)
            ' Border order matters: the two-column outlines drawn by the closed layout are cleared
            ' first, then a dash-dot-dot outline is drawn over four columns (k+2 to k+5 and k+6 to
            ' k+9) so it also encloses the 60-wide columns now visible. The closed branch does the
            ' reverse.
            gcssTeigi.SetBorder(New CellRange(12, k + 6, 1, 2), Nothing, SetBorderOptions.Outline)
            gcssTeigi.SetBorder(New CellRange(12, k + 2, 1, 4), New BorderLine(Colors.Black, BorderLineStyle.DashDotDot), SetBorderOptions.Outline)
            gcssTeigi.SetBorder(New CellRange(12, k + 6, 1, 4), New BorderLine(Colors.Black, BorderLineStyle.DashDotDot), SetBorderOptions.Outline)
            gcssTeigi(12, k + 3).Value = "直接工事費積上"
            gcssTeigi(12, k + 3).Foreground = New SolidColorBrush(Colors.Black)
            gcssTeigi(12, k + 7).Value = "経費積上げ"
            gcssTeigi(12, k + 7).Foreground = New SolidColorBrush(Colors.Black)
            ' Column 10 becomes a narrow gap between the two blocks; the closing branch never
            ' resets it.
            gcssTeigi.Columns(k).Width = 10


            k = 0
            gcssTeigi.Columns(k + 2).Width = 20
            gcssTeigi.Columns(k + 3).Width = 120
            For J = 4 To 5
                gcssTeigi.Columns(k + J).Width = 60
            Next
            gcssTeigi.Columns(k + 6).Width = 20
            gcssTeigi.Columns(k + 7).Width = 120
            For J = 8 To 9
                gcssTeigi.Columns(k + J).Width = 60
            Next
            '罫線
            gcssTeigi.SetBorder(New CellRange(12, k + 2, 1, 2), Nothing, SetBorderOptions.Outline)
            gcssTeigi.SetBorder(New CellRange(12, k + 6, 1, 2), Nothing, SetBorderOptions.Outline)
            gcssTeigi.SetBorder(New CellRange(12, k + 2, 1, 4), New BorderLine(Colors.Black, BorderLineStyle.DashDotDot), SetBorderOptions.Outline)
            gcssTeigi.SetBorder(New CellRange(12, k + 6, 1, 4), New BorderLine(Colors.Black, BorderLineStyle.DashDotDot), SetBorderOptions.Outline)
            gcssTeigi(12, k + 3).Value = "直接工事費積上"
            gcssTeigi(12, k + 3).Foreground = New SolidColorBrush(Colors.Black)
            gcssTeigi(12, k + 7).Value = "経費積上げ"
            gcssTeigi(12, k + 7).Foreground = New SolidColorBrush(Colors.Black)

            ' Row 11 guide text goes to column 1 for the left table and column 12 for the right
            ' table.
            gcssTeigi(11, 1).Value = "指定レベルまでのコードの表示方法を指定します。"
            gcssTeigi(11, 12).Value = "指定レベル以降の明細種類ごとの表示方法を指定します。"
            ' Clears the help lines in rows 24 to 26 that the closed layout fills.
            gcssTeigi(24, 1).Value = ""
            gcssTeigi(25, 1).Value = ""
            gcssTeigi(26, 1).Value = ""

            ' The tab column is collapsed to zero width in this state and restored to Auto in the
            ' other.
            Grid_ColumnDefinition_TabContorl0.Width = New GridLength(0)

        Else

            StackPanel_TukekaeSyosai.Visibility = Visibility.Collapsed
            ' Grid_TukekaeTeigiSyosai stays visible in both states; only the panel and the pattern
            ' grid are collapsed.
            Grid_TukekaeTeigiSyosai.Visibility = Visibility.Visible
            gcssPatern.Visibility = Visibility.Collapsed

            '行の処理 2 - 9
            For i = 2 To 9
                ' Rows 2 to 9 are hidden by giving them zero height rather than removing them.
                gcssTeigi.Rows(i).Height = 0
            Next

            k = 10
            ' Only the 60-wide columns are zeroed; the 20- and 120-wide columns keep whatever
            ' width they already had.
            For J = 4 To 5
                gcssTeigi.Columns(k + J).Width = 0
            Next
            For J = 8 To 9
                gcssTeigi.Columns(k + J).Width = 0
            Next
            '罫線
            gcssTeigi.SetBorder(New CellRange(12, k + 2, 1, 4), Nothing, SetBorderOptions.Outline)
            gcssTeigi.SetBorder(New CellRange(12, k + 6, 1, 4), Nothing, SetBorderOptions.Outline)
            gcssTeigi.SetBorder(New CellRange(12, k + 2, 1, 2), New BorderLine(Colors.Black, BorderLineStyle.DashDotDot), SetBorderOptions.Outline)
            gcssTeigi.SetBorder(New CellRange(12, k + 6, 1, 2), New BorderLine(Colors.Black, BorderLineStyle.DashDotDot), SetBorderOptions.Outline)
            gcssTeigi(12, k + 3).Value = "直接工事費積上"
            gcssTeigi(12, k + 3).Foreground = New SolidColorBrush(Colors.Black)
            gcssTeigi(12, k + 7).Value = "経費積上げ"
            gcssTeigi(12, k + 7).Foreground = New SolidColorBrush(Colors.Black)

            k = 0
            For J = 4 To 5
                gcssTeigi.Columns(k + J).Width = 0
            Next
            For J = 8 To 9
                gcssTeigi.Columns(k + J).Width = 0
            Next

            gcssTeigi.SetBorder(New CellRange(12, k + 2, 1, 4), Nothing, SetBorderOptions.Outline) '罫線
            gcssTeigi.SetBorder(New CellRange(12, k + 6, 1, 4), Nothing, SetBorderOptions.Outline)
            gcssTeigi.SetBorder(New CellRange(12, k + 2, 1, 2), New BorderLine(Colors.Black, BorderLineStyle.DashDotDot), SetBorderOptions.Outline)
            gcssTeigi.SetBorder(New CellRange(12, k + 6, 1, 2), New BorderLine(Colors.Black, BorderLineStyle.DashDotDot), SetBorderOptions.Outline)
            gcssTeigi(12, k + 3).Value = "直接工事費積上"
            gcssTeigi(12, k + 3).Foreground = New SolidColorBrush(Colors.Black)
            gcssTeigi(12, k + 7).Value = "経費積上げ"
            gcssTeigi(12, k + 7).Foreground = New SolidColorBrush(Colors.Black)

            ' Column 20 is widened to 600 to hold the long guide messages.
            gcssTeigi.Columns(20).Width = 600
            gcssTeigi(11, 1).Value = "コードの付け替えを実行すると、直接変更したコードもすべて置き換えられます。置き換えたくない場合は対象行のチェックを外します。"
            ' Cell (3,4) is compared with the string "True". When it matches, both row 11 messages
            ' are blanked; otherwise column 1 says the selected definition has no level setting.
            ' Either way the text set just above is replaced.
            If gcssTeigi(3, 4).Value = "True" Then
                gcssTeigi(11, 1).Value = ""
                gcssTeigi(11, 12).Value = ""
            Else
                gcssTeigi(11, 1).Value = "選択したコード付け替え定義はレベルの設定はありません。"
                gcssTeigi(11, 12).Value = ""
            End If
            gcssTeigi(24, 1).Value = "左側のレベル指定は、指定レベルまでのコードの表示方法を指定します。指定レベルの変更は[定義変更]にチェックを付けます。"
            gcssTeigi(25, 1).Value = "右側の表は、指定レベル以降の明細種類ごとの表示方法を指定します。"
            ' Row 26 shows a copy of the value in cell (2,7).
            gcssTeigi(26, 1).Value = gcssTeigi(2, 7).Value
            Grid_ColumnDefinition_TabContorl0.Width = GridLength.Auto

        End If

    End Sub

    ''' <summary>
    ''' 付替定義変更のスプレットを開く
    ''' </summary>
    ''' <param name="RibbonToggleButton_TukekaeTeigiHenko">ツールバーボタン</param>
    ''' <param name="TabItemCodeTukekae">タブコントロールの定義表示用タブ</param>
    ''' <param name="TabControl1">タブコントロール</param>
    Public Sub RibbonToggleButton_TukekaeTeigiHenkoChecked(RibbonToggleButton_TukekaeTeigiHenko As RibbonToggleButton, ByRef TabItemCodeTukekae As TabItem, ByRef TabControl1 As TabControl)

        If TabItemCodeTukekae Is Nothing Then Exit Sub

        ' Opening selects tab index 11 and closing returns to index 0. A Nothing IsChecked counts
        ' as closed.
        If RibbonToggleButton_TukekaeTeigiHenko.IsChecked Then
            RibbonToggleButton_TukekaeTeigiHenko.Label = "付替方法変更(閉じる)"
            TabItemCodeTukekae.Visibility = Visibility.Visible
            TabControl1.SelectedIndex = 11
        Else
            RibbonToggleButton_TukekaeTeigiHenko.Label = "付替方法変更(開く)"
            TabItemCodeTukekae.Visibility = Visibility.Collapsed
            TabControl1.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' 設計書表示モードの定数の数字を日本語にして設定する
    ''' </summary>
    ''' <param name="dic定数"></param>
    ''' <param name="intSekisanNo"></param>
    ''' <returns></returns>
    Public Function GetSekisamMode(ByRef dic定数 As Dictionary(Of String, Object), ByRef intSekisanNo() As Integer) As Boolean
        Try

            ' Values are written back into dic定数 through myDictionary.ValueSet.
            Dim myDictionary As New SkClasses.Common.Dictionary

            ' A missing or non-numeric 設計モード only shows a message; processing continues and
            ' nothing below depends on it.
            If Not dic定数.ContainsKey("設計モード") Then
                MessageBox.Show("設計書入力処理モードの設定がdic定数に有りません")
            Else
                If Not IsNumeric(dic定数("設計モード")) Then
                    MessageBox.Show("設計モードの設定が不正です⇒" & dic定数("設計モード"))
                End If
            End If

            ' Without 表示モード the function still returns True, and intSekisanNo is left untouched.
            If Not dic定数.ContainsKey("表示モード") Then
                MessageBox.Show("表示モードの設定がdic定数に有りません")
                Return True
            End If

            ' The trimmed mode string is read from the right: the last character is 基準積算 and the
            ' one before it is 前回積算. An empty value makes Substring(-1, 1) throw, which ends in
            ' the catch and returns False.
            Dim strBasyo = Trim(CStr(dic定数("表示モード")))
            If Not IsNumeric(strBasyo.Substring(strBasyo.Length - 1, 1)) Then
                MessageBox.Show("表示位置の設定が不正です⇒" & dic定数("表示モード"))
                Return True
            End If
            myDictionary.ValueSet(dic定数, "基準積算", strBasyo.Substring(strBasyo.Length - 1, 1))
            ' Example with "23": 基準積算 is "3" and 前回積算 is "2". With 基準枠 = 1 this gives
            ' intSekisanNo(0)=3 and intSekisanNo(1)=2; any other 基準枠 swaps them. Only the last
            ' character is checked as numeric.
            If Len(Trim(CStr(dic定数("表示モード")))) > 1 Then
                myDictionary.ValueSet(dic定数, "前回積算", strBasyo.Substring(strBasyo.Length - 2, 1))
                ' 基準枠 must exist in dic定数; if it is missing, the indexer throws and the function
                ' returns False.
                If dic定数("基準枠") = 1 Then
                    intSekisanNo(0) = dic定数("基準積算")
                    intSekisanNo(1) = dic定数("前回積算")
                Else
                    intSekisanNo(1) = dic定数("基準積算")
                    intSekisanNo(0) = dic定数("前回積算")
                End If
            Else
                ' Example with a single digit "3": 前回積算 becomes -1, and whichever slot is not
                ' chosen by 基準枠 becomes -1.
                myDictionary.ValueSet(dic定数, "前回積算", -1)
                If dic定数("基準枠") = 1 Then
                    intSekisanNo(0) = dic定数("基準積算")
                    intSekisanNo(1) = -1
                Else
                    intSekisanNo(1) = dic定数("基準積算")
                    intSekisanNo(0) = -1
                End If
            End If

            ' A slot of -1 is published as "使用しない"; any other slot is published as its number
            ' text. The caller's array needs at least two elements and is changed in place.
            If intSekisanNo(0) = -1 Then
                myDictionary.ValueSet(dic定数, "積算枠1", "使用しない")
            Else
                myDictionary.ValueSet(dic定数, "積算枠1", intSekisanNo(0).ToString)
            End If

            If intSekisanNo(1) = -1 Then
                myDictionary.ValueSet(dic定数, "積算枠2", "使用しない")
            Else
                myDictionary.ValueSet(dic定数, "積算枠2", intSekisanNo(1).ToString)
            End If

            Return True

        Catch ex As Exception
            ' Any exception is logged with event ID 1 to both logs. Entries already written to
            ' dic定数 and intSekisanNo stay as they are.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' dicHyojijyunの更新
    ''' </summary>
    ''' <param name="dic"></param>
    ''' <param name="strIDRetu">ID押された場所</param>
    ''' <param name="gcss">押されたスプレット配列</param>
    ''' <returns></returns>
    Public Function dicHyojijyunUpdate(ByRef dic As Dictionary(Of String, Object), strIDRetu As String, gcss As GcSpreadGrid) As Boolean

        Try


            ' Builds a replacement dictionary: first every entry whose value is a String or
            ' Nothing, in the original order, then the entries whose keys appear in the gcss
            ' column identified by strIDRetu, in row order. Entries with other values whose keys
            ' are not in that column are dropped.
            Dim dicTemp As New Dictionary(Of String, Object)
            For Each foo In dic
                If TypeOf foo.Value Is String Or foo.Value Is Nothing Then
                    dicTemp.Add(foo.Key, foo.Value)
                End If
            Next

            For i As Integer = 0 To gcss.RowCount - 1
                If gcss(i, strIDRetu).Value IsNot Nothing Then
                    If dic.ContainsKey(gcss(i, strIDRetu).Value) Then
                        ' A key added twice, such as an ID repeated in the column or an ID whose
                        ' value is a string already copied, makes Add throw. The function then
                        ' returns False and dic keeps its old contents, because the assignment
                        ' below is never reached.
                        dicTemp.Add(gcss(i, strIDRetu).Value, dic(gcss(i, strIDRetu).Value))
                    End If
                End If
            Next
            ' dic is passed ByRef, so the caller's variable now refers to the new, reordered
            ' dictionary.
            dic = dicTemp
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' リストからDataTableに変換する汎用メソッド
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="list">変換するリスト</param>
    ''' <returns></returns>
    Public Shared Function ConvertToDataTable(Of T As IList)(list As T) As DataTable
        ' リストの総称型から、DataTableを作成
        Dim table As DataTable = New DataTable(GetType(T).GetGenericArguments()(0).Name)
        ' リストの総称型にある全てのプロパティ情報を取得
        Dim properties = GetType(T).GetGenericArguments()(0).GetProperties().ToList()

        ' DataTableにカラムを作成
        properties.ForEach(Sub(p) table.Columns.Add(p.Name, p.PropertyType))

        ' リストの中身の数だけ
        For Each item In list
            ' DataTableにレコードを作成
            Dim record = table.NewRow()

            ' リストの中身のプロパティ数だけ
            item.GetType().GetProperties().ToList().ForEach(Function(_p)
                                                                ' リストの中身のプロパティの値を
                                                                ' DataTableのレコードに書き込み
                                                                Return InlineAssignHelper(record(_p.Name), _p.GetValue(item))
                                                            End Function)
            ' DataTableにレコードを追加
            table.Rows.Add(record)
        Next

        ' T must be a generic list type such as List(Of Foo). The table name and its columns come
        ' from Foo's properties, while each row's values come from the properties of the item's
        ' runtime type. A derived item with extra properties therefore asks for a column that does
        ' not exist, and the lookup throws.
        Return table
    End Function

    ''' <summary>
    ''' Lets an assignment be written as an expression inside the lambda. Because record(_p.Name) is
    ''' a property passed ByRef, VB copies the value back into the DataRow after this function
    ''' returns.
    ''' </summary>
    Private Shared Function InlineAssignHelper(Of T)(ByRef target As T, value As T) As T
        target = value
        Return value
    End Function

#Region "範囲サイズのチェック"
    Public Function TemplateCheck(recTemplateProperty As TemplateProperty) As Boolean
        Try


            ' Range 2 variables stay at zero unless 帳票種類 is 1. In that case range 1 is also filled
            ' first, so the start-row comparison below always has both values. Other report kinds
            ' skip every check and return True.
            Dim Long_StartRow1 As Integer = 0
            Dim Long_EndRow1 As Integer = 0
            Dim Long_Row_Suu1 As Integer = 0
            Dim Long_Retu_Suu1 As Integer = 0
            Dim Long_StartRow2 As Integer = 0
            Dim Long_EndRow2 As Integer = 0
            Dim Long_Row_Suu2 As Integer = 0
            Dim Long_Retu_Suu2 As Integer = 0
            '1:内訳書 2:明細書－縦
            If recTemplateProperty.帳票種類 = 1 Or recTemplateProperty.帳票種類 = 2 Then

                ' TemplateSize receives the range number and the four variables for that range;
                ' their values after the call are the ones tested.
                If TemplateSize(1, recTemplateProperty, Long_StartRow1, Long_EndRow1, Long_Row_Suu1, Long_Retu_Suu1) = False Then Return False

                ' Each range needs at least one row and one column; for example, 0 rows is
                ' rejected.
                If Long_Row_Suu1 < 1 Or Long_Retu_Suu1 < 1 Then
                    MessageBox.Show("範囲１の設定が正しくありません。")
                    Return False
                End If

            End If


            If recTemplateProperty.帳票種類 = 1 Then

                If TemplateSize(2, recTemplateProperty, Long_StartRow2, Long_EndRow2, Long_Row_Suu2, Long_Retu_Suu2) = False Then Return False
                If Long_Row_Suu2 < 1 Or Long_Retu_Suu2 < 1 Then
                    MessageBox.Show("範囲２の設定が正しくありません。")
                    Return False
                End If
                ' Range 2 must not start above range 1. Equal start rows pass; start rows of 5 and
                ' 3 for ranges 1 and 2 are rejected.
                If Long_StartRow2 < Long_StartRow1 Then
                    MessageBox.Show("範囲1と範囲２の関係が正しくありません。上下の位置関係が逆転している可能性があります。")
                    Return False
                End If

            End If
            Return True

        Catch ex As Exception
            ' Unlike the other functions, this one also shows the exception text to the user
            ' before logging it.
            MessageBox.Show(ex.Message)
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False

        End Try
    End Function

#End Region

End Class
