' WPF view model for the file-path settings: it loads one JDFdata entry through SkXmlSerializer,
' exposes it alongside Title and ctpdatvarPath, and saves it back on demand. Each setter raises
' PropertyChanged with its property name so bound views refresh.
Imports System.ComponentModel
Imports DORVEVIA.Maintenance.Xml
Namespace DORVEVIA.Maintenance
Public Class JDFdataViewModels
    Implements INotifyPropertyChanged

    Private _JDFdataSettei As JDFdata
    ''' <summary>
    ''' ファイルパス秘設定値
    ''' </summary>
    ''' <returns></returns>
    Public Property JDFdataSettei As JDFdata
        Get
            Return _JDFdataSettei
        End Get
        Set(value As JDFdata)
            _JDFdataSettei = value
            OnPropertyChanged("JDFdataSettei")
        End Set
    End Property
    Private _Title As String
    ''' <summary>
    ''' タイトル
    ''' </summary>
    ''' <returns></returns>
    Public Property Title As String
        Get
            Return _Title
        End Get
        Set(value As String)
            _Title = value
            OnPropertyChanged("Title")
        End Set
    End Property
    Private _ctpdatvarPath As String
    Public Property ctpdatvarPath As String
        Get
            Return _ctpdatvarPath
        End Get
        Set(value As String)
            _ctpdatvarPath = value
            OnPropertyChanged("ctpdatvarPath")
        End Set
    End Property
    ''' <summary>
    ''' An empty or missing store yields a fresh JDFdata; otherwise the first stored entry is used.
    ''' Title starts empty, and ctpdatvarPath gets a fixed network path.
    ''' </summary>
    Public Sub New()
        'ファイルパス秘設定読み込み()
        Dim unit As New SkXmlSerializer("DownLoadData", "CD_Dload", "_JDFdata")
        Dim lstLoad As List(Of JDFdata) = unit.Load(Of JDFdata)()
        If lstLoad Is Nothing OrElse lstLoad.Count = 0 Then
            JDFdataSettei = New JDFdata
        Else
            JDFdataSettei = unit.Load(Of JDFdata)()(0)
        End If
        unit = Nothing
        Title = ""
        ctpdatvarPath = "\\fileserver.example\出荷版\ctdatver\ctdatver.txt"
    End Sub
    ''' <summary>
    ''' ファイルパス秘設定保存
    ''' </summary>
    Public Sub SaveJDFSettei()
        ' Uses the same serializer arguments as the constructor and saves a one-element list, so
        ' the store holds exactly the entry the constructor later reads back as element 0.
        Dim unit As New SkXmlSerializer("DownLoadData", "CD_Dload", "_JDFdata")
        Dim lst As New List(Of JDFdata)
        lst.Add(JDFdataSettei)
        unit.Save(Of JDFdata)(lst)
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Every setter calls this, even when the value has not changed.
    ''' </summary>
    Protected Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
End Class
End Namespace
