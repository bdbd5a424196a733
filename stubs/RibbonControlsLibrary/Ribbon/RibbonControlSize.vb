' Stand-in for RibbonControlsLibrary (the WPF Ribbon preview library): RibbonControlSize, the sizes a ribbon control
' is shown in (XAML lists its values).
Namespace Microsoft.Windows.Controls.Ribbon

    Public Enum RibbonControlSize
        Small
        Medium
        Large
    End Enum

End Namespace
