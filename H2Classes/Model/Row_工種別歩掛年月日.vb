Namespace H2Classes.Model

    ''' <summary>The labour-estimate date (歩掛年月日) used for one work type (工種).</summary>
    <Global.System.Serializable()>
    Partial Public Class Row_工種別歩掛年月日
        Implements System.ComponentModel.INotifyPropertyChanged

        Public Property 工種 As String
        Public Property 歩掛年度 As String
        Public Property 歩掛年月日 As Date

        ' Members used by part 002 (歩掛詳細, Kihon_View_BukakariSyosai): the period within which the work
        ' type's 歩掛年月日 may be chosen, and a change notice the window raises after setting a value in code.
        <NonSerialized()>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Public Property 歩掛開始年月 As Date
        Public Property 歩掛終了年月 As Date

        Public Sub RefreshProperty(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub

    End Class

End Namespace
