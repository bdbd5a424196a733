' Changes the row heights of a template sheet within a colon-separated range, either hiding rows
' by setting their height to zero or restoring heights taken from a saved list. There are two
' overloads, one for a FarPoint SheetView that can shift rows by an offset and one for a
' GcSpreadGrid. Both read the row bounds through the view model's ExcelColRowBunkatu and pick the
' saved height by the zero-based row index. Any exception is written to the event log and the file
' log, and the method returns False.
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports H2.Innsatu.Layout
Imports SkClasses.Common.SkLog
Imports FarPoint.Excel
Imports System.Windows.Markup
Imports FarPoint.Win.Spread
Imports System.Windows.Controls
Imports FarPoint.Win.Spread.CellType
Imports GrapeCity.Immutability
Imports GrapeCity.Windows.SpreadGrid
Imports System.Windows.Threading

Partial Public Class H2_Insatu
    Inherits Window

    Public Function dispPage_GyoHeight(ByVal strMode As String, ByRef gcSS As FarPoint.Win.Spread.SheetView, ByVal strHani As String, ByVal strGyoHeight As String, ByVal intRowOffset As Integer, ByVal bln偶数ページ As Boolean) As Boolean
        Try
            ' Each entry of the saved list is read as an underscore-separated pair, and the part
            ' after the underscore is the height. Entry i belongs to template row i.
            Dim sr() As String = Split(strGyoHeight, ":")
            If Not strHani.Contains(":") Then
                MessageBox.Show("出力範囲が正しくありません。⇒" & strHani)
            End If
            Dim iCol1 As Integer = 0
            Dim iRow1 As Integer = -1
            _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(strHani, ":")(0), iCol1, iRow1)
            Dim iCol2 As Integer = -1
            ' This second call fills iCol2 from the part after the colon, and that value becomes
            ' the loop's end bound.
            _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(strHani, ":")(1), iCol1, iCol2)
            ' Subtracting 1 turns the bounds into zero-based rows, so bounds 3 and 5 give rows 2,
            ' 3 and 4.
            For i As Integer = iRow1 - 1 To iCol2 - 1
                ' Both the unshifted and the shifted index are checked against RowCount.
                If gcSS.RowCount > i AndAlso gcSS.RowCount > i + intRowOffset Then
                    Select Case Trim(strMode)
                        Case "元に戻す"
                            If bln偶数ページ Then
                                gcSS.Cells(i + intRowOffset, 0).Value = "　"
                                ' The height is read from the unshifted index but written to the
                                ' shifted row. For example, i = 2 with an offset of 40 reads sr(2)
                                ' and sets row 42.
                                gcSS.Rows(i + intRowOffset).Height = CSng(Split(sr(i), "_")(1))
                            Else
                                gcSS.Rows(i + intRowOffset).Height = CSng(Split(sr(i), "_")(1))
                            End If
                        Case "表示しない"
                            gcSS.Rows(i + intRowOffset).Height = 0
                        Case Else
                            ' This message appears once for each row in range that passes the
                            ' check.
                            MessageBox.Show("テンプレートの行の高さを調整 モード不正")
                    End Select
                End If
            Next
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' Rows changed before the exception keep their new heights.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the result boxed as Object.
    ''' </summary>
    Public Function dispPage_GyoHeight(ByVal strMode As String, ByRef gcSS As GcSpreadGrid, ByVal strHani As String, ByVal strGyoHeight As String) As Object
        Try
            Dim sr() As String = Split(strGyoHeight, ":")
            If Not strHani.Contains(":") Then
                MessageBox.Show("出力範囲が正しくありません。⇒" & strHani)
            End If
            Dim iCol1 As Integer = 0
            Dim iRow1 As Integer = -1
            _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(strHani, ":")(0), iCol1, iRow1)
            Dim iCol2 As Integer = -1
            _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(strHani, ":")(1), iCol1, iCol2)
            For i As Integer = iRow1 - 1 To iCol2 - 1
                If gcSS.RowCount > i Then
                    Select Case Trim(strMode)
                        Case "元に戻す"
                            ' CDbl is used here because this grid's row height is a Double.
                            gcSS.Rows(i).Height = CDbl(Split(sr(i), "_")(1))
                        Case "表示しない"
                            gcSS.Rows(i).Height = 0
                        Case Else
                            MessageBox.Show("テンプレートの行の高さを調整 モード不正")
                    End Select
                End If
            Next
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    Private Sub LogTest(ByVal str文字列 As String, ByVal strMode As String)
        ' Writes the string, the mode, the current time and its milliseconds as one
        ' comma-separated line to both logs.
        myEventlog.WriteEntry(str文字列 & "," & strMode & "," & CStr(Date.Now) & "," & CStr(Date.Now.Millisecond), EventLogEntryType.Warning, 1)
        myFilelog.Append(str文字列 & "," & strMode & "," & CStr(Date.Now) & "," & CStr(Date.Now.Millisecond), EventLogEntryType.Warning, 1)
    End Sub

End Class
