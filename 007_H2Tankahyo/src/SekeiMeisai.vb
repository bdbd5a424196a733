''' <summary>
''' Carries one row of thirteen values: two Date, eight String and three Decimal fields. The
''' constructor takes every value by position and writes it straight into the backing field of the
''' matching auto-property, so nothing is checked or converted, and each property stays writable
''' afterwards.
''' </summary>
Public Class SekeiMeisai

    Public Sub New(
            D000 As Date, A001 As String, A003 As String, A007 As String, A008 As String,
            A011 As String, A012 As String, A013 As String, A014 As String,
            D010 As Date, C010 As Decimal, C011 As Decimal, C012 As Decimal
        )
        _D000 = D000
        _A001 = A001
        _A003 = A003
        _A007 = A007
        _A008 = A008
        _A011 = A011
        _A012 = A012
        _A013 = A013
        _A014 = A014
        _D010 = D010
        _C010 = C010
        _C011 = C011
        _C012 = C012
    End Sub

    Public Property D000 As Date
    Public Property A001 As String
    Public Property A003 As String
    Public Property A007 As String
    Public Property A008 As String
    Public Property A011 As String
    Public Property A012 As String
    Public Property A013 As String
    Public Property A014 As String
    Public Property D010 As Date
    Public Property C010 As Decimal
    Public Property C011 As Decimal
    Public Property C012 As Decimal

End Class
