' Types that Kihon_ViewModel_KeisanSettei's pieces name and no file of the first commit declares.
' The delegate signatures follow the RaiseEvent calls and the handlers the views attach (sender, e);
' the enums and 明細分類 follow their uses (values, members) in the pieces.
Partial Public Class Kihon_ViewModel_KeisanSettei

    Public Delegate Sub CurrentHasuSyoriMeisaiChangedEventHandler(sender As Object, e As CurrentHasuSyoriMeisaiChangedEventArgs)
    Public Delegate Sub Current端数処理詳細設定CollectionChangedEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub Current端数処理明細サンプルCollectionChangedEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub 端数処理設定OptionCollectionChangedEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub 端数処理設定検索表示EventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub 基礎単価端数処理設定CollectionChangedEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub 内訳レベル明細サンプルCollectionChangedEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub ShowKensakuパラメータセンタ設定表示EventHandler(sender As Object, e As ShowParemaeterSetteiEventArgs)

    ''' <summary>率掛け_種類: stored as its number (ToString("D")); Set率掛け設定モード reads back "1" and "2".</summary>
    Public Enum 率掛けモード As Integer
        指定しない = 0
        一律指定 = 1
        費目別指定 = 2
    End Enum

    ''' <summary>Which M900 parameter limits a selection list (リスト表示判定); 設定なし and すべて limit nothing.</summary>
    Public Enum リスト表示区分 As Integer
        設定なし = 0
        県別仕様区分 = 1
        プログラム区分 = 2
        Index = 3
        すべて = 4
    End Enum

    ''' <summary>One 明細 category of the 端数処理 settings: 名称 and its place 分類１-３.</summary>
    Public Class 明細分類
        Public Property 名称 As String
        Public Property 分類１ As String
        Public Property 分類２ As String
        Public Property 分類３ As String
    End Class

    ''' <summary>
    ''' Error output of CheckKeisansiki (formula check, error code 0097): called with no arguments
    ''' right after the check has found a formula error (its number goes back to the caller as
    ''' ErrNo). It records in the file log that the check stopped on an error.
    ''' </summary>
    Private Sub Code0097_Output()
        If myFilelog Is Nothing Then Return
        myFilelog.Append("Code0097: CheckKeisansiki", EventLogEntryType.Warning, 0)
    End Sub

End Class
