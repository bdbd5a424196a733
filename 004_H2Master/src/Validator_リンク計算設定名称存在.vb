' Cell validator that accepts a non-blank value only when the same value sits in column 1 of some
' other grid row, while blank values always pass.
Imports GrapeCity.Windows.SpreadGrid

Public Class Validator_リンク計算設定名称存在 : Inherits CellValidator
    Private _message As String
    Private _spread As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Private _columnIndex As Integer


    Public Sub New(ByVal spread As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ByVal message As String)
        _spread = spread
        _message = message
        'R_計算式がリンク計算設定名称に存在する場合チェック対象となるのでそれまでは空白を無視する
        Me.IgnoreBlank = False
    End Sub

    Public Overrides Function IsValid(ByVal evaluator As GrapeCity.Windows.SpreadGrid.ICalcEvaluator, ByVal rowIndex As Integer, ByVal columnIndex As Integer, ByVal actualValue As GrapeCity.Windows.SpreadGrid.IActualValue) As Boolean
        Dim 計算設定名称 As Object

        計算設定名称 = actualValue.GetValue()
        If 計算設定名称 Is Nothing OrElse 計算設定名称 = "" Then
            Return True
        Else
            '自分以外の行にリンク計算設定と同じ内容が存在する場合チェック対象となる
            For i As Integer = 0 To _spread.RowCount - 1
                ' Column 1 is compared whatever column is being validated; e.g. "X" passes if any
                ' other row's column 1 holds "X", but fails if only this row does.
                If i <> rowIndex AndAlso Object.Equals(_spread.GetCellValue(i, 1), (計算設定名称)) Then
                    Return True
                End If
            Next
        End If
        ' Reached only when no other row matches; the error text is the value followed by the
        ' constructor message.
        Me.ErrorMessage = 計算設定名称 & _message
        Return False
    End Function
End Class
