Imports H2.Tankahyo.Common.Spread
Imports H2.Tankahyo.Common.Const
Imports H2.Tankahyo.Common.Const.Hosyu_Jyoken
Imports H2.Tankahyo.Common.Extensions
Imports H2.Tankahyo.Common.Models
Imports System.Windows.Threading
Imports H2.froms

''' <summary>検索対象データ条件登録(View_Hosyu_Jyoken)</summary>
Partial Public Class View_Hosyu_Jyoken
    Inherits System.Windows.Window

#Region "フィールド"
    ''' <summary>
    ''' WithEvents lets methods with a Handles clause on these fields receive the controls' events.
    ''' Assigning another instance to a field detaches those handlers from the old control and
    ''' attaches them to the new one.
    ''' </summary>
    Friend WithEvents Button_テスト実行 As System.Windows.Controls.Button
    Friend WithEvents Button_OK As System.Windows.Controls.Button
    Friend WithEvents Button_Cancel As System.Windows.Controls.Button
    Friend WithEvents TabItem_検索結果 As System.Windows.Controls.TabItem
    Friend WithEvents StackPanel_一覧定義文字列作成 As System.Windows.Controls.StackPanel
    Friend WithEvents Button_自動作成 As System.Windows.Controls.Button
    Friend WithEvents Button_定義編集_作成 As System.Windows.Controls.Button
    Friend WithEvents Button_OK_定義選択 As System.Windows.Controls.Button
    Friend WithEvents Button_Cancel_定義選択 As System.Windows.Controls.Button
    Friend WithEvents Button_一覧定義作成 As System.Windows.Controls.Button
    ''' <summary>
    ''' The _旧 controls repeat the list-definition inputs of the grid-based set above (spKubun,
    ''' title name, definition code). Here the definition code is a plain TextBox rather than a
    ''' spread grid, and both sets exist side by side.
    ''' </summary>
    Friend WithEvents TabItem_一覧定義_旧 As System.Windows.Controls.TabItem
    Friend WithEvents StackPanel_一覧定義_旧 As System.Windows.Controls.StackPanel
    Friend WithEvents Label_spKubun_旧 As System.Windows.Controls.Label
    Friend WithEvents TabItem_パラメータ As System.Windows.Controls.TabItem
    Friend WithEvents WrapPanel_パラメータ As System.Windows.Controls.WrapPanel
#End Region

End Class
