' Reads and compares construction-estimate rows against the ordering party's bill of quantities.
' Two loaders turn a tab-separated master record and the rows of 施工パッケージ明細.csv into
' "key=value;key=value" strings stored in caller-supplied dictionaries. 発注図書明細との比較_積上 decides
' whether a comparison is needed and then hands off to a method for the ordering party in
' gstr条件_発注者. Each comparison reports mismatches through the ByRef string str未対応コード and returns
' False when it holds text. Every method logs exceptions to myEventlog and myFilelog and returns
' False instead of throwing.
Imports SkClasses

Partial Public Class H2_SP_JyokenJIdo

    ''' <summary>
    ''' Turns one tab-separated record into a "A004=..;名称=..;規格=..;単位=..;キーワード=.." string and adds
    ''' it to the replacement dictionary. It returns False for blank input, fewer than 8 fields, or
    ''' an exception.
    ''' </summary>
    Public Function Yomikomi_CT_Kiso(ByRef strRec As String, ByRef gdic土木マスター置換用リスト As Dictionary(Of String, String)) As Boolean
        Try
            If String.IsNullOrWhiteSpace(strRec) Then
                Return False
            End If
            Dim Parts() As String = Split(strRec, vbTab)
            Dim str置換データ As String = ""

            If Parts.Length < 8 Then
                Return False
            End If

            Dim strA004 As String = Parts(3)
            Dim strKeyword As String = LCase(StrConv(Parts(4), VbStrConv.Wide))
            skData.skReplace(strKeyword, "，", " ")


            ' 名称 and 規格 pass through 名称_規格標準化, so later lookups compare normalized text rather
            ' than the raw fields.
            str置換データ = "A004=" & strA004
            str置換データ &= ";名称=" & 名称_規格標準化(Parts(4))
            str置換データ &= ";規格=" & 名称_規格標準化(Parts(5))
            str置換データ &= ";単位=" & Parts(6)
            ' The keyword field is widened to full-width and then lower-cased, so full-width
            ' letters also become lower case; full-width commas are then turned into spaces.
            Parts(7) = LCase(StrConv(Parts(7), VbStrConv.Wide))
            str置換データ &= ";キーワード=" & skData.skReplace(Parts(7), "，", " ")
            ' The key is the A004 field plus the current entry count, so records with the same
            ' A004 still get separate entries. For example, with 2 entries already present, A004
            ' "X1" becomes key "X1_2". The ContainsKey test only skips the add if that exact key
            ' already exists.
            If Not gdic土木マスター置換用リスト.ContainsKey(Parts(3) & "_" & gdic土木マスター置換用リスト.Count) Then
                gdic土木マスター置換用リスト.Add(Parts(3) & "_" & gdic土木マスター置換用リスト.Count, str置換データ)
            End If




            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Loads 施工パッケージ明細.csv from the executing assembly's folder into the given dictionary, keyed by
    ''' the first column (KRZ_code). Because the dictionary is a reference type, the caller sees the
    ''' added entries even though it is passed ByVal.
    ''' </summary>
    Public Function Yomikomi_SekoPKijyun(ByVal gdic施工P基準データリスト As Dictionary(Of String, String)) As Boolean
        Try

            Dim objSkF As SkClasses.Common.SkFile.SkFile = New SkClasses.Common.SkFile.SkFile
            ' Header names for columns 0 to 20. Each CSV line must have at least 21
            ' comma-separated fields; otherwise indexing throws, the method returns False, and
            ' rows already added stay in the dictionary.
            Dim KomokuLetter As String = "KRZ_code" & vbTab & "区分１" & vbTab & "区分２" & vbTab & "KRZ_name1" & vbTab & "キーワード" & vbTab & "KRZ_tani" & vbTab & "A004" & vbTab & "A006" & vbTab & "A007" & vbTab & "A008" & vbTab & "A011" & vbTab & "A012" & vbTab & "A014" & vbTab & "一覧" & vbTab & "一覧名称" & vbTab & "KRZ_itiran" & vbTab & "備考" & vbTab & "B_code" & vbTab & "換算有無" & vbTab & "注意" & vbTab & "メモ"
            Dim Parts() As String = Split(KomokuLetter, vbTab)
            Dim contents As String = ""
            objSkF.Textfile_Input(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), "施工パッケージ明細.csv"), contents)
            Dim R() As String = Split(contents, vbCrLf)
            For Each line As String In R
                ' Reading stops at the first blank line rather than skipping it, so rows after a
                ' blank line are never loaded.
                If Trim(line) = "" Then Exit For
                Dim Rget() As String = Split(line, ",")
                Dim str置換データ As String = ""
                str置換データ = "KRZ_code=" & Rget(0)
                For intj = 1 To Parts.Count - 1
                    ' Only the A011 and A012 columns are normalized with 名称_規格標準化; every other
                    ' column is stored as read.
                    If "A011 A012".Contains(Parts(intj)) = True Then Rget(intj) = 名称_規格標準化(Rget(intj))
                    str置換データ &= ";" & Parts(intj) & "=" & Rget(intj)
                Next
                ' Add throws on a repeated KRZ_code, which ends loading and returns False.
                gdic施工P基準データリスト.Add(Rget(0), str置換データ)
            Next
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Entry point for the estimate comparison. It returns True (no check) when H2 mode is off or
    ''' when the current 単価表コード is listed as excluded. Otherwise it uses the method for the ordering
    ''' party, and returns True for any party without one.
    ''' </summary>
    Public Function 発注図書明細との比較_積上(ByVal Dic積上明細_CT As Dictionary(Of String, String),
                                      ByVal Dic積上明細_発注者 As Dictionary(Of String, Object),
                                      ByRef str未対応コード As String, blnリストチェックF As Boolean, Dic設定 As Dictionary(Of String, Object)) As Boolean
        Try
            If gblnH2Mode = False Then Return True


            With New SkClasses.Common.Dictionary
                ' The exclusion list is "|"-separated parameter-center data. For each entry, the
                ' "コード" attribute valid for 歩掛年月 is read and compared with the current 単価表コード.
                Dim str条件設定チェック対象外指定機能 As String = .valueGet2(Dic設定, "dicパラメータセンタ設定[,]自動計上設定[,]条件設定チェック対象外指定機能", "")
                Dim str属性名配列() As String = skData.ParameterCenter属性名配列(str条件設定チェック対象外指定機能)
                For Each strデータ As String In Split(str条件設定チェック対象外指定機能, "|")
                    Dim str単価表コード As String = skData.ParameterCenter値取出(.ValueGet(Dic設定, "歩掛年月", ""), strデータ, str属性名配列, "コード")
                    If Not String.IsNullOrWhiteSpace(str単価表コード) AndAlso str単価表コード = .ValueGet(Dic設定, "単価表コード", "") Then
                        Return True
                    End If
                Next
            End With

            If gstr条件_発注者 = "神奈川県" Then
                Return 発注図書明細との比較_積上_神奈川県(Dic積上明細_CT, Dic積上明細_発注者, str未対応コード, blnリストチェックF, Dic設定)

            ElseIf gstr条件_発注者 = "広島県" Then
                Return 発注図書明細との比較_積上_広島県(Dic積上明細_CT, Dic積上明細_発注者, str未対応コード, blnリストチェックF, Dic設定)

            ElseIf gstr条件_発注者 = "大阪府" Then
                Return 発注図書明細との比較_積上_大阪府(Dic積上明細_CT, Dic積上明細_発注者, str未対応コード, blnリストチェックF, Dic設定)

            ElseIf gstr条件_発注者 = "枚方市" Then
                Return 発注図書明細との比較_積上_枚方市(Dic積上明細_CT, Dic積上明細_発注者, str未対応コード, blnリストチェックF, Dic設定)
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Comparison for 神奈川県 in three passes, run only after the detail counts agree. First, each
    ''' system row is checked against the orderer rows. Next, orderer rows are checked against the
    ''' system rows. Last, machine specifications are compared position by position. Each failure
    ''' appends an entry to str未対応コード, with entries separated by "[,]".
    ''' </summary>
    Public Function 発注図書明細との比較_積上_神奈川県(ByVal Dic積上明細_CT As Dictionary(Of String, String),
                                      ByVal Dic積上明細_発注者 As Dictionary(Of String, Object),
                                      ByRef str未対応コード As String, blnリストチェックF As Boolean, Dic設定 As Dictionary(Of String, Object)) As Boolean
        Try
            Dim objSkY As New H2Classes.ViewModel.ViewModel_Kensaku
            Dim obj As New SkClasses.Common.Dictionary
            Dim blnOne As Boolean = False
            If Dic積上明細_発注者.Count = 0 Then Return True
            Dim intCT_CntYo As Integer = 0
            ' When the counts differ, system rows whose CT_C011 is numeric zero are not counted.
            ' For example, 5 system rows with one CT_C011 of "0" against 4 orderer rows gives 4 =
            ' 4, so the passes run. The mismatch message still reports the full system count.
            If Dic積上明細_CT.Count = Dic積上明細_発注者.Count Then
                intCT_CntYo = Dic積上明細_CT.Count
            Else
                '数量0を差し引く
                For Each kvp In Dic積上明細_CT
                    If IsNumeric(skData.PrmGet(kvp.Value, "CT_C011")) = False OrElse CDec(skData.PrmGet(kvp.Value, "CT_C011")) <> 0 Then
                        intCT_CntYo += 1
                    End If
                Next
            End If
            If intCT_CntYo <> Dic積上明細_発注者.Count Then
                str未対応コード = "明細数が相違 発注図書=" & CStr(Dic積上明細_発注者.Count) & "システム作成=" & CStr(Dic積上明細_CT.Count)
            Else
                For Each kvp In Dic積上明細_CT
                    blnOne = False
                    Dim strCT_A001 As String = skData.PrmGet(kvp.Value, "CT_A001")
                    Dim strCT_A004 As String = skData.PrmGet(kvp.Value, "CT_A004")
                    strCT_A004 = skData.skReplace(strCT_A004, " ", "")
                    strCT_A004 = skData.skReplace(strCT_A004, "　", "")
                    strCT_A004 = StrConv(StrConv(strCT_A004, VbStrConv.Uppercase), VbStrConv.Narrow)
                    Dim strCT_A011 As String = skData.PrmGet(kvp.Value, "CT_A011")
                    Dim strCT_C011 As String = skData.PrmGet(kvp.Value, "CT_C011")
                    Dim dbl査定数量_酒 As Decimal = 0
                    ' Rows whose A001 starts with "J" or "D08J0000", or contains "-M", are skipped
                    ' in this first pass.
                    If strCT_A001.StartsWith("J") = False AndAlso strCT_A001.Contains("-M") = False AndAlso strCT_A001.StartsWith("D08J0000") = False Then   ''2021/8/31追記 ''D08J0000 は材　はやめてC010比較にする
                        If IsNumeric(skData.PrmGet(kvp.Value, "CT_C010")) Then
                            dbl査定数量_酒 = CDec(skData.PrmGet(kvp.Value, "CT_C010"))
                        End If
                        For Each kvp発注 In Dic積上明細_発注者
                            Dim str発注数量 As Decimal = 0
                            If IsNumeric(obj.ValueGet(kvp発注.Value, "数量", "")) = True Then
                                str発注数量 = CDec(obj.ValueGet(kvp発注.Value, "数量", ""))
                            End If
                            Dim str発注者コード As String = obj.ValueGet(kvp発注.Value, "コード", "")
                            str発注者コード = skData.skReplace(str発注者コード, " ", "")
                            str発注者コード = skData.skReplace(str発注者コード, "　", "")
                            str発注者コード = StrConv(StrConv(str発注者コード, VbStrConv.Uppercase), VbStrConv.Narrow)
                            Dim blnCodeOK As Boolean = False
                            ' Codes are matched in three ways after removing spaces, upper-casing
                            ' and narrowing. An orderer Q-code matches any A004 starting with
                            ' "D097". A Q-code also matches when both codes have at least 10
                            ' characters and characters 5 to 10 are the same. Otherwise the two
                            ' codes must be identical.
                            If str発注者コード.StartsWith("Q") AndAlso strCT_A004.StartsWith("D097") Then
                                blnCodeOK = True
                            End If
                            If str発注者コード.StartsWith("Q") AndAlso str発注者コード.Length >= 10 AndAlso strCT_A004.Length >= 10 AndAlso strCT_A004.Substring(4, 6) = str発注者コード.Substring(4, 6) Then   '2021/8/9暫定   歩掛状況調査報告書用Q検索の場合　D09705→G09705 Q09704その他
                                blnCodeOK = True
                            End If
                            If strCT_A004 = str発注者コード Then
                                blnCodeOK = True
                            End If
                            If blnCodeOK = True Then
                                blnOne = True
                                '数量
                                If IsNumeric(obj.ValueGet(kvp発注.Value, "数量", "")) = False OrElse str発注数量 = 0 Then
                                ElseIf str発注数量 = dbl査定数量_酒 Then
                                    blnOne = True
                                Else
                                    blnOne = False
                                End If
                                ' Only the first orderer row whose code matches is checked. A
                                ' wrong quantity there is not retried against later rows with the
                                ' same code.
                                Exit For
                            End If
                        Next
                        If blnOne = False Then
                            If String.IsNullOrWhiteSpace(str未対応コード) = False Then str未対応コード &= "[,]"
                            str未対応コード &= "A004=" & strCT_A004 & ";strA001=" & strCT_A001
                        End If
                    End If


                Next

                Dim str発注者コードFind不一致 As String = ""
                For Each kvp発注 In Dic積上明細_発注者
                    ' The reverse pass skips orderer codes starting with DK, K, WK, X or ZS,
                    ' tested on the raw code before normalization. DK and K codes are checked by
                    ' the machine-spec pass below instead.
                    If obj.ValueGet(kvp発注.Value, "コード", "").ToString.StartsWith("DK") = False AndAlso
                        obj.ValueGet(kvp発注.Value, "コード", "").ToString.StartsWith("K") = False AndAlso
                        obj.ValueGet(kvp発注.Value, "コード", "").ToString.StartsWith("WK") = False AndAlso
                        obj.ValueGet(kvp発注.Value, "コード", "").ToString.StartsWith("X") = False AndAlso
                                obj.ValueGet(kvp発注.Value, "コード", "").ToString.StartsWith("ZS") = False Then
                        Dim dbl発注数量 As Decimal = 0
                        If IsNumeric(obj.ValueGet(kvp発注.Value, "数量", "")) = True Then
                            dbl発注数量 = CDec(obj.ValueGet(kvp発注.Value, "数量", ""))
                        End If
                        blnOne = False
                        Dim str発注者コード As String = obj.ValueGet(kvp発注.Value, "コード", "")
                        str発注者コード = skData.skReplace(str発注者コード, " ", "")
                        str発注者コード = skData.skReplace(str発注者コード, "　", "")
                        str発注者コード = StrConv(StrConv(str発注者コード, VbStrConv.Uppercase), VbStrConv.Narrow)
                        str発注者コードFind不一致 = str発注者コード
                        For Each kvp In Dic積上明細_CT
                            Dim strCT_A001 As String = skData.PrmGet(kvp.Value, "CT_A001")
                            Dim strCT_A004 As String = skData.PrmGet(kvp.Value, "CT_A004")
                            strCT_A004 = skData.skReplace(strCT_A004, " ", "")
                            strCT_A004 = skData.skReplace(strCT_A004, "　", "")
                            strCT_A004 = StrConv(StrConv(strCT_A004, VbStrConv.Uppercase), VbStrConv.Narrow)
                            Dim strCT_A011 As String = skData.PrmGet(kvp.Value, "CT_A011")
                            Dim dbl査定数量_酒 As Decimal = 0
                            If IsNumeric(skData.PrmGet(kvp.Value, "CT_C010")) Then
                                dbl査定数量_酒 = CDec(skData.PrmGet(kvp.Value, "CT_C010"))
                            End If
                            Dim strCT_C011 As String = skData.PrmGet(kvp.Value, "CT_C011")

                            Dim blnCodeOK As Boolean = False
                            If str発注者コード.StartsWith("Q") AndAlso strCT_A004.StartsWith("D097") Then
                                blnCodeOK = True
                            End If
                            If str発注者コード.StartsWith("Q") AndAlso str発注者コード.Length >= 10 AndAlso strCT_A004.Length >= 10 AndAlso strCT_A004.Substring(4, 6) = str発注者コード.Substring(4, 6) Then   '2021/8/9暫定   歩掛状況調査報告書用Q検索の場合　D09705→G09705 Q09704その他
                                blnCodeOK = True
                            End If
                            If strCT_A004 = str発注者コード Then
                                blnCodeOK = True
                            End If
                            If blnCodeOK = True Then
                                blnOne = True
                                '数量
                                If IsNumeric(obj.ValueGet(kvp発注.Value, "数量", "")) = False OrElse dbl発注数量 = 0 Then
                                ElseIf dbl発注数量 = dbl査定数量_酒 Then
                                    blnOne = True
                                Else
                                    blnOne = False
                                End If
                                Exit For
                            End If
                        Next
                        If blnOne = False Then
                            If String.IsNullOrWhiteSpace(str未対応コード) = False Then str未対応コード &= "[,]"
                            ' Unmatched orderer rows are recorded under their normalized code.
                            str未対応コード &= "発注者コード不一致=" & str発注者コードFind不一致
                        End If
                    End If
                Next

                ' Orderer and system rows are paired by position in enumeration order, so the i-th
                ' orderer row is compared with the i-th system row.
                For intY As Integer = 0 To Dic積上明細_発注者.Count - 1
                    Dim kvp発注 As Dictionary(Of String, Object) = Dic積上明細_発注者.Values(intY)
                    Dim kvpCT As String = Dic積上明細_CT.Values(intY)
                    If obj.ValueGet(kvp発注, "コード", "").ToString.StartsWith("DK") OrElse obj.ValueGet(kvp発注, "コード", "").ToString.StartsWith("K") Then
                        ' Both sides are built as "名称 規格", then narrowed and lower-cased, so a
                        ' full-width "Ｔ" becomes "t" before the tonnage scan.
                        Dim str発注名規 As String = StrConv(StrConv(kvp発注("名称") & " " & kvp発注("規格"), VbStrConv.Narrow), VbStrConv.Lowercase)
                        Dim strCT_A011 As String = skData.PrmGet(kvpCT, "CT_A011")
                        Dim strCT_A012 As String = skData.PrmGet(kvpCT, "CT_A012")
                        Dim strCT_名規 As String = StrConv(StrConv(strCT_A011 & " " & strCT_A012, VbStrConv.Narrow), VbStrConv.Lowercase)
                        Dim strticks_発注(0) As String
                        Dim strticks_CT(0) As String
                        Dim strticks As String = ""
                        ' Finds the first "t" immediately followed by digits or dots in the system
                        ' text and keeps that run. For example, "xx t25 yy" gives "t25", and the
                        ' scan stops at the space. A "t" followed by no digit is discarded and the
                        ' scan goes on.
                        For j = 0 To strCT_名規.Length - 1
                            If strCT_名規.Substring(j, 1) = "t" Then
                                strticks = "t"
                            ElseIf strticks.StartsWith("t") Then
                                If IsNumeric(strCT_名規.Substring(j, 1)) OrElse strCT_名規.Substring(j, 1) = "." Then
                                    strticks &= strCT_名規.Substring(j, 1)
                                Else
                                    If strticks.Length = 1 Then
                                        strticks = ""
                                    Else
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                        If strticks.Length > 1 Then
                            ' The "t" value is removed from the system text before numbers are
                            ' extracted, so it does not enter the numeric comparison.
                            strCT_名規 = skData.skReplace(strCT_名規, strticks, "")
                        End If
                        objSkY.GetHacyuJyokenValue_数値取り出し_施工P条件(str発注名規, strticks_発注)
                        objSkY.GetHacyuJyokenValue_数値取り出し_施工P条件(strCT_名規, strticks_CT)
                        If objSkY.GetHacyuJyokenValue_数値比較_sub(strticks_発注, strticks_CT) = False Then
                            If String.IsNullOrWhiteSpace(str未対応コード) = False Then str未対応コード &= "[,]"
                            str未対応コード &= "機械規格不一致=" & skData.PrmGet(kvpCT, "CT_A001")
                        End If
                    End If
                Next
            End If

            Dim FVI As System.Diagnostics.FileVersionInfo
            FVI = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location)
            ' The result depends only on str未対応コード being empty. Because the string is ByRef and
            ' only appended to, text passed in by the caller also makes this return False.
            If String.IsNullOrWhiteSpace(str未対応コード) = True Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Comparison for 広島県. It returns True unless an exception occurs.
    ''' </summary>
    Public Function 発注図書明細との比較_積上_広島県(ByVal Dic積上明細_CT As Dictionary(Of String, String),
                                      ByVal Dic積上明細_発注者 As Dictionary(Of String, Object),
                                      ByRef str未対応コード As String, blnリストチェックF As Boolean, Dic設定 As Dictionary(Of String, Object)) As Boolean
        Try

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Comparison for 大阪府, based only on quantities. Each orderer row with a numeric 数量 must find a
    ''' system row whose CT_C010 is numerically equal; orderer rows without a numeric quantity are
    ''' ignored.
    ''' </summary>
    Public Function 発注図書明細との比較_積上_大阪府(ByVal Dic積上明細_CT As Dictionary(Of String, String),
                                      ByVal Dic積上明細_発注者 As Dictionary(Of String, Object),
                                      ByRef str未対応コード As String, blnリストチェックF As Boolean, Dic設定 As Dictionary(Of String, Object)) As Boolean
        Try
            Dim obj As New SkClasses.Common.Dictionary
            Dim tmpDic積上明細_CT As New Dictionary(Of String, String)
            Dim tmpDic積上明細_発注者 As New Dictionary(Of String, Object)
            obj.dicCopy(tmpDic積上明細_CT, Dic積上明細_CT)
            obj.dicCopy(tmpDic積上明細_発注者, Dic積上明細_発注者)


            For Each kvp In Dic積上明細_発注者
                If TypeOf (kvp.Value) Is Dictionary(Of String, Object) AndAlso IsNumeric(obj.ValueGet(kvp.Value, "数量", "")) Then
                    Dim strCT_Key As String = ""
                    ' Takes the first system row with an equal quantity, whatever its code.
                    For Each kvpCT In tmpDic積上明細_CT
                        If IsNumeric(skData.PrmGet(kvpCT.Value, "CT_C010")) AndAlso CDec(obj.ValueGet(kvp.Value, "数量", "")) = CDec(skData.PrmGet(kvpCT.Value, "CT_C010")) Then
                            strCT_Key = kvpCT.Key
                            Exit For
                        End If
                    Next
                    If String.IsNullOrWhiteSpace(strCT_Key) = False Then
                        ' A matched row is removed from tmpDic積上明細_CT, so each system row can
                        ' satisfy at most one orderer row. For example, orderer quantities 10 and
                        ' 10 against system quantities 10 and 5: the second 10 finds no row and
                        ' the check fails.
                        tmpDic積上明細_CT.Remove(strCT_Key)
                    Else
                        Dim str項目 As String = "数量"
                        ' Unlike the 神奈川県 check, this assigns rather than appends, and the method
                        ' returns at the first orderer row that has no match.
                        str未対応コード = "明細の" & str項目 & "が不正な可能性があります。発注図書の明細にある" & str項目 & "がシステムで作成した明細に見つかりません。　名称=" & obj.ValueGet(kvp.Value, "名称", "") & "　規格=" & obj.ValueGet(kvp.Value, "規格", "") & "　単位=" & obj.ValueGet(kvp.Value, "単位", "") & "　数量=" & obj.ValueGet(kvp.Value, "数量", "")
                        Return False
                    End If
                End If
            Next
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function


End Class
