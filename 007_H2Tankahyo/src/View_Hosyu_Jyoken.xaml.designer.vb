Option Strict Off
Option Explicit On


Partial Public Class View_Hosyu_Jyoken
    Inherits System.Windows.Window
    Implements System.IDisposable
    Implements System.Windows.Markup.IComponentConnector
    Implements System.Windows.Markup.IStyleConnector

    Private _contentLoaded As Boolean

    Friend WithEvents RowDefinition_0 As System.Windows.Controls.RowDefinition

    Friend WithEvents RowDefinition_1 As System.Windows.Controls.RowDefinition

    Friend WithEvents RowDefinition_2 As System.Windows.Controls.RowDefinition

    Friend WithEvents RowDefinition_3 As System.Windows.Controls.RowDefinition

    Friend WithEvents TextBlock_基準地区名 As System.Windows.Controls.TextBlock

    Friend WithEvents TextBlock_コード As System.Windows.Controls.TextBlock

    Friend WithEvents TextBlock_単価表名 As System.Windows.Controls.TextBlock

    Friend WithEvents Button_ソート表示順 As System.Windows.Controls.Button

    Friend WithEvents Button_ソートList順 As System.Windows.Controls.Button

    Friend WithEvents ComboBo_参照元 As System.Windows.Controls.ComboBox

    Friend WithEvents Button_参照実行 As System.Windows.Controls.Button

    Friend WithEvents Button_行追加 As System.Windows.Controls.Button

    Friend WithEvents TextBox_追加行数 As System.Windows.Controls.TextBox

    Friend WithEvents StackPanel_Template As System.Windows.Controls.StackPanel

    Friend WithEvents Button_削除 As System.Windows.Controls.Button

    Friend WithEvents Button_テスト実行 As System.Windows.Controls.Button

    Friend WithEvents Button_OK As System.Windows.Controls.Button

    Friend WithEvents Button_Cancel As System.Windows.Controls.Button

    Friend WithEvents GcSpreadGrid_CsvPlus As SkClasses.WPF.Windows.SpreadGrid.ExGcSpreadGrid

    Friend WithEvents TabControl_設定 As System.Windows.Controls.TabControl

    Friend WithEvents TabItem_検索結果 As System.Windows.Controls.TabItem

    Friend WithEvents Grid_検索結果 As System.Windows.Controls.Grid

    Friend WithEvents StackPanel_一覧定義文字列作成 As System.Windows.Controls.StackPanel

    Friend WithEvents Button_自動作成 As System.Windows.Controls.Button

    Friend WithEvents Label_spKubun As System.Windows.Controls.Label

    Friend WithEvents ComboBox_spKubun As System.Windows.Controls.ComboBox

    Friend WithEvents TextBox_タイトル名 As System.Windows.Controls.TextBox

    Friend WithEvents GcSpreadGrid_コード_一覧定義 As SkClasses.WPF.Windows.SpreadGrid.ExGcSpreadGrid

    Friend WithEvents StackPanel_一覧定義選択 As System.Windows.Controls.StackPanel

    Friend WithEvents ComboBox_一覧定義選択 As H2.Select.Select_View_ComboBox

    Friend WithEvents Button_定義編集_作成 As System.Windows.Controls.Button

    Friend WithEvents Button_OK_定義選択 As System.Windows.Controls.Button

    Friend WithEvents Button_Cancel_定義選択 As System.Windows.Controls.Button

    Friend WithEvents Button_一覧定義作成 As System.Windows.Controls.Button

    Friend WithEvents TextBox_検索コード As System.Windows.Controls.TextBox

    Friend WithEvents TextBox_検索キーワード As System.Windows.Controls.TextBox

    Friend WithEvents TextBox_除外検索キーワード As System.Windows.Controls.TextBox

    Friend WithEvents TextBox_有効キーワード As System.Windows.Controls.TextBox

    Friend WithEvents Label_所用時間 As System.Windows.Controls.Label

    Friend WithEvents Label_対象データ As System.Windows.Controls.Label

    Friend WithEvents Label_検索エンジン As System.Windows.Controls.Label

    Friend WithEvents TabItem_一覧定義_旧 As System.Windows.Controls.TabItem

    Friend WithEvents StackPanel_一覧定義_旧 As System.Windows.Controls.StackPanel

    Friend WithEvents Label_spKubun_旧 As System.Windows.Controls.Label

    Friend WithEvents ComboBox_spKubun_旧 As System.Windows.Controls.ComboBox

    Friend WithEvents TextBox_タイトル名_旧 As System.Windows.Controls.TextBox

    Friend WithEvents TextBox_コード_一覧定義_旧 As System.Windows.Controls.TextBox

    Friend WithEvents TabItem_パラメータ As System.Windows.Controls.TabItem

    Friend WithEvents WrapPanel_パラメータ As System.Windows.Controls.WrapPanel

    Friend WithEvents CheckBox_締固め密度 As System.Windows.Controls.CheckBox

    Friend WithEvents TextBox_締固め密度_国 As System.Windows.Controls.TextBox

    Friend WithEvents TextBox_締固め密度_都 As System.Windows.Controls.TextBox

    Friend WithEvents CheckBox_変数_締固め密度 As System.Windows.Controls.CheckBox

    Friend WithEvents TextBox_変数_締固め密度_国 As System.Windows.Controls.TextBox

    Friend WithEvents TextBox_変数_締固め密度_都 As System.Windows.Controls.TextBox

    Friend WithEvents CheckBox_厚み補正 As System.Windows.Controls.CheckBox

    Friend WithEvents TextBox_厚み補正_国 As System.Windows.Controls.TextBox

    Friend WithEvents TextBox_厚み補正_都 As System.Windows.Controls.TextBox

    Friend WithEvents CheckBox_変数_厚み補正 As System.Windows.Controls.CheckBox

    Friend WithEvents TextBox_変数_厚み補正_国 As System.Windows.Controls.TextBox

    Friend WithEvents TextBox_変数_厚み補正_都 As System.Windows.Controls.TextBox

    Friend WithEvents CheckBox_散布量補正 As System.Windows.Controls.CheckBox

    Friend WithEvents TextBox_散布量補正 As System.Windows.Controls.TextBox

    Friend WithEvents CheckBox_乳剤補正 As System.Windows.Controls.CheckBox

    Friend WithEvents TextBox_乳剤補正 As System.Windows.Controls.TextBox

    Friend WithEvents CheckBox_全明細補正 As System.Windows.Controls.CheckBox

    Friend WithEvents TextBox_全明細補正 As System.Windows.Controls.TextBox

    Friend WithEvents CheckBox_削除 As System.Windows.Controls.CheckBox

    Friend WithEvents CheckBox_下限 As System.Windows.Controls.CheckBox

    Friend WithEvents CheckBox_下限_含 As System.Windows.Controls.CheckBox

    Friend WithEvents TextBox_下限 As System.Windows.Controls.TextBox

    Friend WithEvents CheckBox_上限 As System.Windows.Controls.CheckBox

    Friend WithEvents CheckBox_上限_含 As System.Windows.Controls.CheckBox

    Friend WithEvents TextBox_上限 As System.Windows.Controls.TextBox

    Friend WithEvents CheckBox_表示 As System.Windows.Controls.CheckBox

    Friend WithEvents TextBox_表示 As System.Windows.Controls.TextBox

    Friend WithEvents CheckBox_単価係数 As System.Windows.Controls.CheckBox

    Friend WithEvents TextBox_単価係数 As System.Windows.Controls.TextBox

    Friend WithEvents CheckBox_ブロック数 As System.Windows.Controls.CheckBox

    Friend WithEvents TextBox_ブロック数 As System.Windows.Controls.TextBox

    Friend WithEvents TextBlock_編集 As System.Windows.Controls.TextBlock

    Friend WithEvents ExDataGrid_検索結果 As SkClasses.WPF.Windows.Controls.ExDataGrid

    Friend WithEvents TextBlock_項目名 As System.Windows.Controls.TextBlock

    Friend WithEvents TextBlock_説明 As System.Windows.Controls.TextBox

    Friend WithEvents GcSpreadGrid_改訂履歴 As SkClasses.WPF.Windows.SpreadGrid.ExGcSpreadGrid

    '''<summary>
    '''InitializeComponent
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute(),
Global.System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")>
    Public Sub InitializeComponent() Implements System.Windows.Markup.IComponentConnector.InitializeComponent
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        Dim resourceLocater As System.Uri = New System.Uri("/H2.Tankahyo;component/h2_sekopackage/views/view_hosyu_jyoken.xaml", System.UriKind.Relative)

