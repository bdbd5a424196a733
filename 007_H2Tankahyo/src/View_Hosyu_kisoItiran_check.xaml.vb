' Lets the user load a previous and a current tab-separated search-result file and compare them
' side by side in this WPF window. Each file is read as text and grouped by 検索結果_読込 into 検索結果Class
' rows, each holding its 明細 detail lines. The two lists are kept in private fields, bound to the
' upper grids, and handed to the view model's comparison, after which both grids are rebound.
' Selecting a row in either grid shows its details and selects the row with the same 一覧定義名 and
' 発注者階層 in the other grid.
Imports System.Windows
Imports SkClasses
Imports H2Classes.ViewModel
Imports H2Classes.Model
Imports SkClasses.Common
Imports H2Classes
Imports System.Windows.Controls.Primitives

Public Class View_Hosyu_kisoItiran_check
  Implements IDisposable


#Region "定義"

  Public Property lstKensakuTaisyoMeisai_今回結果 As New List(Of KensakuTaisyoMeisai_Model)
  Public Property lstKensakuTaisyoMeisai_前回結果 As New List(Of KensakuTaisyoMeisai_Model)

  ''' <summary>
  ''' Must hold the key "検索結果パス" before either load button is clicked; a missing key throws inside
  ''' the handler's Try and only the error message appears.
  ''' </summary>
  Public Property dic設定 As New Dictionary(Of String, Object)

  ''' <summary>
  ''' Filled by the load buttons and passed by reference to the comparison; stays Nothing until a
  ''' file is loaded, or if parsing fails.
  ''' </summary>
  Private _lst今回検索結果Class As List(Of 検索結果Class)
  Private _lst前回検索結果Class As List(Of 検索結果Class)
#End Region


  Private Sub View_Hosyu_kisoItiran_check_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

  End Sub


