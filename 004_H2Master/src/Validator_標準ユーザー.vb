' A SpreadGrid cell validator that accepts only "0" or "Z" and rejects empty input as required.
Imports GrapeCity.Windows.SpreadGrid

Public Class Validator_標準ユーザー
    Inherits CellValidator

    Private _message As String
    Private _spread As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Private _columnIndex As Integer


    Public Sub New(ByVal spread As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ByVal message As String)
        Me._spread = spread
        Me._message = message
        ' With IgnoreBlank off, blank cells still reach IsValid and get the required-field
        ' message.
        Me.IgnoreBlank = False
    End Sub

    Public Overrides Function IsValid(ByVal evaluator As GrapeCity.Windows.SpreadGrid.ICalcEvaluator, ByVal rowIndex As Integer, ByVal columnIndex As Integer, ByVal actualValue As GrapeCity.Windows.SpreadGrid.IActualValue) As Boolean
        ' GetValue returns Object, and it is converted implicitly to the String parameter of
        ' IsValid_Sub.
        Dim Value = actualValue.GetValue()

        Return IsValid_Sub(rowIndex, columnIndex, Value)
    End Function

    ''' <summary>
    ''' Friend, so other code in the assembly can run the same check without a grid cell.
    ''' </summary>
    Friend Function IsValid_Sub(ByVal rowIndex As Integer, ByVal columnIndex As Integer, Value As String) As Boolean
        'nullでないか
        If Value Is Nothing OrElse Value = String.Empty Then
            Me.ErrorMessage = "必須項目です。"
            Return False
        End If

        '0|Zのみ使用可能
        Select Case Value
            ' Matching is exact and case-sensitive, so "z" or " 0" is rejected.
            Case "0", "Z"
                Return True
            Case Else
                Me.ErrorMessage = "「標準/ユーザー」は、「0」か「Z」で入力してください。"
                Return False

        End Select

    End Function

End Class
