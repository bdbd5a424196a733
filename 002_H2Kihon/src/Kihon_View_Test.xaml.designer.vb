Option Strict On
Option Explicit On


Partial Public Class Kihon_View_Test
    
    '''<summary>
    '''GcSpreadGrid2 name フィールド。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Friend WithEvents GcSpreadGrid2 As Global.GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    
    '''<summary>
    '''GcSpreadGrid1 name フィールド。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Friend WithEvents GcSpreadGrid1 As Global.SkClasses.WPF.Windows.SpreadGrid.ExGcSpreadGrid
    
    '''<summary>
    '''Select_View_ComboBox_基礎単価 name フィールド。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Friend WithEvents Select_View_ComboBox_基礎単価 As Global.H2.Select.Select_View_ComboBox
    
    '''<summary>
    '''GcSpreadGrid3 name フィールド。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Friend WithEvents GcSpreadGrid3 As Global.GrapeCity.Windows.SpreadGrid.GcSpreadGrid
End Class
