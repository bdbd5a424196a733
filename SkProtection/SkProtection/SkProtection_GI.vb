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
        ''' The licence check: a protector must be present and its licence must be read (License_Get: serial and
        ''' user count, Protection_Code / Protection_Use_Same, and the rights); False with the reason in strMessage.
        ''' </summary>
        Public Function CheckLicense(ByRef strMessage As String) As Boolean
            If Not Hard_Check(strMessage) Then Return False
            If Not License_Get(strMessage) Then Return False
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

#Region "ライセンス"
        ''' <summary>The protector's first key pair (hex); the seed the texts of the protection file are written with.</summary>
        Public Property Encryption_key0 As String = ""

        ' One record of the protection file, laid out as part 003 writes it (NorsaVik_GI.ProTec / BugNen / Ksotan,
        ' FilePut in Binary mode): each byte field holds the UTF-16 bytes of a text written with the seed.
        Private Structure BugNen
            Dim Bug_Nen() As Byte
            Dim Bug_Tuk() As Byte
            Dim Bug_Kou() As Byte
        End Structure
        Private Structure Ksotan
            Dim Kso_Nen() As Byte
            Dim Kso_Tuk() As Byte
            Dim Kso_Kub() As Byte
            Dim Kso_Ken() As Byte
            Dim Kso_Tik() As Byte
        End Structure
        Private Structure ProTec
            Dim Usr_Key As Integer
            Dim Usr_Cod() As Byte
            Dim Usr_Nam() As Byte
            Dim Usr_Ken() As Byte
            Dim Usr_Pro() As Byte
            Dim Usr_Dat() As Byte
            Dim Usr_Bug() As BugNen
            Dim Usr_Tan() As Ksotan
        End Structure

        ''' <summary>
        ''' Reads the licence of the protector as part 003 (NorsaVik_GI) keeps it: the protector's values 003 stores
        ''' under HKCU\Software\VB and VBA Program Settings\&lt;project_id&gt;&lt;Registry_Name&gt;\protect (ProCode,
        ''' PassKe0, YuzProd, Version, ProMode, DouYuza, as its Server_Get reads them back), then the user and the
        ''' rights of the protection file (File_Get). False with the reason in strMessage.
        ''' </summary>
        Public Function License_Get(ByRef strMessage As String) As Boolean
            strMessage = ""
            Try
                Dim key As String = "HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & project_id & Registry_Name & "\protect"
                Dim value As Object = Microsoft.Win32.Registry.GetValue(key, "ProCode", Nothing)
                If IsNumeric(value) Then Protection_Code = CLng(value)
                Encryption_key0 = CStr(If(Microsoft.Win32.Registry.GetValue(key, "PassKe0", Nothing), ""))
                value = Microsoft.Win32.Registry.GetValue(key, "YuzProd", Nothing)
                If IsNumeric(value) Then User_ID = CLng(value)
                If CStr(Microsoft.Win32.Registry.GetValue(key, "Version", Nothing)) <> "01" Then
                    strMessage = "バージョンが違います。"
                    Return False
                End If
                value = Microsoft.Win32.Registry.GetValue(key, "ProMode", Nothing)
                If IsNumeric(value) Then Protection_Mode = CShort(value)
                value = Microsoft.Win32.Registry.GetValue(key, "DouYuza", Nothing)
                If IsNumeric(value) Then Protection_Use_Same = CShort(value)
            Catch ex As Exception
                strMessage = ex.Message
                Return False
            End Try
            Return File_Get(strMessage)
        End Function

        ''' <summary>
        ''' The user and rights of the protection file &lt;Protection_FilePath&gt;\&lt;project_id&gt;p&lt;serial:000000&gt;.dat, read as
        ''' part 003's NorsaVik_GI.File_Get reads it: user name and code, the use right, the program kind (ProKubu),
        ''' the function bits (Pro*), the 歩掛 years (BukaNen / BukaKou; "wkn" entries give WebKenID) and the basic
        ''' unit prices (KisoTan). False with the reasons in strMessage.
        ''' </summary>
        Public Function File_Get(ByRef strMessage As String) As Boolean
            strMessage = ""
            Dim strFile As String = IO.Path.Combine(Protection_FilePath, project_id & "p" & Protection_Code.ToString("000000") & ".dat")
            If Not IO.File.Exists(strFile) Then
                strMessage = strFile & "ファイルがありません。"
                Return False
            End If
            Dim pro As New ProTec
            Dim intNow As Integer = FreeFile()
            Try
                FileOpen(intNow, strFile, OpenMode.Binary, OpenAccess.Read)
                If EOF(intNow) Then
                    strMessage = "プロテクトファイル[" & strFile & "]のデータがありません。"
                    Return False
                End If
                FileGet(intNow, pro, RecordNumber:=1)
            Catch ex As Exception
                strMessage = ex.Message
                Return False
            Finally
                FileClose(intNow)
            End Try
            If pro.Usr_Key <> Protection_Code Then
                strMessage = "シリアル番号[" & Protection_Code.ToString("000000") & "]とプロテクトファイル番号[" & pro.Usr_Key.ToString("000000") & "]が違います。"
                Return False
            End If

            Dim seed As Integer = CInt(Val("&H" & Encryption_key0)) And &HFF
            Dim text = Function(data As Byte()) File_Text(data, seed)
            User_Name = text(pro.Usr_Nam)
            Integer.TryParse(text(pro.Usr_Cod), User_Code)
            If text(pro.Usr_Ken) = "False" Then strMessage &= vbCr & "使用権限がありません。"
            Integer.TryParse(text(pro.Usr_Pro), ProKubu)
            Dim bits As Integer
            Integer.TryParse(text(pro.Usr_Dat), bits)
            Dim bit = Function(mask As Integer) If((bits And mask) <> 0, 1, 0)
            ProSeki = 0
            ProUnit = 0
            ProGazouYomikomi = bit(1)
            ProYomi = bit(2)
            ProDobokuTanka = bit(4)
            ProSekou = bit(8)
            ProCO2 = bit(16)
            ProWebK = bit(32)
            ProSyobun = bit(64)
            ProInnsatu = bit(128)
            ProKihon = bit(512)
            ProAllSet = bit(1024)
            ProKiniriHaccyuuEtsuran = bit(2048)
            ProJidoSekisan = bit(4096)
            ProHikaku = bit(8192)

            Dim nen As New List(Of String), kou As New List(Of String)
            For Each b As BugNen In If(pro.Usr_Bug, New BugNen() {})
                Dim k As String = text(b.Bug_Kou)
                If k.StartsWith("wkn") Then
                    WebKenID = k.Substring(3).Trim
                    Continue For
                End If
                If b.Bug_Nen Is Nothing OrElse b.Bug_Nen.Length = 0 Then strMessage &= vbCr & "歩掛年度の使用権限がありません。"
                nen.Add(text(b.Bug_Nen) & text(b.Bug_Tuk))
                kou.Add(k)
            Next
            BukaNen = nen.ToArray
            BukaKou = kou.ToArray
            Dim kiso As New List(Of String)
            For Each t As Ksotan In If(pro.Usr_Tan, New Ksotan() {})
                If t.Kso_Nen Is Nothing OrElse t.Kso_Nen.Length = 0 Then strMessage &= vbCr & "基礎単価の使用権限がありません。"
                kiso.Add(text(t.Kso_Nen) & text(t.Kso_Tuk) & text(t.Kso_Kub) & text(t.Kso_Ken) & text(t.Kso_Tik))
            Next
            KisoTan = kiso.ToArray
            Return strMessage.Length = 0
        End Function

        ''' <summary>A text of the protection file: four hex digits a character, shifted by the seed and 9 a position.</summary>
        Private Shared Function File_Text(ByVal data As Byte(), ByVal seed As Integer) As String
            If data Is Nothing OrElse data.Length = 0 Then Return ""
            Dim strData As String = System.Text.Encoding.Unicode.GetString(data)
            Dim sb As New System.Text.StringBuilder
            For i As Integer = 0 To strData.Length \ 4 - 1
                Dim code As Integer
                If Not Integer.TryParse(strData.Substring(i * 4, 4), Globalization.NumberStyles.HexNumber, Nothing, code) Then Exit For
                sb.Append(ChrW((code - seed - i * 9) And &HFFFF))
            Next
            Return sb.ToString
        End Function
#End Region

    End Class

End Namespace
