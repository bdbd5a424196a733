Imports System.Windows
Imports System.Windows.Controls
Imports GrapeCity.Windows.SpreadGrid
Imports SkClasses

Partial Public Class H2_Insatu
    Inherits Window
    Implements IDisposable

End Class
