' Shows the file paths held by Select_ViewModel_Files in a SpreadGrid and lets the user point any
' entry at another file through a dialog. Both data constructors bind the grid to the view model's
' ListFilePaths. Row heights are refitted after each change and again once layout completes. OK
' and Cancel set DialogResult, and callers then read the chosen paths through FilesPath or
' GetFilePath.
Imports System.ComponentModel
Imports System.Windows
Imports GrapeCity.Windows.SpreadGrid
Imports H2.Kiniri
Imports System.IO
Imports System.Windows.Threading

Public Class Select_View_Files


    ''' <summary>
    ''' Stays Nothing when the parameterless constructor is used, in which case GetFilePath returns
    ''' an empty string.
    ''' </summary>
    Private _select_viewmodel_Files As Select_ViewModel_Files

    Public Sub New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Public Sub New(select_viewmodel_Files As Select_ViewModel_Files, strTitle As String)

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me._select_viewmodel_Files = select_viewmodel_Files
        Me.Title = strTitle
        Me.SetItemsSource(Me._select_viewmodel_Files)

    End Sub

    ''' <summary>
    ''' Builds the view model from a single string of paths. Select_ViewModel_Files parses its
    ''' format.
    ''' </summary>
    Public Sub New(strFiles As String, strTitle As String)

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me._select_viewmodel_Files = New Select_ViewModel_Files(strFiles)
        Me.Title = strTitle
        Me.SetItemsSource(Me._select_viewmodel_Files)

    End Sub

    Private Sub SetItemsSource(select_viewmodel_Files As Select_ViewModel_Files)

        GcSpreadGrid_Files.ItemsSource = select_viewmodel_Files.ListFilePaths
        GcSpreadGrid_Files.AutoFitRows()

    End Sub

    Private Sub Button_OK_Click(sender As Object, e As RoutedEventArgs) Handles Button_OK.Click

        Me.DialogResult = True
        Me.Close()

    End Sub

    Private Sub Button_Cancel_Click(sender As Object, e As RoutedEventArgs) Handles Button_Cancel.Click

        Me.DialogResult = False
        Me.Close()

    End Sub

    Private Sub Button_File_Click(sender As Object, e As RoutedEventArgs) Handles Button_File.Click

        If GcSpreadGrid_Files.SelectedItem Is Nothing Then
            System.Windows.MessageBox.Show("ファイルを選択してください。", "確認")
            Exit Sub
        End If

        Dim selectedFile As pdfFile = TryCast(GcSpreadGrid_Files.SelectedItem, pdfFile)

        Dim OFD As New System.Windows.Forms.OpenFileDialog()

        ' The extension check uses Contains, so .xls, .xlsx and .xlsm all get the Excel filter.
        ' Every other extension gets the PDF filter.
        If Path.GetExtension(selectedFile.FilePath).ToLower().Contains(".xls") Then
            OFD.Filter = "Excelファイル(*.xls;*.xlsx)|*.xls;*.xlsx"
            OFD.Title = "Excelファイルを指定してください。"
        Else
            OFD.Filter = "PDFファイル(*.pdf)|*.pdf"
            OFD.Title = "PDFファイルを指定してください。"
        End If

        OFD.Multiselect = False
        OFD.CheckFileExists = True

        Try
            ' Preselects the current file when it exists, otherwise just its folder when that
            ' folder exists. A path rejected by the Path methods resets the initial folder to
            ' empty.
            If System.IO.File.Exists(selectedFile.FilePath) Then
                OFD.InitialDirectory = System.IO.Path.GetDirectoryName(selectedFile.FilePath)
                OFD.FileName = System.IO.Path.GetFileName(selectedFile.FilePath)
            Else
                If IO.Directory.Exists(System.IO.Path.GetDirectoryName(selectedFile.FilePath)) Then
                    OFD.InitialDirectory = System.IO.Path.GetDirectoryName(selectedFile.FilePath)
                End If
            End If
        Catch ex As Exception
            OFD.InitialDirectory = ""
        End Try

        If OFD.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' Writes the chosen path into the selected row item and refreshes the list so the grid
            ' shows the change.
            selectedFile.FilePath = OFD.FileName
            Me._select_viewmodel_Files.ListFilesRefresh()
            GcSpreadGrid_Files.AutoFitRows()
        End If


    End Sub

    Public ReadOnly Property FilesPath As String
        Get
            Return _select_viewmodel_Files.GetFilePaths()
        End Get

    End Property

    Public Function GetFilePath(strBunrui As String) As String
        If _select_viewmodel_Files Is Nothing Then Return ""
        Return _select_viewmodel_Files.GetFilePaths(strBunrui)
    End Function

    Private Sub Select_View_Files_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Runs at Loaded priority so rows are fitted after the grid has finished layout.
        Me.Dispatcher.BeginInvoke(New Action(Sub()
                                                 GcSpreadGrid_Files.AutoFitRows()
                                             End Sub), DispatcherPriority.Loaded)
    End Sub

    Public Sub AddFile(strAddPath As String, strBunrui As String)

        Try
            Me._select_viewmodel_Files.AddFilePaths(strAddPath, strBunrui)
            ' Grows the grid's row count when the list has more items than rows. Any exception in
            ' AddFile is swallowed without logging.
            If Me.GcSpreadGrid_Files.RowCount < Me._select_viewmodel_Files.ListFilePaths.Count Then
                Me.GcSpreadGrid_Files.RowCount = Me._select_viewmodel_Files.ListFilePaths.Count
            End If
            GcSpreadGrid_Files.AutoFitRows()
        Catch ex As Exception

        End Try

    End Sub


End Class
