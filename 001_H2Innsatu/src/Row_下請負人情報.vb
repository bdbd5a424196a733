Option Explicit On
Option Strict On

Public Class Row_下請負人情報
    Implements ComponentModel.INotifyPropertyChanged
    Public Property 会社名 As String
    Public Property 建設業許可番号 As String
    ''' <summary>
    ''' Nullable, so an unentered salary stays Nothing rather than reading as zero.
    ''' </summary>
    Public Property 配置技術者相当職年収 As Decimal?

    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

End Class
