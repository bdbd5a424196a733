' Stand-in for Aladdin.Hasp (the HASP4 dongle API): HaspModel (enumeration; members as the project's code names them).
Namespace Aladdin.Hasp

    Public Enum HaspModel
        HASP4_56BIT_KEY
    End Enum

End Namespace
