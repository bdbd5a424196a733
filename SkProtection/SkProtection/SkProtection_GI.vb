Namespace SkProtection.SkProtection

    ''' <summary>
    ''' The protection (licence) state of the running H2 program, one per process (Instance). Its rights are
    ''' those the protection check found: the program kind (ProKubu), the licensed functions (Pro* flags, 1 =
    ''' licensed), the licensed 歩掛 years (BukaNen) and basic unit prices (KisoTan). Until a check succeeds
    ''' every right is 0 / empty. Written after part 003's NorsaVik_GI, whose members these are.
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
        Public Property Protection_Version As Short = 0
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
        ''' <summary>The kind of protector found (0 none, 1 HASP4; part 003's Hard_Type numbering).</summary>
        Public Property Protection_Type As Short = 0

        ''' <summary>
        ''' Looks for a protector (HASP key on LPT1-3 or USB). True when one is found; otherwise False with the
        ''' reason in strMessage.
        ''' </summary>
        Public Function Hard_Check(ByRef strMessage As String) As Boolean
            strMessage = ""
            For lptNum As Integer = 0 To 3
                Dim keys As Integer = 0
                Dim status As Integer = 0
                Aladdin.Hasp.HaspKey.Hasp(Aladdin.Hasp.HaspService.GetNumOfKeys, 0, lptNum, 0, 0, keys, Nothing, status, Nothing)
                If status <> Aladdin.Hasp.HaspError.HASP_STATUS_OK Then
                    strMessage = "HASP Error: " & status.ToString
                ElseIf keys > 0 Then
                    Protection_Type = 1
                    strMessage = ""
                    Return True
                End If
            Next
            Protection_Type = 0
            If strMessage = "" Then strMessage = "プロテクタが見つかりません。"
            Return False
        End Function

        ''' <summary>
        ''' The licence check: a protector must be present and its licence must have been read (serial and
        ''' user count, Protection_Code / Protection_Use_Same); False with the reason in strMessage.
        ''' </summary>
        Public Function CheckLicense(ByRef strMessage As String) As Boolean
            If Not Hard_Check(strMessage) Then Return False
            If Protection_Code = 0 Then
                strMessage = "プロテクタのシリアル番号が読めません。"
                Return False
            End If
            If Protection_Use_Same = 0 Then
                strMessage = "使用最大ユーザー数が０です。"
                Return False
            End If
            Return True
        End Function
#End Region

    End Class

End Namespace
