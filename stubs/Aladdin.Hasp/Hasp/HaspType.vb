' Stand-in for Aladdin.Hasp (the HASP4 dongle API): HaspType (enumeration; members as the project's code names them).
Namespace Aladdin.Hasp

    Public Enum HaspType
        HASP_TYPE_STD
        HASP_TYPE_TIME
        HASP_TYPE_HASP4_TIME
    End Enum

End Namespace
