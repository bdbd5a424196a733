' Delegate types of the events Kihon_ViewModel_KeisanSettei declares. The pieces name them but no
' file of the first commit declares them; their signatures follow the RaiseEvent calls and the
' handlers the views attach (sender, e).
Partial Public Class Kihon_ViewModel_KeisanSettei

    Public Delegate Sub CurrentHasuSyoriMeisaiChangedEventHandler(sender As Object, e As CurrentHasuSyoriMeisaiChangedEventArgs)
    Public Delegate Sub Current端数処理詳細設定CollectionChangedEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub Current端数処理明細サンプルCollectionChangedEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub 端数処理設定OptionCollectionChangedEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub 端数処理設定検索表示EventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub 基礎単価端数処理設定CollectionChangedEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub 内訳レベル明細サンプルCollectionChangedEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub ShowKensakuパラメータセンタ設定表示EventHandler(sender As Object, e As ShowParemaeterSetteiEventArgs)

End Class
