Imports GrapeCity.Windows.SpreadGrid

''' <summary>
''' 発注者マスター (client master): the rows of _ViewModel_Haccyuusya._clt発注者マスター in a grid
''' with the validators of 発注者名, 標準ユーザー and 発注者マスターID. 施工P設定 and
''' パラメータセンタ設定 are edited by the caller (002) through the events ShowSekoPackageSettei and
''' ShowParameterCenterSettei; 保存して閉じる writes the master (UpdateDatabase).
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

    Private Sub Button_SekoPackageSettei_Click(sender As Object, e As RoutedEventArgs)
        If GcSpreadGrid_Haccyuusya.ActiveRowIndex < 0 Then Return
        RaiseEvent ShowSekoPackageSettei(GcSpreadGrid_Haccyuusya, New RoutedEventArgs(Button.ClickEvent, GcSpreadGrid_Haccyuusya))
        _ViewModel_Haccyuusya.変更機能(True)
    End Sub

    Private Sub Button_ParameterCenterSettei_Click(sender As Object, e As RoutedEventArgs)
        Dim row As Integer = GcSpreadGrid_Haccyuusya.ActiveRowIndex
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
