' Stand-in for RibbonControlsLibrary (the WPF Ribbon preview library): RibbonComboBox hands on to
' System.Windows.Controls.Ribbon.RibbonComboBox of .NET Framework 4.8, and takes that control's default style.
Namespace Microsoft.Windows.Controls.Ribbon

    Public Class RibbonComboBox
        Inherits System.Windows.Controls.Ribbon.RibbonComboBox

        Shared Sub New()
            DefaultStyleKeyProperty.OverrideMetadata(GetType(RibbonComboBox), New FrameworkPropertyMetadata(GetType(System.Windows.Controls.Ribbon.RibbonComboBox)))
        End Sub

    End Class

End Namespace
