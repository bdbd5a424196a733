' Stand-in for RibbonControlsLibrary (the WPF Ribbon preview library): RibbonButton hands on to
' System.Windows.Controls.Ribbon.RibbonButton of .NET Framework 4.8, and takes that control's default style.
Namespace Microsoft.Windows.Controls.Ribbon

    Public Class RibbonButton
        Inherits System.Windows.Controls.Ribbon.RibbonButton

        Shared Sub New()
            DefaultStyleKeyProperty.OverrideMetadata(GetType(RibbonButton), New FrameworkPropertyMetadata(GetType(System.Windows.Controls.Ribbon.RibbonButton)))
        End Sub

    End Class

End Namespace
