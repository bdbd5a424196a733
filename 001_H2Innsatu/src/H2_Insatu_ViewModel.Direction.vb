''' <summary>
''' Direction of the border search of G2_SS_CellBorderDetection (H2_Insatu_ViewModel.SpreadCells; the file
''' imports H2.Innsatu.H2_Insatu_ViewModel.Direction). No file declared it.
''' </summary>
Partial Public Class H2_Insatu_ViewModel
    Public Enum Direction
        Left
        Right
    End Enum
End Class
