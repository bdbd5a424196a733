' Wraps the Aladdin HASP4 API in a COM-visible class that checks for a key, reports its type and
' reads or writes its memory. Every public call first runs CheckHasp, which asks the driver how
' many keys are present and stops with a message if none answer. The passwords are shared instance
' state: GetStatus with three arguments stores them in passw1 and passw2, and each later
' ReadBlock, ReadWord, WriteBlock or WriteWord sends those same values. Callers therefore set
' them, through that overload or the public fields, before touching memory. Results come back as a
' Boolean plus a ByRef Message, with failure codes turned into text by Helper.Item.
Imports System.Runtime.InteropServices
Imports Aladdin.Hasp

Namespace DORVEVIA.Maintenance.SKHasp4
''' <summary>
''' ComClass registers the class, its default interface and its event interface under the same three
''' GUIDs as the constants below, so the public members are what COM clients see.
''' </summary>
<ComClass("adc4596d-46f6-4d2a-8d2f-fee0436ab204", "0c8df0c6-08b6-4653-8376-f8c4aae30c2c", "aa62f0b6-23a6-457d-b308-c3da773aaa0b")> _
Public Class SkHasp4

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "adc4596d-46f6-4d2a-8d2f-fee0436ab204"
    Public Const InterfaceId As String = "0c8df0c6-08b6-4653-8376-f8c4aae30c2c"
    Public Const EventsId As String = "aa62f0b6-23a6-457d-b308-c3da773aaa0b"
