Imports GrapeCity.Windows.SpreadGrid

''' <summary>
''' 表示プログラム区分キー
''' </summary>
Public Class 表示プログラム区分キーCondition
    Inherits ConditionBase
    ''' <summary>
    ''' This holds "" when the constructor receives Nothing, and otherwise the string form of
    ''' expected. The formula argument is ignored.
    ''' </summary>
    Private _expected As String

    Public Sub New(expected As Object, formula As String)
        MyBase.New(expected, Nothing)

        If expected Is Nothing Then
            _expected = ""
            Return
        End If

        If TypeOf expected Is String Then
            _expected = CType(expected, String)
        Else
            _expected = expected.ToString()
        End If
    End Sub

    ''' <summary>
    ''' Returning True keeps the row and False hides it. A blank cell, or any exception, keeps the
    ''' row.
    ''' </summary>
    Public Overrides Function Evaluate(evaluator As ICalcEvaluator, baseRow As Integer, baseColumn As Integer, actual As IActualValue) As Boolean
        Try
            Dim str_ As String = actual.GetText()

            If _expected Is Nothing Then Return True

            '未定義の場合、すべてのデータで適用
            If String.IsNullOrWhiteSpace(str_) Then Return True

            ' Wrapping both sides in commas makes the match apply to whole comma-separated items.
            ' For example, key "A" finds ",A," inside ",A,B," but not inside ",AB,".
            Dim key_ As String = "," & _expected & ","
            str_ = "," & str_.Trim() & ","

            ' A hyphen anywhere in the cell switches to exclusion mode. With key "A", the cell
            ' "-,A" is hidden, whereas without a hyphen the cell "B,C" is hidden.
            If str_.Contains("-") Then
                ' 機能区分を限定した場合(総合原価の場合)は、非選択対象機能で非表示
                If str_.Contains(key_) Then Return False ' 非表示(削除)
                Return True

            Else
                ' プログラム区分を限定した場合(経理の場合)は、非対象機能で表示
                If str_.Contains(key_) Then Return True ' 表示
                Return False
            End If

        Catch ex As Exception
            Return True

        End Try
    End Function

End Class
