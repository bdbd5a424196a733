' Reads and checks license data for the "ct" project through one lazily created instance of a
' class derived from NorsaVik. Superpro_Get reads three 4-digit hex words through sksuperpro.Read,
' splits them into the protection code, user ID and password, or version, mode and user count, and
' may mirror them into HKCU registry values that Server_Get later reads back. File_Check makes
' sure the per-serial .dat file exists and is not older than the master file, copying the matching
' record via File_AddNew if needed. It then runs File_Get, File_Kso and File_Nen in that order,
' each only while strMessage is still empty, so each works on the arrays the previous one filled.
' CheckLicense strings the ID checks, the file check and the LicenseData values together.
#Region "Imports"
Imports DORVEVIA.Maintenance.NorsaVik
Imports DORVEVIA.Maintenance
Imports System.Text
Imports Newtonsoft.Json
#End Region

Namespace DORVEVIA.Maintenance.NorsaVik
Public Class NorsaVik_GI
    Inherits NorsaVik

    ''' <summary>
    ''' Lazy(Of T) defaults to thread-safe creation, so the private constructor runs once even if
    ''' Instance is first read from several threads at the same time.
    ''' </summary>
    Private Shared ReadOnly _instance As New Lazy(Of NorsaVik_GI)(Function() New NorsaVik_GI)

    Public Shared ReadOnly Property Instance() As NorsaVik_GI
        Get
            Return _instance.Value
        End Get
    End Property
    ''' <summary>
    ''' project_id becomes part of the registry key path and of every .dat file name. For example,
    ''' code 123 gives "ctp000123.dat" and the master file is "ctp.dat".
    ''' </summary>
    Private Sub New()
        project_id = "ct"
        SUBLICENSEADDRESS = "35"
    End Sub


    ''' <summary>
    ''' Protection_Mode and Protection_Use_Same are filled by Superpro_Get, Server_Get or
    ''' SetLicenseInfo. A user count of 0 makes every one of those checks fail.
    ''' </summary>
    Public Property Protection_Version As Int16 = 0
    Public Property Protection_Mode As Int16 = 0

    Public Property Protection_Use_Same As Int16 = 0

    Public Property Protection_Use_Rights As Boolean = False
    ''' <summary>
    ''' Base path for the master and per-serial .dat files that File_Check, File_AddNew and File_Get
    ''' build by appending "\" and a file name.
    ''' </summary>
    Public Property Protection_FilePath As String = Me.GetType.Assembly.Location

    ''' <summary>
    ''' User_Code and User_Name come from the decoded Usr_Cod and Usr_Nam of the matching record in
    ''' File_Get. User_Code is also compared against Protection_Work in User_ID_Check.
    ''' </summary>
    Public Property User_Code As Integer = 0
    Public Property User_Name As String = ""
    ''' <summary>
    ''' ProKubu holds the decoded Usr_Pro number. The remaining Pro* flags are 0 or 1, set from bits
    ''' of the decoded Usr_Dat value in File_Get; ProSeki and ProUnit are always reset to 0 there.
    ''' </summary>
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
    ''' <summary>
    ''' Set_Structure stores each field as Unicode bytes of EH output, and File_Get turns them back
    ''' into text with DH. A Bug_Kou whose decoded text starts with "wkn" carries WebKenID rather
    ''' than a period entry.
    ''' </summary>
    Public Structure BugNen
        Dim Bug_Nen() As Byte
        Dim Bug_Tuk() As Byte
        Dim Bug_Kou() As Byte
    End Structure
    ''' <summary>
    ''' The five parts are formatted with widths 4, 2, 2, 2 and 3 in Set_Structure. Joined in
    ''' File_Get, they give the 13-character KisoTan entries that File_Kso slices.
    ''' </summary>
    Public Structure Ksotan
        Dim Kso_Nen() As Byte
        Dim Kso_Tuk() As Byte
        Dim Kso_Kub() As Byte
        Dim Kso_Ken() As Byte
        Dim Kso_Tik() As Byte
    End Structure
    ''' <summary>
    ''' One record of the master and per-serial files, read and written whole with FileGet/FilePut.
    ''' Usr_Key is the plain serial number that File_AddNew and File_Get match against
    ''' Protection_Code.
    ''' </summary>
    Public Structure ProTec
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
    ''' BukaNen and BukaKou are parallel arrays with one entry per non-"wkn" Usr_Bug. File_Nen may
    ''' replace them and reorders both in step. KisoTan gets one 13-character entry per Usr_Tan,
    ''' which File_Kso may extend.
    ''' </summary>
    Public BukaNen() As String
    Public BukaKou() As String
    Public KisoTan() As String
    Public Property WebKenID As String


    ''' <summary>
    ''' Shared working record, overwritten by File_AddNew while it scans, by File_Get when it reads,
    ''' and by Set_Structure when it builds one.
    ''' </summary>
    Public Pro As ProTec
    Public Overrides Function Superpro_Get(ByVal intPro As Integer, ByRef strMessage As String, ByVal intMode As Integer) As Boolean
        Dim strData As String = "", strData_All As String = "", intNow As Integer

        strMessage = ""
        Try
            ' The three words come from computed addresses. With intPro = -1 they are 12, 29 and
            ' 46. Otherwise they are (i+1)*16+intPro, so intPro = 2 reads 18, 34 and 50.
            For i As Int16 = 0 To 2
                If intPro = -1 Then
                    intNow = i * 16 + (i + 12)
                Else
                    intNow = (i + 1) * 16 + intPro
                End If

                If sksuperpro.Read(strMessage, intNow, strData) = SP_AccessType.accessOK Then
                    ' Left-padding and then taking the last four characters normalises each word
                    ' to exactly 4 hex digits. "A3" becomes "00A3", so strData_All always ends up
                    ' 12 characters long after three good reads.
                    strData = "0000" & strData
                    strData_All &= strData.Substring(strData.Length - 4)
                Else
                    Return False
                End If
            Next

            strMessage = ""
            Select Case intPro
                Case SP_Pro_ID.PR_ProtectionID
                    ' The first 6 hex digits are the serial, e.g. "01E240" gives 123456. Digit
                    ' pairs 7–8, 9–10 and 11–12 are kept as text in the three key fields.
                    Protection_Code = CLng("&H" & Mid(strData_All, 1, 6))
                    ' Protection_ID_Check returns True on a mismatch, so True here means stop with
                    ' its message.
                    If Protection_ID_Check(strMessage) Then Return False
                    Encryption_key0 = Mid(strData_All, 7, 2)
                    Encryption_key1 = Mid(strData_All, 9, 2)
                    Encryption_key2 = Mid(strData_All, 11, 2)
                Case SP_Pro_ID.PR_UserID
                    User_ID = CLng("&H" & Mid(strData_All, 1, 6))
                    If User_ID_Check(strMessage) Then Return False
                    User_Password = CLng("&H" & Mid(strData_All, 7, 6))
                Case SP_Pro_ID.PR_MasterFree3
                    ' Digits 1–2 must be "01". Digits 3–4 give the mode and digits 9–12 the user
                    ' count; digits 5–8 are not read.
                    If Mid(strData_All, 1, 2) <> "01" Then
                        strMessage = "バージョンが違います。"
                        Return False
                    End If
                    Protection_Mode = CLng("&H" & Mid(strData_All, 3, 2))
                    ' Protection_Use_Same is Int16, so a count above 7FFF raises an overflow here,
                    ' which the Catch turns into a False return with the exception text.
                    Protection_Use_Same = CLng("&H" & Mid(strData_All, 9, 4))
                    If Protection_Use_Same = 0 Then
                        strMessage = "使用最大ユーザー数が０です。"
                        Return False
                    End If
            End Select

            ' Registry mirroring is skipped entirely when Protection_WithOut equals the EH value
            ' computed from the current Protection_Code.
            If Protection_WithOut <> EH(5, 66, Protection_Code.ToString) Then
                ' Values are written only for SP_ServerName of 3 or more, or for test mode with
                ' intMode 0. In every other case the protect subkey is removed, and passing False
                ' means a missing subkey raises no error.
                If (sksuperpro.SP_ServerName >= 3) Or ((Protection_Test = 1) And (intMode = 0)) Then
                    Select Case intPro
                        Case SP_Pro_ID.PR_ProtectionID
                            ' This key is where VB's SaveSetting/GetSetting keep data for
                            ' application name project_id & Registry_Name and section "protect".
                            ' Server_Get reads these same value names.
                            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & project_id & Registry_Name & "\protect", "ProCode", Protection_Code.ToString)
                            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & project_id & Registry_Name & "\protect", "PassKe0", Encryption_key0)
                            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & project_id & Registry_Name & "\protect", "PassKe1", Encryption_key1)
                            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & project_id & Registry_Name & "\protect", "PassKe2", Encryption_key2)
                        Case SP_Pro_ID.PR_UserID
                            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & project_id & Registry_Name & "\protect", "YuzProd", User_ID.ToString)
                            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & project_id & Registry_Name & "\protect", "YuzPass", User_Password.ToString)
                        Case SP_Pro_ID.PR_MasterFree3
                            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & project_id & Registry_Name & "\protect", "Version", Mid(strData_All, 1, 2))
                            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & project_id & Registry_Name & "\protect", "ProMode", Protection_Mode.ToString)
                            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & project_id & Registry_Name & "\protect", "DouYuza", Protection_Use_Same.ToString)
                    End Select
                Else
                    My.Computer.Registry.CurrentUser.DeleteSubKey("Software\VB and VBA Program Settings\" & project_id & Registry_Name & "\protect", False)
                End If
            End If
        Catch ex As Exception
            strMessage = ex.Message
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Registry counterpart of Superpro_Get. It reads the values that Superpro_Get saved for the
    ''' same intPro and applies the same ID, version and user-count checks.
    ''' </summary>
    Public Overrides Function Server_Get(ByVal intPro As Integer, ByRef strMessage As String) As Boolean
        Dim strCommand As String

        strMessage = ""
        Try
            Select Case intPro
                Case SP_Pro_ID.PR_ProtectionID
                    ' GetValue yields Nothing when the key is missing. IsNumeric(Nothing) is
                    ' False, so a missing or non-numeric value leaves Protection_Code as it was
                    ' before the ID check.
                    strCommand = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & project_id & Registry_Name & "\protect", "ProCode", Nothing)
                    If IsNumeric(strCommand) Then Protection_Code = CLng(strCommand)
                    If Protection_ID_Check(strMessage) Then Return False
                    strCommand = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & project_id & Registry_Name & "\protect", "PassKe0", Nothing)
                    ' The key strings are copied as they are, including Nothing when the value is
                    ' absent.
                    Encryption_key0 = strCommand
                    strCommand = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & project_id & Registry_Name & "\protect", "PassKe1", Nothing)
                    Encryption_key1 = strCommand
                    strCommand = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & project_id & Registry_Name & "\protect", "PassKe2", Nothing)
                    Encryption_key2 = strCommand
                Case SP_Pro_ID.PR_UserID
                    strCommand = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & project_id & Registry_Name & "\protect", "YuzProd", Nothing)
                    If IsNumeric(strCommand) Then User_ID = CLng(strCommand)
                    If User_ID_Check(strMessage) Then Return False
                    strCommand = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & project_id & Registry_Name & "\protect", "YuzPass", Nothing)
                    ' A missing or non-numeric password keeps the previous User_Password, and the
                    ' method still returns True.
                    If Not IsNumeric(strCommand) Then Exit Select
                    User_Password = CLng(strCommand)
                Case SP_Pro_ID.PR_MasterFree3
                    strCommand = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & project_id & Registry_Name & "\protect", "Version", Nothing)
                    ' A missing Version value compares as an empty string, so it fails this check
                    ' just as a wrong version does.
                    If strCommand <> "01" Then
                        strMessage = "バージョンが違います。"
                        Return False
                    End If
                    strCommand = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & project_id & Registry_Name & "\protect", "ProMode", Nothing)
                    If IsNumeric(strCommand) Then Protection_Mode = CInt(strCommand)
                    strCommand = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & project_id & Registry_Name & "\protect", "DouYuza", Nothing)
                    If IsNumeric(strCommand) Then Protection_Use_Same = CLng(strCommand)
                    If Protection_Use_Same = 0 Then
                        strMessage = "使用最大ユーザー数が０です。"
                        Return False
                    End If
            End Select
        Catch ex As Exception
            strMessage = ex.Message
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Returns True only when the per-serial file is ready and File_Get, File_Kso and File_Nen all
    ''' ran without setting strMessage.
    ''' </summary>
    Public Overrides Function File_Check(ByRef strMessage As String) As Boolean
        strMessage = ""
        Dim strPath As String
        Dim strPath_Pro As String

        Try
            strPath = Protection_FilePath & "\" & project_id & "p" & Protection_Code.ToString("000000") & ".dat"
            If System.IO.File.Exists(strPath) Then
                strPath_Pro = Protection_FilePath & "\" & project_id & "p.dat"
                If System.IO.File.Exists(strPath_Pro) Then
                    ' A master file newer than the per-serial copy means the copy is stale. It is
                    ' deleted and rebuilt from the master's matching record.
                    If System.IO.File.GetLastWriteTime(strPath_Pro) > System.IO.File.GetLastWriteTime(strPath) Then
                        System.IO.File.Delete(strPath)
                        If File_AddNew(strMessage) Then

                        End If
                    End If
                End If
            Else
                strMessage = strPath & "ファイルがありません。"
            End If
            ' A non-empty message here comes from a missing per-serial file or a failed rebuild.
            ' File_AddNew clears strMessage on entry, so on success the chain below goes on.
            If strMessage.Length > 0 Then File_AddNew(strMessage)
            If strMessage.Length = 0 Then File_Get(strMessage)
            If strMessage.Length = 0 Then File_Kso(strMessage)
            If strMessage.Length = 0 Then File_Nen(strMessage)

        Catch ex As Exception
            strMessage = ex.Message
            Return False
        End Try
        Return strMessage.Length = 0
    End Function
    ''' <summary>
    ''' Copies the record whose Usr_Key equals Protection_Code from the master file into a new
    ''' per-serial file, writing at most one record.
    ''' </summary>
    Public Function File_AddNew(ByRef strMessage As String) As Boolean
        Dim intNow As Integer, TmpPro As ProTec
        Dim strFile As String, strFile_Pro As String

        strMessage = ""
        Try
            strFile_Pro = Protection_FilePath & "\" & project_id & "p.dat"
            strFile = Protection_FilePath & "\" & project_id & "p" & Protection_Code.ToString("000000") & ".dat"
            If System.IO.File.Exists(strFile_Pro) Then
                intNow = FreeFile()
                FileOpen(intNow, strFile_Pro, OpenMode.Binary, OpenAccess.Read)
                ' An empty master file writes nothing, leaves strMessage empty and returns True;
                ' File_Get then reports that the per-serial file has no data.
                If EOF(intNow) = False Then
                    Dim intNow_New As Integer
                    intNow_New = FreeFile()
                    FileOpen(intNow_New, strFile, OpenMode.Binary, OpenAccess.Write)
                    ' RecordNumber:=1 rewinds to the start. Later FileGet calls continue
                    ' sequentially from the current position.
                    FileGet(intNow, Pro, RecordNumber:=1)
                    Do Until EOF(intNow)
                        ' Records are read one after another until the serial matches. Exit Do
                        ' stops after the first match, so duplicate serials further on are
                        ' ignored.
                        If Pro.Usr_Key = Protection_Code Then
                            FilePut(intNow_New, Pro)
                            Exit Do
                        Else
                            FileGet(intNow, Pro)
                        End If
                    Loop
                    ' Reaching end of file after the loop is treated as "serial not found".
                    If EOF(intNow) Then
                        strMessage = "対象シリアル番号[" & Protection_Code.ToString("000000") & "]がありません。"
                    End If
                    FileClose(intNow_New)
                End If
                FileClose(intNow)
            Else
                strMessage = "プロテクトファイル[" & strFile_Pro & "]がありません。"
            End If
        Catch ex As Exception
            strMessage = ex.Message
            Return False
        End Try
        Return strMessage.Length = 0
    End Function
    Public Function File_Get(ByRef strMessage As String) As Boolean
        Dim intNow As Integer, strData As String
        Dim strFile As String, byte_Len As Byte, byte_START_ASC As Byte
        Dim i_Bug_Nen As Integer, i_Count As Integer
        Dim lngDate As Integer

        Try
            byte_Len = 9
            ' The two hex digits of Encryption_key0 become the start value passed to DH with
            ' length 9. For example, "1F" gives 31.
            byte_START_ASC = Val("&H" & Encryption_key0)

            strFile = Protection_FilePath & "\" & project_id & "p" & Protection_Code.ToString("000000") & ".dat"
            intNow = FreeFile()
            FileOpen(intNow, strFile, OpenMode.Binary, OpenAccess.Read)

            If EOF(intNow) = False Then
                ' Only the first record is read. It must carry Protection_Code, or message 379
                ' reports both numbers.
                FileGet(intNow, Pro, RecordNumber:=1)

                If Pro.Usr_Key = Protection_Code Then
                    strData = System.Text.Encoding.Unicode.GetString(Pro.Usr_Nam)
                    User_Name = DH(byte_Len, byte_START_ASC, strData)
                    strData = System.Text.Encoding.Unicode.GetString(Pro.Usr_Cod)
                    ' TryParse sets User_Code to 0 when the decoded text is not a number.
                    Integer.TryParse(DH(byte_Len, byte_START_ASC, strData), User_Code)

                    strData = System.Text.Encoding.Unicode.GetString(Pro.Usr_Ken)
                    ' A decoded "False" adds a message but decoding goes on. The whole call still
                    ' fails, because the method returns True only with an empty message.
                    If DH(byte_Len, byte_START_ASC, strData) = "False" Then
                        strMessage &= vbCr & "使用権限がありません。"
                    End If
                    strData = System.Text.Encoding.Unicode.GetString(Pro.Usr_Pro)
                    Integer.TryParse(DH(byte_Len, byte_START_ASC, strData), ProKubu)
                    Dim int_Pro As Integer
                    strData = System.Text.Encoding.Unicode.GetString(Pro.Usr_Dat)
                    Integer.TryParse(DH(byte_Len, byte_START_ASC, strData), int_Pro)
                    ProSeki = 0
                    ' CInt(True) is -1 in VB, so Math.Abs turns each bit test into 0 or 1. For
                    ' example, int_Pro = 37 (1+4+32) sets ProGazouYomikomi, ProDobokuTanka and
                    ' ProWebK to 1 and the others to 0. Bit 256 is not read.
                    ProGazouYomikomi = Math.Abs(CInt((int_Pro And 1) > 0))
                    ProYomi = Math.Abs(CInt((int_Pro And 2) > 0))
                    ProUnit = 0
                    ProDobokuTanka = Math.Abs(CInt((int_Pro And 4) > 0))
                    ProSekou = Math.Abs(CInt((int_Pro And 8) > 0))
                    ProCO2 = Math.Abs(CInt((int_Pro And 16) > 0))
                    ProWebK = Math.Abs(CInt((int_Pro And 32) > 0))
                    ProSyobun = Math.Abs(CInt((int_Pro And 64) > 0))
                    ProInnsatu = Math.Abs(CInt((int_Pro And 128) > 0))
                    ProKihon = Math.Abs(CInt((int_Pro And 512) > 0))
                    ProAllSet = Math.Abs(CInt((int_Pro And 1024) > 0))
                    ProKiniriHaccyuuEtsuran = IIf((int_Pro And 2048) > 0, 1, 0)
                    ProJidoSekisan = IIf((int_Pro And 4096) > 0, 1, 0)
                    ProHikaku = IIf((int_Pro And 8192) > 0, 1, 0)

                    ' The first pass counts the "wkn" entries so they can be left out of the
                    ' arrays. WebKenID takes the trimmed text after the first three characters; if
                    ' there are several, the last one wins.
                    i_Bug_Nen = 0
                    For i_Count = 0 To UBound(Pro.Usr_Bug)
                        strData = System.Text.Encoding.Unicode.GetString(Pro.Usr_Bug(i_Count).Bug_Kou)
                        If Left(DH(byte_Len, byte_START_ASC, strData), 3) = "wkn" Then
                            WebKenID = Trim(Mid(DH(byte_Len, byte_START_ASC, strData), 4))
                            i_Bug_Nen += 1
                        End If
                    Next

                    ' The arrays get one slot per non-"wkn" entry. For example, 5 entries (UBound
                    ' 4) with one "wkn" gives ReDim(3), which is 4 slots.
                    ReDim BukaNen(UBound(Pro.Usr_Bug) - i_Bug_Nen)
                    ReDim BukaKou(UBound(Pro.Usr_Bug) - i_Bug_Nen)
                    i_Bug_Nen = 0
                    ' Subtracting the running "wkn" count compacts the indexes. With "wkn" at
                    ' position 1, entry 2 lands in slot 1.
                    For i_Count = 0 To UBound(Pro.Usr_Bug)
                        strData = System.Text.Encoding.Unicode.GetString(Pro.Usr_Bug(i_Count).Bug_Kou)
                        If Left(DH(byte_Len, byte_START_ASC, strData), 3) = "wkn" Then
                            i_Bug_Nen += 1
                        Else
                            strData = System.Text.Encoding.Unicode.GetString(Pro.Usr_Bug(i_Count).Bug_Nen)
                            ' An empty byte array decodes to "", which means no year was stored.
                            ' This happens for the placeholder entry Set_Structure leaves when it
                            ' has no period rows.
                            If Len(strData) <> 0 Then
                                BukaNen(i_Count - i_Bug_Nen) = DH(byte_Len, byte_START_ASC, strData)
                            Else
                                strMessage &= vbCr & "歩掛年度の使用権限がありません。"
                            End If
                            strData = System.Text.Encoding.Unicode.GetString(Pro.Usr_Bug(i_Count).Bug_Tuk)
                            If Len(strData) <> 0 Then
                                ' Each BukaNen entry becomes the decoded year text followed by the
                                ' decoded second part. File_Nen reads its first four characters as
                                ' the year and the rest as a month or marker.
                                BukaNen(i_Count - i_Bug_Nen) = BukaNen(i_Count - i_Bug_Nen) & DH(byte_Len, byte_START_ASC, strData)
                            End If
                            strData = System.Text.Encoding.Unicode.GetString(Pro.Usr_Bug(i_Count).Bug_Kou)
                            If Len(strData) <> 0 Then
                                BukaKou(i_Count - i_Bug_Nen) = DH(byte_Len, byte_START_ASC, strData)
                            End If
                        End If
                    Next

                    Dim lngTmpValue As Long, strTmpValue As String, lngDay As Long
                    ' Each KisoTan entry concatenates the five decoded parts in storage order.
                    ' File_Kso depends on this order, reading characters 7–8 as the Kso_Kub code.
                    ReDim KisoTan(UBound(Pro.Usr_Tan))
                    For i_Count = 0 To UBound(Pro.Usr_Tan)
                        strData = System.Text.Encoding.Unicode.GetString(Pro.Usr_Tan(i_Count).Kso_Nen)
                        If Len(strData) <> 0 Then
                            KisoTan(i_Count) = DH(byte_Len, byte_START_ASC, strData)
                        Else
                            strMessage &= vbCr & "基礎単価の使用権限がありません。"
                        End If
                        strData = System.Text.Encoding.Unicode.GetString(Pro.Usr_Tan(i_Count).Kso_Tuk)
                        If Len(strData) <> 0 Then
                            KisoTan(i_Count) = KisoTan(i_Count) & DH(byte_Len, byte_START_ASC, strData)
                        End If

                        strData = System.Text.Encoding.Unicode.GetString(Pro.Usr_Tan(i_Count).Kso_Kub)
                        If Len(strData) <> 0 Then
                            KisoTan(i_Count) = KisoTan(i_Count) & DH(byte_Len, byte_START_ASC, strData)
                        End If
                        strData = System.Text.Encoding.Unicode.GetString(Pro.Usr_Tan(i_Count).Kso_Ken)
                        If Len(strData) <> 0 Then
                            KisoTan(i_Count) = KisoTan(i_Count) & DH(byte_Len, byte_START_ASC, strData)
                        End If
                        strData = System.Text.Encoding.Unicode.GetString(Pro.Usr_Tan(i_Count).Kso_Tik)
                        If Len(strData) <> 0 Then
                            KisoTan(i_Count) = KisoTan(i_Count) & DH(byte_Len, byte_START_ASC, strData)
                        End If
                    Next
                Else
                    strMessage &= vbCr & "シリアル番号[" & Protection_Code.ToString("000000") & "]とプロテクトファイル番号[" & Pro.Usr_Key.ToString("000000") & "]が違います。"
                End If
            Else
                strMessage &= vbCr & "プロテクトファイル[" & strFile & "]のデータがありません。"
            End If
            FileClose(intNow)
        Catch ex As Exception
            strMessage = ex.Message
            Return False
        End Try
        Return strMessage.Length = 0
    End Function
    ''' <summary>
    ''' Pairs up KisoTan entries that are identical except for the code in characters 7–8: "00" with
    ''' "01", "62" with "63", and "50" with "51". For each pair it appends generated entries with
    ''' other codes. It sets strMessage only on an exception.
    ''' </summary>
    Public Function File_Kso(ByRef strMessage As String) As Boolean
        Dim i_Kobetu As Integer, i_Sure As Integer, i_Kobetu_KY As Integer
        Dim strKobetu As String, strSure As String, strKobetu_KY As String
        Dim aryKisoTmp() As String
        Dim i_Max As Integer

        Try
            strKobetu = ""
            strSure = ""
            strKobetu_KY = ""
            i_Max = CInt(KisoTan.Count - 1)
            ReDim aryKisoTmp(i_Max)

            For i As Integer = 0 To CInt(KisoTan.Count - 1)
                aryKisoTmp(i) = KisoTan(i)
                ' Replacing characters 7–8 with "??" in both candidates compares everything except
                ' the code. Only the first matching partner counts, and the masked 13-character
                ' string is queued for expansion.
                If Mid(KisoTan(i), 7, 2) = "00" Then
                    Dim strtmp_1 As String = KisoTan(i)
                    Mid(strtmp_1, 7, 2) = "??"
                    For j As Integer = 0 To CInt(KisoTan.Count - 1)
                        If Mid(KisoTan(j), 7, 2) = "01" Then
                            Dim strtmp_2 As String = KisoTan(j)
                            Mid(strtmp_2, 7, 2) = "??"
                            If strtmp_1 = strtmp_2 Then
                                strKobetu &= strtmp_1
                                i_Kobetu += 1
                                Exit For
                            End If
                        End If
                    Next
                End If
                If Mid(KisoTan(i), 7, 2) = "62" Then
                    Dim strtmp_1 As String = KisoTan(i)
                    Mid(strtmp_1, 7, 2) = "??"
                    For j As Integer = 0 To CInt(KisoTan.Count - 1)
                        If Mid(KisoTan(j), 7, 2) = "63" Then
                            Dim strtmp_2 As String = KisoTan(j)
                            Mid(strtmp_2, 7, 2) = "??"
                            If strtmp_1 = strtmp_2 Then
                                strSure &= strtmp_1
                                i_Sure += 1
                                Exit For
                            End If
                        End If
                    Next
                End If
                If Mid(KisoTan(i), 7, 2) = "50" Then
                    Dim strtmp_1 As String = KisoTan(i)
                    Mid(strtmp_1, 7, 2) = "??"
                    For j As Integer = 0 To UBound(KisoTan)
                        If Mid(KisoTan(j), 7, 2) = "51" Then
                            Dim strtmp_2 As String = KisoTan(j)
                            Mid(strtmp_2, 7, 2) = "??"
                            If strtmp_1 = strtmp_2 Then
                                strKobetu_KY &= strtmp_1
                                i_Kobetu_KY += 1
                                Exit For
                            End If
                        End If
                    Next
                End If
            Next

            If i_Kobetu > 0 Or i_Sure > 0 Then
                ' ReDim without Preserve empties KisoTan, so the original entries are copied back
                ' from aryKisoTmp. aryKisoTmp is resized to match so the next block can copy from
                ' it again.
                ReDim KisoTan(i_Max + i_Kobetu * 10 + i_Sure * 10)
                For i As Integer = 0 To i_Max
                    KisoTan(i) = aryKisoTmp(i)
                Next
                ReDim aryKisoTmp(i_Max + i_Kobetu * 10 + i_Sure * 10)
                For i As Integer = 0 To i_Max
                    aryKisoTmp(i) = KisoTan(i)
                Next

                ' Each "00"/"01" pair adds ten entries with codes 70–79, and each "62"/"63" pair
                ' then adds codes 80–89. For example, 5 entries (i_Max 4) with one 00/01 pair grow
                ' to 15, with indexes 5–14 carrying codes 70–79.
                For i As Integer = 1 To i_Kobetu
                    Dim strkobetu_bk As String = Mid(strKobetu, (i - 1) * 13 + 1, 13)
                    For j As Integer = 0 To 9
                        Mid(strkobetu_bk, 7, 2) = Format(j + 70, "00")
                        KisoTan(i_Max + (i - 1) * 10 + j + 1) = strkobetu_bk
                        aryKisoTmp(i_Max + (i - 1) * 10 + j + 1) = strkobetu_bk
                    Next j
                Next i
                ' i_Max is moved past the block just added so the next group appends after it
                ' rather than overwriting it.
                i_Max += i_Kobetu * 10
                For i As Integer = 1 To i_Sure
                    Dim strsure_bk As String = Mid(strSure, (i - 1) * 13 + 1, 13)
                    For j As Integer = 0 To 9
                        Mid(strsure_bk, 7, 2) = Format(j + 80, "00")
                        KisoTan(i_Max + (i - 1) * 10 + j + 1) = strsure_bk
                        aryKisoTmp(i_Max + (i - 1) * 10 + j + 1) = strsure_bk
                    Next j
                Next
                i_Max += i_Sure * 10
            End If
            If (i_Kobetu_KY > 0) Then
                ' Each "50"/"51" pair adds four entries with codes 55, 57, 58 and 59, after
                ' everything appended above.
                ReDim KisoTan(i_Max + (i_Kobetu_KY * 4))
                For i As Integer = 0 To i_Max
                    KisoTan(i) = aryKisoTmp(i)
                Next
                ReDim aryKisoTmp(i_Max + (i_Kobetu_KY * 4))
                For i As Integer = 0 To i_Max
                    aryKisoTmp(i) = KisoTan(i)
                Next
                For i As Integer = 1 To i_Kobetu_KY
                    Dim strKobetu_KY_bk As String = Mid(strKobetu_KY, (i - 1) * 13 + 1, 13)
                    For j As Integer = 0 To 3
                        Dim nValue As Integer = Choose(j + 1, 55, 57, 58, 59)
                        Mid(strKobetu_KY_bk, 7, 2) = Format(nValue, "00")
                        KisoTan(i_Max + ((i - 1) * 4) + j + 1) = strKobetu_KY_bk
                        aryKisoTmp(i_Max + ((i - 1) * 4) + j + 1) = strKobetu_KY_bk
                    Next
                Next i
            End If

        Catch ex As Exception
            strMessage = ex.Message
            Return False
        End Try
        Return strMessage.Length = 0
    End Function
    ''' <summary>
    ''' Optionally replaces the period list with a generated table, then moves marker entries ahead
    ''' of the same year's month entries, keeping BukaKou aligned with BukaNen.
    ''' </summary>
    Public Function File_Nen(ByRef strMessage As String) As Boolean
        Dim i_Year As Integer, i_Month As Integer, i_Sort As Integer
        Dim year_i As Integer

        Try
            For i As Integer = 0 To CInt(BukaNen.Count - 1)
                ' Any "999999" entry throws away the stored list. It is replaced by a table built
                ' from today's year, and every BukaKou entry becomes 64 "1" characters.
                If BukaNen(i) = "999999" Then
                    ReDim BukaNen(43), BukaKou(43)
                    ' For years -4 to -2 there are markers "15" and "25", or "31" before 2014,
                    ' plus April and October. In 2024, year 2020 gives "202015", "202025",
                    ' "202004" and "202010". When all years are 2014 or later, the 44 slots fill
                    ' exactly: 12 + 28 + 4.
                    For year_i = -4 To -2
                        If Today.Year + year_i < 2014 Then
                            BukaNen(i_Year) = Today.Year + year_i & "31"
                            BukaKou(i_Year) = New String("1"c, 64)
                            i_Year += 1
                        Else
                            BukaNen(i_Year) = Today.Year + year_i & "15"
                            BukaKou(i_Year) = New String("1"c, 64)
                            i_Year += 1
                            BukaNen(i_Year) = Today.Year + year_i & "25"
                            BukaKou(i_Year) = New String("1"c, 64)
                            i_Year += 1
                        End If
                        BukaNen(i_Year) = Format(DateSerial(Today.Year + year_i, 4, 1), "yyyyMM")
                        BukaKou(i_Year) = New String("1"c, 64)
                        i_Year += 1
                        BukaNen(i_Year) = Format(DateSerial(Today.Year + year_i, 10, 1), "yyyyMM")
                        BukaKou(i_Year) = New String("1"c, 64)
                        i_Year += 1
                    Next
                    ' The previous and current year get their markers plus every month from April
                    ' to March of the following year, which is 14 entries per year when both
                    ' markers apply.
                    For year_i = -1 To 0
                        If Today.Year + year_i < 2014 Then
                            BukaNen(i_Year) = Today.Year + year_i & "31"
                            BukaKou(i_Year) = New String("1"c, 64)
                            i_Year += 1
                        Else
                            BukaNen(i_Year) = Today.Year + year_i & "15"
                            BukaKou(i_Year) = New String("1"c, 64)
                            i_Year += 1
                            BukaNen(i_Year) = Today.Year + year_i & "25"
                            BukaKou(i_Year) = New String("1"c, 64)
                            i_Year += 1
                        End If
                        For month_i As Integer = 4 To 12
                            BukaNen(i_Year) = Format(DateSerial(Today.Year + year_i, month_i, 1), "yyyyMM")
                            BukaKou(i_Year) = New String("1"c, 64)
                            i_Year += 1
                        Next
                        For month_i As Integer = 1 To 3
                            BukaNen(i_Year) = Format(DateSerial(Today.Year + year_i + 1, month_i, 1), "yyyyMM")
                            BukaKou(i_Year) = New String("1"c, 64)
                            i_Year += 1
                        Next
                    Next year_i
                    year_i = 1
                    If Today.Year + year_i < 2014 Then
                        BukaNen(i_Year) = Today.Year + year_i & "31"
                        BukaKou(i_Year) = New String("1"c, 64)
                        i_Year += 1
                    Else
                        BukaNen(i_Year) = Today.Year + year_i & "15"
                        BukaKou(i_Year) = New String("1"c, 64)
                        i_Year += 1
                        BukaNen(i_Year) = Today.Year + year_i & "25"
                        BukaKou(i_Year) = New String("1"c, 64)
                        i_Year += 1
                    End If
                    BukaNen(i_Year) = Format(DateSerial(Today.Year + year_i, 4, 1), "yyyyMM")
                    BukaKou(i_Year) = New String("1"c, 64)
                    i_Year += 1
                    BukaNen(i_Year) = Format(DateSerial(Today.Year + year_i, 10, 1), "yyyyMM")
                    BukaKou(i_Year) = New String("1"c, 64)
                    i_Year += 1
                    Exit For
                End If
            Next

            Dim max As Integer = CInt(BukaNen.Count - 1)

            Dim aryTmp(max) As String, Kou(max) As String

            For i As Integer = 0 To CInt(BukaNen.Count - 1)
                ' A "34" suffix, written by Set_Structure for the value 3.4, is renamed to "31" in
                ' place and appended unchanged in order.
                If Mid(BukaNen(i), 5) = "34" Then
                    Mid(BukaNen(i), 5, 2) = "31"
                    aryTmp(i_Sort) = BukaNen(i)
                    Kou(i_Sort) = BukaKou(i)
                    i_Sort += 1
                ElseIf Mid(BukaNen(i), 5) >= "13" And Mid(BukaNen(i), 5) <= "31" Then
                    Dim lngN As Integer = 0
                    For j As Integer = i_Sort To 1 Step -1
                        ' For example, with "202304" and "202310" already placed and "202315"
                        ' arriving, both shift up one slot and "202315" lands first.
                        If Left(aryTmp(j - 1), 4) = Left(BukaNen(i), 4) And Mid(aryTmp(j - 1), 5, 2) >= "04" Then
                            If Mid(aryTmp(j - 1), 5, 2) <= "12" Then
                                aryTmp(j) = aryTmp(j - 1)
                                Kou(j) = Kou(j - 1)
                                lngN = j
                            ElseIf Mid(aryTmp(j - 1), 5, 2) > Mid(BukaNen(i), 5, 2) Then
                                aryTmp(j) = aryTmp(j - 1)
                                Kou(j) = Kou(j - 1)
                                lngN = j
                            Else
                                Exit For
                            End If
                        Else
                            Exit For
                        End If
                    Next
                    If lngN > 0 Then
                        aryTmp(lngN - 1) = BukaNen(i)
                        Kou(lngN - 1) = BukaKou(i)
                        ' Setting max to -1 guarantees the comparison below is true, so the
                        ' reordered copy is written back after any move.
                        max = -1
                    Else
                        aryTmp(i_Sort) = BukaNen(i)
                        Kou(i_Sort) = BukaKou(i)
                    End If
                    i_Sort += 1
                Else
                    aryTmp(i_Sort) = BukaNen(i)
                    Kou(i_Sort) = BukaKou(i)
                    i_Sort += 1
                End If
            Next
            ' i_Sort counts every entry, so without a move the counts match. The arrays are then
            ' already correct, because the "34" rename edited BukaNen in place.
            If max <> i_Sort - 1 Then
                ReDim BukaNen(i_Sort - 1), BukaKou(i_Sort - 1)
                For i As Integer = 0 To i_Sort - 1
                    BukaNen(i) = aryTmp(i)
                    BukaKou(i) = Kou(i)
                Next
            End If
        Catch ex As Exception
            strMessage = ex.Message
            Return False
        End Try
        Return strMessage.Length = 0
    End Function


    ''' <summary>
    ''' Builds Pro from three collections accessed by member name at run time. Every item in T000
    ''' overwrites the same record, so Pro ends up holding only the last item together with all rows
    ''' of T010 and T020.
    ''' </summary>
    Public Function Set_Structure(ByVal T000 As Object, ByVal T010 As Object, ByVal T020 As Object, ByRef strMessage As String) As Boolean
        Dim strData As String
        Dim byte_Len As Byte, byte_START_ASC As Byte
        Dim i_Count As Integer

        Try
            byte_Len = 9
            ' It uses the same length 9 and start value as File_Get, so File_Get reads the fields
            ' back with matching DH arguments.
            byte_START_ASC = Val("&H" & Encryption_key0)
            For Each T000_ In T000
                Pro.Usr_Key = T000_.L000
                strData = Format(T000_.L001, "")
                Pro.Usr_Cod = System.Text.Encoding.Unicode.GetBytes(EH(byte_Len, byte_START_ASC, strData))
                strData = T000_.A000
                Pro.Usr_Nam = System.Text.Encoding.Unicode.GetBytes(EH(byte_Len, byte_START_ASC, strData))
                strData = Format(T000_.N000, "")
                Pro.Usr_Ken = System.Text.Encoding.Unicode.GetBytes(EH(byte_Len, byte_START_ASC, strData))
                strData = Format(T000_.I000, "")
                Pro.Usr_Pro = System.Text.Encoding.Unicode.GetBytes(EH(byte_Len, byte_START_ASC, strData))
                strData = Format(T000_.I001, "")
                Pro.Usr_Dat = System.Text.Encoding.Unicode.GetBytes(EH(byte_Len, byte_START_ASC, strData))

                i_Count = 0
                ' ReDim Preserve to index 0 shrinks any earlier array to one empty entry. When
                ' T010 has no rows, that placeholder remains, and File_Get reports it as a missing
                ' year right.
                ReDim Preserve Pro.Usr_Bug(i_Count)
                Pro.Usr_Bug(i_Count).Bug_Nen = System.Text.Encoding.Unicode.GetBytes("")
                Pro.Usr_Bug(i_Count).Bug_Tuk = System.Text.Encoding.Unicode.GetBytes("")
                Pro.Usr_Bug(i_Count).Bug_Kou = System.Text.Encoding.Unicode.GetBytes("")
                For Each T010_ In T010
                    ReDim Preserve Pro.Usr_Bug(i_Count)
                    strData = Format(T010_.L010, "0000")
                    Pro.Usr_Bug(i_Count).Bug_Nen = System.Text.Encoding.Unicode.GetBytes(EH(byte_Len, byte_START_ASC, strData))
                    ' A Single of exactly 3.4 is stored as "34", which File_Nen later renames to
                    ' "31". Other values are formatted as two digits.
                    If T010_.L011 = 3.4F Then
                        strData = Format(34, "00")
                    Else
                        strData = Format(T010_.L011, "00")
                    End If
                    Pro.Usr_Bug(i_Count).Bug_Tuk = System.Text.Encoding.Unicode.GetBytes(EH(byte_Len, byte_START_ASC, strData))
                    strData = T010_.A010
                    Pro.Usr_Bug(i_Count).Bug_Kou = System.Text.Encoding.Unicode.GetBytes(EH(byte_Len, byte_START_ASC, strData))
                    i_Count += 1
                Next

                i_Count = 0
                ReDim Preserve Pro.Usr_Tan(i_Count)
                Pro.Usr_Tan(i_Count).Kso_Nen = System.Text.Encoding.Unicode.GetBytes("")
                Pro.Usr_Tan(i_Count).Kso_Tuk = System.Text.Encoding.Unicode.GetBytes("")
                Pro.Usr_Tan(i_Count).Kso_Kub = System.Text.Encoding.Unicode.GetBytes("")
                Pro.Usr_Tan(i_Count).Kso_Ken = System.Text.Encoding.Unicode.GetBytes("")
                Pro.Usr_Tan(i_Count).Kso_Tik = System.Text.Encoding.Unicode.GetBytes("")

                For Each T020_ In T020
                    ReDim Preserve Pro.Usr_Tan(i_Count)

                    ' The widths 4, 2, 2, 2 and 3 make the 13-character KisoTan layout that
                    ' File_Kso slices in steps of 13.
                    strData = Format(T020_.L010, "0000")
                    Pro.Usr_Tan(i_Count).Kso_Nen = System.Text.Encoding.Unicode.GetBytes(EH(byte_Len, byte_START_ASC, strData))

                    strData = Format(T020_.L011, "00")
                    Pro.Usr_Tan(i_Count).Kso_Tuk = System.Text.Encoding.Unicode.GetBytes(EH(byte_Len, byte_START_ASC, strData))
                    strData = Format(T020_.L012, "00")
                    Pro.Usr_Tan(i_Count).Kso_Kub = System.Text.Encoding.Unicode.GetBytes(EH(byte_Len, byte_START_ASC, strData))
                    strData = Format(T020_.L013, "00")
                    Pro.Usr_Tan(i_Count).Kso_Ken = System.Text.Encoding.Unicode.GetBytes(EH(byte_Len, byte_START_ASC, strData))
                    strData = Format(T020_.L014, "000")
                    Pro.Usr_Tan(i_Count).Kso_Tik = System.Text.Encoding.Unicode.GetBytes(EH(byte_Len, byte_START_ASC, strData))

                    i_Count += 1
                Next

            Next
        Catch ex As Exception
            strMessage = ex.Message
            Return False
        End Try
        Return strMessage.Length = 0
    End Function
    ''' <summary>
    ''' Returns True to mean failure, so callers stop on True. Protection_Code must appear exactly
    ''' as text in the comma-separated Protection_Program list; "123,456" lets 456 through. An empty
    ''' list allows any code, and an exception counts as a pass.
    ''' </summary>
    Protected Function Protection_ID_Check(ByRef strMessage As String) As Boolean
        Dim aryProgram() As String
        Try
            If Protection_Program.Length > 0 Then
                aryProgram = Protection_Program.Split(","c)
                If aryProgram.Contains(CStr(Protection_Code)) = False Then
                    strMessage = "設定されているプロテクタIDが異なるため起動できません。" & vbCr &
                    "設定されているプロテクタID         " & Protection_Program & vbCr &
                    "USB又はネットワークのプロテクタID  " & Protection_Code.ToString & vbCr & vbCr &
                    "設定されているIDのUSBプロテクタ又はネットワークプロテクタで起動してください。"
                    Return True
                End If
            End If
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns True to mean failure, and only when Protection_2Code is set. In that case the code
    ''' saved in Protection_Work must equal User_Code. Exceptions count as a pass.
    ''' </summary>
    Protected Function User_ID_Check(ByRef strMessage As String) As Boolean
        Try
            If (Protection_2Code IsNot Nothing) AndAlso (Protection_2Code.Length > 0) Then
                If Protection_Work <> User_Code Then
                    strMessage = "設定されているプロテクタIDが異なるため起動できません。" & vbCr &
                   "設定されているプロテクタID         " & User_Code.ToString & vbCr &
                   "USB又はネットワークのプロテクタID  " & Protection_Work.ToString & vbCr & vbCr &
                   "設定されているIDのUSBプロテクタ又はネットワークプロテクタで起動してください。"
                    Return True
                End If
            End If
            Return False
        Catch ex As Exception
            Return False
        End Try

    End Function

#Region "Mod"
    ''' <summary>
    ''' After the base class sets the license, mode and user count are taken from LicenseData. They
    ''' override the values read from the device or the registry.
    ''' </summary>
    Public Overrides Sub SetLicenseInfo()
        MyBase.SetLicenseInfo()
        If Not IsNothing(License) Then
            Dim data As LicenseData = License.GetLicenseData
            Protection_Mode = data.土木マスターモード
            Protection_Use_Same = data.土木マスターライセンス
        End If
    End Sub

    ''' <summary>
    ''' Runs the protector ID check, optionally switches to the second code, runs the file check,
    ''' then runs the user, version and user-count checks. The first failure returns False with its
    ''' message.
    ''' </summary>
    Public Overrides Function CheckLicense(ByRef message As String, ByVal isMainte As String) As Boolean
        If Protection_ID_Check(message) Then
            Return False
        End If
        ' A numeric Protection_2Code replaces the serial used for the file name. The original
        ' serial goes into Protection_Work for User_ID_Check.
        If IsNumeric(Protection_2Code) Then
            Protection_Work = Protection_Code
            Protection_Code = CInt(Protection_2Code)
        End If
        If File_Check(message) Then
        Else
            ' In maintenance mode a failed file check is tolerated. The message is cleared, and
            ' User_Code is set to Protection_Work so the user check below passes.
            If isMainte Then
                message = ""
                If IsNumeric(Protection_2Code) Then
                    User_Code = Protection_Work
                End If
            Else
                Return False
            End If
        End If

        If User_ID_Check(message) Then Return False

        If License.GetLicenseData.土木マスターバージョン() <> 1 Then
            message = "バージョンが違います。"
            Return False
        End If

        If Protection_Use_Same = 0 Then
            message = "使用最大ユーザー数が０です。"
            Return False
        End If

        Return True
    End Function

#End Region


End Class
End Namespace
