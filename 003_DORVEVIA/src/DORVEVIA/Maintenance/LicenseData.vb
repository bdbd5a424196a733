Namespace DORVEVIA.Maintenance
Public Class LicenseData

    ''' <summary>
    ''' Set only by the constructor, so a LicenseData keeps the type it was created with.
    ''' </summary>
    Private _LicenseTyep As LicenseType = LicenseType.None

    Public  ReadOnly Property LicenseType As LicenseType
        Get
            Return _LicenseTyep
        End Get
    End Property

    Public Property シリアル番号 As Integer
    Public Property 暗号キー1 As Byte
    Public Property 暗号キー2 As Byte
    Public Property 暗号キー3 As Byte
    Public Property ユーザーID As Integer
    Public Property ユーザーパスワード As Integer
    Public Property 土木マスターバージョン As Byte
    Public Property 土木マスターモード As Byte
    Public Property 土木マスターライセンス As Byte
    ''' <summary>
    ''' Raw user-area bytes: ReadData fills this with the buffer it read, and WriteData with the
    ''' bytes it wrote.
    ''' </summary>
    Public Property 生データ As Byte()


    Public Sub New(type As LicenseType)
        _LicenseTyep = type
    End Sub

End Class
End Namespace
