' Stand-in for Aladdin.Hasp (the HASP4 dongle API): HaspError, the status codes. HASP_KEY_NOT_FOUND is what the
' stand-in gives for every service, since no dongle is present.
Namespace Aladdin.Hasp

    Public Enum HaspError
        HASP_STATUS_OK = 0
        HASP_KEY_NOT_FOUND = -3
    End Enum

End Namespace
