Imports System.Security.Cryptography
Imports System.Text

Namespace SkClasses.Common.SkSecurity

    ''' <summary>
    ''' Triple DES over a key text (part 003: the database passwords of the connection strings,
    ''' H2Maintenance.vb, H2_ListAccdb.vb): key and IV are the SHA-1 hash of the key text cut to
    ''' size; cipher texts are Base64 of the Unicode bytes.
    ''' </summary>
    Public NotInheritable Class SkSimple3Des
        Private ReadOnly TripleDes As New TripleDESCryptoServiceProvider

        Public Sub New(ByVal key As String)
            TripleDes.Key = TruncateHash(key, TripleDes.KeySize \ 8)
            TripleDes.IV = TruncateHash("", TripleDes.BlockSize \ 8)
        End Sub

        Private Function TruncateHash(ByVal key As String, ByVal length As Integer) As Byte()
            Using sha1 As New SHA1CryptoServiceProvider
                Dim hash() As Byte = sha1.ComputeHash(Encoding.Unicode.GetBytes(If(key, "")))
                ReDim Preserve hash(length - 1)
                Return hash
            End Using
        End Function

        Public Function EncryptData(ByVal plaintext As String) As String
            Dim plaintextBytes() As Byte = Encoding.Unicode.GetBytes(If(plaintext, ""))
            Using enc = TripleDes.CreateEncryptor
                Return Convert.ToBase64String(enc.TransformFinalBlock(plaintextBytes, 0, plaintextBytes.Length))
            End Using
        End Function

        ''' <summary>Decrypts a Base64 cipher text; an empty text gives "".</summary>
        Public Function DecryptData(ByVal encryptedtext As String) As String
            If String.IsNullOrEmpty(encryptedtext) Then Return ""
            Dim encryptedBytes() As Byte = Convert.FromBase64String(encryptedtext)
            Using dec = TripleDes.CreateDecryptor
                Return Encoding.Unicode.GetString(dec.TransformFinalBlock(encryptedBytes, 0, encryptedBytes.Length))
            End Using
        End Function
    End Class
End Namespace
