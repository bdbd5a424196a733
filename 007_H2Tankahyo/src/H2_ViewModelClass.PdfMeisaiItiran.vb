' Prepares a spread grid showing the PDF detail list: the keys of the first entry in DicPdf明細一覧
' become the columns and every entry becomes one row. Only the 名称, 規格 and コード columns are visible;
' the rest are bound but given zero width. A grid whose first column already has a header is left
' untouched, so repeat calls keep the earlier contents.
Option Explicit On
Imports System.Windows
Imports System.Windows.Data
Imports GrapeCity.Windows.SpreadGrid
Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports SkClasses.WPF.Windows.SpreadGrid
Imports H2.Kiniri
Imports System.Windows.Media

Partial Public Class H2_ViewModelClass

    Public Function Pdf明細一覧_Spread準備(ByRef GcSS_00 As ExGcSpreadGrid, DicPdf明細一覧 As Dictionary(Of String, Object)) As Boolean
        Try
            ' A non-empty first header marks the grid as already prepared; this check needs at
            ' least one existing column.
            If GcSS_00.Columns(0).Header <> "" Then Return True
            Dim i As Integer = 0
            GcSS_00.Reset()
            GcSS_00.AutoGenerateColumns = False
            GcSS_00.CanUserDragFill = True 'フィルのハンドル表示
            GcSS_00.CanUserAddRows = True '行追加
            Dim nDic = New Dictionary(Of String, Object)

            ' An empty list leaves nDic empty, so no columns or rows are created and the method
            ' still returns True.
            If DicPdf明細一覧.Count > 0 Then
                nDic = DicPdf明細一覧(DicPdf明細一覧.Keys(0))
            End If
            For Each item In nDic
                GcSS_00.ColumnCount = i + 1
                Dim dtf As New BindingDataField
                Dim b As New Binding
                ' Each column binds to a property path named after its key.
                b.Path = New PropertyPath(item.Key)
                dtf.Binding = b

                GcSS_00.Columns(i).DataField = dtf
                GcSS_00.Columns(i).Name = item.Key
                GcSS_00.Columns(i).Header = item.Key

                Dim gct As New GeneralCellType
                Dim ict As New ImageCellType
                Dim tct As New TextCellType
                tct.Multiline = True
                tct.TextWrapping = TextWrapping.WrapWithOverflow
                tct.UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged
                GcSS_00.Columns(i).Focusable = False
                GcSS_00.Columns(i).Background = New SolidColorBrush(Colors.LightYellow)
                GcSS_00.Columns(i).CanUserSort = False
                GcSS_00.Columns(i).ShowSortIndicator = False
                GcSS_00.Columns(i).CanUserAutoFit = True

                GcSS_00.Columns(i).CanUserFilter = False
                GcSS_00.Columns(i).CanUserResize = True
                Dim strMei As String = item.Key
                GcSS_00.Columns(i).Header = strMei
                ' The three visible columns get a light blue background and a "発注図書の" header
                ' prefix, e.g. key コード becomes "発注図書のコード" at width 100.
                Select Case strMei
                    Case "名称"
                        GcSS_00.Columns(i).Width = 400
                        GcSS_00.Columns(i).IsVisible = True
                        GcSS_00.Columns(i).CellType = New GeneralCellType
                        GcSS_00.Columns(i).CanUserAutoFit = True
                        GcSS_00.Columns(i).Background = New SolidColorBrush(Colors.LightBlue)
                        GcSS_00.Columns(i).Header = "発注図書の" & strMei
                    Case "規格"
                        GcSS_00.Columns(i).Width = 400
                        GcSS_00.Columns(i).IsVisible = True
                        GcSS_00.Columns(i).CellType = New GeneralCellType
                        GcSS_00.Columns(i).CanUserAutoFit = True
                        GcSS_00.Columns(i).Background = New SolidColorBrush(Colors.LightBlue)
                        GcSS_00.Columns(i).Header = "発注図書の" & strMei
                    Case "コード"
                        GcSS_00.Columns(i).Width = 100
                        GcSS_00.Columns(i).IsVisible = True
                        GcSS_00.Columns(i).CellType = New GeneralCellType
                        GcSS_00.Columns(i).Header = "発注図書の" & strMei
                        GcSS_00.Columns(i).Background = New SolidColorBrush(Colors.LightBlue)
                    Case Else
                        ' Other keys keep their column at width 0, so the data stays in the grid
                        ' but is not shown.
                        GcSS_00.Columns(i).Width = 0
                End Select
                i += 1
            Next
            GcSS_00.RowCount = DicPdf明細一覧.Count
            For r = 0 To DicPdf明細一覧.Count - 1
                Dim item As New Dictionary(Of String, Object)
                If TypeOf (DicPdf明細一覧(DicPdf明細一覧.Keys(r))) Is Dictionary(Of String, Object) Then
                    item = DicPdf明細一覧(DicPdf明細一覧.Keys(r))
                    ' Cells are filled by position: column c takes the value of the entry's c-th
                    ' key, so every entry must list its keys in the same order as the first.
                    ' Non-string values leave the cell blank.
                    For c = 0 To item.Count - 1
                        If TypeOf (item(item.Keys(c))) Is String Then
                            GcSS_00.Item(r, c).Text = item(item.Keys(c))

                        End If
                    Next
                End If
            Next
            GcSS_00.DefaultRowHeight = 25
            ' Row adding is allowed only while the grid is being set up.
            GcSS_00.CanUserAddRows = False 'セル行追加
            GcSS_00.CanUserAutoFitColumns = True
            GcSS_00.FontFamily = New FontFamily("メイリオ")
            GcSS_00.FontSize = 12


            Return True
        Catch ex As Exception
            ' Failures are logged to the event and file logs, shown, and reported as False.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            MessageBox.Show(ex.Message, "Pdf明細一覧_Spread準備 に失敗しました。")
            Return False
        End Try

    End Function

End Class
