' Helper methods of the view model that size a GrapeCity SpreadGrid to its host control, set the
' 出力 flag of a record found by record number, and narrow a grid to one selected row and its direct
' children. The plain selection variant hides rows in place by row-header height. The comparison
' variant builds a new ItemsSource from lstZenhyoList, reloads names from the U040 rows, and
' paints cells red where the comparison TreeView_Model marks a key with ×. Each function catches
' its exceptions, logs the message as a warning to myEventlog and myFilelog, and returns False.
Imports System.Windows.Controls.Primitives
Imports GrapeCity.Windows.SpreadGrid   ' これを追記
Imports SkClasses.Common.SkLog      '2021/06/23

Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports SkClasses.WPF

Partial Public Class H2_Insatu_ViewModel
    Implements INotifyPropertyChanged, IDisposable

#Region "グリッド表示高さ指定 Private Sub SSHeight(ByRef gcSS As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ByVal TabControl1 As System.Windows.Controls.TabControl, ByVal Slider1 As System.Windows.Controls.Slider)"

    ''' <summary>
    ''' Sizes the grid from the tab control's rendered height divided by the slider value, then
    ''' takes off a margin of 35 scaled the same way. Example: ActualHeight 600 and Slider 1.5 give
    ''' 400; 35/1.5 is about 23.3, so the grid ends at about 376.7. The overload is chosen by
    ''' whether a TabControl or a Grid is passed.
    ''' </summary>
    Public Sub SSHeight(ByRef gcSS As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ByVal TabControl1 As System.Windows.Controls.TabControl, ByVal Slider1 As System.Windows.Controls.Slider)

        ' Only TabControl1 is null-checked. A zero ActualHeight still assigns 0, and the margin is
        ' then skipped because 0 is not greater than 35/value.
        If TabControl1 IsNot Nothing Then
            gcSS.Height = TabControl1.ActualHeight * (1 / Slider1.Value)

            ' The guard keeps the height from going negative: a host shorter than the scaled
            ' margin keeps the unreduced height.
            If gcSS.Height > 35 * (1 / Slider1.Value) Then
                gcSS.Height = gcSS.Height - (35 * (1 / Slider1.Value))
            End If
        End If

    End Sub

    '2023.06.21 データ抽出
    Public Sub SSHeight(ByRef gcSS As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ByVal grid1 As System.Windows.Controls.Grid, ByVal Slider1 As System.Windows.Controls.Slider)

        ' Same computation against a Grid host with a margin of 2 instead of 35. A zero
        ' ActualHeight is skipped entirely, so the grid keeps its previous height. Example:
        ' ActualHeight 500 and Slider 2 give 250, minus 1, so 249.
        If grid1 IsNot Nothing AndAlso grid1.ActualHeight <> 0 Then
            gcSS.Height = grid1.ActualHeight * (1 / Slider1.Value)

            If gcSS.Height > 2 * (1 / Slider1.Value) Then
                gcSS.Height = gcSS.Height - (2 * (1 / Slider1.Value))
            End If
        End If

    End Sub

#End Region

