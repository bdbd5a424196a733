''' <summary>
''' ユーザーの定義で表示・非表示の切り替えの出来るリストボックス
''' </summary>
Public Class ExListBox_CanUserListVisible

    ''' <summary>
    ''' Raised only by a double-click that lands inside a ListBoxItem, not on every selection
    ''' change. Its arguments carry the added and removed items recorded by the inner ListBox's most
    ''' recent SelectionChanged.
    ''' </summary>
    Public Delegate Sub ListBoxSelectedItemChangedEventHandler(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
    Public Event ListBoxSelectedItemChanged As ListBoxSelectedItemChangedEventHandler

    ''' <summary>
    ''' Each registration has a change callback. A XAML binding sets the value through SetValue
    ''' and skips the CLR wrappers below, and the callback passes such a value on to the inner
    ''' CheckBox or ListBox.
    ''' </summary>
    Public Shared ReadOnly ListBoxItemSourceProperty As DependencyProperty = DependencyProperty.Register("ListBoxItemSource", GetType(IEnumerable), GetType(ExListBox_CanUserListVisible), New PropertyMetadata(Nothing, New PropertyChangedCallback(AddressOf OnListBoxItemSourceChanged)))

    Public Shared ReadOnly ListBoxTitleProperty As DependencyProperty = DependencyProperty.Register("ListBoxTitle", GetType(String), GetType(ExListBox_CanUserListVisible), New PropertyMetadata(Nothing, New PropertyChangedCallback(AddressOf OnListBoxTitleChanged)))

    Public Shared ReadOnly ListBoxSelectedItemProperty As DependencyProperty = DependencyProperty.Register("ListBoxSelectedItem", GetType(Object), GetType(ExListBox_CanUserListVisible), New PropertyMetadata(Nothing, New PropertyChangedCallback(AddressOf OnListBoxSelectedItemChanged)))

    Public Shared ReadOnly ListBoxSelectedValueProperty As DependencyProperty = DependencyProperty.Register("ListBoxSelectedValue", GetType(Object), GetType(ExListBox_CanUserListVisible), New PropertyMetadata(Nothing, New PropertyChangedCallback(AddressOf OnListBoxSelectedValueChanged)))

    ''' <summary>
    ''' Assigns the new value with no comparison, so a Nothing source clears the ListBox's items.
    ''' </summary>
    Private Shared Sub OnListBoxItemSourceChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        DirectCast(d, ExListBox_CanUserListVisible).ListBox_ItemSource.ItemsSource = DirectCast(e.NewValue, IEnumerable)
    End Sub

    Private Shared Sub OnListBoxTitleChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        Dim ctl As ExListBox_CanUserListVisible = DirectCast(d, ExListBox_CanUserListVisible)
        Dim current As Object = ctl.CheckBox_ListBoxVisible.Content
        ' Content is replaced only when its string form differs from the new title. Example: if
        ' Content is the Integer 5 and the new value is "5", the strings match and the Integer
        ' stays. A Nothing Content is always replaced.
        If current Is Nothing OrElse Not String.Equals(current.ToString(), CStr(e.NewValue)) Then
            ctl.CheckBox_ListBoxVisible.Content = e.NewValue
        End If
    End Sub

    Private Shared Sub OnListBoxSelectedItemChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        DirectCast(d, ExListBox_CanUserListVisible).ListBox_ItemSource.SelectedItem = e.NewValue
    End Sub

    Private Shared Sub OnListBoxSelectedValueChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        DirectCast(d, ExListBox_CanUserListVisible).ListBox_ItemSource.SelectedValue = e.NewValue
    End Sub

    ''' <summary>
    ''' 選択されたアイテム（追加）
    ''' </summary>
    Private _ListBoxAddedItems As IList

    ''' <summary>
    ''' 選択されたアイテム（削除）
    ''' </summary>
    Private _ListBoxRemoveItems As IList


    ''' <summary>
    ''' 表示
    ''' </summary>
    Public ReadOnly Property ViewListBox As System.Windows.Controls.ListBox
        Get
            Return ListBox_ItemSource
        End Get
    End Property

    Public Property ListBoxItemSource As IEnumerable
        Get
            Return Me.GetValue(ListBoxItemSourceProperty)
        End Get
        Set(ByVal value As IEnumerable)
            ' SetValue reaches the inner ListBox through OnListBoxItemSourceChanged only when the
            ' value differs. The direct assignment also covers an unchanged value.
            Me.SetValue(ListBoxItemSourceProperty, value)
            Me.ListBox_ItemSource.ItemsSource = value
        End Set
    End Property

    Public Property ListBoxTitle As String
        Get
            ' The getter first copies the CheckBox content into the dependency property, so it
            ' returns what the CheckBox shows even if Content was set directly. Non-string content
            ' is stored as its ToString text, and the callback it triggers leaves that content in
            ' place.
            If Me.CheckBox_ListBoxVisible.Content Is Nothing Then
                Me.SetValue(ListBoxTitleProperty, Nothing)
            ElseIf TypeOf Me.CheckBox_ListBoxVisible.Content Is String Then
                Me.SetValue(ListBoxTitleProperty, Me.CheckBox_ListBoxVisible.Content)
            Else
                Me.SetValue(ListBoxTitleProperty, Me.CheckBox_ListBoxVisible.Content.ToString)
            End If

            Return Me.GetValue(ListBoxTitleProperty)
        End Get
        Set(ByVal value As String)
            Me.SetValue(ListBoxTitleProperty, value)
            Me.CheckBox_ListBoxVisible.Content = value
        End Set
    End Property

    Public Property ListBoxSelectedItem As Object
        Get
            ' Syncs from the inner ListBox on every read, so the result is its current
            ' SelectedItem rather than the last value set here.
            Me.SetValue(ListBoxSelectedItemProperty, Me.ListBox_ItemSource.SelectedItem)
            Return Me.GetValue(ListBoxSelectedItemProperty)
        End Get
        Set(ByVal value As Object)
            Me.SetValue(ListBoxSelectedItemProperty, value)
            Me.ListBox_ItemSource.SelectedItem = value
        End Set
    End Property
    ''' <summary>
    ''' ListBoxプロパティ
    ''' </summary>
    Public ReadOnly Property ItemSourceListBox As System.Windows.Controls.ListBox
        Get
            ' Returns the same inner ListBox as ViewListBox.
            Return ListBox_ItemSource
        End Get
    End Property


    ''' <summary>
    ''' ListBoxを表示させるかどうか
    ''' </summary>
    Public Property ListBoxVisible As Boolean
        Get
            ' Expects IsChecked to be True or False; a Nothing (indeterminate) IsChecked has no
            ' Value to read.
            Return Me.CheckBox_ListBoxVisible.IsChecked.Value
        End Get
        Set(ByVal value As Boolean)
            Me.CheckBox_ListBoxVisible.IsChecked = value
        End Set
    End Property

    Public Property DisplayMemberPath As String
        Get
            Return Me.ListBox_ItemSource.DisplayMemberPath
        End Get
        Set(ByVal value As String)
            Me.ListBox_ItemSource.DisplayMemberPath = value
        End Set
    End Property

    Public Property SelectedValuePath As String
        Get
            Return Me.ListBox_ItemSource.SelectedValuePath
        End Get
        Set(ByVal value As String)
            Me.ListBox_ItemSource.SelectedValuePath = value
        End Set
    End Property

    Public Property ListBoxSelectedValue As Object
        Get
            ' Unlike ListBoxSelectedItem, this getter reads the inner ListBox without writing the
            ' result back into ListBoxSelectedValueProperty.
            Return Me.ListBox_ItemSource.SelectedValue
        End Get
        Set(ByVal value As Object)
            Me.SetValue(ListBoxSelectedValueProperty, value)
            Me.ListBox_ItemSource.SelectedValue = value
            ' UpdateLayout runs a layout pass at once, so the inner ListBox is arranged for the
            ' new selection before the setter returns.
            Me.ListBox_ItemSource.UpdateLayout()
        End Set
    End Property
    Private Sub ListBox_ItemSource_PreviewMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles ListBox_ItemSource.PreviewMouseDoubleClick
        Dim dp As System.Windows.DependencyObject = TryCast(e.OriginalSource, System.Windows.DependencyObject)

        ' Climbs the visual tree from the clicked element to its enclosing ListBoxItem. A
        ' double-click on empty space or the scroll bar reaches the root, so dp becomes Nothing
        ' and no event is raised.
        Do Until dp Is Nothing OrElse TypeOf dp Is System.Windows.Controls.ListBoxItem
            dp = System.Windows.Media.VisualTreeHelper.GetParent(dp)
        Loop

        If dp IsNot Nothing Then

            ' The constructor takes removed items before added items, so the stored lists go in
            ' that order. The routed event is the double-click's, not SelectionChanged.
            Dim te As New System.Windows.Controls.SelectionChangedEventArgs(e.RoutedEvent, _ListBoxRemoveItems, _ListBoxAddedItems)
            Dim eReturnedItems As IList = Me.ListBox_ItemSource.SelectedItems

            RaiseEvent ListBoxSelectedItemChanged(Me, te)
        End If
    End Sub

    Private Sub ListBox_ItemSource_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles ListBox_ItemSource.SelectionChanged
        ' Keeps the lists from the latest selection change so that the double-click handler can
        ' pass them to ListBoxSelectedItemChanged subscribers.
        Me._ListBoxAddedItems = e.AddedItems
        Me._ListBoxRemoveItems = e.RemovedItems
    End Sub

End Class
