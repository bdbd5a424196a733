' Shows the level-0 sections of a design document (construction sections, or business-cost
' sections in business mode) in a spread grid and edits each section's number, name, group,
' expense category and calculation setting. Displayed fills the grid from the T031 lists held by
' _T030_設計書インスタンス, and Update_複数設計書 writes the grid back into those lists. Between the two, the
' grid and button handlers keep row numbers, keys and master names in step. The caller must set
' _T030_設計書インスタンス, both selection view models and _表示モード_新規or変更 before calling Displayed. In
' new/edit mode with a single estimate, the grid carries one extra trailing row for adding
' entries, and Update_複数設計書 leaves that row out.
Imports GrapeCity.Windows.SpreadGrid
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Threading
Imports SkClasses.Common.SkLog
Imports SkProtection.SkProtection

Partial Public Class Kihon_View_複数設計書
    Inherits UserControl

    ''' <summary>
    ''' Source and target of all data on this screen; Displayed and Update_複数設計書 return False while
    ''' it is Nothing.
    ''' </summary>
    Friend _T030_設計書インスタンス As ViewModel_T030_設計書
    ''' <summary>
    ''' Supplies both the expense-category selection dialog and the lookup of category names by the
    ''' pair HyoujyunUser and ID.
    ''' </summary>
    Friend Property Select_経費区分_ViewModel As H2.Select.Select_ViewModel_KeihiKubun
    Friend Property Select_経費区分_filterRule As String
    ''' <summary>
    ''' Same role as the expense-category view model, for calculation settings; its list is searched
    ''' with the ID trimmed of a leading "-" in set経費_計算設定_From_T031_設計書_積算 but with the ID as
    ''' stored in the other methods.
    ''' </summary>
    Friend Property Select_計算設定_ViewModel As H2.Select.Select_ViewModel_KeisanSettei
    Friend Property Select_計算設定_filterRule As String
    ''' <summary>
    ''' Raised by Update_複数設計書 just before it reports blank required cells and returns False.
    ''' </summary>
    Friend Event 入力チェック_False()
    ''' <summary>
    ''' True in new or edit mode, which unlocks the grid, enables row insert and delete, adds the
    ''' trailing row and checks the expense-category name on save.
    ''' </summary>
    Friend _表示モード_新規or変更 As Boolean

    Private myEventlog As SKEventLog
    Private myFilelog As SKFileLog
    Private Gloval_Protect As SkProtection_GI

    ''' <summary>
    ''' Shared dataset read from application properties; its T400 rows provide the section-name
    ''' choices.
    ''' </summary>
    Dim _dsSonota As DataSet_Sonota

    ''' <summary>
    ''' Raised by dispUpdate計算設定; the first argument is the grid row index it wrote to.
    ''' </summary>
    Friend Event 計算設定の変更(int工事費番号 As Integer, selected計算設定 As Row_KeisanSetteiMaster)
    ''' <summary>
    ''' Takes the event log, file log, protection object and shared dataset from
    ''' Application.Current.Properties; TryCast leaves a field Nothing when its key is missing or
    ''' holds another type.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム エディター で必要です。
        myEventlog = TryCast(Application.Current.Properties("eventlog"), SKEventLog)
        myFilelog = TryCast(Application.Current.Properties("filelog"), SKFileLog)
        Gloval_Protect = TryCast(Application.Current.Properties("protect"), SkProtection_GI)
        _dsSonota = TryCast(Application.Current.Properties("dataset_sonota"), DataSet_Sonota)

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        InitializeComponent()

        Try
            ' Row copy and paste are withdrawn from the grid menu while row insert stays offered;
            ' Displayed later sets insert and remove visibility per mode.
            ExGcSpreadGrid1.copyRowMenuItem.Visibility = Visibility.Collapsed
            ExGcSpreadGrid1.pasteRowMenuItem.Visibility = Visibility.Collapsed
            ExGcSpreadGrid1.insertRowMenuItem.Visibility = Visibility.Visible
            ' Both expense-category columns get a validator that rejects Nothing or an empty
            ' string.
            CType(ExGcSpreadGrid1, GcSpreadGrid).Columns("経費区分名").CellValidator = New Validator_必須チェック(ExGcSpreadGrid1, "必須項目です。")
            CType(ExGcSpreadGrid1, GcSpreadGrid).Columns("経費区分_ID").CellValidator = New Validator_必須チェック(ExGcSpreadGrid1, "必須項目です。")

            If Not Gloval_Protect Is Nothing Then
                ' ProKubu 16 is business mode, where the same screen handles business-cost
                ' sections, so the note and two column headers are relabelled.
                Select Case Gloval_Protect.ProKubu
                    Case 16  '業務モード
                        Label2.Content = "※この画面では、レベル0(業務費)の追加、削除、名称変更、経費区分・計算設定の変更を行います。"
                        CType(ExGcSpreadGrid1, GcSpreadGrid).Columns("工事費番号").Header = "業務費番号"
                        CType(ExGcSpreadGrid1, GcSpreadGrid).Columns("工事費名").Header = "業務費名"
                End Select
            End If


        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

    End Sub

    Private Sub Kihon_View_工事費_Loaded(sender As Object, e As RoutedEventArgs)


    End Sub
    ''' <summary>
    ''' Fills the grid once and configures it for the current mode; returns True on success or when
    ''' rows are already present, and False when no design document is set or an exception is
    ''' logged.
    ''' </summary>
    Friend Function Displayed() As Boolean
        Try

            ' A grid that already has rows is left as it is, so later calls, such as the one from
            ' dispUpdate計算設定, do not rebuild it; only an empty grid disables the expense-method
            ' combo.
            If ExGcSpreadGrid1.Rows.Count > 0 Then
                Return True
            Else
                ComboBox_経費計算方法.IsEnabled = False
            End If

            '初期化・・・
            If _T030_設計書インスタンス Is Nothing Then
                Return False
            End If


            ' Stored value 1 selects index 0, and values 0 and 2 select index 1; Update_複数設計書 maps
            ' the item Content back, 合算 to 1 and 合計計算 to 2. Any other value leaves the selection
            ' untouched.
            Select Case _T030_設計書インスタンス._T030_設計書.T030_I014_経費算定方法
                Case 0  '合計計算(初期値)
                    Me.ComboBox_経費計算方法.SelectedIndex = 1
                Case 1  '合算
                    Me.ComboBox_経費計算方法.SelectedIndex = 0
                Case 2  'レベル0毎に異なる経費区分と計算設定で計算して、工事価格を合計
                    Me.ComboBox_経費計算方法.SelectedIndex = 1
            End Select

            ' Group choices are a blank plus the letters A to Z, 27 entries in all, and cannot be
            ' typed freely.
            Dim cmb As New ComboBoxCellType
            Dim listGroup As New List(Of String)
            listGroup.Add("")
            listGroup.Add("A")
            listGroup.Add("B")
            listGroup.Add("C")
            listGroup.Add("D")
            listGroup.Add("E")
            listGroup.Add("F")
            listGroup.Add("G")
            listGroup.Add("H")
            listGroup.Add("I")
            listGroup.Add("J")
            listGroup.Add("K")
            listGroup.Add("L")
            listGroup.Add("M")
            listGroup.Add("N")
            listGroup.Add("O")
            listGroup.Add("P")
            listGroup.Add("Q")
            listGroup.Add("R")
            listGroup.Add("S")
            listGroup.Add("T")
            listGroup.Add("U")
            listGroup.Add("V")
            listGroup.Add("W")
            listGroup.Add("X")
            listGroup.Add("Y")
            listGroup.Add("Z")

            cmb.IsEditable = False
            cmb.ItemsSource = listGroup

            CType(Me.ExGcSpreadGrid1, GrapeCity.Windows.SpreadGrid.GcSpreadGrid).Columns("グループ名").CellType = cmb

            '工事費名のComboBox・・・
            Dim listBox工事費名 As New List(Of String)
            Dim cmb2 As New GrapeCity.Windows.SpreadGrid.ComboBoxCellType

            ' Section names come from the T400 rows of category レベル0リスト in order of L003_行; the
            ' combo is editable, so names outside this list can also be typed.
            Dim q = From c In _dsSonota.T400 Where c.A000_名称_区分 = "レベル0リスト" Order By c.L003_行 Ascending

            For Each row In q.ToList
                listBox工事費名.Add(row.A010_リストデータ)
            Next

            cmb2.IsEditable = True
            cmb2.ItemsSource = listBox工事費名

            CType(Me.ExGcSpreadGrid1, GrapeCity.Windows.SpreadGrid.GcSpreadGrid).Columns("工事費名").CellType = cmb2


            ' Rows are cleared before filling, so row indexes start at 0 and match rowIndex below.
            Me.ExGcSpreadGrid1.Rows.Clear()

            Dim row_T031 As New Row_複数設計書
            Dim row_T031_temp As New Row_複数設計書

            Dim rowIndex As Integer = 0

            ' Without stored section headers, a single row numbered 1 is made, named after the
            ' first list entry and given the settings of the first estimate row. An empty name
            ' list makes First throw, which is logged and returns False.
            If _T030_設計書インスタンス.childViewModel_T031_設計書_積算.lstT031_複数設計書_表題.Count < 1 Then

                ExGcSpreadGrid1.Rows.AddNew()
                CType(ExGcSpreadGrid1, GcSpreadGrid).Cells(rowIndex, "工事費番号").Value = 1
                CType(ExGcSpreadGrid1, GcSpreadGrid).Cells(rowIndex, "工事費名").Value = listBox工事費名.First
                set経費_計算設定_From_T031_設計書_積算(rowIndex, _T030_設計書インスタンス.childViewModel_T031_設計書_積算.lstT031_設計書_積算(0))

            Else
                ' One grid row per header, in list order; rowIndex tracks the grid row being
                ' filled.
                For Each item As Row_T031_設計書_積算 In _T030_設計書インスタンス.childViewModel_T031_設計書_積算.lstT031_複数設計書_表題

                    ExGcSpreadGrid1.Rows.AddNew()
                    CType(ExGcSpreadGrid1, GcSpreadGrid).Cells(rowIndex, "工事費番号").Value = item.T031_A010_工事費番号
                    CType(ExGcSpreadGrid1, GcSpreadGrid).Cells(rowIndex, "工事費名").Value = item.T031_A017_工事費名
                    CType(ExGcSpreadGrid1, GcSpreadGrid).Cells(rowIndex, "グループ名").Value = item.T031_A030_グループ名

                    For Each item3 As Row_T031_設計書_積算 In _T030_設計書インスタンス.childViewModel_T031_設計書_積算.lstT031_複数設計書_明細
                        ' Digits of the estimate ID link detail rows to a header: the digit at
                        ' position 4 must match the header's, and the digit at position 5 must
                        ' equal the active estimate's ID. For example, detail 130021 matches
                        ' header 130020 when the active estimate ID is 1. Each match overwrites
                        ' the row's settings, so the last matching detail wins.
                        If item3.T031_L001_積算ID.ToString.Substring(4, 1) = item.T031_L001_積算ID.ToString.Substring(4, 1) And _
                           item3.T031_L001_積算ID.ToString.Substring(5, 1) = _T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_L001_積算ID Then
                            set経費_計算設定_From_T031_設計書_積算(rowIndex, item3)

                        End If
                    Next

                    rowIndex += 1

                Next

            End If

            ' In new or edit mode the first combo entry, the one stored as 1 (合算), is hidden.
            If _表示モード_新規or変更 Then
                CType(Me.ComboBox_経費計算方法.Items(0), ComboBoxItem).Visibility = Visibility.Collapsed
            End If

            ' With two or more estimates, or outside new/edit mode, the grid cannot grow or
            ' shrink. The expense-category button is hidden, and the calculation-setting button
            ' shows only when there is a single estimate.
            If _T030_設計書インスタンス.childViewModel_T031_設計書_積算.lstT031_設計書_積算.Count >= 2 Or _表示モード_新規or変更 = False Then
                ExGcSpreadGrid1.insertRowMenuItem.Visibility = Visibility.Collapsed
                ExGcSpreadGrid1.removeRowMenuItem.Visibility = Visibility.Collapsed

                '工事費番号以外のセルをLock
                For Each col In CType(ExGcSpreadGrid1, GcSpreadGrid).Columns
                    ' Every column except グループ名 is locked, so only the group can still be changed
                    ' in this layout.
                    If col.Name <> "グループ名" Then
                        col.Locked = True
                    End If
                Next

                CType(ExGcSpreadGrid1, GcSpreadGrid).Columns("経費区分Combo").IsVisible = False
                If _T030_設計書インスタンス.childViewModel_T031_設計書_積算.lstT031_設計書_積算.Count >= 2 Then
                    CType(ExGcSpreadGrid1, GcSpreadGrid).Columns("計算設定Combo").IsVisible = False
                Else
                    CType(ExGcSpreadGrid1, GcSpreadGrid).Columns("計算設定Combo").IsVisible = True
                End If
            Else
                'レベル0設計書がない場合
                CType(ExGcSpreadGrid1, GcSpreadGrid).Columns("計算設定Combo").IsVisible = True
                ExGcSpreadGrid1.insertRowMenuItem.Visibility = Visibility.Visible
                ExGcSpreadGrid1.removeRowMenuItem.Visibility = Visibility.Visible
                ' This branch is new/edit mode with a single estimate; the extra empty row added
                ' here is the trailing row that Update_複数設計書 excludes by counting Rows.Count - 1.
                ExGcSpreadGrid1.Rows.AddNew()

            End If

            ' Two rows or fewer leaves at most one section beside the trailing row, so removal is
            ' withheld to keep at least one section.
            If ExGcSpreadGrid1.Rows.Count <= 2 Then
                ExGcSpreadGrid1.removeRowMenuItem.Visibility = Visibility.Collapsed
            End If

            ' Removing before adding keeps exactly one subscription per handler however often
            ' Displayed runs.
            RemoveHandler ExGcSpreadGrid1.insertedRowItem, AddressOf GcSpreadGrid1_insertedRowItem
            AddHandler ExGcSpreadGrid1.insertedRowItem, AddressOf GcSpreadGrid1_insertedRowItem

            RemoveHandler ExGcSpreadGrid1.deletedRowItem, AddressOf GcSpreadGrid1_deletedRowItem
            AddHandler ExGcSpreadGrid1.deletedRowItem, AddressOf GcSpreadGrid1_deletedRowItem


            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try

    End Function

    ''' <summary>
    ''' Gives a newly inserted row the next free section number if it has none, the fixed name 付帯工事費
    ''' and, under 合算, the first estimate's settings, then shows the remove menu again.
    ''' </summary>
    Private Sub GcSpreadGrid1_insertedRowItem(insertedRowIndex As Integer)
        Try

            If String.IsNullOrWhiteSpace(CType(Me.ExGcSpreadGrid1, GcSpreadGrid)(insertedRowIndex, "工事費番号").Value) Then
                CType(Me.ExGcSpreadGrid1, GcSpreadGrid)(insertedRowIndex, "工事費番号").Value = get工事費番号最大値()
            End If
            ' The name is written even when the row already had one.
            CType(Me.ExGcSpreadGrid1, GcSpreadGrid)(insertedRowIndex, "工事費名").Value = "付帯工事費"

            ' Under 合算 all sections share one expense category, so the new row copies the settings
            ' of the first estimate row.
            If CType(Me.ComboBox_経費計算方法.SelectedItem, ComboBoxItem).Content = "合算" Then
                set経費_計算設定_From_T031_設計書_積算(insertedRowIndex, _T030_設計書インスタンス.childViewModel_T031_設計書_積算.lstT031_設計書_積算(0))
            End If

            ExGcSpreadGrid1.removeRowMenuItem.Visibility = Visibility.Visible

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

    End Sub
    ''' <summary>
    ''' Returns one more than the largest numeric section number in the grid, or 1 when there is
    ''' none; blank or non-numeric cells are skipped. For numbers 1, 3, 2 the value goes from 1 to 2
    ''' after the 1, to 4 after the 3, and stays 4 after the 2.
    ''' </summary>
    Private Function get工事費番号最大値()
        Dim int工事費番号max As Integer = 1
        Try
            For r As Integer = 0 To Me.ExGcSpreadGrid1.Rows.Count - 1
                Dim int As Integer
                If Integer.TryParse(CType(Me.ExGcSpreadGrid1, GcSpreadGrid)(r, "工事費番号").Value, int) Then
                    If int工事費番号max <= int Then
                        int工事費番号max = int + 1
                    End If
                End If

            Next r
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

        Return int工事費番号max
    End Function

    ''' <summary>
    ''' Copies the expense-category and calculation-setting keys of one T031 row into a grid row,
    ''' then fills in both display names from the selection view models. A key with no master match
    ''' leaves its name cell as it was. Always returns True; failures are only logged.
    ''' </summary>
    Private Function set経費_計算設定_From_T031_設計書_積算(rowIndex As Integer, row_T031 As Row_T031_設計書_積算)
        Try
            CType(Me.ExGcSpreadGrid1, GcSpreadGrid)(rowIndex, "経費区分_階層標準ユーザー").Value = row_T031.T031_A044_経費区分マスター_階層標準ユーザー
            CType(Me.ExGcSpreadGrid1, GcSpreadGrid)(rowIndex, "経費区分_階層ID").Value = row_T031.T031_A044_経費区分マスター_階層ID
            CType(Me.ExGcSpreadGrid1, GcSpreadGrid)(rowIndex, "経費区分_区分").Value = row_T031.T031_A006_経費区分マスター_区分
            CType(Me.ExGcSpreadGrid1, GcSpreadGrid)(rowIndex, "経費区分_標準ユーザー").Value = row_T031.T031_A007_経費区分マスター_標準ユーザー
            CType(Me.ExGcSpreadGrid1, GcSpreadGrid)(rowIndex, "経費区分_タイプ").Value = row_T031.T031_A008_経費区分マスター_タイプ
            CType(Me.ExGcSpreadGrid1, GcSpreadGrid)(rowIndex, "経費区分_ID").Value = row_T031.T031_A001_経費区分マスター_ID

            Dim row経費区分 As Row_Select_Base
            ' The name is found by the pair HyoujyunUser and ID read back from the cells just
            ' written.
            row経費区分 = (From c In Me.Select_経費区分_ViewModel.lstMeisai Where c.HyoujyunUser = CType(ExGcSpreadGrid1, GcSpreadGrid).Cells(rowIndex, "経費区分_標準ユーザー").Value _
                                                                                AndAlso c.ID = CType(ExGcSpreadGrid1, GcSpreadGrid).Cells(rowIndex, "経費区分_ID").Value).FirstOrDefault
            If Not row経費区分 Is Nothing Then
                CType(Me.ExGcSpreadGrid1, GcSpreadGrid).Cells(rowIndex, "経費区分名").Value = row経費区分.Name
            End If

            CType(Me.ExGcSpreadGrid1, GcSpreadGrid)(rowIndex, "計算設定_標準ユーザー").Value = row_T031.T031_A042_計算設定マスター_標準ユーザー
            CType(Me.ExGcSpreadGrid1, GcSpreadGrid)(rowIndex, "計算設定_ID").Value = row_T031.T031_A042_計算設定マスター_ID

            Dim row計算設定 As Row_Select_Base
            ' A calculation-setting ID may carry a leading "-" (see Update_複数設計書); it is trimmed
            ' only for this lookup, so "-12" finds master 12 while the cell keeps "-12".
            row計算設定 = (From c In Me.Select_計算設定_ViewModel.lstMeisai Where c.HyoujyunUser = CType(ExGcSpreadGrid1, GcSpreadGrid).Cells(rowIndex, "計算設定_標準ユーザー").Value _
                                                                                AndAlso c.ID = CType(ExGcSpreadGrid1, GcSpreadGrid).Cells(rowIndex, "計算設定_ID").Value.ToString.TrimStart("-"c)).FirstOrDefault
            If Not row計算設定 Is Nothing Then
                CType(Me.ExGcSpreadGrid1, GcSpreadGrid).Cells(rowIndex, "計算設定名").Value = row計算設定.Name
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try


        Return True
    End Function

    ''' <summary>
    ''' When a delete leaves two rows or fewer, the first row gets the first estimate's settings
    ''' again, can no longer be removed through the menu, and is locked.
    ''' </summary>
    Private Sub GcSpreadGrid1_deletedRowItem(insertedRowIndex As Integer)
        Try
            If Me.ExGcSpreadGrid1.Rows.Count <= 2 Then   '合計行を含む
                set経費_計算設定_From_T031_設計書_積算(0, _T030_設計書インスタンス.childViewModel_T031_設計書_積算.lstT031_設計書_積算(0))
                Me.ExGcSpreadGrid1.removeRowMenuItem.Visibility = Visibility.Collapsed
                CType(ExGcSpreadGrid1, GcSpreadGrid).Rows(0).Locked = True

            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the selection dialog for the expense category or the calculation setting of the active
    ''' row and writes the choice back into the grid.
    ''' </summary>
    Private Sub GcSpreadGrid1_ButtonBase_Click(sender As Object, e As RoutedEventArgs)

        '経費区分選択の場合
        Try
            ' The first row's expense category is not chosen here. Instead, the message points to
            ' the summary screen, numbered ② when an enclosing Kihon_View reports IsLayout_IH and
            ' ① otherwise.
            If Me.ExGcSpreadGrid1.ActiveRowIndex = 0 Then  '合計行を含む
                Select Case Me.ExGcSpreadGrid1.ActiveColumn.Name
                    Case "経費区分Combo"
                        '②設計書の場合

                        Dim parent As DependencyObject = System.Windows.Media.VisualTreeHelper.GetParent(Me)
                        Dim parentNode As Kihon_View = Nothing
                        Try
                            ' Walks up the visual tree to the nearest Kihon_View. A failure
                            ' while walking is treated as no ancestor found, which gives the ①
                            ' message.
                            While parent IsNot Nothing
                                If TypeOf parent Is Kihon_View Then
                                    parentNode = DirectCast(parent, Kihon_View)
                                    Exit While
                                End If
                                parent = System.Windows.Media.VisualTreeHelper.GetParent(parent)
                            End While
                        Catch ex As Exception
                            If Not myFilelog Is Nothing Then
                                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                            End If
                            parentNode = Nothing
                        End Try
                        If Not parentNode Is Nothing AndAlso parentNode.IsLayout_IH() Then
                            MessageBox.Show("「②総括情報」" & vbCrLf & _
                                            "「②－６ 経費区分」" & vbCrLf & _
                                            "で変更してください。", "確認", MessageBoxButton.OK, MessageBoxImage.Information)
                        Else
                            MessageBox.Show("「①総括情報」" & vbCrLf & _
                            "「①－６ 経費区分」" & vbCrLf & _
                            "で変更してください。", "確認", MessageBoxButton.OK, MessageBoxImage.Information)

                        End If
                        Exit Sub

                End Select


            End If

            ' A row without a section name cannot get settings; this check applies to both button
            ' columns.
            If String.IsNullOrWhiteSpace(CType(Me.ExGcSpreadGrid1, GcSpreadGrid).Cells(Me.ExGcSpreadGrid1.ActiveRowIndex, "工事費名").Value) Then
                MessageBox.Show("「工事費名」を指定してください。", "確認", MessageBoxButton.OK, MessageBoxImage.Information)
                Exit Sub
            End If

            Dim SelectWindow As New H2.Select.Select_View_xaml_単独選択画面
            SelectWindow.WindowStyle = WindowStyle.ToolWindow

            Select Case Me.ExGcSpreadGrid1.ActiveColumn.Name
                Case "経費区分Combo"

                    ' The dialog starts on the row's current category, built from the four key
                    ' cells.
                    SelectWindow.MinWidth = 900
                    SelectWindow.Width = SelectWindow.MinWidth
                    SelectWindow.Height = SelectWindow.MinHeight

                    SelectWindow.ViewModel = Select_経費区分_ViewModel
                    SelectWindow.filterRule = Select_経費区分_filterRule

                    Dim row As New Row_KeihikubunMaster

                    row.Kaisou_HyoujyunUser = CType(ExGcSpreadGrid1, GcSpreadGrid).Cells(Me.ExGcSpreadGrid1.ActiveRowIndex, "経費区分_階層標準ユーザー").Value
                    row.Kaisou_ID = CType(ExGcSpreadGrid1, GcSpreadGrid).Cells(Me.ExGcSpreadGrid1.ActiveRowIndex, "経費区分_階層ID").Value
                    row.HyoujyunUser = CType(ExGcSpreadGrid1, GcSpreadGrid).Cells(Me.ExGcSpreadGrid1.ActiveRowIndex, "経費区分_標準ユーザー").Value
                    row.ID = CType(ExGcSpreadGrid1, GcSpreadGrid).Cells(Me.ExGcSpreadGrid1.ActiveRowIndex, "経費区分_ID").Value

                    SelectWindow.SelectedItem = row
                    SelectWindow.ShowDialog()

                    '選択後の処理
                    If Not SelectWindow.SelectedItem Is Nothing Then
                        ' Only a Row_KeihikubunMaster result is taken; its six key fields are
                        ' written, and the display name is looked up again from the view model.
                        Dim selected経費区分 As Row_KeihikubunMaster = TryCast(SelectWindow.SelectedItem, Row_KeihikubunMaster)
                        If Not selected経費区分 Is Nothing Then
                            CType(Me.ExGcSpreadGrid1, GcSpreadGrid).Cells(Me.ExGcSpreadGrid1.ActiveRowIndex, "経費区分_階層標準ユーザー").Value = selected経費区分.Kaisou_HyoujyunUser
                            CType(Me.ExGcSpreadGrid1, GcSpreadGrid).Cells(Me.ExGcSpreadGrid1.ActiveRowIndex, "経費区分_階層ID").Value = selected経費区分.Kaisou_ID

                            CType(Me.ExGcSpreadGrid1, GcSpreadGrid).Cells(Me.ExGcSpreadGrid1.ActiveRowIndex, "経費区分_区分").Value = selected経費区分.Kubun
                            CType(Me.ExGcSpreadGrid1, GcSpreadGrid).Cells(Me.ExGcSpreadGrid1.ActiveRowIndex, "経費区分_タイプ").Value = selected経費区分.Type

                            CType(Me.ExGcSpreadGrid1, GcSpreadGrid).Cells(Me.ExGcSpreadGrid1.ActiveRowIndex, "経費区分_標準ユーザー").Value = selected経費区分.HyoujyunUser
                            CType(Me.ExGcSpreadGrid1, GcSpreadGrid).Cells(Me.ExGcSpreadGrid1.ActiveRowIndex, "経費区分_ID").Value = selected経費区分.ID

                            Dim row経費区分 As Row_Select_Base
                            row経費区分 = (From c In Me.Select_経費区分_ViewModel.lstMeisai Where c.HyoujyunUser = selected経費区分.HyoujyunUser _
                                                                                AndAlso c.ID = selected経費区分.ID).FirstOrDefault
                            If Not row経費区分 Is Nothing Then
                                CType(Me.ExGcSpreadGrid1, GcSpreadGrid).Cells(Me.ExGcSpreadGrid1.ActiveRowIndex, "経費区分名").Value = row経費区分.Name
                            End If

                        End If
                    End If

                Case "計算設定Combo"

                    ' A "-" in front of the active estimate's calculation-setting ID blocks
                    ' per-section settings. The message shows the estimate ID plus one, so ID 0
                    ' reads as 積算1.
                    If _T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.get計算設定マスター.ID.StartsWith("-") Then

                        MessageBox.Show("積算" & _T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_L001_積算ID + 1 & " の計算設定が変更されてるため、工事費毎の計算設定を変更できません。" & vbCrLf & vbCrLf & _
                                        "工事費毎の計算設定を変更するには、積算" & _T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_L001_積算ID + 1 & " の計算設定を初期値に戻してください。")
                        Exit Sub
                    End If


                    SelectWindow.ViewModel = Select_計算設定_ViewModel

                    'GotFocusイベントが発生するとFilterRuleがクリアされるため、Dispatcher.BeginInvokeでFilterRuleを設定しなおす
                    Dispatcher.BeginInvoke(New Action(Sub()
                                                           SelectWindow.filterRule = Select_計算設定_filterRule
                                                       End Sub), DispatcherPriority.Loaded)

                    ' The calculation-setting dialog runs without its ribbon, at 430 by 410.
                    SelectWindow.Ribbon_Control.Height = 0
                    SelectWindow.Ribbon_Control.Visibility = Visibility.Collapsed

                    SelectWindow.MinHeight = 410
                    SelectWindow.Height = SelectWindow.MinHeight

                    SelectWindow.MinWidth = 430
                    SelectWindow.Width = 430


                    ' HyoujyunUser and ID from the current cells preselect the present setting.
                    Dim row As New Row_KeisanSetteiMaster
                    row.HyoujyunUser = CType(ExGcSpreadGrid1, GcSpreadGrid).Cells(Me.ExGcSpreadGrid1.ActiveRowIndex, "計算設定_標準ユーザー").Value
                    row.ID = CType(ExGcSpreadGrid1, GcSpreadGrid).Cells(Me.ExGcSpreadGrid1.ActiveRowIndex, "計算設定_ID").Value

                    SelectWindow.SelectedItem = row
                    SelectWindow.ShowDialog()

                    '選択後の処理
                    If Not SelectWindow.SelectedItem Is Nothing Then
                        ' The chosen setting goes through dispUpdate計算設定 with notification on, so
                        ' listeners of 計算設定の変更 receive it.
                        Dim selected計算設定 = TryCast(SelectWindow.SelectedItem, Row_KeisanSetteiMaster)
                        If Not selected計算設定 Is Nothing Then
                            '別クラスに通知
                            dispUpdate計算設定(Me.ExGcSpreadGrid1.ActiveRowIndex, selected計算設定, True)
                        End If
                    End If


            End Select


        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

        End Try

    End Sub
    ''' <summary>
    ''' Writes a calculation setting into the grid row given by int工事費番号, which is used as a row
    ''' index, and sets its display name from the master list. The event is raised only when
    ''' bln別クラスへの通知 is True and the master entry is found, so a caller relaying a change from
    ''' elsewhere can pass False. Returns False only when an exception was logged.
    ''' </summary>
    Friend Function dispUpdate計算設定(int工事費番号 As Integer, selected計算設定 As Row_KeisanSetteiMaster, bln別クラスへの通知 As Boolean) As Boolean
        Try
            ' Ensures the grid has been filled before writing; Displayed does nothing when rows
            ' are already present.
            Displayed()
            CType(ExGcSpreadGrid1, GcSpreadGrid).Cells(int工事費番号, "計算設定_標準ユーザー").Value = selected計算設定.HyoujyunUser
            CType(ExGcSpreadGrid1, GcSpreadGrid).Cells(int工事費番号, "計算設定_ID").Value = selected計算設定.ID

            Dim row計算設定 As Row_Select_Base
            ' Unlike set経費_計算設定_From_T031_設計書_積算, this lookup does not trim a leading "-".
            row計算設定 = (From c In Me.Select_計算設定_ViewModel.lstMeisai Where c.HyoujyunUser = selected計算設定.HyoujyunUser _
                                                                                AndAlso c.ID = selected計算設定.ID).FirstOrDefault
            If Not row計算設定 Is Nothing Then
                CType(Me.ExGcSpreadGrid1, GcSpreadGrid).Cells(int工事費番号, "計算設定名").Value = row計算設定.Name
                If bln別クラスへの通知 Then
                    RaiseEvent 計算設定の変更(int工事費番号, row計算設定)
                End If
            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try


    End Function

    Private Sub Kihon_View_工事費_Unloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded


    End Sub
    ''' <summary>
    ''' Writes the grid back into the T031 lists. It checks required cells, stores the expense
    ''' method, inserts or updates one header per section and flags the last section. It then copies
    ''' settings into matching detail rows and finally calls delete_複数設計書レコード with the section
    ''' count.
    ''' </summary>
    Friend Function Update_複数設計書() As Boolean
        Try
            '画面上の値でT031_設計書_積算へ戻す　※未入力・未選択チェックはT030で・・・
            If _T030_設計書インスタンス Is Nothing Then
                Return False
            End If
            Dim loopCount As Integer

            ' Locked layouts have no trailing row, so every row counts; otherwise the last row is
            ' the trailing row and is left out.
            If _T030_設計書インスタンス.childViewModel_T031_設計書_積算.lstT031_設計書_積算.Count >= 2 Or _表示モード_新規or変更 = False Then
                loopCount = Me.ExGcSpreadGrid1.Rows.Count
            Else
                loopCount = Me.ExGcSpreadGrid1.Rows.Count - 1
            End If


            ' Required entries are checked only when there is more than one section. The loop
            ' covers the first loopCount rows. 経費区分名 is checked only
            ' in new/edit mode.
            If loopCount > 1 Then   '１行は合計行なので
                ' Each blank cell is tinted PeachPuff before the message appears, so all missing
                ' entries show at once.
                Dim isOK = True
                For r As Integer = 0 To loopCount - 1   '合計行を含まない・・・一行は必ず入っている
                    If String.IsNullOrWhiteSpace(CType(Me.ExGcSpreadGrid1, GcSpreadGrid)(r, "工事費番号").Value) Then
                        CType(ExGcSpreadGrid1, GcSpreadGrid)(r, "工事費番号").Background = New SolidColorBrush(Colors.PeachPuff)
                        isOK = False
                    End If
                    If String.IsNullOrWhiteSpace(CType(Me.ExGcSpreadGrid1, GcSpreadGrid)(r, "工事費名").Value) Then
                        CType(ExGcSpreadGrid1, GcSpreadGrid)(r, "工事費名").Background = New SolidColorBrush(Colors.PeachPuff)
                        isOK = False
                    End If

                    '表示モードが新規or変更の場合のみチェック
                    If _表示モード_新規or変更 AndAlso String.IsNullOrWhiteSpace(CType(Me.ExGcSpreadGrid1, GcSpreadGrid)(r, "経費区分名").Value) Then
                        CType(ExGcSpreadGrid1, GcSpreadGrid)(r, "経費区分名").Background = New SolidColorBrush(Colors.PeachPuff)
                        isOK = False
                    End If
                    If String.IsNullOrWhiteSpace(CType(Me.ExGcSpreadGrid1, GcSpreadGrid)(r, "計算設定名").Value) Then
                        CType(ExGcSpreadGrid1, GcSpreadGrid)(r, "計算設定名").Background = New SolidColorBrush(Colors.PeachPuff)
                        isOK = False
                    End If
                Next r
                If isOK = False Then
                    RaiseEvent 入力チェック_False()
                    ' The message names the screen by this control's Tag.
                    MessageBox.Show("「" & Me.Tag.ToString.Trim & "」に入力されていない項目があります。")
                    Return False
                End If
            End If
            '保存・・・各Viewに自分で戻してね

            If loopCount > 0 Then

                ' A single section stores method 0; with more sections the combo decides, and any
                ' other Content leaves the stored value unchanged.
                If loopCount = 1 Then
                    _T030_設計書インスタンス._T030_設計書.T030_I014_経費算定方法 = 0  '合計計算
                Else
                    Dim cmbItemBase = TryCast(Me.ComboBox_経費計算方法.SelectedItem, ComboBoxItem)

                    If Not cmbItemBase Is Nothing Then

                        Select Case cmbItemBase.Content
                            Case "合算"
                                _T030_設計書インスタンス._T030_設計書.T030_I014_経費算定方法 = 1
                            Case "合計計算"
                                _T030_設計書インスタンス._T030_設計書.T030_I014_経費算定方法 = 2
                        End Select
                    End If

                End If

                'レベル0設計書に分けあたり・・・'

                For rowIndex As Integer = 1 To loopCount  'レベル0設計書は1から (行番号は0から)・・・
                    ' The loop runs from 1 to loopCount, and int工事費番号 is the zero-based grid row.
                    ' The header for row n has estimate ID 130000 + n*10, so row 2 looks for
                    ' 130020; when none is found, a new header is inserted.
                    Dim int工事費番号 As Integer = rowIndex - 1
                    '一致するtargetRowを取得・・・
                    Dim row_T031_temp = (From c In _T030_設計書インスタンス.childViewModel_T031_設計書_積算.lstT031_複数設計書_表題 Where c.T031_L001_積算ID = 130000 + int工事費番号 * 10).FirstOrDefault
                    Dim row_複数設計書_画面から取得 As Row_複数設計書
                    Dim tmpLevel0計算設定ID As String    '複数設計書側のtmp計算設定ID
                    row_複数設計書_画面から取得 = New Row_複数設計書
                    row_複数設計書_画面から取得.工事費番号 = CType(ExGcSpreadGrid1, GcSpreadGrid)(int工事費番号, "工事費番号").Value
                    row_複数設計書_画面から取得.工事費名 = CType(ExGcSpreadGrid1, GcSpreadGrid)(int工事費番号, "工事費名").Value
                    row_複数設計書_画面から取得.グループ名 = CType(ExGcSpreadGrid1, GcSpreadGrid)(int工事費番号, "グループ名").Value
                    row_複数設計書_画面から取得.経費区分_階層標準ユーザー = CType(ExGcSpreadGrid1, GcSpreadGrid)(int工事費番号, "経費区分_階層標準ユーザー").Value
                    row_複数設計書_画面から取得.経費区分_階層ID = CType(ExGcSpreadGrid1, GcSpreadGrid)(int工事費番号, "経費区分_階層ID").Value
                    row_複数設計書_画面から取得.経費区分_区分 = CType(ExGcSpreadGrid1, GcSpreadGrid)(int工事費番号, "経費区分_区分").Value
                    row_複数設計書_画面から取得.経費区分_タイプ = CType(ExGcSpreadGrid1, GcSpreadGrid)(int工事費番号, "経費区分_タイプ").Value
                    row_複数設計書_画面から取得.経費区分_標準ユーザー = CType(ExGcSpreadGrid1, GcSpreadGrid)(int工事費番号, "経費区分_標準ユーザー").Value
                    row_複数設計書_画面から取得.経費区分_ID = CType(ExGcSpreadGrid1, GcSpreadGrid)(int工事費番号, "経費区分_ID").Value
                    row_複数設計書_画面から取得.経費区分名 = CType(ExGcSpreadGrid1, GcSpreadGrid)(int工事費番号, "経費区分名").Value
                    Dim row_経費区分マスター = (From c In Me.Select_経費区分_ViewModel.lstMeisai Where c.HyoujyunUser = row_複数設計書_画面から取得.経費区分_標準ユーザー _
                                                    AndAlso c.ID = row_複数設計書_画面から取得.経費区分_ID).FirstOrDefault
                    If Not row_経費区分マスター Is Nothing Then
                        '更新用項目のセット
                        Dim row_経費区分マスター_temp As Row_KeihikubunMaster = CType(row_経費区分マスター, Row_KeihikubunMaster)
                        ' The reference date and master update stamp are set only when the
                        ' category exists in the master list. Otherwise they keep their defaults,
                        ' which are still copied to the detail rows below.
                        row_複数設計書_画面から取得.経費区分マスター_対象年月日 = Me.Select_経費区分_ViewModel.歩掛年月日
                        row_複数設計書_画面から取得.経費区分マスター_更新日 = row_経費区分マスター_temp.更新日
                        row_複数設計書_画面から取得.経費区分マスター_更新番号 = row_経費区分マスター_temp.更新番号
                    End If
                    row_複数設計書_画面から取得.計算設定_標準ユーザー = CType(ExGcSpreadGrid1, GcSpreadGrid)(int工事費番号, "計算設定_標準ユーザー").Value
                    tmpLevel0計算設定ID = CType(ExGcSpreadGrid1, GcSpreadGrid)(int工事費番号, "計算設定_ID").Value
                    ' When the active estimate's setting carries a "-", the section's ID is stored
                    ' with a "-" too, so grid ID 12 is saved as "-12".
                    If _T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.get計算設定マスター.ID.StartsWith("-") Then  '計算設定がロックされている場合は・・・
                        tmpLevel0計算設定ID = "-" & tmpLevel0計算設定ID                          '積算側の計算設定に頭にマイナスをつけて更新・・・
                    End If
                    row_複数設計書_画面から取得.計算設定_ID = tmpLevel0計算設定ID   '複数設計書側のtmp計算設定ID
                    ' In the update case, number, name and group are also written straight into
                    ' the existing header before the screen row is handed to update_複数設計書レコード.
                    If row_T031_temp Is Nothing Then
                        _T030_設計書インスタンス.childViewModel_T031_設計書_積算.insert_複数設計書レコード(int工事費番号, row_複数設計書_画面から取得)
                    Else
                        row_T031_temp.T031_A010_工事費番号 = CType(ExGcSpreadGrid1, GcSpreadGrid)(int工事費番号, "工事費番号").Value
                        row_T031_temp.T031_A017_工事費名 = CType(ExGcSpreadGrid1, GcSpreadGrid)(int工事費番号, "工事費名").Value
                        row_T031_temp.T031_A030_グループ名 = CType(ExGcSpreadGrid1, GcSpreadGrid)(int工事費番号, "グループ名").Value

                        _T030_設計書インスタンス.childViewModel_T031_設計書_積算.update_複数設計書レコード(int工事費番号, row_複数設計書_画面から取得)
                    End If

                    '最終子設計書ﾌﾗｸﾞが立っているものを最後の設計書とする・・・（Updateした直後のクリア
                    Dim row_T031_Masterは最終子設計書 = (From c In _T030_設計書インスタンス.childViewModel_T031_設計書_積算.lstT031_複数設計書_表題 Where c.T031_L001_積算ID = 130000 + int工事費番号 * 10).FirstOrDefault
                    ' The header is read again after the insert or update. Only the header of the
                    ' last counted row carries the final-child flag in T031_M900_M_予備8, and each
                    ' earlier one is cleared. With loopCount 3, only row 2's header (130020) gets
                    ' the flag.
                    If Not row_T031_Masterは最終子設計書 Is Nothing Then
                        If int工事費番号 = loopCount - 1 Then '合計行を含まない
                            row_T031_Masterは最終子設計書.T031_M900_M_予備8 = "最終子設計書ﾌﾗｸﾞ=1;"
                        Else
                            row_T031_Masterは最終子設計書.T031_M900_M_予備8 = ""
                        End If
                    End If
                    Dim int積算行_明細 As Integer = 0
                    For Each item In (From c In _T030_設計書インスタンス.childViewModel_T031_設計書_積算.lstT031_複数設計書_明細 Order By c.T031_L001_積算ID)
                        ' This uses the same digit rule as Displayed: position 4 must equal the
                        ' section's row index, and position 5 the active estimate's ID.
                        If item.T031_L001_積算ID.ToString.Substring(4, 1) = int工事費番号 And item.T031_L001_積算ID.ToString.Substring(5, 1) = _T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_L001_積算ID Then
                            item.T031_A044_経費区分マスター_階層標準ユーザー = CType(ExGcSpreadGrid1, GcSpreadGrid)(int工事費番号, "経費区分_階層標準ユーザー").Value
                            item.T031_A044_経費区分マスター_階層ID = CType(ExGcSpreadGrid1, GcSpreadGrid)(int工事費番号, "経費区分_階層ID").Value
                            item.T031_A006_経費区分マスター_区分 = CType(ExGcSpreadGrid1, GcSpreadGrid)(int工事費番号, "経費区分_区分").Value
                            item.T031_A008_経費区分マスター_タイプ = CType(ExGcSpreadGrid1, GcSpreadGrid)(int工事費番号, "経費区分_タイプ").Value
                            item.T031_A007_経費区分マスター_標準ユーザー = CType(ExGcSpreadGrid1, GcSpreadGrid)(int工事費番号, "経費区分_標準ユーザー").Value
                            item.T031_A001_経費区分マスター_ID = CType(ExGcSpreadGrid1, GcSpreadGrid)(int工事費番号, "経費区分_ID").Value

                            item.T031_D001_経費区分マスター_対象年月日 = row_複数設計書_画面から取得.経費区分マスター_対象年月日
                            item.T031_D010_経費区分マスター_更新日 = row_複数設計書_画面から取得.経費区分マスター_更新日
                            item.T031_I050_経費区分マスター_更新番号 = row_複数設計書_画面から取得.経費区分マスター_更新番号

                            ' The master lookup uses the ID as stored, including any "-" prefix
                            ' added above.
                            Dim row_計算設定マスター = (From c In Me.Select_計算設定_ViewModel.lstMeisai Where c.HyoujyunUser = CType(ExGcSpreadGrid1, GcSpreadGrid)(int工事費番号, "計算設定_標準ユーザー").Value _
                            AndAlso c.ID = tmpLevel0計算設定ID).FirstOrDefault

                            If Not row_計算設定マスター Is Nothing Then
                                _T030_設計書インスタンス.childViewModel_T031_設計書_積算.SetT031_設計書_積算From計算設定マスタ(row_計算設定マスター, item)
                                ' The update date is copied only when the master row has one.
                                If CType(row_計算設定マスター, Row_KeisanSetteiMaster).更新日 <> Nothing Then
                                    item.T031_M900_計算設定マスター_更新日 = CType(row_計算設定マスター, Row_KeisanSetteiMaster).更新日
                                End If
                            End If
                        End If
                        int積算行_明細 += 1
                    Next
                    int工事費番号 += 1
                Next rowIndex
                ' A single section is handed on as 0.
                If loopCount = 1 Then
                    loopCount = 0
                End If
                _T030_設計書インスタンス.childViewModel_T031_設計書_積算.delete_複数設計書レコード(loopCount)
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try

        ' False is returned for a missing design-document instance, failed required checks or a
        ' logged exception.
        Return True
    End Function

    ''' <summary>
    ''' In new/edit mode with one estimate, finishing an edit on the last row while its section name
    ''' is set appends a new trailing row. The active row then gets the next number if it has none
    ''' yet.
    ''' </summary>
    Private Sub ExGcSpreadGrid1_CellEditEnded(sender As Object, e As SpreadCellEditEndedEventArgs)
        Try
            If _表示モード_新規or変更 Then
                ' Only an edit on the last row, the trailing row, makes the grid grow.
                If Me.ExGcSpreadGrid1.ActiveRowIndex = Me.ExGcSpreadGrid1.Rows.Count - 1 Then '追加行
                    If Not Me.ExGcSpreadGrid1(Me.ExGcSpreadGrid1.ActiveRowIndex, "工事費名").Value Is Nothing Then  '工事費名が未入力の場合に改行するため
                        If _T030_設計書インスタンス.childViewModel_T031_設計書_積算.lstT031_設計書_積算.Count = 1 Then  '工事費を追加して、レベル0(従来型）設計書が１つのときは・・・
                            Me.ExGcSpreadGrid1.Rows.AddNew()
                            ExGcSpreadGrid1.removeRowMenuItem.Visibility = Visibility.Visible

                            If String.IsNullOrWhiteSpace(Me.ExGcSpreadGrid1(Me.ExGcSpreadGrid1.ActiveRowIndex, "工事費番号").Value) Then
                                Me.ExGcSpreadGrid1(Me.ExGcSpreadGrid1.ActiveRowIndex, "工事費番号").Value = get工事費番号最大値()
                            End If

                        End If
                    End If

                End If
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

        End Try

    End Sub

    Private Sub ComboBox_経費計算方法_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles ComboBox_経費計算方法.SelectionChanged
        Try
            Dim parentBukken As String = ""
            ' The label text uses 業務費 in business mode (ProKubu 16) and 工事費 otherwise.
            Select Case Gloval_Protect.ProKubu
                Case 16  '業務モード
                    parentBukken = "業務費"
                Case Else
                    parentBukken = "工事費"
            End Select
            Select Case CType(Me.ComboBox_経費計算方法.SelectedItem, ComboBoxItem).Content
                Case "合算":
                    ' Keyboard focus inside the combo separates a user's choice from the selection
                    ' set by Displayed. Only a user's choice asks for confirmation and clears the
                    ' categories.
                    If Me.ComboBox_経費計算方法.IsKeyboardFocusWithin Then
                        If MessageBox.Show("「合算」に変更すると、" & parentBukken & "毎に設定した経費区分が全てクリアされます。" & vbCrLf & vbCrLf & _
                                           "よろしいですか？", "確認", MessageBoxButton.YesNo) = MessageBoxResult.Yes Then
                            '経費区分をクリアする
                            For rowIndex As Integer = 0 To Me.ExGcSpreadGrid1.Rows.Count - 1  '工事を含む
                                ' Every row, the trailing row included, loses its seven
                                ' expense-category cells.
                                CType(Me.ExGcSpreadGrid1, GcSpreadGrid)(rowIndex, "経費区分_階層標準ユーザー").Value = ""
                                CType(Me.ExGcSpreadGrid1, GcSpreadGrid)(rowIndex, "経費区分_階層ID").Value = ""
                                CType(Me.ExGcSpreadGrid1, GcSpreadGrid)(rowIndex, "経費区分_区分").Value = ""
                                CType(Me.ExGcSpreadGrid1, GcSpreadGrid)(rowIndex, "経費区分_タイプ").Value = ""
                                CType(Me.ExGcSpreadGrid1, GcSpreadGrid)(rowIndex, "経費区分_標準ユーザー").Value = ""
                                CType(Me.ExGcSpreadGrid1, GcSpreadGrid)(rowIndex, "経費区分_ID").Value = ""
                                CType(Me.ExGcSpreadGrid1, GcSpreadGrid)(rowIndex, "経費区分名").Value = ""
                            Next rowIndex
                            Me.Label_経費計算方法_説明.Content = "1つの経費区分で合算します。"
                        Else
                            ' Declining reverts to index 1, which raises this handler again and
                            ' shows the 合計計算 text.
                            Me.ComboBox_経費計算方法.SelectedIndex = 1
                        End If

                    Else
                        Me.Label_経費計算方法_説明.Content = "1つの経費区分で合算します。"
                    End If

                Case "合計計算":
                    Me.Label_経費計算方法_説明.Content = "レベル0(" & parentBukken & ")毎に異なる経費区分・計算設定で計算して、工事価格を合計します。"
            End Select

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

    End Sub

    ''' <summary>
    ''' Grid cell validator that reports a blank required cell.
    ''' </summary>
    Private Class Validator_必須チェック
        Inherits CellValidator

        Private _message As String
        Private _spread As GcSpreadGrid
        Private _columnIndex As Integer

        Public Sub New(spread As GcSpreadGrid, message As String)
            _spread = spread
            _message = message ' "必須項目です。"
            ' Blank values must reach IsValid, so blanks are not ignored.
            IgnoreBlank = False
        End Sub

        ''' <summary>
        ''' Passes the cell value, converted to String, to IsValid_Sub.
        ''' </summary>
        Public Overrides Function IsValid(evaluator As ICalcEvaluator, rowIndex As Integer, columnIndex As Integer, actualValue As IActualValue) As Boolean
            Dim value = actualValue.GetValue()
            Return IsValid_Sub(rowIndex, columnIndex, value)
        End Function
        Friend Function IsValid_Sub(ByVal rowIndex As Integer, ByVal columnIndex As Integer, ByVal Value As String) As Boolean

            ' Only Nothing and "" fail, so whitespace counts as a value; the error text is fixed.
            If Value Is Nothing OrElse Value = "" Then
                Me.ErrorMessage = "必須項目です。"

                Return False  '初期化で引っかかる・・・
            Else
                Return True
            End If

        End Function


    End Class


End Class