#End Region

    ''' <summary>
    ''' Public so COM clients can set them directly. They are 0 until assigned and are passed
    ''' unchanged to every service that takes passwords.
    ''' </summary>
    Public passw1 As Integer = 0
    Public passw2 As Integer = 0

    'Seed code
    Private seedCode As Integer = 0
    'LPT1 = 0, LPT2 = 1, LPT3 = 2, USB = 3
    Private lptNum As Integer = 0

    'Check HASP
    Private Function CheckHasp(ByRef Message As String) As Boolean
        ' GetNumOfKeys reports the key count in status1 and the driver result in status2, with
        ' both passwords sent as 0.
        Dim status1 As Integer = 0
        Dim status2 As Integer = 0

        ' Nothing in this class changes lptNum or seedCode, so every call uses the values they
        ' start with.
        HaspKey.Hasp(HaspService.GetNumOfKeys, seedCode, lptNum, 0, 0, status1, Nothing, status2, Nothing)

        ' A driver error takes priority over the count when choosing the message. Message is left
        ' untouched when a key is found, and the callers overwrite it afterwards.
        If status2 <> HaspError.HASP_STATUS_OK Then
            Message = "HASP Error: " & Helper.Item(status2)
        ElseIf status1 = 0 Then
            Message = "No HASP found"
        End If
        ' Success depends only on the count: status1 = 2 returns True, and status1 = 0 returns
        ' False.
        Return (status1 > 0)
    End Function

    ' Description: Check if HASP4 Standard/Time
    ' Return True if found HASP4
    '-------------------------------------------------------------------------------------------------------------------------
    Private Function IsHASP4() As Boolean
        ' AlgorithmID sends the stored passwords and treats only status1 = 1 as a HASP4. Any other
        ' value, including 0 from a failed call, counts as an older key, and status2 is not
        ' checked.
        Dim status1 As Integer = 0
        Dim status2 As Integer = 0

        HaspKey.Hasp(HaspService.AlgorithmID, seedCode, lptNum, passw1, passw2, status1, Nothing, status2, Nothing)

        Return (status1 = 1)
    End Function

    'Check Status  return False if the HASP4 doees not exist or Fail on compare passwords
    Public Function GetStatus(ByRef Message As String, passw1 As Integer, passw2 As Integer) As Boolean
        ' The passwords are stored on the instance before checking, so they stay in effect for
        ' later memory calls even if this check fails.
        Me.passw1 = passw1
        Me.passw2 = passw2
        Return GetStatus(Message)
    End Function

    ''' <summary>
    ''' Runs three queries in order: key count, HASP4 check, then GetHaspInfo. It then names the key
    ''' from the type in status2 and the model in status1; for example, type HASP_TYPE_STD with isH4
    ''' True gives "HASP4 Standard found".
    ''' </summary>
    Public Function GetStatus(ByRef Message As String) As Boolean

        'Check HASP
        If Not CheckHasp(Message) Then Return False

        'Check HASP4
        Dim isH4 As Boolean = IsHASP4()

        Dim status1 As Integer = 0
        Dim status2 As Integer = 0
        Dim ignore As Integer = 0
        Dim ignorex As Integer = 0

        HaspKey.Hasp(HaspService.GetHaspInfo, seedCode, lptNum, passw1, passw2, status1, status2, ignore, ignorex)

        ' All three outputs at zero are read as a password mismatch.
        If status1 = 0 And status2 = 0 And ignore = 0 Then
            Message = "Incorrect Password"
            Return False
        End If

        Select Case status2
            Case HaspType.HASP_TYPE_STD
                If isH4 Then
                    Message = "HASP4 Standard found"
                Else
                    Message = "HASP3 found"
                End If
            Case HaspType.HASP_TYPE_TIME
                Message = "TimeHASP found"
            Case HaspType.HASP_TYPE_HASP4_TIME
                If isH4 Then
                    If status1 = HaspModel.HASP4_56BIT_KEY Then
                        Message = "HASP4 Time M4 found"
                    Else
                        Message = "HASP4 Time M1 found"
                    End If
                Else
                    If status1 = HaspModel.HASP4_56BIT_KEY Then
                        Message = "TimeHASP-4 found"
                    Else
                        Message = "TimeHASP-1 found"
                    End If
                End If
            ' Any type not listed above lands here and is named as a memory key, with the model
            ' choosing between the 56-bit M4 name and M1.
            Case Else
                If isH4 Then
                    If status1 = HaspModel.HASP4_56BIT_KEY Then
                        Message = "HASP4 M4 found"
                    Else
                        Message = "HASP4 M1 found"
                    End If
                Else
                    If status1 = HaspModel.HASP4_56BIT_KEY Then
                        Message = "MemoHASP-4 found"
                    Else
                        Message = "MemoHASP-1 found"
                    End If
                End If
        End Select
        Return True
    End Function

    ' Description: Reads string of memory from the HASP
    Public Function ReadBlock(ByRef Message As String, ByVal address As Integer, ByRef strData As String) As Boolean

        If Not CheckHasp(Message) Then Return False

        ' The buffer below is sized at two bytes per unit of dataLen, so a count of 16 gives 32
        ' bytes.
        Dim dataLen As Integer = 16 'blockLength

        Dim status As Integer = 0

        If dataLen = 0 Then
            Message = "Invalid data length"
            Return False
        End If

        Try
            Dim data(dataLen * 2 - 1) As Byte


            ' The address is passed through as given, and any bad result comes back through status
            ' into the message.
            HaspKey.Hasp(HaspService.ReadBlock, seedCode, lptNum, passw1, passw2, address, dataLen, status, data)

            If status <> HaspError.HASP_STATUS_OK Then
                Message = "Read Block failed: " & Helper.Item(status)
                Return False
            Else
                Message = "Read Block OK"
            End If

            ' ASCII decoding maps each byte to one character, so the result is 32 characters, and
            ' bytes above 127 become '?'.
            strData = System.Text.ASCIIEncoding.ASCII.GetString(data)
        Catch ex As Exception
            ' Any exception from the call or the decoding is returned as its full text rather than
            ' thrown to the caller.
            Message = ex.ToString
            Return False
        End Try

        Return True
    End Function

    ' Description: Reads WORD from HASP
    '-------------------------------------------------------------------------------------------------------------------------
    Public Function ReadWord(ByRef Message As String, ByVal address As Integer, ByRef strData As String) As Boolean

        If Not CheckHasp(Message) Then Return False

        Dim data As Integer = 0
        Dim status As Integer = 0

        HaspKey.Hasp(HaspService.ReadWord, seedCode, lptNum, passw1, passw2, address, data, status, Nothing)

        If status <> HaspError.HASP_STATUS_OK Then
            Message = "Read Word failed: " & Helper.Item(status)
            Return False
        End If

        Message = "Read Word OK"
        ' Hex writes the word in upper case with no leading zeros, so 255 becomes "FF", a form
        ' WriteWord accepts back.
        strData = Hex(data)

        Return True
    End Function

    ' Description: Write block of memory to HASP
    '-------------------------------------------------------------------------------------------------------------------------
    Public Function WriteBlock(ByRef Message As String, ByVal address As Integer, ByVal strData As String) As Boolean

        If Not CheckHasp(Message) Then Return False

        Dim dataLen As Integer = 16 'blockLength
        ' The count is capped at half the string length: 40 characters give 16 units, 10 give 5,
        ' and 11 also give 5, dropping the last character. A one-character string gives 0 and is
        ' rejected below.
        If (dataLen > (strData.Length \ 2)) Then dataLen = (strData.Length \ 2)

        Dim status As Integer = 0

        If dataLen = 0 Then
            Message = "Invalid data length"
            Return False
        End If

        Try
            Dim data((dataLen * 2) - 1) As Byte
            ' Copies exactly dataLen*2 characters as ASCII, one byte each, with characters above
            ' 127 becoming '?'.
            System.Text.ASCIIEncoding.ASCII.GetBytes(strData, 0, dataLen * 2, data, 0)
            HaspKey.Hasp(HaspService.WriteBlock, seedCode, lptNum, passw1, passw2, address, dataLen, status, data)

            If status <> HaspError.HASP_STATUS_OK Then
                Message = "Write Block failed: " & Helper.Item(status)
                Return False
            Else
                Message = "Write Block OK"
            End If

            strData = System.Text.ASCIIEncoding.ASCII.GetString(data)
        Catch ex As Exception
            Message = ex.ToString
            Return False
        End Try

        Return True
    End Function

    'Write word to HASP
    '-------------------------------------------------------------------------------------------------------------------------
    Public Function WriteWord(ByRef Message As String, ByVal address As Integer, ByVal strData As String) As Boolean

        If Not CheckHasp(Message) Then Return False

        ' Parses strData as hexadecimal, so "1A" gives 26. A non-hex string throws here, after
        ' CheckHasp but outside any Try, so the exception reaches the caller.
        Dim data As Integer = CInt("&H" & strData)
        Dim status As Integer = 0

        ' Only the status returned by this call decides whether the result is True and which
        ' message is set.
        HaspKey.Hasp(HaspService.WriteWord, seedCode, lptNum, passw1, passw2, address, data, status, 0)

        If status <> HaspError.HASP_STATUS_OK Then
            Message = "Write Word failed: " & Helper.Item(status)
            Return False
        Else
            Message = "Write Word OK"
        End If

        Return True
    End Function

End Class
End Namespace
