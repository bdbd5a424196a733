Imports System.IO
Imports System.Text.RegularExpressions
Imports H2Classes.Model

Namespace H2Classes.ViewModel

    ''' <summary>
    ''' The search view model (検索): tidies names, specs, units and order conditions into one form
    ''' (文字整理_一元化), takes numbers out of them and compares them, and searches the details of the
    ''' masters (検索対象) by code, keywords, hierarchy and unit. It also writes and reads the text
    ''' files in which the search details are kept between runs.
    ''' </summary>
    Public Class ViewModel_Kensaku

        Private ReadOnly sk As New SkClasses.Common.SkStringMath.SkStringData
        Private ReadOnly skDic As New SkClasses.Common.Dictionary

        ''' <summary>Settings of the caller (設定項目 → 値).</summary>
        Public Property dic設定 As Dictionary(Of String, Object)

        ''' <summary>The kind of judgement handed on by the caller while a condition value is matched (区分).</summary>
        Public Property HikitugiKubun As String

        ''' <summary>Unit words that may follow a number, longest first.</summary>
        Private Shared ReadOnly 単位一覧 As String() = {"ｍ３", "ｍ２", "ｋｍ", "ｃｍ", "ｍｍ", "ｋｇ", "ｋＬ", "ｋｌ", "ｋＷ", "ｋｗ", "ｍ", "ｔ", "Ｌ", "ｈ", "本", "個", "枚", "箇所", "ヶ所", "式", "台", "日", "時間", "人", "回", "袋", "缶", "組", "基", "月", "孔", "穴", "巻", "束", "丁", "脚", "橋", "層", "段", "径"}

        ''' <summary>Words of a number comparison (以上, 以下, ...).</summary>
        Private Shared ReadOnly 比較語一覧 As String() = {"以上", "以下", "未満", "超", "を超え", "～"}

#Region "文字整理"

        ''' <summary>Puts a text in one form: full width, no line breaks, no blanks (unless 空白許可), upper case letters. With "単位" the units after numbers are removed too.</summary>
        Public Function MojiSeiri_Itigenka(ByVal str As String, Optional ByVal strMode As String = "") As String
            If str Is Nothing Then Return ""
            Dim s As String = str.Replace(vbCr, "").Replace(vbLf, "").Replace(vbTab, "")
            s = StrConv(s, VbStrConv.Wide).ToUpper
            s = s.Replace("〜", "～").Replace("－", "－")
            If Not strMode.Contains("空白許可") Then
                s = s.Replace("　", "")
            End If
            If strMode.Contains("単位") Then
                s = MojiSeiri_Itigenka_単位削除(s)
            End If
            Return s.Trim("　"c, " "c)
        End Function

        ''' <summary>A unit in one form: full width, no blanks, lower case letters except "Ｌ" and "Ｗ".</summary>
        Public Function MojiSeiri_Itigenka_単位(ByVal str As String) As String
            If str Is Nothing Then Return ""
            Dim s As String = StrConv(str, VbStrConv.Wide).Replace("　", "").Replace(vbCrLf, "")
            s = s.ToLower.Replace("ｌ", "Ｌ").Replace("ｗ", "Ｗ")
            Return s.Trim
        End Function

        ''' <summary>Removes the unit words that follow a number (１０ｍ以上 → １０以上).</summary>
        Public Function MojiSeiri_Itigenka_単位削除(ByVal str As String) As String
            If str Is Nothing Then Return ""
            Dim s As String = StrConv(str, VbStrConv.Wide)
            For Each u In 単位一覧
                s = Regex.Replace(s, "([０-９．])" & Regex.Escape(u), "$1")
            Next
            Return s
        End Function

        ''' <summary>The unit that follows the last number of a text; "" when there is none.</summary>
        Public Function MojiSeiri_Itigenka_単位抽出(ByVal str As String) As String
            If str Is Nothing Then Return ""
            Dim s As String = StrConv(str, VbStrConv.Wide)
            Dim ret As String = ""
            For Each m As Match In Regex.Matches(s, "[０-９．]+")
                Dim rest As String = s.Substring(m.Index + m.Length)
                For Each u In 単位一覧
                    If rest.StartsWith(u) Then
                        ret = u
                        Exit For
                    End If
                Next
            Next
            Return ret
        End Function

        ''' <summary>Removes every sign: keeps letters, digits, kana and kanji.</summary>
        Public Function 記号除去(ByVal str As String) As String
            If str Is Nothing Then Return ""
            Dim sb As New System.Text.StringBuilder
            For Each c As Char In str
                If Char.IsLetterOrDigit(c) Then sb.Append(c)
            Next
            Return sb.ToString
        End Function

        ''' <summary>Removes the text in brackets (（…）, (…), 【…】, ［…］) with the brackets; strMode is kept by the callers as "".</summary>
        Public Function 名称_カッコ内文字削除(ByVal str As String, ByVal strMode As String) As String
            If str Is Nothing Then Return ""
            Dim s As String = str
            Dim before As String
            Do
                before = s
                s = Regex.Replace(s, "（[^（）]*）|\([^()]*\)|【[^【】]*】|［[^［］]*］|\[[^\[\]]*\]", "")
            Loop While s <> before
            Return s.Trim
        End Function

        ''' <summary>A condition value of an order (発注者条件) in one form: full width, no blanks, no line breaks, "~" as "～", no unit after numbers.</summary>
        Public Function GetHacyuJyokenValue_MojiSeiri(ByVal str As String) As String
            Dim s As String = MojiSeiri_Itigenka(str)
            s = s.Replace("～", "～").Replace("〜", "～").Replace("∼", "～")
            Return s
        End Function

        ''' <summary>What is left of a condition when brackets and signs are taken away, in one form.</summary>
        Public Function GetHacyuJyoken_残った文字列_MojiSeiri(ByVal str As String) As String
            Return 記号除去(名称_カッコ内文字削除(MojiSeiri_Itigenka(str), ""))
        End Function

        ''' <summary>Hierarchy text without the marker strRemove (e.g. "[優先]最優先").</summary>
        Public Function 階層文字列(ByVal str階層 As String, ByVal strRemove As String) As String
            If str階層 Is Nothing Then Return ""
            If String.IsNullOrEmpty(strRemove) Then Return str階層.Trim
            Return str階層.Replace(strRemove, "").Trim
        End Function

        ''' <summary>The keyword with the words of its original form (名称_規格_変換前) replaced by the form searched with (名称_規格).</summary>
        Public Function set同等検索キーワード(ByVal str As String, ByVal keyword As Row_Select_検索キーワード) As String
            If str Is Nothing Then Return ""
            If keyword Is Nothing OrElse String.IsNullOrEmpty(keyword.名称_規格_変換前) OrElse keyword.名称_規格 Is Nothing Then Return str
            Return str.Replace(keyword.名称_規格_変換前, keyword.名称_規格)
        End Function

