' Builds the issuer-specific base price and additional data replacement tables used with the unit
' price sheet. The text blocks come from the standard and per-issuer routines called here;
' 基準単価_発注者別 picks the issuer routines by name, and Data_基準単価 and Data_追加データ置換 parse the
' "[,]"-separated lines into dictionaries. The six-argument Data_発注者別 gathers the texts and hands
' them to the nine-argument overload. That overload merges issuer entries over standard ones and
' appends replacement rows to the T041 dictionary under keys from T041_1000 upward.
' Get_発注者別基準単価Data does the same kind of merge on raw text for a form, and the shared flags in
' H2_SP_Yobidashi steer both paths.
Imports System.Globalization
Imports System.Windows
Imports SkClasses.Common.SkStringMath
Imports SkProtection.SkProtection

''' <summary>
''' 発注者別対応。基本的にユーザーVBフォーマットにより個別開発を行う。
''' </summary>
Partial Public Class H2_SP_HacyusyabetuData

    ''' <summary>
    ''' Loggers and settings come from the application's shared properties, and TryCast leaves a
    ''' field Nothing when the entry is absent or of another type. The catch handlers below call
    ''' both loggers directly, so the entries must be registered before this class is created.
    ''' </summary>
    Private myEventlog As SkClasses.Common.SkLog.SKEventLog = _
            TryCast(Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)
    Private myFilelog As SkClasses.Common.SkLog.SKFileLog = _
            TryCast(Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)

    Private Global_Protect As SkProtection_GI = _
        TryCast(Application.Current.Properties("protect"), SkProtection_GI)

    Private Global_CultureInfo As CultureInfo = TryCast(Application.Current.Properties("ci"), CultureInfo)

    ''' <summary>
    ''' Reads and writes the A001 and A011 parameters inside the dictionary value strings.
    ''' </summary>
    Private skData As New SkStringData

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' 各発注者で対応している階層名称から、一致するものを取得する
    ''' </summary>
    ''' <param name="str県土木部単価"></param>
    ''' <returns></returns>
    Public Function get_階層発注者名(ByVal str県土木部単価) As String
        ' Blank input returns "" without loading the name list.
        If String.IsNullOrWhiteSpace(str県土木部単価) Then
            Return ""
        End If

        Dim res As String = ""
        Call 発注者階層名(res)
        Dim lis As String() = Split(res, ",")

        ' Returns the first comma-separated name that occurs anywhere in the input, so list order
        ' decides overlaps: a shorter name listed before a longer one that contains it wins. An
        ' empty entry matches any input, because String.Contains("") is True, and yields "".
        For Each str As String In lis
            If str県土木部単価.Contains(str) = True Then
                Return str
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' 基準単価(発注者別作成)
    ''' 追加データ置換(Tanka.vbフォームのみ)
    ''' </summary>
    ''' <param name="str発注者名"></param>
    ''' <param name="dic発注者別_基準単価"></param>
    ''' <param name="dic発注者別_追加データ置換"></param>
    Public Function Data_発注者別(ByVal str発注者名 As String, _
                            ByRef dic発注者別_基準単価 As Dictionary(Of String, String), _
                            ByRef dicT041 As Dictionary(Of String, String), _
                            ByRef dic発注者別_追加データ置換 As Dictionary(Of String, String), _
                            ByVal str単価表コード As String, _
                            ByVal dic設定 As Dictionary(Of String, Object)) As Boolean

        Try
            ' Both the standard name and the EH公土研 mode clear the issuer name, so 基準単価_発注者別
            ' matches no Case and only standard data is used.
            If str発注者名 = "公土研_標準" Then str発注者名 = ""
            If H2_SP_Yobidashi.gblnEH公土研 = True Then str発注者名 = ""


            Dim str発注者別_基準単価 As String = ""
            Dim str基準_標準 As String = ""
            Dim str発注者別_追加データ置換 As String = ""
            '                                                基準単価(標準)
            基準単価_標準(str基準_標準)

            '                                                追加データ置換
            追加データ置換_標準(str発注者別_追加データ置換, dic設定)

            Dim str基準_発注者別_追加 As String = ""
            '                                                基準単価(発注者別)
            '                                                追加データ置換(発注者別)
            基準単価_発注者別(str発注者名, str発注者別_基準単価, str基準_発注者別_追加, str単価表コード)
            ' Issuer replacement lines go after the standard ones. In the replacement dictionary
            ' the later line of a duplicate key overwrites the earlier one, so issuer lines
            ' override standard ones, while T041 still receives a row for each.
            If String.IsNullOrWhiteSpace(str基準_発注者別_追加) = False Then
                str発注者別_追加データ置換 = String.Concat(str発注者別_追加データ置換, vbCrLf, str基準_発注者別_追加)
            End If

            ' Parsing and merging happen in the overload, and its False is passed straight
            ' through.
            If Data_発注者別(str発注者名, dic発注者別_基準単価, dicT041, dic発注者別_追加データ置換, str単価表コード, str基準_標準, str発注者別_基準単価, str発注者別_追加データ置換, dic設定) = False Then Return False

            Return True
        Catch ex As Exception
            ' Any exception while gathering texts is reported as a replacement-format problem for
            ' this issuer and logged to both logs.
            MessageBox.Show("追加データ置換の書式を確認してください。⇒" & str発注者名)
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try

    End Function

    ''' <summary>
    ''' 基準単価(発注者別作成)
    ''' 追加データ置換(Tanka.vbフォームのみ)
    ''' </summary>
    ''' <param name="str発注者名"></param>
    ''' <param name="dic発注者別_基準単価"></param>
    ''' <param name="dic発注者別_追加データ置換"></param>
    Public Function Data_発注者別(ByVal str発注者名 As String, _
                            ByRef dic発注者別_基準単価 As Dictionary(Of String, String), _
                            ByRef dicT041 As Dictionary(Of String, String), _
                            ByRef dic発注者別_追加データ置換 As Dictionary(Of String, String), _
                            ByVal str単価表コード As String, _
                            ByVal str基準_標準 As String, str基準_発注者別 As String, str基準_発注者別_追加 As String, _
                            ByVal dic設定 As Dictionary(Of String, Object)) As Boolean

        Try
            ' Both output dictionaries are emptied so that repeated calls do not accumulate
            ' entries.
            dic発注者別_基準単価.Clear()
            dic発注者別_追加データ置換.Clear()

            If dic設定.ContainsKey("歩掛年月") Then
                If IsDate(dic設定("歩掛年月")) Then
                    ' For a 歩掛年月 before 2015/3/15, the standard text is fetched again into this
                    ' call's ByVal copy, replacing what the caller passed. A missing or non-date
                    ' setting keeps the caller's text.
                    If CDate(dic設定("歩掛年月")) < CDate("2015/3/15") Then
                        Call 基準単価_標準(str基準_標準)
                    End If
                End If
            End If

            Dim clsDic As New SkClasses.Common.Dictionary
            Dim dicCopy As New Dictionary(Of String, String)
            ' Iterates a copy, because removing from dicT041 while enumerating it would throw.
            clsDic.dicCopy(dicCopy, dicT041)

            For Each pair As KeyValuePair(Of String, String) In dicCopy
                ''テーブルから不要な追加データを削除
                If CInt(Split(pair.Key, "_")(1)) >= 1000 Then
                    dicT041.Remove(pair.Key)
                End If
            Next

            Dim dic基準単価_標準 As New Dictionary(Of String, String)
            'dic基準単価_標準は発注者別設定がVB一部のため標準を取得する
            If String.IsNullOrWhiteSpace(str基準_標準) = False Then
                If Data_基準単価(str基準_標準, dic基準単価_標準) = False Then Return False
            End If

            ' Blank issuer text yields an empty dictionary, because blank lines are skipped.
            If Data_基準単価(str基準_発注者別, dic発注者別_基準単価) = False Then Return False

            ' For an EH東京都 issuer, some codes take the whole value of a paired code; for example,
            ' CZ019130 receives CZ019100's value. Both keys must exist. In EH公土研 mode with
            ' condition issuer 東京都, three more CZ021 pairs are copied the same way.
            If String.IsNullOrWhiteSpace(str発注者名) = False _
                AndAlso str発注者名.Contains("EH東京都") Then
                If dic発注者別_基準単価.ContainsKey("CZ019100") AndAlso dic発注者別_基準単価.ContainsKey("CZ019130") Then dic発注者別_基準単価("CZ019130") = dic発注者別_基準単価("CZ019100")
                If dic発注者別_基準単価.ContainsKey("CZ019190") AndAlso dic発注者別_基準単価.ContainsKey("CZ019250") Then dic発注者別_基準単価("CZ019250") = dic発注者別_基準単価("CZ019190")

                If dic発注者別_基準単価.ContainsKey("KZ019100") AndAlso dic発注者別_基準単価.ContainsKey("KZ019130") Then dic発注者別_基準単価("KZ019130") = dic発注者別_基準単価("KZ019100")
                If dic発注者別_基準単価.ContainsKey("KZ019190") AndAlso dic発注者別_基準単価.ContainsKey("KZ019250") Then dic発注者別_基準単価("KZ019250") = dic発注者別_基準単価("KZ019190")

                If H2_SP_Yobidashi.gblnEH公土研 = True Then
                    If H2_SP_Yobidashi.gstr条件_発注者 = "東京都" Then
                        If dic発注者別_基準単価.ContainsKey("CZ021230") AndAlso dic発注者別_基準単価.ContainsKey("CZ021260") Then dic発注者別_基準単価("CZ021260") = dic発注者別_基準単価("CZ021230")
                        If dic発注者別_基準単価.ContainsKey("CZ021300") AndAlso dic発注者別_基準単価.ContainsKey("CZ021330") Then dic発注者別_基準単価("CZ021330") = dic発注者別_基準単価("CZ021300")
                        If dic発注者別_基準単価.ContainsKey("CZ021360") AndAlso dic発注者別_基準単価.ContainsKey("CZ021390") Then dic発注者別_基準単価("CZ021390") = dic発注者別_基準単価("CZ021360")

                    End If
                End If

            End If

            Dim str取引先コード As String
            ' An issuer entry whose key is also standard keeps its own 単価 but takes the standard
            ' entry's A001. For example, standard "単価=100;A001=X" and issuer "単価=120;A001=Y" give
            ' a value with 単価=120 and A001=X. Keys found only in the issuer data are added as they
            ' are.
            For Each pair As KeyValuePair(Of String, String) In dic発注者別_基準単価

                str取引先コード = ""
                If dic基準単価_標準.ContainsKey(pair.Key) Then
                    str取引先コード = skData.PrmGet(dic基準単価_標準(pair.Key), "A001")
                    dic基準単価_標準(pair.Key) =
                        skData.PrmSet(pair.Value, "A001=" & str取引先コード)
                Else
                    dic基準単価_標準.Add(pair.Key, pair.Value)
                End If
            Next

            ' The ByRef argument now refers to the merged dictionary, which also holds
            ' standard-only keys; the dictionary the caller passed in is left holding only the
            ' issuer entries.
            dic発注者別_基準単価 = dic基準単価_標準

            ' Fills the replacement dictionary and appends T041 rows from the combined replacement
            ' text.
            If Data_追加データ置換(str基準_発注者別_追加, dicT041, dic発注者別_追加データ置換) = False Then Return False
            Return True
        Catch ex As Exception
            MessageBox.Show("追加データ置換の書式を確認してください。⇒" & str発注者名)
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try

    End Function

    ''' <summary>
    ''' フォーム用
    ''' </summary>
    ''' <param name="str発注者名"></param>
    ''' <param name="str単価表コード"></param>
    ''' <returns></returns>
    Public Function Get_発注者別基準単価Data(ByVal str発注者名 As String, ByVal str単価表コード As String) As String

        ' Merges line text by the key before the first "[,]". Standard lines keep their order but
        ' are swapped for an issuer line with the same key, and issuer-only lines follow at the
        ' end. Example: standard "A…/B…" and issuer "B'/C" give "A…/B'/C".
        Dim ret As String = ""
        Dim str発注者別_基準単価 As String = ""
        Dim str基準_標準 As String = ""
        Try
            Call 基準単価_標準(str基準_標準)

            Dim str_TuikaData As String = ""
            ' The caller's table code is passed on for the Length > 4 checks in 基準単価_発注者別.
            Call 基準単価_発注者別(str発注者名, str発注者別_基準単価, str_TuikaData, str単価表コード)

            ' With no issuer text, the standard text is returned unchanged.
            If str発注者別_基準単価 = "" Then
                ret = str基準_標準

            Else
                Dim lis_標準 As String() = Split(str基準_標準, vbCrLf)
                Dim lis_発注者別 As String() = Split(str発注者別_基準単価, vbCrLf)

                'セット済みKeyと、セット済みでないKeyを管理する
                Dim dicKey_Flg As New Dictionary(Of String, Boolean)
                Dim dicKey_Value As New Dictionary(Of String, String)

                ' If the issuer text repeats a key, the first line for that key is kept.
                For Each str As String In lis_発注者別
                    Dim strKey As String = Split(str, "[,]")(0)
                    If dicKey_Value.ContainsKey(strKey) = False Then dicKey_Value.Add(strKey, str)
                    If dicKey_Flg.ContainsKey(strKey) = False Then dicKey_Flg.Add(strKey, False)
                Next

                For Each strVal As String In lis_標準
                    Dim strKey As String = Split(strVal, "[,]")(0)

                    If dicKey_Value.ContainsKey(strKey) = True Then

                        If ret = "" Then
                            ret = dicKey_Value(strKey)
                        Else
                            ret = String.Concat(ret, vbCrLf, dicKey_Value(strKey))
                        End If
                        If dicKey_Flg.ContainsKey(strKey) = True Then dicKey_Flg(strKey) = True
                    Else
                        If ret = "" Then
                            ret = strVal
                        Else
                            ret = String.Concat(ret, vbCrLf, strVal)
                        End If
                    End If

                Next

                ' Issuer keys never matched in the standard text are still appended, so no issuer
                ' line is lost.
                If dicKey_Flg.ContainsValue(False) Then
                    For Each pair As KeyValuePair(Of String, Boolean) In dicKey_Flg
                        If pair.Value = False Then
                            If ret = "" Then
                                ret = dicKey_Value(pair.Key)
                            Else
                                ret = String.Concat(ret, vbCrLf, dicKey_Value(pair.Key))
                            End If
                        End If
                    Next
                End If

            End If

        Catch ex As Exception
            ' Errors are only written to the file log, and whatever text was built so far is
            ' returned.
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

        End Try

        Return ret
    End Function

    ''' <summary>
    ''' 発注者別基準単価
    ''' </summary>
    ''' <param name="str発注者名"></param>
    ''' <param name="strData"></param>
    ''' <returns></returns>
    Private Function 基準単価_発注者別(ByVal str発注者名 As String,
                             ByRef strData As String,
                             Optional ByRef strData_Tuika As String = "",
                             Optional str単価表コード As String = "B3K0"
                             ) As Boolean
        Dim ret As Boolean
        Try
            ' A name that matches no Case leaves both outputs untouched and still returns True.
            Select Case str発注者名
                Case "広島県", "三原市" 'E.広島県

                    ' Requires a table code longer than 4 characters whose first four letters
                    ' equal B3K0, ignoring case. "b3k0A" passes, while "B3K0" alone or the default
                    ' value fails, so calls without a code skip this branch.
                    If str単価表コード.Length > 4 AndAlso LCase(str単価表コード.Substring(0, 4)) = LCase("B3K0") Then
                        '条件設定　コード2 = B3K0
                        '条件設定　コード3 = A

                        Call 基準単価_広島県(strData)

                        '追加データ置換　コード=*******
                        Call 追加データ置換_広島県(strData_Tuika)
                    End If

                Case "広島市" 'E.広島市

                    If str単価表コード.Length > 4 AndAlso LCase(str単価表コード.Substring(0, 4)) = LCase("B3K0") Then

                        Call 基準単価_広島市(strData)

                    End If

                Case "呉市" 'E.広島市

                    If str単価表コード.Length > 4 AndAlso LCase(str単価表コード.Substring(0, 4)) = LCase("B3K0") Then
                        'コンボボックス　=　B3K0を含む
                        '条件設定　コード2 = B3K0
                        '条件設定　コード3 = A

                        Call 基準単価_呉市(strData)

                    End If

                Case "岡山県" 'I.岡山県

                    If str単価表コード.Length > 4 AndAlso LCase(str単価表コード.Substring(0, 4)) = LCase("B3K0") Then
                        '条件設定　コード2 = B3K0
                        '条件設定　コード3 = A

                        Call 基準単価_岡山県(strData)

                    End If

                Case "岡山市" 'I.岡山市

                    ' 岡山市 uses the same base price routine as 岡山県.
                    If str単価表コード.Length > 4 AndAlso LCase(str単価表コード.Substring(0, 4)) = LCase("B3K0") Then
                        '条件設定　コード2 = B3K0
                        '条件設定　コード3 = A

                        Call 基準単価_岡山県(strData)

                    End If

                Case "佐賀県"


                    If str単価表コード.Length > 4 AndAlso LCase(str単価表コード.Substring(0, 4)) = LCase("B3K0") Then
                        'コンボボックス　=　B3K0を含む

                        Call 基準単価_佐賀県(strData)

                    End If

                ' These branches apply regardless of the table code.
                Case "神奈川県" 'C.神奈川県

                    Call 基準単価_神奈川県(strData)

                Case "横浜市" 'C.横浜市

                    Call 基準単価_横浜市(strData)

                Case "川崎市" 'C.横浜市
                    Call 基準単価_川崎市(strData)
                    Call 追加データ置換_川崎市(strData_Tuika)

                Case "長崎県"
                    Call 基準単価_長崎県(strData)
                    Call 追加データ置換_長崎県(strData_Tuika)
                    '条件設定　コード1 = 5

                Case "建設物価調査会" '建設物価調査会
                    Call 基準単価_建設物価調査会(strData)
                    Call 追加データ置換_建設物価調査会(strData_Tuika)
            End Select

            ret = True

        Catch ex2 As Exception
            ' Errors are logged, shown with the routine name, and returned as False.
            myEventlog.WriteEntry(ex2.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex2.Message, EventLogEntryType.Warning, 1)

            MessageBox.Show("Data_発注者別_sub " & vbCrLf & ex2.Message)

            ret = False
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' 基準単価設定
    ''' </summary>
    ''' <param name="strData"></param>
    ''' <param name="dic基準単価"></param>
    ''' <returns></returns>
    Private Function Data_基準単価(ByVal strData As String, ByRef dic基準単価 As Dictionary(Of String, String)) As Boolean
        Dim ret As Boolean

        Try

            ' Each line holds a key in field 0, a year in field 1 and the price in field 4,
            ' separated by "[,]". A line with fewer than five fields throws; the method then
            ' returns False, and entries added before it remain.
            For Each Sdata As String In Split(strData, vbCrLf)
                If String.IsNullOrWhiteSpace(Sdata) = False Then
                    ' A duplicate key shows a message, keeps the first entry and continues with
                    ' the next line.
                    If dic基準単価.ContainsKey(Split(Sdata, "[,]")(0)) = False Then
                        Dim str歩掛年度 As String
                        str歩掛年度 = Split(Sdata, "[,]")(1)

                        ' The A001 value is the first character of field 1, then "0 ", then field
                        ' 1 itself; for example, "R5" becomes "R0 R5".
                        str歩掛年度 = Split(Sdata, "[,]")(1).Substring(0, 1) & "0 " & Split(Sdata, "[,]")(1)
                        dic基準単価.Add(Split(Sdata, "[,]")(0), "単価=" & Split(Sdata, "[,]")(4) _
                                        & ";A001=" & str歩掛年度)

                    Else
                        MessageBox.Show("基準データが不正です")
                    End If

                End If

            Next

            ret = True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            ret = False
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' 追加データ置換設定
    ''' </summary>
    ''' <param name="strData"></param>
    ''' <param name="dic発注者別_追加データ置換"></param>
    ''' <returns></returns>
    Private Function Data_追加データ置換(ByVal strData As String,
                                   ByRef dicT041 As Dictionary(Of String, String),
                                   ByRef dic発注者別_追加データ置換 As Dictionary(Of String, String)) As Boolean
        Dim ret As Boolean

        Try

            Dim lis_gokei As String() = Split(strData, vbCrLf)

            Dim cnt追加行番号 As Integer = 0
            ' Lines that are blank or have a blank first field are skipped and do not consume a
            ' row number.
            For Each str As String In Split(strData, vbCrLf)

                If String.IsNullOrWhiteSpace(str) = False AndAlso
                    String.IsNullOrWhiteSpace(Split(str, "[,]")(0)) = False Then

                    ' The year comes from field 2 with the same prefix rule as in Data_基準単価, so a
                    ' line needs at least three fields or it throws.
                    Dim str歩掛年度 As String = Split(str, "[,]")(2).Substring(0, 1) & "0 " & Split(str, "[,]")(2)

                    ' The key is trimmed, and a later line with the same key overwrites the
                    ' earlier value.
                    If dic発注者別_追加データ置換.ContainsKey(Split(str, "[,]")(0).Trim) = False Then
                        dic発注者別_追加データ置換.Add(Split(str, "[,]")(0).Trim, ";A001=" & str歩掛年度)
                    Else
                        dic発注者別_追加データ置換(Split(str, "[,]")(0).Trim) = ";A001=" & str歩掛年度
                    End If

                    Dim strDataT041 As String = ""
                    ' The T041 row stores the untrimmed field 0 as A001 and the year as A011, with
                    ' tab-separated parameters.
                    strDataT041 = skData.PrmSet(strDataT041, "A001=" & Split(str, "[,]")(0), vbTab)
                    strDataT041 = skData.PrmSet(strDataT041, "A011=" & str歩掛年度, vbTab)
                    ' Keys run T041_1000, T041_1001 and so on, one per accepted line; three
                    ' accepted lines give T041_1000 to T041_1002. Add throws if a key already
                    ' exists, which is why the nine-argument overload removes these rows first.
                    dicT041.Add("T041_" & (cnt追加行番号 + 1000).ToString.Trim, strDataT041)
                    cnt追加行番号 = cnt追加行番号 + 1
                End If
            Next
            ret = True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            ret = False
        End Try

        Return ret

    End Function

End Class
