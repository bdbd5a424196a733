Imports System.Windows

' Part 001 (Common/ComboBox_ChyohyoPatern.xaml, H2_Insatu.OldLayout.xaml) sets MaxDropDownHeight on this box,
' as on a WPF ComboBox: it caps the height of the drop-down list shown in the popup.
Partial Public Class Select_View_ComboBox

    Public Shared ReadOnly MaxDropDownHeightProperty As DependencyProperty =
    DependencyProperty.Register("MaxDropDownHeight", GetType(Double),
    GetType(Select_View_ComboBox), New FrameworkPropertyMetadata(Double.PositiveInfinity, AddressOf MaxDropDownHeight_Changed))

    Public Property MaxDropDownHeight As Double
        Get
            Return GetValue(MaxDropDownHeightProperty)
        End Get
        Set(ByVal value As Double)
            SetValue(MaxDropDownHeightProperty, value)
        End Set
    End Property

    Private Shared Sub MaxDropDownHeight_Changed(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim cb As Select_View_ComboBox = TryCast(d, Select_View_ComboBox)
        If cb IsNot Nothing AndAlso cb.Select_View_Base1 IsNot Nothing Then cb.Select_View_Base1.MaxHeight = CDbl(e.NewValue)
    End Sub

End Class
