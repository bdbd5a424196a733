' Defines a partial selection control and four subclasses that set it up in their constructors for
' different modes: a master screen, a standalone selection screen, a unit price table and a basic
' unit price list. Each constructor changes ribbon and grid layout on the visual tree built by the
' base constructor, and detaches some expander handlers so expanding or collapsing those panels no
' longer runs the base handlers. The two price subclasses also add their grid columns through
' AddColmn and set a window title, a category code and a priority column letter. They expose
' Dispose_Sub to detach their grid click and ConfirmValue handlers.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives

Partial Public Class Select_View_UserControl
    Inherits UserControl


    Public Delegate Sub usercontrolから閉じるEventHandler()
    Public Delegate Sub 画面閉じるEventHandler()

End Class

Public Class Select_View_UserControl_xaml_マスター
    Inherits Select_View_UserControl

    ''' <summary>
    ''' Keeps the ribbon expanded with only the Home tab visible, and hides the second row and
    ''' second column of GridRoot.
    ''' </summary>
    Public Sub New()

        Me.RibbonGroup_歩掛年月日.Visibility = Visibility.Visible
        ' A zero size hides row and column index 1 without removing them, so the other indexes
        ' stay the same.
        Me.GridRoot.RowDefinitions(1).Height = New GridLength(0)
        Me.GridRoot.ColumnDefinitions(1).Width = New GridLength(0)

        ' Detaching these handlers leaves both expanders usable but stops the base
        ' Expander1/Expander2 handlers from running on this instance.
        RemoveHandler Me.Expander_検索条件の追加.Expanded, AddressOf Me.Expander1_Expanded
        RemoveHandler Me.Expander_検索条件の追加.Collapsed, AddressOf Me.Expander1_Collapsed
        RemoveHandler Me.Expander_検索条件の絞り込み.Expanded, AddressOf Me.Expander2_Expanded
        RemoveHandler Me.Expander_検索条件の絞り込み.Collapsed, AddressOf Me.Expander2_Collapsed

        Me.HomeTab.Visibility = Visibility.Visible
        Me.RibbonTab_表示.Visibility = Visibility.Collapsed
        Me.Ribbon.IsMinimized = False

    End Sub
End Class

Public Class Select_View_UserControl_xaml_単独選択画面
    Inherits Select_View_UserControl

    Public Sub New()

        ' The whole ribbon is collapsed here, so the tab and minimize settings below have no
        ' visible effect while it stays hidden.
        Me.Ribbon.Visibility = Visibility.Collapsed
        Me.RibbonGroup_歩掛年月日.Visibility = Visibility.Visible
        Me.GridRoot.RowDefinitions(1).Height = New GridLength(0)
        Me.GridRoot.ColumnDefinitions(1).Width = New GridLength(0)

        RemoveHandler Me.Expander_検索条件の追加.Expanded, AddressOf Me.Expander1_Expanded
        RemoveHandler Me.Expander_検索条件の追加.Collapsed, AddressOf Me.Expander1_Collapsed
        RemoveHandler Me.Expander_検索条件の絞り込み.Expanded, AddressOf Me.Expander2_Expanded
        RemoveHandler Me.Expander_検索条件の絞り込み.Collapsed, AddressOf Me.Expander2_Collapsed

        Me.HomeTab.Visibility = Visibility.Visible
        Me.RibbonTab_表示.Visibility = Visibility.Collapsed
        Me.Ribbon.IsMinimized = False

    End Sub
    ''' <summary>
    ''' The empty override means any call to Expander2_Collapsed on this instance does nothing, not
    ''' just calls through the detached event.
    ''' </summary>
    Protected Overrides Sub Expander2_Collapsed(sender As Object, e As RoutedEventArgs)

    End Sub
End Class

