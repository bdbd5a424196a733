Imports System.Runtime.InteropServices
Imports System.Security.Cryptography

Namespace DORVEVIA.Maintenance
Public Class LicenseLockStarPk
    Inherits LicenseBase

    '管理者パスワードデフォルト値
    Public Const ADMIN_PASSWORD_DEFAULT As String = "12345678"

    '読込みパスワード
    Public Const READ_PASSWORD As Integer = 6422642

    '書込みパスワード
    Public Const WRITE_PASSWORD As Integer = 6292256
    ''' <summary>
    ''' Holds the security word given to Initialize; ExecInitialSetting makes it the device's admin
    ''' password.
    ''' </summary>
    Private _AdminPasswordSk As String = Nothing

#Region "プロパティ"
    ''' <summary>
    ''' Device identifier passed to the presence, control-area and password calls; a Nothing default
    ''' for a Guid gives Guid.Empty.
    ''' </summary>
    Public Property USBキー番号 As Guid = Nothing
    Public Property 管理者パスワード As String
    ''' <summary>
    ''' Filled from the control area by Initialize or ReadControlArea. ReadData and WriteData pass
    ''' it, with the read or write password, to the user-area calls, so those calls need a
    ''' successful Initialize first.
    ''' </summary>
    Public Property 製品番号 As Guid
    Public Property 読込みパスワード As Integer
    Public Property 書込みパスワード As Integer
    Public Property コントロールエリア生データ As Byte()

    Public Overrides ReadOnly Property Exists As Boolean
        Get
            ' The result comes back through the ByRef argument and stays False if the call leaves
            ' it untouched.
            Dim [boolean] As Boolean = False
            LockStarPkIf.Exists(USBキー番号, [boolean])
            Return [boolean]
        End Get
    End Property


    ''' <summary>
    ''' 現在の管理者パスワード
    ''' </summary>
    Public Property CurrentAdminPassword As String = Nothing

