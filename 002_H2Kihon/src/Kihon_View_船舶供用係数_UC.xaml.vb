' Displays a read-only table of vessel and crew usage coefficients in a SpreadGrid, fed by a
' ViewModel_T121_船舶船員供用係数 given through the constructor or property. The host switches between a
' loading label and the grid with 船舶船員供用係数表示, or shows the error label with 船舶船員供用係数取得Error表示.
' GcSpreadGrid_船舶船員供用係数列設定 must run after the view model is set. It sizes the grid from the view
' model's column keys, builds a three-row header and fills nine coefficient rank rows.
Imports System.ComponentModel
Imports GrapeCity.Windows.SpreadGrid
Imports H2Classes.ViewModel

Public Class Kihon_View_船舶供用係数_UC
    Sub New()

        ' この呼び出しは、XAML Designer で必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' Stores the view model only; the grid is not built until GcSpreadGrid_船舶船員供用係数列設定 is called.
    ''' </summary>
    Sub New(vmT121_船舶船員供用係数 As ViewModel_T121_船舶船員供用係数)
        Me.New()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        _vmT121_船舶船員供用係数 = vmT121_船舶船員供用係数

    End Sub

    Private _vmT121_船舶船員供用係数 As ViewModel_T121_船舶船員供用係数
    Public Property ViewModel船舶船員供用係数() As ViewModel_T121_船舶船員供用係数
        Get
            Return _vmT121_船舶船員供用係数
        End Get
        Set(ByVal value As ViewModel_T121_船舶船員供用係数)
            _vmT121_船舶船員供用係数 = value
        End Set
    End Property

    ''' <summary>
    ''' True hides the loading label and shows the grid; False does the reverse. The error label is
    ''' not touched here.
    ''' </summary>
    Public Sub 船舶船員供用係数表示(blnVisible As Boolean)
        If (blnVisible = True) Then
            Label_船舶船員供用係数読込.Visibility = Windows.Visibility.Collapsed
            GcSpreadGrid_船舶船員供用係数.Visibility = Windows.Visibility.Visible
        Else
            Label_船舶船員供用係数読込.Visibility = Windows.Visibility.Visible
            GcSpreadGrid_船舶船員供用係数.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub

    ''' <summary>
    ''' Only the two labels change; the grid keeps whatever visibility it already had.
    ''' </summary>
    Public Sub 船舶船員供用係数取得Error表示()
        Label_船舶船員供用係数読込Error.Visibility = Windows.Visibility.Visible
        Label_船舶船員供用係数読込.Visibility = Windows.Visibility.Collapsed
    End Sub

    Public Sub GcSpreadGrid_船舶船員供用係数列設定()
        ' Does nothing when no view model has been set.
        If (Not (_vmT121_船舶船員供用係数) Is Nothing) Then
            ' Two extra columns are added. Column 0 holds the rank, and one more slot is needed
            ' because β columns are placed at key index + 2 while α uses index + 1.
            GcSpreadGrid_船舶船員供用係数.ColumnCount = _vmT121_船舶船員供用係数.列Count + 2

            Dim spreadGridAreaColumnHeader As SpreadGridArea = GcSpreadGrid_船舶船員供用係数.ColumnHeader
            spreadGridAreaColumnHeader.RowCount = 3
            If (_vmT121_船舶船員供用係数.列Count > 0) Then
                Dim spreadGridAreaColumnHeader2 As SpreadGridArea = GcSpreadGrid_船舶船員供用係数.ColumnHeader
                spreadGridAreaColumnHeader2(1, 2).Text = "就業時間="
                spreadGridAreaColumnHeader2(1, 2).HorizontalAlignment = CellHorizontalAlignment.Left
                spreadGridAreaColumnHeader2 = GcSpreadGrid_船舶船員供用係数.ColumnHeader
                spreadGridAreaColumnHeader2(2, 2).Text = "分　類="
                spreadGridAreaColumnHeader2(2, 2).HorizontalAlignment = CellHorizontalAlignment.Left
            End If
            Dim spreadGridAreaColumnHeader3 As SpreadGridArea = GcSpreadGrid_船舶船員供用係数.ColumnHeader
            spreadGridAreaColumnHeader3(2, 0).Text = "係数ﾗﾝｸ"
            GcSpreadGrid_船舶船員供用係数.FrozenColumnCount = 1
            GcSpreadGrid_船舶船員供用係数.DefaultColumnWidth = 100
            GcSpreadGrid_船舶船員供用係数.RowHeader.AutoText = HeaderAutoText.None
            GcSpreadGrid_船舶船員供用係数.DefaultHeaderColumnWidth = 30

            Dim 要素idリスト As List(Of String) = _vmT121_船舶船員供用係数.列Keys
            Dim oldColumn分類 As Single = -2.0
            Dim oldIndex As Integer = 0
            ' FindResource throws when the key is missing, so the null checks below only cover a
            ' resource that is not a SolidColorBrush.
            Dim readOnlyCellBgBrush As System.Windows.Media.SolidColorBrush = TryCast(Me.FindResource("ReadOnlyCellBackGroudColor"), System.Windows.Media.SolidColorBrush)

            Dim tcGeneralCellTypeReadOnly = New GrapeCity.Windows.SpreadGrid.GeneralCellType With {
                .IsReadOnly = True
            }
            tcGeneralCellTypeReadOnly.FormatString = "#0.00"
            Dim tcGeneralCellTypeReadOnlyLineLabel As GeneralCellType = New GeneralCellType With {
                .IsReadOnly = True
            }

            ' Rank numbers 1 to 9 go into rows 0 to 8 of column 0; the coefficient loop below uses
            ' the same row - 1 mapping.
            For row As Integer = 1 To 9 Step 1
                GcSpreadGrid_船舶船員供用係数.Cells(row - 1, 0).Value = row
            Next

            GcSpreadGrid_船舶船員供用係数.Columns(0).CellType = tcGeneralCellTypeReadOnlyLineLabel
            GcSpreadGrid_船舶船員供用係数.Columns(0).HorizontalAlignment = CellHorizontalAlignment.Center
            If (Not (readOnlyCellBgBrush) Is Nothing) Then
                GcSpreadGrid_船舶船員供用係数.Columns(0).Background = readOnlyCellBgBrush
            End If

            For columnIndex As Integer = 1 To GcSpreadGrid_船舶船員供用係数.ColumnCount - 1 Step 1
                GcSpreadGrid_船舶船員供用係数.Columns(columnIndex).CellType = tcGeneralCellTypeReadOnly
                GcSpreadGrid_船舶船員供用係数.Columns(columnIndex).HorizontalAlignment = CellHorizontalAlignment.Center
                If (Not (readOnlyCellBgBrush) Is Nothing) Then
                    GcSpreadGrid_船舶船員供用係数.Columns(columnIndex).Background = readOnlyCellBgBrush
                End If
            Next

            ' Keys are processed in view model order, and consecutive kept keys with equal 分類
            ' share one row-1 header. Example: keys α, 8.0, 8.0, 12.0 put α in column 1 and β in
            ' columns 3 to 5. The header "8.0" spans columns 3 and 4, and "12.0" sits in column 5.
            For n As Integer = 0 To 要素idリスト.Count - 1 Step 1
                Dim id As String = 要素idリスト(n)
                Dim idx船員 As Integer = _vmT121_船舶船員供用係数.Get船員種類(id)
                Dim 分類 As Single = _vmT121_船舶船員供用係数.Get就業時間(id)
                Dim indexCol As Integer = 0

                ' Keys with crew type -1 or 分類 -2.0 are skipped. Their columns stay blank and they
                ' do not update oldColumn分類. Because -2.0 never gets past this check, the initial
                ' oldColumn分類 cannot match any kept key.
                If (idx船員 <> -1 AndAlso 分類 <> -2.0) Then
                    ' 分類 -1.0 marks the vessel α column, whose header fills all three header rows.
                    If (分類 = -1.0) Then
                        indexCol = 1
                        GcSpreadGrid_船舶船員供用係数.ColumnHeader(0, n + indexCol).Text = "船舶係数α"
                        GcSpreadGrid_船舶船員供用係数.ColumnHeader(0, n + indexCol).RowSpan = 3
                        GcSpreadGrid_船舶船員供用係数.ColumnHeader(0, n + indexCol).VerticalAlignment = CellVerticalAlignment.Top
                        GcSpreadGrid_船舶船員供用係数.ColumnHeader(0, n + indexCol).HorizontalAlignment = CellHorizontalAlignment.Left
                    Else
                        indexCol = 2
                        GcSpreadGrid_船舶船員供用係数.ColumnHeader(0, 2).Text = "船員係数β"
                        ' The β title is rewritten for each β key, so its span ends as the last β
                        ' key's n + 1, covering columns 2 through n + 2.
                        If (n > 0) Then
                            GcSpreadGrid_船舶船員供用係数.ColumnHeader(0, 2).ColumnSpan = n + 1
                        End If
                        GcSpreadGrid_船舶船員供用係数.ColumnHeader(0, 2).HorizontalAlignment = CellHorizontalAlignment.Left

                        ' When 分類 matches the previous kept key, the header started at oldIndex is
                        ' widened to reach n. Otherwise a new header starts at n.
                        If (oldColumn分類 = 分類) Then
                            Dim c見出し = n - oldIndex + 1
                            If (c見出し > 1) Then
                                GcSpreadGrid_船舶船員供用係数.ColumnHeader(1, oldIndex + indexCol).ColumnSpan = c見出し
                            End If
                        Else
                            GcSpreadGrid_船舶船員供用係数.ColumnHeader(1, n + indexCol).Text = CDec(分類).ToString("0.0")
                            GcSpreadGrid_船舶船員供用係数.ColumnHeader(1, n + indexCol).HorizontalAlignment = CellHorizontalAlignment.Left
                            oldIndex = n
                        End If
                        GcSpreadGrid_船舶船員供用係数.ColumnHeader(2, n + indexCol).Text = _vmT121_船舶船員供用係数.Get船員種類名(idx船員)
                    End If
                    Dim v As Nullable(Of Single)
                    For row As Integer = 1 To 9 Step 1
                        ' A null coefficient clears the cell instead of writing text.
                        v = _vmT121_船舶船員供用係数.Get供用係数(row, id)
                        If (v IsNot Nothing) Then
                            GcSpreadGrid_船舶船員供用係数.Cells(row - 1, n + indexCol).Text = String.Format("{0:0.0.0}", v)
                        Else
                            GcSpreadGrid_船舶船員供用係数.Cells(row - 1, n + indexCol).Value = Nothing
                        End If
                    Next
                    oldColumn分類 = 分類
                End If
            Next
        End If
    End Sub
End Class
