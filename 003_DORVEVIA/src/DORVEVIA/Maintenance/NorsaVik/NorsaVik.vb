
Namespace DORVEVIA.Maintenance.NorsaVik

    ''' <summary>Result of a read from the SuperPro key.</summary>
    Public Enum SP_AccessType As Integer
        accessOK = 0
        accessNG = 1
    End Enum

    ''' <summary>
    ''' Which words of the SuperPro key Superpro_Get/Server_Get read: 0 the protector ID and the
    ''' three key pairs, 1 the user ID and password, 5 the licence (version, mode, users).
    ''' </summary>
    Public Enum SP_Pro_ID As Integer
        PR_ProtectionID = 0
        PR_UserID = 1
        PR_MasterFree3 = 5
    End Enum

    ''' <summary>
    ''' Base of the protection class NorsaVik_GI: the settings it is given (.ini, registry), the
    ''' device check and the licence hand-over. The devices are the SuperPro key (through
    ''' SuperProKey over sx32w.dll), the HASP4 key (SkHasp4) and the LockStar PK key
    ''' (LicenseManager). Without one of them Hard_Check refuses.
    ''' </summary>
    Public MustInherit Class NorsaVik

        Public Property project_id As String = ""
        ''' <summary>Cell address of the SuperPro sub-licence.</summary>
        Public Property SUBLICENSEADDRESS As String = ""
        Public Property Registry_Name As String = ""
        ''' <summary>Comma list of accepted protector IDs from the .ini ([プロテクト]プログラム).</summary>
        Public Property Protection_Program As String = ""
        ''' <summary>Second protector code from the .ini ([設定]プロテクト２).</summary>
        Public Property Protection_2Code As String = ""
        ''' <summary>Registry CT&lt;Registry_Name&gt;\Protect\WithOut.</summary>
        Public Property Protection_WithOut As String = ""
        Public Property Protection_Code As Long = 0
        ''' <summary>The key's own code while Protection_Code holds the second code.</summary>
        Public Property Protection_Work As Long = 0
        Public Property Protection_Type As LicenseType = LicenseType.None
        ''' <summary>1 = test mode (Superpro_Get caches its reads in the registry).</summary>
        Public Property Protection_Test As Integer = 0
        Public Property Encryption_key0 As String = ""
        Public Property Encryption_key1 As String = ""
        Public Property Encryption_key2 As String = ""
        Public Property User_ID As Long = 0
        Public Property User_Password As Long = 0
        ''' <summary>The licence of a LockStar PK key, Nothing without one.</summary>
        Public Property License As LicenseBase

        Protected sksuperpro As New SuperProKey

        ''' <summary>Sentinel protocol from the .ini.</summary>
        Public Property Protocol As Short
            Get
                Return sksuperpro.Protocol
            End Get
            Set(value As Short)
                sksuperpro.Protocol = value
            End Set
        End Property
        ''' <summary>Sentinel access mode from the .ini; 3 and above = network server.</summary>
        Public Property SP_ServerName As Short
            Get
                Return sksuperpro.SP_ServerName
            End Get
            Set(value As Short)
                sksuperpro.SP_ServerName = value
            End Set
        End Property
        ''' <summary>Sentinel server address from the .ini.</summary>
        Public Property IPAddress As String
            Get
                Return sksuperpro.IPAddress
            End Get
            Set(value As String)
                sksuperpro.IPAddress = value
            End Set
        End Property

        Public MustOverride Function Superpro_Get(ByVal intPro As Integer, ByRef strMessage As String, ByVal intMode As Integer) As Boolean
        Public MustOverride Function Server_Get(ByVal intPro As Integer, ByRef strMessage As String) As Boolean
        Public MustOverride Function File_Check(ByRef strMessage As String) As Boolean
        Public MustOverride Function CheckLicense(ByRef message As String, ByVal isMainte As String) As Boolean

        ''' <summary>
        ''' Looks for a protection device: the SuperPro key (local or on the Sentinel server),
        ''' then HASP4, then LockStar PK. Sets Protection_Type (and License for LockStar PK).
        ''' False with the reason when none answers.
        ''' </summary>
        Public Function Hard_Check(ByRef strMessage As String) As Boolean
            strMessage = ""
            Dim spMessage As String = ""
            If sksuperpro.Open(spMessage) Then
                Protection_Type = LicenseType.Superpro
                Return True
            End If
            Dim haspMessage As String = ""
            Try
                Dim hasp As New SKHasp4.SkHasp4
                If hasp.GetStatus(haspMessage) Then
                    Protection_Type = LicenseType.Hasp4
                    Return True
                End If
            Catch ex As Exception
                haspMessage = ex.Message
            End Try
            Try
                Dim lic As LicenseBase = LicenseManager.Instance.GetLicense(LicenseType.LockStarPk)
                If lic IsNot Nothing AndAlso lic.Exists Then
                    License = lic
                    LicenseManager.Instance.CurrentLicense = lic
                    Protection_Type = LicenseType.LockStarPk
                    Return True
                End If
            Catch ex As Exception
            End Try
            Protection_Type = LicenseType.None
            strMessage = "プロテクタが見つかりません。" & vbCrLf & spMessage & vbCrLf & haspMessage
            Return False
        End Function

        ''' <summary>Gives back the SuperPro sub-licence taken by Open.</summary>
        Public Sub Superpro_ReleaseLicense()
            Dim cell As Short = 0
            Short.TryParse(SUBLICENSEADDRESS, cell)
            sksuperpro.ReleaseLicense(cell)
        End Sub

        ''' <summary>Takes the protector code, keys and user from the licence data of License.</summary>
        Public Overridable Sub SetLicenseInfo()
            If License Is Nothing Then Return
            Dim data As LicenseData = License.GetLicenseData
            Protection_Code = data.シリアル番号
            Encryption_key0 = data.暗号キー1.ToString("X2")
            Encryption_key1 = data.暗号キー2.ToString("X2")
            Encryption_key2 = data.暗号キー3.ToString("X2")
            User_ID = data.ユーザーID
            User_Password = data.ユーザーパスワード
        End Sub

        ''' <summary>SetLicenseInfo, then CheckLicense (isMainte: a missing protection file is let pass).</summary>
        Public Function SetAndCheckLicenseInfo(ByRef strMessage As String, ByVal isMainte As Boolean) As Boolean
            Try
                SetLicenseInfo()
                Return CheckLicense(strMessage, isMainte.ToString)
            Catch ex As Exception
                strMessage = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Encodes a text for the protection file: every character is shifted by the seed
        ''' (byte_START_ASC) plus its position times the step (byte_Len) and written as four hex
        ''' digits. DH reverses it.
        ''' </summary>
        Public Shared Function EH(ByVal byte_Len As Integer, ByVal byte_START_ASC As Integer, ByVal strData As String) As String
            If strData Is Nothing Then Return ""
            Dim sb As New System.Text.StringBuilder
            For i As Integer = 0 To strData.Length - 1
                Dim code As Integer = (AscW(strData(i)) + byte_START_ASC + i * byte_Len) And &HFFFF
                sb.Append(code.ToString("X4"))
            Next
            Return sb.ToString
        End Function

        ''' <summary>Decodes a text written by EH with the same step and seed.</summary>
        Public Shared Function DH(ByVal byte_Len As Integer, ByVal byte_START_ASC As Integer, ByVal strData As String) As String
            If strData Is Nothing Then Return ""
            Dim sb As New System.Text.StringBuilder
            For i As Integer = 0 To strData.Length \ 4 - 1
                Dim code As Integer
                If Not Integer.TryParse(strData.Substring(i * 4, 4), Globalization.NumberStyles.HexNumber, Nothing, code) Then Exit For
                sb.Append(ChrW((code - byte_START_ASC - i * byte_Len) And &HFFFF))
            Next
            Return sb.ToString
        End Function
    End Class
End Namespace
