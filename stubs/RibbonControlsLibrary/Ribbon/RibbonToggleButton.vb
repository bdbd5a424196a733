' Stand-in for RibbonControlsLibrary (the WPF Ribbon preview library): RibbonToggleButton hands on to
' System.Windows.Controls.Ribbon.RibbonToggleButton of .NET Framework 4.8, and takes that control's default style.
Namespace Microsoft.Windows.Controls.Ribbon

    Public Class RibbonToggleButton
        Inherits System.Windows.Controls.Ribbon.RibbonToggleButton

        Shared Sub New()
            DefaultStyleKeyProperty.OverrideMetadata(GetType(RibbonToggleButton), New FrameworkPropertyMetadata(GetType(System.Windows.Controls.Ribbon.RibbonToggleButton)))
        End Sub

    End Class

End Namespace
