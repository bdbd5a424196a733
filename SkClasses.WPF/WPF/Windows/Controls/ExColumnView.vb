Imports GrapeCity.Windows.SpreadGrid
Imports SkClasses.Model.Collections
Imports SkClasses.WPF.Windows.SpreadGrid

Namespace SkClasses.WPF.Windows.Controls

    ''' <summary>
    ''' A column view of a TreeView_Model hierarchy: the top nodes in the first list, and for the node chosen
    ''' in a list its children in the next, up to ColumnsCount lists side by side in pGrid1. Choosing a node
    ''' raises ConfirmValue; 表示状態の保存 reports the chosen path, SSAllLoad the end of a (re)build.
    ''' </summary>
    Public Class ExColumnView
        Inherits UserControl
        Implements IDisposable

        ''' <summary>The grid holding one list (ExGcSpreadGrid) per column.</summary>
        Public ReadOnly pGrid1 As New Grid
        ''' <summary>A node path kept for the view (as ExTreeView keeps its own), to hand to SS_MouseDown_TOP.</summary>
        Public _selectedNodeList As List(Of TreeView_Model)

        Public Event ConfirmValue(ByVal value As TreeView_Model)
        Public Event SSAllLoad()
        Public Event 表示状態の保存(ByVal lstTvModel As List(Of TreeView_Model))

        Private ReadOnly _lists As New List(Of ExGcSpreadGrid)
        Private ReadOnly _path As New List(Of TreeView_Model)
        Private _columnsCount As Integer = 3

        ''' <summary>The top nodes.</summary>
        Public Property ItemsSource As IEnumerable(Of TreeView_Model)
        ''' <summary>Only nodes left Visible are listed.</summary>
        Public Property blnFilterMode As Boolean
        ''' <summary>True once the lists were built for the present ItemsSource.</summary>
        Public Property blnShowed As Boolean
        ''' <summary>A click (mouse button up) in a list chooses the node under the active row.</summary>
        Public Property UseSsMouseLeftButtonUpEvent As Boolean = True
        ''' <summary>While True, clicks in the lists are not taken as choices.</summary>
        Public Property IgnoreSsMouseLeftButtonUpEvent As Boolean

        Public Sub New()
            Content = pGrid1
        End Sub

        ''' <summary>How many lists stand side by side (at least 1).</summary>
        Public Property ColumnsCount As Integer
            Get
                Return _columnsCount
            End Get
            Set(value As Integer)
                _columnsCount = Math.Max(1, value)
                If blnShowed Then createSSList()
            End Set
        End Property

        ''' <summary>True when the list after the last chosen node has nodes to choose from.</summary>
        Public ReadOnly Property 指定SS_Index以降の選択肢有り As Boolean
            Get
                If _path.Count = 0 Then Return Listed(ItemsSource).Any
                Return Listed(_path(_path.Count - 1).Children).Any
            End Get
        End Property

        Private Function Listed(ByVal nodes As IEnumerable(Of TreeView_Model)) As IEnumerable(Of TreeView_Model)
            If nodes Is Nothing Then Return Enumerable.Empty(Of TreeView_Model)
            If blnFilterMode Then Return nodes.Where(Function(n) n.Visible)
            Return nodes
        End Function

        ''' <summary>(Re)builds the lists: the top nodes in the first, the others empty.</summary>
        Public Sub createSSList()
            For Each l In _lists
                RemoveHandler l.MouseLeftButtonUp, AddressOf List_MouseLeftButtonUp
            Next
            _lists.Clear()
            _path.Clear()
            pGrid1.Children.Clear()
            pGrid1.ColumnDefinitions.Clear()
            For i As Integer = 0 To _columnsCount - 1
                pGrid1.ColumnDefinitions.Add(New ColumnDefinition With {.Width = New GridLength(1, GridUnitType.Star)})
                Dim l As New ExGcSpreadGrid With {.AutoGenerateColumns = False, .Tag = i}
                l.Columns.Add(New Column With {.Name = "Text", .Binding = New Binding("Text")})
                Grid.SetColumn(l, i)
                AddHandler l.MouseLeftButtonUp, AddressOf List_MouseLeftButtonUp
                pGrid1.Children.Add(l)
                _lists.Add(l)
            Next
            _lists(0).ItemsSource = Listed(ItemsSource).ToList
            blnShowed = True
            RaiseEvent SSAllLoad()
        End Sub

        Private Sub List_MouseLeftButtonUp(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
            If Not UseSsMouseLeftButtonUpEvent OrElse IgnoreSsMouseLeftButtonUpEvent Then Return
            Dim l = DirectCast(sender, ExGcSpreadGrid)
            Dim i As Integer = l.ActiveRowIndex
            If i < 0 OrElse i >= l.Rows.Count Then Return
            Dim node = TryCast(l.Rows(i).DataItem, TreeView_Model)
            If node IsNot Nothing Then Choose(CInt(l.Tag), node)
        End Sub

        ''' <summary>Chooses node in list index: the lists after it show its children.</summary>
        Private Sub Choose(ByVal index As Integer, ByVal node As TreeView_Model)
            Do While _path.Count > index
                _path.RemoveAt(_path.Count - 1)
            Loop
            _path.Add(node)
            For j As Integer = index + 1 To _lists.Count - 1
                _lists(j).ItemsSource = If(j = index + 1, Listed(node.Children).ToList, Nothing)
            Next
            RaiseEvent 表示状態の保存(_path.ToList)
            RaiseEvent ConfirmValue(node)
        End Sub

        ''' <summary>Opens the lists along the node path from the top (as FindList gives it); Nothing leaves them.</summary>
        Public Sub SS_MouseDown_TOP(ByVal nodeList As List(Of TreeView_Model))
            If nodeList Is Nothing OrElse nodeList.Count = 0 Then Return
            If Not blnShowed Then createSSList()
            For i As Integer = 0 To nodeList.Count - 1
                Choose(Math.Min(i, _lists.Count - 1), nodeList(i))
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            For Each l In _lists
                RemoveHandler l.MouseLeftButtonUp, AddressOf List_MouseLeftButtonUp
                l.ItemsSource = Nothing
            Next
            _lists.Clear()
            _path.Clear()
            pGrid1.Children.Clear()
        End Sub

    End Class

End Namespace