#If Not _DebugView Then
        System.Windows.Application.LoadComponent(Me, resourceLocater)
#Else
        System.Windows.Application.LoadComponent(Me, resourceLocater, System.Windows.Markup.XamlReaderHelper.DefaultReaderFlags)
#End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute(),
Global.System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0"),
Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never),
Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1033:InterfaceMethodsShouldBeCallableByChildTypes"),
Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity"),
Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")>
    Public Sub Connect(ByVal connectionId As Integer, ByVal target As Object) Implements System.Windows.Markup.IComponentConnector.Connect
        If (connectionId = 1) Then
            AddHandler CType(target, H2.Tankahyo.View_Hosyu_Jyoken).Initialized, New System.EventHandler(AddressOf Me.H2_sp_Tankahyo_Initialized)
            Return
        End If
        If (connectionId = 2) Then
            Me.RowDefinition_0 = CType(target, System.Windows.Controls.RowDefinition)
            Return
        End If
        If (connectionId = 3) Then
            Me.RowDefinition_1 = CType(target, System.Windows.Controls.RowDefinition)
            Return
        End If
        If (connectionId = 4) Then
            Me.RowDefinition_2 = CType(target, System.Windows.Controls.RowDefinition)
            Return
        End If
        If (connectionId = 5) Then
            Me.RowDefinition_3 = CType(target, System.Windows.Controls.RowDefinition)
            Return
        End If
        If (connectionId = 6) Then
            Me.TextBlock_基準地区名 = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 7) Then
            Me.TextBlock_コード = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 8) Then
            Me.TextBlock_単価表名 = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 9) Then
            Me.Button_ソート表示順 = CType(target, System.Windows.Controls.Button)
            AddHandler Me.Button_ソート表示順.Click, New System.Windows.RoutedEventHandler(AddressOf Me.Button_ソート_Click)
            Return
        End If
        If (connectionId = 10) Then
            Me.Button_ソートList順 = CType(target, System.Windows.Controls.Button)
            AddHandler Me.Button_ソートList順.Click, New System.Windows.RoutedEventHandler(AddressOf Me.Button_ソート_Click)
            Return
        End If
        If (connectionId = 11) Then
            Me.ComboBo_参照元 = CType(target, System.Windows.Controls.ComboBox)
            Return
        End If
        If (connectionId = 12) Then
            Me.Button_参照実行 = CType(target, System.Windows.Controls.Button)
            AddHandler Me.Button_参照実行.Click, New System.Windows.RoutedEventHandler(AddressOf Me.Button_参照実行_Click)
            Return
        End If
        If (connectionId = 13) Then
            Me.Button_行追加 = CType(target, System.Windows.Controls.Button)
            AddHandler Me.Button_行追加.Click, New System.Windows.RoutedEventHandler(AddressOf Me.Button_行追加_Click)
            Return
        End If
        If (connectionId = 14) Then
            Me.TextBox_追加行数 = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 15) Then
            Me.StackPanel_Template = CType(target, System.Windows.Controls.StackPanel)
            Return
        End If
        If (connectionId = 16) Then
            Me.Button_削除 = CType(target, System.Windows.Controls.Button)
            AddHandler Me.Button_削除.Click, New System.Windows.RoutedEventHandler(AddressOf Me.Button_削除_Click)
            Return
        End If
        If (connectionId = 17) Then
            Me.Button_テスト実行 = CType(target, System.Windows.Controls.Button)
            AddHandler Me.Button_テスト実行.Click, New System.Windows.RoutedEventHandler(AddressOf Me.Button_テスト実行_Click)
            Return
        End If
        If (connectionId = 18) Then
            Me.Button_OK = CType(target, System.Windows.Controls.Button)
            AddHandler Me.Button_OK.Click, New System.Windows.RoutedEventHandler(AddressOf Me.Button_OK_Click)
            Return
        End If
        If (connectionId = 19) Then
            Me.Button_Cancel = CType(target, System.Windows.Controls.Button)
            AddHandler Me.Button_Cancel.Click, New System.Windows.RoutedEventHandler(AddressOf Me.Button_Cancel_Click)
            Return
        End If
        If (connectionId = 20) Then
            Me.GcSpreadGrid_CsvPlus = CType(target, SkClasses.WPF.Windows.SpreadGrid.ExGcSpreadGrid)
            AddHandler CType(Me.GcSpreadGrid_CsvPlus,GrapeCity.Windows.SpreadGrid.GcSpreadGrid).SelectionChanged, New System.EventHandler(AddressOf Me.GcSpreadGrid_CsvPlus_SelectionChanged)
            AddHandler CType(Me.GcSpreadGrid_CsvPlus,GrapeCity.Windows.SpreadGrid.GcSpreadGrid).RowCollectionChanged, New System.EventHandler(Of GrapeCity.Windows.SpreadGrid.SpreadCollectionChangedEventArgs)(AddressOf Me.GcSpreadGrid_CsvPlus_RowCollectionChanged)
            AddHandler CType(Me.GcSpreadGrid_CsvPlus,System.Windows.UIElement).PreviewMouseRightButtonDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.GcSpreadGrid_CsvPlus_PreviewMouseRightButtonDown)
            AddHandler CType(Me.GcSpreadGrid_CsvPlus,System.Windows.UIElement).PreviewMouseLeftButtonDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.GcSpreadGrid_CsvPlus_PreviewMouseLeftButtonDown)
            AddHandler CType(Me.GcSpreadGrid_CsvPlus,GrapeCity.Windows.SpreadGrid.GcSpreadGrid).CellEditEnded, New System.EventHandler(Of GrapeCity.Windows.SpreadGrid.SpreadCellEditEndedEventArgs)(AddressOf Me.GcSpreadGrid_CsvPlus_CellEditEnded)
            AddHandler CType(Me.GcSpreadGrid_CsvPlus,GrapeCity.Windows.SpreadGrid.GcSpreadGrid).CellEditEnding, New System.EventHandler(Of GrapeCity.Windows.SpreadGrid.SpreadCellEditEndingEventArgs)(AddressOf Me.GcSpreadGrid_CsvPlus_CellEditEnding)
            AddHandler CType(Me.GcSpreadGrid_CsvPlus,GrapeCity.Windows.SpreadGrid.GcSpreadGrid).CellBeginEdit, New System.EventHandler(Of GrapeCity.Windows.SpreadGrid.SpreadCellBeginEditEventArgs)(AddressOf Me.GcSpreadGrid_CsvPlus_CellBeginEdit)
            AddHandler CType(Me.GcSpreadGrid_CsvPlus,GrapeCity.Windows.SpreadGrid.GcSpreadGrid).EditElementShowing, New System.EventHandler(Of GrapeCity.Windows.SpreadGrid.EditElementShowingEventArgs)(AddressOf Me.GcSpreadGrid_CsvPlus_EditElementShowing)
            AddHandler CType(Me.GcSpreadGrid_CsvPlus,GrapeCity.Windows.SpreadGrid.GcSpreadGrid).DragEnded, New System.EventHandler(Of GrapeCity.Windows.SpreadGrid.DragEventArgs)(AddressOf Me.GcSpreadGrid_CsvPlus_DragEnded)
            Return
        End If
        If (connectionId = 21) Then
            Me.TabControl_設定 = CType(target, System.Windows.Controls.TabControl)
            Return
        End If
        If (connectionId = 22) Then
            Me.TabItem_検索結果 = CType(target, System.Windows.Controls.TabItem)
            Return
        End If
        If (connectionId = 23) Then
            Me.Grid_検索結果 = CType(target, System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 24) Then
            Me.StackPanel_一覧定義文字列作成 = CType(target, System.Windows.Controls.StackPanel)
            Return
        End If
        If (connectionId = 25) Then
            Me.Button_自動作成 = CType(target, System.Windows.Controls.Button)
            AddHandler Me.Button_自動作成.Click, New System.Windows.RoutedEventHandler(AddressOf Me.Button_自動作成_Click)
            Return
        End If
        If (connectionId = 26) Then
            Me.Label_spKubun = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 27) Then
            Me.ComboBox_spKubun = CType(target, System.Windows.Controls.ComboBox)
            AddHandler Me.ComboBox_spKubun.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.ComboBox_spKubun_SelectionChanged)
            Return
        End If
        If (connectionId = 28) Then
            Me.TextBox_タイトル名 = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.TextBox_タイトル名.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.TextBox_タイトル名_TextChanged)
            Return
        End If
        If (connectionId = 29) Then
            Me.GcSpreadGrid_コード_一覧定義 = CType(target, SkClasses.WPF.Windows.SpreadGrid.ExGcSpreadGrid)
            AddHandler CType(Me.GcSpreadGrid_コード_一覧定義, GrapeCity.Windows.SpreadGrid.GcSpreadGrid).RowEditEnding, New System.EventHandler(Of GrapeCity.Windows.SpreadGrid.SpreadRowEditEndingEventArgs)(AddressOf Me.GcSpreadGrid_コード_一覧定義_RowEditEnding)
            AddHandler CType(Me.GcSpreadGrid_コード_一覧定義, GrapeCity.Windows.SpreadGrid.GcSpreadGrid).CellEditEnded, New System.EventHandler(Of GrapeCity.Windows.SpreadGrid.SpreadCellEditEndedEventArgs)(AddressOf Me.GcSpreadGrid_コード_一覧定義_CellEditEnded)
            AddHandler Me.GcSpreadGrid_コード_一覧定義.deletedRowItem, New SkClasses.WPF.Windows.SpreadGrid.ExGcSpreadGrid.deletedRowItemEventHandler(AddressOf Me.GcSpreadGrid_コード_一覧定義_deletedRowItem)
            Return
        End If
        If (connectionId = 30) Then
            Me.StackPanel_一覧定義選択 = CType(target, System.Windows.Controls.StackPanel)
            Return
        End If
        If (connectionId = 31) Then
            Me.ComboBox_一覧定義選択 = CType(target, H2.Select.Select_View_ComboBox)
            AddHandler Me.ComboBox_一覧定義選択.SelectionChanged, New H2.Select.Select_View_ComboBox.SelectionChangedEventHandler(AddressOf Me.ComboBox_一覧定義選択_SelectionChanged)
            Return
        End If
        If (connectionId = 32) Then
            Me.Button_定義編集_作成 = CType(target, System.Windows.Controls.Button)
            AddHandler Me.Button_定義編集_作成.Click, New System.Windows.RoutedEventHandler(AddressOf Me.Button_定義編集_作成_Click)
            Return
        End If
        If (connectionId = 33) Then
            Me.Button_OK_定義選択 = CType(target, System.Windows.Controls.Button)
            AddHandler Me.Button_OK_定義選択.Click, New System.Windows.RoutedEventHandler(AddressOf Me.Button_OK_定義選択_Click)
            Return
        End If
        If (connectionId = 34) Then
            Me.Button_Cancel_定義選択 = CType(target, System.Windows.Controls.Button)
            AddHandler Me.Button_Cancel_定義選択.Click, New System.Windows.RoutedEventHandler(AddressOf Me.Button_Cancel_定義選択_Click)
            Return
        End If
        If (connectionId = 35) Then
            Me.Button_一覧定義作成 = CType(target, System.Windows.Controls.Button)
            AddHandler Me.Button_一覧定義作成.Click, New System.Windows.RoutedEventHandler(AddressOf Me.Button_一覧定義作成_Click)
            Return
        End If
        If (connectionId = 36) Then
            Me.TextBox_検索コード = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.TextBox_検索コード.PreviewKeyDown, New System.Windows.Input.KeyEventHandler(AddressOf Me.TextBox_検索コード_PreviewKeyDown)
            Return
        End If
        If (connectionId = 37) Then
            Me.TextBox_検索キーワード = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.TextBox_検索キーワード.PreviewKeyDown, New System.Windows.Input.KeyEventHandler(AddressOf Me.TextBox_検索キーワード_PreviewKeyDown)
            Return
        End If
        If (connectionId = 38) Then
            Me.TextBox_除外検索キーワード = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.TextBox_除外検索キーワード.PreviewKeyDown, New System.Windows.Input.KeyEventHandler(AddressOf Me.TextBox_検索キーワード_PreviewKeyDown)
            Return
        End If
        If (connectionId = 39) Then
            Me.TextBox_有効キーワード = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 40) Then
            Me.Label_所用時間 = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 41) Then
            Me.Label_対象データ = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 42) Then
            Me.Label_検索エンジン = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 43) Then
            Me.TabItem_一覧定義_旧 = CType(target, System.Windows.Controls.TabItem)
            Return
        End If
        If (connectionId = 44) Then
            Me.StackPanel_一覧定義_旧 = CType(target, System.Windows.Controls.StackPanel)
            Return
        End If
        If (connectionId = 45) Then
            Me.Label_spKubun_旧 = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 46) Then
            Me.ComboBox_spKubun_旧 = CType(target, System.Windows.Controls.ComboBox)
            AddHandler Me.ComboBox_spKubun_旧.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.ComboBox_spKubun_SelectionChanged)
            Return
        End If
        If (connectionId = 47) Then
            Me.TextBox_タイトル名_旧 = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.TextBox_タイトル名_旧.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.TextBox_タイトル名_TextChanged)
            Return
        End If
        If (connectionId = 48) Then
            Me.TextBox_コード_一覧定義_旧 = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.TextBox_コード_一覧定義_旧.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.TextBox_コード_一覧定義_TextChanged)
            Return
        End If
        If (connectionId = 49) Then
            Me.TabItem_パラメータ = CType(target, System.Windows.Controls.TabItem)
            Return
        End If
        If (connectionId = 50) Then
            Me.WrapPanel_パラメータ = CType(target, System.Windows.Controls.WrapPanel)
            Return
        End If
        If (connectionId = 51) Then
            Me.CheckBox_締固め密度 = CType(target, System.Windows.Controls.CheckBox)
            AddHandler Me.CheckBox_締固め密度.Click, New System.Windows.RoutedEventHandler(AddressOf Me.CheckBox_締固め密度_Click)
            Return
        End If
        If (connectionId = 52) Then
            Me.TextBox_締固め密度_国 = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.TextBox_締固め密度_国.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.TextBox_締固め密度_国_TextChanged)
            Return
        End If
        If (connectionId = 53) Then
            Me.TextBox_締固め密度_都 = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.TextBox_締固め密度_都.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.TextBox_締固め密度_都_TextChanged)
            Return
        End If
        If (connectionId = 54) Then
            Me.CheckBox_変数_締固め密度 = CType(target, System.Windows.Controls.CheckBox)
            AddHandler Me.CheckBox_変数_締固め密度.Click, New System.Windows.RoutedEventHandler(AddressOf Me.CheckBox_締固め密度_Click)
            Return
        End If
        If (connectionId = 55) Then
            Me.TextBox_変数_締固め密度_国 = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.TextBox_変数_締固め密度_国.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.TextBox_変数_締固め密度_国_TextChanged)
            Return
        End If
        If (connectionId = 56) Then
            Me.TextBox_変数_締固め密度_都 = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.TextBox_変数_締固め密度_都.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.TextBox_変数_締固め密度_都_TextChanged)
            Return
        End If
        If (connectionId = 57) Then
            Me.CheckBox_厚み補正 = CType(target, System.Windows.Controls.CheckBox)
            AddHandler Me.CheckBox_厚み補正.Click, New System.Windows.RoutedEventHandler(AddressOf Me.CheckBox_厚み補正_Click)
            Return
        End If
        If (connectionId = 58) Then
            Me.TextBox_厚み補正_国 = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.TextBox_厚み補正_国.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.TextBox_厚み補正_国_TextChanged)
            Return
        End If
        If (connectionId = 59) Then
            Me.TextBox_厚み補正_都 = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.TextBox_厚み補正_都.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.TextBox_厚み補正_都_TextChanged)
            Return
        End If
        If (connectionId = 60) Then
            Me.CheckBox_変数_厚み補正 = CType(target, System.Windows.Controls.CheckBox)
            AddHandler Me.CheckBox_変数_厚み補正.Click, New System.Windows.RoutedEventHandler(AddressOf Me.CheckBox_厚み補正_Click)
            Return
        End If
        If (connectionId = 61) Then
            Me.TextBox_変数_厚み補正_国 = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.TextBox_変数_厚み補正_国.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.TextBox_変数_厚み補正_国_TextChanged)
            Return
        End If
        If (connectionId = 62) Then
            Me.TextBox_変数_厚み補正_都 = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.TextBox_変数_厚み補正_都.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.TextBox_変数_厚み補正_都_TextChanged)
            Return
        End If
        If (connectionId = 63) Then
            Me.CheckBox_散布量補正 = CType(target, System.Windows.Controls.CheckBox)
            AddHandler Me.CheckBox_散布量補正.Click, New System.Windows.RoutedEventHandler(AddressOf Me.CheckBox_散布量補正_Click)
            Return
        End If
        If (connectionId = 64) Then
            Me.TextBox_散布量補正 = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.TextBox_散布量補正.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.TextBox_散布量補正_TextChanged)
            Return
        End If
        If (connectionId = 65) Then
            Me.CheckBox_乳剤補正 = CType(target, System.Windows.Controls.CheckBox)
            AddHandler Me.CheckBox_乳剤補正.Click, New System.Windows.RoutedEventHandler(AddressOf Me.CheckBox_乳剤補正_Click)
            Return
        End If
        If (connectionId = 66) Then
            Me.TextBox_乳剤補正 = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.TextBox_乳剤補正.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.TextBox_乳剤補正_TextChanged)
            Return
        End If
        If (connectionId = 67) Then
            Me.CheckBox_全明細補正 = CType(target, System.Windows.Controls.CheckBox)
            AddHandler Me.CheckBox_全明細補正.Click, New System.Windows.RoutedEventHandler(AddressOf Me.CheckBox_全明細補正_Click)
            Return
        End If
        If (connectionId = 68) Then
            Me.TextBox_全明細補正 = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.TextBox_全明細補正.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.TextBox_全明細補正_TextChanged)
            Return
        End If
        If (connectionId = 69) Then
            Me.CheckBox_削除 = CType(target, System.Windows.Controls.CheckBox)
            AddHandler Me.CheckBox_削除.Click, New System.Windows.RoutedEventHandler(AddressOf Me.CheckBox_削除_Click)
            Return
        End If
        If (connectionId = 70) Then
            Me.CheckBox_下限 = CType(target, System.Windows.Controls.CheckBox)
            AddHandler Me.CheckBox_下限.Click, New System.Windows.RoutedEventHandler(AddressOf Me.CheckBox_下限_Click)
            Return
        End If
        If (connectionId = 71) Then
            Me.CheckBox_下限_含 = CType(target, System.Windows.Controls.CheckBox)
            AddHandler Me.CheckBox_下限_含.Click, New System.Windows.RoutedEventHandler(AddressOf Me.CheckBox_下限_含_Click)
            Return
        End If
        If (connectionId = 72) Then
            Me.TextBox_下限 = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.TextBox_下限.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.TextBox_下限_TextChanged)
            Return
        End If
        If (connectionId = 73) Then
            Me.CheckBox_上限 = CType(target, System.Windows.Controls.CheckBox)
            AddHandler Me.CheckBox_上限.Click, New System.Windows.RoutedEventHandler(AddressOf Me.CheckBox_上限_Click)
            Return
        End If
        If (connectionId = 74) Then
            Me.CheckBox_上限_含 = CType(target, System.Windows.Controls.CheckBox)
            AddHandler Me.CheckBox_上限_含.Click, New System.Windows.RoutedEventHandler(AddressOf Me.CheckBox_上限_含_Click)
            Return
        End If
        If (connectionId = 75) Then
            Me.TextBox_上限 = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.TextBox_上限.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.TextBox_上限_TextChanged)
            Return
        End If
        If (connectionId = 76) Then
            Me.CheckBox_表示 = CType(target, System.Windows.Controls.CheckBox)
            AddHandler Me.CheckBox_表示.Click, New System.Windows.RoutedEventHandler(AddressOf Me.CheckBox_表示_Click)
            Return
        End If
        If (connectionId = 77) Then
            Me.TextBox_表示 = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.TextBox_表示.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.TextBox_表示_TextChanged)
            Return
        End If
        If (connectionId = 78) Then
            Me.CheckBox_単価係数 = CType(target, System.Windows.Controls.CheckBox)
            AddHandler Me.CheckBox_単価係数.Click, New System.Windows.RoutedEventHandler(AddressOf Me.CheckBox_表示_Click)
            Return
        End If
        If (connectionId = 79) Then
            Me.TextBox_単価係数 = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.TextBox_単価係数.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.TextBox_単価係数_TextChanged)
            Return
        End If
        If (connectionId = 80) Then
            Me.CheckBox_ブロック数 = CType(target, System.Windows.Controls.CheckBox)
            AddHandler Me.CheckBox_ブロック数.Click, New System.Windows.RoutedEventHandler(AddressOf Me.CheckBox_表示_Click)
            Return
        End If
        If (connectionId = 81) Then
            Me.TextBox_ブロック数 = CType(target, System.Windows.Controls.TextBox)
            AddHandler Me.TextBox_ブロック数.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.TextBox_ブロック数_TextChanged)
            Return
        End If
        If (connectionId = 82) Then
            Me.TextBlock_編集 = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 83) Then
            Me.ExDataGrid_検索結果 = CType(target, SkClasses.WPF.Windows.Controls.ExDataGrid)
            AddHandler CType(Me.ExDataGrid_検索結果,System.Windows.Controls.Control).MouseDoubleClick, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.ExDataGrid_検索結果_MouseDoubleClick)
            Return
        End If
        If (connectionId = 85) Then
            Me.TextBlock_項目名 = CType(target, System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 86) Then
            Me.TextBlock_説明 = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 87) Then
            Me.GcSpreadGrid_改訂履歴 = CType(target, SkClasses.WPF.Windows.SpreadGrid.ExGcSpreadGrid)
            Return
        End If
        Me._contentLoaded = true
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute(),
Global.System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0"),
Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never),
Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1033:InterfaceMethodsShouldBeCallableByChildTypes"),
Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity"),
Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")>
    Public Sub System_Windows_Markup_IStyleConnector_Connect(ByVal connectionId As Integer, ByVal target As Object) Implements System.Windows.Markup.IStyleConnector.Connect
        If (connectionId = 84) Then
            AddHandler CType(target,System.Windows.Controls.CheckBox).Click, New System.Windows.RoutedEventHandler(AddressOf Me.CheckBox_Click)
        End If
    End Sub

End Class
