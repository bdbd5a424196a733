' Stand-in for RibbonControlsLibrary (the WPF Ribbon preview library): RibbonGalleryCategory hands on to
' System.Windows.Controls.Ribbon.RibbonGalleryCategory of .NET Framework 4.8, and takes that control's default style.
Namespace Microsoft.Windows.Controls.Ribbon

    Public Class RibbonGalleryCategory
        Inherits System.Windows.Controls.Ribbon.RibbonGalleryCategory

        Shared Sub New()
            DefaultStyleKeyProperty.OverrideMetadata(GetType(RibbonGalleryCategory), New FrameworkPropertyMetadata(GetType(System.Windows.Controls.Ribbon.RibbonGalleryCategory)))
        End Sub

    End Class

End Namespace
