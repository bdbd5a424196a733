Option Explicit On
Option Strict On

''' <summary>
''' One row of the subcontractor grid. Each setter stores its value and then raises PropertyChanged
''' with the property's name, so a bound view refreshes only after the field holds the new value; it
''' raises even when the value set equals the old one.
''' </summary>
Public Class Row_下請負人情報
    Implements ComponentModel.INotifyPropertyChanged
    Private _会社名 As String
    Public Property 会社名 As String
        Get
            Return _会社名
        End Get
        Set(value As String)
            _会社名 = value
            OnPropertyChanged("会社名")
        End Set
    End Property
    Private _建設業許可番号 As String
    Public Property 建設業許可番号 As String
        Get
            Return _建設業許可番号
        End Get
        Set(value As String)
            _建設業許可番号 = value
            OnPropertyChanged("建設業許可番号")
        End Set
    End Property
    Private _配置技術者相当職年収 As Decimal?
    ''' <summary>
    ''' Nullable, so an unentered salary stays Nothing rather than reading as zero.
    ''' </summary>
    Public Property 配置技術者相当職年収 As Decimal?
        Get
            Return _配置技術者相当職年収
        End Get
        Set(value As Decimal?)
            _配置技術者相当職年収 = value
            OnPropertyChanged("配置技術者相当職年収")
        End Set
    End Property

    ''' <summary>
    ''' The name is passed as a literal, so renaming a property without changing this string leaves
    ''' bound views listening for the old name; RaiseEvent does nothing when no handler is attached.
    ''' </summary>
    Protected Sub OnPropertyChanged(ChangedPropertyName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(ChangedPropertyName))
    End Sub
    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

End Class
