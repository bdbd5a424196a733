Imports System
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports SkClasses.Common

Namespace DORVEVIA.Maintenance.Xml
''' <summary>
''' XMLの読み書き
''' </summary>
Public Class SkXmlSerializer

#Region "0.フィールド変数"

    ''' <summary>
    ''' Name of the subfolder under the common application data folder where the files are kept.
    ''' </summary>
    Private Property _productName As String
    Private Property _optionName As String

    ''' <summary>
    ''' Only Load sets this; Save builds the path again itself.
    ''' </summary>
    Private _xmlPath As String
    Private _className As String

#End Region

#Region "1.プロパティ"

    ''' <summary>
    ''' XML暗号化キー
    ''' </summary>
    Private ReadOnly Property _xmlKey As String
        Get
            ' Passed together with _xmlIV to the decryption step in Load.
            Return "sk-skprotectfile"
        End Get
    End Property

    ''' <summary>
    ''' XML暗号化初期ベクトル
    ''' </summary>
    Private ReadOnly Property _xmlIV As String
        Get
            Return "sk332742"
        End Get
    End Property

    ''' <summary>
    ''' XMLファイル名
    ''' </summary>
    Private ReadOnly Property _xmlFileName As String
        Get
            ' The file name joins the class and option names; for example, "Settings" and "A" give
            ' "SettingsA.xml".
            Return _className & _optionName & ".xml"
        End Get
    End Property

    ''' <summary>
    ''' XML保存場所の親フォルダパス
    ''' </summary>
    Private ReadOnly Property _rootFolder As String
        Get
            ' Built from the machine-wide application data folder and the product name. The folder
            ' is created on each access if it is missing, so reads and writes find it in place.
            Dim targetFolder = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "CalvaNor", _productName)
            If System.IO.Directory.Exists(targetFolder) = False Then
                My.Computer.FileSystem.CreateDirectory(targetFolder)
            End If
            Return targetFolder
        End Get
    End Property

#End Region

    ''' <summary>
    ''' The constructor only stores the names; no file or folder is touched until Load or Save.
    ''' </summary>
    Public Sub New(className As String, productName As String, optionName As String)
        _className = className
        _productName = productName
        _optionName = optionName
    End Sub


    ' XMLを読み込み
    Public Function Load(Of T)() As List(Of T)

        ' A missing file gives back this empty list rather than an error.
        Dim lstData As New List(Of T)

        'XMLファイル名
        _xmlPath = Path.Combine(_rootFolder, _xmlFileName)

        'XML暗号化
        Dim cSSX As New SkSecurity.SkSecurityXML

        'XMLファイルがない場合、空のリストを返す
        If File.Exists(_xmlPath) Then

            Dim xml As New XmlDocument

            'XMLファイルの読み込む
            xml.Load(_xmlPath)

            Dim mem_strm As New MemoryStream

            Try

                ' 暗号化されたXMLを復号化(キーコード指定あり)
                Try
                    ' A decryption failure is ignored, so the document goes on to deserialization
                    ' exactly as it was read from disk.
                    cSSX.Decrypt(xml, _xmlKey, _xmlIV)
                Catch ex As Exception
                End Try

                'XMLオブジェクトをXMLデータとしてストリームに保存
                xml.Save(mem_strm)

                ' The stream is flushed and rewound before deserializing; without the rewind,
                ' Deserialize would start at the end of what Save wrote.
                mem_strm.Flush()
                'MemoryStreamの一番最初にシーク
                mem_strm.Position = 0

                'XmlSerializerオブジェクトを作成
                'オブジェクトの型を指定する
                Dim serializer As New XmlSerializer(GetType(List(Of T)))

                'XMLに保存されているデータを元にデシリアライズ
                lstData = CType(serializer.Deserialize(mem_strm), List(Of T))

            Catch ex As Exception

                ' Deserialization errors reach the caller unchanged, and so do errors from
                ' xml.Load above, since that call is outside this Try.
                Throw
            Finally

                If Not (mem_strm Is Nothing) Then

                    mem_strm.Close()
                    mem_strm.Dispose()
                    mem_strm = Nothing

                End If

            End Try

        End If

        Return lstData

    End Function

    ' XMLへ保存
    Public Function Save(Of T)(ByVal argDownLoadData As List(Of T)) As Object

        'オブジェクトの型を指定する
        'XmlSerializerオブジェクトを作成
        Dim serializer As New XmlSerializer(GetType(List(Of T)))

        'MemoryStreamオブジェクトを作成
        Dim mem_strm As New MemoryStream

        ' The list is serialized to memory, reloaded into an XmlDocument with whitespace
        ' preserved, and then written to the same path Load reads, replacing any existing file.
        Try

            'シリアル化し、書き込む
            serializer.Serialize(mem_strm, argDownLoadData)

            'MemoryStreamの一番最初にシーク
            mem_strm.Seek(0, SeekOrigin.Begin)

            'MemoryStreamに保存されているデータを元に復元
            Dim xml_doc As New XmlDocument

            'XMLオブジェクトを読み込む
            xml_doc.PreserveWhitespace = True
            xml_doc.Load(mem_strm)

            'XML暗号化
            Dim cSSX As New SkSecurity.SkSecurityXML

            'XMLファイル書き込む
            xml_doc.Save(Path.Combine(_rootFolder, _xmlFileName))

        Catch ex As Exception
            Throw
        Finally

            If Not (mem_strm Is Nothing) Then

                mem_strm.Close()
                mem_strm.Dispose()
                mem_strm = Nothing

            End If

        End Try

        ' Returns True whenever the save completes; failures reach the caller as exceptions
        ' instead.
        Return True

    End Function

    ''' <summary>
    ''' XML文字列からリストに読み込み
    ''' </summary>
    Public Function Read(Of T)(ByVal strPrm As String, ByRef lstData As List(Of T)) As Boolean

        ' Returns False for Nothing or empty input and for any deserialization error, and in those
        ' cases lstData keeps its previous value.
        Try
            If (String.IsNullOrEmpty(strPrm)) Then
                Return False
            End If

            'XML文字列からオブジェクトへ復元する
            Dim serializer As New XmlSerializer(GetType(List(Of T)))
            'シリアル化された文字列を読み込むためのリーダーを開く

            Using sr As New StringReader(strPrm)
                'シリアル化されたオブジェクトをデシリアライズする
                lstData = CType(serializer.Deserialize(sr), List(Of T))
                'リーダーを閉じる
                sr.Close()
            End Using

        Catch ex As Exception
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' リストからXML文字列に書き込み
    ''' </summary>
    Public Function Write(Of T)(ByRef strPrm As String, ByVal lstData As List(Of T)) As Boolean

        ' Any serialization error returns False with strPrm unchanged. Because the text goes
        ' through a StringWriter, the string carries an encoding="utf-16" declaration.
        Try
            'オブジェクトからXML文字列へ変換する
            Dim serializer As New XmlSerializer(GetType(List(Of T)))

            Using sw As New StringWriter()
                'シリアル化する
                serializer.Serialize(sw, lstData)
                strPrm = sw.ToString
                'ライターを閉じる
                sw.Close()
            End Using

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

End Class
End Namespace
