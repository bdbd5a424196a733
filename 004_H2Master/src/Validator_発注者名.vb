' A cell validator for the orderer name. It rejects empty input as required, and it rejects a
' value that already appears in the same column of another row.
Imports GrapeCity.Windows.SpreadGrid

Public Class Validator_発注者名
    Inherits CellValidator

    Private _message As String
    Private _spread As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Private _columnIndex As Integer


    Public Sub New(ByVal spread As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ByVal message As String)
        Me._spread = spread
        Me._message = message
        ' Keeping IgnoreBlank off lets blank cells reach IsValid_Sub, which reports them as
        ' required.
        Me.IgnoreBlank = False
    End Sub

    Public Overrides Function IsValid(ByVal evaluator As GrapeCity.Windows.SpreadGrid.ICalcEvaluator, ByVal rowIndex As Integer, ByVal columnIndex As Integer, ByVal actualValue As GrapeCity.Windows.SpreadGrid.IActualValue) As Boolean
        Dim Value = actualValue.GetValue()
        Return IsValid_Sub(rowIndex, columnIndex, Value)
    End Function

    ''' <summary>
    ''' The required check runs first, so an empty name never reaches the duplicate scan.
    ''' </summary>
    Friend Function IsValid_Sub(ByVal rowIndex As Integer, ByVal columnIndex As Integer, Value As String) As Boolean
        'nullでないか？
        If Value Is Nothing OrElse Value = String.Empty Then
            Me.ErrorMessage = "必須項目です。"
            Return False
        End If

        ' The loop skips the row being validated so its own stored value does not count as a
        ' duplicate. A match in any other row stops the scan at once.
        For i As Integer = 0 To _spread.RowCount - 1
            If Not i = rowIndex Then
                If Object.Equals(_spread.GetCellValue(i, columnIndex), Value) Then
                    ' The duplicate message is the one supplied to the constructor, not a fixed
                    ' text.
                    Me.ErrorMessage = _message
                    Return False
                End If
            End If
        Next
        Return True

    End Function

End Class
