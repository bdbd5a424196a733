' Shows a sample of breakdown rows laid out by hierarchy level and marks which calculation setting
' each row falls under. The constructor builds a two-row column header. On Loaded the view-model
' is taken from DataContext, subscribed to its sample-collection event, and the rows are refreshed
' once straight away. Each refresh colours rows, merges level cells and writes a setting name back
' into each row object, so the grid and the row data change together. Dispose unsubscribes from
' the stored view-model and clears DataContext.
Option Explicit On
Option Strict Off

Imports System.Windows
Imports GrapeCity.Windows.SpreadGrid


Public Class Kihon_View_KeisanSettei_UtiwakeKaiso_UC
    Implements System.IDisposable

    Private _vm_KeisanSettei As Kihon_ViewModel_KeisanSettei
    Private disposedValue As Boolean

    ''' <summary>
    ''' Walks the grid rows and the ItemsSource items in parallel by index. Rows whose item is not a
    ''' Row_CyokoMeisai_KaisoLevel are left untouched.
    ''' </summary>
    Private Sub _vm_KeisanSettei_内訳レベル明細サンプルCollectionChanged(sender As Object, e As EventArgs)

        Dim i_直工 As Integer = 0
        Dim i_その他 As Integer = 0

        If Me.GcSpreadGrid_内訳レベル明細サンプル.ItemsSource IsNot Nothing AndAlso _vm_KeisanSettei IsNot Nothing Then

            Dim list_nodes As System.Collections.IEnumerable = Me.GcSpreadGrid_内訳レベル明細サンプル.ItemsSource

            For i = 0 To Me.GcSpreadGrid_内訳レベル明細サンプル.RowCount - 1
                Dim node As Row_CyokoMeisai_KaisoLevel = TryCast(list_nodes.Cast(Of Object)().ElementAtOrDefault(i), Row_CyokoMeisai_KaisoLevel)

                If node IsNot Nothing Then

                    Dim name As String = ""

                    ' Only detail kind "A" rows get a name. The threshold is the direct-work level
                    ' or, for common temporary cost rows, the common temporary cost level. A row
                    ' above the threshold (threshold 3, row level 1) gets suffix １ and orange;
                    ' otherwise it gets ２ and light green.
                    If node.明細区分 = "A" Then
                        If Not node.Is共通仮設費 Then
                            name = "設定　直"
                            i_直工 = _vm_KeisanSettei.直工階層レベル
                        Else
                            name = "設定　間"
                            i_直工 = _vm_KeisanSettei.共通仮設費階層レベル
                        End If

                        If i_直工 > node.階層レベル Then
                            name = name & "１"
                            CType(Me.GcSpreadGrid_内訳レベル明細サンプル.Rows(i), SpreadBand).Background = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Orange)
                        Else
                            name = name & "２"
                            CType(Me.GcSpreadGrid_内訳レベル明細サンプル.Rows(i), SpreadBand).Background = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.LightGreen)
                        End If
                    Else
                        ' Rows of any other kind get an empty name and lose any colour left from
                        ' an earlier refresh.
                        name = ""
                        CType(Me.GcSpreadGrid_内訳レベル明細サンプル.Rows(i), SpreadBand).Background = Nothing
                    End If

                    i_その他 = node.階層レベル
                    ' Level columns are grid columns 1 to 6 for levels 0 to 5, so the cell at a
                    ' row's level spans to column 6. For level 2, the cell at column 3 spans 4
                    ' columns; levels of 5 or more need no merge.
                    If 5 > i_その他 Then
                        Me.GcSpreadGrid_内訳レベル明細サンプル.Cells(i, i_その他 + 1).ColumnSpan = 6 - i_その他
                    End If

                    node.計算設定名称 = name

                End If

            Next

        End If
    End Sub

    ''' <summary>
    ''' Column 0 and column 7 span both header rows, while columns 1 to 6 sit under one shared level
    ''' caption with the numbers 0 to 5 in the second row.
    ''' </summary>
    Private Sub GcSpreadGrid_内訳レベル明細サンプルColumnHeaderSet()
        With Me.GcSpreadGrid_内訳レベル明細サンプル

            .ColumnHeader.RowCount = 2
            .ColumnHeader(0, 0).RowSpan = 2
            .ColumnHeader(0, 1).Text = "レベル"
            .ColumnHeader(0, 1).ColumnSpan = 6

            For i1 = 0 To 5
                .ColumnHeader(1, i1 + 1).Text = CStr(i1)
            Next

            .ColumnHeader(0, 7).RowSpan = 2
            .ColumnHeader(0, 7).Text = "内訳" & ControlChars.CrLf & "端数処理設定"

            .CornerHeader(0, 0).RowSpan = 2

        End With
    End Sub

    Public Sub New()

        ' この呼び出しは、デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        GcSpreadGrid_内訳レベル明細サンプルColumnHeaderSet()
    End Sub

    Private Sub Kihon_View_KeisanSettei_UtiwakeKaiso_UC_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        _vm_KeisanSettei = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)
        If _vm_KeisanSettei IsNot Nothing Then
            ' Removing before adding keeps a single subscription when Loaded fires more than once.
            RemoveHandler _vm_KeisanSettei.内訳レベル明細サンプルCollectionChanged, AddressOf _vm_KeisanSettei_内訳レベル明細サンプルCollectionChanged
            AddHandler _vm_KeisanSettei.内訳レベル明細サンプルCollectionChanged, AddressOf _vm_KeisanSettei_内訳レベル明細サンプルCollectionChanged
        End If

        _vm_KeisanSettei_内訳レベル明細サンプルCollectionChanged(Me, Nothing)
    End Sub

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' The handler is removed from the same view-model instance it was added to at load
                ' time.
                If _vm_KeisanSettei IsNot Nothing Then
                    RemoveHandler _vm_KeisanSettei.内訳レベル明細サンプルCollectionChanged, AddressOf _vm_KeisanSettei_内訳レベル明細サンプルCollectionChanged
                End If
                Me.DataContext = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose
        Me.Dispose(True)
        System.GC.SuppressFinalize(Me)
    End Sub
End Class
