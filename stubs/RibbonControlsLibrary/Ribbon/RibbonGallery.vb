' Stand-in for RibbonControlsLibrary (the WPF Ribbon preview library): RibbonGallery hands on to
' System.Windows.Controls.Ribbon.RibbonGallery of .NET Framework 4.8, and takes that control's default style.
Namespace Microsoft.Windows.Controls.Ribbon

    Public Class RibbonGallery
        Inherits System.Windows.Controls.Ribbon.RibbonGallery

        Shared Sub New()
            DefaultStyleKeyProperty.OverrideMetadata(GetType(RibbonGallery), New FrameworkPropertyMetadata(GetType(System.Windows.Controls.Ribbon.RibbonGallery)))
        End Sub

    End Class

End Namespace
