Namespace H2Classes.ViewModel

    ''' <summary>The settings group 積み上げ条件自動設定 (conditions set automatically when building up costs).</summary>
    Public Class ViewModel_積み上げ条件自動設定
        Inherits ViewModel_施工パッケージ設定

        Public Sub New()
            MyBase.New("積み上げ条件自動設定")
        End Sub

    End Class

End Namespace
