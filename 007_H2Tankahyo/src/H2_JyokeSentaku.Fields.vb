Option Explicit On
Option Strict On
Imports SkClasses
Imports SkClasses.WPF

Imports GrapeCity
Imports GrapeCity.Windows.SpreadGrid

Imports GrapeCity.Windows.SpreadGrid.Editor
Imports H2Classes.ViewModel
Imports H2Classes.Model

Imports H2.Tanka.NameSpace

Partial Public Class H2_JyokeSentaku
    Inherits System.Windows.Window

#Region "Fields"

#End Region

End Class
