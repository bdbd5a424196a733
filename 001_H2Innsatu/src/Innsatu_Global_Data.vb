''' <summary>
''' グローバル変数を定義しています。
''' </summary>
Public Class Innsatu_Global_Data
    ''' <summary>
    ''' Each dictionary is created once, on first use of the class, and shared process-wide; its
    ''' values come back as Object, so readers must cast them, and its keys are matched
    ''' case-sensitively.
    ''' </summary>
    Public Shared Property _dicH151 As New Dictionary(Of String, Object)
    Public Shared Property _dicH152 As New Dictionary(Of String, Object)
    Public Shared Property _dicH153 As New Dictionary(Of String, Object)

    Public Shared Property _dicT151 As New Dictionary(Of String, Object)
    Public Shared Property _dicT152 As New Dictionary(Of String, Object)
    Public Shared Property _dicT153 As New Dictionary(Of String, Object)

    Public Shared Property _dicT251 As New Dictionary(Of String, Object)
    Public Shared Property _dicT252 As New Dictionary(Of String, Object)
    Public Shared Property _dicT253 As New Dictionary(Of String, Object)

    ''' <summary>
    ''' Because the setter is public, a caller can swap in a new instance, and everyone else then
    ''' sees the replacement.
    ''' </summary>
    Public Shared Property _dsHyoujyun As New H2Classes.Model.DataSet_Hyoujyun

    Public Shared Property _dsUser As New H2Classes.Model.DataSet_User
    Public Shared Property _dic規格_労務補正 As New Dictionary(Of String, Object)
    Public Shared Property _dic労務一括割増 As New Dictionary(Of String, Object)
End Class
