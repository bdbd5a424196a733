' Turns the integer status codes returned by HASP and NetHASP calls into readable messages. A
' shared Hashtable keyed by code is filled on first use by Init. Item calls Init before every
' lookup, so callers never have to set it up themselves. The table lives for the life of the
' process and is shared by all callers, such as the SkHasp4 wrapper, which appends the text to its
' failure messages.
Namespace DORVEVIA.Maintenance
Public Class Helper
    ''' <summary>
    ''' Stays Nothing until the first Item call, and Init uses that Nothing as its only sign that
    ''' the table still has to be built.
    ''' </summary>
    Private Shared hashTable As Hashtable = Nothing

    ''' <summary>
    ''' Builds the table once: the Nothing check makes every later call return at once, which is
    ''' what lets Item call this on each lookup.
    ''' </summary>
    Protected Shared Sub Init()
        If hashTable Is Nothing Then
            hashTable = New Hashtable

            ' Hashtable.Add throws ArgumentException on a repeated key, so each code may appear
            ' only once in the list below. Several codes share the same text, such as -28 and -3,
            ' which is allowed because only the keys must be unique.
            hashTable.Add(-999, "Invalid service")
            'Hashtable for HASPErr
            '-------------------------------------------------------------------------------------------------------------------------
            'Driver errors
            hashTable.Add(-121, "Cannot free DOS Memory")
            hashTable.Add(-120, "Cannot allocate DOS Memory")
            hashTable.Add(-112, "Cannot close the HASP Device Driver")
            hashTable.Add(-111, "Cannot read the HASP Device Driver")
            hashTable.Add(-110, "Cannot open the HASP Device Driver")
            hashTable.Add(-103, "HASP Device Driver error")
            hashTable.Add(-102, "Cannot close the HASP Device Driver")
            hashTable.Add(-101, "Cannot read the HASP Device Driver")
            hashTable.Add(-100, "Cannot open HASP Device Driver")

            ' The codes are written in ascending order only for reading, since Hashtable lookup
            ' does not depend on the order of insertion.
            hashTable.Add(-29, "A HASP was found but it is not a HASP4 Time")
            hashTable.Add(-28, "A HASP with specified passwords was not found")
            hashTable.Add(-27, "Time Out - Unsuccessful Write operation")
            hashTable.Add(-26, "Invalid address - Address is not in 0 - 15")
            hashTable.Add(-25, "Invalid hours")
            hashTable.Add(-24, "Invalid minutes")
            hashTable.Add(-23, "Invalid seconds")
            hashTable.Add(-22, "Invalid year")
            hashTable.Add(-21, "Invalid month")
            hashTable.Add(-20, "Invalid day")
            hashTable.Add(-13, "Driver version mismatch")
            hashTable.Add(-12, "Invalid parameter")
            hashTable.Add(-11, "Terminal Server with SP3 was found")
            hashTable.Add(-10, "Terminal Server was found")
            hashTable.Add(-9, "Buffer pointer is invalid")
            hashTable.Add(-8, "Not a HASP4 plug")
            hashTable.Add(-7, "Encode/Decode data is too short")
            hashTable.Add(-6, "Parallel port busy")
            hashTable.Add(-5, "Unsuccessful Write operation")
            hashTable.Add(-4, "A HASP was found but it does not have a memory")
            hashTable.Add(-3, "A HASP with specified passwords was not found")
            hashTable.Add(-2, "Address out of range")
            hashTable.Add(-1, "Time Out - Unsuccessful Write operation")
            ' Gaps in the numbering, such as 9 or 12 to 14, have no entry, so Item returns Nothing
            ' for them.
            hashTable.Add(1, "IPX NetBIOS or TCP/IP have not been installed properly")
            hashTable.Add(2, "IPX TCP/IP: Communication error - Unable to get socket number")
            hashTable.Add(3, "IPX TCP/IP: Communication error")
            hashTable.Add(4, "No NetHASP License Manager was found")
            hashTable.Add(5, "Cannot open NetHASP License Manager address file")
            hashTable.Add(6, "Cannot close NetHASP License Manager address file")
            hashTable.Add(7, "IPX NetBIOS: Communication error - failed to send packet")
            hashTable.Add(8, "No answer from NetHASP License Manager")
            hashTable.Add(10, "Service requested without LOGIN")
            hashTable.Add(11, "NetBIOS: Communication error - adapter error")
            hashTable.Add(15, "No active NetHASP Licence Manager was found")
            hashTable.Add(18, "Cannot perform LOGIN - SetServerByName failed")
            hashTable.Add(19, "NetHASP configuration file syntax error")
            hashTable.Add(20, "Error handling NetHASP configuration file")
            hashTable.Add(21, "Memory allocation error")
            hashTable.Add(22, "Memory release error")
            hashTable.Add(23, "Invalid NetHASP memory address")
            hashTable.Add(24, "Invalid NetHASP service")
            hashTable.Add(25, "TCP/IP: failed to load WINSOCK.DLL")
            hashTable.Add(26, "TCP/IP: failed to unload WINSOCK.DLL")
            hashTable.Add(28, "TCP/IP: WINSOCK.DLL startup error")
            hashTable.Add(30, "TCP/IP: Failed to close socket. Please contact HASP Tech Support")
            hashTable.Add(33, "SetProtocol service requested without performing LOGOUT")
            hashTable.Add(34, "Terminal Server with SP3 was found")
            hashTable.Add(40, "NetHASP services are not supported")
            hashTable.Add(129, "NetHASP key is not connected to the NetHASP Licence Manager")
            hashTable.Add(130, "Program Number is not in the Program List of the NetHASP memory")
            hashTable.Add(131, "Error reading NetHASP memory")
            hashTable.Add(132, "Error writing NetHASP memory")
            hashTable.Add(133, "Number of stations exceeded")
            hashTable.Add(134, "Number of activations exceeded")
            hashTable.Add(135, "LOGOUT called without LOGIN")
            hashTable.Add(136, "NetHASP Licence Manager is busy")
            hashTable.Add(137, "No space in NetHASP Log Table")
            hashTable.Add(138, "NetHASP Internal error")
            hashTable.Add(139, "NetHASP Licence Manager crashed and reactivated")
            hashTable.Add(140, "NetHASP Licence Manager does not support the station's network")
            hashTable.Add(141, "Invalid Service")
            hashTable.Add(142, "Invalid NetHASP Licence Manager name in configuration file")
            hashTable.Add(150, "Invalid NetHASP Licence Manager name in \'SetServerByName\'")
            hashTable.Add(151, "NetHASP Licence Manager with assigned name already exists")
            hashTable.Add(152, "Encryption has failed")
            hashTable.Add(153, "Decryption has failed")
            ' A new code needs one more Add here, with a key not already used above.
            hashTable.Add(155, "NetHASP License Manager is pfar too old")
        End If
    End Sub

    ''' <summary>
    ''' Looks a code up after making sure the table exists. Hashtable.Item returns Nothing for an
    ''' unknown key rather than throwing. So Item(9) gives Nothing, which the callers' &amp;
    ''' concatenation treats as an empty string, while Item(-6) gives "Parallel port busy".
    ''' </summary>
    Public Shared Function Item(ByVal err As Integer) As String
        Init()
        ' The Object from the Hashtable is converted to String on return, and every stored value
        ' is a String.
        Return hashTable.Item(err)
    End Function

End Class
End Namespace