#End Region

#Region "数値"

        ''' <summary>The numbers in a text (half width) in their order, without the powers of units (m2, m3); True when at least one is found.</summary>
        Public Function 数値取り出し(ByVal str As String, ByRef arr数値 As String()) As Boolean
            Dim lst As New List(Of String)
            If str IsNot Nothing Then
                Dim s As String = StrConv(str, VbStrConv.Narrow).Replace(",", "")
                ' A digit right after "m" is the power of a unit (m2, m3), not a number.
                For Each m As Match In Regex.Matches(s, "(?<![mM\d\.])\d+(\.\d+)?")
                    lst.Add(m.Value)
                Next
            End If
            arr数値 = lst.ToArray
            Return lst.Count > 0
        End Function

        ''' <summary>The numbers of an order condition value.</summary>
        Public Function GetHacyuJyokenValue_数値取り出し(ByVal str As String, ByRef arr数値 As String()) As Boolean
            Return 数値取り出し(MojiSeiri_Itigenka_単位削除(str), arr数値)
        End Function

        ''' <summary>The numbers of a construction-package condition (name and spec) with brackets removed.</summary>
        Public Function GetHacyuJyokenValue_数値取り出し_施工P条件(ByVal str As String, ByRef arr数値 As String()) As Boolean
            Return 数値取り出し(名称_カッコ内文字削除(str, ""), arr数値)
        End Function

        ''' <summary>True when both lists of numbers hold the same values in the same order.</summary>
        Public Function GetHacyuJyokenValue_数値比較_sub(ByVal arr1 As String(), ByVal arr2 As String()) As Boolean
            If arr1 Is Nothing OrElse arr2 Is Nothing OrElse arr1.Length <> arr2.Length Then Return False
            For i = 0 To arr1.Length - 1
                Dim d1, d2 As Decimal
                If Decimal.TryParse(arr1(i), d1) AndAlso Decimal.TryParse(arr2(i), d2) Then
                    If d1 <> d2 Then Return False
                ElseIf arr1(i) <> arr2(i) Then
                    Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' True when the number of the chosen value lies in the range the order condition names:
        ''' "Ａ～Ｂ", "Ａ以上", "Ａ以下", "Ａ未満", "Ａ超"/"Ａを超え" and combinations; a plain number must be equal.
        ''' </summary>
        Public Function GetHacyuJyokenValue_数値比較(ByVal str選択値 As String, ByVal str発注者条件値 As String) As Boolean
            Dim arr値 As String() = Nothing
            If Not 数値取り出し(str選択値, arr値) Then Return False
            Dim v As Decimal = CDec(arr値(0))
            Dim s As String = StrConv(MojiSeiri_Itigenka_単位削除(str発注者条件値), VbStrConv.Narrow).Replace(",", "")
            Dim ms = Regex.Matches(s, "(\d+(?:\.\d+)?)\s*(以上|以下|未満|を超え|超)?")
            If ms.Count = 0 Then Return False
            If s.Contains("~") OrElse s.Contains("～") Then
                Dim parts = s.Split(New Char() {"~"c, "～"c}, 2)
                Dim lo As String() = Nothing, hi As String() = Nothing
                Dim okLo = 数値取り出し(parts(0), lo), okHi = 数値取り出し(parts(1), hi)
                If okLo AndAlso v < CDec(lo(0)) Then Return False
                If okLo AndAlso parts(0).Contains("超") AndAlso v = CDec(lo(0)) Then Return False
                If okHi AndAlso v > CDec(hi(0)) Then Return False
                If okHi AndAlso parts(1).Contains("未満") AndAlso v = CDec(hi(0)) Then Return False
                Return okLo OrElse okHi
            End If
            For Each m As Match In ms
                Dim n As Decimal = CDec(m.Groups(1).Value)
                Select Case m.Groups(2).Value
                    Case "以上" : If Not v >= n Then Return False
                    Case "以下" : If Not v <= n Then Return False
                    Case "未満" : If Not v < n Then Return False
                    Case "超", "を超え" : If Not v > n Then Return False
                    Case Else : If v <> n Then Return False
                End Select
            Next
            Return True
        End Function

#End Region

