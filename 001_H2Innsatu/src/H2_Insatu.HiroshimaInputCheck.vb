''' <summary>Input check of the Hiroshima new-form breakdown grid that H2_Insatu's pieces call and no file held.</summary>
Partial Public Class H2_Insatu

    ''' <summary>
    ''' True when any row of the breakdown grid holds input in column intCol (a subcontractor amount column):
    ''' the callers ask before a change that would clear that input, and find the last used column.
    ''' Columns outside the grid hold no input.
    ''' </summary>
    Private Function CheckHiroshmaUtiwakeInputValue(ByVal gcss As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ByVal intCol As Integer) As Boolean
        If gcss Is Nothing OrElse intCol < 0 OrElse intCol >= gcss.ColumnCount Then Return False
        For r As Integer = 0 To gcss.RowCount - 1
            Dim v As Object = gcss.Cells(r, intCol).Value
            If v IsNot Nothing AndAlso Not IsDBNull(v) AndAlso CStr(v).Trim <> "" Then Return True
        Next
        Return False
    End Function

End Class
