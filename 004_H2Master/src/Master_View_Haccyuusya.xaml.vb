Imports GrapeCity.Windows.SpreadGrid

''' <summary>
''' 発注者マスター (client master): the rows of _ViewModel_Haccyuusya._clt発注者マスター in a grid
''' with the validators of 発注者名, 標準ユーザー and 発注者マスターID; the rule columns choose from the
''' lists of _Master_ViewModel_Haccyuusya, and the buttons 計算設定 ... 地区設定 open 006's pickers, whose
''' choice fills the row's cells (Master_View_Haccyuusya_Sub). 施工P設定 and
''' パラメータセンタ設定 are edited by the caller (002) through the events ShowSekoPackageSettei and
''' ShowParameterCenterSettei; 保存して閉じる writes the master (UpdateDatabase), which keeps the user
''' orderers: standard ("0") rows are read-only.
''' </summary>
Partial Public Class Master_View_Haccyuusya
    Inherits Window

    Public _ViewModel_Haccyuusya As New H2Classes.ViewModel.ViewModel_Haccyuusya
    Public _Master_ViewModel_Haccyuusya As New Master_ViewModel_Haccyuusya

    ''' <summary>e.Source is the grid; the handler edits the active row's 施工パッケージ設定 cell.</summary>
    Public Event ShowSekoPackageSettei(ByVal sender As Object, ByVal e As RoutedEventArgs)
    ''' <summary>sender is the grid; the handler returns the new value in e.NewValue or sets e.Cancel.</summary>
    Public Event ShowParameterCenterSettei(ByVal sender As Object, ByVal e As ParameterCenterSetteiEventArgs)

    Public Sub New()
        Me.New(New List(Of H2Classes.Model.Row_Select_Base))
    End Sub

    ''' <summary>lstMeisai: the client rows the caller's combo holds; the master is read from the database when they are none.</summary>
    Public Sub New(ByVal lstMeisai As IEnumerable(Of H2Classes.Model.Row_Select_Base))
        InitializeComponent()
        If lstMeisai IsNot Nothing AndAlso lstMeisai.Any Then
            For Each row In lstMeisai.OfType(Of H2Classes.Model.row_HaccyuusyaMaster)()
                _ViewModel_Haccyuusya._clt発注者マスター.Add(row)
            Next
        Else
            _ViewModel_Haccyuusya.Get_clt発注者マスター()
        End If
        GcSpreadGrid_Haccyuusya.ItemsSource = _ViewModel_Haccyuusya._clt発注者マスター
        GcSpreadGrid_Haccyuusya.Columns("Name").CellValidator = New Validator_発注者名(GcSpreadGrid_Haccyuusya, "発注者名が重複しています。")
        GcSpreadGrid_Haccyuusya.Columns("HyoujyunUser").CellValidator = New Validator_標準ユーザー(GcSpreadGrid_Haccyuusya, "標準ユーザーが不正です。")
        GcSpreadGrid_Haccyuusya.Columns("ID").CellValidator = New Validator_発注者マスターID(GcSpreadGrid_Haccyuusya, "発注者マスターIDが重複しています。")
    End Sub

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        With _Master_ViewModel_Haccyuusya
            ComboColumn("表示設定_ルール", .表示設定_ルール_ComboList, False)
            ComboColumn("歩掛年度ルール", .BugakariNengetuRule_ComboList, False)
            ComboColumn("KeisanSetteiRule", .KeisanSetteiRule_ComboList, True)
            ComboColumn("経費区分_絞込キーワード_ルール", .経費区分_絞込キーワード_ルール_ComboList, False)
            ComboColumn("歩掛年月ルール", .歩掛年月ルール_ComboList, False)
        End With
        ' As in Master_View_KeisanSettei, standard rows are locked and greyed: only user rows are saved (UpdateDatabase).
        Dim readonlyback = TryCast(Me.TryFindResource("ReadOnlyCellBackGroudColor"), System.Windows.Media.Brush)
        For i As Integer = 0 To _ViewModel_Haccyuusya._clt発注者マスター.Count - 1
            If _ViewModel_Haccyuusya._clt発注者マスター(i).HyoujyunUser = "0" Then
                GcSpreadGrid_Haccyuusya.Rows(i).Locked = True
                GcSpreadGrid_Haccyuusya.Rows(i).Background = readonlyback
            End If
        Next
    End Sub

    ''' <summary>The column's cells choose from the list (editable: a text of its own may be typed).</summary>
    Private Sub ComboColumn(ByVal name As String, ByVal lst As List(Of String), ByVal editable As Boolean)
        GcSpreadGrid_Haccyuusya.Columns(name).CellType = New ComboBoxCellType With {.ItemsSource = lst, .IsEditable = editable}
    End Sub

    ''' <summary>The active row when it may be edited, else -1.</summary>
    Private Function EditableRowIndex() As Integer
        Dim row As Integer = GcSpreadGrid_Haccyuusya.ActiveRowIndex
        If row < 0 OrElse GcSpreadGrid_Haccyuusya.Rows(row).Locked Then Return -1
        Return row
    End Function

    ''' <summary>
    ''' A picker of 006 for the active row: the button's Tag names the part of the row; the picker starts from
    ''' the row's choice, and what is chosen fills the row's cells (a master's keys and name, the joined
    ''' keywords of a rule, or the codes and names of the regions of the row's unit-price kind).
    ''' </summary>
    Private Sub Button_Picker_Click(sender As Object, e As RoutedEventArgs)
        If EditableRowIndex() < 0 Then Return
        Dim subView As Master_View_Haccyuusya_Sub
        Dim vm As H2.Select.Select_ViewModel_Base
        Dim active As H2Classes.Model.Row_Select_Base = Nothing
        Select Case CStr(CType(sender, FrameworkElement).Tag)
            Case "計算設定"
                subView = New Master_View_Haccyuusya_KeisanSettei : vm = New H2.Select.Select_ViewModel_KeisanSettei : active = New H2Classes.Model.Row_KeisanSetteiMaster
            Case "計算設定ルール"
                subView = New Master_View_Haccyuusya_KeisanSettei_Rule : vm = New H2.Select.Select_ViewModel_KeisanSettei
            Case "経費区分"
                subView = New Master_View_Haccyuusya_KeihiKubun : vm = New H2.Select.Select_ViewModel_KeihiKubun : active = New H2Classes.Model.Row_KeihikubunMaster
            Case "経費区分ルール"
                subView = New Master_View_Haccyuusya_KeihiKubun_Rule : vm = New H2.Select.Select_ViewModel_KeihiKubun
            Case "帳票パターン"
                Dim dic帳票 As Dictionary(Of String, Object) = Nothing
                Call (New H2Classes.ViewModel.ViewModel_Innsatu).Load_Cyouhyou("", dic帳票)
                subView = New Master_View_Haccyuusya_帳票パターン : vm = New H2.Select.Select_ViewModel_CyouhyouPattern(dic帳票) : active = New H2Classes.Model.Row_CyouhyouPatternMaster
            Case "PDF読込定義"
                subView = New Master_View_Haccyuusya_PDF読込定義 : vm = New H2.Select.Select_ViewModel_PDF読込定義 : active = New H2Classes.Model.Row_Select_Base
            Case "地区設定"
                subView = New Master_View_Haccyuusya_地区設定 : vm = New H2.Select.Select_ViewModel_単価地区 With {.単価種類No = _ViewModel_Haccyuusya._clt発注者マスター(EditableRowIndex()).get基準_単価種類No}
            Case Else
                Return
        End Select
        subView._GcSpreadGrid = GcSpreadGrid_Haccyuusya
        If active IsNot Nothing Then subView.setActiveRowInstance(active)
        Dim wnd As New H2.Select.Select_View_xaml_単独選択画面 With {.Owner = Me}
        wnd.ViewModel = vm
        If active IsNot Nothing AndAlso Not String.IsNullOrEmpty(active.ID) Then wnd.SelectedItem = active
        If wnd.ShowDialog() = True AndAlso wnd.SelectedItems IsNot Nothing AndAlso wnd.SelectedItems.Count > 0 Then
            subView.setSpreadGridCells(wnd.SelectedItems)
            _ViewModel_Haccyuusya.変更機能(True)
        End If
    End Sub

    Private Sub Button_SekoPackageSettei_Click(sender As Object, e As RoutedEventArgs)
        If EditableRowIndex() < 0 Then Return
        RaiseEvent ShowSekoPackageSettei(GcSpreadGrid_Haccyuusya, New RoutedEventArgs(Button.ClickEvent, GcSpreadGrid_Haccyuusya))
        _ViewModel_Haccyuusya.変更機能(True)
    End Sub

    Private Sub Button_ParameterCenterSettei_Click(sender As Object, e As RoutedEventArgs)
        Dim row As Integer = EditableRowIndex()
        If row < 0 Then Return
        Dim args As New ParameterCenterSetteiEventArgs(CStr(GcSpreadGrid_Haccyuusya.Cells(row, "パラメータセンタ設定").Value))
        RaiseEvent ShowParameterCenterSettei(GcSpreadGrid_Haccyuusya, args)
        If Not args.Cancel AndAlso args.NewValue IsNot Nothing Then
            GcSpreadGrid_Haccyuusya.Cells(row, "パラメータセンタ設定").Value = args.NewValue
            _ViewModel_Haccyuusya.変更機能(True)
        End If
    End Sub

    Private Sub Button_OK_Click(sender As Object, e As RoutedEventArgs)
        GcSpreadGrid_Haccyuusya.CommitCellEdit(True)
        If _ViewModel_Haccyuusya.UpdateDatabase() Then
            DialogResult = True
        Else
            MessageBox.Show(Me, "発注者マスターの保存に失敗しました。", "確認")
        End If
    End Sub
End Class
