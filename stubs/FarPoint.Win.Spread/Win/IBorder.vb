' Stand-in for FarPoint Spread for Windows Forms: IBorder, a cell border.
Namespace FarPoint.Win

    Public Interface IBorder

    End Interface

End Namespace
