' A WPF window edits the subcontractor rows (下請負人情報) of an H2_HiroshimaUtiwake, which is set as
' the grid's DataContext. The OK and Cancel buttons only set a flag and call Close, so the Closing
' handler decides what happens to the data. On Cancel it rolls back changes. Otherwise it commits
' pending edits, validates every cell, and then either saves or asks the user first. KoshinCheck
' detects changes by comparing the current data string with the stored one, and a custom validator
' keeps company names required and unique.
Imports System.Windows
Imports GrapeCity.Windows.SpreadGrid
Imports System.ComponentModel
Imports SkClasses.WPF.Windows.SpreadGrid

Public Class H2_Insatu_Hiroshima_Company

#Region "コピー貼り付け"
    Private _copyItem As List(Of Row_下請負人情報)
    '下請負人情報コピー
    Private Sub GcSpreadGrid_SitaukeCompanyInfo_copyRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' The list is created on the first copy, and each later copy replaces its contents instead
        ' of appending to them.
        If _copyItem Is Nothing Then
            _copyItem = New List(Of Row_下請負人情報)
        End If
        _copyItem.Clear()
        For Each ri As Row_下請負人情報 In GcSpreadGrid_SitaukeCompanyInfo.SelectedItems
            _copyItem.Add(ri)
        Next
        ' Paste is enabled only after something has been copied.
        GcSpreadGrid_SitaukeCompanyInfo.pasteRowMenuItem.IsEnabled = True
    End Sub
    '下請負人情報貼り付け（挿入モード）
    Private Sub GcSpreadGrid_SitaukeCompanyInfo_pasteRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' If nothing was ever copied, paste does nothing.
        If _copyItem IsNot Nothing Then
            For Each ri As Row_下請負人情報 In _copyItem
                Dim o As New Row_下請負人情報
                o.会社名 = ri.会社名
                o.建設業許可番号 = ri.建設業許可番号
            Next
        End If
    End Sub
#End Region

#Region " Closing "
    Private Sub H2_Insatu_Hiroshima_Company_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        ' Without an H2_HiroshimaUtiwake, for example when the parameterless constructor was used,
        ' the window closes without touching any data.
        Dim dc As H2_HiroshimaUtiwake = TryCast(GcSpreadGrid_SitaukeCompanyInfo.DataContext, H2_HiroshimaUtiwake)
        If dc Is Nothing Then
            Exit Sub
        End If


        ' Only the Cancel button sets _Cancel. Closing from the title bar leaves both flags False
        ' and falls into the prompting branch below.
        If _Cancel Then

            'Cancelなのに更新データはありますか？
            If KoshinCheck() Then
                ' Rolls back only when KoshinCheck reports that something changed.
                dc.下請負人情報CollectionRollBack()
            End If

        Else
            ' Commits the cell being edited into its bound row, so that ValidateAll and
            ' KoshinCheck see the last keystrokes.
            GcSpreadGrid_SitaukeCompanyInfo.CommitCellEdit(True)
            Dim vx = GcSpreadGrid_SitaukeCompanyInfo.ValidateAll()
            If vx Is Nothing = False AndAlso vx.Count <> 0 Then
                ' Only the first error is shown. The active cell moves to it and the close is
                ' cancelled.
                MessageBox.Show("下請負人に不正な入力があります。" & vbCrLf & vx(0).ErrorContent)
                GcSpreadGrid_SitaukeCompanyInfo.ActiveCellPosition = New CellPosition(vx(0).RowIndex, vx(0).ColumnIndex)
                e.Cancel = True

                ' Clearing _OK means a later close that does not come through OK will prompt
                ' instead of saving silently.
                If _OK Then
                    _OK = False
                End If
                Exit Sub
            End If

            If KoshinCheck() Then
                If _OK Then
                    ' Overwriting the stored string with the current snapshot makes any later
                    ' KoshinCheck return False. The State flag marks that the data was updated.
                    dc.下請負人情報 = dc.Get下請負人情報Data()
                    dc.下請負人情報更新State = True
                Else

                    ' This is reached when the window is closed by neither button and there are
                    ' unsaved edits.
                    If MessageBox.Show("下請負人のデータが編集されています。更新しますか？" & vbCrLf &
                                   "　「はい」　⇒　更新して閉じる。" & vbCrLf &
                                   "　「いいえ」　⇒　更新しないで閉じる。", "確認", MessageBoxButton.YesNo) = MessageBoxResult.Yes Then

                        dc.下請負人情報 = dc.Get下請負人情報Data()
                        dc.下請負人情報更新State = True
                    Else

                        dc.下請負人情報CollectionRollBack()

                    End If
                End If
            End If
        End If

    End Sub
#End Region

#Region " Loaded "
    Private Sub H2_Insatu_Hiroshima_Company_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        GcSpreadGrid_SitaukeCompanyInfo.blnContextMenu_RowsHeader_RightButtonDown = True
        GcSpreadGrid_SitaukeCompanyInfo.copyRowMenuItem.Visibility = Windows.Visibility.Collapsed
        GcSpreadGrid_SitaukeCompanyInfo.removeRowMenuItem.Visibility = Windows.Visibility.Visible
        GcSpreadGrid_SitaukeCompanyInfo.pasteRowMenuItem.Visibility = Windows.Visibility.Collapsed
        ' Removing the handler before adding it keeps exactly one subscription even if Loaded runs
        ' more than once.
        RemoveHandler GcSpreadGrid_SitaukeCompanyInfo.copyRowMenuItem.Click, AddressOf GcSpreadGrid_SitaukeCompanyInfo_copyRowMenuItem_Click
        AddHandler GcSpreadGrid_SitaukeCompanyInfo.copyRowMenuItem.Click, AddressOf GcSpreadGrid_SitaukeCompanyInfo_copyRowMenuItem_Click
        RemoveHandler GcSpreadGrid_SitaukeCompanyInfo.pasteRowMenuItem.Click, AddressOf GcSpreadGrid_SitaukeCompanyInfo_pasteRowMenuItem_Click
        AddHandler GcSpreadGrid_SitaukeCompanyInfo.pasteRowMenuItem.Click, AddressOf GcSpreadGrid_SitaukeCompanyInfo_pasteRowMenuItem_Click

        Dim _valUninputRow As New Validator_下請負人会社名(GcSpreadGrid_SitaukeCompanyInfo, "会社名が重複しています。")
        ' Column 0 holds the company name, so the required and duplicate checks apply there.
        GcSpreadGrid_SitaukeCompanyInfo.Columns(0).CellValidator = _valUninputRow

    End Sub
