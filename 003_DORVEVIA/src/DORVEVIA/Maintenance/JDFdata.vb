' Holds the settings of one disc-writing job and turns them into a text file of KEY=value lines. A
' caller builds the object, which fills in defaults, then calls SetUserInfomation to derive JOB_ID
' and VOLUME_LABEL. It then calls SetFolderPath to fix the output folder and the DATA and
' REPLACE_FIELD paths. SaveFile writes GetJDFText under a JDF subfolder, using the name from
' GetJDF_FileName. Setting DISC_TYPE also adjusts JDFFORMAT and WRITING_SPEED, several setters
' raise PropertyChanged for listeners, and Copy yields a template for the next job with the
' per-job fields cleared.
Imports System.IO
Imports System.Text

Namespace DORVEVIA.Maintenance
Public Class JDFdata
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Maps each known disc type to its permitted writing speeds; the DISC_TYPE setter checks
    ''' membership here and falls back to the first entry.
    ''' </summary>
    Private CANNABLE_WRITING_SPEED As Dictionary(Of String, Decimal())

    Private Sub CreatCANNABLE_WRITING_SPEED()
        ' Must run before DISC_TYPE is first set, because that setter reads this dictionary; the
        ' constructor calls it as its first step.
        CANNABLE_WRITING_SPEED = New Dictionary(Of String, Decimal())
        With CANNABLE_WRITING_SPEED
            .Add("CD", {40, 32, 24, 16, 10, 4})
            .Add("DVD", {12, 8, 6, 4, 2, 2.4})
            .Add("DVD-DL", {8, 6, 4, 2, 2.4})
        End With
    End Sub

    ''' <summary>
    ''' -zo つまりJOB_ID。
    ''' </summary>
    Private _JOB_ID As String

    ''' <summary>
    ''' -zo つまりJOB_ID。
    ''' </summary>
    Public Property JOB_ID As String
        Get
            Return _JOB_ID
        End Get
        Set(value As String)
            _JOB_ID = value
        End Set
    End Property

    ''' <summary>
    ''' -co
    ''' </summary>
    Protected _COPIES As Integer

    ''' <summary>
    ''' -co
    ''' </summary>
    Public Property COPIES As Integer
        Get
            Return _COPIES
        End Get
        Set(value As Integer)
            _COPIES = value
            OnPropertyChanged("COPIES")
        End Set
    End Property

    Protected _DISC_TYPE As String
    Public Property DISC_TYPE As String
        Get
            Return _DISC_TYPE
        End Get
        Set(value As String)
            _DISC_TYPE = value
            OnPropertyChanged("DISC_TYPE")

            ' Keeps format and disc type consistent: a CD with either UDF102 format is switched to
            ' JOLIET, and a DVD or DVD-DL with ISO9660L2 or JOLIET is switched to UDF102. Formats
            ' that already fit, a Nothing format or an unknown disc type leave JDFFORMAT as it is.
            Select Case _DISC_TYPE
                Case "CD"
                    Select Case JDFFORMAT
                        Case "ISO9660L2", "JOLIET"
                        Case "UDF102", "UDF102_BRIDGE"
                            JDFFORMAT = "JOLIET"
                    End Select
                Case "DVD", "DVD-DL"
                    Select Case JDFFORMAT
                        Case "ISO9660L2", "JOLIET"
                            JDFFORMAT = "UDF102"
                        Case "UDF102", "UDF102_BRIDGE"
                    End Select
            End Select

            ' Example: switching to "DVD" while WRITING_SPEED is 24 finds 24 missing from the DVD
            ' list, so the speed becomes 12, its first entry. A speed that is listed, such as 8,
            ' is kept, and disc types not in the dictionary skip this check.
            If CANNABLE_WRITING_SPEED.ContainsKey(_DISC_TYPE) Then
                Dim w = CANNABLE_WRITING_SPEED(_DISC_TYPE)
                If w.Length AndAlso Not w.Contains(WRITING_SPEED) Then
                    WRITING_SPEED = w(0)
                End If
            End If
        End Set
    End Property

    Protected _WRITING_SPEED As Decimal
    Public Property WRITING_SPEED As Decimal
        Get
            Return _WRITING_SPEED
        End Get
        Set(value As Decimal)
            _WRITING_SPEED = value
            OnPropertyChanged("WRITING_SPEED")
        End Set
    End Property

    ''' <summary>
    ''' -co
    ''' </summary>
    Protected _COMPARE As String

    ''' <summary>
    ''' -co
    ''' </summary>
    Public Property COMPARE As String
        Get
            Return _COMPARE
        End Get
        Set(value As String)
            _COMPARE = value
            OnPropertyChanged("COMPARE")
        End Set
    End Property

    ''' <summary>
    ''' -fi
    ''' </summary>
    Protected _CLOSE_DISC As String

    ''' <summary>
    ''' -fi
    ''' </summary>
    Public Property CLOSE_DISC As String
        Get
            Return _CLOSE_DISC
        End Get
        Set(value As String)
            _CLOSE_DISC = value
            OnPropertyChanged("CLOSE_DISC")
        End Set
    End Property

    ''' <summary>
    ''' -fi
    ''' </summary>
    Protected _JDFFORMAT As String

    ''' <summary>
    ''' -fi
    ''' </summary>
    Public Property JDFFORMAT As String
        Get
            Return _JDFFORMAT
        End Get
        Set(value As String)
            _JDFFORMAT = value
            OnPropertyChanged("JDFFORMAT")
        End Set
    End Property

    ''' <summary>
    ''' -iso -ji
    ''' </summary>
    Private _DATA As String

    ''' <summary>
    ''' -iso -ji
    ''' </summary>
    Public Property DATA As String
        Get
            Return _DATA
        End Get
        Set(value As String)
            _DATA = value
        End Set
    End Property

    ''' <summary>
    ''' -iso -ji
    ''' </summary>
    Private _VOLUME_LABEL As String

    ''' <summary>
    ''' -iso -ji
    ''' </summary>
    Public Property VOLUME_LABEL As String
        Get
            Return _VOLUME_LABEL
        End Get
        Set(value As String)
            _VOLUME_LABEL = value
        End Set
    End Property

    ''' <summary>
    ''' -la
    ''' </summary>
    Private _LABEL As String

    ''' <summary>
    ''' -la
    ''' </summary>
    Public Property LABEL As String
        Get
            Return _LABEL
        End Get
        Set(value As String)
            _LABEL = value
            OnPropertyChanged("LABEL")
        End Set
    End Property

    ''' <summary>
    ''' -pr
    ''' </summary>
    Private _REPLACE_FIELD As String

    ''' <summary>
    ''' -pr
    ''' </summary>
    Public Property REPLACE_FIELD As String
        Get
            Return _REPLACE_FIELD
        End Get
        Set(value As String)
            _REPLACE_FIELD = value
        End Set
    End Property

    Private _TITLE As String
    Public Property TITLE As String
        Get
            Return _TITLE
        End Get
        Set(value As String)
            _TITLE = value
        End Set
    End Property

    Private _MakeDate As Date?
    Public Property MakeDate As Date?
        Get
            Return _MakeDate
        End Get
        Set(value As Date?)
            _MakeDate = value
        End Set
    End Property


    ''' <summary>
    ''' Order matters here: the speed table is built before DISC_TYPE is set. DISC_TYPE is set while
    ''' JDFFORMAT is still Nothing, so no format switch happens. WRITING_SPEED is then 0, so it
    ''' first becomes 40 from the CD list before being set to 24 below.
    ''' </summary>
    Public Sub New()
        CreatCANNABLE_WRITING_SPEED()

        JOB_ID = ""


        Me.COPIES = 1


        ' CDのときには"CD"、DVDの時には"DVD"となります。
        Me.DISC_TYPE = "CD"


        Me.WRITING_SPEED = 24

        ' 基本は"YES"に。“NO"の場合、正しく書かれているかどうかのチェックは行われません。
        Me.COMPARE = "YES"


        ' ディスクに登録情報を書き込む際に利用します。
        Me.CLOSE_DISC = "NO"

        ' CDの時には"JOLIET"、DVDの時には"UDF102"となります。
        Me.JDFFORMAT = "JOLIET"

        ' これはデータの場所が入ります。
        Me.DATA = ""
        Me.VOLUME_LABEL = ""

        'これはそのJOB_IDにあったデータの場所を指定してください。
        Me.LABEL = ""


        'これはパターンです
        Me.REPLACE_FIELD = ""

        ' LABEL holds this fixed template path after construction, and Copy carries it over
        ' unchanged.
        Me.LABEL = "\\discserver.example\CDレーベル\DiscMaker_GI.tdd"

    End Sub


    ''' <summary>
    ''' MemberwiseClone is shallow: the copy shares the speed dictionary and keeps SaveDirectory,
    ''' the disc settings, LABEL and the handlers attached to PropertyChanged. Only JOB_ID, DATA,
    ''' VOLUME_LABEL and REPLACE_FIELD are blanked, so SetUserInfomation and SetFolderPath are
    ''' needed again before saving.
    ''' </summary>
    Public Function Copy() As JDFdata
        Dim info = CType(Me.MemberwiseClone, JDFdata)
        info.JOB_ID = ""
        info.DATA = ""
        info.VOLUME_LABEL = ""
        info.REPLACE_FIELD = ""
        Return info
    End Function


    Private SaveDirectory As String
    ''' <summary>
    ''' Example: FolderPath "D:\out", PatternName "P1" and NewJOB_ID "05_012_u_p" give DATA
    ''' "D:\out\P1" and REPLACE_FIELD "D:\out\JDF\作業用\05_012_u_p_Print.dat". NewJOB_ID is used as
    ''' given, not read from JOB_ID, and a blank PatternName makes DATA the folder itself. A blank
    ''' FolderPath returns False and changes nothing, leaving SaveDirectory as before.
    ''' </summary>
    Public Function SetFolderPath(FolderPath As String, PatternName As String, NewJOB_ID As String) As Boolean

        If Not String.IsNullOrWhiteSpace(FolderPath) Then
            SaveDirectory = FolderPath
            Me.DATA = If(Not String.IsNullOrWhiteSpace(PatternName),
                System.IO.Path.Combine(FolderPath, PatternName), FolderPath)
            Me.REPLACE_FIELD = System.IO.Path.Combine(FolderPath, "JDF\作業用", NewJOB_ID + "_Print.dat")
            Return True
        End If

        Return False
    End Function

    Public Sub SetUserInfomation(UserID As String, ProductID As String, KenCode As Integer, CDPatternID As Integer)

        ' Both branches build JOB_ID alike, padding KenCode to two digits and CDPatternID to
        ' three. Example: KenCode 5, CDPatternID 12, UserID "u" and ProductID "p" give JOB_ID
        ' "05_012_u_p" and VOLUME_LABEL "05_012", while KenCode 0 leaves VOLUME_LABEL empty.
        ' Values wider than the pattern, such as 123 for KenCode, are written in full.
        If KenCode = 0 Then
            Me.JOB_ID = String.Format("{0:00}_{1:000}_{2}_{3}", KenCode, CDPatternID, UserID, ProductID)
            Me.VOLUME_LABEL = ""
        Else
            Me.JOB_ID = String.Format("{0:00}_{1:000}_{2}_{3}", KenCode, CDPatternID, UserID, ProductID)
            Me.VOLUME_LABEL = String.Format("{0:00}_{1:000}", KenCode, CDPatternID)
        End If

    End Sub

    ''' <summary>
    ''' An empty JOB_ID yields just ".JDF", so the name depends on SetUserInfomation having set
    ''' JOB_ID.
    ''' </summary>
    Public Function GetJDF_FileName() As String
        Return Me.JOB_ID + ".JDF"
    End Function


    ''' <summary>
    ''' Writes one KEY=value line per setting in this fixed order, each ended by
    ''' Environment.NewLine. JDFFORMAT goes out under the key FORMAT, and a Nothing string leaves
    ''' the value after the equals sign empty.
    ''' </summary>
    Public Function GetJDFText() As String
        Dim sb As StringBuilder = New StringBuilder()

        sb.Clear()
        sb.Append("JOB_ID=") : sb.AppendLine(Me.JOB_ID)
        sb.Append("COPIES=") : sb.AppendLine(Me.COPIES)
        sb.Append("DISC_TYPE=") : sb.AppendLine(Me.DISC_TYPE)
        sb.Append("WRITING_SPEED=") : sb.AppendLine(Me.WRITING_SPEED)
        sb.Append("COMPARE=") : sb.AppendLine(Me.COMPARE)
        sb.Append("CLOSE_DISC=") : sb.AppendLine(Me.CLOSE_DISC)
        sb.Append("COMPARE=") : sb.AppendLine(Me.COMPARE)
        sb.Append("FORMAT=") : sb.AppendLine(Me.JDFFORMAT)
        sb.Append("DATA=") : sb.AppendLine(Me.DATA)
        sb.Append("VOLUME_LABEL=") : sb.AppendLine(Me.VOLUME_LABEL)
        sb.Append("LABEL=") : sb.AppendLine(Me.LABEL)
        sb.Append("REPLACE_FIELD=") : sb.AppendLine(Me.REPLACE_FIELD)

        Return sb.ToString
    End Function


    ''' <summary>
    ''' Requires a successful SetFolderPath first, since SaveDirectory is otherwise Nothing and
    ''' Path.Combine throws. It creates the JDF subfolder when missing and overwrites any existing
    ''' file of the same name, encoding the text as Shift-JIS; any exception is rethrown to the
    ''' caller.
    ''' </summary>
    Public Sub SaveFile()
        Try
            If Not Directory.Exists(Path.Combine(SaveDirectory, "JDF")) Then
                Directory.CreateDirectory(Path.Combine(SaveDirectory, "JDF"))
            End If
            File.WriteAllText(Path.Combine(SaveDirectory, "JDF", Me.GetJDF_FileName()), Me.GetJDFText(),
            Encoding.GetEncoding("shift-jis"))
        Catch ex As Exception
            Throw
        End Try
    End Sub

#Region " INotifyPropertyChanged "
    ''' <summary>
    ''' プロパティが変わったときに発生するイベント
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler _
                Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    '''  PropertyChangedイベントを発生させる
    ''' </summary>
    ''' <param name="propertyName"></param>
    Protected Sub OnPropertyChanged(ByVal propertyName As String)
        ' Raised on every set of COPIES, DISC_TYPE, WRITING_SPEED, COMPARE, CLOSE_DISC, JDFFORMAT
        ' and LABEL, even when the value is unchanged; the other properties raise nothing. With no
        ' handlers attached, RaiseEvent does nothing.
        RaiseEvent PropertyChanged(Me, _
            New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
#End Region

End Class
End Namespace
