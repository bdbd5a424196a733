Partial Public Class Kihon_View

    Inherits System.Windows.Window
    Implements System.IDisposable
    Implements System.Windows.Markup.IComponentConnector

End Class
