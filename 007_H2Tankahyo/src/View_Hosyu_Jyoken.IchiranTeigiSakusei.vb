' Event handlers of View_Hosyu_Jyoken that build a list definition. A comma-separated cell of
' GcSpreadGrid_CsvPlus holds entries of the form key=title[:]definition, and the combo box picks
' one key and shows its title and definition. Checked rows of ExDataGrid_検索結果 become rows of
' GcSpreadGrid_コード_一覧定義, and cell edits there fill in code details from 検索. After a checkbox
' click, an auto build, the end of a row edit or a row deletion, 一覧定義_SS更新 is called with the
' combo text, the grid and both text boxes. In the try blocks, errors are written as warnings to
' both the event log and the file log and are not rethrown.
Option Explicit On

Imports H2.Tankahyo
Imports System.Windows
Imports System.Windows.Controls
Imports GrapeCity.Windows.SpreadGrid
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common.SkLog
Imports SkClasses.WPF.Windows.Controls
Imports SkClasses.WPF.Windows.SpreadGrid


    Partial Public Class View_Hosyu_Jyoken
        Inherits System.Windows.Window
        Implements IDisposable

        'ComboBox_spKubunを変更した後
        Private Sub ComboBox_spKubun_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
            Try
                ' With nothing selected the handler ends; otherwise the selected item's Name is
                ' the key to look for.
                If IsNothing(TryCast(sender, ComboBox).SelectedItem) Then Exit Sub
                Dim sp区分 As String = CStr(TryCast(sender, ComboBox).SelectedItem.Name)
                ' Entries are separated by commas, each as key=title[:]definition. For example,
                ' with 'A=T1[:]x:y,B=T2[:]z' and key B, the title box gets T2 and the definition
                ' box gets z.
                If Not GcSpreadGrid_CsvPlus.ActiveCell.Value Is Nothing Then
                    Dim str一覧定義全体 As String = CStr(GcSpreadGrid_CsvPlus.ActiveCell.Value)
                    Dim astr一覧定義 As String() = Split(CStr(GcSpreadGrid_CsvPlus.ActiveCell.Value), ",")
                    ' The old-definition box is cleared first, so if no entry matches, it stays
                    ' empty while the title box keeps its previous text.
                    _blnTextBox_コード_一覧定義_TextChangedF = True : TextBox_コード_一覧定義_旧.Text = "" : _blnTextBox_コード_一覧定義_TextChangedF = False

                    For Each str一覧定義 As String In astr一覧定義
                        ' Only entries with exactly one '=' are considered, and the first entry
                        ' whose key matches wins because of Exit For.
                        If Split(str一覧定義, "=").Count = 2 AndAlso Split(str一覧定義, "=")(0) = sp区分 Then
                            _blnTextBox_コード_一覧定義_TextChangedF = True
                            Dim str_Title As String = "" : Dim str_一覧定義 As String = ""
                            ' Split with a string delimiter cuts on the whole '[:]' sequence; a
                            ' value without it leaves both title and definition empty, and text
                            ' after a second '[:]' is dropped.
                            If Split(Split(str一覧定義, "=")(1), "[:]").Count > 1 Then
                                str_Title = Split(Split(str一覧定義, "=")(1), "[:]")(0)
                                str_一覧定義 = Split(Split(str一覧定義, "=")(1), "[:]")(1)
                                'スプレッドシートで入力した際のエスケープ文字を戻す
                                str_一覧定義 = skData.skReplace(str_一覧定義, ":", vbCrLf)
                            End If
                            TextBox_コード_一覧定義_旧.Text = str_一覧定義 : TextBox_タイトル名.Text = str_Title
                            _blnTextBox_コード_一覧定義_TextChangedF = False
                            Exit For
                        End If
                    Next
                End If
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            End Try
        End Sub
        Private Sub Button_一覧定義作成_Click(sender As Object, e As RoutedEventArgs)
            Try

                ' Both grids must exist and CsvPlus must have an active row, because the result is
                ' written into its active cell.
                If IsNothing(ExDataGrid_検索結果) Then Exit Sub
                If IsNothing(GcSpreadGrid_CsvPlus) OrElse IsNothing(GcSpreadGrid_CsvPlus.ActiveRow) Then Exit Sub

                Dim Collect検索結果list As New System.Collections.Generic.List(Of rec結果_w)
                ' The new list is immediately replaced by the cast ItemsSource; a source of
                ' another type makes the cast throw, and the catch block logs it.
                Collect検索結果list = CType(ExDataGrid_検索結果.ItemsSource, System.Collections.Generic.List(Of rec結果_w))

                Dim strCSV_D_lst As String = ""
                ' Checked rows become ' D0 ' plus their A010, joined with ':'. With checked codes
                ' 123 and 456 the cell gets ' D0 123: D0 456', and ':' is the separator the combo
                ' handler passes to skData.skReplace with vbCrLf.
                For Each rec検索結果 As rec結果_w In Collect検索結果list
                    If CBool(rec検索結果.チェック) Then
                        If Not String.IsNullOrWhiteSpace(strCSV_D_lst) Then
                            strCSV_D_lst = strCSV_D_lst & ":"
                        End If
                        strCSV_D_lst = strCSV_D_lst & " D0 " & rec検索結果.A010
                    End If
                Next

                ' The active cell is overwritten even when nothing is checked, which leaves it as
                ' an empty string.
                GcSpreadGrid_CsvPlus.Cells.Item(GcSpreadGrid_CsvPlus.ActiveRowIndex, GcSpreadGrid_CsvPlus.ActiveColumnIndex).Value = strCSV_D_lst

            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            End Try

        End Sub
        Private Sub CheckBox_Click(sender As Object, e As RoutedEventArgs)
            Try
                Dim List_tmp As New System.Collections.Generic.List(Of KensakuTaisyoMeisai_Model)
                ' The grid's current list is reused when it has the expected type, so new rows are
                ' added to existing ones; otherwise the handler starts from an empty list.
                If TypeOf (GcSpreadGrid_コード_一覧定義.ItemsSource) Is System.Collections.Generic.List(Of KensakuTaisyoMeisai_Model) Then
                    List_tmp = CType(GcSpreadGrid_コード_一覧定義.ItemsSource, System.Collections.Generic.List(Of KensakuTaisyoMeisai_Model))
                End If
                ' Results are late bound. Only the row whose A010 equals the current item's A010
                ' takes the clicked checkbox state, and other rows keep their flags.
                For Each rec結果 In ExDataGrid_検索結果.ItemsSource
                    If ExDataGrid_検索結果.CurrentItem.A010 = rec結果.A010 Then
                        rec結果.チェック = e.Source.ischecked
                    End If

                    ' Every checked row, not only the clicked one, is added when missing.
                    ' Unchecking a row never removes its entry from the definition list.
                    If rec結果.チェック = True Then

                        '一覧定義登録list内に同一のレコードがあるか
                        Dim b重複 As Boolean = False
                        ' Duplicates are detected by A010 alone.
                        For Each rec一覧定義 In List_tmp
                            If rec一覧定義.A010 = rec結果.A010 Then
                                b重複 = True
                            End If
                        Next
                        If Not b重複 Then
                            Dim rec一覧定義 As New KensakuTaisyoMeisai_Model

                            rec一覧定義.A001 = rec結果.A010
                            rec一覧定義.A010 = rec結果.A010
                            rec一覧定義.A006 = "D"
                            ' A007 is '0' when the code is longer than two characters and its
                            ' second character is '0', else 'Z': '10234' gives '0', while '1234'
                            ' and '10' give 'Z'.
                            If rec結果.A010.length > 2 AndAlso rec結果.A010.substring(1, 1) = "0" Then
                                rec一覧定義.A007 = "0"
                            Else
                                rec一覧定義.A007 = "Z"
                            End If
                            rec一覧定義.A008 = " " : rec一覧定義.名称 = rec結果.名称 : rec一覧定義.規格 = rec結果.規格 : rec一覧定義.単位 = rec結果.単位
                            List_tmp.Add(rec一覧定義)
                        End If
                    End If
                Next
                ' Setting Nothing before the list makes the grid rebind even when List_tmp is the
                ' same instance it already showed.
                GcSpreadGrid_コード_一覧定義.ItemsSource = Nothing
                GcSpreadGrid_コード_一覧定義.ItemsSource = List_tmp
                一覧定義_SS更新(ComboBox_spKubun.Text, GcSpreadGrid_コード_一覧定義, TextBox_コード_一覧定義_旧.Text, TextBox_タイトル名.Text)
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            End Try
        End Sub
        Private Sub Button_自動作成_Click(sender As Object, e As RoutedEventArgs)
            Try
                Dim str置換前_str置換後 As String = ""
                ' The active row supplies the title (表示項目名), the code that becomes the combo text
                ' (基準明細コード) and the code searched for (置換明細コード).
                str置換前_str置換後 = CStr(GcSpreadGrid_CsvPlus.ActiveRow.Cells.Item(GcSpreadGrid_CsvPlus.Columns("表示項目名").Index).Value)

                Dim Str置換後 As String = CStr(GcSpreadGrid_CsvPlus.ActiveRow.Cells.Item(GcSpreadGrid_CsvPlus.Columns("基準明細コード").Index).Value)
                Dim str置換前 As String = CStr(GcSpreadGrid_CsvPlus.ActiveRow.Cells.Item(GcSpreadGrid_CsvPlus.Columns("置換明細コード").Index).Value)

                If String.IsNullOrWhiteSpace(Str置換後) Then
                    ' A blank 基準明細コード is taken from the active row or the nearest row above it
                    ' that has one. With K1 in row 0 and rows 1 and 2 blank, an active row 2 takes
                    ' K1; if no row has one, the value stays blank.
                    For i As Integer = GcSpreadGrid_CsvPlus.ActiveRow.Index To 0 Step -1
                        If Not String.IsNullOrWhiteSpace(CStr(GcSpreadGrid_CsvPlus.Rows(i).Cells.Item(GcSpreadGrid_CsvPlus.Columns("基準明細コード").Index).Value)) Then
                            Str置換後 = CStr(GcSpreadGrid_CsvPlus.Rows(i).Cells.Item(GcSpreadGrid_CsvPlus.Columns("基準明細コード").Index).Value)
                            Exit For
                        End If
                    Next
                End If
                Dim List一覧表定義_tmp As New System.Collections.Generic.List(Of KensakuTaisyoMeisai_Model)
                ' The list from 検索 replaces the grid's rows entirely, unlike the checkbox handler,
                ' which adds to them.
                List一覧表定義_tmp = 検索(str置換前, List一覧表定義_tmp, "")

                GcSpreadGrid_コード_一覧定義.ItemsSource = List一覧表定義_tmp
                ' The combo text and title are set before 一覧定義_SS更新 so that the update uses the
                ' new key and title.
                ComboBox_spKubun.Text = Str置換後
                TextBox_タイトル名.Text = str置換前_str置換後

                一覧定義_SS更新(ComboBox_spKubun.Text, GcSpreadGrid_コード_一覧定義, TextBox_コード_一覧定義_旧.Text, TextBox_タイトル名.Text)
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            End Try
        End Sub

        '「IDisposable」を実装するコードをすばやく入力するために追加されました
        ' IDisposable
