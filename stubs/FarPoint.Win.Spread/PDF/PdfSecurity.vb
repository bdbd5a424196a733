' Stand-in for FarPoint Spread for Windows Forms: PdfSecurity, the passwords and permissions of a PDF written by
' FpSpread (applied through PDFsharp's security settings).
Namespace FarPoint.PDF

    Public Class PdfSecurity

        Public Sub New(ownerPassword As String, userPassword As String, permissions As PdfPermissions)
            Me.OwnerPassword = ownerPassword
            Me.UserPassword = userPassword
            Me.Permissions = permissions
        End Sub

        Public Property OwnerPassword As String
        Public Property UserPassword As String
        Public Property Permissions As PdfPermissions

    End Class

End Namespace
