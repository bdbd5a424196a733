Imports H2.Kiniri
Imports SkClasses
Imports System.Windows
Imports System.Windows.Controls
Imports H2.Kiniri.Controls

Partial Public Class h
    Inherits System.Windows.Controls.UserControl
    Implements System.IDisposable

    ''' <summary>
    ''' These fields are declared WithEvents so that handlers elsewhere in this partial class can
    ''' attach to them with Handles clauses. Assigning a different control to one of these fields
    ''' moves those handlers from the old control to the new one.
    ''' </summary>
    Friend WithEvents CheckBox_単価表_機械運転 As System.Windows.Controls.CheckBox
    Friend WithEvents TextBox_検索キーワード_規格のみ As System.Windows.Controls.TextBox
    Friend WithEvents Button_規格も含めて検索 As System.Windows.Controls.Button
    Friend WithEvents ComboBox_自動再検索モード As System.Windows.Controls.ComboBox
    Friend WithEvents lbl規格 As System.Windows.Controls.Label
    Friend WithEvents Grid_次の検索結果を表示しています As System.Windows.Controls.Grid
    Friend WithEvents StackPanel_次の検索結果を表示しています As System.Windows.Controls.StackPanel
    Friend WithEvents TextBox_検索キーワード_名称規格_検索実行文字列 As System.Windows.Controls.TextBox
    ''' <summary>
    ''' Despite its Label prefix, this field holds a TextBlock, so its message is set through Text
    ''' rather than Content.
    ''' </summary>
    Friend WithEvents Label_検索結果がありません_検索キーワードを変更してください As System.Windows.Controls.TextBlock
    Friend WithEvents Label_TimeSpan As System.Windows.Controls.Label
    Friend WithEvents Label_件数 As System.Windows.Controls.Label
    Friend WithEvents StackPanel1 As System.Windows.Controls.StackPanel
    Friend WithEvents Expander_検索条件の追加 As System.Windows.Controls.Expander
    Friend WithEvents Grid_検索条件の追加 As System.Windows.Controls.Grid
    Friend WithEvents Expander_検索条件の絞り込み As System.Windows.Controls.Expander
    Friend WithEvents TextBlock_見積単価表示 As System.Windows.Controls.TextBlock
    Friend WithEvents TextBlock_階層表示 As System.Windows.Controls.TextBlock
    Friend WithEvents TextBlock_名称規格の絞り込み As System.Windows.Controls.TextBlock
    Friend WithEvents TextBlock_ページ検索 As System.Windows.Controls.TextBlock
    Friend WithEvents TextBlock_単価比較 As System.Windows.Controls.TextBlock
    Friend WithEvents TextBlock_優先階層のみ表示 As System.Windows.Controls.TextBlock
    Friend WithEvents Grid_検索条件の絞り込み As System.Windows.Controls.Grid
    Friend WithEvents TextBox_検索キーワード_名称規格_検索結果をさらに絞り込む文字列 As System.Windows.Controls.TextBox
    Friend WithEvents Button_検索キーワード_名称規格_検索結果をさらに絞り込む文字列 As System.Windows.Controls.Button
    Friend WithEvents Label_検索優先階層_社内 As System.Windows.Controls.Label
    Friend WithEvents ComboBox_県単価階層 As System.Windows.Controls.ComboBox
    Friend WithEvents Rectangle1 As System.Windows.Shapes.Rectangle
    Friend WithEvents Rectangle2 As System.Windows.Shapes.Rectangle
    Friend WithEvents CheckBox_見積単価表示 As System.Windows.Controls.CheckBox
    Friend WithEvents CheckBox_階層表示 As System.Windows.Controls.CheckBox
    Friend WithEvents Label_ユーザー As System.Windows.Controls.Label
    Friend WithEvents ComboBox_ユーザー優先 As System.Windows.Controls.ComboBox
    Friend WithEvents CheckBox_優先低も含める As System.Windows.Controls.CheckBox
    Friend WithEvents Label_検索範囲 As System.Windows.Controls.Label
    Friend WithEvents CheckBox_発注者の階層のみ検索 As System.Windows.Controls.CheckBox
    ''' <summary>
    ''' This field is a TextBlock, not a ToolTip, so the ToolTip type's own members such as IsOpen
    ''' are not available through it.
    ''' </summary>
    Friend WithEvents ToolTip_発注者の階層のみ検索 As System.Windows.Controls.TextBlock
    Friend WithEvents TextBox_検索優先階層 As System.Windows.Controls.TextBox
    Friend WithEvents Rectangle4 As System.Windows.Shapes.Rectangle
    Friend WithEvents Grid_単価比較 As System.Windows.Controls.Grid
    Friend WithEvents ComboBox_単価適用日 As System.Windows.Controls.ComboBox
    Friend WithEvents Label1 As System.Windows.Controls.Label
    Friend WithEvents Rectangle5 As System.Windows.Shapes.Rectangle
    Friend WithEvents Grid_ページ検索 As System.Windows.Controls.Grid
    Friend WithEvents Label_ページ検索 As System.Windows.Controls.Label
    Friend WithEvents TextBox_物調Page As System.Windows.Controls.TextBox
    Friend WithEvents Button_物調Page As System.Windows.Controls.Button
    Friend WithEvents TextBox_経調Page As System.Windows.Controls.TextBox
    Friend WithEvents Button_経調Page As System.Windows.Controls.Button
    Friend WithEvents TextBlock_検索対象単価 As System.Windows.Controls.TextBlock
    Friend WithEvents Rectangle3 As System.Windows.Shapes.Rectangle
    Friend WithEvents Label3 As System.Windows.Controls.Label
    Friend WithEvents ComboBox_基本単価階層 As System.Windows.Controls.ComboBox
    Friend WithEvents CheckBox_調査会 As System.Windows.Controls.CheckBox
    Friend WithEvents CheckBox_リアル検索 As System.Windows.Controls.CheckBox
    Friend WithEvents Grid_Select_View_Base As System.Windows.Controls.Grid
    Friend WithEvents Select_View_Base1 As Select_View_Base
    Friend WithEvents ComboBox_年 As System.Windows.Controls.ComboBox
    Friend WithEvents ComboBox_月 As System.Windows.Controls.ComboBox
    Friend WithEvents Label_検索結果はありません As System.Windows.Controls.Label
    Friend WithEvents Grid1 As System.Windows.Controls.Grid
    Friend WithEvents ProgressBar1 As System.Windows.Controls.ProgressBar
    Friend WithEvents Label_検索中 As System.Windows.Controls.Label
    Friend WithEvents Label_進捗パーセント As System.Windows.Controls.Label
    Friend WithEvents Button_フィルタ解除 As System.Windows.Controls.Button
    Friend WithEvents Button_並びを元に戻す As System.Windows.Controls.Button
    Friend WithEvents Grid2 As System.Windows.Controls.Grid

End Class
