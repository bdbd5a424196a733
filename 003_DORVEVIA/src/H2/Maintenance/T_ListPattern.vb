' Holds one pattern entry: plain order and product fields plus an array of downloadable files from
' the cloud service reference. The file count and the has-file flag are taken from that array once
' it is set. KouseiFileCount falls back to its own stored value only while the array is Nothing.
Namespace H2.Maintenance
Public Class T_ListPattern

    Public Property SeihinKubun As String
    Public Property KenCode As Integer
    Public Property CDPatternID As Integer
    Public ReadOnly Property CDPatternCode As String
        Get
            ' Zero-pads the two values to two and three digits and joins them with a hyphen:
            ' KenCode 5 and CDPatternID 12 give "05-012". Wider values are not cut, so 123 and
            ' 4567 give "123-4567".
            Return String.Format("{0:00}-{1:000}", KenCode, CDPatternID)
        End Get
    End Property

    Private _KouseiFileLists As H2Cloud_ServiceReference.DownLoadFile()

    Public Property KouseiFileLists As H2Cloud_ServiceReference.DownLoadFile()
        Get
            Return _KouseiFileLists
        End Get
        Set(value As H2Cloud_ServiceReference.DownLoadFile())
            _KouseiFileLists = value
        End Set
    End Property

    Private _KouseiFileCount As Integer

    Public Property KouseiFileCount As Integer
        Get
            ' A count set through the setter is returned only while no array is assigned. Once an
            ' array exists its length wins, even when it is empty and the stored value is not
            ' zero.
            If KouseiFileLists Is Nothing Then
                Return _KouseiFileCount
            Else
                Return KouseiFileLists.Count
            End If
        End Get
        Set(value As Integer)
            _KouseiFileCount = value
        End Set
    End Property

    Public ReadOnly Property HasKouseiFile As Boolean
        Get

            If KouseiFileLists Is Nothing Then
                Return False
            ElseIf KouseiFileLists.Count = 0 Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Public Property CyumonID As Integer
    Public Property SeihinNo As Integer
    Public Property UserID As Integer
    Public Property SeihinID As Integer
    Public Property IsDisk不要 As Boolean
    Public Property PatternSakuseibi As Date
    Public Property Koshinbi As Date
    Public Property BukakariNen As Integer
    Public Property BukakariTuki As Integer
    Public Property HanMeisyo As String
    Public Property BasedSeihinID As Integer
End Class
End Namespace
