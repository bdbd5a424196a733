' Combo box that opens and closes its drop-down with the Enter key, toggling on key release while
' keeping Enter away from the base key-down handling.
Imports H2.Kihon
Imports System.Windows

Namespace Global.SkClasses.WPF.Controls

''' <summary>
''' Enterキーでドロップダウンを開き、Enterキーで選択するコンボボックス
''' </summary>
''' <remarks></remarks>
Public Class SkEnterComboBox
    Inherits System.Windows.Controls.ComboBox

    Shared Sub New()
        ' Points the default style key at this type, so a style defined for SkEnterComboBox is the
        ' one applied.
        DefaultStyleKeyProperty.OverrideMetadata(GetType(SkEnterComboBox),
            New FrameworkPropertyMetadata(GetType(SkEnterComboBox)))
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Enterキーでドロップダウンを開く
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnKeyDown(e As System.Windows.Input.KeyEventArgs)
        ' Enter is swallowed on key down, so the base ComboBox never acts on it; every other key
        ' keeps its normal behavior.
        Select Case e.Key
            Case Input.Key.Enter

            Case Else
                MyBase.OnKeyDown(e)
        End Select
    End Sub

    Protected Overrides Sub OnKeyUp(e As System.Windows.Input.KeyEventArgs)
        MyBase.OnKeyUp(e)
        ' After the base handling, Enter is marked handled and toggles the drop-down: closed
        ' opens, open closes.
        Select Case e.Key
            Case Input.Key.Enter
                e.Handled = True
                If Me.IsDropDownOpen = False Then
                    Me.IsDropDownOpen = True
                Else
                    Me.IsDropDownOpen = False
                End If

        End Select
    End Sub


End Class
End Namespace
