Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports Microsoft.Windows.Controls.Ribbon
Imports H2.Select

Partial Public Class H2_Insatu
    Inherits System.Windows.Window

    'ウィンドウ

    'リボン

    'ホームタブ

    'コード付替タブ

    'コード置換タブ

    'オプションタブ

    '広島内訳タブ

    'ヘルプタブ

    '帳票パターン

    '階層ツリー

    'プレビュー

    'コード付替

    'ステータスバー

    '広島内訳

End Class
