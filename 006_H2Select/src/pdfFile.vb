''' <summary>
''' Holds one file path and its Bunrui group label for the selection list. Only FilePath changes
''' raise PropertyChanged, and because no equality is defined, list lookups on these objects compare
''' references.
''' </summary>
Public Class pdfFile : Implements System.ComponentModel.INotifyPropertyChanged

    Private _FilePath As String
    'PropertyChanged
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>FilePath</summary>
    Public Property FilePath As String
        Get
            Return _FilePath
        End Get
        Set(value As String)
            _FilePath = value
            'RaiseEvent実行
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("FilePath"))
        End Set
    End Property

    Public Sub New()
        Me.Bunrui = Nothing

    End Sub

    Public Sub New(FilePath As String)
        Me.FilePath = FilePath
        Me.Bunrui = Nothing
    End Sub

    ''' <summary>
    ''' AddFilePaths sets this after construction; changing it raises no notification.
    ''' </summary>
    Public Property Bunrui As String


End Class
