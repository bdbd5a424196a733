Imports System.Text
Imports System.Text.RegularExpressions

Namespace SkClasses.Common.SkStringMath

    ''' <summary>
    ''' Parameter strings and text helpers. A parameter string is a list of "key=value" items joined by a
    ''' delimiter (";" unless one is given), e.g. "項目名=経費;出力=False;出力順=0".
    ''' Values that would break that form are kept as keywords ("[イコール]", "[セミコロン]", "[改行]", "[タブ]").
    ''' </summary>
    Public Class SkStringData

        Public Const DefaultDelimita As String = ";"

        ' Keyword form of the characters that split parameter strings, in the order they are replaced.
        Private Shared ReadOnly KeywordTable As String(,) = {
            {vbCrLf, "[改行]"},
            {vbCr, "[改行]"},
            {vbLf, "[改行]"},
            {vbTab, "[タブ]"},
            {"=", "[イコール]"},
            {";", "[セミコロン]"}}

#Region "パラメータ文字列"

        ''' <summary>
        ''' The value of strKey in the parameter string, or "" when the key is missing.
        ''' The first item whose trimmed name equals the trimmed key wins; the value is the text after the first "=".
        ''' </summary>
        Public Function PrmGet(ByVal strPrm As Object, ByVal strKey As String, Optional ByVal strDelimita As String = DefaultDelimita) As String
            If strPrm Is Nothing OrElse IsDBNull(strPrm) OrElse strKey Is Nothing Then Return ""
            Dim str As String = CStr(strPrm)
            If str = "" Then Return ""
            If String.IsNullOrEmpty(strDelimita) Then strDelimita = DefaultDelimita
            Dim key As String = strKey.Trim
            For Each item As String In Split(str, strDelimita)
                Dim pos As Integer = item.IndexOf("="c)
                If pos < 0 Then Continue For
                If item.Substring(0, pos).Trim = key Then
                    Return item.Substring(pos + 1)
                End If
            Next
            Return ""
        End Function

        ''' <summary>
        ''' Sets "key=value" (strKeyValue) in the parameter string: an existing item is replaced where it stands,
        ''' a new one is appended after the delimiter. An item with no "=" is added as "item=".
        ''' </summary>
        Public Function PrmSet(ByVal strPrm As Object, ByVal strKeyValue As String, Optional ByVal strDelimita As String = DefaultDelimita) As String
            Dim str As String = If(strPrm Is Nothing OrElse IsDBNull(strPrm), "", CStr(strPrm))
            If strKeyValue Is Nothing Then Return str
            If String.IsNullOrEmpty(strDelimita) Then strDelimita = DefaultDelimita
            Dim pos As Integer = strKeyValue.IndexOf("="c)
            Dim key As String
            If pos < 0 Then
                key = strKeyValue.Trim
                strKeyValue = strKeyValue & "="
            Else
                key = strKeyValue.Substring(0, pos).Trim
            End If
            If str = "" Then Return strKeyValue

            Dim items As New List(Of String)(Split(str, strDelimita))
            For i As Integer = 0 To items.Count - 1
                Dim p As Integer = items(i).IndexOf("="c)
                If p >= 0 AndAlso items(i).Substring(0, p).Trim = key Then
                    items(i) = strKeyValue
                    Return String.Join(strDelimita, items)
                End If
            Next
            If str.EndsWith(strDelimita) Then
                Return str & strKeyValue
            End If
            Return str & strDelimita & strKeyValue
        End Function

        ''' <summary>Ends the parameter string with the delimiter unless it already does (an empty string stays empty).</summary>
        Public Function PrmSet_Delimita付加(ByVal strPrm As String, Optional ByVal strDelimita As String = DefaultDelimita) As String
            If String.IsNullOrEmpty(strPrm) Then Return ""
            If strPrm.EndsWith(strDelimita) Then Return strPrm
            Return strPrm & strDelimita
        End Function

        ''' <summary>The items of a parameter string as key → value; the first of repeated keys is kept.</summary>
        Public Shared Function PrmToDictionary(ByVal strPrm As String, Optional ByVal strDelimita As String = DefaultDelimita) As Dictionary(Of String, String)
            Dim dic As New Dictionary(Of String, String)
            If String.IsNullOrEmpty(strPrm) Then Return dic
            For Each item As String In Split(strPrm, strDelimita)
                Dim pos As Integer = item.IndexOf("="c)
                If pos < 0 Then Continue For
                Dim key As String = item.Substring(0, pos).Trim
                If Not dic.ContainsKey(key) Then dic.Add(key, item.Substring(pos + 1))
            Next
            Return dic
        End Function

        ''' <summary>
        ''' Compares two parameter strings item by item: True when every key carries the same trimmed value in both
        ''' (a missing key counts as blank).
        ''' </summary>
        Public Function keyVlue文字列比較(ByVal str1 As String, ByVal str2 As String, Optional ByVal strDelimita As String = DefaultDelimita) As Boolean
            Dim d1 = PrmToDictionary(If(str1, ""), strDelimita)
            Dim d2 = PrmToDictionary(If(str2, ""), strDelimita)
            For Each k In d1.Keys.Union(d2.Keys)
                Dim v1 As String = If(d1.ContainsKey(k), d1(k), "")
                Dim v2 As String = If(d2.ContainsKey(k), d2(k), "")
                If v1.Trim <> v2.Trim Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' Reads one value from a serialized settings string (see Dictionary.dicserialize): section strSection,
        ''' entry strKey. "" when the text, the section or the entry is missing.
        ''' </summary>
        Public Function Get_dicserializeValue(ByVal strSerialize As String, ByVal strSection As String, ByVal strKey As String) As String
            If String.IsNullOrWhiteSpace(strSerialize) Then Return ""
            Dim fc As New SkClasses.Common.Dictionary
            Dim dic As New Dictionary(Of String, Object)
            If fc.dicserializeReverce(0, dic, strSerialize) = False Then Return ""
            Dim strMes As String = ""
            Return fc.valueGet2(dic, strSection & "," & strKey, strMes)
        End Function

#End Region

#Region "キーワード変換"

        ''' <summary>Plain text to keyword form: line breaks, tabs, "=" and ";" become [改行], [タブ], [イコール], [セミコロン].</summary>
        Public Function KeywordHenkanToKey(ByVal str As Object) As String
            If str Is Nothing OrElse IsDBNull(str) Then Return ""
            Dim s As String = CStr(str)
            For i As Integer = 0 To KeywordTable.GetUpperBound(0)
                s = s.Replace(KeywordTable(i, 0), KeywordTable(i, 1))
            Next
            Return s
        End Function

        ''' <summary>Keyword form back to plain text ([改行] becomes CRLF).</summary>
        Public Function KeywordHenkanToWord(ByVal str As Object) As String
            If str Is Nothing OrElse IsDBNull(str) Then Return ""
            Dim s As String = CStr(str)
            s = s.Replace("[改行]", vbCrLf).Replace("[タブ]", vbTab).Replace("[イコール]", "=").Replace("[セミコロン]", ";")
            Return s
        End Function

        ''' <summary>Replace that accepts Nothing (gives "") and an empty search text (no change).</summary>
        Public Function skReplace(ByVal str As Object, ByVal strFind As String, ByVal strReplace As String) As String
            If str Is Nothing OrElse IsDBNull(str) Then Return ""
            Dim s As String = CStr(str)
            If String.IsNullOrEmpty(strFind) Then Return s
            Return s.Replace(strFind, If(strReplace, ""))
        End Function

        ''' <summary>The bracketed delimiters written as [;] [,] [:] [|] [_] [/] become their plain (narrow) characters.</summary>
        Public Function Delimita_Keyword_Nrrow(ByVal str As String) As String
            If str Is Nothing Then Return ""
            Return StrConv(str, VbStrConv.Narrow)
        End Function

#End Region

#Region "パラメータセンタ"
        ' A parameter-center value holds records split by "|"; each record is a name followed by [属性]値 pairs,
        ' e.g. "単価表[コード]B3K00007[開始年月日]2019/04/01[終了年月日][設定値]1[備考]".

        ''' <summary>The attribute names ([name]) found in the value, in first-seen order.</summary>
        Public Function ParameterCenter属性名配列(ByVal strValue As String) As String()
            Dim lst As New List(Of String)
            If String.IsNullOrEmpty(strValue) Then Return lst.ToArray
            For Each m As Match In Regex.Matches(strValue, "\[([^\[\]]+)\]")
                Dim name As String = m.Groups(1).Value
                If Not lst.Contains(name) Then lst.Add(name)
            Next
            Return lst.ToArray
        End Function

        ''' <summary>The value of one attribute in one record; "" when absent.</summary>
        Private Function 属性値(ByVal strRecord As String, ByVal str属性名() As String, ByVal strName As String) As String
            If String.IsNullOrEmpty(strRecord) Then Return ""
            Dim tag As String = "[" & strName & "]"
            Dim pos As Integer = strRecord.IndexOf(tag)
            If pos < 0 Then Return ""
            Dim rest As String = strRecord.Substring(pos + tag.Length)
            Dim endPos As Integer = rest.Length
            If str属性名 IsNot Nothing Then
                For Each n As String In str属性名
                    Dim p As Integer = rest.IndexOf("[" & n & "]")
                    If p >= 0 AndAlso p < endPos Then endPos = p
                Next
            End If
            Dim bar As Integer = rest.IndexOf("|"c)
            If bar >= 0 AndAlso bar < endPos Then endPos = bar
            Return rest.Substring(0, endPos)
        End Function

        ''' <summary>
        ''' True when the record's period (開始年月日..終了年月日, both inclusive, blank = open) holds str歩掛年月.
        ''' A blank or unreadable str歩掛年月 is not checked (True).
        ''' </summary>
        Public Function ParameterCenter値取出_有効範囲判定(ByVal str歩掛年月 As Object, ByVal strRecord As String) As Boolean
            Dim d As Date
            If str歩掛年月 Is Nothing OrElse Not Date.TryParse(CStr(str歩掛年月), d) Then Return True
            Dim names() As String = ParameterCenter属性名配列(strRecord)
            Dim dStart As Date
            Dim dEnd As Date
            If Date.TryParse(属性値(strRecord, names, "開始年月日"), dStart) AndAlso d < dStart Then Return False
            If Date.TryParse(属性値(strRecord, names, "終了年月日"), dEnd) AndAlso d > dEnd Then Return False
            Return True
        End Function

        ''' <summary>The record named strRecordName (the text before its first "[") among the "|"-records of strValue; "" when none.</summary>
        Public Function ParameterCenter値取出(ByVal strValue As String, ByVal strRecordName As String) As String
            If String.IsNullOrEmpty(strValue) OrElse strRecordName Is Nothing Then Return ""
            For Each rec As String In strValue.Split("|"c)
                Dim p As Integer = rec.IndexOf("["c)
                Dim name As String = If(p < 0, rec, rec.Substring(0, p))
                If name.Trim = strRecordName.Trim Then Return rec
            Next
            Return ""
        End Function

        ''' <summary>The attribute str取出属性名 of the record named strRecordName among the "|"-records of strValue.</summary>
        Public Function ParameterCenter値取出(ByVal strValue As String, ByVal strRecordName As String, ByVal str取出属性名 As String) As String
            Dim rec As String = ParameterCenter値取出(strValue, strRecordName)
            Return 属性値(rec, ParameterCenter属性名配列(rec), str取出属性名)
        End Function

        ''' <summary>
        ''' The value of attribute str取出属性名 in the record, or "" when the record is out of its period for
        ''' str歩掛年月 (a blank str歩掛年月 skips that check).
        ''' </summary>
        Public Function ParameterCenter値取出(ByVal str歩掛年月 As Object, ByVal strRecord As String, ByVal str属性名() As String, ByVal str取出属性名 As String) As String
            If String.IsNullOrEmpty(strRecord) Then Return ""
            If Not ParameterCenter値取出_有効範囲判定(str歩掛年月, strRecord) Then Return ""
            Return 属性値(strRecord, str属性名, str取出属性名)
        End Function

        ''' <summary>
        ''' Writes str項目値 as attribute str項目名 into the records of strValue that are in their period for
        ''' str歩掛年月, and returns the whole value.
        ''' </summary>
        Public Function ParameterCenter値更新(ByVal str歩掛年月 As Object, ByVal strValue As String, ByVal str属性名() As String, ByVal str項目名 As String, ByVal str項目値 As String) As String
            If String.IsNullOrEmpty(strValue) Then Return strValue
            Dim records() As String = strValue.Split("|"c)
            Dim tag As String = "[" & str項目名 & "]"
            For i As Integer = 0 To records.Length - 1
                Dim rec As String = records(i)
                If rec = "" OrElse Not ParameterCenter値取出_有効範囲判定(str歩掛年月, rec) Then Continue For
                Dim pos As Integer = rec.IndexOf(tag)
                If pos < 0 Then
                    records(i) = rec & tag & str項目値
                Else
                    Dim old As String = 属性値(rec, str属性名, str項目名)
                    records(i) = rec.Substring(0, pos + tag.Length) & str項目値 & rec.Substring(pos + tag.Length + old.Length)
                End If
            Next
            Return String.Join("|", records)
        End Function

        ''' <summary>
        ''' Turns every "|"-record of each setting into a dictionary entry: gdicPrm(key) becomes a dictionary of
        ''' record name → record text. Returns False when nothing could be read.
        ''' </summary>
        Public Function ParameterCenter_値取得(ByRef gdicPrm As Dictionary(Of String, Object)) As Boolean
            If gdicPrm Is Nothing Then Return False
            Dim changed As Boolean = False
            For Each key In gdicPrm.Keys.ToList
                Dim v = gdicPrm(key)
                If TypeOf v Is String AndAlso CStr(v).Contains("|") Then
                    Dim dic As New Dictionary(Of String, Object)
                    For Each rec As String In CStr(v).Split("|"c)
                        If rec = "" Then Continue For
                        Dim p As Integer = rec.IndexOf("["c)
                        Dim name As String = If(p < 0, rec, rec.Substring(0, p))
                        If Not dic.ContainsKey(name) Then dic.Add(name, rec)
                    Next
                    gdicPrm(key) = dic
                    changed = True
                End If
            Next
            Return changed
        End Function

#End Region

#Region "文字判定・整形"

        Public Function IsHiragana(ByVal str As String) As Boolean
            If String.IsNullOrEmpty(str) Then Return False
            Return Regex.IsMatch(str, "^[\u3041-\u309F]+$")
        End Function

        ''' <summary>True when every character is a half- or full-width Latin letter.</summary>
        Public Function Isアルファベット(ByVal str As String) As Boolean
            If String.IsNullOrEmpty(str) Then Return False
            Return Regex.IsMatch(str, "^[A-Za-zＡ-Ｚａ-ｚ]+$")
        End Function

        ''' <summary>Removes the thousands commas inside numbers ("1,234円" → "1234円"); other commas stay.</summary>
        Public Function 数値の中のカンマを取る(ByVal str As String) As String
            If String.IsNullOrEmpty(str) Then Return ""
            Dim prev As String
            Do
                prev = str
                str = Regex.Replace(str, "(\d)[,，](\d{3})", "$1$2")
            Loop While prev <> str
            Return str
        End Function

        ''' <summary>Unit text made uniform: narrow characters, no spaces, ㎡/㎥ written m2/m3.</summary>
        Public Function MojiSeiri_Itigenka_単位(ByVal str As String) As String
            If String.IsNullOrEmpty(str) Then Return ""
            Dim s As String = StrConv(str, VbStrConv.Narrow)
            s = s.Replace(" ", "").Replace("㎡", "m2").Replace("㎥", "m3").Replace("m²", "m2").Replace("m³", "m3")
            Return s
        End Function

        ''' <summary>Characters a Windows file name cannot hold (\ / : * ? " &lt; &gt; |) become their full-width forms.</summary>
        Public Function ファイル名禁則文字処理(ByVal strFileName As String) As String
            If strFileName Is Nothing Then Return ""
            Dim s As String = strFileName
            Dim bad As String = "\/:*?""<>|"
            Dim good As String = "￥／：＊？" & ChrW(&H201D) & "＜＞｜"
            For i As Integer = 0 To bad.Length - 1
                s = s.Replace(bad(i), good(i))
            Next
            Return s
        End Function

#End Region

#Region "日付"

        ''' <summary>
        ''' Formats a date text by a 日付文字型 type: _和暦年度 / _西暦年度 (year starting in April), _和暦年月, _和暦年月日,
        ''' _和暦年月日２, _西暦年月; plain 日付文字型 gives yyyy/MM/dd. A text that is no date stays as it is (False).
        ''' </summary>
        Public Function 日付文字列(ByVal strType As String, ByRef strValue As String) As Boolean
            Dim d As Date
            If strValue Is Nothing OrElse Not Date.TryParse(strValue, d) Then Return False
            Dim math As New SkStringMath
            Select Case If(strType, "").Trim
                Case "日付文字型_和暦年度"
                    strValue = math.Date_Time("四月始和暦年度", d.ToString("yyyy/MM/dd"))
                Case "日付文字型_西暦年度"
                    strValue = CStr(If(d.Month < 4, d.Year - 1, d.Year)) & "年度"
                Case "日付文字型_和暦年月"
                    strValue = math.Date_Time("ggyy年MM月", d.ToString("yyyy/MM/dd"))
                Case "日付文字型_和暦年月日"
                    strValue = math.Date_Time("ggy年M月d日", d.ToString("yyyy/MM/dd"))
                Case "日付文字型_和暦年月日２"
                    strValue = math.Date_Time("ggyy年MM月dd日", d.ToString("yyyy/MM/dd"))
                Case "日付文字型_西暦年月"
                    strValue = d.ToString("yyyy年M月")
                Case Else
                    strValue = d.ToString("yyyy/MM/dd")
            End Select
            Return True
        End Function

#End Region



#Region "計算（SkStringMath へ）"

        Public Function TankaHsusyori_Keisan(ByVal str端数処理 As Object, ByVal decValue As Object, ParamArray args() As Object) As Decimal
            Return New SkStringMath().TankaHsusyori_Keisan(str端数処理, decValue, args)
        End Function

#End Region

    End Class

End Namespace
