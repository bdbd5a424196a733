' Stand-in for RibbonControlsLibrary: RibbonButton in the namespace RibbonControlsLibrary (XAML names it through
' clr-namespace:RibbonControlsLibrary); hands on to System.Windows.Controls.Ribbon.RibbonButton of .NET Framework 4.8.
Namespace RibbonControlsLibrary

    Public Class RibbonButton
        Inherits System.Windows.Controls.Ribbon.RibbonButton

        Shared Sub New()
            DefaultStyleKeyProperty.OverrideMetadata(GetType(RibbonButton), New FrameworkPropertyMetadata(GetType(System.Windows.Controls.Ribbon.RibbonButton)))
        End Sub

    End Class

End Namespace
