Imports System.ComponentModel

Namespace H2Classes.Model

    ''' <summary>One setting item of a settings list (設定): its value and the data version it belongs to; a changed value is announced.</summary>
    Partial Public Class Row_Settei_Base
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public Property DataVersion As String

        Private _設定値 As String
        Public Property 設定値 As String
            Get
                Return _設定値
            End Get
            Set(value As String)
                If _設定値 = value Then Return
                _設定値 = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("設定値"))
            End Set
        End Property

    End Class

End Namespace
