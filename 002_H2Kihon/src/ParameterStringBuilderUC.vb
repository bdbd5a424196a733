Imports System.Windows.Controls
Imports System.Windows.Data

''' <summary>
''' The editor of a "ParameterStringBuilder" setting item (ViewModel_施工パッケージ設定.ItemSettei_ViewModel
''' exposes it; Kihon_View_SekoPackageSettei_UC hosts it and hands it the row through Set設定). Plainest working
''' form: a text box bound to the row's 設定値, shown once it has a row.
''' </summary>
Public Class ParameterStringBuilderUC
    Inherits UserControl

    Private ReadOnly _TextBox As New TextBox()

    ''' <summary>The setting row being edited.</summary>
    Public Property 設定 As Global.H2Classes.Model.Row_Settei_Base

    Public Sub New()
        Me.Content = _TextBox
    End Sub

    Public Sub Set設定(ByVal settei As Global.H2Classes.Model.Row_Settei_Base)
        Me.設定 = settei
        _TextBox.DataContext = settei
        _TextBox.SetBinding(TextBox.TextProperty, New Binding("設定値") With {.Mode = BindingMode.TwoWay, .UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged})
        Me.Visibility = System.Windows.Visibility.Visible
    End Sub

End Class