#Region "IDisposable Support"
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Nothing is released here; the flag only records that Dispose has run.
            If Not disposedValue Then
            End If
            disposedValue = True
        End Sub

        ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
        Public Sub Dispose() Implements IDisposable.Dispose
            ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(disposing As Boolean) に記述します。
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

        ''' <summary>
        ''' Ending a row edit resends the whole definition grid to 一覧定義_SS更新 with the current key,
        ''' old definition and title.
        ''' </summary>
        Private Sub GcSpreadGrid_コード_一覧定義_RowEditEnding(sender As Object, e As SpreadRowEditEndingEventArgs)
            一覧定義_SS更新(ComboBox_spKubun.Text, GcSpreadGrid_コード_一覧定義, TextBox_コード_一覧定義_旧.Text, TextBox_タイトル名.Text)
        End Sub
        ''' <summary>
        ''' Row deletion triggers the same full resend as a row edit.
        ''' </summary>
        Private Sub GcSpreadGrid_コード_一覧定義_deletedRowItem(insertRowIndex As Integer)
            一覧定義_SS更新(ComboBox_spKubun.Text, GcSpreadGrid_コード_一覧定義, TextBox_コード_一覧定義_旧.Text, TextBox_タイトル名.Text)
        End Sub

        Private Sub GcSpreadGrid_コード_一覧定義_CellEditEnding(sender As Object, e As SpreadCellEditEndingEventArgs)
            Dim List一覧表定義_tmp As New System.Collections.Generic.List(Of KensakuTaisyoMeisai_Model)

            Dim str_A010 As String = CStr(GcSpreadGrid_コード_一覧定義.ActiveCell.Value)
            If str_A010 IsNot Nothing AndAlso str_A010.Trim.Length >= 3 Then
                List一覧表定義_tmp = 検索(str_A010.Trim.Substring(3), List一覧表定義_tmp, "")
            End If

        End Sub
        ''' <summary>
        ''' The typed value is looked up with 検索, and only the first hit fills the active row; A001
        ''' takes the hit's A010.
        ''' </summary>
        Private Sub GcSpreadGrid_コード_一覧定義_CellEditEnded(sender As Object, e As SpreadCellEditEndedEventArgs)
            Dim List一覧表定義_tmp As New System.Collections.Generic.List(Of KensakuTaisyoMeisai_Model)
            Dim str_A010 As String = CStr(GcSpreadGrid_コード_一覧定義.ActiveCell.Value)
            List一覧表定義_tmp = 検索(str_A010, List一覧表定義_tmp, "")
            ' With no hit, the detail columns are blanked, but A001 keeps its previous value.
            If List一覧表定義_tmp.Count = 0 Then
                GcSpreadGrid_コード_一覧定義.Cells.Item(GcSpreadGrid_コード_一覧定義.ActiveRowIndex, "A006").Value = ""
                GcSpreadGrid_コード_一覧定義.Cells.Item(GcSpreadGrid_コード_一覧定義.ActiveRowIndex, "A007").Value = ""
                GcSpreadGrid_コード_一覧定義.Cells.Item(GcSpreadGrid_コード_一覧定義.ActiveRowIndex, "A008").Value = ""
                GcSpreadGrid_コード_一覧定義.Cells.Item(GcSpreadGrid_コード_一覧定義.ActiveRowIndex, "名称").Value = ""
                GcSpreadGrid_コード_一覧定義.Cells.Item(GcSpreadGrid_コード_一覧定義.ActiveRowIndex, "規格").Value = ""
                GcSpreadGrid_コード_一覧定義.Cells.Item(GcSpreadGrid_コード_一覧定義.ActiveRowIndex, "単位").Value = ""
            Else
                GcSpreadGrid_コード_一覧定義.Cells.Item(GcSpreadGrid_コード_一覧定義.ActiveRowIndex, "A001").Value = List一覧表定義_tmp(0).A010
                GcSpreadGrid_コード_一覧定義.Cells.Item(GcSpreadGrid_コード_一覧定義.ActiveRowIndex, "A006").Value = List一覧表定義_tmp(0).A006
                GcSpreadGrid_コード_一覧定義.Cells.Item(GcSpreadGrid_コード_一覧定義.ActiveRowIndex, "A007").Value = List一覧表定義_tmp(0).A007
                GcSpreadGrid_コード_一覧定義.Cells.Item(GcSpreadGrid_コード_一覧定義.ActiveRowIndex, "A008").Value = List一覧表定義_tmp(0).A008
                GcSpreadGrid_コード_一覧定義.Cells.Item(GcSpreadGrid_コード_一覧定義.ActiveRowIndex, "名称").Value = List一覧表定義_tmp(0).名称
                GcSpreadGrid_コード_一覧定義.Cells.Item(GcSpreadGrid_コード_一覧定義.ActiveRowIndex, "規格").Value = List一覧表定義_tmp(0).規格
                GcSpreadGrid_コード_一覧定義.Cells.Item(GcSpreadGrid_コード_一覧定義.ActiveRowIndex, "単位").Value = List一覧表定義_tmp(0).単位
            End If
        End Sub
    End Class
