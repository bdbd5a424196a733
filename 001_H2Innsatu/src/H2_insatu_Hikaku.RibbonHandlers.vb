' Runs a comparison between two sets of design documents shown side by side in TreeView00 and
' TreeView01, and handles the ribbon controls around it. RibbonCheckBox_比較項目_Set copies the ribbon
' checkbox states into the shared gdicPrm as strings. 比較_発注図書 then calls RibbonButton_比較_sub,
' which turns the checked keys into a "チェック_比較項目" list. It next clears earlier result flags from
' both tree models, passes the priority side first to the view model's 設計書比較, and rebinds both
' trees. The checkbox keys must therefore be written before a comparison reads them.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports GrapeCity.Windows.SpreadGrid
Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.Model
Imports SkClasses.WPF.Gakusyu

Partial Public Class H2_insatu_Hikaku
    Inherits System.Windows.Window

#Region "プロパティ"

#End Region

#Region "ボタン"
    Private Sub 比較_発注図書(strMode As String)
        Try
            ' The handler is attached only while the comparison runs and is detached in Finally,
            ' so repeated runs do not stack duplicate progress handlers.
            AddHandler _H2_Insatu_ViewModel1.ProgressBaer_changed, AddressOf Progress_Change

            Dim myDc As New SkClasses.Common.Dictionary
            '項目のチェックがあるかを確認
            If RibbonButton_比較_sub("発注", gdicPrm) = False Then
                Return
            End If

            '発注図書が選択されているかを確認
            Dim b_発注図書_1 = Not CheckBox_発注図書_1.IsChecked
            ' IsChecked is a nullable Boolean, so an indeterminate box makes its flag Nothing. The
            ' If below then evaluates as not True, so the message appears only when both boxes are
            ' definitely unchecked.
            Dim b_発注図書_2 = Not CheckBox_発注図書_2.IsChecked
            If b_発注図書_1 = True AndAlso b_発注図書_2 = True Then
                MessageBox.Show("発注図書が選択されていません。" & vbCrLf &
                                "発注者から入手した、PDF又は、Excellファイルから、本システムの設計書自動読み込みを行って、まだ積算していない設計書にチェックを付けて再度実行してください。")
                Return
            End If

            '優先データと優先データ使用の比較を行う設計書を決める。
            myDc.ValueSet(gdicPrm, "優先データ", "00")

            '比較結果のフラグをクリア
            比較_フラグクリア(glstTreeView_Model_00)
            比較_フラグクリア(glstTreeView_Model_01)


            Dim bln As Boolean = False
            ' If both boxes are checked, document 1 wins. Otherwise both the tree lists and the
            ' Kijyun lists are swapped, so the first arguments passed to 設計書比較 are always the
            ' priority side.
            If CheckBox_発注図書_1.IsChecked = True Then
                '[00]が優先データ 
                bln = _H2_Insatu_ViewModel1.設計書比較("発注図書",
                                                  glstTreeView_Model_00, glstTreeView_Model_01, glstU000_U040_Kijyun_00, glstU000_U040_Kijyun_01, gdicPrm)
            Else
                '[01]が優先データ 
                myDc.ValueSet(gdicPrm, "優先データ", "01")
                bln = _H2_Insatu_ViewModel1.設計書比較("発注図書",
                                                  glstTreeView_Model_01, glstTreeView_Model_00, glstU000_U040_Kijyun_01, glstU000_U040_Kijyun_00, gdicPrm)
            End If

            '抽出した設計書を表示
            If bln = False Then
                ' On failure the trees keep their current binding. In "階層単位チェック" mode nothing is
                ' rebound either, and the results stay only in the model lists.
                MessageBox.Show("設計書の比較に失敗しました。")
            Else
                '比較結果を適用
                If strMode = "階層単位チェック" Then
                    '何もしない
                Else
                    ' Clearing ItemsSource before assigning the same list instances back makes
                    ' each view rebuild from the updated items. Reassigning an identical reference
                    ' would not refresh the view.
                    TreeView00.ItemsSource = Nothing
                    TreeView01.ItemsSource = Nothing
                    TreeView00.ItemsSource = glstTreeView_Model_00
                    TreeView01.ItemsSource = glstTreeView_Model_01
                End If
            End If

        Catch ex As Exception
            ' Exceptions are logged as warnings to the event log and the file log, then swallowed,
            ' so the caller sees no error.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        Finally
            RemoveHandler _H2_Insatu_ViewModel1.ProgressBaer_changed, AddressOf Progress_Change
        End Try
    End Sub

    ''' <summary>
    ''' Collects every key of the form "チェック_&lt;strMode&gt;_&lt;item&gt;" whose value is "True" and
    ''' joins the item names with commas. The result is stored as "比較,&lt;items&gt;". For example,
    ''' with mode "発注" and only 数量 and 単位 set to True, the stored value is "比較,数量,単位", in the
    ''' dictionary's enumeration order.
    ''' </summary>
    Private Function RibbonButton_比較_sub(strMode As String, ByRef dicPrm As Dictionary(Of String, Object)) As Boolean
        Try
            Dim myDc As New SkClasses.Common.Dictionary
            Dim strItem As String = ""
            For Each item In dicPrm
                If item.Key.Contains("チェック_") Then
                    If item.Key.Contains("チェック_" & strMode & "_") Then
                        ' Values written by RibbonCheckBox_比較項目_Set are the ToString of a nullable
                        ' Boolean. Only "True" counts, so an unchecked box ("False") or an
                        ' indeterminate one is skipped.
                        If item.Value = "True" Then
                            If String.IsNullOrWhiteSpace(strItem) Then
                            Else
                                strItem += ","
                            End If
                            ' Strips the prefix so that only the item name is appended.
                            strItem += Replace(item.Key, "チェック_" & strMode & "_", "")
                        End If
                    End If
                End If
            Next
            If String.IsNullOrWhiteSpace(strItem) Then
                ' The key is reset to empty so that a previous item list cannot be reused after an
                ' empty selection.
                myDc.ValueSet(dicPrm, "チェック_比較項目", "")
                MessageBox.Show("チェック項目が指定されていません。チック項目を指定して再度実行してください。")
                Return False
            End If
            myDc.ValueSet(dicPrm, "チェック_比較項目", "比較," & strItem)

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' Returning False on an exception makes 比較_発注図書 abort as though nothing were selected.
            Return False
        End Try
    End Function

    ''' <summary> 設計書比較の結果のフラグをクリア </summary>
    Private Function 比較_フラグクリア(ByRef lstTreeview As List(Of TreeView_Model)) As Boolean
        Dim mySkString As New SkStringMath.SkStringData

        ' Walks the top-level nodes and recurses into each node's children before resetting the
        ' node itself. Every node's Item is rewritten to just "アイコン=<value>", which drops any
        ' other key=value entries that a previous comparison left in it.
        For Each items In lstTreeview
            If items.Children.Count > 0 Then
                比較_フラグクリア_sub(items)
            End If
            ' Reads only the アイコン entry from the parameter string. That entry is the one piece
            ' kept through the reset.
            Dim strVal As String = mySkString.PrmGet(items.Item, "アイコン")
            items.Item = "アイコン=" & strVal
        Next

        Return True
    End Function

    ''' <summary>
    ''' Does the same reset as 比較_フラグクリア for one node's children. Together the two functions reach
    ''' nodes at every depth.
    ''' </summary>
    Private Function 比較_フラグクリア_sub(ByRef lstTreeview As TreeView_Model) As Boolean
        Dim mySkString As New SkStringMath.SkStringData

        For Each items In lstTreeview.Children
            If items.Children.Count > 0 Then
                比較_フラグクリア_sub(items)
            End If
            Dim strVal As String = mySkString.PrmGet(items.Item, "アイコン")
            items.Item = "アイコン=" & strVal
        Next

        Return True
    End Function


    ''' <summary>
    ''' 学人Ctrl+CButton クリック時ハンドラ
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントデータ</param>
    Private Sub RibbonButton_GakusyuClear_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)

    End Sub

    ''' <summary>
    ''' 出力先指定ボタン クリック時ハンドラ
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントデータ</param>
    Private Sub RibbonButton_SyuturyokuSaki_Settei_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)


    End Sub

    ''' <summary>
    ''' 調表ボタン クリック時ハンドラ
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントデータ</param>
    Private Sub RibbonButton_Cyohyo_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)

    End Sub

    ''' <summary>
    ''' ミニパネルボタン チェック時ハンドラ
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントデータ</param>
    Private Sub RibbonToggleButton_RibbonMini_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)

    End Sub

    ''' <summary>
    ''' 保存して閉じるメニュー クリック時ハンドラ
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントデータ</param>
    Private Sub RibbonApplicationMenuItem_HozonSyuryo_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)

    End Sub

    ''' <summary>
    ''' 閉じるメニュー クリック時ハンドラ
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントデータ</param>
    Private Sub RibbonApplicationMenuItem_Syuryo_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)

    End Sub
#End Region

    Private Sub Ribbon_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

    End Sub

    Private Sub Ribbon_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs)

    End Sub

    Private Sub RibbonButton_Syuryo_Click(sender As Object, e As RoutedEventArgs)
        ' Closes the comparison window directly, with no save step.
        Me.Close()

    End Sub
    Private Sub TreeView01_Scroll(sender As Object, e As ScrollEventArgs)

    End Sub

    Private Sub TreeView_Scroll(sender As Object, e As ScrollEventArgs)

    End Sub

    ''' <summary>
    ''' Each value is stored as the string form of IsChecked. The 積上 keys and 発注 keys share the
    ''' "チェック_" prefix, and RibbonButton_比較_sub tells them apart by the mode segment.
    ''' </summary>
    Private Sub RibbonCheckBox_比較項目_Set()
        Dim myData As New Dictionary
        'チェックボックスの選択状態をグローバルに保持

        myData.ValueSet(gdicPrm, "チェック_積上_名規", RibbonCheckBox_積上_名規.IsChecked.ToString)
        myData.ValueSet(gdicPrm, "チェック_積上_数量", RibbonCheckBox_積上_数量.IsChecked.ToString)
        myData.ValueSet(gdicPrm, "チェック_積上_単位", RibbonCheckBox_積上_単位.IsChecked.ToString)
        myData.ValueSet(gdicPrm, "チェック_積上_単価", RibbonCheckBox_積上_単価.IsChecked.ToString)
        myData.ValueSet(gdicPrm, "チェック_積上_金額", RibbonCheckBox_積上_金額.IsChecked.ToString)

        myData.ValueSet(gdicPrm, "チェック_積上_共通仮設費_明細", RibbonCheckBox_積上_共通仮設費_明細.IsChecked.ToString)
        myData.ValueSet(gdicPrm, "チェック_積上_現場管理費_明細", RibbonCheckBox_積上_現場管理費_明細.IsChecked.ToString)
        myData.ValueSet(gdicPrm, "チェック_積上_一般管理費_明細", RibbonCheckBox_積上_一般管理費_明細.IsChecked.ToString)
        myData.ValueSet(gdicPrm, "チェック_積上_明細ユーザー集計", RibbonCheckBox_積上_明細ユーザー集計.IsChecked.ToString)
        ' The value comes back as an Object and is compared with "True". When user totals are on,
        ' the nine related setting keys are forced to "True". Otherwise all of them, including
        ' this key, become "False", which also turns an indeterminate state into "False".
        If gdicPrm("チェック_積上_明細ユーザー集計") = "True" Then
            myData.ValueSet(gdicPrm, "チェック_積上_明細ユーザー集計", "True")
            myData.ValueSet(gdicPrm, "チェック_積上_労務費一括割り増し", "True")
            myData.ValueSet(gdicPrm, "チェック_積上_労務補正_時間外", "True")
            myData.ValueSet(gdicPrm, "チェック_積上_労務補正_深夜", "True")
            myData.ValueSet(gdicPrm, "チェック_積上_労務補正_休日", "True")
            myData.ValueSet(gdicPrm, "チェック_積上_船舶供用係数", "True")
            myData.ValueSet(gdicPrm, "チェック_積上_共通仮設費_設定", "True")
            myData.ValueSet(gdicPrm, "チェック_積上_現場管理費_設定", "True")
            myData.ValueSet(gdicPrm, "チェック_積上_一般管理費_設定", "True")
        Else
            myData.ValueSet(gdicPrm, "チェック_積上_明細ユーザー集計", "False")
            myData.ValueSet(gdicPrm, "チェック_積上_労務費一括割り増し", "False")
            myData.ValueSet(gdicPrm, "チェック_積上_労務補正_時間外", "False")
            myData.ValueSet(gdicPrm, "チェック_積上_労務補正_深夜", "False")
            myData.ValueSet(gdicPrm, "チェック_積上_労務補正_休日", "False")
            myData.ValueSet(gdicPrm, "チェック_積上_船舶供用係数", "False")
            myData.ValueSet(gdicPrm, "チェック_積上_共通仮設費_設定", "False")
            myData.ValueSet(gdicPrm, "チェック_積上_現場管理費_設定", "False")
            myData.ValueSet(gdicPrm, "チェック_積上_一般管理費_設定", "False")
        End If

        ' These are the "発注" keys that 比較_発注図書 reads through RibbonButton_比較_sub.
        myData.ValueSet(gdicPrm, "チェック_発注_名規", RibbonCheckBox_発注_名規.IsChecked.ToString)
        myData.ValueSet(gdicPrm, "チェック_発注_数量", RibbonCheckBox_発注_数量.IsChecked.ToString)
        myData.ValueSet(gdicPrm, "チェック_発注_単位", RibbonCheckBox_発注_単位.IsChecked.ToString)
        myData.ValueSet(gdicPrm, "チェック_発注_施工P条件", RibbonCheckBox_発注_施工P条件.IsChecked.ToString)
        myData.ValueSet(gdicPrm, "チェック_発注_明細", RibbonCheckBox_発注_明細.IsChecked.ToString)
        myData.ValueSet(gdicPrm, "チェック_発注_明細数", RibbonCheckBox_発注_明細数.IsChecked.ToString)
        myData.ValueSet(gdicPrm, "チェック_発注_明細の内訳数", RibbonCheckBox_発注_明細の内訳数.IsChecked.ToString)

    End Sub

    Private Sub CheckBox_基本情報_経費の比較_Click(sender As Object, e As RoutedEventArgs)
        '予定価格の情報を表示する。

        基本情報_経費の比較_表示()
    End Sub

    ''' <summary>
    ''' Shows or hides the expense comparison row by switching its height between one star (fill)
    ''' and zero pixels. The button label and both icon sizes are swapped to match the new state.
    ''' </summary>
    Private Sub 基本情報_経費の比較_表示()
        Dim myRres As New ResourceManager

        '予定価格の情報を表示する。
        If CheckBox_基本情報_経費の比較.IsChecked = True Then
            RowDefinitions_基本_経費比較.Height = New System.Windows.GridLength(1, GridUnitType.Star)
            RibbonButton_経費情報閉じる.Label = "経費情報閉る"
            ' The bitmaps are built from named resources through ResourceManager. The On/Off pair
            ' must exist in both the 32px and 16px sizes.
            RibbonButton_経費情報閉じる.LargeImageSource = myRres.CreateBitmapSource("Kihon_Keihi_On_32px")
            RibbonButton_経費情報閉じる.SmallImageSource = myRres.CreateBitmapSource("Kihon_Keihi_On_16px")
        Else
            RowDefinitions_基本_経費比較.Height = New System.Windows.GridLength(0, GridUnitType.Pixel)
            RibbonButton_経費情報閉じる.Label = "経費情報開く"
            RibbonButton_経費情報閉じる.LargeImageSource = myRres.CreateBitmapSource("Kihon_Keihi_Off_32px")
            RibbonButton_経費情報閉じる.SmallImageSource = myRres.CreateBitmapSource("Kihon_Keihi_Off_16px")
        End If

    End Sub

    Private Sub RibbonButton_比較実行_Click(sender As Object, e As RoutedEventArgs)

        Kaishi("")
    End Sub

    Private Sub RibbonButton_相違明細検索_Click(sender As Object, e As RoutedEventArgs)
        ' The clicked button's Name is used as the search mode. The cast requires the sender to be
        ' a Microsoft.Windows.Controls.Ribbon RibbonButton, and any other sender throws
        ' InvalidCastException. Column and row start at zero.
        Dim btname As String = CType(sender, Microsoft.Windows.Controls.Ribbon.RibbonButton).Name
        Dim strMode As String = btname
        Dim intCol As Integer = 0
        Dim intRow As Integer = 0

        相違明細検索(strMode, intCol, intRow)

    End Sub
End Class
