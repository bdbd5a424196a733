' Adds two parameterless delegate types to the Kihon_View window class.
Imports System.Windows

Partial Public Class Kihon_View
    Inherits Window

    Private Delegate Sub Delegete1()

    Public Delegate Sub 表示準備完了EventHandler()

End Class
