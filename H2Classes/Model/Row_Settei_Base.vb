Imports System.ComponentModel

Namespace H2Classes.Model

    ''' <summary>One setting item of a settings list (設定): its value and the data version it belongs to; a changed value is announced.</summary>
    Partial Public Class Row_Settei_Base
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public Property DataVersion As String

        ' The columns the settings grid (002 Kihon_View_SekoPackageSettei_UC) shows for a row, taken from its template.
        Public Property 名称_ID As String
        Public Property 名称 As String
        Public Property 分類１ As String
        Public Property 設定単位 As String
        Public Property 説明 As String
        Public Property 表示区分 As Row_SetteiBase_表示モード
        Public Property 表示プログラム区分 As String
        Public Property 初期値DataVersion As String
        Public Property 環境設定DataVersion As String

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