#End Region

    ''' <summary>
    ''' Set by the buttons and read only in the Closing handler.
    ''' </summary>
    Private _OK As Boolean
    Private _Cancel As Boolean


    Sub New()

        ' この呼び出しは、デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Sub New(hiroshima As H2_HiroshimaUtiwake)

        ' Chaining to the parameterless constructor runs InitializeComponent before the grid is
        ' used.
        Me.New()

        GcSpreadGrid_SitaukeCompanyInfo.DataContext = hiroshima

        '行追加用
        GcSpreadGrid_SitaukeCompanyInfo.RowDragMode = DragMode.Both

    End Sub

    Private Sub Button_OK_Click(sender As Object, e As RoutedEventArgs)
        _OK = True

        Close()
    End Sub

    Private Sub Button_Cancel_Click(sender As Object, e As RoutedEventArgs)
        _Cancel = True

        Close()
    End Sub

#Region " 更新チェックメソッド "
    ''' <summary>
    ''' データ更新確認・・更新があればTRUE／更新がなければFALSEを返す
    ''' </summary>
    Private Function KoshinCheck() As Boolean

        Dim utiwake As H2_HiroshimaUtiwake = TryCast(GcSpreadGrid_SitaukeCompanyInfo.DataContext, H2_HiroshimaUtiwake)
        Dim BeforeData As String = ""
        Dim AfterData As String = ""

        Try
            If utiwake Is Nothing Then
                Return False
            End If

            ' This is the current snapshot, and AfterData is the value saved last. For example, an
            ' edit makes the two strings differ, so the result is True.
            BeforeData = utiwake.Get下請負人情報Data()
            AfterData = utiwake.下請負人情報

            If String.Equals(BeforeData, AfterData) = False Then
                '更新データあり
                Return True
            Else
                '更新データなし
                Return False
            End If

        Catch ex As Exception
            ' Rethrows without changing the exception, so callers see the original error.
            Throw

        End Try
    End Function
#End Region

    ''' <summary>
    ''' 行ドラッグして移動
    ''' </summary>
    Private Sub GcSpreadGrid_SitaukeCompanyInfo_RowCollectionChanged(sender As Object, e As SpreadCollectionChangedEventArgs) Handles GcSpreadGrid_SitaukeCompanyInfo.RowCollectionChanged
        'インサイト行ドラッグ移動対応


        Dim Info As H2_HiroshimaUtiwake = TryCast(GcSpreadGrid_SitaukeCompanyInfo.DataContext, H2_HiroshimaUtiwake)

        ' Only Move changes the data. Add, Remove and Replace fall through with no action.
        Select Case e.Action
            Case CollectionChangedAction.Remove

            Case CollectionChangedAction.Add

            Case CollectionChangedAction.Replace

            Case CollectionChangedAction.Move

                ' Mirrors a row drag in the bound collection. Dragging row 3 to position 1 calls
                ' Move(3, 1).
                Info.下請負人情報Collection.Move(e.OldStartingIndex, e.NewStartingIndex)

        End Select
    End Sub

End Class


Public Class Validator_下請負人会社名
    Inherits CellValidator
    Private _message As String
    Private _spread As GcSpreadGrid
    Private _columnIndex As Integer


    Public Sub New(spread As GcSpreadGrid, message As String)
        _spread = spread
        _message = message
        ' With IgnoreBlank False, blank cells still reach IsValid, which makes the required check
        ' below possible.
        IgnoreBlank = False
    End Sub

    Public Overrides Function IsValid(evaluator As ICalcEvaluator, rowIndex As Integer, columnIndex As Integer, actualValue As IActualValue) As Boolean
        Dim retIsValid As Boolean

        Dim value As Object = actualValue.GetValue()

        ' A blank cell is accepted on an unbound row or on the last row. With 5 rows, a blank at
        ' index 4 passes, while a blank at index 2 fails with 必須項目です.
        If value Is Nothing OrElse value = "" Then
            If Not _spread.Rows(rowIndex).IsBound Then
                retIsValid = True
            ElseIf rowIndex = _spread.Rows.Count - 1 Then
                retIsValid = True
            Else
                ErrorMessage = "必須項目です。"
                retIsValid = False
            End If
            Return retIsValid
        End If


        '' 入力をチェック
        For check_row As Integer = 0 To _spread.RowCount - 1
            ' Compares the value with the same column in every other row using Object.Equals. If
            ' row 1 already holds the same name, editing row 3 to that name returns False with the
            ' duplicate message.
            If check_row <> rowIndex Then
                Dim cellValue4 = _spread.GetCellValue(check_row, columnIndex)
                If Object.Equals(cellValue4, value) Then
                    ErrorMessage = _message
                    Return False
                End If
            End If
        Next

        Return True

    End Function

End Class
