' Part of the GrapeCity SpreadGrid stand-in: the ICalcEvaluator/IActualValue of one cell, handed to validators.
Namespace GrapeCity.Windows.SpreadGrid

    Friend Class CellActualValue
        Implements IActualValue, ICalcEvaluator

        Private ReadOnly _cell As Cell
        Private ReadOnly _grid As GcSpreadGrid

        Public Sub New(grid As GcSpreadGrid, cell As Cell)
            _grid = grid
            _cell = cell
        End Sub

        Public Function GetValue() As Object Implements IActualValue.GetValue
            Return _cell.Value
        End Function

        Public Function GetText() As String Implements IActualValue.GetText
            Return _cell.Text
        End Function

        Public ReadOnly Property Owner As GcSpreadGrid Implements ICalcEvaluator.Owner
            Get
                Return _grid
            End Get
        End Property

    End Class

End Namespace
