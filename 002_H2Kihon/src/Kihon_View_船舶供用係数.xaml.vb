' Shows a read-only grid of ship and crew usage coefficients from a T121 view model, built when
' the window loads. Column 0 lists ranks 1 to 9. Each key from 列Keys fills one column with its
' coefficients for those ranks. A key whose working hours are -1 becomes the ship coefficient α
' column. The other keys sit under a crew coefficient β header, with a working-hours header
' spanning adjacent keys that share the same hours and a crew-type name below.
Imports System.Windows
Imports System.Windows.Controls

Imports GrapeCity.Windows.SpreadGrid

Imports H2Classes
Imports H2Classes.ViewModel
Public Class Kihon_View_船舶供用係数

    ''' <summary>
    ''' When this is Nothing, the grid is left unbuilt.
    ''' </summary>
    Private _vmT121_船舶船員供用係数 As ViewModel_T121_船舶船員供用係数

    Public Sub New()

        ' この呼び出しは､ﾃﾞｻﾞｲﾝ ｻｰﾌｪｰｽ初期化に必要です｡
        InitializeComponent()

        ' InitializeComponent() ｺｰﾙの後で初期化を追加します｡

    End Sub
    ''' <summary>
    ''' Me.New() runs InitializeComponent before the view model is stored.
    ''' </summary>
    Public Sub New(vmT121_船舶船員供用係数 As ViewModel_T121_船舶船員供用係数)

        ' この呼び出しは､ﾃﾞｻﾞｲﾝ ｻｰﾌｪｰｽ初期化に必要です｡
        Me.New()

        ' InitializeComponent() ｺｰﾙの後で初期化を追加します｡
        _vmT121_船舶船員供用係数 = vmT121_船舶船員供用係数

    End Sub

    Private Sub GcSpreadGrid_船舶船員供用係数列設定()
        If _vmT121_船舶船員供用係数 IsNot Nothing Then
            Dim myList As List(Of String)
            Dim 就業時間 As Single
            Dim 以前就業時間 As Single
            Dim 船員種類 As Integer
            Dim 以前船員種類 As Integer
            Dim keyString As String

            Dim 追加列数 As Integer

            ' There is one column per key plus two extra. The three header rows hold the group
            ' label, the working hours and the crew type.
            GcSpreadGrid_船舶船員供用係数.ColumnCount = _vmT121_船舶船員供用係数.列Count + 2
            GcSpreadGrid_船舶船員供用係数.ColumnHeader.RowCount = 3
            GcSpreadGrid_船舶船員供用係数.ColumnHeader(1, 2).Text = "就業時間="
            GcSpreadGrid_船舶船員供用係数.ColumnHeader(1, 2).HorizontalAlignment = CellHorizontalAlignment.Left
            GcSpreadGrid_船舶船員供用係数.ColumnHeader(2, 2).Text = "分　類="
            GcSpreadGrid_船舶船員供用係数.ColumnHeader(2, 2).HorizontalAlignment = CellHorizontalAlignment.Left


            GcSpreadGrid_船舶船員供用係数.ColumnHeader(2, 0).Text = "係数ﾗﾝｸ"

            GcSpreadGrid_船舶船員供用係数.FrozenColumnCount = 1
            GcSpreadGrid_船舶船員供用係数.DefaultColumnWidth = 100
            GcSpreadGrid_船舶船員供用係数.RowHeader.AutoText = GrapeCity.Windows.SpreadGrid.HeaderAutoText.Numbers
            GcSpreadGrid_船舶船員供用係数.DefaultHeaderColumnWidth = 30

            ' The spans below assume keys with equal hours are adjacent. The -2 start value cannot
            ' equal any accepted key's hours, so the first β key always opens a new hours run.
            myList = _vmT121_船舶船員供用係数.列Keys

            以前就業時間 = -2


            Dim myStandardGeneralCellType_ReadOnly As GrapeCity.Windows.SpreadGrid.GeneralCellType
            myStandardGeneralCellType_ReadOnly = New GrapeCity.Windows.SpreadGrid.GeneralCellType() With {.IsReadOnly = True, .FormatString = "#0.00"}

            Dim myGeneralCellType_ReadOnly As GrapeCity.Windows.SpreadGrid.GeneralCellType
            myGeneralCellType_ReadOnly = New GrapeCity.Windows.SpreadGrid.GeneralCellType() With {.IsReadOnly = True}

            ' Ranks 1 to 9 go into rows 0 to 8, matching the rank index passed to Get供用係数 later.
            For i As Integer = 1 To 9 Step 1
                GcSpreadGrid_船舶船員供用係数.Cells(i - 1, 0).Value = i
            Next
            GcSpreadGrid_船舶船員供用係数.Columns(0).CellType = myGeneralCellType_ReadOnly
            GcSpreadGrid_船舶船員供用係数.Columns(0).HorizontalAlignment = CellHorizontalAlignment.Center

            For c As Integer = 1 To GcSpreadGrid_船舶船員供用係数.ColumnCount - 1 Step 1
                GcSpreadGrid_船舶船員供用係数.Columns(c).CellType = myStandardGeneralCellType_ReadOnly
                GcSpreadGrid_船舶船員供用係数.Columns(c).HorizontalAlignment = CellHorizontalAlignment.Center
            Next


            For j As Integer = 0 To myList.Count - 1 Step 1
                keyString = myList.Item(j)

                船員種類 = _vmT121_船舶船員供用係数.Get船員種類(keyString)
                就業時間 = _vmT121_船舶船員供用係数.Get就業時間(keyString)
                ' A key with crew type -1 or hours -2 is skipped, and its column stays blank.
                If 船員種類 <> -1 AndAlso 就業時間 <> -2 Then
                    If 就業時間 = -1 Then
                        追加列数 = 1

                        GcSpreadGrid_船舶船員供用係数.ColumnHeader(0, j + 追加列数).Text = "船舶係数α"
                        GcSpreadGrid_船舶船員供用係数.ColumnHeader(0, j + 追加列数).RowSpan = 3
                        GcSpreadGrid_船舶船員供用係数.ColumnHeader(0, j + 追加列数).VerticalAlignment = CellVerticalAlignment.Top
                        GcSpreadGrid_船舶船員供用係数.ColumnHeader(0, j + 追加列数).HorizontalAlignment = CellHorizontalAlignment.Left

                    Else
                        追加列数 = 2
                        ' The span is reset on each β key, so it finally reaches the last β
                        ' column. For example, a last β key at j=2 spans 3 columns, 2 to 4.
                        GcSpreadGrid_船舶船員供用係数.ColumnHeader(0, 2).Text = "船員係数β"
                        If j > 0 Then
                            GcSpreadGrid_船舶船員供用係数.ColumnHeader(0, 2).ColumnSpan = j + 1
                        End If
                        GcSpreadGrid_船舶船員供用係数.ColumnHeader(0, 2).HorizontalAlignment = CellHorizontalAlignment.Left

                        ' Equal hours extend the run's header, which starts at the index saved in
                        ' 以前船員種類. For example, a run starting at j=1 and now at j=3 spans 3
                        ' columns, starting at column 3.
                        If 以前就業時間 = 就業時間 Then
                            If j - 以前船員種類 + 1 > 1 Then
                                GcSpreadGrid_船舶船員供用係数.ColumnHeader(1, 以前船員種類 + 追加列数).ColumnSpan = j - 以前船員種類 + 1
                            End If
                        Else
                            ' Different hours start a new run, labelled with the hours to one
                            ' decimal, and its start index is recorded.
                            GcSpreadGrid_船舶船員供用係数.ColumnHeader(1, j + 追加列数).Text = (New Decimal(就業時間)).ToString("0.0")
                            GcSpreadGrid_船舶船員供用係数.ColumnHeader(1, j + 追加列数).HorizontalAlignment = CellHorizontalAlignment.Left
                            以前船員種類 = j

                        End If

                        GcSpreadGrid_船舶船員供用係数.ColumnHeader(2, j + 追加列数).Text = _vmT121_船舶船員供用係数.Get船員種類名(船員種類)

                    End If

                    Dim k As Nullable(Of Single)
                    For i As Integer = 1 To 9 Step 1

                        k = _vmT121_船舶船員供用係数.Get供用係数(i, keyString)
                        If k IsNot Nothing Then
                            GcSpreadGrid_船舶船員供用係数.Cells(i - 1, j + 追加列数).Text = $"{k:0.0.0}"
                        Else
                            ' A missing coefficient leaves the cell empty.
                            GcSpreadGrid_船舶船員供用係数.Cells(i - 1, j + 追加列数).Value = Nothing
                        End If
                    Next i
                    以前就業時間 = 就業時間


                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' The grid is built on Loaded, after the constructor has stored the view model.
    ''' </summary>
    Private Sub Kihon_View_船舶供用係数_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        GcSpreadGrid_船舶船員供用係数列設定()

    End Sub
End Class
