Imports System.ComponentModel
Imports H2Classes.Model

''' <summary>
''' View model of the 端数処理 dialog for 機械設備 (Kihon_View_KeisanSettei_HasuuSyori_Kikaisetsubi,
''' opened by VB6_KikaiSetubi.Show_HasuuSyori). No file of the first commit holds it; written from
''' its callers: the dialog sets the header, the edition (ProKubu) and the 表題合計 mode, the grid of
''' Kihon_View_KeisanSettei_HasuuSyori_Base shows the header's rows, and VB6_KikaiSetubi reads the
''' edited header back after OK.
''' </summary>
Public Class Kihon_ViewModel_KeisanSettei_HasuuSyori_Base
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private _Row_KeisanSettei_Header As Row_KeisanSettei_Header

    Public Property ProKubu As Integer

    Public Property Mode_EH表題合計金額 As Boolean

    Public Property Row_KeisanSettei_Header As Row_KeisanSettei_Header
        Get
            Return _Row_KeisanSettei_Header
        End Get
        Set(value As Row_KeisanSettei_Header)
            _Row_KeisanSettei_Header = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Row_KeisanSettei_Header"))
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("端数処理明細"))
        End Set
    End Property

    ''' <summary>
    ''' The rows the grid edits: the header's own list, so edits reach the header directly.
    ''' </summary>
    Public ReadOnly Property 端数処理明細 As List(Of Row_KeisanSettei_Meisai)
        Get
            If _Row_KeisanSettei_Header Is Nothing Then Return Nothing
            Return _Row_KeisanSettei_Header.Row_KeisanSettei_Meisai1
        End Get
    End Property

End Class
