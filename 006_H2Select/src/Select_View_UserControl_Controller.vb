' Each class here derives from Select_View_UserControl and sets up one selection screen in its
' constructor. The screens for 損料単価, 機械運転 and 置換候補 set a window title and a master-category
' letter, add their grid columns in order, and name the column letter of ポイント as the priority
' column. Dispose_Sub detaches the handlers that the grid and ConfirmValue hold on such a screen.
' The 設計書 screen instead switches ribbon groups and the hierarchy tree on or off.
' Select_View_UserControl_Controller keeps one instance of several screens and passes a shared
' search controller to each one that is assigned.
Imports System.Windows
Imports System.Windows.Controls.Primitives

Public Class Select_View_UserControl_xaml_損料単価
    Inherits Select_View_UserControl

#Region "Public Constructors"

    Public Sub New()

        Try

            Me._WindowTitle = "損料単価選択"
            Me._マスター区分 = "H"

            ' Row 1 shrinks by the expander's current height before that height is set to zero. If
            ' a row is 120 high and the expander is 30, the row becomes 90. Swapping these two
            ' lines would subtract 0 and leave the empty space in the layout.
            Me.GridRoot.RowDefinitions(1).Height = New GridLength(Me.GridRoot.RowDefinitions(1).Height.Value - Expander_検索条件の追加.Height)
            Me.Expander_検索条件の追加.Height = 0
            ' With these handlers removed, expanding or collapsing the zero-height expander no
            ' longer runs Expander1_Expanded or Expander1_Collapsed.
            RemoveHandler Me.Expander_検索条件の追加.Expanded, AddressOf Me.Expander1_Expanded
            RemoveHandler Me.Expander_検索条件の追加.Collapsed, AddressOf Me.Expander1_Collapsed

            ' AddColmn takes a header, a data field name, a width and a number format. The field
            ' can differ from the header: コード reads ID here but 単価コード in the other screens.
            ' Several columns are given width 0.
            AddColmn("区分", "Kubun", 32, "")
            AddColmn("ResourceName", "ResourceName", 0, "")
            AddColmn("コード", "ID", 200, "")
            AddColmn("名称_規格", "Name", 300, "")
            AddColmn("単位", "単位", 50, "")
            AddColmn("単価コード", "単価コード", 150, "")
            AddColmn("単価", "単価", 100, "#,###.###")
            AddColmn("階層", "階層名", 0, "")
            AddColmn("ポイント", "ポイント", 50, "")


            Me._優先度列アルファベット文字 = "I"

            ' A star width gives this column of the base grid all the remaining space.
            Me.Select_View_Base1.ColumnDefinition2.Width = New GridLength(1, GridUnitType.Star)

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            myMessagelog.Show(ex.Message, EventLogEntryType.Warning, 1)
        End Try

    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' A new RoutedEventHandler with the same target and method matches the delegate that was
    ''' registered, so it can be removed. With no Return statement, the function yields Nothing.
    ''' </summary>
    Public Function Dispose_Sub()

        Me.Select_View_Base1.GcSpreadGrid_Meisai.RemoveHandler(ButtonBase.ClickEvent, New RoutedEventHandler(AddressOf Me.CheckFilter))
        RemoveHandler Me.Select_View_Base1.ConfirmValue, AddressOf Me.ConfirmValue

    End Function

#End Region

End Class

Public Class Select_View_UserControl_xaml_単価表_機械運転
    Inherits Select_View_UserControl

