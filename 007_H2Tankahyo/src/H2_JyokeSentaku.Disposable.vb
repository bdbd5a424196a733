Imports System.Windows.Threading
Imports H2.Kiniri
Imports H2.Kiniri.Model
Imports H2.Kiniri.ViewModel
Imports H2.Sekisan
Imports GrapeCity.Windows.SpreadGrid

Imports SkClasses.WPF.Windows.SpreadGrid
Imports SkClasses.Common
Imports SkClasses.WPF.Common
Imports SkClasses.WPF.Windows

Imports System.Windows.Controls.Primitives
Imports Grid単価
Imports System.Windows.Markup

Partial Public Class H2_JyokeSentaku

    Inherits System.Windows.Window
    Implements System.IDisposable


End Class
