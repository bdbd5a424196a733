' Stand-in for RibbonControlsLibrary (the WPF Ribbon preview library): RibbonApplicationMenuItem hands on to
' System.Windows.Controls.Ribbon.RibbonApplicationMenuItem of .NET Framework 4.8, and takes that control's default style.
Namespace Microsoft.Windows.Controls.Ribbon

    Public Class RibbonApplicationMenuItem
        Inherits System.Windows.Controls.Ribbon.RibbonApplicationMenuItem

        Shared Sub New()
            DefaultStyleKeyProperty.OverrideMetadata(GetType(RibbonApplicationMenuItem), New FrameworkPropertyMetadata(GetType(System.Windows.Controls.Ribbon.RibbonApplicationMenuItem)))
        End Sub

    End Class

End Namespace
