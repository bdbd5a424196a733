Namespace H2Classes.Model
' The program-wide constants: part 003's DORVEVIA.Maintenance.Global_Const, which this library compiles once
' (linked in H2Classes.vbproj), with the member the H2 parts read besides: CT_EVENTID.
Public Class Global_Const
    Inherits Global.DORVEVIA.Maintenance.Global_Const

    ''' <summary>
    ''' The event ID the H2 programs write their log entries under: the project number (PROJECT_NO "0820").
    ''' </summary>
    Public Shared ReadOnly CT_EVENTID As Integer = CInt(PROJECT_NO)
End Class

''' <summary>
''' Plain holder filled by the CT_*_TBL properties; any property they do not set stays Nothing.
''' </summary>
Public Class Global_Const_TableTaiouhyou
    Inherits Global.DORVEVIA.Maintenance.Global_Const_TableTaiouhyou
End Class

Public Class Global_Const_製品種類
    Inherits Global.DORVEVIA.Maintenance.Global_Const_製品種類
End Class

Public Class Global_Const_マスター選択モード
    Inherits Global.DORVEVIA.Maintenance.Global_Const_マスター選択モード
End Class

Public Class Global_Const_自動再検索モード
    Inherits Global.DORVEVIA.Maintenance.Global_Const_自動再検索モード
End Class

Public Class Global_Const_検索結果返却モード
    Inherits Global.DORVEVIA.Maintenance.Global_Const_検索結果返却モード
End Class

Public Class Global_Const_HK検索結果_優先度
    Inherits Global.DORVEVIA.Maintenance.Global_Const_HK検索結果_優先度
End Class

Public Class Global_Const_起動モード
    Inherits Global.DORVEVIA.Maintenance.Global_Const_起動モード
End Class

Public Class Global_Const_PDF変換ライブラリ_起動モード
    Inherits Global.DORVEVIA.Maintenance.Global_Const_PDF変換ライブラリ_起動モード
End Class

Public Class シート印刷モード
    Inherits Global.DORVEVIA.Maintenance.シート印刷モード
End Class

Public Class 施工パッケージ表示設定
    Inherits Global.DORVEVIA.Maintenance.施工パッケージ表示設定
End Class

''' <summary>
''' Constants and list items of the orderer master (発注者マスター): the 週休補正 (five-day-week correction)
''' entries and the correspondence tables (歩掛年月 / 単価適用日 / 地区) an orderer names.
''' </summary>
Partial Public Class Global_Const_発注者マスター

    ''' <summary>
    ''' One 週休補正 entry, listed for the orderer: part 003's DORVEVIA.Maintenance.週休補正 (its key names and
    ''' Generate週休補正係数Dictionary) with the values of the entry.
    ''' </summary>
    Partial Public Class 週休補正
        Inherits Global.DORVEVIA.Maintenance.週休補正

        Public Property ID As Object
        Public Property Name As String = ""
        Public Shadows Property 週休補正区分 As String = ""
        Public Shadows Property 階層 As String = ""
        Public Property 週休補正係数Dictionary As New Dictionary(Of String, String)
        ''' <summary>The text the entry is listed under.</summary>
        Public Property DisplayLabel As String = ""
        ''' <summary>The group the entry is listed in (its 階層 group); below 0 for none.</summary>
        Public Property 階層GroupNo As Integer = -1
        Public Property 階層GroupName As String = ""

        Public Overrides Function ToString() As String
            Return If(String.IsNullOrEmpty(DisplayLabel), If(String.IsNullOrEmpty(Name), 週休補正区分, Name), DisplayLabel)
        End Function
    End Class

    ''' <summary>An orderer's 歩掛年月 correspondence table entry, known by its table name.</summary>
    Partial Public Class 歩掛年月対応表
        Public Property 対応表名 As String = ""
    End Class

    ''' <summary>An orderer's 単価適用日 correspondence table entry, known by its table name.</summary>
    Partial Public Class 単価適用日対応表
        Public Property 対応表名 As String = ""
    End Class

    ''' <summary>An orderer's 地区 correspondence table entry, known by its table name.</summary>
    Partial Public Class 地区対応表
        Public Property 対応表名 As String = ""
    End Class

End Class
End Namespace
