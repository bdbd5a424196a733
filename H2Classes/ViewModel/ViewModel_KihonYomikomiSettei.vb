Namespace H2Classes.ViewModel

    ''' <summary>The settings group 自動読込設定: how estimates are read automatically (kept in 環境設定.設計書自動読込設定).</summary>
    Public Class ViewModel_KihonYomikomiSettei
        Inherits ViewModel_施工パッケージ設定

        Public Sub New()
            MyBase.New("自動読込設定")
        End Sub

    End Class

End Namespace
