' Stand-in for RibbonControlsLibrary (the WPF Ribbon preview library): RibbonGroup hands on to
' System.Windows.Controls.Ribbon.RibbonGroup of .NET Framework 4.8, and takes that control's default style.
Namespace Microsoft.Windows.Controls.Ribbon

    Public Class RibbonGroup
        Inherits System.Windows.Controls.Ribbon.RibbonGroup

        Shared Sub New()
            DefaultStyleKeyProperty.OverrideMetadata(GetType(RibbonGroup), New FrameworkPropertyMetadata(GetType(System.Windows.Controls.Ribbon.RibbonGroup)))
        End Sub

    End Class

End Namespace
