Namespace H2Classes.Model

    ''' <summary>
    ''' The template of one setting item of a settings group (パラメータセンタ設定グループ): its id (名称_ID), label,
    ''' input type (設定Type: checkbox, combobox, ParameterStringBuilder, ...), initial value, choices (設定値Item),
    ''' the levels it may be set at (設定レベル, e.g. "システム,発注者,積算") and the data version it was
    ''' introduced or last changed in.
    ''' </summary>
    <Global.System.Serializable()>
    Public Class SetteiTemplate

        Public Property 設定グループ名 As String = ""
        Public Property 名称_ID As String = ""
        Public Property 名称 As String = ""
        Public Property 分類１ As String = ""
        Public Property 設定Type As String = ""
        Public Property 初期値 As String = ""
        Public Property 設定値Item As String = ""
        Public Property 設定レベル As String = ""
        Public Property 表示区分 As Row_SetteiBase_表示モード = Row_SetteiBase_表示モード.ALL
        Public Property 表示プログラム区分 As String = ""
        Public Property ユーザー編集不可 As Row_SetteiBase_編集モード = Row_SetteiBase_編集モード.しない
        Public Property DataVersion As String = ""
        Public Property 最大文字数 As Integer
        Public Property 説明 As String = ""

        Public ReadOnly Property ToString設定レベル As String
            Get
                Return If(設定レベル, "")
            End Get
        End Property

        Public ReadOnly Property ToString表示区分 As String
            Get
                Return 表示区分.ToString()
            End Get
        End Property

        ''' <summary>
        ''' A stored value counts only when it was saved at this template's data version or later; an older
        ''' (or blank-versioned, when the template has a version) value gives way to the initial value.
        ''' </summary>
        Public Function GetDataVersionChecked設定値(ByVal str設定値 As String, ByVal strDataVersion As String) As String
            If String.IsNullOrEmpty(DataVersion) Then Return str設定値
            If String.CompareOrdinal(If(strDataVersion, ""), DataVersion) >= 0 Then Return str設定値
            Return 初期値
        End Function

    End Class

End Namespace
