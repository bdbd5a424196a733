Imports DORVEVIA.Maintenance.NorsaVik

Namespace SkProtection.SkProtection

    ''' <summary>
    ''' The protection (licence) state of the running H2 program, one per process (Instance). Its rights are
    ''' those the protection check found: the program kind (ProKubu), the licensed functions (Pro* flags, 1 =
    ''' licensed), the licensed 歩掛 years (BukaNen) and basic unit prices (KisoTan). Until a check succeeds
    ''' every right is 0 / empty. The check is part 003's (NorsaVik_GI, compiled in this library), whose members these are.
    ''' </summary>
    Partial Public Class SkProtection_GI

        Private Shared ReadOnly _instance As New Lazy(Of SkProtection_GI)(Function() New SkProtection_GI)

        Public Shared ReadOnly Property Instance() As SkProtection_GI
            Get
                Return _instance.Value
            End Get
        End Property

        Private Sub New()
        End Sub

#Region "プロテクト設定"
        ''' <summary>The project ID the protection files and registry keys are named by.</summary>
        Public Property project_id As String = "ct"
        ''' <summary>Suffix of the program's registry key (from the program's INI).</summary>
        Public Property Registry_Name As String = ""
        ''' <summary>The folder of the protection files.</summary>
        Public Property Protection_FilePath As String = AppDomain.CurrentDomain.BaseDirectory
        ''' <summary>The serial read from the protector; 0 while none was read.</summary>
        Public Property Protection_Code As Long = 0
        Public Property Protection_Mode As Short = 0
        ''' <summary>The most users the licence allows; 0 while none was read.</summary>
        Public Property Protection_Use_Same As Short = 0
#End Region

#Region "利用者・権利"
        Public Property User_Code As Integer = 0
        Public Property User_ID As Long = 0
        Public Property User_Name As String = ""
        Public Property ProKubu As Integer = 0
        Public Property ProSeki As Integer = 0
        Public Property ProGazouYomikomi As Integer = 0
        Public Property ProYomi As Integer = 0
        Public Property ProUnit As Integer = 0
        Public Property ProDobokuTanka As Integer = 0
        Public Property ProSekou As Integer = 0
        Public Property ProCO2 As Integer = 0
        Public Property ProWebK As Integer = 0
        Public Property ProSyobun As Integer = 0
        Public Property ProInnsatu As Integer = 0
        Public Property ProKihon As Integer = 0
        Public Property ProAllSet As Integer = 0
        Public Property ProKiniriHaccyuuEtsuran As Integer = 0
        Public Property ProJidoSekisan As Integer = 0
        Public Property ProHikaku As Integer = 0

        ''' <summary>Licensed 歩掛 years, "YYYYMM" each.</summary>
        Public BukaNen() As String = New String() {}
        ''' <summary>Licensed 歩掛 kinds, one per BukaNen entry.</summary>
        Public BukaKou() As String = New String() {}
        ''' <summary>Licensed basic unit prices: year, month, kind, prefecture and district codes, 13 characters each.</summary>
        Public KisoTan() As String = New String() {}
        Public Property WebKenID As String = ""
#End Region

