Imports System.Windows
Imports System.Windows.Controls
Imports GrapeCity.Spreadsheet.Data
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Input
Imports H2.Innsatu.H2_Insatu.ScreenPatternRecEx
Imports H2Colors
Imports H2KihonEventArgs
Imports H2KyotuApp
Imports H2KyotuConstants
Imports H2KyotuWork

Imports SkClasses
Imports SkClasses.WPF.Windows.SpreadGrid


Partial Public Class H2_Insatu
    Inherits Window

End Class