#Region "Zenhyolist.Treeviewからスプレッドを検索 Public Function TreeSerch(ByVal intRecNo As Integer, ByVal bln As Boolean) "
    ''' <summary>
    ''' Sets 出力 to bln on the first entry whose leading record number (the text before the first
    ''' comma of レコードID) equals intRecNo; later entries with the same number are untouched. The
    ''' string is converted to a number implicitly, so "12,3" matches 12, and non-numeric text
    ''' raises and lands in the catch. The function returns False whether or not an entry matched,
    ''' so the result says nothing about a match.
    ''' </summary>
    Public Function lstZenhyoList_Check(ByVal intRecNo As Integer, ByVal bln As Boolean, ByRef lstZenhyoList As List(Of ZenhyoList)) As Boolean
        Try
            For Each ZEN As ZenhyoList In lstZenhyoList
                If intRecNo = Split(ZEN.レコードID, ",")(0) Then
                    ZEN.出力 = bln
                    Exit For
                End If
            Next
            Return False
        Catch ex As Exception
            ' The message is written to both the event log and the file log as a warning with ID
            ' 1. The caller gets False, the same value as on success.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

#End Region

    ''' <summary>
    ''' lstZenhyolistZen検索（旧spread) 
    ''' </summary>
    ''' <param name="strTag"></param>
    ''' <param name="bln"></param>
    ''' <param name="gcSS"></param>
    ''' <returns></returns>
    Public Function lstZenhyoListSS_Check(ByVal strTag As String, ByVal bln As Boolean, ByRef gcSS As GrapeCity.Windows.SpreadGrid.GcSpreadGrid) As Boolean
        ' Same search over grid rows. It compares, as strings, the part of strTag before its first
        ' comma with the part of the row's レコードID cell before its first comma, so "7" and "07" do
        ' not match. Only the first matching row's 出力 cell is set, and False is returned in every
        ' path.
        Try
            For intRow As Integer = 0 To gcSS.RowCount - 1
                If Split(strTag, ",")(0) = Split(gcSS(intRow, "レコードID").Value, ",")(0) Then
                    gcSS(intRow, "出力").Value = bln
                    Exit For
                End If
            Next
            Return False
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 1ｱ)旧 lstZenhyolistTree検索⇒スプレッド表示⇒番号クリック
    ''' </summary>
    ''' <param name="gcSS"></param>
    ''' <returns></returns>
#Region "Treeview⇒lstZenhyolist⇒スプレッドの移送処理 Public Function TreeviewSelectedItemChanged_new(ToggleButton1.IsChecked,RecID,intBaseLv,lstZenhyolist,ref spreadvimewspread)　未使用548まで"

    ''' <summary>
    ''' Narrows GcSS_00 in place around row intRow. It adds a レベル filter, collapses every row above
    ''' the selection, and shows only the selection's direct children below it. Rows are hidden by
    ''' setting row-header height to 0, and the grid's ItemsSource is not changed.
    ''' </summary>
    Public Function TreeviewSelectedItemChanged_Sub(ByVal ToggleButton1 As ToggleButton, ByVal intRow As Integer, ByRef GcSS_00 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid) As Boolean
        Try
            Dim alc0 As Integer = 40    '通常スプレッドのデフォルト高さ
            'スプレッドシート 検索方法定義
            Dim objSS_Filter As SpreadFilterDescription = New SpreadFilterDescription()
            objSS_Filter.ColumnName = "レベル" ' 検索カラム名
            ' フィルタ方法
            Dim objSS_Filter_Condition As IncludeListCondition = New IncludeListCondition()

            Dim intLevel As Integer = 0

            ' An indeterminate IsChecked counts as checked through GetValueOrDefault(True). When
            ' the toggle is unchecked, nothing is filtered or hidden, and only the scroll and
            ' selection below run.
            If ToggleButton1.IsChecked.GetValueOrDefault(True) Then      'Expand All

                ' A non-numeric レベル in the selected row skips the whole collapse and leaves the
                ' row heights as they were.
                If IsNumeric(GcSS_00(intRow, "レベル").Value) Then
                    intLevel = GcSS_00(intRow, "レベル").Value
                    ' The filter keeps rows of level intLevel or intLevel+1. It is appended to
                    ' FilterDescriptions on each call, alongside any filter added earlier.
                    objSS_Filter_Condition.Values.Add(intLevel)
                    objSS_Filter_Condition.Values.Add(intLevel + 1)
                    objSS_Filter.Conditions.Add(objSS_Filter_Condition)
                    GcSS_00.FilterDescriptions.Add(objSS_Filter)    ''追加
                    Dim blnDown As Integer = 0

                    ''選択行以前を折り畳む
                    For lLoop As Integer = 0 To intRow - 1
                        ' Every row above the selection is grayed and given height 0, whatever its
                        ' level.
                        GcSS_00.RowHeader.Rows(lLoop).Background = New SolidColorBrush(Colors.LightGray)
                        GcSS_00.RowHeader.Rows(lLoop).Height = 0

                    Next

                    ' The selected row gets the default height alc0 (40), so it is visible again
                    ' even if an earlier call collapsed it.
                    GcSS_00.RowHeader.Rows(intRow).Height = alc0
                    GcSS_00.RowHeader.Rows(intRow).Background = New SolidColorBrush(Colors.LightGray)

                    ''選択行の子（レベルintLevel+1）を表示 他は非表示  
                    For lLoop As Integer = intRow + 1 To GcSS_00.RowCount - 1
                        ' blnDown latches to 1 at the first later row whose level is not deeper
                        ' than the selection, which ends the selected node's subtree; from then on
                        ' every row is hidden. Example: levels 1,2,3,2,3 with intRow=1 (level 2).
                        ' Row 2 (level 3) is shown in yellow. Row 3 (level 2) sets the latch, so
                        ' rows 3 and 4 are both hidden.
                        If GcSS_00(lLoop, "レベル").Value <= intLevel Then
                            blnDown = 1
                        End If

                        ' Only rows exactly one level deeper, inside the subtree, are shown in
                        ' yellow at height 40; grandchildren stay hidden. レベル cell values are
                        ' compared late-bound, so a non-numeric level raises and ends in the
                        ' catch.
                        If GcSS_00(lLoop, "レベル").Value = intLevel + 1 And blnDown = 0 Then

                            GcSS_00.RowHeader.Rows(lLoop).Background = New SolidColorBrush(Colors.Yellow)
                            GcSS_00.RowHeader.Rows(lLoop).Height = alc0
                        Else
                            GcSS_00.RowHeader.Rows(lLoop).Background = New SolidColorBrush(Colors.LightGray)
                            GcSS_00.RowHeader.Rows(lLoop).Height = 0
                        End If

                    Next
                End If
            End If

            ' Scrolling and full-row selection run even when the toggle is off. An intRow outside
            ' the row range raises, and False is returned.
            GcSS_00.ShowRow(intRow, VerticalPosition.Nearest)       '先頭行を表示する
            GcSS_00.Select(New CellRange(intRow, 0, 1, GcSS_00.ColumnCount), SelectionType.New)  ' 先頭行を選択状態にする

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function
#End Region

    '2021/06/28　TreeView比較
    Public Function TreeviewSelectedItemChanged_比較_Sub(ByVal ToggleButton1 As ToggleButton, ByVal intRow As Integer, ByRef GcSS_00 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid,
                    ByVal lstTreeView_Model As List(Of TreeView_Model), ByVal lstZenhyoList As List(Of ZenhyoList), ByVal lstU000_U040_Kijyun As List(Of H2Classes.Model.Row_U000_U040),
                                                         ByVal dicTreeview_Err As Dictionary(Of Integer, String)) As Boolean
        ' Instead of hiding rows, replaces the grid's ItemsSource with a new list holding the
        ' selected lstZenhyoList entry and its direct children, then colours cells whose
        ' comparison result is ×. Here intRow indexes lstZenhyoList, not the grid. If the toggle
        ' is unchecked or the level is non-numeric, the grid is left unchanged and True is
        ' returned.
        Try

            'スプレッドシート 検索方法定義
            Dim objSS_Filter As SpreadFilterDescription = New SpreadFilterDescription()
            objSS_Filter.ColumnName = "レベル" ' 検索カラム名
            ' フィルタ方法
            Dim objSS_Filter_Condition As IncludeListCondition = New IncludeListCondition()

            Dim intLevel As Integer = 0

            If ToggleButton1.IsChecked.GetValueOrDefault(True) Then      'Expand All

                If IsNumeric(lstZenhyoList(intRow).レベル) Then

                    Dim skCommonData As SkClasses.Common.SkStringMath.SkStringData = New SkClasses.Common.SkStringMath.SkStringData
                    Dim lstSubZenHyoList As List(Of ZenhyoList) = New List(Of ZenhyoList)

                    'ここだけ　ZenhyoList　に、名称・規格・単位　が　U040から転記されている状態なので元のテーブルU040を見に行く
                    Dim intRecNo As Integer = Split(lstZenhyoList(intRow).レコードID, ",")(0)
                    ' The record number before the first comma of レコードID is used directly as an
                    ' index into lstU000_U040_Kijyun, so that list must be positioned by record
                    ' number. An out-of-range number raises and returns False. The converted names
                    ' are written back into the lstZenhyoList entries themselves.
                    lstZenhyoList(intRow).名称 = skCommonData.KeywordHenkanToKey(lstU000_U040_Kijyun(intRecNo).U040_A011_名称)
                    lstZenhyoList(intRow).規格 = skCommonData.KeywordHenkanToKey(lstU000_U040_Kijyun(intRecNo).U040_A012_規格)
                    lstZenhyoList(intRow).単位 = skCommonData.KeywordHenkanToKey(lstU000_U040_Kijyun(intRecNo).U040_A014_単位)

                    intLevel = lstZenhyoList(intRow).レベル
                    ' The selected entry is added first, so it becomes row 0 of the grid.
                    lstSubZenHyoList.Add(lstZenhyoList(intRow))

                    ''選択行の子（レベルintLevel+1）を表示 他は非表示  
                    For lLoop As Integer = intRow + 1 To lstZenhyoList.Count - 1
                        ' Unlike the plain variant, the scan stops at the first row not deeper
                        ' than the selection, so only the subtree is read. Rows two or more levels
                        ' deeper are passed over, and their names are not reloaded.
                        If lstZenhyoList(lLoop).レベル <= intLevel Then
                            Exit For
                        End If
                        If lstZenhyoList(lLoop).レベル = intLevel + 1 Then
                            Dim intRecNo_Child As Integer = Split(lstZenhyoList(lLoop).レコードID, ",")(0)
                            lstZenhyoList(lLoop).名称 = skCommonData.KeywordHenkanToKey(lstU000_U040_Kijyun(intRecNo_Child).U040_A011_名称)
                            lstZenhyoList(lLoop).規格 = skCommonData.KeywordHenkanToKey(lstU000_U040_Kijyun(intRecNo_Child).U040_A012_規格)
                            lstZenhyoList(lLoop).単位 = skCommonData.KeywordHenkanToKey(lstU000_U040_Kijyun(intRecNo_Child).U040_A014_単位)
                            lstSubZenHyoList.Add(lstZenhyoList(lLoop))
                        End If
                    Next
                    ' After this, grid row 0 is the selected entry and rows 1 onward are its
                    ' children in list order; the loop below relies on that layout.
                    GcSS_00.ItemsSource = lstSubZenHyoList

                    ' intTreeView_Errpt holds the position of the last match in dicTreeview_Err,
                    ' and each row's search starts there rather than at the first entry. Rows must
                    ' therefore meet their entries in dicTreeview_Err in the same order, or a
                    ' later row whose entry lies before the pointer finds nothing.
                    Dim intTreeView_Errpt As Integer = 0 '2021/07/01　TreeViewのエラー件数と同じ件数をループして無効データによるループ回転抑止
                    ' Reuses the intRow parameter as the loop counter; the original index is no
                    ' longer needed once ItemsSource has been replaced.
                    For intRow = 0 To GcSS_00.RowCount - 1
                        ' =============================================
                        '   表頭行にマーキング
                        ' =============================================

                        If intRow = 0 Then
                            ' Row 0, the selected parent, is marked white on blue at font size 12
                            ' in every column.
                            For intColumnNo As Integer = 0 To GcSS_00.ColumnCount - 1
                                GcSS_00(intRow, intColumnNo).Foreground = New SolidColorBrush(Colors.White)
                                GcSS_00(intRow, intColumnNo).Background = New SolidColorBrush(Colors.Blue)
                                GcSS_00(intRow, intColumnNo).FontSize = 12
                            Next

                        End If
                        ' =============================================
                        '  比較前と変わっている場所にマーキング
                        ' =============================================
                        '現時点で検索行はTreeviewErrコレクションのキー
                        If lstTreeView_Model IsNot Nothing AndAlso IsNumeric(Split(GcSS_00(intRow, "レコードID").Value, ",")(0)) Then
                            Dim intRecID As Integer = Split(GcSS_00(intRow, "レコードID").Value, ",")(0)
                            Dim strTreeExp As String = Nothing
                            For intCnt As Integer = intTreeView_Errpt To dicTreeview_Err.Count - 1
                                ' Entries are read by position in the dictionary's value order,
                                ' and the RecNo parameter of each entry is compared numerically
                                ' with the row's record ID.
                                If intRecID = skCommonData.PrmGet(dicTreeview_Err.Values(intCnt), "RecNo") Then
                                    strTreeExp = skCommonData.PrmGet(dicTreeview_Err.Values(intCnt), "TreeNode")
                                    intTreeView_Errpt = intCnt
                                    Exit For
                                End If
                            Next


                            ' When no entry matched, strTreeExp is still Nothing and is passed on
                            ' as such. A Nothing result leaves the row uncoloured, and その他 is not
                            ' cleared.
                            Dim objTreeView_Model As TreeView_Model = TreeViewItem_Serch_Hikaku(lstTreeView_Model, intRecID, strTreeExp)



                            If objTreeView_Model IsNot Nothing Then
                                '=============================================
                                '   単位    "単位"
                                '=============================================
                                If Split(skCommonData.PrmGet(objTreeView_Model.Item, "単位"), ":")(0) = "×" Then
                                    ' A key counts as mismatched when its value in the model's
                                    ' Item parameter string reads × before the first colon; the
                                    ' matching column's text then turns red. Example: a 数量 value
                                    ' of "×:12" splits to "×", so the 数量 cell turns red.
                                    GcSS_00(intRow, "単位").Foreground = New SolidColorBrush(Colors.Red)

                                End If
                                '=============================================
                                '   数量    "数量" 3
                                '=============================================
                                If Split(skCommonData.PrmGet(objTreeView_Model.Item, "数量"), ":")(0) = "×" Then
                                    GcSS_00(intRow, "数量").Foreground = New SolidColorBrush(Colors.Red)
                                End If

                                '=============================================
                                '   単価 単価 4
                                '=============================================
                                If Split(skCommonData.PrmGet(objTreeView_Model.Item, "単価"), ":")(0) = "×" Then
                                    GcSS_00(intRow, "単価").Foreground = New SolidColorBrush(Colors.Red)
                                End If

                                '=============================================
                                '   金額 "金額" 5
                                '=============================================
                                If Split(skCommonData.PrmGet(objTreeView_Model.Item, "金額"), ":")(0) = "×" Then
                                    GcSS_00(intRow, "金額").Foreground = New SolidColorBrush(Colors.Red)
                                End If

                                '=============================================
                                '   名称_規格
                                '=============================================
                                If Split(skCommonData.PrmGet(objTreeView_Model.Item, "名規"), ":")(0) = "×" Then
                                    GcSS_00(intRow, "名称_規格").Foreground = New SolidColorBrush(Colors.Red)
                                End If


                                '=============================================
                                '   共通仮設費_明細   "共通仮設費"、"現場管理費"、"一般管理費"
                                '=============================================
                                GcSS_00(intRow, "その他").Value = ""
                                ' その他 is cleared for each row that has a model. Each mismatched
                                ' detail key below then appends key=value through PrmSet, so
                                ' several mismatches build up in one cell. The appended value is
                                ' the whole model value, × prefix included.
                                If Split(skCommonData.PrmGet(objTreeView_Model.Item, "共通仮設費_明細"), ":")(0) = "×" Then

                                    GcSS_00(intRow, "その他").Foreground = New SolidColorBrush(Colors.Red)
                                    GcSS_00(intRow, "その他").Value = skCommonData.PrmSet(GcSS_00(intRow, "その他").Value, "共通仮設費_明細" & "=" & skCommonData.PrmGet(objTreeView_Model.Item, "共通仮設費_明細"))
                                End If

                                '=============================================
                                '   現場管理費_明細   現場管理費　現場管理費（技管あり）
                                '=============================================
                                If Split(skCommonData.PrmGet(objTreeView_Model.Item, "現場管理費_明細"), ":")(0) = "×" Then
                                    GcSS_00(intRow, "その他").Foreground = New SolidColorBrush(Colors.Red)
                                    GcSS_00(intRow, "その他").Value = skCommonData.PrmSet(GcSS_00(intRow, "その他").Value, "現場管理費_明細" & "=" & skCommonData.PrmGet(objTreeView_Model.Item, "現場管理費_明細"))
                                End If

                                '=============================================
                                '   一般管理費_明細
                                '=============================================
                                If Split(skCommonData.PrmGet(objTreeView_Model.Item, "一般管理費_明細"), ":")(0) = "×" Then
                                    GcSS_00(intRow, "その他").Foreground = New SolidColorBrush(Colors.Red)
                                    GcSS_00(intRow, "その他").Value = skCommonData.PrmSet(GcSS_00(intRow, "その他").Value, "一般管理費_明細" & "=" & skCommonData.PrmGet(objTreeView_Model.Item, "一般管理費_明細"))
                                End If

                                '=============================================
                                '   明細ユーザー集計
                                '=============================================
                                If Split(skCommonData.PrmGet(objTreeView_Model.Item, "明細ユーザー集計"), ":")(0) = "×" Then
                                    GcSS_00(intRow, "その他").Foreground = New SolidColorBrush(Colors.Red)
                                    GcSS_00(intRow, "その他").Value = skCommonData.PrmSet(GcSS_00(intRow, "その他").Value, "明細ユーザー集計" & "=" & skCommonData.PrmGet(objTreeView_Model.Item, "明細ユーザー集計"))
                                End If

                                '=============================================
                                '   明細数
                                '=============================================
                                If Split(skCommonData.PrmGet(objTreeView_Model.Item, "明細数"), ":")(0) = "×" Then
                                    GcSS_00(intRow, "その他").Foreground = New SolidColorBrush(Colors.Red)
                                    GcSS_00(intRow, "その他").Value = skCommonData.PrmSet(GcSS_00(intRow, "その他").Value, "明細数" & "=" & skCommonData.PrmGet(objTreeView_Model.Item, "明細数"))
                                End If

                                '=============================================
                                '   明細の内訳数
                                '=============================================
                                If Split(skCommonData.PrmGet(objTreeView_Model.Item, "明細の内訳数"), ":")(0) = "×" Then
                                    GcSS_00(intRow, "その他").Foreground = New SolidColorBrush(Colors.Red)
                                    GcSS_00(intRow, "その他").Value = skCommonData.PrmSet(GcSS_00(intRow, "その他").Value, "明細の内訳数" & "=" & skCommonData.PrmGet(objTreeView_Model.Item, "明細の内訳数"))
                                End If

                                '=============================================
                                '   施工P条件
                                '=============================================
                                If Split(skCommonData.PrmGet(objTreeView_Model.Item, "施工P条件"), ":")(0) = "×" Then
                                    GcSS_00(intRow, "その他").Foreground = New SolidColorBrush(Colors.Red)
                                    GcSS_00(intRow, "その他").Value = skCommonData.PrmSet(GcSS_00(intRow, "その他").Value, "施工P条件" & "=" & skCommonData.PrmGet(objTreeView_Model.Item, "施工P条件"))
                                End If
                                '=============================================
                                '   条件選択　"選択条件"
                                '=============================================
                                If Split(skCommonData.PrmGet(objTreeView_Model.Item, "選択条件"), ":")(0) = "×" Then
                                    GcSS_00(intRow, "その他").Foreground = New SolidColorBrush(Colors.Red)
                                    ' A 選択条件 mismatch is recorded in その他 under the label 条件選択, not
                                    ' under its own key.
                                    GcSS_00(intRow, "その他").Value = skCommonData.PrmSet(GcSS_00(intRow, "その他").Value, "条件選択" & "=" & skCommonData.PrmGet(objTreeView_Model.Item, "選択条件"))
                                End If

                            End If
                        End If
                    Next

                End If
            End If

            ' True is returned once colouring ends, even when no row had a model.
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function


    ''' <summary>
    ''' treeviewの展開・折畳み設定状態読込
    ''' </summary>
    ''' <param name="dicTreeExpand"></param>
    ''' <param name="dicTreeCheck"></param>
    ''' <returns></returns>
