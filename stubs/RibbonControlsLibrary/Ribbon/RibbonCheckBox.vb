' Stand-in for RibbonControlsLibrary (the WPF Ribbon preview library): RibbonCheckBox hands on to
' System.Windows.Controls.Ribbon.RibbonCheckBox of .NET Framework 4.8, and takes that control's default style.
Namespace Microsoft.Windows.Controls.Ribbon

    Public Class RibbonCheckBox
        Inherits System.Windows.Controls.Ribbon.RibbonCheckBox

        Shared Sub New()
            DefaultStyleKeyProperty.OverrideMetadata(GetType(RibbonCheckBox), New FrameworkPropertyMetadata(GetType(System.Windows.Controls.Ribbon.RibbonCheckBox)))
        End Sub

    End Class

End Namespace