Public Class Select_View_UserControl_xaml_単価表
    Inherits Select_View_UserControl

    Public Sub New()

        MyBase.New()

        ' If setup throws, the error is logged to the event log and the file log and shown as a
        ' message, all with id 7, and the object is still created with whatever setup was done
        ' before the failure.
        Try

            Me._WindowTitle = "単価表選択"

            Me._マスター区分 = "B"

            ' A height of zero hides the add-conditions expander, and its handlers are also
            ' detached below.
            Me.Expander_検索条件の追加.Height = 0

            RemoveHandler Me.Expander_検索条件の追加.Expanded, AddressOf Me.Expander1_Expanded
            RemoveHandler Me.Expander_検索条件の追加.Collapsed, AddressOf Me.Expander1_Collapsed

            Me.AddColmn("区分", "Kubun", 32, "")
            Me.AddColmn("ResourceName", "ResourceName", 0, "")


            Me.AddColmn("コード", "単価コード", 200, "")
            Me.AddColmn("名称_規格", "Name", 300, "")
            Me.AddColmn("単位", "単位", 50, "")

            Me.AddColmn("標準コード", "ID", 0, "")

            Me.AddColmn("階層", "階層名", 200, "")
            Me.AddColmn("ポイント", "ポイント", 50, "")

            ' Counting the columns added above as A, B, C and so on, ポイント is the eighth column, H.
            Me._優先度列アルファベット文字 = "H"

            ' A star width makes this base column take all remaining space.
            Me.Select_View_Base1.ColumnDefinition2.Width = New GridLength(1, GridUnitType.Star)

        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 7, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 7)
            Me.myMessagelog.Show(ex.Message, EventLogEntryType.Warning, 7)

        End Try

    End Sub

    Public Function Dispose_Sub() As Object

        ' A new delegate for the same method on the same instance is equal to the one that was
        ' added, so the removal still matches.
        Me.Select_View_Base1.GcSpreadGrid_Meisai.RemoveHandler(ButtonBase.ClickEvent, New RoutedEventHandler(AddressOf Me.CheckFilter))

        RemoveHandler Me.Select_View_Base1.ConfirmValue, AddressOf Me.ConfirmValue

    End Function

End Class

Public Class Select_View_UserControl_xaml_基礎単価
    Inherits Select_View_UserControl

    Public Sub New()
        MyBase.New()
        Try

            Me._WindowTitle = "基礎単価選択"

            Me._マスター区分 = "D"

            Me.AddColmn("区分", "Kubun", 32, "")
            Me.AddColmn("ResourceName", "ResourceName", 0, "")

            Me.AddColmn("種類", "単価種類", 60, "")
            Me.AddColmn("コード", "単価コード", 200, "")
            Me.AddColmn("名称_規格", "Name", 300, "")
            Me.AddColmn("物調_名称規格", "物調_名称規格", 30, "")
            Me.AddColmn("経調_名称規格", "経調_名称規格", 30, "")
            Me.AddColmn("単位", "単位", 50, "")

            Me.AddColmn("単価コード", "単価コード", 0, "")
            Me.AddColmn("標準コード", "ID", 0, "")
            ' This format adds thousands separators and up to three decimals, so 1234.5 shows as
            ' 1,234.5.
            Me.AddColmn("単価", "単価", 130, "#,###.###")
            Me.AddColmn("単価2", "単価2", 0, "#,###.###")
            Me.AddColmn("物調単価", "物調単価", 100, "#,###.###")
            Me.AddColmn("経調単価", "経調単価", 100, "#,###.###")
            Me.AddColmn("単価年月", "単価年月", 90, "")
            Me.AddColmn("単価の差", "単価の差", 0, "")
            Me.AddColmn("単価区分", "単価区分", 70, "")
            Me.AddColmn("単価地区", "単価地区", 100, "")

            Me.AddColmn("採用単価名", "採用単価名", 0, "#,###.###")
            Me.AddColmn("採用単価名2", "採用単価名2", 0, "#,###.###")
            Me.AddColmn("資料名", "資料名", 100, "#,###.###")

            Me.AddColmn("階層", "階層名", 200, "")
            Me.AddColmn("ポイント", "ポイント", 50, "")

            Me.AddColmn("取引区分", "取引区分", 0, "")

            ' Counting the columns added above from A, ポイント is the twenty-third column, W.
            Me._優先度列アルファベット文字 = "W"

            Me.Select_View_Base1.ColumnDefinition2.Width = New GridLength(1, GridUnitType.Star)

        Catch ex As Exception
            ' The same logging as the unit price table, but with id 1, so the two screens can be
            ' told apart in the logs.
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Me.myMessagelog.Show(ex.Message, EventLogEntryType.Warning, 1)

        End Try


    End Sub


    ''' <summary>
    ''' Detaches the grid click and ConfirmValue handlers so this instance stops receiving them. The
    ''' function assigns no return value, so it returns Nothing.
    ''' </summary>
    Public Function Dispose_Sub() As Object
        Me.Select_View_Base1.GcSpreadGrid_Meisai.RemoveHandler(ButtonBase.ClickEvent, New RoutedEventHandler(AddressOf Me.CheckFilter))
        RemoveHandler Me.Select_View_Base1.ConfirmValue, AddressOf Me.ConfirmValue

    End Function
End Class
