' Stand-in for FarPoint Spread for Windows Forms: PdfPermissions, what a protected PDF allows (flags).
Namespace FarPoint.PDF

    <Flags>
    Public Enum PdfPermissions
        None = 0
        AllowPrint = 1
        AllowModify = 2
        AllowCopy = 4
        AllowAnnotations = 8
    End Enum

End Namespace
