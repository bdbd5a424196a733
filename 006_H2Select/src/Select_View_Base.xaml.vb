' Implements a WPF selection view that shows rows from a view model in a spread grid, with an
' optional hierarchy picker made of a column view and a tree view. When the view model's lstKaisou
' is Nothing the view runs in flat mode and shows lstMeisai directly; otherwise picking a
' hierarchy node loads that node's rows into the grid. A keyword filter (filterRule /
' filterRule_Now) narrows the grid to rows whose KeyWord matches and also switches the layout. A
' pending selection, held as an ID and user pair, survives each grid reload:
' GcSpreadGrid_Meisai_SetItemsSource reselects the matching row, raises ConfirmValue once after
' layout, and then clears the pair.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Linq
Imports System.Linq.Expressions
Imports System.Text
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports GrapeCity.Windows.SpreadGrid
Imports SQ = SkClasses.Common
Imports SkClasses.Common.SkLog
Imports SkClasses.Model.Collections

Imports System.Data

Imports H2Classes.ViewModel
Imports H2Classes.Model

''' <summary>
''' Select_ViewModelとセットで使われる
''' Select_ViewModelを継承しない
''' </summary>
''' <remarks></remarks>
Public Class Select_View_Base
    Implements IDisposable

    ''' <summary>
    ''' Supplies lstKaisou and lstMeisai. Whether lstKaisou is Nothing decides between hierarchy
    ''' mode and flat mode in nearly every method here, so assign this before getItemsSource or any
    ''' filter is set.
    ''' </summary>
    Friend Property ViewModel_Data As Select_ViewModel_Base

    ''' <summary>
    ''' Passes straight through to the column view's own flag; this class keeps no copy of its own.
    ''' </summary>
    Friend Property Kaisou_FilterMode As Boolean
        Get
            Return Me.ExColumnView_Kaisou.blnFilterMode
        End Get
        Set(value As Boolean)
            Me.ExColumnView_Kaisou.blnFilterMode = value
        End Set
    End Property
    Friend Property ViewModel_Data_Controller1 As Select_ViewModel_Data_Controller

    ''' <summary>
    ''' First half of the pending-selection pair. It holds the string "-1" when nothing is pending,
    ''' because the numeric initialiser is converted to a string.
    ''' </summary>
    Private SelectedItem_ID As String = -1
    ''' <summary>
    ''' Second half of the pending-selection pair, compared against Kaisou_HyoujyunUser when the
    ''' grid is reloaded.
    ''' </summary>
    Private Property SelectedItem_HyoujyunUser As String = ""


    ''' <summary>
    ''' When True, SSAllLoad hides the resize button once the column view reports it has loaded.
    ''' </summary>
    Private Property stackMode As Boolean = True
    ''' <summary>
    ''' While True, the SelectedItem setter returns at once and ignores the assignment;
    ''' filterRule_Now解除 resets it to False after it reselects.
    ''' </summary>
    Private 絞込後の選択 As Boolean = False
    ''' <summary>
    ''' Turns on the timing lines that getItemsSource appends to a per-weekday log file.
    ''' </summary>
    Protected blnログ書出し As Boolean = False
    Public Property SelectedItem As Row_Select_Base
        Get
            Return _SelectedItem
        End Get

        Set(value As Row_Select_Base)
            ' Hierarchy mode resolves the row's parent node and navigates the pickers to it. Flat
            ' mode looks the row up in lstMeisai and selects it directly. Any exception is logged
            ' and the previous selection is kept.
            Try
                Dim nodeList As New TreeView_Model_List
                Dim uc = value
                If 絞込後の選択 = True Then Return

                If uc IsNot Nothing And Me.ViewModel_Data IsNot Nothing Then
                    If Me.ViewModel_Data.lstKaisou IsNot Nothing Then
                        ' The parent ID "-1" means the row's Kaisou_ID is not under any known
                        ' node, so the checks below use it as the not-found marker.
                        uc.Kaisou_ParentID = Me.ViewModel_Data.getKaisou_ParentID(uc.Kaisou_ID, uc.Kaisou_HyoujyunUser)

                        If uc.Kaisou_ParentID = "-1" Then
                            ' The passed row may be a detached copy. Looking up the live row in
                            ' lstMeisai by ID and HyoujyunUser gives a second chance to resolve a
                            ' parent before the row is rejected.
                            Dim temp = Me.ViewModel_Data.lstMeisai.Where(Function(c) c.ID = uc.ID And c.HyoujyunUser = uc.HyoujyunUser).FirstOrDefault
                            If temp IsNot Nothing Then
                                uc = temp
                                uc.Kaisou_ParentID = Me.ViewModel_Data.getKaisou_ParentID(temp.Kaisou_ID, temp.Kaisou_HyoujyunUser)
                            End If

                        End If
                        If uc.Kaisou_ParentID <> "-1" Then


                            Me.SelectedItem_ID = uc.ID
                            Me.SelectedItem_HyoujyunUser = uc.Kaisou_HyoujyunUser
                            Me._SelectedItem = uc
                            ' Clearing the last confirmed node ID makes sure the next ConfirmValue
                            ' from the pickers reloads the grid instead of being skipped as a
                            ' repeat.
                            Me._Kaisou_SelectedID = ""
                            ' Finds the node path from the tree root down to the row's parent.
                            ' Nothing means the path was not found.
                            Me.ExTreeView_Kaisou._selectedNodeList = nodeList.FindList(Me.ExTreeView_Kaisou.ItemsSource, uc.Kaisou_HyoujyunUser, uc.Kaisou_ParentID)
                            If Me.ExTreeView_Kaisou._selectedNodeList Is Nothing Then
                                ' With no node path, the grid falls back to every row. The pending
                                ' pair set above still reselects the row during that reload.
                                Me.GcSpreadGrid_Meisai_SetItemsSource(Me.ViewModel_Data.lstMeisai)
                            Else
                                ' Drives the column view down the found path; its node
                                ' confirmation then reloads the grid, where the pending pair
                                ' selects the row.
                                Me.MenuItem_ColumnView_Click(New Object, New RoutedEventArgs)
                            End If

                        Else
                            '存在する分類項目でない場合
                            Me._SelectedItem = Nothing
                            Me.SelectedItem_ID = -1
                            Me.SelectedItem_HyoujyunUser = ""
                        End If
                    Else
                        Me.SelectedItem_ID = uc.ID
                        Me.SelectedItem_HyoujyunUser = uc.HyoujyunUser
                        ' Flat mode matches on HyoujyunUser. The reload path in
                        ' GcSpreadGrid_Meisai_SetItemsSource matches on Kaisou_HyoujyunUser
                        ' instead.
                        Dim cell = Me.ViewModel_Data.lstMeisai.Where(Function(c) c.ID = Me.SelectedItem_ID And c.HyoujyunUser = Me.SelectedItem_HyoujyunUser).FirstOrDefault
                        If cell IsNot Nothing Then
                            Me.GcSpreadGrid_Meisai.SelectedItem = cell
                            Me._SelectedItem = cell
                            ' Raised right away in flat mode, because no reload follows that would
                            ' raise it later.
                            RaiseEvent ConfirmValue(Me._SelectedItem)

                            ' Scrolling waits until Loaded priority so the grid has laid out the
                            ' new selection before ActiveRowIndex is read.
                            Me.Dispatcher.BeginInvoke(Sub()
                                                          If Me.GcSpreadGrid_Meisai.ActiveRowIndex > -1 Then
                                                              Me.GcSpreadGrid_Meisai.ShowRow(Me.GcSpreadGrid_Meisai.ActiveRowIndex, VerticalPosition.Nearest)
                                                          End If
                                                      End Sub, System.Windows.Threading.DispatcherPriority.Loaded)
                        End If
                    End If
                Else
                    ' A Nothing value, or a missing view model, clears the stored row and resets
                    ' the pending pair to its empty state.
                    Me._SelectedItem = Nothing
                    Me.SelectedItem_ID = -1
                    Me.SelectedItem_HyoujyunUser = ""
                End If
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
                myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            End Try

        End Set
    End Property
    Private _SelectedItem As Row_Select_Base

    ''' <summary>
    ''' The filter rule that was configured for this view. Setting it also applies it at once
    ''' through filterRule_Now.
    ''' </summary>
    Friend Property filterRule As String
        Get
            Return _filterRule
        End Get

        Set(value As String)
            ' An empty rule hides the toggle button. Otherwise the grid's bottom margin is set to
            ' the button's height so the button sits below the last row and does not cover it.
            If value = "" Then
                Me.Button_Filter.Visibility = Visibility.Collapsed
                Me.GcSpreadGrid_Meisai.Margin = New Thickness(0, 0, 0, 0)
            Else
                Me.Button_Filter.Visibility = Visibility.Visible
                Me.GcSpreadGrid_Meisai.Margin = New Thickness(0, 0, 0, Me.Button_Filter.Height)
            End If
            _filterRule = value
            Me.filterRule_Now = value
        End Set
    End Property
    Private _filterRule As String = ""
    Private blnFilter切り替え中 As Boolean = False
    ''' <summary>
    ''' The filter currently applied. Empty or Nothing removes filtering, and any other value
    ''' filters by keyword. Each set also adjusts column widths to suit the new mode.
    ''' </summary>
    Friend Property filterRule_Now As String
        Get
            Return _filterRule_Now
        End Get
        Set(value As String)
            If String.IsNullOrEmpty(value) = True Then
                filterRule_Now解除(value)
            Else
                filterRule_Now実行(value)
            End If
            If Me.ViewModel_Data.lstKaisou IsNot Nothing Then
                ' When the filter is removed in hierarchy mode and the column view has exactly two
                ' columns, the outer first column becomes that width plus 220. For example, 300
                ' gives 520.
                If String.IsNullOrWhiteSpace(value) AndAlso Me.ExColumnView_Kaisou.pGrid1.ColumnDefinitions.Count = 2 Then
                    Dim colWidth = Me.ExColumnView_Kaisou.pGrid1.ColumnDefinitions(0).Width
                    Dim w = colWidth.Value
                    Me.ColumnDefinition0.Width = New GridLength(w + 220)

                End If
                ' Deferred until Loaded priority so the width of 800 is applied after the reload
                ' has rebuilt the grid columns.
                Dispatcher.CurrentDispatcher.BeginInvoke(
                    Sub()
                        Me.GcSpreadGrid_Meisai.Columns(0).Width = 800
                    End Sub, System.Windows.Threading.DispatcherPriority.Loaded)
            Else
                ' Flat mode sizes the grid to its text. Each line of column 1 (each row is split
                ' on CRLF) is measured with a GDI font 3 points smaller than the grid font, and
                ' both column 1 and the control are widened to the longest line if either one is
                ' narrower.
                Using font = New System.Drawing.Font(Me.GcSpreadGrid_Meisai.FontFamily.ToString, CType(Me.GcSpreadGrid_Meisai.FontSize - 3, Single))
                Dim maxlen = 0
                For Each cell In Me.GcSpreadGrid_Meisai.Rows
                    Dim tmp = Split(cell.Cells.Item(1).Value, vbCrLf)
                    For Each s In tmp
                        maxlen = Math.Max(maxlen, System.Windows.Forms.TextRenderer.MeasureText(s, font, New System.Drawing.Size(1000, 1000), System.Windows.Forms.TextFormatFlags.NoPadding).Width)
                    Next
                Next
                If Me.GcSpreadGrid_Meisai.Columns(1).Width < maxlen Or Me.Width < maxlen Then
                    Me.GcSpreadGrid_Meisai.Columns(1).Width = maxlen
                    Me.Width = maxlen
                End If
                End Using
            End If

        End Set
    End Property
    Private _filterRule_Now As String
    ''' <summary>
    ''' This restores the default layout (540 | 5 | *, width 885). If nothing is selected, the first
    ''' item of the current source is selected; the cast assumes ItemsSource is an IEnumerable(Of
    ''' Row_Select_Base).
    ''' </summary>
    Private Sub filterRule_Now解除(value As String)
        ' Resets the toggle button's background and caption to the unfiltered state.
        Me.Button_Filter.Background = New SolidColorBrush(Colors.LightGray)
        Me.Button_Filter.Content = "絞り込む"
        ' With no view model nothing happens, not even storing the value, so filterRule_Now keeps
        ' its old value.
        If Me.ViewModel_Data IsNot Nothing Then
            If Me.ViewModel_Data.lstKaisou IsNot Nothing Then
                Me.Grid1.ColumnDefinitions(0).Width = New GridLength(540)
                Me.Grid1.ColumnDefinitions(1).Width = New GridLength(5)
                Me.Grid1.ColumnDefinitions(2).Width = New GridLength(1, GridUnitType.Star)
                Me.GridSplitter1.Width = 5
                Me.Width = 885
                _filterRule_Now = value
                ' Reselecting here goes through the SelectedItem setter, which navigates the
                ' pickers back to the row's hierarchy node.
                If Me.GcSpreadGrid_Meisai.SelectedItem Is Nothing And Me.GcSpreadGrid_Meisai.ItemsSource IsNot Nothing Then
                    Dim keylst = CType(Me.GcSpreadGrid_Meisai.ItemsSource, IEnumerable(Of Row_Select_Base))
                    SelectedItem = keylst.First
                Else
                    SelectedItem = Me.GcSpreadGrid_Meisai.SelectedItem
                    Me.絞込後の選択 = False
                End If
            Else
                _filterRule_Now = value
                ' Flat mode: the value is stored before the reload because
                ' GcSpreadGrid_Meisai_SetItemsSource reads filterRule_Now to decide whether to
                ' filter.
                Me.GridSplitter1.Width = 0
                Me.GcSpreadGrid_Meisai_SetItemsSource(Me.ViewModel_Data.lstMeisai)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Applies a keyword filter. In hierarchy mode the picker columns are collapsed and the control
    ''' narrows to 350 so only the filtered grid shows. In flat mode an empty result can fall back
    ''' to the unfiltered list.
    ''' </summary>
    Private Sub filterRule_Now実行(value As String)
        Me.Button_Filter.Visibility = Visibility.Visible
        Me.Button_Filter.Background = New SolidColorBrush(Colors.NavajoWhite)
        Me.Button_Filter.Content = "すべて表示"
        If Me.ViewModel_Data.lstKaisou IsNot Nothing Then
            Me.Grid1.ColumnDefinitions(0).Width = New GridLength(0)
            Me.Grid1.ColumnDefinitions(1).Width = New GridLength(0)
            Me.Grid1.ColumnDefinitions(2).Width = New GridLength(1, GridUnitType.Star)

            Me.GridSplitter1.Width = 0
            Me.Width = 350
            ' Must be stored before the reload below, which reads filterRule_Now to build the
            ' filtered list.
            _filterRule_Now = value
            ' The selected row is saved before the reload and put back afterwards, so the user's
            ' current row stays selected if it is among the filtered rows.
            Dim obj As Row_Select_Base = Me.GcSpreadGrid_Meisai.SelectedItem
            Me.GcSpreadGrid_Meisai_SetItemsSource(Me.ViewModel_Data.lstMeisai)
            Me.GcSpreadGrid_Meisai.SelectedItem = obj
            Me.Dispatcher.BeginInvoke(Sub()
                                          If Me.GcSpreadGrid_Meisai.ActiveRowIndex > -1 Then
                                              Me.GcSpreadGrid_Meisai.ShowRow(Me.GcSpreadGrid_Meisai.ActiveRowIndex, VerticalPosition.Nearest)
                                          End If
                                      End Sub, System.Windows.Threading.DispatcherPriority.Loaded)
        Else
            _filterRule_Now = value
            Me.GridSplitter1.Width = 0
            Me.GcSpreadGrid_Meisai_SetItemsSource(Me.ViewModel_Data.lstMeisai)
            ' When no row matches and empty results are not allowed, the filter is undone with an
            ' empty value, which reloads the full lstMeisai.
            If Me.GcSpreadGrid_Meisai.ItemsSource Is Nothing AndAlso Me.AllowFilterEmpty = False Then
                filterRule_Now解除("")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Number of rows the grid is showing, or 0 when it has no items source. It needs the source to
    ''' be a sequence of Row_Select_Base.
    ''' </summary>
    Public ReadOnly Property DispMeisai_Count As Integer

        Get
            Dim cnt As Integer
            If Me.GcSpreadGrid_Meisai.ItemsSource Is Nothing Then
                cnt = 0
            Else
                cnt = CType(Me.GcSpreadGrid_Meisai.ItemsSource, IEnumerable(Of Row_Select_Base)).Count
            End If
            Return cnt
        End Get
    End Property
    ''' <summary>
    ''' Rows the grid is showing. When the source is already a List(Of Row_Select_Base), that same
    ''' instance is returned, so changing it changes the grid's data. Any other sequence is copied
    ''' with ToList, and Nothing is returned when the grid has no source.
    ''' </summary>
    Public ReadOnly Property DispMeisais As List(Of Row_Select_Base)

        Get
            Dim lst As List(Of Row_Select_Base)
            If Me.GcSpreadGrid_Meisai.ItemsSource Is Nothing Then
                lst = Nothing
            Else
                lst = TryCast(Me.GcSpreadGrid_Meisai.ItemsSource, List(Of Row_Select_Base))
                If lst Is Nothing Then lst = CType(Me.GcSpreadGrid_Meisai.ItemsSource, IEnumerable(Of Row_Select_Base)).ToList
            End If
            Return lst
        End Get
    End Property
    ''' <summary>
    ''' When False, a filter in flat mode that matches nothing is undone automatically.
    ''' </summary>
    Friend Property AllowFilterEmpty As Boolean = False
    ''' <summary>
    ''' Loggers are read from the application's shared properties; TryCast leaves them Nothing if an
    ''' entry is missing or has another type.
    ''' </summary>
    Protected myEventlog As SKEventLog = TryCast(Application.Current.Properties("eventlog"), SKEventLog)
    Protected myFilelog As SKFileLog = TryCast(Application.Current.Properties("filelog"), SKFileLog)
    ''' <summary>
    ''' Raised with the row the user confirmed. Shadows hides any inherited member of the same name.
    ''' </summary>
    Public Shadows Event ConfirmValue(value As Object)
    Public Event 階層を元に戻す()

    Public Event 標準階層を含める_Click(value As Boolean)
    Public Event 全ての階層を表示_Click(value As Boolean)

    ''' <summary>
    ''' Raised with "明細" when the grid gets focus and "階層" when it loses it.
    ''' </summary>
    Friend Event ChangeSelected_Kaisou_Meisai(mode As String)

    Public Sub New()
        InitializeComponent()
        ' Each handler is removed before it is added so it is attached only once. The column view
        ' and the tree view share one confirm handler, so either picker loads the grid.
        Try
            RemoveHandler Me.ExColumnView_Kaisou.ConfirmValue, AddressOf ExColumnView_Kaisou_ConfirmValue
            AddHandler Me.ExColumnView_Kaisou.ConfirmValue, AddressOf ExColumnView_Kaisou_ConfirmValue
            RemoveHandler Me.ExTreeView_Kaisou.ConfirmValue, AddressOf ExColumnView_Kaisou_ConfirmValue
            AddHandler Me.ExTreeView_Kaisou.ConfirmValue, AddressOf ExColumnView_Kaisou_ConfirmValue
            RemoveHandler Me.ExColumnView_Kaisou.SSAllLoad, AddressOf SSAllLoad
            AddHandler Me.ExColumnView_Kaisou.SSAllLoad, AddressOf SSAllLoad
            RemoveHandler Me.ExColumnView_Kaisou.表示状態の保存, AddressOf 表示状態の保存
            AddHandler Me.ExColumnView_Kaisou.表示状態の保存, AddressOf 表示状態の保存

            Dim strCondition As String
            Dim sty As StyleInfo
            Dim cr = New CellRange(-1, -1, -1, -1)
            sty = New StyleInfo()
            sty.Foreground = New SolidColorBrush(Colors.Orange)

            ' The rule compares each row's column B with "Z" and paints matching rows in orange.
            ' Exceptions during this setup are ignored.
            strCondition = "$B1=""Z"""

            Me.GcSpreadGrid_Meisai.ConditionalFormat.AddFormulaRule(strCondition, sty, cr)

        Catch ex As Exception

        End Try
    End Sub
    Private Sub SSAllLoad()
        ' Hides the resize button once the column view has loaded all its lists.
        If Me.stackMode Then
            Me.ResizeButton.Visibility = Visibility.Collapsed
            If Double.IsNaN(Me.ExColumnView_Kaisou.Width) Then
                Dim ch = Me.ExColumnView_Kaisou.ActualWidth
            Else
                Dim cw = Me.ExColumnView_Kaisou.Width
            End If
        End If
    End Sub
    Private Sub Sentaku_ColumnView_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' Keeps the row header at 35; getItemsSource sets the same width again after a layout
        ' document is loaded.
        Me.GcSpreadGrid_Meisai.RowHeader.Columns(0).Width = 35
    End Sub
    Private Sub GcSpreadGrid_Meisai_Loaded(sender As Object, e As RoutedEventArgs) Handles GcSpreadGrid_Meisai.Loaded
        If Me.ViewModel_Data IsNot Nothing Then
            ' Remove-then-add keeps a single subscription, since the grid can raise Loaded more
            ' than once. A change of the date on the view model then reloads everything through
            ' getItemsSource.
            RemoveHandler Me.ViewModel_Data.歩掛年月日の変更, AddressOf 歩掛年月日の変更
            AddHandler Me.ViewModel_Data.歩掛年月日の変更, AddressOf 歩掛年月日の変更
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the view from the view model: it loads the grid layout document, asks the view
    ''' model to refill its lists, and then fills either the pickers (hierarchy mode) or the grid
    ''' (flat mode). Errors are logged, not thrown.
    ''' </summary>
    Friend Sub getItemsSource()
        Try
            Dim ecode = Encoding.GetEncoding("shift_jis")
            ' Log lines go to a file named by weekday with Sunday as day 1, so a Sunday run
            ' appends to CT1.log in Shift_JIS.
            If blnログ書出し Then System.IO.File.AppendAllText("CT" + Weekday(Today, FirstDayOfWeek.Sunday).ToString + ".log", vbTab + Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & " DocumentUri 開始 ," + Environment.NewLine, ecode)
            If String.IsNullOrEmpty(Me.ViewModel_Data.GcSpreadGrid_DocumentUri) = False Then
                Me.GcSpreadGrid_Meisai.DocumentUri = New Uri(Me.ViewModel_Data.GcSpreadGrid_DocumentUri, UriKind.RelativeOrAbsolute)
            End If
            If blnログ書出し Then System.IO.File.AppendAllText("CT" + Weekday(Today, FirstDayOfWeek.Sunday).ToString + ".log", vbTab + Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & " GcSpreadGrid_Meisai.AutoGenerateColumns = False 開始 ," + Environment.NewLine, ecode)
            ' Columns are not generated from the row type, so the grid keeps the column layout
            ' that came from the document.
            Me.GcSpreadGrid_Meisai.AutoGenerateColumns = False
            Me.GcSpreadGrid_Meisai.RowHeader.Columns(0).Width = 35
            If blnログ書出し Then System.IO.File.AppendAllText("CT" + Weekday(Today, FirstDayOfWeek.Sunday).ToString + ".log", vbTab + Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & " GcSpreadGrid_Meisai.AutoGenerateColumns = False 完了 ," + Environment.NewLine, ecode)

            ' Must run after the document is loaded and before the branch below, because it sets
            ' lstKaisou, which picks the mode.
            Me.ViewModel_Data.getItemsSource()

            If Me.ViewModel_Data.lstKaisou IsNot Nothing Then
                ' Turns the current grid row into the pending pair, so the reload that the pickers
                ' trigger selects that row again.
                If Me.GcSpreadGrid_Meisai.SelectedItem IsNot Nothing Then
                    Dim row As Row_Select_Base = Me.GcSpreadGrid_Meisai.SelectedItem
                    Me.SelectedItem_ID = row.ID
                    Me.SelectedItem_HyoujyunUser = row.Kaisou_HyoujyunUser
                End If


                ' With a search controller attached, the column view is not rebuilt here;
                ' ExColumnView_Kaisou_ConfirmValue reloads rows from the view model instead.
                If Me.Select_ViewModel_Kensaku_Controller1 Is Nothing Then
                    Me.ExColumnView_Kaisou.ItemsSource = Me.ViewModel_Data.lstKaisou
                    Me.ExColumnView_Kaisou.blnShowed = False
                    Me.ExColumnView_Kaisou.createSSList()
                End If

                Me.ExTreeView_Kaisou.ItemsSource = Me.ViewModel_Data.lstKaisou

            Else
                ' Flat mode: the picker and splitter columns are collapsed and the control narrows
                ' to 400.
                Me.Grid1.ColumnDefinitions(0).Width = New GridLength(0)
                Me.Grid1.ColumnDefinitions(1).Width = New GridLength(0)
                Me.Grid1.ColumnDefinitions(2).Width = New GridLength(1, GridUnitType.Star)
                Me.Width = 400
                Me.GcSpreadGrid_Meisai_SetItemsSource(Me.ViewModel_Data.lstMeisai)
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
        End Try

    End Sub
    ''' <summary>
    ''' Resets the repeat check and lets the column view act on mouse-up again, so the next node
    ''' pick reloads the grid even if it is the same node.
    ''' </summary>
    Public Sub ReadySsMouseLeftUpEvent()
        Me._Kaisou_SelectedID = ""
        Me.ExColumnView_Kaisou.IgnoreSsMouseLeftButtonUpEvent = False
    End Sub
    ''' <summary>
    ''' HyoujyunUserId of the last node confirmed from the pickers, used to skip a repeated confirm
    ''' of the same node.
    ''' </summary>
    Private _Kaisou_SelectedID As String = ""
    ''' <summary>
    ''' Loads the grid with the rows of the confirmed node. It returns False only for a Nothing
    ''' node; otherwise it returns True, including when the same node is confirmed twice and when an
    ''' exception is logged.
    ''' </summary>
    Private Function ExColumnView_Kaisou_ConfirmValue(value As TreeView_Model) As Boolean

        Try
            If value Is Nothing Then Return False

            If _Kaisou_SelectedID = value.HyoujyunUserId Then Return True

            If Me.Select_ViewModel_Kensaku_Controller1 IsNot Nothing Then
                ' With a search controller the row list is rebuilt from the view model before each
                ' node's rows are added.
                Me.ViewModel_Data.getItemsSource_Meisai()
            End If
            ' Lets the view model add the node's rows to lstMeisai before they are read here.
            Me.ViewModel_Data.addlstMeisai(value._ID)
            _Kaisou_SelectedID = value.HyoujyunUserId
            ' A row belongs to the node when its Kaisou_HyoujyunUser matches the node's user and
            ' its Kaisou_ParentID equals the node ID.
            Dim lst = Me.ViewModel_Data.lstMeisai.Where(Function(c) c.Kaisou_HyoujyunUser = value._HyoujyunUser And c.Kaisou_ParentID = value._ID)
            If lst.Count > 0 Then
                If Me.Select_ViewModel_Kensaku_Controller1 Is Nothing Then
                    ' When the first matching row has child rows, the grid shows those children
                    ' instead of the matches themselves.
                    If lst.First.Children IsNot Nothing AndAlso lst.First.Children.Count > 0 Then
                        Me.GcSpreadGrid_Meisai_SetItemsSource(lst.First.Children)
                    Else
                        Me.GcSpreadGrid_Meisai_SetItemsSource(lst.ToList)
                        If Me.ExColumnView_Kaisou.IsKeyboardFocusWithin Then
                            ' Auto-confirm happens only when the user is typing in the column
                            ' view, the column view has no further choices, and exactly one row
                            ' matches whose Name equals the node text. For example, a node "X"
                            ' with a single row named "X" confirms that row without a click.
                            If Me.ExColumnView_Kaisou.指定SS_Index以降の選択肢有り = False And lst.ToList.Count = 1 Then
                                If value._Text = lst.ToList(0).Name Then
                                    RaiseEvent ConfirmValue(lst.First)
                                End If

                            End If
                        End If
                    End If

                Else
                    ' Search mode keeps only search-result rows and gives them straight to the
                    ' grid. This skips GcSpreadGrid_Meisai_SetItemsSource, so no keyword filter
                    ' and no pending selection are applied.
                    Dim temp As New List(Of Row_Select_検索結果)
                    For Each row In lst
                        Dim t = TryCast(row, Row_Select_検索結果)
                        If t IsNot Nothing Then temp.Add(t)
                    Next
                    If temp.Count > 0 Then
                        Me.Select_ViewModel_Kensaku_Controller1.検索後処理(temp)
                        Me.GcSpreadGrid_Meisai.ItemsSource = temp
                        Me.GcSpreadGrid_Meisai.HorizontalScrollBarVisibility = Controls.ScrollBarVisibility.Visible
                    End If

                End If


            Else
                ' A node with no matching rows leaves the grid empty.
                Me.GcSpreadGrid_Meisai.ItemsSource = Nothing
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
        End Try

        Return True
    End Function

    ''' <summary>
    ''' When set, the view works in search mode: node picks rebuild rows from the view model, and
    ''' results go through this controller.
    ''' </summary>
    Friend Select_ViewModel_Kensaku_Controller1 As Select_ViewModel_Kensaku_Controller
    Friend FocusedControlName As String
    ''' <summary>
    ''' NaN until the first reload records the grid's original default row height, which later
    ''' reloads then reset to.
    ''' </summary>
    Private _defaultRowHeight As Double = Double.NaN

    ''' <summary>
    ''' The central grid loader. It applies the keyword filter if there is one, sets the row height
    ''' for multi-line names, reselects the pending row, and then defers column fitting and the
    ''' ConfirmValue event until the grid has laid out.
    ''' </summary>
    Private Sub GcSpreadGrid_Meisai_SetItemsSource(lstRow_Select_Base As List(Of Row_Select_Base))
        Try
            Dim blnOK As Boolean

            If Me.filterRule_Now = "" Then
                ' Clearing the source first makes the grid rebind even when the same list instance
                ' is passed again.
                Me.GcSpreadGrid_Meisai.ItemsSource = Nothing
                Me.GcSpreadGrid_Meisai.ItemsSource = lstRow_Select_Base
                Me.GcSpreadGrid_Meisai.HorizontalScrollBarVisibility = Controls.ScrollBarVisibility.Hidden
            Else
                ' The rule is a semicolon-separated list of keywords. Blank pieces are dropped but
                ' the others are not trimmed, so "A;;B " gives "A" and "B ", and a KeyWord must
                ' match exactly, including spaces.
                Dim words As String() = Me.filterRule_Now.Split(";")
                Dim lstword As New List(Of String)
                For Each word In words
                    If String.IsNullOrEmpty(word.Trim) = False Then
                        lstword.Add(word)
                    End If
                Next
                ' The filter always draws from the full lstMeisai, not from the list passed in.
                Dim lst = Me.ViewModel_Data.lstMeisai.Where(Function(c) c.KeyWord IsNot Nothing).Where(Function(c) lstword.Contains(c.KeyWord))
                If lst.Count > 0 Then
                    Dim lst2 As New List(Of Row_Select_Base)
                    For Each row In lst
                        Dim rowID = row.ID
                        ' Duplicates are removed by ID only, and the first row met for each ID is
                        ' kept.
                        Dim qqq = lst2.Where(Function(c) c.ID = rowID).FirstOrDefault
                        If qqq Is Nothing Then lst2.Add(row)
                    Next


                    Me.GcSpreadGrid_Meisai.ItemsSource = lst2
                    Me.GcSpreadGrid_Meisai.HorizontalScrollBarVisibility = Controls.ScrollBarVisibility.Hidden
                    Me.GcSpreadGrid_Meisai.Columns(0).VerticalAlignment = CellVerticalAlignment.Top
                Else
                    Me.GcSpreadGrid_Meisai.ItemsSource = Nothing
                End If
            End If
            If Me.GcSpreadGrid_Meisai.ItemsSource IsNot Nothing Then
                Dim lstTemp = TryCast(Me.GcSpreadGrid_Meisai.ItemsSource, List(Of Row_Select_Base))
                If lstTemp IsNot Nothing Then
                    ' The first call records the original height. Each call then resets to it
                    ' before checking names, so a tall height does not stay after multi-line rows
                    ' are gone.
                    If Double.IsNaN(_defaultRowHeight) Then _defaultRowHeight = Me.GcSpreadGrid_Meisai.DefaultRowHeight
                    Me.GcSpreadGrid_Meisai.DefaultRowHeight = _defaultRowHeight
                    For Each v In lstTemp
                        ' The first row whose Name has line breaks sets the height for every row
                        ' at 20 per line; for example, a 3-line name gives 60.
                        If v.Name.Split(vbCrLf).Length > 1 Then
                            Me.GcSpreadGrid_Meisai.DefaultRowHeight = 20 * v.Name.Split(vbCrLf).Length
                            Exit For
                        End If
                    Next
                End If
            End If
            ' Applies the pending pair to the reloaded data. A match is selected and scrolled into
            ' view once layout is done.
            Dim slt = Me.ViewModel_Data.lstMeisai.Where(Function(c) c.ID = Me.SelectedItem_ID And c.Kaisou_HyoujyunUser = Me.SelectedItem_HyoujyunUser)
            If slt.Count > 0 Then
                Me._SelectedItem = slt.First
                Me.GcSpreadGrid_Meisai.SelectedItem = Me._SelectedItem
                Me.Dispatcher.BeginInvoke(Sub()
                                              If Me.GcSpreadGrid_Meisai.ActiveRowIndex > -1 Then
                                                  Me.GcSpreadGrid_Meisai.ShowRow(Me.GcSpreadGrid_Meisai.ActiveRowIndex, VerticalPosition.Nearest)
                                              End If
                                          End Sub, System.Windows.Threading.DispatcherPriority.Loaded)
                blnOK = True
            Else
                Me._SelectedItem = Nothing
                blnOK = False
            End If
            ' The flag is copied now because a mouse-up can clear it before the deferred call
            ' runs, and the toggle state at reload time is what counts.
            Dim blnFilter切り替え中_Temp = blnFilter切り替え中

            ' Runs at Loaded priority, after the grid has laid out the new rows. It fits column 0
            ' and raises ConfirmValue unless the reload came from the filter button, then clears
            ' the pending pair so it is used only once.
            Me.Dispatcher.BeginInvoke(
                Sub()


                    Me.SS_SizeChanged_sub()
                    If blnOK = True And blnFilter切り替え中_Temp = False Then RaiseEvent ConfirmValue(Me._SelectedItem)
                    Me.SelectedItem_ID = -1
                    Me.SelectedItem_HyoujyunUser = ""
                End Sub, System.Windows.Threading.DispatcherPriority.Loaded)
            ' The grid is locked after every reload, including reloads that leave it empty.
            Me.GcSpreadGrid_Meisai.Locked = True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
        End Try
    End Sub


    Private Function orSearch(lstRow_Select_Base As List(Of Row_Select_Base))

        Dim retobj


        Dim searchWords As String()
        searchWords = "1 2 神奈川県".Split(" ")

        Dim tempSearch As IEnumerable(Of Row_Select_Base)
        tempSearch = lstRow_Select_Base.Select(Function(d) d)



        Dim containsmethod As System.Reflection.MethodInfo = GetType(String).GetMethod("Contains")
        Dim parameter = System.Linq.Expressions.Expression.Parameter(GetType(Row_Select_Base), "d")
        Dim searchExpression As System.Linq.Expressions.Expression = Nothing
        For Each searchWord In searchWords
            If searchWord.Length <> 0 Then
                If searchExpression Is Nothing Then
                    searchExpression = System.Linq.Expressions.Expression.Call(System.Linq.Expressions.Expression.Property(parameter, "FileName"), containsmethod, System.Linq.Expressions.Expression.Constant(searchWord))
                Else
                    searchExpression = System.Linq.Expressions.Expression.OrElse(searchExpression, _
                                                   System.Linq.Expressions.Expression.Call(System.Linq.Expressions.Expression.Property(parameter, "FileName"), containsmethod, System.Linq.Expressions.Expression.Constant(searchWord)))
                End If
            End If
        Next

        If searchWords.Length = 0 Then
            retobj = tempSearch
        End If
        Return retobj
    End Function

    ''' <summary>
    ''' Double-click confirms the grid's current row. The pending pair is cleared first so a later
    ''' reload does not replace the user's choice.
    ''' </summary>
    Friend Sub ExGcSpreadGrid1_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        Try
            Me.SelectedItem_ID = -1
            Me.SelectedItem_HyoujyunUser = ""
            Dim gc = TryCast(sender, GcSpreadGrid)

            RaiseEvent ConfirmValue(gc.SelectedItem)
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
        End Try
    End Sub
    ''' <summary>
    ''' Same as double-click, but skips the event when the sender is not a grid and ignores every
    ''' exception.
    ''' </summary>
    Friend Sub ExGcSpreadGrid1_MouseUp(sender As Object, e As MouseButtonEventArgs)

        Try
            Me.SelectedItem_ID = -1
            Me.SelectedItem_HyoujyunUser = ""
            Dim gc = TryCast(sender, GcSpreadGrid)
            If gc IsNot Nothing Then
                RaiseEvent ConfirmValue(gc.SelectedItem)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub onDragStarted(sender As Object, e As DragStartedEventArgs)
        Dim sizer = CType(sender, Thumb)
    End Sub
    ''' <summary>
    ''' A drag changes the control's size by the drag amounts. The change is dropped if either new
    ''' size would be negative; for example, width 100 with a change of -150 gives -50 and nothing
    ''' changes.
    ''' </summary>
    Private Sub onDragDelta(sender As Object, e As DragDeltaEventArgs)
        ' Change the size by the amount the user drags the mouse.
        Dim tempH As Double = Me.Height + e.VerticalChange
        Dim tempW As Double = Me.Width + e.HorizontalChange
        If tempW >= 0 AndAlso tempH >= 0 Then
            Me.Width = tempW
            Me.Height = tempH
        End If
    End Sub
    Private Sub onDragCompleted(sender As Object, e As DragCompletedEventArgs)
        Dim sizer = CType(sender, Thumb)
        ' Returns the thumb to its default cursor when the drag ends.
        sizer.Cursor = Nothing
    End Sub

    ''' <summary>
    ''' Also called by the SelectedItem setter with placeholder arguments. It shows the column view,
    ''' moves it down the node path found in the tree, and collapses the tree to zero width.
    ''' </summary>
    Private Sub MenuItem_ColumnView_Click(sender As Object, e As RoutedEventArgs)

        Me.ExColumnView_Kaisou.Visibility = Windows.Visibility.Visible
        Me.ExColumnView_Kaisou.SS_MouseDown_TOP(Me.ExTreeView_Kaisou._selectedNodeList)
        Me.ExTreeView_Kaisou.Width = 0
    End Sub
    Private Sub MenuItem_TreeView_Click(sender As Object, e As RoutedEventArgs)

        Me.ExColumnView_Kaisou.Visibility = Windows.Visibility.Collapsed
        ' NaN width lets the tree size itself to its content again.
        Me.ExTreeView_Kaisou.Width = Double.NaN
    End Sub

    ''' <summary>
    ''' Side-by-side layout: the pickers take column 0 over both rows, a 3-pixel splitter sits on
    ''' their right edge, and the grid fills column 1. Only the other layout's menu item stays
    ''' enabled.
    ''' </summary>
    Private Sub MenuItem_rightView_Click(sender As Object, e As RoutedEventArgs)
        Grid.SetColumnSpan(Me.Grid_Kaisou, 1)
        Grid.SetRowSpan(Me.Grid_Kaisou, 2)
        Me.GridSplitter1.Width = 3
        Me.GridSplitter1.Height = Double.NaN

        Grid.SetColumn(Me.GridSplitter1, 0)
        Grid.SetRow(Me.GridSplitter1, 0)
        Grid.SetColumnSpan(Me.GridSplitter1, 1)
        Grid.SetRowSpan(Me.GridSplitter1, 2)
        Me.GridSplitter1.HorizontalAlignment = HorizontalAlignment.Right
        Me.GridSplitter1.VerticalAlignment = VerticalAlignment.Stretch


        Grid.SetColumn(Me.GcSpreadGrid_Meisai, 1)
        Grid.SetRow(Me.GcSpreadGrid_Meisai, 0)
        Grid.SetColumnSpan(Me.GcSpreadGrid_Meisai, 1)
        Grid.SetRowSpan(Me.GcSpreadGrid_Meisai, 2)


        Me.MenuItem_rightView.IsEnabled = False
        Me.MenuItem_bottomView.IsEnabled = True
    End Sub
    ''' <summary>
    ''' Stacked layout: the pickers span both columns on top, a 3-pixel splitter lies along their
    ''' bottom edge, and the grid spans both columns below.
    ''' </summary>
    Private Sub MenuItem_bottomView_Click(sender As Object, e As RoutedEventArgs)
        Grid.SetColumnSpan(Me.Grid_Kaisou, 2)
        Grid.SetRowSpan(Me.Grid_Kaisou, 1)
        Me.GridSplitter1.Width = Double.NaN
        Me.GridSplitter1.Height = 3
        Grid.SetColumnSpan(Me.GridSplitter1, 2)
        Grid.SetRowSpan(Me.GridSplitter1, 1)

        Me.GridSplitter1.HorizontalAlignment = HorizontalAlignment.Stretch
        Me.GridSplitter1.VerticalAlignment = VerticalAlignment.Bottom

        Grid.SetColumn(Me.GcSpreadGrid_Meisai, 0)
        Grid.SetRow(Me.GcSpreadGrid_Meisai, 1)
        Grid.SetColumnSpan(Me.GcSpreadGrid_Meisai, 2)
        Grid.SetRowSpan(Me.GcSpreadGrid_Meisai, 1)


        Me.MenuItem_rightView.IsEnabled = True
        Me.MenuItem_bottomView.IsEnabled = False
    End Sub

    Private Sub Grid_Kaisou_MouseLeave(sender As Object, e As MouseEventArgs)
    End Sub

    Private cellBackGround As Media.Brush

    Private Sub GcSpreadGrid_Meisai_GotFocus(sender As Object, e As RoutedEventArgs)

        ' The row highlight is a blue at alpha 20 out of 255, light enough for the text to stay
        ' readable.
        Me.changeActiveRowBackground(Me.GcSpreadGrid_Meisai)
        RaiseEvent ChangeSelected_Kaisou_Meisai("明細")
    End Sub
    Private Sub GcSpreadGrid_Meisai_LostFocus(sender As Object, e As RoutedEventArgs)
        ' Clears the highlight on the active row; the background saved in cellBackGround is not
        ' restored here.
        If Me.GcSpreadGrid_Meisai.ActiveRow IsNot Nothing Then Me.GcSpreadGrid_Meisai.ActiveRow.Background = Nothing
        RaiseEvent ChangeSelected_Kaisou_Meisai("階層")
    End Sub
    Public Sub changeActiveRowBackground(SS As GcSpreadGrid)

        If SS.ActiveRow IsNot Nothing Then
            ' Keeps the row's previous background in cellBackGround before the highlight replaces
            ' it.
            Me.cellBackGround = SS.ActiveRow.Background
            SS.ActiveRow.Background = New SolidColorBrush(Color.FromArgb(20, 0, 0, 150))
        End If
    End Sub

    Private Sub GcSpreadGrid_Meisai_CellLeave(sender As Object, e As SpreadCellLeaveEventArgs)
        Dim gc = CType(sender, GcSpreadGrid)
        If gc.ActiveRow IsNot Nothing Then gc.ActiveRow.Background = Nothing
    End Sub

    ''' <summary>
    ''' Toggles between the configured rule and no filter. The flag stops the reload from raising
    ''' ConfirmValue, and a mouse-up on the grid clears it.
    ''' </summary>
    Private Sub Button_Filter_Click(sender As Object, e As RoutedEventArgs)
        Me.blnFilter切り替え中 = True
        If filterRule_Now = "" Then
            filterRule_Now = Me.filterRule
        Else
            filterRule_Now = ""
        End If

    End Sub

    ''' <summary>
    ''' Tells whether a row would be visible under the configured filter. If the filter is
    ''' configured but not applied, it is applied for the check and removed afterwards, and each
    ''' change reloads the grid and resizes the layout. Errors are rethrown as ApplicationException
    ''' carrying the full text.
    ''' </summary>
    Friend Function Exists_filterRule_Now(searchItem As Row_Select_Base) As Boolean
        Dim blnExists As Boolean = False
        Try
            Dim blnFlg As Boolean = False
            If Me.filterRule <> "" AndAlso Me.filterRule_Now = "" Then
                Me.filterRule_Now = Me.filterRule
                blnFlg = True
            End If
            If Me.DispMeisais Is Nothing Then
                blnExists = False
            Else
                ' A row counts as present when both HyoujyunUser and ID match.
                If Me.DispMeisais.ToList.Where(Function(c) c.HyoujyunUser = searchItem.HyoujyunUser And c.ID = searchItem.ID).Count > 0 Then
                    blnExists = True
                Else
                    blnExists = False
                End If
            End If

            If blnFlg = True Then
                Me.filterRule_Now = ""
            End If


            Return blnExists
        Catch ex As Exception
            Throw New ApplicationException(ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Every size change of the grid fits column 0 again; errors are logged, not thrown.
    ''' </summary>
    Private Sub GcSpreadGrid_Meisai_SizeChanged(sender As Object, e As SizeChangedEventArgs)
        Try
            SS_SizeChanged_sub()
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
        End Try
    End Sub
    Private Sub SS_SizeChanged_sub()
        Try
            If Me.ViewModel_Data.Autofit0Colmn = True Then
                ' With autofit on, column 0 takes the grid width left after the row header; for
                ' example, 400 minus 35 gives 365. A result of zero or less leaves the column
                ' unchanged.
                Dim blance = Me.GcSpreadGrid_Meisai.ActualWidth - Me.GcSpreadGrid_Meisai.RowHeader.Columns(0).Width
                If blance > 0 Then Me.GcSpreadGrid_Meisai.Columns(0).Width = blance
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
        End Try

    End Sub

    ''' <summary>
    ''' Reloads the whole view when the view model signals its date change.
    ''' </summary>
    Private Sub 歩掛年月日の変更()
        Me.getItemsSource()

    End Sub
    Private Sub GcSpreadGrid_Meisai_MouseUp(sender As Object, e As MouseButtonEventArgs)
        ' A mouse-up on the grid ends the filter-toggle state, so later reloads raise ConfirmValue
        ' again.
        blnFilter切り替え中 = False
    End Sub


    Private Function 表示状態の保存(lstTvModel As List(Of TreeView_Model))
        ' Passes the column view's node list to the view model so it can save the display state.
        Me.ViewModel_Data.表示状態の保存(lstTvModel)

    End Function

    Private Sub Button_階層選択を元に戻す_Click(sender As Object, e As RoutedEventArgs)
        ' The checkbox is cleared before the event, so handlers see it already unchecked.
        Me.CheckBox_標準階層を含める.IsChecked = False
        RaiseEvent 階層を元に戻す()

    End Sub

    Private Sub CheckBox_標準階層を含める_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent 標準階層を含める_Click(Me.CheckBox_標準階層を含める.IsChecked.Value)
    End Sub

    Private Sub CheckBox_全ての階層を表示_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent 全ての階層を表示_Click(Me.CheckBox_全ての階層を表示.IsChecked.Value)
    End Sub

    Private Sub Button_LeftColVisible_Click(sender As Object, e As RoutedEventArgs)
        ' Toggles the picker column between hidden (0) and 250 wide.
        If Me.Grid1.ColumnDefinitions(0).Width = New GridLength(0) Then
            Me.Grid1.ColumnDefinitions(0).Width = New GridLength(250)
        Else
            Me.Grid1.ColumnDefinitions(0).Width = New GridLength(0)
        End If
    End Sub

#Region " IDisposable Support "
    ' 重複する呼び出しを検出するには
    Private disposedValue As Boolean

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' オブジェクトの破棄
    ''' </summary>
    ''' <param name="disposing"></param>
    ''' <remarks>Disposeパターンによる、 オブジェクトの破棄処理</remarks>
    ''' -----------------------------------------------------------------------------
    Protected Overloads Overridable Sub Dispose(ByVal disposing As Boolean)

        ' Detaches every handler this class added and disposes the column view. disposedValue is
        ' then set, so any later call does nothing.
        If Not Me.disposedValue Then
            If disposing Then
                If Me.ExColumnView_Kaisou IsNot Nothing Then
                    RemoveHandler ExColumnView_Kaisou.ConfirmValue, AddressOf ExColumnView_Kaisou_ConfirmValue
                    RemoveHandler ExColumnView_Kaisou.SSAllLoad, AddressOf SSAllLoad
                    RemoveHandler ExColumnView_Kaisou.表示状態の保存, AddressOf 表示状態の保存

                    Me.ExColumnView_Kaisou.Dispose()
                End If
                If Me.ExTreeView_Kaisou IsNot Nothing Then
                    RemoveHandler Me.ExTreeView_Kaisou.ConfirmValue, AddressOf ExColumnView_Kaisou_ConfirmValue

                End If
                'その他のリソースを破棄します
                If Me.ViewModel_Data IsNot Nothing Then
                    RemoveHandler Me.ViewModel_Data.歩掛年月日の変更, AddressOf 歩掛年月日の変更
                End If
                If Me.GcSpreadGrid_Meisai IsNot Nothing Then
                    RemoveHandler Me.GcSpreadGrid_Meisai.LostFocus, AddressOf GcSpreadGrid_Meisai_LostFocus
                    RemoveHandler Me.GcSpreadGrid_Meisai.GotFocus, AddressOf GcSpreadGrid_Meisai_GotFocus
                    RemoveHandler Me.GcSpreadGrid_Meisai.Loaded, AddressOf GcSpreadGrid_Meisai_Loaded
                    RemoveHandler Me.GcSpreadGrid_Meisai.CellLeave, AddressOf GcSpreadGrid_Meisai_CellLeave
                End If
            End If

        End If
        Me.disposedValue = True
    End Sub

    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。上の dispose(ByVal disposing As Boolean) にクリーンアップ コードを記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)

    End Sub
#End Region

    ''' <summary>
    ''' After a sort the same row object is selected again and scrolled into view. This waits until
    ''' Loaded priority so the grid has finished reordering its rows.
    ''' </summary>
    Private Sub GcSpreadGrid_Meisai_Sorted(sender As Object, e As EventArgs)
        Try
            Dim row = TryCast(Me.GcSpreadGrid_Meisai.SelectedItem, Row_Select_Base)
            If row IsNot Nothing Then
                Me.Dispatcher.BeginInvoke(Sub()
                                              Me.GcSpreadGrid_Meisai.SelectedItem = row
                                              Me.GcSpreadGrid_Meisai.ShowRow(Me.GcSpreadGrid_Meisai.ActiveRowIndex, VerticalPosition.Nearest)
                                          End Sub, System.Windows.Threading.DispatcherPriority.Loaded)
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
        End Try
    End Sub
End Class
