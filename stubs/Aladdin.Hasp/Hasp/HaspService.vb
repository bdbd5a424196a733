' Stand-in for Aladdin.Hasp (the HASP4 dongle API): HaspService (enumeration; members as the project's code names them).
Namespace Aladdin.Hasp

    Public Enum HaspService
        GetNumOfKeys
        AlgorithmID
        GetHaspInfo
        ReadWord
        WriteWord
        ReadBlock
        WriteBlock
    End Enum

End Namespace