#Region "チェック"
        ''' <summary>The kind of protector the last check found (part 003's LicenseType; None while none was).</summary>
        Public Property Protection_Type As Global.H2.Maintenance.LicenseType = Global.H2.Maintenance.LicenseType.None

        ''' <summary>
        ''' The licence check of the program, run by part 003's protection (NorsaVik_GI, compiled in this library) as
        ''' 003's start-up runs it (H2_ProtectFile.Protect_InitaInitialize): a protector must be found (SuperPro, HASP4
        ''' or LockStar PK: NorsaVik.Hard_Check), the serial, user, version and user count are read where 003 reads
        ''' them (from the SuperPro key, from the LockStar PK licence, from the registry only on the server path 003's
        ''' WithOut setting switches to), and the rights of the protection file are read (File_Check). Unlike the
        ''' maintenance program, which writes that file, the program needs it: a missing file refuses. On success the
        ''' values are taken over here; False with the reason in strMessage.
        ''' </summary>
        Public Function CheckLicense(ByRef strMessage As String) As Boolean
            Dim nv = NorsaVik_GI.Instance
            nv.project_id = project_id
            nv.Registry_Name = Registry_Name
            nv.Protection_FilePath = Protection_FilePath.TrimEnd("\"c, "/"c)
            Try
                If Not License_Read(nv, strMessage) Then Return False
            Catch ex As Exception
                strMessage = ex.Message
                Return False
            End Try
            Protection_Type = nv.Protection_Type
            Protection_Code = nv.Protection_Code
            Protection_Mode = nv.Protection_Mode
            Protection_Use_Same = nv.Protection_Use_Same
            User_Code = nv.User_Code
            User_ID = nv.User_ID
            User_Name = nv.User_Name
            ProKubu = nv.ProKubu
            ProSeki = nv.ProSeki
            ProGazouYomikomi = nv.ProGazouYomikomi
            ProYomi = nv.ProYomi
            ProUnit = nv.ProUnit
            ProDobokuTanka = nv.ProDobokuTanka
            ProSekou = nv.ProSekou
            ProCO2 = nv.ProCO2
            ProWebK = nv.ProWebK
            ProSyobun = nv.ProSyobun
            ProInnsatu = nv.ProInnsatu
            ProKihon = nv.ProKihon
            ProAllSet = nv.ProAllSet
            ProKiniriHaccyuuEtsuran = nv.ProKiniriHaccyuuEtsuran
            ProJidoSekisan = nv.ProJidoSekisan
            ProHikaku = nv.ProHikaku
            BukaNen = If(nv.BukaNen, New String() {})
            BukaKou = If(nv.BukaKou, New String() {})
            KisoTan = If(nv.KisoTan, New String() {})
            WebKenID = If(nv.WebKenID, "")
            Return True
        End Function

        ''' <summary>The steps of 003's start-up check by protector kind, each refusing with its reason.</summary>
        Private Shared Function License_Read(ByVal nv As NorsaVik_GI, ByRef strMessage As String) As Boolean
            If Not nv.Hard_Check(strMessage) Then Return False
            strMessage = ""
            Select Case nv.Protection_Type
                Case Global.H2.Maintenance.LicenseType.Superpro
                    If Not Superpro_Read(nv, strMessage) Then
                        nv.Superpro_ReleaseLicense()
                        Return False
                    End If
                    Return True
                Case Global.H2.Maintenance.LicenseType.LockStarPk
                    ' The licence of the key (serial, keys, user, mode, user count), its version and the file.
                    Return nv.SetAndCheckLicenseInfo(strMessage, False)
                Case Else
                    ' HASP4: the key is the check, as in 003.
                    Return nv.File_Check(strMessage)
            End Select
        End Function

        ''' <summary>
        ''' SuperPro: the serial and keys, then (after the second code of the ini, or the WithOut switch to the server's
        ''' values 003 keeps in the registry) the protection file, the user and the licence words (version, mode, user
        ''' count).
        ''' </summary>
        Private Shared Function Superpro_Read(ByVal nv As NorsaVik_GI, ByRef strMessage As String) As Boolean
            If Not nv.Superpro_Get(SP_Pro_ID.PR_ProtectionID, strMessage, 0) Then Return False
            Dim num As Integer
            If Integer.TryParse(nv.Protection_2Code, num) Then
                nv.Protection_Work = nv.Protection_Code
                nv.Protection_Code = num
            ElseIf nv.Protection_WithOut.Length > 0 Then
                If nv.Protection_WithOut <> NorsaVik.EH(5, 66, nv.Protection_Code.ToString) Then
                    strMessage = "WithOut の設定が不正です、起動できません。"
                    Return False
                End If
                nv.SP_ServerName = 3
                nv.Protection_Type = Global.H2.Maintenance.LicenseType.Server
                Return nv.Server_Get(SP_Pro_ID.PR_ProtectionID, strMessage) AndAlso nv.File_Check(strMessage) AndAlso
                       nv.Server_Get(SP_Pro_ID.PR_UserID, strMessage) AndAlso nv.Server_Get(SP_Pro_ID.PR_MasterFree3, strMessage)
            End If
            Return nv.File_Check(strMessage) AndAlso nv.Superpro_Get(SP_Pro_ID.PR_UserID, strMessage, 0) AndAlso
                   nv.Superpro_Get(SP_Pro_ID.PR_MasterFree3, strMessage, 0)
        End Function
#End Region

    End Class

End Namespace
