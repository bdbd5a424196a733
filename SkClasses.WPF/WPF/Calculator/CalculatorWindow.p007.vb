Namespace SkClasses.WPF.Calculator

    ''' <summary>The restore-button call part 007 (H2.Tankahyo) makes before showing the calculator.</summary>
    Partial Public Class CalculatorWindow

        ''' <summary>With strMode "表示", the 元に戻す button restores strValue (the value before any correction).</summary>
        Public Sub 元に戻すボタン表示(ByVal strMode As String, ByVal strValue As String)
            If strMode = "表示" Then str元に戻す = If(strValue, "")
        End Sub

    End Class

End Namespace
