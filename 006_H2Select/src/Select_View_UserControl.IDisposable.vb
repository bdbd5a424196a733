Imports H2.Kiniri
Imports SkClasses
Imports System.Windows
Imports System.Windows.Controls
Imports H2.Kiniri.Controls

Partial Public Class Select_View_UserControl
    Inherits System.Windows.Controls.UserControl
    Implements System.IDisposable


End Class
