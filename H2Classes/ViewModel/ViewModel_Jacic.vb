Imports System.Text.RegularExpressions
Imports H2Classes.Model

Namespace H2Classes.ViewModel

    ''' <summary>
    ''' Construction-package (施工パッケージ, JACIC/物調 CSV) conversions: the 物調 condition lines (one JyokenClass
    ''' per line) to the normalised form kept in the unit-price tables and back, and the customer's
    ''' judgement formulas (判定式) of the CSV.
    ''' The normalised form is one parameter string: 鏡 (header of the table), 条件 (branch and J1-J13 of each line),
    ''' 構成 (branch and K/R/Z/S codes and names) and 構成比 (branch and percentages); lines are split by
    ''' "[改行]" and columns by "[タブ]".
    ''' </summary>
    Public Class ViewModel_Jacic

        Private ReadOnly sk As New SkClasses.Common.SkStringMath.SkStringData
        Private Const 改行 As String = "[改行]"
        Private Const タブ As String = "[タブ]"

        Private Shared Function Group(ByVal key As String) As String()
            Dim cols = JyokenClass.CsvColumns()
            Select Case key
                Case "鏡" : Return {"C_code", "C_Name", "Itiran", "Tanka", "Standard_price", "Rem2"}
                Case "条件" : Return {"C_code_branch"}.Concat(cols.Where(Function(c) c.StartsWith("J"))).ToArray
                Case "構成" : Return {"C_code_branch"}.Concat(cols.Where(Function(c) c.EndsWith("_SP_code") OrElse (Not c.StartsWith("J") AndAlso c.EndsWith("_name")))).ToArray
                Case Else : Return {"C_code_branch"}.Concat(cols.Where(Function(c) c.EndsWith("_Percentage"))).ToArray
            End Select
        End Function

        Private Shared Function Values(ByVal j As JyokenClass, ByVal cols As String()) As String
            Return String.Join(タブ, cols.Select(Function(c)
                                                   Dim v = GetType(JyokenClass).GetProperty(c).GetValue(j, Nothing)
                                                   Return If(v Is Nothing, "", v.ToString)
                                               End Function))
        End Function

        Private Shared Sub SetValues(ByVal j As JyokenClass, ByVal cols As String(), ByVal line As String)
            Dim f = Split(line, タブ)
            For i = 0 To Math.Min(f.Length, cols.Length) - 1
                Dim p = GetType(JyokenClass).GetProperty(cols(i))
                If p.PropertyType Is GetType(Decimal) Then
                    Dim d As Decimal
                    If Decimal.TryParse(f(i), d) Then p.SetValue(j, d, Nothing)
                Else
                    p.SetValue(j, f(i), Nothing)
                End If
            Next
        End Sub

        ''' <summary>
        ''' 物調 → normalised: from the condition lines (lstsp_Keisu) fills the header, the conditions and the
        ''' compositions, and gives the normalised parameter string in strCsv.
        ''' </summary>
        Public Function 変換物調To正規化(ByVal Sp_Kagami As Sp_Kagami, ByVal lstJyoken As List(Of Sp_JyokenClass), ByVal lstKosei As List(Of SP_KoseiClass), ByVal lstKoseihi As List(Of SP_KoseihiClass), ByVal lstsp_Keisu As List(Of JyokenClass), ByRef strCsv As String) As Boolean
            If lstsp_Keisu Is Nothing OrElse lstsp_Keisu.Count = 0 Then
                strCsv = ""
                Return False
            End If
            Dim ret As String = sk.PrmSet("", "鏡=" & Values(lstsp_Keisu(0), Group("鏡")))
            For Each key In {"条件", "構成", "構成比"}
                Dim cols = Group(key)
                ret = sk.PrmSet(ret, key & "=" & String.Join(改行, lstsp_Keisu.Select(Function(j) Values(j, cols))))
            Next
            For Each j In lstsp_Keisu
                If lstJyoken IsNot Nothing Then lstJyoken.Add(New Sp_JyokenClass With {.構成番号 = j.C_code_branch, .条件 = Values(j, Group("条件")), .Rem2 = j.Rem2})
                If lstKosei IsNot Nothing Then lstKosei.Add(New SP_KoseiClass With {.C_code_branch = j.C_code_branch, .構成 = Values(j, Group("構成"))})
                If lstKoseihi IsNot Nothing Then lstKoseihi.Add(New SP_KoseihiClass)
            Next
            strCsv = ret
            Return True
        End Function

        ''' <summary>
        ''' Normalised → 物調: the normalised parameter string strSrc as 物調 condition lines (tab-separated,
        ''' JyokenClass.CsvColumns), one per line of 条件. The callers hand the normalised text in the first
        ''' argument and read the lines from the second (施工P CSV modes) or from the first (施工P年度改訂):
        ''' both get them.
        ''' </summary>
        Public Function 変換正規化To物調_CSV(ByRef strSrc As String, ByRef strTemp As String, ByVal lst As List(Of JyokenClass)) As Boolean
            Dim 鏡 As String = sk.PrmGet(strSrc, "鏡")
            Dim lines As New List(Of JyokenClass)
            Dim 条件 = Split(sk.PrmGet(strSrc, "条件"), 改行)
            For Each l In 条件
                If String.IsNullOrEmpty(l) Then Continue For
                Dim j As New JyokenClass
                SetValues(j, Group("鏡"), 鏡)
                SetValues(j, Group("条件"), l)
                lines.Add(j)
            Next
            For Each key In {"構成", "構成比"}
                Dim rows = Split(sk.PrmGet(strSrc, key), 改行)
                For i = 0 To Math.Min(rows.Length, lines.Count) - 1
                    SetValues(lines(i), Group(key), rows(i))
                Next
            Next
            Dim jc As New JyokenClass
            strTemp = String.Join(vbCrLf, lines.Select(Function(j) jc.JyokenClassToCsv_Tab_改訂(j)))
            strSrc = strTemp
            Return lines.Count > 0
        End Function

        ''' <summary>A judgement formula in one form: HTML entities (&amp;lt; &amp;gt; &amp;amp;) as signs, "[_]" removed, full-width signs and digits as half width, no blanks.</summary>
        Public Function Jacic_csv判定式_成形(ByVal str As String) As String
            If str Is Nothing Then Return ""
            Dim s As String = str.Replace("&lt;", "<").Replace("&gt;", ">").Replace("&amp;", "&").Replace("[_]", "")
            s = s.Replace("＜", "<").Replace("＞", ">").Replace("＝", "=").Replace("！", "!")
            s = Regex.Replace(s, "[０-９]", Function(m) ChrW(AscW(m.Value) - &HFEE0).ToString)
            Return s.Replace(" ", "").Replace("　", "").Trim
        End Function

        ''' <summary>
        ''' True when the value meets the formula. The formula is "[絞込 op 値]" or "op 値" with op one of
        ''' &lt;=, &gt;=, &lt;&gt;, !=, &lt;, &gt;, =; numbers are compared as numbers, other values as text.
        ''' Without an operator the two must be equal (or the formula empty).
        ''' </summary>
        Public Function Jacic_csv判定式_比較(ByVal str値 As String, ByVal str判定式 As String) As Boolean
            Dim f As String = Jacic_csv判定式_成形(str判定式)
            Dim v As String = Jacic_csv判定式_成形(str値)
            ' The tag may carry the formula and the formula the value: take the side with "[絞込".
            If v.Contains("[絞込") AndAlso Not f.Contains("[絞込") Then
                Dim t = v : v = f : f = t
            End If
            Dim m = Regex.Match(f, "^(?:\[絞込)?\s*(<=|>=|<>|!=|<|>|=)?\s*([^\]]*)\]?$")
            If Not m.Success Then Return f = "" OrElse f = v
            Dim op As String = m.Groups(1).Value
            Dim rhs As String = m.Groups(2).Value
            If op = "" Then Return rhs = "" OrElse rhs = v
            Dim c As Integer
            Dim a, b As Decimal
            If Decimal.TryParse(v, a) AndAlso Decimal.TryParse(rhs, b) Then
                c = a.CompareTo(b)
            Else
                c = String.CompareOrdinal(v, rhs)
            End If
            Select Case op
                Case "<=" : Return c <= 0
                Case ">=" : Return c >= 0
                Case "<>", "!=" : Return c <> 0
                Case "<" : Return c < 0
                Case ">" : Return c > 0
                Case Else : Return c = 0
            End Select
        End Function

    End Class

End Namespace
