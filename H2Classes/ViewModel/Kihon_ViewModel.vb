Imports H2Classes.Model

Namespace H2Classes.ViewModel

    ''' <summary>
    ''' The base settings of an open design document that other parts read (the printing part's
    ''' constants 積算n単価適用日 / 積算n単価地区): the unit-price date and region of an estimate. As in part
    ''' 002's H2.Kihon.Kihon_ViewModel (get単価適用日 / get地区名), an estimate without its own value takes
    ''' the month and region of its first ranked basic-price table.
    ''' </summary>
    Public Class Kihon_ViewModel

        Public Property T030_設計書インスタンス As ViewModel_T030_設計書

        Public Sub New()
        End Sub

        Public Sub New(ByVal vm設計書 As ViewModel_T030_設計書)
            T030_設計書インスタンス = vm設計書
        End Sub

        Private Function Estimate(ByVal 積算ID As Integer) As Row_T031_設計書_積算
            If T030_設計書インスタンス Is Nothing Then Return Nothing
            If Not T030_設計書インスタンス.childViewModel_T031_設計書_積算.積算Change(積算ID) Then Return Nothing
            Return T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算
        End Function

        ''' <summary>The first ranked basic-price table of the estimate as a detail-settings row, or Nothing.</summary>
        Private Shared Function First基礎(ByVal t As Row_T031_設計書_積算) As row_単価詳細設定
            Dim vm As New Kihon_ViewModel_単価詳細設定
            Dim tanka As New ViewModel_Tanka
            For Each kv In t.T031_単価詳細設定_基礎01_20.OrderBy(Function(x) x.Key)
                If String.IsNullOrEmpty(kv.Value) OrElse kv.Value.IndexOf(":"c) <= 0 Then Continue For
                Dim p As Integer = kv.Value.IndexOf(":"c)
                Return vm.Make_row(tanka, kv.Key, kv.Value.Substring(0, p), kv.Value.Substring(p + 1))
            Next
            Return Nothing
        End Function

        ''' <summary>The unit-price date (yyyymm) of the estimate; "0" when it has none.</summary>
        Public Function get単価適用日(ByVal 積算ID As Integer) As String
            Dim t As Row_T031_設計書_積算 = Estimate(積算ID)
            If t Is Nothing Then Return "0"
            If t.T031_A037_単価適用日.GetValueOrDefault() <> 0 Then Return t.T031_A037_単価適用日.Value.ToString()
            Dim r As row_単価詳細設定 = First基礎(t)
            Return If(r Is Nothing OrElse String.IsNullOrEmpty(r.TekiyouNengetu), "0", r.TekiyouNengetu)
        End Function

        ''' <summary>The unit-price region of the estimate; "" when it has none.</summary>
        Public Function get地区名(ByVal 積算ID As Integer) As String
            Dim t As Row_T031_設計書_積算 = Estimate(積算ID)
            If t Is Nothing Then Return ""
            If Not String.IsNullOrEmpty(t.T031_A039_単価地区) Then Return t.T031_A039_単価地区
            Dim r As row_単価詳細設定 = First基礎(t)
            Return If(r Is Nothing, "", If(r.Chiku, ""))
        End Function

        ''' <summary>
        ''' The name of the construction-package standard (施工パッケージ基準名) that the estimate's labour-estimate date
        ''' falls under: the standard's base month in the Japanese era ("令和06年04月基準"), the month of the date.
        ''' 表示設定 / 表示設定_ルール name the display setting; one that carries a "施工パッケージ基準名" parameter gives the name itself.
        ''' "" when no date is given.
        ''' </summary>
        Public Function get施工パッケージ基準名(ByVal str表示設定 As String, ByVal dat歩掛年月日 As Date, ByVal str表示設定_ルール As String) As String
            Dim sk As New SkClasses.Common.SkStringMath.SkStringData
            For Each s In {str表示設定, str表示設定_ルール}
                Dim v As String = sk.PrmGet(s, "施工パッケージ基準名")
                If Not String.IsNullOrEmpty(v) Then Return v
            Next
            If dat歩掛年月日 = Nothing Then Return ""
            Dim ci As New System.Globalization.CultureInfo("ja-JP", False)
            ci.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar
            Return dat歩掛年月日.ToString("ggyy年MM月", ci) & "基準"
        End Function

    End Class

End Namespace
