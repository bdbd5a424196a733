Namespace SkClasses.WPF.Windows.Controls

    ''' <summary>Tells whether an item is offered for the text typed so far.</summary>
    Public Delegate Function AutoCompleteFilterPredicate(ByVal search As String, ByVal item As Object) As Boolean

    ''' <summary>
    ''' An editable combo box that offers, while one types, the items of ItemsSource that ItemFilter accepts
    ''' for the text (all items when no filter is set).
    ''' </summary>
    Public Class ExAutoCompleteBox
        Inherits ComboBox

        Public Property ItemFilter As AutoCompleteFilterPredicate

        Public Sub New()
            IsEditable = True
            IsTextSearchEnabled = False
            StaysOpenOnEdit = True
            Me.AddHandler(Primitives.TextBoxBase.TextChangedEvent, New TextChangedEventHandler(AddressOf OnEditTextChanged))
        End Sub

        Private Sub OnEditTextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs)
            Dim text As String = Me.Text
            If ItemFilter Is Nothing OrElse String.IsNullOrEmpty(text) Then
                Items.Filter = Nothing
            Else
                Items.Filter = Function(item) ItemFilter(text, item)
            End If
            If IsKeyboardFocusWithin AndAlso Not String.IsNullOrEmpty(text) AndAlso Not Items.IsEmpty Then IsDropDownOpen = True
        End Sub

        ''' <summary>Partial match: the item's text contains the typed text (case and width ignored).</summary>
        Public Function Search_部分一致(ByVal search As String, ByVal item As Object) As Boolean
            If item Is Nothing Then Return False
            If String.IsNullOrEmpty(search) Then Return True
            Dim a As String = StrConv(item.ToString, VbStrConv.Narrow).ToUpperInvariant
            Dim b As String = StrConv(search, VbStrConv.Narrow).ToUpperInvariant
            Return a.Contains(b)
        End Function

    End Class

End Namespace
