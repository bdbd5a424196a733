' Stand-in for RibbonControlsLibrary (the WPF Ribbon preview library): RibbonTab hands on to
' System.Windows.Controls.Ribbon.RibbonTab of .NET Framework 4.8, and takes that control's default style.
Namespace Microsoft.Windows.Controls.Ribbon

    Public Class RibbonTab
        Inherits System.Windows.Controls.Ribbon.RibbonTab

        Shared Sub New()
            DefaultStyleKeyProperty.OverrideMetadata(GetType(RibbonTab), New FrameworkPropertyMetadata(GetType(System.Windows.Controls.Ribbon.RibbonTab)))
        End Sub

    End Class

End Namespace
