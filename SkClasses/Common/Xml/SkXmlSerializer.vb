Imports System.IO
Imports System.Xml.Serialization

Namespace SkClasses.Common.Xml

    ''' <summary>
    ''' Lists to XML text and back with XmlSerializer (the text form of part 003's
    ''' DORVEVIA.Maintenance.Xml.SkXmlSerializer, whose Read / Write these follow).
    ''' </summary>
    Public Class SkXmlSerializer

        Private ReadOnly _className As String
        Private ReadOnly _productName As String
        Private ReadOnly _optionName As String

        Public Sub New(ByVal className As String, ByVal productName As String, ByVal optionName As String)
            _className = className
            _productName = productName
            _optionName = optionName
        End Sub

        ''' <summary>The list serialized in strPrm; False (lstData unchanged) for empty or unreadable text.</summary>
        Public Function Read(Of T)(ByVal strPrm As String, ByRef lstData As List(Of T)) As Boolean
            Try
                If String.IsNullOrEmpty(strPrm) Then Return False
                Dim serializer As New XmlSerializer(GetType(List(Of T)))
                Using sr As New StringReader(strPrm)
                    lstData = CType(serializer.Deserialize(sr), List(Of T))
                End Using
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

        ''' <summary>The list as XML text in strPrm; False when it can't be serialized.</summary>
        Public Function Write(Of T)(ByRef strPrm As String, ByVal lstData As List(Of T)) As Boolean
            Try
                Dim serializer As New XmlSerializer(GetType(List(Of T)))
                Using sw As New StringWriter()
                    serializer.Serialize(sw, lstData)
                    strPrm = sw.ToString
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class

End Namespace
