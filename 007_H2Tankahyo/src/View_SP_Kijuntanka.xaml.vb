''' <summary>
''' 基準単価の編集/保守 window. H2_SP_Yobidashi.ShowKijunTanka opens it modally and, when OKClose is True, reads the edited
''' data back through ViewModel_SP_KijunTanka.Get_SP_UserKijunTankaData. The standard and user base-price data are the
''' ones 基準単価編集 puts into gdic設定 ("基準単価", "基準単価_編集") just before opening it.
''' </summary>
Partial Public Class View_SP_Kijuntanka
    Inherits Window

    ''' <summary>True only when the window was closed with OK.</summary>
    Public Property OKClose As Boolean = False

    Public Property ViewModel_SP_KijunTanka As ViewModel_SP_KijunTanka

    Public Sub New(ByRef dicPrm As Dictionary(Of String, Object), ByVal 保守Mode As Boolean)
        InitializeComponent()
        Dim dic As New SkClasses.Common.Dictionary
        Dim str基準単価 As String = dic.ValueGet(H2_SP_Yobidashi.gdic設定, "基準単価", "")
        Dim str基準単価_編集 As String = dic.ValueGet(H2_SP_Yobidashi.gdic設定, "基準単価_編集", "")
        ViewModel_SP_KijunTanka = New ViewModel_SP_KijunTanka(str基準単価, str基準単価_編集, 保守Mode)
        If 保守Mode Then Me.Title = "基準単価保守"
        Me.DataContext = ViewModel_SP_KijunTanka
    End Sub

    Private Sub Button_検索_Click(sender As Object, e As RoutedEventArgs)
        Call ViewModel_SP_KijunTanka.検索_名称規格(TextBox_検索.Text)
    End Sub

    Private Sub Button_OK_Click(sender As Object, e As RoutedEventArgs)
        DataGrid_基準単価.CommitEdit(DataGridEditingUnit.Row, True)
        OKClose = True
        Me.Close()
    End Sub

    Private Sub Button_Cancel_Click(sender As Object, e As RoutedEventArgs)
        OKClose = False
        Me.Close()
    End Sub

End Class
