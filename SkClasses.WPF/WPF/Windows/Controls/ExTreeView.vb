Imports SkClasses.Model.Collections

Namespace SkClasses.WPF.Windows.Controls

    ''' <summary>
    ''' A tree of TreeView_Model nodes (text and children). Choosing a node raises ConfirmValue; with
    ''' NodeEditMode a node's text can be edited in place, and textEdited follows an edit.
    ''' </summary>
    Public Class ExTreeView
        Inherits TreeView

        ''' <summary>The node path last found for the tree (e.g. by TreeView_Model_List.FindList).</summary>
        Public _selectedNodeList As List(Of TreeView_Model)

        ''' <summary>
        ''' Raised from OnSelectedItemChanged, and only when the new selection is a TreeView_Model,
        ''' so clearing the selection raises nothing.
        ''' </summary>
        Public Event ConfirmValue(ByVal value As TreeView_Model)
        Public Event textEdited()

        ''' <summary>
        ''' The change callback keeps IsNodeReadOnly the inverse of NodeEditMode; it runs only on a
        ''' change, so the defaults (False here, True for IsNodeReadOnly) must agree.
        ''' </summary>
        Public Shared ReadOnly NodeEditModeProperty As DependencyProperty =
            DependencyProperty.Register("NodeEditMode", GetType(Boolean), GetType(ExTreeView),
                                        New PropertyMetadata(False, Sub(d, e) d.SetValue(IsNodeReadOnlyPropertyKey, Not CBool(e.NewValue))))

        ''' <summary>
        ''' The key is private, so only the NodeEditMode callback can write IsNodeReadOnly.
        ''' </summary>
        Private Shared ReadOnly IsNodeReadOnlyPropertyKey As DependencyPropertyKey =
            DependencyProperty.RegisterReadOnly("IsNodeReadOnly", GetType(Boolean), GetType(ExTreeView), New PropertyMetadata(True))

        Public Property NodeEditMode As Boolean
            Get
                Return CBool(GetValue(NodeEditModeProperty))
            End Get
            Set(value As Boolean)
                SetValue(NodeEditModeProperty, value)
            End Set
        End Property

        Public ReadOnly Property IsNodeReadOnly As Boolean
            Get
                Return CBool(GetValue(IsNodeReadOnlyPropertyKey.DependencyProperty))
            End Get
        End Property

        Public Sub New()
            Dim box As New FrameworkElementFactory(GetType(TextBox))
            ' The node's Text is written back only when the box loses focus, not on each
            ' keystroke.
            box.SetBinding(TextBox.TextProperty, New Binding("Text") With {.Mode = BindingMode.TwoWay, .UpdateSourceTrigger = UpdateSourceTrigger.LostFocus})
            ' Each node's box looks up the nearest ExTreeView ancestor, so every level of the tree
            ' follows the same read-only state.
            box.SetBinding(TextBox.IsReadOnlyProperty, New Binding("IsNodeReadOnly") With {.RelativeSource = New RelativeSource(RelativeSourceMode.FindAncestor, GetType(ExTreeView), 1)})
            box.SetValue(TextBox.BorderThicknessProperty, New Thickness(0))
            box.SetValue(TextBox.BackgroundProperty, Brushes.Transparent)
            box.AddHandler(TextBox.LostFocusEvent, New RoutedEventHandler(AddressOf Node_LostFocus))
            ' The template applies to TreeView_Model items, and Children feeds the nested items,
            ' so every level gets the same editable TextBox.
            ItemTemplate = New HierarchicalDataTemplate(GetType(TreeView_Model)) With {.ItemsSource = New Binding("Children"), .VisualTree = box}
        End Sub

        Private Sub Node_LostFocus(ByVal sender As Object, ByVal e As RoutedEventArgs)
            Dim box = TryCast(sender, TextBox)
            ' Read-only boxes, which is the case while NodeEditMode is off, neither write back nor
            ' raise textEdited.
            If box Is Nothing OrElse box.IsReadOnly Then Return
            Dim node = TryCast(box.DataContext, TreeView_Model)
            ' The box text is pushed into the node now, so the node holds the edit before
            ' textEdited is raised.
            If node IsNot Nothing AndAlso node.Text <> box.Text Then
                box.GetBindingExpression(TextBox.TextProperty)?.UpdateSource()
            End If
            ' textEdited is raised whenever an editable box loses focus, even when the text did
            ' not change.
            RaiseEvent textEdited()
        End Sub

        Protected Overrides Sub OnSelectedItemChanged(ByVal e As RoutedPropertyChangedEventArgs(Of Object))
            ' The base call comes first, so the tree's own SelectedItemChanged handlers run before
            ' ConfirmValue.
            MyBase.OnSelectedItemChanged(e)
            Dim node = TryCast(e.NewValue, TreeView_Model)
            If node IsNot Nothing Then RaiseEvent ConfirmValue(node)
        End Sub

    End Class

End Namespace
