Option Explicit On
Option Strict Off
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports GrapeCity.Windows.SpreadGrid
Imports Microsoft.Win32
Imports SkClasses
Imports SkClasses.WPF.Windows.SpreadGrid
Imports BangoDictionary = System.Collections.Generic.Dictionary(Of String, Integer)
Imports zsProgressBar = SkClasses.WPF.Windows.Controls.ProgressBar
Partial Public Class H2_insatu_Hikaku
    Inherits Window
    Implements IDisposable
End Class
