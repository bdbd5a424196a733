' Dialog where the user picks, for each construction-cost entry, whether its detail rows and its
' total rows are printed, with two fixed sample grids showing the print layouts. The caller sets
' 工事費CountMax and 工事費計出力項目Mode, then calls SetDictionary工事費別設定 so the view model builds its row
' collection. It reads the edited choices back with GetDictionary工事費別設定. Button_OK sets _OKClose
' before closing, and the Closing handler uses that flag to choose between validating the rows and
' setting DialogResult to False.
Imports System.ComponentModel
Imports System.Windows
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Data
Imports FenleTra.WPF

Public Class Innsatu_View_HiroshimaKojihiSettei
    Implements IDisposable

    ''' <summary>
    ''' Comes from the window resource when present, otherwise newly created. Dispose sets it to
    ''' Nothing, after which the mode getter falls back to _工事費出力Mode.
    ''' </summary>
    Private _vmSettei As Innsatu_ViewModel_HiroshimaKojihiSettei
    ''' <summary>
    ''' Keeps the raw value given to the mode setter, including -1, which the view model never
    ''' receives.
    ''' </summary>
    Private _工事費出力Mode As Integer
    ''' <summary>
    ''' GetDictionary工事費別設定 returns this unchanged when the view model has no row collection.
    ''' </summary>
    Private _dic工事費設定Original As Dictionary(Of String, Object)
    Private _dic工事費設定 As Dictionary(Of String, Object)
    Private _工事費CountMax As Integer

    ''' <summary>
    ''' Gives the grid two header rows and locks columns 0 to 2. Columns 3 and 4 get a two-choice
    ''' combo whose texts must match the "出力しない" comparison in the Closing handler.
    ''' </summary>
    Private Sub GcSpreadSettei初期設定()
        Try
            With Me.GcSpreadGrid_Settei
                '見出し
                .ColumnHeader.RowCount() = 2
                ' The group heading spans the two editable output columns, 3 and 4.
                .ColumnHeader(0, 3).ColumnSpan = 2
                .ColumnHeader(0, 3).Text = "明細行の出力設定"
                .Columns(0).Locked = True
                .Columns(1).Locked = True
                .Columns(2).Locked = True

                Dim cell As New ComboBoxCellType()
                With cell
                    .Items.Add("出力する")
                    .Items.Add("出力しない")
                End With
                .Columns(3).CellType = cell
                .Columns(4).CellType = cell


            End With
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Fills both sample grids with fixed 10-row captions. TypeA colours rows 7 to 9 red or blue,
    ''' while TypeB uses one fewer caption row and leaves row 9 blank.
    ''' </summary>
    Private Sub DrawSample()
        With Me.GcSpreadGrid_TypeA
            .RowCount = 10

            .Cells(0, 0).Text = "費目・工種明細など"
            CType(Me.GcSpreadGrid_TypeA.Cells(0, 0), SpreadElement).HorizontalAlignment = CellHorizontalAlignment.Center
            .SetBorder(New CellRange(0, 0, 1, 1), New BorderLine(System.Windows.Media.Colors.Black, CType(11, BorderLineStyle)), SetBorderOptions.Left Or SetBorderOptions.Top Or SetBorderOptions.Bottom Or SetBorderOptions.Right)
            .Cells(1, 0).Text = "＊＊工事原価＊＊"
            .Cells(2, 0).Text = "一般管理費率分"
            .Cells(3, 0).Text = "契約保証費"
            .Cells(4, 0).Text = "一般管理費計"
            .Cells(5, 0).Text = "＊＊工事価格＊＊"
            .Cells(6, 0).Text = "＊＊消費税相当額＊＊"
            .Cells(7, 0).Text = "＊＊工事費＊＊"
            CType(.Cells(7, 0), SpreadElement).Foreground = System.Windows.Media.Brushes.Red
            .Cells(8, 0).Text = "＊＊工事費計＊＊"
            CType(.Cells(8, 0), SpreadElement).Foreground = System.Windows.Media.Brushes.Blue
            .Cells(9, 0).Text = "＊＊契約保証費計＊＊"
            CType(.Cells(9, 0), SpreadElement).Foreground = System.Windows.Media.Brushes.Blue

        End With

        With Me.GcSpreadGrid_TypeB
            .RowCount = 10
            .Cells(0, 0).Text = "費目・工種明細など"
            CType(.Cells(0, 0), SpreadElement).HorizontalAlignment = CellHorizontalAlignment.Center
            .SetBorder(New CellRange(0, 0, 1, 1), New BorderLine(System.Windows.Media.Colors.Black, CType(11, BorderLineStyle)), SetBorderOptions.Left Or SetBorderOptions.Top Or SetBorderOptions.Bottom Or SetBorderOptions.Right)
            .Cells(1, 0).Text = "＊＊工事原価＊＊"
            .Cells(2, 0).Text = "一般管理費率分"
            .Cells(3, 0).Text = "契約保証費"
            .Cells(4, 0).Text = "一般管理費計"
            .Cells(5, 0).Text = "＊＊工事価格＊＊"
            .Cells(6, 0).Text = "＊＊消費税相当額＊＊"
            .Cells(7, 0).Text = "＊＊工事費計＊＊"
            .Cells(8, 0).Text = "＊＊契約保証費計＊＊"
            .Cells(9, 0).Text = ""
        End With
    End Sub

    ''' <summary>
    ''' The getter prefers the view model's value. The setter maps -1 to 0 for the view model, and
    ''' only 2 clears the shading of columns 3 and 4. For example, setting 1 stores 1 and passes 1
    ''' on, and the columns get the ReadOnlyCellBackGroudColor brush.
    ''' </summary>
    Public Property 工事費計出力項目Mode() As Integer
        Get
            If _vmSettei Is Nothing Then
                Return _工事費出力Mode
            Else
                Return _vmSettei.工事費出力Type
            End If
        End Get
        Set(value As Integer)
            _工事費出力Mode = value
            If _vmSettei Is Nothing = False Then
                If value = -1 Then
                    _vmSettei.工事費出力Type = 0
                Else
                    _vmSettei.工事費出力Type = value
                End If
            End If
            Select Case value
                Case 2
                    Me.GcSpreadGrid_Settei.Columns(3).Background = Nothing
                    Me.GcSpreadGrid_Settei.Columns(4).Background = Nothing
                Case Else
                    ' TryFindResource returns Nothing when the key is missing, which leaves the
                    ' columns with no background.
                    Dim d1 As System.Windows.Media.Brush = TryFindResource("ReadOnlyCellBackGroudColor")
                    Me.GcSpreadGrid_Settei.Columns(3).Background = d1
                    Me.GcSpreadGrid_Settei.Columns(4).Background = d1
            End Select
        End Set
    End Property

    Public Sub New()

        ' この呼び出しは、デザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Dim tmp As Innsatu_ViewModel_HiroshimaKojihiSettei = TryFindResource("ViewModel_HiroshimaKojihiSettei")
        If tmp Is Nothing Then
            tmp = New Innsatu_ViewModel_HiroshimaKojihiSettei()
        End If
        _vmSettei = tmp

    End Sub
    ''' <summary>
    ''' On an OK close, the first row with both outputs set to "出力しない" cancels the close and shows a
    ''' message. The active cell then moves to that row. _OKClose is reset, so a later close through
    ''' Cancel or the window frame yields DialogResult False.
    ''' </summary>
    Private Sub Innsatu_View_HiroshimaKojihiSettei_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        If _OKClose Then
            Dim rowNo As Integer
            For Each v In _vmSettei.CollectionKojihiSyuturyokuSettei
                If (v.工事費計契約保証費計明細出力 = "出力しない" AndAlso v.工事費明細出力 = "出力しない") Then
                    rowNo = v.工事費番号
                    e.Cancel = True
                    Exit For
                End If
            Next

            If e.Cancel Then
                System.Windows.MessageBox.Show(Me, "工事費、工事費計の両方が「出力しない」に設定されている工事費があります。" & vbCrLf &
                                                   "設定をご確認ください。", "確認")
                ' Treats 工事費番号 as a 1-based row position, so cost number 3 selects grid row 2,
                ' column 3.
                Me.GcSpreadGrid_Settei.ActiveCellPosition = Me.GcSpreadGrid_Settei.Cells(rowNo - 1, 3).Position
                _OKClose = False
            Else
                DialogResult = True
            End If
        Else
            DialogResult = False
        End If
    End Sub

    Private Sub Innsatu_View_HiroshimaKojihiSettei_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        GcSpreadSettei初期設定()
        DrawSample()
    End Sub

    ''' <summary>
    ''' The view model's maximum must be pushed before the collection is built, so 工事費CountMax has
    ''' to be set before this call. The mode comes from the property, meaning the view model's own
    ''' value once it exists.
    ''' </summary>
    Public Sub SetDictionary工事費別設定(qKoji As H2Classes.Model.Row_U000_U040(), dic工事費設定 As Dictionary(Of String, Object))
        Try
            _dic工事費設定Original = dic工事費設定

            _vmSettei.工事費最大数 = 工事費CountMax

            _vmSettei.CreatNewCollectionKojihiSyuturyokuSettei(工事費計出力項目Mode, qKoji, dic工事費設定)

        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Builds a new dictionary with two keys per row. "工事費計出力_n" holds 工事費明細出力 and "工事費合計出力_n"
    ''' holds 工事費計契約保証費計明細出力. For example, row number 2 yields 工事費計出力_2 and 工事費合計出力_2. When two rows
    ''' share a number, the later row's values replace the earlier ones.
    ''' </summary>
    Public Function GetDictionary工事費別設定() As Dictionary(Of String, Object)
        Try
            If _vmSettei.CollectionKojihiSyuturyokuSettei Is Nothing Then
                If _dic工事費設定Original Is Nothing Then
                    Return New Dictionary(Of String, Object)
                Else
                    Return _dic工事費設定Original
                End If
            Else
                Dim dic As New Dictionary(Of String, Object)
                For Each c In _vmSettei.CollectionKojihiSyuturyokuSettei
                    If dic.ContainsKey("工事費計出力_" & c.工事費番号) Then
                        dic("工事費計出力_" & c.工事費番号) = c.工事費明細出力
                    Else
                        dic.Add("工事費計出力_" & c.工事費番号, c.工事費明細出力)
                    End If
                    If dic.ContainsKey("工事費合計出力_" & c.工事費番号) Then
                        dic("工事費合計出力_" & c.工事費番号) = c.工事費計契約保証費計明細出力
                    Else
                        dic.Add("工事費合計出力_" & c.工事費番号, c.工事費計契約保証費計明細出力)
                    End If
                Next

                Return dic
            End If

        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Set only by the OK button. The Closing handler reads it to decide between validating the
    ''' rows and cancelling.
    ''' </summary>
    Private _OKClose As Boolean

    Public Property 工事費CountMax As Integer
        Get
            Return _工事費CountMax
        End Get
        Set(value As Integer)
            _工事費CountMax = value
        End Set
    End Property

#Region "IDisposable Support"
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If _vmSettei Is Nothing = False Then
                _vmSettei.Dispose()
                _vmSettei = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Visual Basic がこのコードを追加し、Dispose(ByVal disposing As Boolean) がアンマネージ リソースを解放するコードを含むように設計されています。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' The flag must be set before Close, because Close raises Closing synchronously.
    ''' </summary>
    Private Sub Button_OK_Click(sender As Object, e As RoutedEventArgs) Handles Button_OK.Click
        _OKClose = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closing without the flag makes the Closing handler set DialogResult to False.
    ''' </summary>
    Private Sub Button_Cancel_Click(sender As Object, e As RoutedEventArgs) Handles Button_Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Applies the same shading rule as the mode setter: checked clears the columns' background,
    ''' and unchecked applies the read-only brush. Any exception raised here is caught and ignored.
    ''' </summary>
    Private Sub RadioButton_Type混在_Checked(sender As Object, e As RoutedEventArgs) Handles RadioButton_Type混在.Checked,
        RadioButton_Type混在.Unchecked
        Try
            If Me.RadioButton_Type混在.IsChecked = True Then
                Me.GcSpreadGrid_Settei.Columns(3).Background = Nothing
                Me.GcSpreadGrid_Settei.Columns(4).Background = Nothing
            Else
                Dim cell As System.Windows.Media.Brush = TryFindResource("ReadOnlyCellBackGroudColor")
                Me.GcSpreadGrid_Settei.Columns(3).Background = cell
                Me.GcSpreadGrid_Settei.Columns(4).Background = cell
            End If

        Catch ex As Exception

        End Try
    End Sub
End Class
