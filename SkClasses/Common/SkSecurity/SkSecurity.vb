Imports System.Security.Cryptography
Imports System.Text

Namespace SkClasses.Common.SkSecurity

    ''' <summary>
    ''' Encrypts (Angoka) and decrypts (Fukugo) the texts the H2 programs hand each other, such as the database
    ''' passwords in the launch parameters: AES with a key and IV made from the given key texts (SHA-256 and
    ''' MD5 of their UTF-8 bytes); the cipher text is Base64.
    ''' </summary>
    Public Class SkSecurity

        ''' <summary>The key pair both sides of a hand-over use (the sender's Angoka, the receiver's Fukugo).</summary>
        Public Const SecurityKey0 As String = "SkClasses.Common.SkSecurity.SecurityKey0"
        Public Const SecurityIV0 As String = "SkClasses.Common.SkSecurity.SecurityIV0"

        Private Shared Function MakeAes(ByVal strKey As String, ByVal strIV As String) As Aes
            Dim a As Aes = Aes.Create
            Using sha As SHA256 = SHA256.Create
                a.Key = sha.ComputeHash(Encoding.UTF8.GetBytes(If(strKey, "")))
            End Using
            Using md As MD5 = MD5.Create
                a.IV = md.ComputeHash(Encoding.UTF8.GetBytes(If(strIV, "")))
            End Using
            Return a
        End Function

        ''' <summary>Encrypts strPlain: strAngo gets the Base64 text, btAngo the bytes. False on failure.</summary>
        Public Function Angoka(ByVal strPlain As String, ByRef strAngo As String, ByRef btAngo() As Byte,
                               ByVal strKey As String, ByVal strIV As String) As Boolean
            Try
                Using a = MakeAes(strKey, strIV), enc = a.CreateEncryptor
                    Dim plain() As Byte = Encoding.UTF8.GetBytes(If(strPlain, ""))
                    btAngo = enc.TransformFinalBlock(plain, 0, plain.Length)
                End Using
                strAngo = Convert.ToBase64String(btAngo)
                Return True
            Catch ex As Exception
                strAngo = ""
                btAngo = Nothing
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Decrypts into strPlain the Base64 text strAngo, or the bytes btAngo when strAngo is empty. A text that
        ''' is not such a cipher text gives "" and False.
        ''' </summary>
        Public Function Fukugo(ByRef strPlain As String, ByVal strAngo As String, ByVal btAngo As Object,
                               ByVal strKey As String, ByVal strIV As String) As Boolean
            Try
                Dim data() As Byte
                If Not String.IsNullOrEmpty(strAngo) Then
                    data = Convert.FromBase64String(strAngo)
                ElseIf TypeOf btAngo Is Byte() Then
                    data = DirectCast(btAngo, Byte())
                Else
                    strPlain = ""
                    Return False
                End If
                Using a = MakeAes(strKey, strIV), dec = a.CreateDecryptor
                    strPlain = Encoding.UTF8.GetString(dec.TransformFinalBlock(data, 0, data.Length))
                End Using
                Return True
            Catch ex As Exception
                strPlain = ""
                Return False
            End Try
        End Function

    End Class

End Namespace
