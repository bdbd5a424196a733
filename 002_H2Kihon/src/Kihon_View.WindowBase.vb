Partial Public Class Kihon_View

    Inherits System.Windows.Window
    Implements System.IDisposable
    Implements System.Windows.Markup.IComponentConnector


#Region "複数設計書"
#End Region
End Class
