' Stand-in for RibbonControlsLibrary (the WPF Ribbon preview library): Ribbon hands on to
' System.Windows.Controls.Ribbon.Ribbon of .NET Framework 4.8, and takes that control's default style.
Namespace Microsoft.Windows.Controls.Ribbon

    Public Class Ribbon
        Inherits System.Windows.Controls.Ribbon.Ribbon

        Shared Sub New()
            DefaultStyleKeyProperty.OverrideMetadata(GetType(Ribbon), New FrameworkPropertyMetadata(GetType(System.Windows.Controls.Ribbon.Ribbon)))
        End Sub

    End Class

End Namespace
