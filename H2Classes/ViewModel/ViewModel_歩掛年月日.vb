Imports H2Classes.Model

Namespace H2Classes.ViewModel

    ''' <summary>
    ''' The labour-estimate dates (歩掛年月日) the licence allows, grouped by estimate year (歩掛年度), the rule
    ''' that picks one for an orderer and a unit-price date, and the per-work-type dates (工種別歩掛年月日).
    ''' The dates come from the licence (SkProtection_GI.BukaNen, "yyyyMM" entries; entries 13-31 in the month
    ''' place are year codes and stand for the year's start, April 1). The per-work-type dates are kept as text
    ''' lines "歩掛年月日,工種,工種の歩掛年月日" joined by ";" (the form ViewModel_Kensaku reads under
    ''' パラメータセンタ設定 "基本入力設定[,]工種別歩掛年月日").
    ''' </summary>
    Public Class ViewModel_歩掛年月日

        Private Const 日付書式 As String = "yyyy/MM/dd"
        Private Const 工種別歩掛年月日キー As String = "基本入力設定[,]工種別歩掛年月日"

        ''' <summary>Every licensed 歩掛年月日, oldest first.</summary>
        Public Property lst歩掛年月日全て As New List(Of Row_歩掛年月日)
        ''' <summary>One row per 歩掛年度: the latest date of the year.</summary>
        Public Property lst歩掛年度のみ As New List(Of Row_歩掛年月日)
        ''' <summary>Dates chosen before (filled by the callers that keep a history).</summary>
        Public Property lst歩掛年度_履歴 As New List(Of Row_歩掛年月日)
        ''' <summary>The list the year combo shows (set by the window).</summary>
        Public Property BukakariNedoItemSouce As List(Of Row_歩掛年月日)

        ''' <summary>The per-work-type setting text in force.</summary>
        Public Property KosyubetuBukakariNendo As String = ""
        ''' <summary>The per-work-type dates in force.</summary>
        Public Property ListKosyubetuBukakari As New List(Of Row_工種別歩掛年月日)

#Region "歩掛年月日の一覧"

        ''' <summary>Builds the lists from the licensed entries.</summary>
        Public Sub getItemsSource()
            Dim bukaNen As String() = New String() {}
            If System.Windows.Application.Current IsNot Nothing Then
                Dim protect = TryCast(System.Windows.Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)
                If protect IsNot Nothing AndAlso protect.BukaNen IsNot Nothing Then bukaNen = protect.BukaNen
            End If
            SetItemsSource(bukaNen)
        End Sub

        ''' <summary>Builds the lists from licence entries ("yyyyMM"; a month place of 13-31 is a year code).</summary>
        Public Sub SetItemsSource(ByVal bukaNen As IEnumerable(Of String))
            Dim dates As New SortedSet(Of Date)
            Dim years As New HashSet(Of Date)
            For Each s In bukaNen
                If s Is Nothing OrElse s.Length <> 6 OrElse Not IsNumeric(s) Then Continue For
                Dim y As Integer = CInt(s.Substring(0, 4)), m As Integer = CInt(s.Substring(4, 2))
                If m >= 1 AndAlso m <= 12 Then
                    dates.Add(New Date(y, m, 1))
                ElseIf m >= 13 AndAlso m <= 31 Then
                    Dim d As New Date(y, 4, 1)
                    dates.Add(d)
                    years.Add(d)
                End If
            Next

            lst歩掛年月日全て = New List(Of Row_歩掛年月日)
            Dim lstDates = dates.ToList()
            For i As Integer = 0 To lstDates.Count - 1
                Dim d = lstDates(i)
                Dim nendo As Integer = If(d.Month >= 4, d.Year, d.Year - 1)
                Dim row As New Row_歩掛年月日 With {
                    .歩掛年月日 = d,
                    .歩掛年度 = nendo & "年度",
                    .表示区分 = If(years.Contains(d), "年度", "年月"),
                    .DispLabel = nendo & "年度 " & d.ToString("yyyy/MM"),
                    .歩掛年月日_開始年月日 = d,
                    .歩掛年月日_終了年月日 = If(i < lstDates.Count - 1, lstDates(i + 1).AddDays(-1), Date.MaxValue.Date)}
                lst歩掛年月日全て.Add(row)
            Next

            lst歩掛年度のみ = New List(Of Row_歩掛年月日)
            For Each g In lst歩掛年月日全て.GroupBy(Function(r) r.歩掛年度)
                Dim latest = g.Last()
                latest.年度内最新 = True
                Dim yearRow = latest.Clone()
                yearRow.DispLabel = g.Key
                lst歩掛年度のみ.Add(yearRow)
            Next
        End Sub

        ''' <summary>The 歩掛年月日 row in force on a unit-price date (yyyyMM, or yyyyMMdd): the latest one on or before it.</summary>
        Private Function 単価適用日の歩掛年月日(ByVal int単価適用日 As Integer, ByVal str歩掛年度 As String) As Row_歩掛年月日
            Dim lst As IEnumerable(Of Row_歩掛年月日) = lst歩掛年月日全て
            If Not String.IsNullOrEmpty(str歩掛年度) Then lst = lst.Where(Function(r) r.歩掛年度 = str歩掛年度)
            Dim d As Date = 単価適用日ToDate(int単価適用日)
            If d = Date.MinValue Then Return lst.LastOrDefault()
            Return lst.Where(Function(r) r.歩掛年月日 <= d).LastOrDefault()
        End Function

        Private Shared Function 単価適用日ToDate(ByVal int単価適用日 As Integer) As Date
            Dim s = int単価適用日.ToString()
            Dim d As Date
            If s.Length = 6 AndAlso Date.TryParseExact(s & "01", "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, d) Then Return d
            If s.Length = 8 AndAlso Date.TryParseExact(s, "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, d) Then Return d
            Return Date.MinValue
        End Function

        ''' <summary>
        ''' Picks the 歩掛年月日 for the unit-price date: the latest licensed date on or before it; with bln年度指定,
        ''' the latest within str歩掛年度. The row is copied into r歩掛年月日 and the per-work-type setting for that
        ''' date is returned in str工種別歩掛年度. False when no licensed date fits.
        ''' </summary>
        Public Function ルールによる歩掛年月日の取得(ByRef r歩掛年月日 As Row_歩掛年月日, ByVal str歩掛年度 As String, ByVal str歩掛年度ルール As String,
                                           ByVal str歩掛年月ルール As String, ByVal int単価適用日 As Integer, ByVal str表示設定_ルール As String,
                                           ByVal bln年度指定 As Boolean, ByVal int発注者ID As Integer, ByRef str工種別歩掛年度 As String,
                                           ByVal strKeyWord As String) As Boolean
            If lst歩掛年月日全て.Count = 0 Then getItemsSource()
            Dim found = 単価適用日の歩掛年月日(int単価適用日, If(bln年度指定, str歩掛年度, Nothing))
            If found Is Nothing AndAlso bln年度指定 Then found = lst歩掛年月日全て.Where(Function(r) r.歩掛年度 = str歩掛年度).LastOrDefault()
            If found Is Nothing Then Return False
            If r歩掛年月日 Is Nothing Then r歩掛年月日 = New Row_歩掛年月日
            r歩掛年月日.歩掛年月日 = found.歩掛年月日
            r歩掛年月日.歩掛年度 = found.歩掛年度
            r歩掛年月日.表示区分 = found.表示区分
            r歩掛年月日.年度内最新 = found.年度内最新
            r歩掛年月日.DispLabel = found.DispLabel
            r歩掛年月日.歩掛年月日_開始年月日 = found.歩掛年月日_開始年月日
            r歩掛年月日.歩掛年月日_終了年月日 = found.歩掛年月日_終了年月日
            If ListKosyubetuBukakari IsNot Nothing AndAlso ListKosyubetuBukakari.Count > 0 Then
                str工種別歩掛年度 = GetKosyubetuBukakariData(ListKosyubetuBukakari, found.歩掛年月日)
            End If
            Return True
        End Function

        ''' <summary>The 歩掛年月日 the orderer's rules give for the unit-price date (Date.MinValue when none).</summary>
        Public Function GetBukakariNengetuByBukakariRule(ByVal int単価適用日 As Integer, ByVal row発注者 As row_HaccyuusyaMaster) As Date
            Dim r As Row_歩掛年月日 = Nothing
            Dim str工種別 As String = ""
            If row発注者 Is Nothing Then Return Date.MinValue
            If ルールによる歩掛年月日の取得(r, row発注者.歩掛年度, row発注者.歩掛年度ルール, row発注者.歩掛年月ルール, int単価適用日,
                                   row発注者.表示設定_ルール, False, 0, str工種別, row発注者.KeyWord) Then
                Return r.歩掛年月日
            End If
            Return Date.MinValue
        End Function

#End Region

#Region "工種別歩掛年月日"

        ''' <summary>True when a per-work-type setting is in force.</summary>
        Public Function IsKousyuBetuBukakari() As Boolean
            Return Not String.IsNullOrWhiteSpace(KosyubetuBukakariNendo) AndAlso ListKosyubetuBukakari IsNot Nothing AndAlso ListKosyubetuBukakari.Count > 0
        End Function

        ''' <summary>The 歩掛年月日 combo may be used while every work type has the same date.</summary>
        Public Function IsBukakariComboEnable() As Boolean
            If ListKosyubetuBukakari Is Nothing OrElse ListKosyubetuBukakari.Count = 0 Then Return True
            Return ListKosyubetuBukakari.Select(Function(r) r.歩掛年月日).Distinct().Count() = 1
        End Function

        ''' <summary>Sets every work type to one 歩掛年度 and 歩掛年月日.</summary>
        Public Sub KosyuBetuAllupdate(ByVal str歩掛年度 As String, ByVal dat歩掛年月日 As Date)
            If ListKosyubetuBukakari Is Nothing Then Return
            For Each r In ListKosyubetuBukakari
                r.歩掛年度 = str歩掛年度
                r.歩掛年月日 = dat歩掛年月日
                r.RefreshProperty("歩掛年月日")
            Next
            KosyubetuBukakariNendo = GetKosyubetuBukakariData(ListKosyubetuBukakari, dat歩掛年月日)
        End Sub

        ''' <summary>The setting text for the list: one line "歩掛年月日,工種,工種の歩掛年月日" per work type.</summary>
        Public Function GetKosyubetuBukakariData(ByVal lst As List(Of Row_工種別歩掛年月日), Optional ByVal dat歩掛年月日 As Date = Nothing) As String
            If lst Is Nothing Then Return ""
            Dim head As String = If(dat歩掛年月日 = Nothing, "", dat歩掛年月日.ToString(日付書式))
            Return String.Join(";", lst.Select(Function(r) head & "," & r.工種 & "," & r.歩掛年月日.ToString(日付書式)))
        End Function

        ''' <summary>Reads the setting text into rows; only lines for dat歩掛年月日 (or with no date) when it is given.</summary>
        Private Function 工種別リスト(ByVal str工種別歩掛年度 As String, ByVal dat歩掛年月日 As Date) As List(Of Row_工種別歩掛年月日)
            Dim ret As New List(Of Row_工種別歩掛年月日)
            If String.IsNullOrWhiteSpace(str工種別歩掛年度) Then Return ret
            Dim head As String = If(dat歩掛年月日 = Nothing, "", dat歩掛年月日.ToString(日付書式))
            For Each line In str工種別歩掛年度.Split(New String() {";", vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim a = line.Split(","c)
                If a.Length < 3 Then Continue For
                If head <> "" AndAlso a(0).Trim <> "" AndAlso a(0).Trim <> head Then Continue For
                Dim d As Date
                If Not Date.TryParse(a(2).Trim, d) Then Continue For
                Dim nendo = lst歩掛年月日全て.Where(Function(r) r.歩掛年月日 <= d).LastOrDefault()
                ret.Add(New Row_工種別歩掛年月日 With {
                    .工種 = a(1).Trim,
                    .歩掛年月日 = d,
                    .歩掛年度 = If(nendo Is Nothing, "", nendo.歩掛年度),
                    .歩掛開始年月 = If(lst歩掛年月日全て.Count > 0, lst歩掛年月日全て.First.歩掛年月日, d),
                    .歩掛終了年月 = If(dat歩掛年月日 = Nothing, d, dat歩掛年月日)})
            Next
            Return ret
        End Function

        ''' <summary>Fills lst from the setting text for the 歩掛年月日 in force.</summary>
        Public Sub SetBukakariNenGetuList(ByVal str工種別歩掛年度 As String, ByRef lst As List(Of Row_工種別歩掛年月日), ByVal dat歩掛年月日 As Date,
                                          ByVal str表示設定_ルール As String, ByVal int単価適用日 As Integer)
            lst = 工種別リスト(str工種別歩掛年度, dat歩掛年月日)
        End Sub

        ''' <summary>The per-work-type rows of the setting text whose dates lie between dat開始 and dat終了.</summary>
        Public Function GetBukakariNenGetuListForKosyubetuForHacyusya(ByVal int発注者ID As Integer, ByVal int単価適用日 As Integer, ByVal int区分 As Integer,
                                                                       ByVal str工種別歩掛年度 As String, ByVal dat開始 As Date, ByVal dat終了 As Date,
                                                                       ByVal str歩掛年度 As String, ByVal str表示設定_ルール As String,
                                                                       ByVal int単価適用日2 As Integer) As List(Of Row_工種別歩掛年月日)
            Return 工種別リスト(str工種別歩掛年度, Nothing).Where(Function(r) dat開始 <= r.歩掛年月日 AndAlso r.歩掛年月日 <= dat終了).ToList()
        End Function

        ''' <summary>Takes the per-work-type setting from a パラメータセンタ設定 text (JSON) for the unit-price date.</summary>
        Public Sub CheckKosyuBetuBukakari(ByVal strパラメータセンタ設定 As String, ByVal int単価適用日 As Integer)
            Dim skDic As New SkClasses.Common.Dictionary
            Dim s As String = ""
            If Not String.IsNullOrWhiteSpace(strパラメータセンタ設定) Then
                Dim dic = skDic.JsonDeserialize(strパラメータセンタ設定)
                If dic IsNot Nothing Then s = skDic.valueGet2(dic, 工種別歩掛年月日キー)
            End If
            KosyubetuBukakariNendo = If(s, "")
            Dim base = 単価適用日の歩掛年月日(int単価適用日, Nothing)
            ListKosyubetuBukakari = 工種別リスト(KosyubetuBukakariNendo, If(base Is Nothing, Nothing, base.歩掛年月日))
        End Sub

#End Region

    End Class

End Namespace
