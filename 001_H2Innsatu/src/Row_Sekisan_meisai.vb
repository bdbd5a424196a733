' Holds one row's values in plain properties; only setting 入力金額 raises PropertyChanged, for two
' names.
Option Explicit On
Option Strict On

Public Class Row_Sekisan_meisai
    Implements ComponentModel.INotifyPropertyChanged
    ''' <summary>
    ''' Setting these auto-properties raises no change notification.
    ''' </summary>
    Public Property 設計番号 As String
    Public Property 列Index As Integer
    Public Property 名称 As String
    Public Property レベル1名称 As String
    Public Property 明細種別 As String
    Public Property RowIndex As Integer
    Public Property ID As Integer
    Public Property 親ID As Integer
    Public Property カウントID As Integer

    Private _入力金額 As Decimal = 0
    Public Property 入力金額 As Decimal
        Get
            Return _入力金額
        End Get
        Set(value As Decimal)
            _入力金額 = value
            ' Every set raises both notifications, 積上げ金額 first, even when the new value equals the
            ' old one.
            OnPropertyChanged("積上げ金額")
            OnPropertyChanged("入力金額")
        End Set
    End Property

    ''' <summary>
    ''' Sends the given name to PropertyChanged listeners; when no handler is attached, RaiseEvent
    ''' does nothing.
    ''' </summary>
    Protected Sub OnPropertyChanged(ChangedPropertyName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(ChangedPropertyName))
    End Sub
    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

End Class