#Region "実行ボタン"

  Private Sub Button_前回結果_Click(sender As Object, e As RoutedEventArgs)

    Try

      Dim viewmodel = New H2_ViewModelClass
      ' Only the first path returned by the file dialog helper is used.
      TextBox_前回結果.Text = viewmodel.File選択(dic設定.Item("検索結果パス"), "", False)(0)
      Dim st_file = New Common.SkFile.SkFile()
      Dim strMOjiretu As String = ""
      st_file.Textfile_Input(TextBox_前回結果.Text, strMOjiretu)
      _lst前回検索結果Class = 検索結果_読込(strMOjiretu)
      'dataオブジェクトをDataGridに設定
      ExDataGrid_前回結果.ItemsSource = (_lst前回検索結果Class)

    Catch ex As Exception
      MessageBox.Show("Button_今回結果_Click に失敗しました")
    End Try

  End Sub

  Private Sub Button_今回結果_Click(sender As Object, e As RoutedEventArgs)

    Try

      Dim viewmodel = New H2_ViewModelClass
      TextBox_今回結果.Text = viewmodel.File選択(dic設定.Item("検索結果パス"), "", False)(0)
      Dim st_file = New Common.SkFile.SkFile()
      Dim strMOjiretu As String = ""
      st_file.Textfile_Input(TextBox_今回結果.Text, strMOjiretu)
      _lst今回検索結果Class = 検索結果_読込(strMOjiretu)
      'dataオブジェクトをDataGridに設定
      ExDataGrid_今回結果.ItemsSource = (_lst今回検索結果Class)

    Catch ex As Exception
      MessageBox.Show("Button_今回結果_Click に失敗しました")
    End Try

  End Sub

  ''' <summary>
  ''' Splits the text on CRLF and keeps only lines with at least 12 tab fields whose first field
  ''' does not contain "Version", which drops the header row. Lines whose first six fields are equal
  ''' share one group: two lines differing only in field 6 onward give one row with two 明細 entries.
  ''' Returns Nothing after showing a message on any exception.
  ''' </summary>
  Public Function 検索結果_読込(strMOjiretu As String) As List(Of 検索結果Class)

    Try
      Dim lst検索結果Class As New List(Of 検索結果Class)
      Dim dicKey As New Dictionary(Of String, Object)
      Dim 読込_dic検索外の設定 As New Dictionary(Of String, Object)
      Dim intAcount As Integer = 0

      For Each lineMojiretu In Split(strMOjiretu, vbCrLf)


        Dim lst検索結果データ = Split(lineMojiretu, vbTab)
        If (lst検索結果データ.Count >= 12) AndAlso (Split(lineMojiretu, vbTab)(0).Contains("Version") = False) Then
          ' The grouping key joins fields 0 to 5 with tabs, the same order used to rebuild
          ' keyNameA below.
          Dim keyName = lst検索結果データ(0) & vbTab & lst検索結果データ(1) & vbTab & lst検索結果データ(2) & vbTab & lst検索結果データ(3) & vbTab & lst検索結果データ(4) & vbTab & lst検索結果データ(5)
          Dim obj検索結果明細Class = New 検索結果Class_明細
          obj検索結果明細Class.orgコード = lst検索結果データ(6)
          obj検索結果明細Class.発注者コード = lst検索結果データ(7)
          obj検索結果明細Class.名称 = lst検索結果データ(8)
          obj検索結果明細Class.規格 = lst検索結果データ(9)
          obj検索結果明細Class.単位 = lst検索結果データ(10)
          obj検索結果明細Class.検索対象文字列 = lst検索結果データ(11)

          '既出の場合読込済_明細にObjectを追加
          Dim fg既出 = False
          ' Each parsed line scans every group built so far, so grouping follows file order, not
          ' sorting.
          For Each obj検索結果Class In lst検索結果Class
            Dim keyNameA = obj検索結果Class.Version & vbTab & obj検索結果Class.エンジン & vbTab & obj検索結果Class.更新 & vbTab & obj検索結果Class.更新日 & vbTab & obj検索結果Class.一覧定義名 & vbTab & obj検索結果Class.発注者階層
            If keyName = keyNameA Then
              obj検索結果Class.明細.Add(obj検索結果明細Class)
              fg既出 = True
              Exit For
            End If
          Next

          If fg既出 = False Then

            ' Index is 1-based and numbers groups in order of first appearance.
            intAcount += 1
            Dim 検索結果 As New 検索結果Class
            検索結果.Index = intAcount
            検索結果.Version = lst検索結果データ(0)
            検索結果.エンジン = lst検索結果データ(1)
            検索結果.更新 = lst検索結果データ(2)
            検索結果.更新日 = lst検索結果データ(3)
            検索結果.一覧定義名 = lst検索結果データ(4)
            検索結果.発注者階層 = lst検索結果データ(5)
            検索結果.チェック = False
            検索結果.明細 = New List(Of 検索結果Class_明細)
            検索結果.明細.Add(obj検索結果明細Class)
            lst検索結果Class.Add(検索結果)
          End If

        Else

        End If
      Next

      Return lst検索結果Class
    Catch ex As Exception
      MessageBox.Show("検索結果_読込 に失敗しました")
      Return Nothing
    End Try
  End Function

  Private Sub ExDataGrid_前回結果_SelectedCellsChanged(sender As Object, e As System.Windows.Controls.SelectedCellsChangedEventArgs)

    ' DataGridを取得するキャストする
    Dim dg As System.Windows.Controls.DataGrid = TryCast(sender, System.Windows.Controls.DataGrid)

    If dg.CurrentItem Is Nothing Then
      Exit Sub
    End If

    ' CurrentItem is typed Object, so 明細 and the fields below are resolved by late binding at run
    ' time.
    ExDataGrid_前回結果_明細.ItemsSource = dg.CurrentItem.明細

    For Each obj検索結果Class As Object In ExDataGrid_今回結果.Items
      ' Rows are paired on only two of the six key fields, and the first match wins; And evaluates
      ' both comparisons.
      If obj検索結果Class.一覧定義名 = dg.CurrentItem.一覧定義名 And obj検索結果Class.発注者階層 = dg.CurrentItem.発注者階層 Then
        ExDataGrid_今回結果.ScrollIntoView(obj検索結果Class)
        ExDataGrid_今回結果.Focus()
        ExDataGrid_今回結果.SelectedItem = obj検索結果Class
        ExDataGrid_今回結果_明細.ItemsSource = obj検索結果Class.明細
        Exit For
      End If
    Next

    ' Focus returns to the clicked grid, because selecting in the other grid moved it there.
    ExDataGrid_前回結果.Focus()
    Exit Sub

  End Sub
  Private Sub ExDataGrid_今回結果_SelectedCellsChanged(sender As Object, e As System.Windows.Controls.SelectedCellsChangedEventArgs)

    ' DataGridを取得するキャストする
    Dim dg As System.Windows.Controls.DataGrid = TryCast(sender, System.Windows.Controls.DataGrid)

    If dg.CurrentItem Is Nothing Then
      Exit Sub
    End If

    ExDataGrid_今回結果_明細.ItemsSource = dg.CurrentItem.明細

    For Each obj検索結果Class As Object In ExDataGrid_前回結果.Items
      If obj検索結果Class.一覧定義名 = dg.CurrentItem.一覧定義名 And obj検索結果Class.発注者階層 = dg.CurrentItem.発注者階層 Then
        ExDataGrid_前回結果.ScrollIntoView(obj検索結果Class)
        ExDataGrid_前回結果.Focus()
        ExDataGrid_前回結果.SelectedItem = obj検索結果Class
        ExDataGrid_前回結果_明細.ItemsSource = obj検索結果Class.明細
        Exit For
      End If
    Next

    ExDataGrid_今回結果.Focus()
    Exit Sub

  End Sub

  Private Sub Button_比較チェック_Click(sender As Object, e As RoutedEventArgs)
    Dim viewmodel = New ViewModel_Hosyu_kisoItiran_check

    ' Setting ItemsSource to Nothing and then back to the same lists afterwards makes both grids
    ' rebuild their rows, so changes made to the items here are displayed.
    viewmodel.検索結果比較チェック(_lst今回検索結果Class, _lst前回検索結果Class)

    ' 再表示
    ExDataGrid_今回結果.ItemsSource = Nothing
    ExDataGrid_前回結果.ItemsSource = Nothing
    ExDataGrid_今回結果.ItemsSource = (_lst今回検索結果Class)
    ExDataGrid_前回結果.ItemsSource = (_lst前回検索結果Class)

  End Sub

#End Region

#Region "終了ボタン"

  Private Sub Button_終了_Click(sender As Object, e As RoutedEventArgs)

    Me.Close()

  End Sub

#End Region

#Region "IDisposable Support"

  ''' <summary>
  ''' Set by Dispose(Boolean); no resources are released in either branch.
  ''' </summary>
  Private disposedValue As Boolean ' 重複する呼び出しを検出するには

  ' IDisposable
  Protected Overridable Sub Dispose(disposing As Boolean)
    If Not Me.disposedValue Then


    End If
    Me.disposedValue = True
  End Sub


  Public Sub Dispose() Implements IDisposable.Dispose
    ' このコードを変更しないでください。クリーンアップ コードを上の Dispose (ByVal disposing As Boolean) に記述します。
    Dispose(True)
    ' Tells the garbage collector not to run a finalizer for this window after explicit disposal.
    GC.SuppressFinalize(Me)
  End Sub
#End Region

End Class
