Imports System.Windows
Imports System.Windows.Controls
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Data
Imports GrapeCity.Windows.SpreadGrid.Input
Imports H2.Select.My.Resources
Imports H2Classes.Model
Imports SkClasses.WPF.Design.IniAndLogAndStatusJyogai
Imports SkClasses.Win.SkGcSpread.SkGcSS_Common
Imports SkClasses.Win.SkGcSpread.SkGcSS_Function
Imports SkClasses.Win.SkGcSpread

Partial Public Class H2_Insatu
    Inherits System.Windows.Window

End Class
