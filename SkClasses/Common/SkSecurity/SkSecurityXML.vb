Imports System.Xml

Namespace SkClasses.Common.SkSecurity

    ''' <summary>
    ''' Encrypts a whole XML document in place (part 003 SkXmlSerializer): Encrypt replaces the
    ''' document by an EncryptedData element holding the SkSecurity cipher text of its XML;
    ''' Decrypt turns such a document back. A document that is not encrypted is left as it is.
    ''' </summary>
    Public Class SkSecurityXML
        Private Const EncryptedElementName As String = "EncryptedData"

        Public Sub Encrypt(ByVal xml As XmlDocument, ByVal strKey As String, ByVal strIV As String)
            Dim strAngo As String = ""
            Dim btAngo() As Byte = Nothing
            If Not New SkSecurity().Angoka(xml.OuterXml, strAngo, btAngo, strKey, strIV) Then
                Throw New System.Security.Cryptography.CryptographicException("XMLの暗号化に失敗しました。")
            End If
            xml.RemoveAll()
            Dim el As XmlElement = xml.CreateElement(EncryptedElementName)
            el.InnerText = strAngo
            xml.AppendChild(el)
        End Sub

        Public Sub Decrypt(ByVal xml As XmlDocument, ByVal strKey As String, ByVal strIV As String)
            If xml.DocumentElement Is Nothing OrElse xml.DocumentElement.Name <> EncryptedElementName Then Return
            Dim strPlain As String = ""
            If Not New SkSecurity().Fukugo(strPlain, xml.DocumentElement.InnerText, Nothing, strKey, strIV) Then
                Throw New System.Security.Cryptography.CryptographicException("XMLの復号化に失敗しました。")
            End If
            xml.LoadXml(strPlain)
        End Sub
    End Class
End Namespace
