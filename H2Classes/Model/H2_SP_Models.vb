Namespace H2Classes.Model

    ''' <summary>
    ''' Records of the construction-package (施工P) jobs: reads one tab-separated condition line into a
    ''' JyokenClass, and makes and fills the "key=value" tab records of the unit-price table detail (T040)
    ''' and of the table variables (T420/T423) that the unit-price table jobs keep in their dictionaries.
    ''' </summary>
    Public Class H2_SP_Models

        Private ReadOnly sk As New SkClasses.Common.SkStringMath.SkStringData

        ''' <summary>One tab-separated condition line (columns of JyokenClass.CsvColumns) as a JyokenClass; missing columns stay empty.</summary>
        Public Function Get_SP_keisu(ByVal strLine As String) As JyokenClass
            Dim ret As New JyokenClass
            If String.IsNullOrEmpty(strLine) Then Return ret
            Dim f = strLine.Split(CChar(vbTab))
            Dim cols = JyokenClass.CsvColumns()
            For i = 0 To Math.Min(f.Length, cols.Length) - 1
                Dim p = GetType(JyokenClass).GetProperty(cols(i))
                If p.PropertyType Is GetType(Decimal) Then
                    Dim d As Decimal
                    If Decimal.TryParse(f(i), d) Then p.SetValue(ret, d, Nothing)
                Else
                    p.SetValue(ret, f(i), Nothing)
                End If
            Next
            Return ret
        End Function

        ''' <summary>A new, empty table-variable record (T423): the keys A011 (name), A012 (value) and M900 (parameters).</summary>
        Public Sub t423_Data_New(ByRef strData As String)
            strData = "A011=" & vbTab & "A012=" & vbTab & "M900="
        End Sub

        ''' <summary>A new, empty unit-price detail record (T040) with its keys.</summary>
        Public Sub T040_Data_New(ByRef strT040Data As String)
            strT040Data = String.Join(vbTab, {"A000=", "A001=", "A004=", "A006=", "A007=", "A008=", "A011=", "A012=", "A013=", "A014=", "C010=", "C014=", "I000=", "I020=0", "M011=", "M012=", "M013=", "M014=", "M032=", "M900="})
        End Sub

        ''' <summary>
        ''' Fills a unit-price detail record (T040): 適用 → A013, 品名 → A011, 規格 → A012, 単位 → A014, 数量 → C010,
        ''' 単価計算式 → M014, 実使用数量 → M012, and the pick-up quantity, condition text, pick-up unit, price kind,
        ''' parameters, decimal conversion and estimate price as parameters of M900.
        ''' </summary>
        Public Sub T040_Data_Set(ByRef strT040Data As String, ByVal str適用 As String, ByVal str品名 As String, ByVal str規格 As String, ByVal str単位 As String,
                                 ByVal dbl数量 As Object, ByVal dblM014 As Object, ByVal dbl実使用 As Object, ByVal str拾い数量 As String, ByVal str条件 As String,
                                 ByVal str拾い単位 As String, ByVal strTanka As String, ByVal strKizonCode As String, ByVal str小数変換 As String, ByVal dbl見積単価 As Object)
            If String.IsNullOrEmpty(strT040Data) Then T040_Data_New(strT040Data)
            strT040Data = sk.PrmSet(strT040Data, "A013=" & str適用, vbTab)
            strT040Data = sk.PrmSet(strT040Data, "A011=" & str品名, vbTab)
            strT040Data = sk.PrmSet(strT040Data, "A012=" & str規格, vbTab)
            strT040Data = sk.PrmSet(strT040Data, "A014=" & str単位, vbTab)
            strT040Data = sk.PrmSet(strT040Data, "C010=" & CStr(dbl数量), vbTab)
            strT040Data = sk.PrmSet(strT040Data, "M014=" & CStr(dblM014), vbTab)
            strT040Data = sk.PrmSet(strT040Data, "M012=" & CStr(dbl実使用), vbTab)
            Dim m900 As String = sk.PrmGet(strT040Data, "M900", vbTab)
            m900 = sk.PrmSet(m900, "拾い数量=" & str拾い数量)
            m900 = sk.PrmSet(m900, "条件=" & str条件)
            m900 = sk.PrmSet(m900, "拾い単位=" & str拾い単位)
            m900 = sk.PrmSet(m900, "単価=" & strTanka)
            m900 = sk.PrmSet(m900, "既存コード=" & strKizonCode)
            m900 = sk.PrmSet(m900, "小数変換=" & str小数変換)
            m900 = sk.PrmSet(m900, "見積単価=" & CStr(dbl見積単価))
            strT040Data = sk.PrmSet(strT040Data, "M900=" & m900, vbTab)
        End Sub

        ''' <summary>The new detail record with the surcharge flags (経費率対象: parameters 経費率対象, sptanka of M900) of the old record.</summary>
        Public Function T040_Data_Set_経費率対象更新(ByVal str新 As String, ByVal str旧 As String) As String
            Dim m900新 As String = sk.PrmGet(str新, "M900", vbTab)
            Dim m900旧 As String = sk.PrmGet(str旧, "M900", vbTab)
            If String.IsNullOrEmpty(m900旧) Then m900旧 = str旧
            For Each key In {"経費率対象", "sptanka"}
                m900新 = sk.PrmSet(m900新, key & "=" & sk.PrmGet(m900旧, key))
            Next
            Return sk.PrmSet(str新, "M900=" & m900新, vbTab)
        End Function

    End Class

End Namespace
