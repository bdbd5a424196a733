' Stand-in for RibbonControlsLibrary (the WPF Ribbon preview library): RibbonWindow hands on to
' System.Windows.Controls.Ribbon.RibbonWindow of .NET Framework 4.8, and takes that control's default style.
Namespace Microsoft.Windows.Controls.Ribbon

    Public Class RibbonWindow
        Inherits System.Windows.Controls.Ribbon.RibbonWindow

        Shared Sub New()
            DefaultStyleKeyProperty.OverrideMetadata(GetType(RibbonWindow), New FrameworkPropertyMetadata(GetType(System.Windows.Controls.Ribbon.RibbonWindow)))
        End Sub

    End Class

End Namespace