#Region "Public Constructors"

    Public Sub New()

        Try

            Me._WindowTitle = "機械運転選択"
            Me._マスター区分 = "J"

            Me.GridRoot.RowDefinitions(1).Height = New GridLength(Me.GridRoot.RowDefinitions(1).Height.Value - Expander_検索条件の追加.Height)
            Me.Expander_検索条件の追加.Height = 0
            RemoveHandler Me.Expander_検索条件の追加.Expanded, AddressOf Me.Expander1_Expanded
            RemoveHandler Me.Expander_検索条件の追加.Collapsed, AddressOf Me.Expander1_Collapsed

            AddColmn("区分", "Kubun", 32, "")
            AddColmn("ResourceName", "ResourceName", 0, "")
            AddColmn("コード", "単価コード", 200, "")
            AddColmn("名称_規格", "Name", 300, "")
            AddColmn("単位", "単位", 50, "")

            AddColmn("階層", "階層名", 0, "")
            AddColmn("ポイント", "ポイント", 50, "")
            ' Here ポイント is the seventh column added, which is why the letter is G.
            Me._優先度列アルファベット文字 = "G"

            Me.Select_View_Base1.ColumnDefinition2.Width = New GridLength(1, GridUnitType.Star)

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            myMessagelog.Show(ex.Message, EventLogEntryType.Warning, 1)
        End Try

    End Sub

#End Region

#Region "Public Methods"

    Public Function Dispose_Sub()

        Me.Select_View_Base1.GcSpreadGrid_Meisai.RemoveHandler(ButtonBase.ClickEvent, New RoutedEventHandler(AddressOf Me.CheckFilter))
        RemoveHandler Me.Select_View_Base1.ConfirmValue, AddressOf Me.ConfirmValue

    End Function

#End Region

End Class

Public Class Select_View_UserControl_xaml_置換候補
    Inherits Select_View_UserControl
#Region "Public Constructors"

    Public Sub New()

        Try

            Me._WindowTitle = "置換候補選択"
            Me._マスター区分 = "D"

            AddColmn("区分", "Kubun", 32, "")
            AddColmn("種類", "単価種類", 60, "")
            AddColmn("ResourceName", "ResourceName", 0, "")
            AddColmn("コード", "単価コード", 200, "")
            AddColmn("名称_規格", "Name", 300, "")
            AddColmn("物調_名称規格", "物調_名称規格", 30, "")
            AddColmn("経調_名称規格", "経調_名称規格", 30, "")
            AddColmn("単位", "単位", 50, "")
            AddColmn("単価コード", "単価コード", 0, "")
            AddColmn("単価", "単価", 130, "#,###.###")
            AddColmn("単価2", "単価2", 0, "#,###.###")
            AddColmn("物調単価", "物調単価", 100, "#,###.###")
            AddColmn("経調単価", "経調単価", 100, "#,###.###")
            AddColmn("単価年月", "単価年月", 90, "")
            AddColmn("単価の差", "単価の差", 0, "")
            AddColmn("単価区分", "単価区分", 70, "")
            AddColmn("単価地区", "単価地区", 100, "")
            AddColmn("採用単価名", "採用単価名", 0, "#,###.###")
            AddColmn("採用単価名2", "採用単価名2", 0, "#,###.###")
            AddColmn("資料名", "資料名", 100, "#,###.###")
            AddColmn("階層", "階層名", 200, "")
            AddColmn("ポイント", "ポイント", 50, "")
            ' ポイント is the 22nd column added, so the letter is V. 取引区分 is added after it as the
            ' 23rd column, so it does not move the letter.
            Me._優先度列アルファベット文字 = "V"
            AddColmn("取引区分", "取引区分", 0, "")

            Me.Select_View_Base1.ColumnDefinition2.Width = New GridLength(1, GridUnitType.Star)

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            myMessagelog.Show(ex.Message, EventLogEntryType.Warning, 1)
        End Try

    End Sub

#End Region

#Region "Public Methods"

    Public Function Dispose_Sub()
        Me.Select_View_Base1.GcSpreadGrid_Meisai.RemoveHandler(ButtonBase.ClickEvent, New RoutedEventHandler(AddressOf Me.CheckFilter))
        RemoveHandler Me.Select_View_Base1.ConfirmValue, AddressOf Me.ConfirmValue

    End Function

#End Region

End Class
Public Class Select_View_UserControl_xaml_設計書
    Inherits Select_View_UserControl

