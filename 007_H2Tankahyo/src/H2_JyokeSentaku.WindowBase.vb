Option Strict Off
Imports System.Windows
Imports GrapeCity.Windows.SpreadGrid
Imports SkClasses
Imports SkClasses.WPF.Windows.Controls
Imports H2.Kihon
Imports H2Classes.ViewModel
Imports SkClasses.WPF
Imports SkClasses.WPF.Extensions
Imports SkClasses.WPF.Windows.SpreadGrid
Imports H2.Kiniri
Imports SkClasses.WPF.Calculator
Imports System.Windows.Markup

Partial Public Class H2_JyokeSentaku
    Inherits System.Windows.Window

End Class