#Region "発注書の条件"

        ''' <summary>
        ''' The value that a line of the order's PDF (strPDF条件行) gives for a condition title: the text after
        ''' the title and its separator (：, :, ＝, =), or the whole line when the title is not in it or is empty.
        ''' A correction (str補正) is taken out of the value.
        ''' </summary>
        Public Function get発注書_条件リスト_sub(ByVal str発注者 As String, ByVal strPDF条件行 As String, ByVal strタイトル As String, ByVal str補正 As String, ByVal dic設定 As Dictionary(Of String, Object), Optional ByVal str工種分類 As String = "") As String
            Dim s As String = If(strPDF条件行, "").Replace("[改行]", "")
            If Not String.IsNullOrEmpty(strタイトル) Then
                Dim i As Integer = s.IndexOf(strタイトル)
                If i >= 0 Then
                    s = s.Substring(i + strタイトル.Length)
                    s = s.TrimStart(" "c, "　"c, "："c, ":"c, "＝"c, "="c)
                End If
            End If
            If Not String.IsNullOrEmpty(str補正) Then
                s = s.Replace(str補正, "")
            End If
            Return s.Trim
        End Function

        ''' <summary>The condition value of get発注書_条件リスト_sub in one form (GetHacyuJyokenValue_MojiSeiri).</summary>
        Public Function get発注書_条件リスト(ByVal str発注者 As String, ByVal strPDF条件行 As String, ByVal strタイトル As String, ByVal str補正 As String, ByVal dic設定 As Dictionary(Of String, Object), Optional ByVal str工種分類 As String = "") As String
            Return GetHacyuJyokenValue_MojiSeiri(get発注書_条件リスト_sub(str発注者, strPDF条件行, strタイトル, str補正, dic設定, str工種分類))
        End Function

        ''' <summary>True when the chosen value, in one form, stands in the tidied or the raw condition of the order.</summary>
        Public Function GetHacyuJyokenValue_sub_判定_必須文字(ByVal str発注者条件値 As String, ByVal str選択値 As String, ByVal str選択値_org As String, ByVal str発注者条件値_整理 As String, ByVal str発注者条件値_r As String, ByVal strタイトル As String) As Boolean
            Dim v As String = GetHacyuJyokenValue_MojiSeiri(str選択値)
            If v = "" Then Return False
            Return GetHacyuJyokenValue_MojiSeiri(str発注者条件値_整理).Contains(v) OrElse GetHacyuJyokenValue_MojiSeiri(str発注者条件値_r).Contains(v)
        End Function

        ''' <summary>The name of the choice when the displayed condition and the chosen value agree in one form; "" otherwise. Each hit is written to the log.</summary>
        Public Function GetHacyuJyokenValue_条件値一致(ByVal strタイトル As String, ByVal strDisp As String, ByVal str選択値 As String, ByVal strName As String, ByRef strLog As String) As String
            Dim d As String = GetHacyuJyokenValue_MojiSeiri(strDisp)
            Dim v As String = GetHacyuJyokenValue_MojiSeiri(str選択値)
            If d <> "" AndAlso d = v Then
                strLog &= strタイトル & ":" & strDisp & "=" & str選択値 & vbCrLf
                Return strName
            End If
            Return ""
        End Function

        ''' <summary>The name of the choice when the tidied order condition stands in it (or it in the condition); "" otherwise.</summary>
        Public Function GetHacyuJyokenValue_条件詳細チェック(ByVal str発注者条件値_整理 As String, ByVal str発注者条件値 As String, ByVal strName As String, ByVal strタイトル As String, ByVal str選択値 As String, ByVal lstCDA As Object) As String
            Dim c As String = GetHacyuJyokenValue_MojiSeiri(str発注者条件値_整理)
            Dim n As String = GetHacyuJyokenValue_MojiSeiri(strName)
            If c = "" OrElse n = "" Then Return ""
            If c.Contains(n) OrElse n.Contains(c) Then Return strName
            Return ""
        End Function

        ''' <summary>True when the name and spec of a line meet the comparison condition kept under "比較条件" in dic設定 (words split by ";", all must stand in the name and spec); an empty condition lets every line pass.</summary>
        Public Function 比較条件チェック(ByVal str名称 As String, ByVal str規格 As String, ByVal str単位 As String, ByVal strコード As String, ByRef str確定 As String) As Boolean
            str確定 = ""
            Dim str条件 As String = ""
            If dic設定 IsNot Nothing AndAlso dic設定.ContainsKey("比較条件") Then str条件 = CStr(dic設定("比較条件"))
            If String.IsNullOrWhiteSpace(str条件) Then Return True
            Dim s As String = MojiSeiri_Itigenka(str名称 & str規格)
            For Each w In str条件.Split(";"c)
                If w.Trim <> "" AndAlso Not s.Contains(MojiSeiri_Itigenka(w)) Then Return False
            Next
            str確定 = strコード
            Return True
        End Function

#End Region