#Region "Public Constructors"

    ''' <summary>
    ''' There is no Try block here, so any exception in this constructor reaches whoever creates the
    ''' screen.
    ''' </summary>
    Public Sub New()

        Me.RibbonGroup_階層明細開く.Visibility = Visibility.Visible
        Me.RibbonGroup_テスト用.Visibility = Visibility.Visible

        Me.Panel_基礎単価検索.Visibility = Visibility.Collapsed

        Me.Select_View_Base1.ExTreeView_Kaisou.Visibility = Visibility.Visible
        Me.Select_View_Base1.ExTreeView_Kaisou.NodeEditMode = True
        Me.RibbonGroup_複数選択.Visibility = Visibility.Collapsed

        Me.RibbonGroup_歩掛年月日.Visibility = Visibility.Collapsed

        ' Each textEdited event from the hierarchy tree runs TreeTextEdited, and ConfirmValue is
        ' attached here rather than removed.
        AddHandler Me.Select_View_Base1.ExTreeView_Kaisou.textEdited, AddressOf TreeTextEdited
        AddHandler Me.Select_View_Base1.ConfirmValue, AddressOf Me.ConfirmValue

        Me.Select_View_Base1.ColumnDefinition2.Width = New GridLength(1, GridUnitType.Star)
    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Each tree edit calls ViewModel_Data.UpdateDB_階層. No value is assigned, so the function
    ''' returns False.
    ''' </summary>
    Private Function TreeTextEdited() As Boolean
        ViewModel_Data.UpdateDB_階層()

    End Function

#End Region

#Region "Protected Methods"

    ''' <summary>
    ''' Both overrides have empty bodies, so they return Nothing instead of an array.
    ''' </summary>
    Protected Overrides Function set階層選択初期値_Sub() As String()

    End Function

    Protected Overrides Function 標準階層を含める_Click_Sub() As String()

    End Function

#End Region

End Class

Public Class Select_View_UserControl_Controller

#Region "Public Fields"

    Public _select_View_単価表 As Select_View_UserControl_xaml_単価表
    Public _select_View_単価表_機械運転 As Select_View_UserControl_xaml_単価表_機械運転
    Public _select_View_基礎単価 As Select_View_UserControl_xaml_基礎単価
    Public _select_View_損料単価 As Select_View_UserControl_xaml_損料単価
    Public _select_View_置換候補 As Select_View_UserControl_xaml_置換候補

#End Region

#Region "Public Constructors"

    ''' <summary>
    ''' Every field stays Nothing until the caller assigns a screen instance.
    ''' </summary>
    Public Sub New()

    End Sub

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' The value reaches only the screens already assigned at the moment it is set. A screen
    ''' assigned later gets it only if the property is set again. With no getter, the value cannot
    ''' be read back here.
    ''' </summary>
    Public WriteOnly Property Select_ViewModel_Kensaku_Controller As Select_ViewModel_Kensaku_Controller
        Set(ByVal value As Select_ViewModel_Kensaku_Controller)
            If Not Me._select_View_単価表 Is Nothing Then
                Me._select_View_単価表.Select_ViewModel_Kensaku_Controller1 = value
            End If
            If Not Me._select_View_基礎単価 Is Nothing Then
                Me._select_View_基礎単価.Select_ViewModel_Kensaku_Controller1 = value
            End If
            If Not Me._select_View_損料単価 Is Nothing Then
                Me._select_View_損料単価.Select_ViewModel_Kensaku_Controller1 = value
            End If
            If Not Me._select_View_単価表_機械運転 Is Nothing Then
                Me._select_View_単価表_機械運転.Select_ViewModel_Kensaku_Controller1 = value
            End If
            If Not Me._select_View_置換候補 Is Nothing Then
                Me._select_View_置換候補.Select_ViewModel_Kensaku_Controller1 = value
            End If
        End Set
    End Property

#End Region

End Class
