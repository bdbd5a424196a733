' Stand-in for RibbonControlsLibrary (the WPF Ribbon preview library): RibbonTextBox hands on to
' System.Windows.Controls.Ribbon.RibbonTextBox of .NET Framework 4.8, and takes that control's default style.
Namespace Microsoft.Windows.Controls.Ribbon

    Public Class RibbonTextBox
        Inherits System.Windows.Controls.Ribbon.RibbonTextBox

        Shared Sub New()
            DefaultStyleKeyProperty.OverrideMetadata(GetType(RibbonTextBox), New FrameworkPropertyMetadata(GetType(System.Windows.Controls.Ribbon.RibbonTextBox)))
        End Sub

    End Class

End Namespace
