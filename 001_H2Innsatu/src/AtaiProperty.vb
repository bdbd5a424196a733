''' <summary>
''' Holds one pair of strings, an Index and a 値, which can be set through the two-argument
''' constructor or later through the properties.
''' </summary>
Public Class AtaiProperty
    Public Sub New(index As String, 値 As String)
        _Index = index
        _値 = 値
    End Sub
    ''' <summary>
    ''' Both fields start as Nothing here, so callers set Index and 値 afterwards.
    ''' </summary>
    Public Sub New()
        _Index = Index
        _値 = 値
    End Sub


    Private _Index As String
    Public Property Index() As String
        Get
            Return _Index
        End Get
        Set(ByVal value As String)
            _Index = value
        End Set
    End Property

    Private _値 As String
    Public Property 値() As String
        Get
            Return _値
        End Get
        Set(ByVal value As String)
            _値 = value
        End Set
    End Property

End Class
