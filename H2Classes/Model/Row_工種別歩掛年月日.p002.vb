Imports System.ComponentModel

Namespace H2Classes.Model

    ' Members used by part 002 (歩掛詳細, Kihon_View_BukakariSyosai): the period within which the work
    ' type's 歩掛年月日 may be chosen, and a change notice the window raises after setting a value in code.
    Partial Public Class Row_工種別歩掛年月日
        Implements INotifyPropertyChanged

        <NonSerialized()>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public Property 歩掛開始年月 As Date
        Public Property 歩掛終了年月 As Date

        Public Sub RefreshProperty(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

    End Class

End Namespace
