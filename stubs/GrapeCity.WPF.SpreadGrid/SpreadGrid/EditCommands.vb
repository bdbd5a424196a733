' Stand-in for GrapeCity SpreadGrid for WPF: EditCommands, the grid's clipboard commands (copy/paste the selected
' cells' values through a clipboard the stand-in keeps).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class EditCommands

        ''' <summary>
        ''' Copy and paste go only through this shared array, never the system clipboard, unlike the
        ''' real grid, so values cannot pass to or from other programs.
        ''' </summary>
        Friend Shared Clip As Object(,)

        Public ReadOnly Property Copy As ICommand = New GridCommand(AddressOf DoCopy)
        Public ReadOnly Property Paste As ICommand = New GridCommand(AddressOf DoPaste)

        Private Shared Sub DoCopy(parameter As Object)
            Dim g = TryCast(parameter, GcSpreadGrid)
            If g Is Nothing OrElse g.SelectedRanges.Count = 0 Then Return
            Dim r = g.SelectedRanges(0)
            Dim vals(r.RowCount - 1, r.ColumnCount - 1) As Object
            For i = 0 To r.RowCount - 1
                For j = 0 To r.ColumnCount - 1
                    vals(i, j) = g.Cells(r.Row + i, r.Column + j).Value
                Next
            Next
            Clip = vals
        End Sub

        Private Shared Sub DoPaste(parameter As Object)
            Dim g = TryCast(parameter, GcSpreadGrid)
            If g Is Nothing OrElse Clip Is Nothing OrElse g.SelectedRanges.Count = 0 Then Return
            Dim r = g.SelectedRanges(0)
            For i = 0 To Clip.GetLength(0) - 1
                For j = 0 To Clip.GetLength(1) - 1
                    If r.Row + i < g.RowCount AndAlso r.Column + j < g.ColumnCount Then g.Cells(r.Row + i, r.Column + j).Value = Clip(i, j)
                Next
            Next
        End Sub

    End Class

End Namespace
