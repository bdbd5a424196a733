Imports GrapeCity.Windows.SpreadGrid

' 検索条件でのcoditionとして追加
Public Class 設定項目非表示キーCondition
    Inherits ConditionBase

    ''' <summary>
    ''' This stays Nothing unless the constructor receives a List(Of String). Any other type leaves
    ''' it unset, and then every row is kept.
    ''' </summary>
    Private _expected As List(Of String)

    Public Sub New(expected As Object, formula As String)
        MyBase.New(expected, Nothing)

        If expected IsNot Nothing AndAlso TypeOf expected Is List(Of String) Then
            Me._expected = DirectCast(expected, List(Of String))
        End If
    End Sub

    Public Overrides Function Evaluate(evaluator As ICalcEvaluator, baseRow As Integer, baseColumn As Integer, actual As IActualValue) As Boolean
        Try
            Dim actual_value As String = actual.GetText()

            ' 設定項目非表示キーセットの中に該当する設定項目名がある場合、行削除
            If _expected Is Nothing Then Return True

            ' The row is hidden only when the cell text exactly equals an entry in the list, using
            ' a case-sensitive List.Contains. Exceptions keep the row.
            If _expected.Contains(actual_value) Then Return False

            Return True
        Catch ex As Exception
            Return True
        End Try
    End Function

End Class