#Region "treeviewの展開・折畳み設定状態読込 Function TreeViewEpandCheck()"
    ''' <summary>
    ''' Records each tree item's Expand and Check flags by ID. Top-level items are written here, and
    ''' each child is handed to TreeViewEpandCheck_Sub. Child is typed Object, so ID, Expand, Check
    ''' and children are resolved at run time; an item lacking them raises, and False is returned.
    ''' </summary>
    Public Function TreeViewEpandCheck(ByRef dicTreeExpand As Dictionary(Of Integer, Boolean), ByRef dicTreeCheck As Dictionary(Of Integer, Boolean), ByVal TreeViewKaiso As TreeView) As Boolean
        Try
            ' Only dicTreeExpand is cleared. dicTreeCheck keeps entries from earlier calls, and
            ' IDs seen again are overwritten by the indexer; a duplicate ID within the tree keeps
            ' the last value written.
            dicTreeExpand.Clear()
            ' With no ItemsSource, dicTreeExpand ends empty and True is returned.
            If TreeViewKaiso.ItemsSource IsNot Nothing Then
                For Each Child In TreeViewKaiso.ItemsSource
                    dicTreeExpand(Child.ID) = Child.Expand
                    dicTreeCheck(Child.ID) = Child.Check
                    If Child.children.count > 0 Then
                        For Each subTr In Child.children
                            TreeViewEpandCheck_Sub(dicTreeExpand, dicTreeCheck, subTr)
                        Next
                    End If

                Next
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try


    End Function

#End Region

End Class
