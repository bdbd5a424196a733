' Stand-in for RibbonControlsLibrary (the WPF Ribbon preview library): RibbonApplicationMenu hands on to
' System.Windows.Controls.Ribbon.RibbonApplicationMenu of .NET Framework 4.8, and takes that control's default style.
Namespace Microsoft.Windows.Controls.Ribbon

    Public Class RibbonApplicationMenu
        Inherits System.Windows.Controls.Ribbon.RibbonApplicationMenu

        Shared Sub New()
            DefaultStyleKeyProperty.OverrideMetadata(GetType(RibbonApplicationMenu), New FrameworkPropertyMetadata(GetType(System.Windows.Controls.Ribbon.RibbonApplicationMenu)))
        End Sub

    End Class

End Namespace
