Imports System.Globalization

Namespace SkClasses.Common.SkStringMath

    ''' <summary>
    ''' Rounding (端数処理), number formatting and date texts. Rounding methods by name: "四捨五入" (half away from
    ''' zero), "JIS四捨五入" (half to even), "切り捨て" (toward zero), "切り上げ" (away from zero); any other name
    ''' leaves the value as it is. A digit count n keeps n decimals; a negative n rounds to 10^-n.
    ''' </summary>
    Public Class SkStringMath

        ' The parameter-string helpers are reached through this class too (PrmGet, PrmSet, ...).
        Private ReadOnly _sd As New SkStringData

#Region "端数処理"

        ''' <summary>Rounds decValue by str端数処理 to int桁 decimals (negative: to tens, hundreds, ...).</summary>
        Public Function HasuSyori(ByVal str端数処理 As String, ByVal int桁 As Integer, ByVal decValue As Object) As Decimal
            Dim dec As Decimal = ToDec(decValue)
            Return Round(If(str端数処理, "").Trim, int桁, dec)
        End Function

        ''' <summary>
        ''' Rounds decValue by str端数処理 to int有効桁 significant digits (strMode "" and others alike), e.g.
        ''' 123.5 with 3 digits and 切り捨て gives 123. Zero, or a digit count of 0 or less, leaves the value.
        ''' </summary>
        Public Function HasuSyori(ByVal strMode As String, ByVal str端数処理 As String, ByVal int有効桁 As Integer, ByVal decValue As Object) As Decimal
            Dim dec As Decimal = ToDec(decValue)
            If dec = 0D OrElse int有効桁 <= 0 Then Return dec
            Dim int範囲 As Integer = CInt(Math.Floor(Math.Log10(Math.Abs(CDbl(dec))))) + 1
            Return Round(If(str端数処理, "").Trim, int有効桁 - int範囲, dec)
        End Function

        Private Shared Function ToDec(ByVal value As Object) As Decimal
            If value Is Nothing OrElse IsDBNull(value) Then Return 0D
            If TypeOf value Is String AndAlso String.IsNullOrWhiteSpace(CStr(value)) Then Return 0D
            Return CDec(value)
        End Function

        Private Shared Function Round(ByVal method As String, ByVal digits As Integer, ByVal dec As Decimal) As Decimal
            If digits > 28 Then digits = 28
            Dim scale As Decimal = 1D
            For i As Integer = 1 To Math.Abs(digits)
                scale *= 10D
            Next
            Dim x As Decimal = If(digits >= 0, dec * scale, dec / scale)
            Select Case method
                Case "四捨五入"
                    x = Math.Round(x, 0, MidpointRounding.AwayFromZero)
                Case "JIS四捨五入"
                    x = Math.Round(x, 0, MidpointRounding.ToEven)
                Case "切り捨て", "切捨て", "切捨"
                    x = Math.Truncate(x)
                Case "切り上げ", "切上げ", "切上"
                    x = If(x >= 0, Math.Ceiling(x), Math.Floor(x))
                Case Else
                    Return dec
            End Select
            Return If(digits >= 0, x / scale, x * scale)
        End Function

        ''' <summary>Significant digits of a number text: leading zeros and, without a decimal point, trailing zeros do not count.</summary>
        Public Function CalcYukoketa(ByVal strValue As String) As Integer
            If String.IsNullOrWhiteSpace(strValue) Then Return 0
            Dim s As String = StrConv(strValue, VbStrConv.Narrow).Trim.Replace(",", "").TrimStart("-"c, "+"c)
            If s.Contains(".") Then
                s = s.Replace(".", "").TrimStart("0"c)
            Else
                s = s.TrimStart("0"c).TrimEnd("0"c)
            End If
            Dim n As Integer = 0
            For Each c As Char In s
                If Char.IsDigit(c) Then n += 1
            Next
            Return n
        End Function

        ''' <summary>
        ''' The rounding of a heading amount (施工パッケージ 表題): decValue rounded by the method str端数処理 to
        ''' int有効桁 significant digits; a negative amount uses strマイナス端数処理 when one is given.
        ''' int位下げ lowers the digit count by that many places for amounts of int位下げ基準 or more.
        ''' </summary>
        Public Function Santeitani_Keisan(ByVal intMode As Object, ByVal decValue As Object, ByVal str端数処理 As Object, ByVal int有効桁 As Object,
                                          ByVal strマイナス端数処理 As Object, ByVal int位下げ As Object, ByVal int位下げ基準 As Object, ByVal int最小桁 As Object) As Decimal
            Dim dec As Decimal = ToDec(decValue)
            Dim method As String = If(str端数処理 Is Nothing, "", CStr(str端数処理))
            If dec < 0 AndAlso strマイナス端数処理 IsNot Nothing AndAlso Not IsNumeric(strマイナス端数処理) AndAlso CStr(strマイナス端数処理).Trim <> "" Then
                method = CStr(strマイナス端数処理)
            End If
            Dim keta As Integer = If(IsNumeric(int有効桁), CInt(int有効桁), 0)
            If IsNumeric(int位下げ) AndAlso IsNumeric(int位下げ基準) AndAlso CDec(int位下げ基準) > 0 AndAlso Math.Abs(dec) >= CDec(int位下げ基準) Then
                keta -= CInt(int位下げ)
            End If
            If IsNumeric(int最小桁) AndAlso keta < CInt(int最小桁) Then keta = CInt(int最小桁)
            Return HasuSyori(CStr(intMode), method, keta, dec)
        End Function

        ''' <summary>
        ''' The quantity that gives decAmount at decUnitPrice, rounded by the method str端数処理 to int桁 decimals
        ''' (0 unit price gives 0).
        ''' </summary>
        Public Function SuuryouHsusyori_Keisan(ByVal int桁 As Object, ByVal str端数処理 As Object, ByVal decUnitPrice As Object, ByVal decAmount As Object) As Decimal
            Dim price As Decimal = ToDec(decUnitPrice)
            If price = 0D Then Return 0D
            Dim keta As Integer = If(IsNumeric(int桁), CInt(int桁), 0)
            Return HasuSyori(If(str端数処理 Is Nothing, "", CStr(str端数処理)), keta, ToDec(decAmount) / price)
        End Function

        ''' <summary>
        ''' Rounds a unit price by the rule str端数処理 ("method" or "method:digits"); the 4th argument, when
        ''' numeric, gives the digits instead. An unknown method leaves the price.
        ''' </summary>
        Public Function TankaHsusyori_Keisan(ByVal str端数処理 As Object, ByVal decValue As Object, ParamArray args() As Object) As Decimal
            Dim rule As String = If(str端数処理 Is Nothing, "", CStr(str端数処理))
            Dim method As String = rule
            Dim keta As Integer = 0
            If rule.Contains(":") Then
                method = Split(rule, ":")(0)
                If IsNumeric(Split(rule, ":")(1)) Then keta = CInt(Split(rule, ":")(1))
            End If
            If args IsNot Nothing AndAlso args.Length >= 2 AndAlso IsNumeric(args(1)) AndAlso CInt(args(1)) <> 0 Then
                keta = CInt(args(1))
            End If
            Return HasuSyori(method, keta, decValue)
        End Function

#End Region

#Region "文字列による計算"
        ' Amounts as texts, computed in Decimal; int桁 decimals are kept (at most 28).

        Private Shared Function Keep(ByVal dec As Decimal, ByVal int桁 As Integer) As String
            Return Math.Round(dec, Math.Min(Math.Max(int桁, 0), 28), MidpointRounding.AwayFromZero).ToString(CultureInfo.InvariantCulture)
        End Function

        Public Function cal_足算(ByVal str1 As Object, ByVal str2 As Object, Optional ByVal int桁 As Integer = 28) As String
            Return Keep(ToDec(str1) + ToDec(str2), int桁)
        End Function

        Public Function cal_減算(ByVal str1 As Object, ByVal str2 As Object, Optional ByVal int桁 As Integer = 28) As String
            Return Keep(ToDec(str1) - ToDec(str2), int桁)
        End Function

        Public Function cal_乗算(ByVal str1 As Object, ByVal str2 As Object, Optional ByVal int桁 As Integer = 28) As String
            Return Keep(ToDec(str1) * ToDec(str2), int桁)
        End Function

        ''' <summary>Division; a zero divisor gives "0".</summary>
        Public Function cal_除算(ByVal str1 As Object, ByVal str2 As Object, Optional ByVal int桁 As Integer = 28) As String
            Dim d2 As Decimal = ToDec(str2)
            If d2 = 0D Then Return "0"
            Return Keep(ToDec(str1) / d2, int桁)
        End Function

        ''' <summary>Rounds the amount text by the method to int桁 decimals; the method "" means 四捨五入.</summary>
        Public Function cal_端数処理(ByVal str端数処理 As String, ByVal strValue As Object, ByVal int桁 As Integer) As String
            Dim method As String = If(String.IsNullOrWhiteSpace(str端数処理), "四捨五入", str端数処理.Trim)
            Return Round(method, Math.Min(int桁, 28), ToDec(strValue)).ToString(CultureInfo.InvariantCulture)
        End Function

#End Region

#Region "書式"

        ''' <summary>
        ''' Formats a number: "D&lt;n&gt;" pads the integer with zeros to n digits, "{0:…}" is a composite format,
        ''' "円" gives "#,##0円"; anything else is a VB Format pattern. Non-numbers come back as text.
        ''' </summary>
        Public Function StrSuti(ByVal strFormat As String, ByVal value As Object) As String
            If value Is Nothing OrElse IsDBNull(value) Then Return ""
            If Not IsNumeric(value) Then Return CStr(value)
            If strFormat Is Nothing Then strFormat = ""
            If strFormat.Contains("{") Then
                Return String.Format(strFormat, CDec(value))
            End If
            If strFormat.Length > 1 AndAlso strFormat(0) = "D"c AndAlso IsNumeric(strFormat.Substring(1)) Then
                Dim n As Integer = CInt(strFormat.Substring(1))
                Dim dec As Decimal = Math.Truncate(CDec(value))
                Dim s As String = Math.Abs(dec).ToString(CultureInfo.InvariantCulture).PadLeft(n, "0"c)
                Return If(dec < 0, "-" & s, s)
            End If
            If strFormat = "円" Then
                Return CDec(value).ToString("#,##0") & "円"
            End If
            Return Format(CDec(value), strFormat)
        End Function

        ''' <summary>Compares two date texts as dates (as texts when either is no date): -1, 0 or 1.</summary>
        Public Function CompareString(ByVal str1 As Object, ByVal str2 As Object) As Integer
            Dim d1, d2 As Date
            If str1 IsNot Nothing AndAlso str2 IsNot Nothing AndAlso Date.TryParse(CStr(str1), d1) AndAlso Date.TryParse(CStr(str2), d2) Then
                Return Date.Compare(d1, d2)
            End If
            Return Math.Sign(String.CompareOrdinal(If(str1 Is Nothing, "", CStr(str1)), If(str2 Is Nothing, "", CStr(str2))))
        End Function

        ''' <summary>
        ''' "取り消し": args(0) is the text; the part from the marker args(1) up to and including the end mark
        ''' args(2) (or to the end) is removed.
        ''' </summary>
        Public Function Function_String(ByVal strFunction As String, ByVal args() As String) As String
            Select Case strFunction
                Case "取り消し"
                    Dim s As String = If(args(0), "")
                    Dim marker As String = If(args.Length > 1, args(1), "")
                    Dim endMark As String = If(args.Length > 2, args(2), "")
                    If marker = "" Then Return s
                    Dim p As Integer = s.IndexOf(marker)
                    If p < 0 Then Return s
                    Dim q As Integer = If(endMark = "", -1, s.IndexOf(endMark, p + marker.Length))
                    If q < 0 Then Return s.Substring(0, p)
                    Return s.Substring(0, p) & s.Substring(q + endMark.Length)
                Case Else
                    Return If(args IsNot Nothing AndAlso args.Length > 0, args(0), "")
            End Select
        End Function

#End Region

#Region "日付"

        Private Shared Function JapaneseCulture() As CultureInfo
            Dim ci As New CultureInfo("ja-JP")
            ci.DateTimeFormat.Calendar = New JapaneseCalendar
            Return ci
        End Function

        ''' <summary>
        ''' Date texts: "四月始和暦年度" gives the Japanese-era fiscal year (April start), e.g. 2021/03/31 →
        ''' "令和2年度"; "日付型" gives yyyy/MM/dd; any other text is a format in the Japanese calendar (ggyy年MM月).
        ''' A text that is no date comes back unchanged.
        ''' </summary>
        Public Function Date_Time(ByVal strFormat As String, ByVal strValue As Object) As String
            If strValue Is Nothing OrElse IsDBNull(strValue) Then Return ""
            Dim d As Date
            If Not Date.TryParse(CStr(strValue), d) Then Return CStr(strValue)
            Select Case strFormat
                Case "四月始和暦年度"
                    Dim fy As Date = If(d.Month < 4, New Date(d.Year - 1, 4, 1), New Date(d.Year, 4, 1))
                    Return fy.ToString("ggy", JapaneseCulture) & "年度"
                Case "日付型"
                    Return d.ToString("yyyy/MM/dd")
                Case Else
                    Return d.ToString(strFormat, JapaneseCulture)
            End Select
        End Function

        ''' <summary>A Japanese-era date text (e.g. "令和3年4月1日", "R3.4.1") as a western yyyy/MM/dd; other texts are returned as they are.</summary>
        Public Function Windows和暦_西暦対応(ByVal strMode As String, ByVal strValue As Object) As String
            If strValue Is Nothing OrElse IsDBNull(strValue) Then Return ""
            Dim s As String = CStr(strValue)
            Dim d As Date
            If Date.TryParse(s, JapaneseCulture, DateTimeStyles.None, d) Then
                Return d.ToString("yyyy/MM/dd")
            End If
            Return s
        End Function

#End Region

#Region "パラメータ文字列（SkStringData と同じ）"

        Public Function PrmGet(ByVal strPrm As Object, ByVal strKey As String, Optional ByVal strDelimita As String = SkStringData.DefaultDelimita) As String
            Return _sd.PrmGet(strPrm, strKey, strDelimita)
        End Function

        Public Function PrmSet(ByVal strPrm As Object, ByVal strKeyValue As String, Optional ByVal strDelimita As String = SkStringData.DefaultDelimita) As String
            Return _sd.PrmSet(strPrm, strKeyValue, strDelimita)
        End Function

        Public Function KeywordHenkanToKey(ByVal str As Object) As String
            Return _sd.KeywordHenkanToKey(str)
        End Function

        Public Function KeywordHenkanToWord(ByVal str As Object) As String
            Return _sd.KeywordHenkanToWord(str)
        End Function

#End Region

    End Class

End Namespace
