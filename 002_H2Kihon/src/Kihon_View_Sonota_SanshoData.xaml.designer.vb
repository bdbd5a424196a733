Option Strict Off
Option Explicit On

Partial Public Class Kihon_View_Sonota_SanshoData
    
    '''<summary>
    '''TabControl1 name フィールド。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Friend WithEvents TabControl1 As Global.System.Windows.Controls.TabControl
    
    '''<summary>
    '''TabItem1 name フィールド。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Friend WithEvents TabItem1 As Global.System.Windows.Controls.TabItem
    
    '''<summary>
    '''ListBox1 name フィールド。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Friend WithEvents ListBox1 As Global.System.Windows.Controls.ListBox
    
    '''<summary>
    '''TabItem2 name フィールド。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Friend WithEvents TabItem2 As Global.System.Windows.Controls.TabItem
    
    '''<summary>
    '''TabItem3 name フィールド。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Friend WithEvents TabItem3 As Global.System.Windows.Controls.TabItem
    
    '''<summary>
    '''TabItem4 name フィールド。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Friend WithEvents TabItem4 As Global.System.Windows.Controls.TabItem
    
    '''<summary>
    '''TabItem5 name フィールド。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Friend WithEvents TabItem5 As Global.System.Windows.Controls.TabItem
    
    '''<summary>
    '''TabItem6 name フィールド。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Friend WithEvents TabItem6 As Global.System.Windows.Controls.TabItem
    
    '''<summary>
    '''Button1 name フィールド。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Friend WithEvents Button1 As Global.System.Windows.Controls.Button
    
    '''<summary>
    '''Button2 name フィールド。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Friend WithEvents Button2 As Global.System.Windows.Controls.Button
    
    '''<summary>
    '''Button_Del name フィールド。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Friend WithEvents Button_Del As Global.System.Windows.Controls.Button
End Class
