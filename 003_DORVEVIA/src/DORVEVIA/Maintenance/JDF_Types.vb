' Holds the fields of a print job and turns them into key=value text lines, which SaveFile writes
' to disk in Shift-JIS after creating the folder. The other classes are fixed option lists, filled
' in their constructors, for disc type, compare, close-disc, file system format and writing speed.
' They are observable collections, so bound views see any later changes.
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Text

Namespace DORVEVIA.Maintenance
Public Class JDFPrintData

    Public Property Title As String = ""
    Public Property UserID As Integer
    Public Property ProductID As Integer
    Public Property PatID As String = ""
    Public Property MakeDate As Date? = Nothing

    ''' <summary>
    ''' Writes one key=value line per field in a fixed order: Title, UserID, ProductID, MakeDate,
    ''' PatID. An empty or missing value leaves nothing after the equals sign, and the PatID line
    ''' has no trailing newline.
    ''' </summary>
    Public Function GetJDFPrintDataText() As String
        Dim sJDFData As New System.Text.StringBuilder
        sJDFData.Clear()
        sJDFData.Append("Title=")
        If Not String.IsNullOrEmpty(Me.Title) Then sJDFData.Append(Me.Title)
        sJDFData.AppendLine()

        sJDFData.Append("UserID=")
        sJDFData.AppendLine(Me.UserID.ToString)
        sJDFData.Append("ProductID=")
        sJDFData.AppendLine(Me.ProductID.ToString)
        sJDFData.Append("MakeDate=")
        If Me.MakeDate.HasValue Then
            ' Two-digit year with dots, so 5 March 2024 gives 24.03.05.
            sJDFData.AppendLine(Me.MakeDate.Value.ToString("yy.MM.dd"))
        Else
            sJDFData.AppendLine()
        End If

        sJDFData.Append("PatID=")
        If Not String.IsNullOrEmpty(Me.PatID) Then sJDFData.Append(Me.PatID)

        Return sJDFData.ToString
    End Function

    ''' <summary>
    ''' Builds the text through GetJDFPrintDataText and writes it as Shift-JIS, replacing any
    ''' existing file at that path.
    ''' </summary>
    Public Sub SaveFile(ByVal FileFullPath As String)
        Try
            If Not Directory.Exists(Path.GetDirectoryName(FileFullPath)) Then
                Directory.CreateDirectory(Path.GetDirectoryName(FileFullPath))
            End If

            File.WriteAllText(FileFullPath, Me.GetJDFPrintDataText, System.Text.Encoding.GetEncoding("shift-jis"))
        Catch ex As Exception
            Throw
        End Try
    End Sub
End Class

Public Class JDF_Disc_Types
    Inherits ObservableCollection(Of String)

    Public Sub New()
        Me.Add("CD")
        Me.Add("DVD")
        Me.Add("DVD-DL")
    End Sub
End Class

Public Class JDF_COMPAREs
    Inherits ObservableCollection(Of String)

    Public Sub New()
        Me.Add("YES")
        Me.Add("NO")
    End Sub
End Class

Public Class JDF_CLOSE_DISCs
    Inherits ObservableCollection(Of String)

    Public Sub New()
        Me.Add("YES")
        Me.Add("NO")
    End Sub
End Class

Public Class JDF_FORMATs
    Inherits ObservableCollection(Of String)

    Public Sub New()
        Me.Add("ISO9660L2")
        Me.Add("JOLIET")
        Me.Add("UDF102")
        Me.Add("UDF102_BRIDGE")
    End Sub
End Class

Public Class JDF_WRITING_SPEEDs
    Inherits ObservableCollection(Of Decimal)

    ''' <summary>
    ''' Speeds are listed fastest first, and Decimal keeps 2.4 exact.
    ''' </summary>
    Public Sub New()
        Me.Add(40)
        Me.Add(32)
        Me.Add(24)
        Me.Add(16)
        Me.Add(12)
        Me.Add(10)
        Me.Add(8)
        Me.Add(6)
        Me.Add(4)
        Me.Add(2.4D)
        Me.Add(2)
    End Sub
End Class
End Namespace
