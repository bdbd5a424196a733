Namespace H2Classes.Model

    ''' <summary>One basic unit price (基礎単価, T114): its standard ID, name, spec, unit and validity period.</summary>
    <Global.System.Serializable()>
    Partial Public Class Row_T114

        Public Property A004_基礎単価標準ID As String
        Public Property M900_M_予備1 As String
        Public Property A011_名称 As String
        Public Property L000_設計書No As Integer
        Public Property A015_キーワード As String
        Public Property I010_集計区分_0_材料費_1_労務費_2_経費_3_損料_4_市場単価 As Integer
        Public Property A020_ユーザー集計区分 As String

    End Class

End Namespace
