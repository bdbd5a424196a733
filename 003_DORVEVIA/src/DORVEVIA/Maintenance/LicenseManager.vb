Namespace DORVEVIA.Maintenance
Public Class LicenseManager

    ''' <summary>
    ''' Created once, when the class is first used; the private constructor stops other code from
    ''' creating a second instance.
    ''' </summary>
    Private Shared ReadOnly _instance As New LicenseManager
    Public Shared ReadOnly Property Instance As LicenseManager
        Get
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' No method here sets this; callers assign it.
    ''' </summary>
    Public Property CurrentLicense As LicenseBase

    Private Sub New()
        CurrentLicense = Nothing
    End Sub

    ''' <summary>
    ''' Only LockStarPk is handled, and any other type, including None, throws ArgumentException.
    ''' Returns Nothing when no device is connected.
    ''' </summary>
    Public Function GetLicense(type As LicenseType) As LicenseBase

        Dim license As LicenseBase = Nothing

        Select Case type
            Case LicenseType.LockStarPk
                license = LicenseLockStarPk.GetLicense()
            Case Else
                Throw New ArgumentException("対応していないLicenseTypeです。")
        End Select

        Return license

    End Function

    Public Function GetAllLicenses(type As LicenseType) As List(Of LicenseBase)

        Dim list As New List(Of LicenseBase)

        Select Case type
            Case LicenseType.LockStarPk
                ' This replaces the empty list created above, so the method can return Nothing
                ' when no device is found.
                list = LicenseLockStarPk.GetAllLicenses()
            Case Else
                Throw New ArgumentException("対応していないLicenseTypeです。")
        End Select

        Return list

    End Function


End Class
End Namespace
