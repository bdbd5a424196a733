Namespace DORVEVIA.Maintenance
''' <summary>
''' Base class for device-backed licenses. Subclasses supply the device access, and callers go
''' through Initialize(securityWord) before reading or writing data.
''' </summary>
Public MustInherit Class LicenseBase
    Protected _LicenseType As LicenseType = LicenseType.None
    Protected _InitialSettingCompleted As Boolean = False
    Protected _IsInitialized As Boolean = False
    Protected _licenseData As LicenseData


    Public ReadOnly Property LicenseType As LicenseType
        Get
            Return _LicenseType
        End Get
    End Property

    Public ReadOnly Property InitialSettingCompleted As Boolean
        Get
            Return _InitialSettingCompleted
        End Get
    End Property

    Public ReadOnly Property IsInitialized As Boolean
        Get
            Return _IsInitialized
        End Get
    End Property

    Public MustOverride ReadOnly Property Exists As Boolean


    Protected _SecurityWord As String

    ''' <summary>
    ''' The word is stored before the subclass Initialize runs, because that method reads
    ''' _SecurityWord. _IsInitialized is set only if that call returns without throwing.
    ''' </summary>
    Public Overridable Sub Initialize(securityWord As String)
        _SecurityWord = securityWord

        Initialize()

        _IsInitialized = True
    End Sub

    Public Sub New(type As LicenseType)
        _LicenseType = type
    End Sub

    ''' <summary>
    ''' Reads from the device only on the first call and then returns the cached object. Nothing in
    ''' this class resets _licenseData, so a later WriteData does not change what this returns.
    ''' </summary>
    Public Function GetLicenseData() As LicenseData
        If IsNothing(_licenseData) Then
            _licenseData = ReadData()
        End If

        Return _licenseData
    End Function

    Public MustOverride Function ReadData() As LicenseData
    Public MustOverride Sub WriteData(licenseData As LicenseData)
    Protected MustOverride Sub Initialize()
    Public MustOverride Sub ExecInitialSetting()


End Class
End Namespace
