' A cell validator for the orderer master ID. The value must be non-empty and an integer. Its
' allowed range depends on the same row's HyoujyunUser cell ("0" or "Z"). It must also not equal
' the value in the same column of any other row. Messages go into ErrorMessage; a duplicate uses
' the message passed to the constructor.
Imports GrapeCity.Windows.SpreadGrid

Public Class Validator_発注者マスターID
    Inherits CellValidator

    Private _message As String
    Private _spread As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Private _columnIndex As Integer

    Public Sub New(ByVal spread As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ByVal message As String)
        Me._spread = spread
        Me._message = message
        Me.IgnoreBlank = False
    End Sub

    Public Overrides Function IsValid(ByVal evaluator As GrapeCity.Windows.SpreadGrid.ICalcEvaluator, ByVal rowIndex As Integer, ByVal columnIndex As Integer, ByVal actualValue As GrapeCity.Windows.SpreadGrid.IActualValue) As Boolean
        Dim Value = actualValue.GetValue()
        ' Reads the standard/user flag from the same row, so the range below follows whatever that
        ' cell holds at validation time.
        Dim 標準ユーザー As String = _spread(rowIndex, "HyoujyunUser").Value
        Return IsValid_Sub(rowIndex, columnIndex, Value, 標準ユーザー)
    End Function

    Friend Function IsValid_Sub(ByVal rowIndex As Integer, ByVal columnIndex As Integer, Value As String, 標準ユーザー As String) As Boolean
        'nullでないか？
        If Value Is Nothing OrElse Value = String.Empty Then
            Me.ErrorMessage = "必須項目です。"
            Return False
        End If
        Dim intValue As Integer

        '数値であるか？
        If Integer.TryParse(Value, intValue) Then

            ' Any flag other than "0" or "Z" skips the range check, and only uniqueness is
            ' applied.
            Select Case 標準ユーザー
                Case "0"
                    ' Both bounds are inclusive: 20000000 passes under "0" and also under "Z".
                    ' Example: 15000000 with flag "Z" is below 20000000 and fails.
                    If intValue < 10000000 Or intValue > 20000000 Then
                        Me.ErrorMessage = "標準の発注者マスターIDは「10000000」以上、「20000000」以下で指定してください。"
                        Return False
                    End If
                Case "Z"
                    If intValue < 20000000 Or intValue > 30000000 Then
                        Me.ErrorMessage = "ユーザーの発注者マスターIDは「20000000」以上、「30000000」以下で指定してください。"
                        Return False
                    End If
            End Select

            ' Scans every row except the one being edited, so the cost grows with RowCount.
            For i As Integer = 0 To _spread.RowCount - 1
                If Not i = rowIndex Then
                    ' Object.Equals matches only when the other cell's value equals this string
                    ' value, for example the same text.
                    If Object.Equals(_spread.GetCellValue(i, columnIndex), Value) Then
                        Me.ErrorMessage = _message
                        Return False
                    End If
                End If
            Next
            Return True
        Else
            ' Reached for text such as "12a" or digits too large for Integer, which TryParse
            ' rejects.
            Me.ErrorMessage = "数値で入力してください。"
            Return False
        End If

    End Function

End Class