#End Region

    ''' <summary>
    ''' Takes only the first device reported and returns Nothing when the list is Nothing or empty.
    ''' The device is not accessed here, so the caller still has to call Initialize.
    ''' </summary>
    Public Shared Function GetLicense() As LicenseBase

        Dim keyList As List(Of Guid) = Nothing

        LockStarPkIf.GetDevices(keyList)

        If IsNothing(keyList) Then
            Return Nothing
        End If

        If keyList.Count = 0 Then
            Return Nothing
        End If

        Dim usgKeyNo As Guid = keyList(0)
        Dim license As New LicenseLockStarPk(usgKeyNo)

        Return license

    End Function


    ''' <summary>
    ''' Returns Nothing, not an empty list, when no device is found; otherwise one license per
    ''' reported device, in the reported order, none of them initialized.
    ''' </summary>
    Public Shared Function GetAllLicenses() As List(Of LicenseBase)

        Dim keyList As List(Of Guid) = Nothing

        LockStarPkIf.GetDevices(keyList)

        If IsNothing(keyList) Then
            Return Nothing
        End If

        If keyList.Count = 0 Then
            Return Nothing
        End If

        Dim list As New List(Of LicenseBase)

        For Each keyNo In keyList

            Dim license As New LicenseLockStarPk(keyNo)
            list.Add(license)

        Next

        Return list

    End Function


    Public Sub New(usgKeyNo As Guid)
        MyBase.New(LicenseType.LockStarPk)
        Me.USBキー番号 = usgKeyNo
    End Sub


    ''' <summary>
    ''' Called by LicenseBase.Initialize(securityWord). The security word is tried first, and
    ''' success means setup was already done. If that read fails, the default password is tried, and
    ''' success means a new device whose setup is still pending. Either success fills 製品番号 and both
    ''' user-area passwords from the control area, and sets CurrentAdminPassword to the password
    ''' that worked.
    ''' </summary>
    Protected Overrides Sub Initialize()

        If String.IsNullOrEmpty(_SecurityWord) = True Then
            Throw New InvalidOperationException("セキュリティ文字列が設定されていません。")
        End If

        Try

            _AdminPasswordSk = _SecurityWord

            'コントロールエリアにアクセスしてみる(新品でなければパスワードは設定されている)
            ReadControlArea(_AdminPasswordSk)

            CurrentAdminPassword = _AdminPasswordSk

            '上記成功ならイニシャル設定完了扱い
            _InitialSettingCompleted = True
            Return

        Catch ex As Exception
        End Try

        ' The first failure is discarded so that the default password can be tried. Only the
        ' second failure is reported, wrapped as the inner exception.
        Try

            '上記失敗ならデフォルト値でアクセスしてみる(パスワードデフォルト値なら新品)
            ReadControlArea(ADMIN_PASSWORD_DEFAULT)

            CurrentAdminPassword = ADMIN_PASSWORD_DEFAULT

            '上記成功ならイニシャル設定未完了扱い
            _InitialSettingCompleted = False
            _IsInitialized = True

        Catch exSub As Exception
            '上記もだめならエラー
            Throw New InvalidOperationException("コントロールエリアにアクセスできません。", exSub)
        End Try

    End Sub

    ''' <summary>
    ''' Needs Initialize first. The admin password is changed from the default to the security word
    ''' before WriteControlArea, because that write authenticates with CurrentAdminPassword. If any
    ''' step throws, InitialSettingCompleted stays False.
    ''' </summary>
    Public Overrides Sub ExecInitialSetting()

        If InitialSettingCompleted = True Then
            Return
        End If

        ChangeAdminPassword(_AdminPasswordSk)

        SetInitialSettingData()
        WriteControlArea()
        _InitialSettingCompleted = True

    End Sub

    ''' <summary>
    ''' CurrentAdminPassword is updated only after the device reports success, so later control-area
    ''' calls use the password the device accepted.
    ''' </summary>
    Public Sub ChangeAdminPassword(newPassword As String)

        Dim result = LockStarPkIf.ChangeAdminPassword(Me.USBキー番号, Me.CurrentAdminPassword, newPassword, Nothing)

        If result <> LockStarPkIfResult.N_NORMAL_TERMINATION Then
            Throw New InvalidOperationException("パスワードの更新に失敗しました。")
        End If

        Me.CurrentAdminPassword = newPassword

    End Sub

    Public Sub ReadControlArea()
        ReadControlArea(CurrentAdminPassword)
    End Sub

    ''' <summary>
    ''' If the read fails it throws without touching any property. On success it copies the product
    ''' GUID and both passwords, and keeps the whole structure as its marshaled bytes.
    ''' </summary>
    Private Sub ReadControlArea(adminPassword As String)
        Dim controlData As New SKCONTROLDATA
        controlData.Initialize()

        Dim result = LockStarPkIf.ReadControlArea(Me.USBキー番号, adminPassword, controlData)

        If result <> LockStarPkIfResult.N_NORMAL_TERMINATION Then
            Throw New InvalidOperationException("コントロールアリアの読み出しに失敗しました。")
        End If

        Me.製品番号 = controlData.guidDevelop
        Me.読込みパスワード = controlData.dwRdPasswd
        Me.書込みパスワード = controlData.dwWrPasswd
        Me.コントロールエリア生データ = SkContorlDataToBytes(controlData)
    End Sub


    ''' <summary>
    ''' Makes a new GUID on each call, so every completed setup gives the device a new 製品番号. Both
    ''' passwords come from the fixed constants.
    ''' </summary>
    Private Sub SetInitialSettingData()
        Me.製品番号 = Guid.NewGuid
        Me.読込みパスワード = READ_PASSWORD
        Me.書込みパスワード = WRITE_PASSWORD
    End Sub

    ''' <summary>
    ''' Only the product GUID and the two passwords are set, so the key, validation option and dates
    ''' are written as zeros. Authenticates with CurrentAdminPassword, and the raw bytes are
    ''' refreshed only after the write succeeds.
    ''' </summary>
    Public Sub WriteControlArea()
        Dim controlData As New SKCONTROLDATA
        controlData.Initialize()
        controlData.guidDevelop = Me.製品番号
        controlData.dwRdPasswd = Me.読込みパスワード
        controlData.dwWrPasswd = Me.書込みパスワード

        Dim result = LockStarPkIf.WriteControlArea(Me.USBキー番号, Me.CurrentAdminPassword, controlData)

        If result <> LockStarPkIfResult.N_NORMAL_TERMINATION Then
            Throw New InvalidOperationException("コントロールアリアの書き込みに失敗しました。")
        End If

        Me.コントロールエリア生データ = SkContorlDataToBytes(controlData)
    End Sub

    ''' <summary>
    ''' Copies the structure through unmanaged memory so the bytes follow the marshaled layout
    ''' rather than the managed one.
    ''' </summary>
    Private Function SkContorlDataToBytes(controlData As SKCONTROLDATA) As Byte()

        Dim structSize = Marshal.SizeOf(controlData)
        Dim bytes(structSize - 1) As Byte

        Dim hBytesTmp = Marshal.AllocHGlobal(structSize)
        Marshal.StructureToPtr(controlData, hBytesTmp, True)
        Marshal.Copy(hBytesTmp, bytes, 0, structSize)
        Marshal.FreeHGlobal(hBytesTmp)

        Return bytes

    End Function

    ''' <summary>
    ''' userAreaBytes must hold at least Marshal.SizeOf of the structure, which is 64 bytes; any
    ''' bytes beyond that are ignored.
    ''' </summary>
    Private Function UserAreaBytesToStructure(userAreaBytes As Byte()) As LockStarPkUserAreaData

        Dim userStruct As New LockStarPkUserAreaData
        userStruct.Initialize()

        Dim length = Marshal.SizeOf(userStruct)
        Dim ptr = Marshal.AllocHGlobal(length)

        Marshal.Copy(userAreaBytes, 0, ptr, length)
        Dim data = Marshal.PtrToStructure(ptr, GetType(LockStarPkUserAreaData))
        userStruct = If(data Is Nothing, New LockStarPkUserAreaData, CType(data, LockStarPkUserAreaData))

        Marshal.FreeHGlobal(ptr)

        Return userStruct

    End Function

    Private Function UserAreaStructureToBytes(userAreaStructure As LockStarPkUserAreaData) As Byte()

        Dim structSize = Marshal.SizeOf(userAreaStructure)
        Dim bytes(structSize - 1) As Byte

        Dim hBytesTmp = Marshal.AllocHGlobal(structSize)
        Marshal.StructureToPtr(userAreaStructure, hBytesTmp, True)
        Marshal.Copy(hBytesTmp, bytes, 0, structSize)
        Marshal.FreeHGlobal(hBytesTmp)

        Return bytes

    End Function


    ''' <summary>
    ''' Reads the user area using the product number and read password taken from the control area.
    ''' It decodes the first 64 bytes, keeps the full buffer in 生データ, and throws
    ''' InvalidOperationException if the device call fails.
    ''' </summary>
    Public Overrides Function ReadData() As LicenseData

        Dim bytes As Byte() = Nothing

        Dim result = LockStarPkIf.ReadUserArea(Me.製品番号, Me.読込みパスワード, bytes)

        If result <> LockStarPkIfResult.N_NORMAL_TERMINATION Then
            Throw New InvalidOperationException("データの読み出しに失敗しました。")
        End If

        Dim userAreaData = UserAreaBytesToStructure(bytes)

        Dim licenseData As New LicenseData(LicenseType.LockStarPk) With {
            .シリアル番号 = userAreaData.シリアル番号,
            .暗号キー1 = userAreaData.暗号キー1,
            .暗号キー2 = userAreaData.暗号キー2,
            .暗号キー3 = userAreaData.暗号キー3,
            .ユーザーID = userAreaData.ユーザーID,
            .ユーザーパスワード = userAreaData.ユーザーパスワード,
            .土木マスターバージョン = userAreaData.土木マスターバージョン,
            .土木マスターモード = userAreaData.土木マスターモード,
            .土木マスターライセンス = userAreaData.土木マスターライセンス,
            .生データ = bytes
        }

        Return licenseData

    End Function

    ''' <summary>
    ''' Reserved fields are written as zeros, overwriting whatever the device held there. 生データ on
    ''' the argument changes only after the write succeeds, and the cached object in LicenseBase is
    ''' not updated.
    ''' </summary>
    Public Overrides Sub WriteData(licenseData As LicenseData)

        If IsNothing(licenseData) Then
            Throw New ArgumentException("licenseDataがNullです。")
        End If

        Dim userAreaData As New LockStarPkUserAreaData
        userAreaData.Initialize()

        userAreaData.シリアル番号 = licenseData.シリアル番号
        userAreaData.暗号キー1 = licenseData.暗号キー1
        userAreaData.暗号キー2 = licenseData.暗号キー2
        userAreaData.暗号キー3 = licenseData.暗号キー3
        userAreaData.ユーザーID = licenseData.ユーザーID
        userAreaData.ユーザーパスワード = licenseData.ユーザーパスワード
        userAreaData.土木マスターバージョン = licenseData.土木マスターバージョン
        userAreaData.土木マスターモード = licenseData.土木マスターモード
        userAreaData.土木マスターライセンス = licenseData.土木マスターライセンス

        Dim bytes As Byte() = UserAreaStructureToBytes(userAreaData)

        Dim result = LockStarPkIf.WriteUserArea(Me.製品番号, Me.書込みパスワード, bytes)

        If result <> LockStarPkIfResult.N_NORMAL_TERMINATION Then
            Throw New InvalidOperationException("データの書き込みに失敗しました。")
        End If

        licenseData.生データ = bytes

    End Sub

End Class
End Namespace
