' Cell validator that requires a value on bound rows and rejects a value already present in the
' same column of another row. Unbound rows and the grid's last row may stay blank, and the
' constructor's message is shown only for duplicates.
Imports GrapeCity.Windows.SpreadGrid
Imports DRABENIX
Imports System.Windows
Imports GrapeCity.Windows.SpreadGrid.Leafing
Imports H2.SpreadGridViewModels
Imports GrapeCity.Windows.SpreadGrid.Data


''' <summary>
''' 計算設定IDのセル入力チェッカー(計算データが登録されていた場合)
''' </summary>
Public Class Validator_計算設定名称ID : Inherits CellValidator

    ''' <summary>
    ''' エラー時表示メッセージ
    ''' </summary>
    Private _message As String

    ''' <summary>
    ''' スプレッドグリッドオブジェクト
    ''' </summary>
    Private _spread As GrapeCity.Windows.SpreadGrid.GcSpreadGrid

    ''' <summary>
    ''' チェックを行う列番号
    ''' </summary>
    Private _columnIndex As Integer


    Public Sub New(ByVal spread As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ByVal message As String)
        _spread = spread
        _message = message

        '空欄を無視しない設定
        Me.IgnoreBlank = False
    End Sub

    ''' <summary>
    ''' 入力チェック関数
    ''' </summary>
    Public Overrides Function IsValid(ByVal evaluator As GrapeCity.Windows.SpreadGrid.ICalcEvaluator, ByVal rowIndex As Integer, ByVal columnIndex As Integer, ByVal actualValue As GrapeCity.Windows.SpreadGrid.IActualValue) As Boolean
        Dim 計算設定ID As Object

        計算設定ID = actualValue.GetValue()
        ' Blank cells fail only on bound rows other than the last one.
        If 計算設定ID Is Nothing OrElse 計算設定ID = "" Then


            If _spread.Rows(rowIndex).IsBound = False Then
                Return True
            End If

            ' E.g. in a 5-row grid a blank at rowIndex 4 passes, but a blank at bound rowIndex 2
            ' fails.
            If rowIndex = _spread.Rows.Count - 1 Then
                Return True
            End If

            Me.ErrorMessage = "必須項目です。"
            Return False
        End If


        '同じ計算設定の存在をチェック（新規追加行で重複する場合も考慮）
        For i As Integer = 0 To _spread.RowCount - 1

            '自分以外の場合でかつ
            '同じ設定名を持っている場合
            If i <> rowIndex AndAlso Object.Equals(_spread.GetCellValue(i, columnIndex), (計算設定ID)) Then
                ' Object.Equals needs matching type and value, so 10 and "10" are not duplicates.
                Me.ErrorMessage = _message
                Return False
            End If
        Next

            ' Reached when no other row holds the same value.
            Return True
        End Function

End Class