#Region "検索"

        ''' <summary>True when the units are the same in one form, or when no unit is asked for.</summary>
        Public Function 単位チェック(ByVal str単位 As String, ByVal str検索単位 As String) As Boolean
            If String.IsNullOrWhiteSpace(str検索単位) Then Return True
            Return MojiSeiri_Itigenka_単位(str単位) = MojiSeiri_Itigenka_単位(str検索単位)
        End Function

        ''' <summary>The keyword of the n-th automatic re-search: the words of the name and spec with the last n words left off; "" when none are left.</summary>
        Public Function 検索キーワードの生成(ByVal str名称_規格 As String, ByVal int回数 As Integer, ByVal keyword As Row_Select_検索キーワード) As String
            Dim words = MojiSeiri_Itigenka(str名称_規格, "空白許可").Split(New Char() {"　"c, " "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim n As Integer = words.Length - int回数
            If n <= 0 Then Return ""
            Return String.Join("　", words.Take(n))
        End Function

        ''' <summary>True when a line meets the keywords: every word of strキーワード stands in name+spec, no word of str除外 does.</summary>
        Private Function キーワード一致(ByVal m As KensakuTaisyoMeisai_Model, ByVal strキーワード As String, ByVal str除外 As String) As Boolean
            Dim s As String = MojiSeiri_Itigenka(m.名称 & m.規格)
            For Each w In MojiSeiri_Itigenka(strキーワード, "空白許可").Split(New Char() {"　"c, " "c, ","c, "，"c}, StringSplitOptions.RemoveEmptyEntries)
                If Not s.Contains(w) Then Return False
            Next
            For Each w In MojiSeiri_Itigenka(str除外, "空白許可").Split(New Char() {"　"c, " "c, ","c, "，"c}, StringSplitOptions.RemoveEmptyEntries)
                If s.Contains(w) Then Return False
            Next
            Return True
        End Function

        ''' <summary>True when the code names the line (A001, system code or orderer code).</summary>
        Private Shared Function コード一致(ByVal m As KensakuTaisyoMeisai_Model, ByVal strコード As String) As Boolean
            If String.IsNullOrWhiteSpace(strコード) Then Return False
            Return m.A001 = strコード OrElse m.システムコード = strコード OrElse m.発注者コード = strコード OrElse m.pdfコード = strコード
        End Function

        ''' <summary>
        ''' Runs a list definition (一覧定義詳細): lines split by tabs, each "区分=;階層=;キーワード=;除外キーワード=;単位=;除外単位=;除外コード=".
        ''' 区分=コード looks the keyword up as a code; otherwise all keywords must stand in the name and spec.
        ''' Lines found once are not added again. str使用KeyWord gets the keywords used, str所要時間 the time taken.
        ''' </summary>
        Public Function 一覧定義検索実行(ByVal lst検索対象 As List(Of 検索対象), ByVal str一覧定義詳細 As String, ByRef str検索対象文字 As String, ByRef str使用KeyWord As String, ByRef str所要時間 As String, ByVal dic設定 As Dictionary(Of String, Object), ByVal dic階層All As Dictionary(Of Integer, String)) As List(Of KensakuTaisyoMeisai_Model)
            Dim sw = Stopwatch.StartNew
            Dim ret As New List(Of KensakuTaisyoMeisai_Model)
            Dim used As New List(Of String)
            If lst検索対象 Is Nothing OrElse String.IsNullOrEmpty(str一覧定義詳細) Then
                str所要時間 = sw.Elapsed.ToString
                Return ret
            End If
            For Each str定義 In str一覧定義詳細.Split(New String() {vbTab, vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim str区分 = sk.PrmGet(str定義, "区分")
                Dim str階層 = sk.PrmGet(str定義, "階層")
                Dim strキー = sk.PrmGet(str定義, "キーワード")
                Dim str除外 = sk.PrmGet(str定義, "除外キーワード")
                Dim str単位 = sk.PrmGet(str定義, "単位")
                Dim str除外単位 = sk.PrmGet(str定義, "除外単位")
                Dim str除外コード = sk.PrmGet(str定義, "除外コード")
                If Not String.IsNullOrWhiteSpace(strキー) Then used.Add(strキー)
                For Each t In lst検索対象
                    If ret.Contains(t) Then Continue For
                    If str区分 = "コード" Then
                        If Not コード一致(t, strキー.Trim) Then Continue For
                    Else
                        If Not キーワード一致(t, strキー, str除外) Then Continue For
                    End If
                    Dim 階層名 As String = t.階層名
                    If String.IsNullOrEmpty(階層名) AndAlso dic階層All IsNot Nothing AndAlso dic階層All.ContainsKey(t.階層No) Then 階層名 = dic階層All(t.階層No)
                    If Not String.IsNullOrWhiteSpace(str階層) AndAlso Not If(階層名, "").Contains(str階層) Then Continue For
                    If Not 単位チェック(t.単位, str単位) Then Continue For
                    If Not String.IsNullOrWhiteSpace(str除外単位) AndAlso 単位チェック(t.単位, str除外単位) Then Continue For
                    If Not String.IsNullOrWhiteSpace(str除外コード) AndAlso str除外コード.Split(","c).Any(Function(c) コード一致(t, c.Trim)) Then Continue For
                    If String.IsNullOrEmpty(t.階層名) Then t.階層名 = 階層名
                    ret.Add(t)
                Next
            Next
            str使用KeyWord = String.Join(";", used)
            str所要時間 = sw.Elapsed.ToString
            Return ret
        End Function

        ''' <summary>
        ''' The lines that a keyword row names: by code when it has one, else by the words of 名称_規格; the unit must agree.
        ''' str警告 tells when nothing is found.
        ''' </summary>
        Public Function 検索キーワード解析_検索実行(ByVal lst As List(Of KensakuTaisyoMeisai_Model), ByVal keyword As Row_Select_検索キーワード, ByRef str警告 As String, ByVal dic As Dictionary(Of String, Object), ByVal dic階層 As Dictionary(Of Integer, String)) As List(Of KensakuTaisyoMeisai_Model)
            Dim ret As New List(Of KensakuTaisyoMeisai_Model)
            If lst Is Nothing OrElse keyword Is Nothing Then Return ret
            For Each m In lst
                Dim hit As Boolean
                If Not String.IsNullOrWhiteSpace(keyword.コード) Then
                    hit = コード一致(m, keyword.コード.Trim)
                Else
                    hit = Not String.IsNullOrWhiteSpace(keyword.名称_規格) AndAlso キーワード一致(m, keyword.名称_規格, "")
                End If
                If hit AndAlso 単位チェック(m.単位, keyword.単位) Then ret.Add(m)
            Next
            If ret.Count = 0 Then str警告 = "該当なし:" & If(String.IsNullOrWhiteSpace(keyword.コード), keyword.名称_規格, keyword.コード)
            Return ret
        End Function

        ''' <summary>
        ''' The code of a detail: A001, or, for the masters' details (whose tables have no A001), the code of its
        ''' parameters that the lists keep in pdfコード (明細_Fillとテキスト保存 of H2.Select).
        ''' </summary>
        Private Shared Function 明細コード(ByVal m As KensakuTaisyoMeisai_Model) As String
            If Not String.IsNullOrEmpty(m.A001) Then Return m.A001
            Return If(m.pdfコード, "")
        End Function

        ''' <summary>All lines whose code (明細コード) equals the code, found by a binary search over the lines ordered by code.</summary>
        Public Function 二分探索による検索(ByVal strコード As String, ByVal lst検索対象 As List(Of 検索対象), ByVal dicyuusen As Dictionary(Of String, Object), ByVal dic階層All As Dictionary(Of Integer, String), ByVal keyword As Row_Select_検索キーワード) As List(Of 検索対象)
            Dim ret As New List(Of 検索対象)
            If lst検索対象 Is Nothing OrElse String.IsNullOrEmpty(strコード) Then Return ret
            Dim sorted = lst検索対象.OrderBy(Function(x) 明細コード(x), StringComparer.Ordinal).ToList
            Dim lo As Integer = 0, hi As Integer = sorted.Count - 1, found As Integer = -1
            While lo <= hi
                Dim mid As Integer = (lo + hi) \ 2
                Dim c As Integer = String.CompareOrdinal(明細コード(sorted(mid)), strコード)
                If c = 0 Then
                    found = mid
                    hi = mid - 1
                ElseIf c < 0 Then
                    lo = mid + 1
                Else
                    hi = mid - 1
                End If
            End While
            If found < 0 Then Return ret
            For i = found To sorted.Count - 1
                If 明細コード(sorted(i)) <> strコード Then Exit For
                If dic階層All IsNot Nothing AndAlso String.IsNullOrEmpty(sorted(i).階層名) AndAlso dic階層All.ContainsKey(sorted(i).階層No) Then sorted(i).階層名 = dic階層All(sorted(i).階層No)
                ret.Add(sorted(i))
            Next
            Return ret
        End Function

        ''' <summary>True when the searched name and spec stand, in one form, as one of the lines of the detail list (lines split by line breaks).</summary>
        Public Function 置換候補名称規格一致チェック(ByVal strKensaku As String, ByVal strMeisaiItiran As String, ByVal str発注者 As String) As Boolean
            Dim k As String = MojiSeiri_Itigenka(strKensaku)
            If k = "" Then Return False
            For Each line In If(strMeisaiItiran, "").Split(New String() {vbCrLf, vbLf, "[改行]"}, StringSplitOptions.RemoveEmptyEntries)
                If MojiSeiri_Itigenka(line) = k Then Return True
            Next
            Return False
        End Function

        ''' <summary>Narrows the list to the lines whose name, spec or condition hold every given condition word; the code, when given, must name the line.</summary>
        Public Sub Yobidashi_Shiborikomi_比較条件チェック(ByVal dic自動計上条件 As Dictionary(Of String, String), ByRef lstItiran As List(Of KensakuTaisyoMeisai_Model), ByVal strJyoken1 As String, ByVal strJyoken2 As String, ByVal strJyoken3 As String, ByVal strコード As String, ByVal strAll As String, ByVal obj As Object)
            If lstItiran Is Nothing Then Return
            Dim words = New String() {strJyoken1, strJyoken2, strJyoken3}.Where(Function(w) Not String.IsNullOrWhiteSpace(w)).Select(Function(w) MojiSeiri_Itigenka(w)).ToList
            lstItiran = lstItiran.Where(Function(m)
                                            Dim s = MojiSeiri_Itigenka(m.名称 & m.規格 & m.条件)
                                            If Not String.IsNullOrWhiteSpace(strコード) AndAlso Not コード一致(m, strコード) AndAlso Not s.Contains(MojiSeiri_Itigenka(strコード)) Then Return False
                                            Return words.All(Function(w) s.Contains(w))
                                        End Function).ToList
        End Sub

        ''' <summary>
        ''' The entries of the automatic-posting settings (dic設定) whose key holds the kind (市場単価, a construction-package name...),
        ''' kept when strAll is empty or holds the entry's key or value.
        ''' </summary>
        Public Function 施工P_市場単価_一覧(ByVal str種類 As String, ByVal strAll As String, ByVal dic設定 As Dictionary(Of String, Object), ByVal dic優先 As Dictionary(Of String, Object)) As Dictionary(Of String, String)
            Dim ret As New Dictionary(Of String, String)
            If dic設定 Is Nothing Then Return ret
            For Each kvp In dic設定
                If Not String.IsNullOrEmpty(str種類) AndAlso Not kvp.Key.Contains(str種類) Then Continue For
                If TypeOf kvp.Value Is Dictionary(Of String, Object) Then Continue For
                Dim v As String = If(kvp.Value Is Nothing, "", kvp.Value.ToString)
                If String.IsNullOrEmpty(strAll) OrElse strAll.Contains(kvp.Key) OrElse (v <> "" AndAlso strAll.Contains(v)) Then
                    ret(kvp.Key) = v
                End If
            Next
            Return ret
        End Function

        ''' <summary>True when A001 stands in the setting "諸雑費を計上しない単価表" (codes split by ",", ";" or line breaks) of the automatic-posting settings.</summary>
        Public Function 諸雑費を計上しない単価表_判定(ByVal strA001 As String, ByVal dic自動計上設定 As Dictionary(Of String, Object), ByVal str歩掛年月 As String) As Boolean
            If String.IsNullOrWhiteSpace(strA001) OrElse dic自動計上設定 Is Nothing OrElse Not dic自動計上設定.ContainsKey("諸雑費を計上しない単価表") Then Return False
            Dim s As String = If(dic自動計上設定("諸雑費を計上しない単価表"), "").ToString
            Return s.Split(New String() {",", ";", vbCrLf, vbLf, vbTab}, StringSplitOptions.RemoveEmptyEntries).Any(Function(c) c.Trim = strA001.Trim)
        End Function

        ''' <summary>The lines as display text: "コード　名称　規格　単位" per line; str単価表 gets the codes of the unit-price tables (A008 = "単価表").</summary>
        Public Function lstTankahyoItiran_Hyoji_To_文字列(ByRef str単価表 As String, ByVal dic As Dictionary(Of String, Object), ByVal lst As List(Of KensakuTaisyoMeisai_Model)) As String
            Dim sb As New System.Text.StringBuilder
            Dim lst単価表 As New List(Of String)
            If lst IsNot Nothing Then
                For Each m In lst
                    sb.Append(m.A001 & "　" & m.名称 & "　" & m.規格 & "　" & m.単位 & vbCrLf)
                    If m.A008 = "単価表" Then lst単価表.Add(m.A001)
                Next
            End If
            str単価表 = String.Join(",", lst単価表)
            Return sb.ToString
        End Function

#End Region

#Region "工種別歩掛年度"

        ''' <summary>
        ''' The table work type → labour-estimate date for one estimate year, from the setting "工種別歩掛年月日"
        ''' (lines "歩掛年月,工種番号,歩掛年月日" split by ";" or line breaks; a line without 歩掛年月 holds for every year).
        ''' </summary>
        Public Function 工種別歩掛年度対応表取得(ByVal str工種別歩掛年度 As String, ByVal str歩掛年月 As String) As Dictionary(Of String, String)
            Dim ret As New Dictionary(Of String, String)
            If String.IsNullOrWhiteSpace(str工種別歩掛年度) Then Return ret
            For Each line In str工種別歩掛年度.Split(New String() {";", vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim a = line.Split(","c)
                If a.Length >= 3 Then
                    If a(0).Trim = "" OrElse String.IsNullOrEmpty(str歩掛年月) OrElse a(0).Trim = str歩掛年月.Trim Then ret(a(1).Trim) = a(2).Trim
                ElseIf a.Length = 2 Then
                    ret(a(0).Trim) = a(1).Trim
                End If
            Next
            Return ret
        End Function

        Private Function 工種別対応表(ByVal str基準歩掛年月日 As String) As Dictionary(Of String, String)
            Dim s As String = skDic.valueGet2(Global_Variable.dicパラメータセンタ_優先順, "基本入力設定[,]工種別歩掛年月日")
            Return 工種別歩掛年度対応表取得(s, str基準歩掛年月日)
        End Function

        ''' <summary>The work-type number of a hierarchy text: its first number; flg is True when the number stands in the table.</summary>
        Public Sub 工種別歩掛年度判定_階層工種番号取得(ByVal str基準歩掛年月日 As String, ByVal A006 As String, ByVal strKaisou As String, ByRef str工種番号 As String, ByRef flg As Boolean)
            Dim arr As String() = Nothing
            str工種番号 = If(数値取り出し(strKaisou, arr), arr(0), "")
            flg = str工種番号 <> "" AndAlso 工種別対応表(str基準歩掛年月日).ContainsKey(str工種番号)
        End Sub

        ''' <summary>The labour-estimate date of a work-type number; the base date when the table does not hold it.</summary>
        Public Sub 工種別歩掛年度判定_工種番号歩掛年月取得(ByVal str基準歩掛年月日 As String, ByVal A006 As String, ByVal str工種番号 As String, ByRef str変換歩掛年月日 As String)
            Dim dic = 工種別対応表(str基準歩掛年月日)
            str変換歩掛年月日 = If(dic.ContainsKey(str工種番号), dic(str工種番号), str基準歩掛年月日)
        End Sub

        ''' <summary>The work-type number of a hierarchy text and its labour-estimate date.</summary>
        Public Sub 工種別歩掛年度判定_階層歩掛年月日取得(ByVal str基準歩掛年月日 As String, ByVal A006 As String, ByVal strKaisou As String, ByRef str工種番号 As String, ByRef flg分解済 As Boolean, ByRef str変換歩掛年月日 As String)
            工種別歩掛年度判定_階層工種番号取得(str基準歩掛年月日, A006, strKaisou, str工種番号, flg分解済)
            工種別歩掛年度判定_工種番号歩掛年月取得(str基準歩掛年月日, A006, str工種番号, str変換歩掛年月日)
        End Sub

#End Region

#Region "検索対象 ⇔ KensakuTaisyoMeisai_Model, テキストファイル"

        Private Shared Sub Copy(ByVal src As KensakuTaisyoMeisai_Model, ByVal dst As KensakuTaisyoMeisai_Model)
            For Each p In GetType(KensakuTaisyoMeisai_Model).GetProperties
                If p.CanRead AndAlso p.CanWrite Then p.SetValue(dst, p.GetValue(src, Nothing), Nothing)
            Next
        End Sub

        Public Function lst検索対象_to_lstKensakuTaisyoMeisai(ByVal lst As List(Of 検索対象)) As List(Of KensakuTaisyoMeisai_Model)
            Dim ret As New List(Of KensakuTaisyoMeisai_Model)
            If lst Is Nothing Then Return ret
            For Each t In lst
                Dim m As New KensakuTaisyoMeisai_Model
                Copy(t, m)
                ret.Add(m)
            Next
            Return ret
        End Function

        ''' <summary>As lst検索対象_to_lstKensakuTaisyoMeisai, with 階層名, where a line has none, taken from dic階層All by its 階層No.</summary>
        Public Function lst検索対象_to_lstKensakuTaisyoMeisai_階層変換対応版(ByVal lst As List(Of 検索対象), ByVal dic階層All As Dictionary(Of Integer, String)) As List(Of KensakuTaisyoMeisai_Model)
            Dim ret = lst検索対象_to_lstKensakuTaisyoMeisai(lst)
            For i = 0 To ret.Count - 1
                If String.IsNullOrEmpty(ret(i).階層名) AndAlso dic階層All IsNot Nothing AndAlso dic階層All.ContainsKey(lst(i).階層No) Then ret(i).階層名 = dic階層All(lst(i).階層No)
            Next
            Return ret
        End Function

        ''' <summary>The details as 検索対象; 階層No numbers the hierarchy names in order of first appearance, as テキストファイル_行書出し numbers them when the lists write these details in this order.</summary>
        Public Function lstKensakuTaisyoMeisai_to_lst検索対象(ByVal lst As List(Of KensakuTaisyoMeisai_Model)) As List(Of 検索対象)
            Dim ret As New List(Of 検索対象)
            If lst Is Nothing Then Return ret
            Dim dic階層 As New Dictionary(Of String, Integer)
            For Each m In lst
                Dim t As New 検索対象
                Copy(m, t)
                Dim 階層名 As String = If(m.階層名, "")
                If Not dic階層.ContainsKey(階層名) Then dic階層.Add(階層名, dic階層.Count)
                t.階層No = dic階層(階層名)
                ret.Add(t)
            Next
            Return ret
        End Function

        ''' <summary>
        ''' Writes one line of the search text, the 11 fields the lists check before they read a kept text again
        ''' (H2.Select Select_ViewModel_Base.getItemsSource_Meisai_テキスト対応版): 区分, L000-L003, A006-A008, A010, hierarchy
        ''' number, M900, split by tabs. Name and spec, unit and code stand in M900; テキスト行_To_検索対象 takes them from there.
        ''' The hierarchy name (key "K_" &amp; name) gets the next number in dic階層All when it has none; intLine counts the lines written.
        ''' </summary>
        Public Sub テキストファイル_行書出し(ByVal sw As StreamWriter, ByVal m As KensakuTaisyoMeisai_Model, ByVal str区分 As String, ByVal dic階層All As Dictionary(Of String, Integer), ByRef intLine As Integer)
            ' Keys are "K_" & name: the writer of the "_dic階層.txt" file (Select_ViewModel_Base) cuts each key after its first "_".
            Dim 階層名 As String = "K_" & If(m.階層名, "")
            If Not dic階層All.ContainsKey(階層名) Then dic階層All.Add(階層名, dic階層All.Count)
            Dim f As String() = {str区分, CStr(m.L000), CStr(m.L001), CStr(m.L002), CStr(m.L003), m.A006, m.A007, m.A008, m.A010,
                                 CStr(dic階層All(階層名)), m.M900}
            sw.WriteLine(String.Join(vbTab, f.Select(Function(x) If(x, "").Replace(vbTab, " ").Replace(vbCr, "").Replace(vbLf, ""))))
            intLine += 1
        End Sub

        ''' <summary>
        ''' One line written by テキストファイル_行書出し as a 検索対象; Nothing for a line of another form. Name and spec (A011),
        ''' unit (A014), 名称 and 単位 come from its parameters (M900名称単位), and the code (pdfコード) is M900's コード, as the
        ''' lists set it when they write.
        ''' </summary>
        Public Function テキスト行_To_検索対象(ByVal line As String) As 検索対象
            Dim f = line.Split(CChar(vbTab))
            If f.Length < 11 Then Return Nothing
            Dim t As New 検索対象
            t.L000 = CInt(Val(f(1))) : t.L001 = CInt(Val(f(2))) : t.L002 = CInt(Val(f(3))) : t.L003 = CInt(Val(f(4)))
            t.A006 = f(5) : t.A007 = f(6) : t.A008 = f(7) : t.A010 = f(8) : t.階層No = CInt(Val(f(9))) : t.M900 = f(10)
            M900名称単位(t)
            t.pdfコード = sk.PrmGet(t.M900, "コード")
            Return t
        End Function

        ''' <summary>
        ''' 名称・規格 (A011), unit (A014) and hierarchy name (階層名) of a detail from its parameters (M900: 名称_規格, "[:]"
        ''' between name and spec, 単位 and 階層) as Kiniri's 候補読込 takes them, where M900 holds them; 名称 and 単位 follow them. A freshly built list
        ''' (ViewModel_マスター検索.DataSetRow_To_KensakuTaisyoMeisai_Model) and its read-back both take them here.
        ''' </summary>
        Public Shared Sub M900名称単位(ByVal m As KensakuTaisyoMeisai_Model)
            Dim sk As New SkClasses.Common.SkStringMath.SkStringData
            Dim str名称規格 As String = sk.PrmGet(m.M900, "名称_規格")
            If str名称規格 <> "" Then m.A011 = sk.KeywordHenkanToWord(str名称規格.Replace("[:]", vbCrLf))
            Dim str単位 As String = sk.PrmGet(m.M900, "単位")
            If str単位 <> "" Then m.A014 = str単位
            Dim str階層 As String = sk.PrmGet(m.M900, "階層")
            If str階層 <> "" Then m.階層名 = str階層
            m.名称 = m.A011 : m.単位 = m.A014
        End Sub

        ''' <summary>
        ''' Reads the search text file into lst検索対象 (lines added to it); the hierarchy names come from the file
        ''' "…_dic階層.txt" beside it ("番号 TAB 名称") when there is one. With a model name (strModelName) the list and
        ''' its hierarchy names are kept under that name and name &amp; "_dic階層", where the searches read them.
        ''' </summary>
        Public Sub テキストファイル_To_KensakuTaisyoMeisai_Model(ByVal str保存ファイル名 As String, ByRef lst検索対象 As List(Of 検索対象), ByVal strModelName As String)
            If lst検索対象 Is Nothing Then lst検索対象 = New List(Of 検索対象)
            If Not File.Exists(str保存ファイル名) Then Return
            Dim enc = System.Text.Encoding.GetEncoding("shift_jis")
            Dim dic As New Dictionary(Of Integer, String)
            Dim f階層 As String = str保存ファイル名.Replace(".txt", "") & "_dic階層.txt"
            If File.Exists(f階層) Then
                For Each l In File.ReadAllLines(f階層, enc)
                    Dim a = l.Split(CChar(vbTab))
                    If a.Length >= 2 AndAlso IsNumeric(a(0)) Then dic(CInt(a(0))) = a(1)
                Next
            End If
            For Each l In File.ReadAllLines(str保存ファイル名, enc)
                Dim t = テキスト行_To_検索対象(l)
                If t Is Nothing Then Continue For
                If dic.ContainsKey(t.階層No) Then t.階層名 = dic(t.階層No)
                lst検索対象.Add(t)
            Next
            If String.IsNullOrEmpty(strModelName) OrElse lst検索対象.Count = 0 Then Return
            Dim props As IDictionary = 検索対象保存先
            If props Is Nothing Then Return
            props(strModelName) = lst検索対象
            props(strModelName & "_dic階層") = dic
        End Sub

        ''' <summary>
        ''' The search text file of a master kind (rec.マスター区分: D 基礎単価, H 損料単価, B 単価表, J 単価表_機械運転), as the search
        ''' view models of H2.Select keep it: "&lt;data folder of the program&gt;\Ct標準\&lt;model name&gt;.txt".
        ''' </summary>
        Private Function テキストファイル名(ByVal strマスター区分 As String) As String
            Dim name As String
            Select Case strマスター区分
                Case "H" : name = "T124_損料単価_明細"
                Case "B" : name = "T156_単価表_明細"
                Case "J" : name = "T154_単価表_機械運転_明細"
                Case Else : name = "T116_基礎単価_明細"
            End Select
            Return Ct標準テキストファイル(name)
        End Function

        ''' <summary>The search text file of a model name: "&lt;data folder of the program&gt;\Ct標準\&lt;model name&gt;.txt".</summary>
        Private Function Ct標準テキストファイル(ByVal strModelName As String) As String
            Dim dir As String = Path.Combine(New ViewModel_Path().getOEM_Registry_Name_Folder(Global_Variable.ProKubu), "Ct標準")
            Return Path.Combine(dir, strModelName & ".txt")
        End Function

        ''' <summary>Adds to lst検索対象 the lines of the master's search text that come after the first int件数 lines (the lines added after the T116 rows).</summary>
        Public Sub テキストファイル_To_KensakuTaisyoMeisai_Model_追加(ByVal rec As Row_Select_検索キーワード, ByRef lst検索対象 As List(Of 検索対象), ByVal int件数 As Integer)
            Dim lst As New List(Of 検索対象)
            テキストファイル_To_KensakuTaisyoMeisai_Model(テキストファイル名(rec.マスター区分), lst, "")
            If lst検索対象 Is Nothing Then lst検索対象 = New List(Of 検索対象)
            lst検索対象.AddRange(lst.Skip(int件数))
        End Sub

        ''' <summary>Adds the user's additional basic prices (T214: name, spec, unit under a standard basic-price ID) to the search details; their hierarchy is "ユーザー追加".</summary>
        Public Sub T214データ追加(ByRef lst検索対象 As List(Of 検索対象), ByVal dic階層All As Dictionary(Of Integer, String))
            Dim ds As New DataSet_User
            Dim dm As New DataManager_User(Global_Variable.CS_User_KisoTanka)
            If Not dm.T214_Fill(ds) Then Return
            If lst検索対象 Is Nothing Then lst検索対象 = New List(Of 検索対象)
            Dim no As Integer = -1
            If dic階層All IsNot Nothing Then
                For Each kvp In dic階層All
                    If kvp.Value = "ユーザー追加" Then no = kvp.Key
                Next
                If no < 0 Then
                    no = If(dic階層All.Count = 0, 0, dic階層All.Keys.Max + 1)
                    dic階層All.Add(no, "ユーザー追加")
                End If
            End If
            For Each r As DataSet_User.T214Row In ds.T214.Rows
                Dim t As New 検索対象
                t.A010 = r.A004_基礎単価標準ID
                t.名称 = r.A011_名称
                t.規格 = r.A012_規格
                t.単位 = r.A014_単位
                t.A007 = "ユーザー"
                t.階層No = no
                t.階層名 = "ユーザー追加"
                lst検索対象.Add(t)
            Next
        End Sub

        ''' <summary>Adds the user's additional lines again after a reload (HK: lines of the master's search text after the T116 rows).</summary>
        Public Sub HK追加データ再読込(ByRef lst検索対象 As List(Of 検索対象), ByVal rec As Row_Select_検索キーワード)
            If lst検索対象 Is Nothing Then lst検索対象 = New List(Of 検索対象)
            Dim known As New HashSet(Of String)(lst検索対象.Select(Function(x) x.A010 & vbTab & x.名称 & vbTab & x.規格))
            Dim lst As New List(Of 検索対象)
            テキストファイル_To_KensakuTaisyoMeisai_Model_追加(rec, lst, Global_Variable.int基礎単価T116件数)
            For Each t In lst
                If known.Add(t.A010 & vbTab & t.名称 & vbTab & t.規格) Then lst検索対象.Add(t)
            Next
        End Sub

        ''' <summary>
        ''' Where the search details of the masters are kept between searches (model name → List(Of 検索対象), model
        ''' name &amp; "_dic階層" → hierarchy names): the application's properties unless another store is set.
        ''' </summary>
        Public Shared Property 検索対象保存先 As IDictionary
            Get
                If s_検索対象保存先 IsNot Nothing Then Return s_検索対象保存先
                Return アプリケーションProperties()
            End Get
            Set(value As IDictionary)
                s_検索対象保存先 = value
            End Set
        End Property
        Private Shared s_検索対象保存先 As IDictionary

        ' Kept apart (not inlined) so that the WPF application is only touched when no other store was set.
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
        Private Shared Function アプリケーションProperties() As IDictionary
            Dim app = System.Windows.Application.Current
            If app Is Nothing Then Return Nothing
            Return app.Properties
        End Function

        ''' <summary>The model name the details of a master table are kept under (T116 → "T116_基礎単価_明細" …); a model name is kept.</summary>
        Public Shared Function 検索対象ModelName(ByVal strTable As String) As String
            Select Case strTable
                Case "", "T116" : Return "T116_基礎単価_明細"
                Case "T214" : Return "T214_基礎単価User_明細"
                Case "T156" : Return "T156_単価表_明細"
                Case "T154" : Return "T154_単価表_機械運転_明細"
                Case "T124" : Return "T124_損料単価_明細"
                Case Else : Return strTable
            End Select
        End Function

        ''' <summary>
        ''' The search details of a master table (strTable: T116, T214, T156, T154, T124, or the model name): the list
        ''' given when it holds lines, else the details kept by the search lists (検索対象保存先), else those of the
        ''' master's search text ("&lt;data folder&gt;\Ct標準\&lt;model name&gt;.txt"), which are then kept.
        ''' </summary>
        Public Function マスターテキスト読込(ByVal strTable As String, ByVal lst検索対象 As List(Of 検索対象)) As List(Of 検索対象)
            If lst検索対象 IsNot Nothing AndAlso lst検索対象.Count > 0 Then Return lst検索対象
            Dim key As String = 検索対象ModelName(strTable)
            Dim props As IDictionary = 検索対象保存先
            If props IsNot Nothing Then
                Dim o = props(key)
                If TypeOf o Is List(Of 検索対象) AndAlso DirectCast(o, List(Of 検索対象)).Count > 0 Then Return DirectCast(o, List(Of 検索対象))
            End If
            Dim lst As New List(Of 検索対象)
            テキストファイル_To_KensakuTaisyoMeisai_Model(Ct標準テキストファイル(key), lst, key)
            Return lst
        End Function

#End Region

    End Class

End Namespace
