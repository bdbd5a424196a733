' Adjusts the mark in the first character of each row's Disp (★, ● or a full-width space) and the
' ID used as a sort key, according to the ordering party held in gstr条件_発注者. A first pass for
' concrete specification titles clears stars for 横浜市 and 川崎市, based on W/C wording and repeated
' bracket values, and it runs whatever gblnH2Mode is. When H2 mode is on and dic設定 holds a
' non-empty DicPdf明細一覧, rows are compared with the order-document detail entries by one of three
' branches chosen by party. Each branch ends with an ID sort, so rows given negative IDs move to
' the top. The list is passed ByRef, so each reassignment reaches the caller as well as the
' returned value.
Imports SkClasses
Imports H2.Kiniri
Imports H2Classes.Model
Imports H2Classes.ViewModel

Imports H2.Tankahyo.H2_Model_From_H2_Kihon_Header_Model

Partial Public Class H2_ViewModelClass

    ''' <summary>
    ''' Returns the re-marked list. Throughout, Substring(1) removes the mark column before a new
    ''' mark is put in front. ID -2 and -1 mark rows that should sort first, 0 marks a plain row,
    ''' and 1, 2, 3... is a renumbering. In H2 mode dic設定 must contain 歩掛年月 and パラメータセンタ設定_優先順,
    ''' because they are read with the indexer. The method may write dic星消去_発注図書明細チェック and
    ''' 発注図書の明細表示機能使用フラグ back into dic設定.
    ''' </summary>
    Public Function 発注図者の要件によるリスト星変更(ByRef lst As List(Of ListClass),
                                      dic設定 As Dictionary(Of String, Object),
                                      strRecタイトル As String,
                                      str選択条件 As String) As List(Of ListClass)
        ' Any exception in the body is logged and rethrown by the Catch at the end. This includes
        ' index errors from bracket text that has no closing bracket.
        Try
            ' The ordering party is read from a shared global, not from dic設定, and it chooses
            ' every branch below.
            Dim strHatyuJoken = gstr条件_発注者
            ' Only the コンク test uses the widened title, so a half-width katakana title still
            ' matches it. 規格 is tested on the raw title.
            If StrConv(strRecタイトル, VbStrConv.Wide).Contains("コンク") AndAlso strRecタイトル.Contains("規格") Then
                For Each ListC As ListClass In lst
                    If (ListC.Disp.Length <= 1) OrElse (ListC.Disp.StartsWith("★")) Then
                        ' Disp is widened and then uppercased, so w/c, W/C and Ｗ／Ｃ all match the
                        ' full-width pattern.
                        If StrConv(StrConv(ListC.Disp, VbStrConv.Wide), VbStrConv.Uppercase).Contains("Ｗ／Ｃ") Then
                            ' For 横浜市, a starred W/C row that says 無 or なし loses its star and gets
                            ' ID 0.
                            If ListC.Disp.Contains("無") OrElse ListC.Disp.Contains("なし") Then
                                If strHatyuJoken = "横浜市" Then
                                    ListC.Disp = "　" & ListC.Disp.Substring(1)
                                    ListC.ID = 0
                                End If
                            End If
                            ' For 川崎市 the test is the reverse: a starred W/C row without 無 or なし
                            ' loses its star.
                            If Not (ListC.Disp.Contains("無") OrElse ListC.Disp.Contains("なし")) Then
                                If strHatyuJoken = "川崎市" Then
                                    ListC.Disp = "　" & ListC.Disp.Substring(1)
                                    ListC.ID = 0
                                End If
                            End If
                        End If
                    End If
                Next
                ' Among starred rows, the number inside the first [ ] is compared with the first
                ' numeric bracket value found. A later row with an equal value loses its star.
                ' Example: ★A[0.55], ★B[0.550] and ★C[0.60] leave A and C starred and clear B.
                ' CDec makes 0.55 equal to 0.550, and str前値 stays 0.55 once it has been set.
                If strHatyuJoken = "横浜市" OrElse strHatyuJoken = "川崎市" Then
                    Dim str前値 As String = ""
                    For Each ListC As ListClass In lst
                        If ListC.Disp.IndexOf("[") >= 0 AndAlso ListC.Disp.IndexOf("[") >= 0 Then
                            If String.IsNullOrWhiteSpace(ListC.Disp) OrElse ListC.Disp.StartsWith("★") Then
                                Dim str値 As String = ListC.Disp.Substring(ListC.Disp.IndexOf("[") + 1)
                                ' If there is no ']' after the '[', IndexOf returns -1 and
                                ' Substring throws, which ends the whole method through the Catch.
                                str値 = str値.Substring(0, str値.IndexOf("]"))
                                If IsNumeric(str値) AndAlso Not IsNumeric(str前値) Then
                                    str前値 = str値
                                ElseIf IsNumeric(str値) AndAlso IsNumeric(str前値) Then
                                    If CDec(str値) = CDec(str前値) Then
                                        ListC.Disp = "　" & ListC.Disp.Substring(1)
                                        ListC.ID = 0
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            End If

            ' Outside H2 mode, only the concrete adjustments above are applied.
            If gblnH2Mode = False Then
                Return lst
            End If

            ' cls provides the code search and its own settings dictionary. clsHJ provides the
            ' name matching used by the 大阪府/枚方市 and 世羅町 branches.
            Dim cls = New Kiniri_ViewModel

            Dim skClass As New SkClasses.Common.Dictionary
            Dim clsHJ = New H2_SP_JyokenJIdo

            ' 歩掛年月 is copied into cls.dic設定 before any code search runs.
            skClass.ValueSet(cls.dic設定, "歩掛年月", dic設定("歩掛年月"))
            Dim dicPdfMeisaiIchiran As Dictionary(Of String, Object)
            ' Without a non-empty DicPdf明細一覧 dictionary there are no detail entries to match
            ' against, so only the first pass has touched the list.
            If TypeOf skClass.ValueGet(dic設定, "DicPdf明細一覧", "") Is Dictionary(Of String, Object) AndAlso
                CType(skClass.ValueGet(dic設定, "DicPdf明細一覧", ""), Dictionary(Of String, Object)).Count > 0 Then
                dicPdfMeisaiIchiran = dic設定("DicPdf明細一覧")
            Else
                Return lst
            End If

            ' If the first row's Name contains H0, processing also stops here. An empty list skips
            ' this test and carries on.
            If lst.Count > 0 AndAlso lst(0).Name.Contains("H0") Then
                Return lst
            End If

            Dim dicParamセンタ設定_優先順 As New Dictionary(Of String, Object)
            ' The priority settings for コード検索 are deserialized from a string setting.
            ' Concatenating with "" turns a Nothing value into an empty string.
            skClass.dicserializeReverce(0, dicParamセンタ設定_優先順, "" & dic設定("パラメータセンタ設定_優先順"))

            ' 広島県/神奈川県: a row with ID below 99 is starred when the code of any detail entry, after
            ' normalization, equals the row's class name. A starred row that matches no entry
            ' loses its star.
            If strHatyuJoken = "広島県" OrElse strHatyuJoken = "神奈川県" Then
                For Each isori As ListClass In lst
                    If isori.ID < 99 Then
                        Dim 一致するコード検索対象があった = False
                        For Each item As KeyValuePair(Of String, Object) In dicPdfMeisaiIchiran
                            ' Only dictionary entries with more than two keys are treated as
                            ' detail records.
                            If TypeOf item.Value Is Dictionary(Of String, Object) AndAlso
                               item.Value.Count > 2 Then
                                Dim dicMeisaiIchiran = item.Value
                                Dim strコード = CType(skClass.ValueGet(dicMeisaiIchiran, "コード", ""), Object)

                                ' The code is replaced by A001 only when the search returns
                                ' exactly one record. With zero or several hits, the raw code is
                                ' compared instead.
                                Dim kcm = cls.コード検索(strコード, dicParamセンタ設定_優先順, True)
                                If kcm.Count = 1 Then
                                    strコード = kcm(0).A001
                                End If

                                Dim listクラス名 As String = isori.Name
                                ' T010 and T055 rows are compared by the A001 field of their
                                ' tab-separated record in gdicT010, not by their own Name.
                                If String.IsNullOrWhiteSpace(isori.Name) = False AndAlso
                                   (isori.Name.StartsWith("T010") OrElse
                                     isori.Name.StartsWith("T055")) Then
                                    listクラス名 = skData.PrmGet(skClass.ValueGet(gdicT010, isori.Name, ""), "A001", vbTab)

                                End If
                                If strコード = listクラス名 Then
                                    ' A row already marked ★ or ● keeps its mark and its ID. Only
                                    ' a non-empty, unmarked row receives ★ and ID -1.
                                    If isori.Disp.Length > 0 AndAlso
                                        isori.Disp.StartsWith("★") = False AndAlso
                                        isori.Disp.StartsWith("●") = False Then
                                        isori.Disp = "★" & isori.Disp.Trim
                                        isori.ID = -1
                                    End If
                                    一致するコード検索対象があった = True
                                    ' The first matching entry ends the search for this row, and
                                    ' the row counts as matched even if its mark was left
                                    ' unchanged.
                                    Exit For
                                End If
                            End If
                        Next
                        If 一致するコード検索対象があった = False AndAlso isori.Disp.StartsWith("★") Then
                            ' An unmatched starred row gets a blank mark and ID 0. Its Name is
                            ' added to the dic星消去_発注図書明細チェック dictionary, which is stored back into
                            ' dic設定.
                            isori.Disp = "　" & isori.Disp.Substring(1)
                            isori.ID = 0
                            Dim dic登録 As New Dictionary(Of String, String)
                            dic登録 = skClass.ValueGet(dic設定, "dic星消去_発注図書明細チェック", dic登録)

                            skClass.ValueSet(dic登録, isori.Name, "")
                            skClass.ValueSet(dic設定, "dic星消去_発注図書明細チェック", dic登録)
                            ' A detail-check flag set to 使用する_明細チェック is lowered to 使用する once any
                            ' star is removed.
                            If dic設定("発注図書の明細表示機能使用フラグ") = "使用する_明細チェック" Then
                                dic設定("発注図書の明細表示機能使用フラグ") = "使用する"
                            End If
                        End If
                    End If
                Next

                ' Enumerable.OrderBy is stable. Rows with ID -1 move ahead of the rest, and rows
                ' that share an ID keep their order.
                lst = lst.OrderBy(Function(A) A.ID).ToList()

            ElseIf strHatyuJoken = "大阪府" OrElse strHatyuJoken = "枚方市" Then
                ' 大阪府/枚方市: each detail row is matched by name against the list through clsHJ. When
                ' ● rows (names adopted by the ordering party) are present, the list is narrowed
                ' to the kept rows instead of being reordered.
                If dicPdfMeisaiIchiran.Count > 0 Then
                    Dim viewModelKensaku As New ViewModel_Kensaku

                    ' lst検索に渡す holds copies of the rows with ★ blanked and any [ ] suffix removed,
                    ' so the matcher sees plain item text.
                    Dim lst検索に渡す = New List(Of ListClass)
                    Dim blnコード検索フラグ = False
                    Dim bln追加フラグ = False
                    Dim strZKRS種別 As String = Nothing
                    Dim lst発注者の採用する品名 As New List(Of ListClass)
                    lst発注者の採用する品名.Clear()
                    Dim lstコード検索対象名称 As New List(Of KensakuTaisyoMeisai_Model)
                    lstコード検索対象名称.Clear()
                    Dim lst検索 As New List(Of KensakuTaisyoMeisai_Model)
                    lst検索.Clear()
                    Dim strコード = ""
                    Dim list_ListClassName As String = Nothing

                    ' For a title such as K1_xxx, the underscore is at index 2 and the first
                    ' letter is one of Z, K, R or S, so strZKRS種別 becomes K1. Any other title
                    ' leaves it Nothing, and no SP区分 filter applies.
                    If strRecタイトル.IndexOf("_") = 2 AndAlso
                        ("ZKRS").Contains(strRecタイトル.Substring(0, 1)) Then
                        strZKRS種別 = strRecタイトル.Substring(0, 2)
                    End If
                    For Each isori As ListClass In lst
                        Dim ListC = New ListClass
                        ListC.Disp = skData.skReplace(isori.Disp, "★", "　")
                        ListC.Name = isori.Name
                        If ListC.Disp.IndexOf("[") > -1 Then
                            ListC.Disp = ListC.Disp.Substring(0, ListC.Disp.IndexOf("["))
                        End If

                        ' Each ● row switches on bln追加フラグ and becomes a code-search candidate. Its
                        ' M900 carries the row's Name as ListClassName, so a hit can be traced
                        ' back to that row.
                        If isori.Disp.StartsWith("●") Then
                            bln追加フラグ = True
                            lst発注者の採用する品名.Add(ListC)

                            Dim kt = New KensakuTaisyoMeisai_Model
                            kt.名称 = StrConv(isori.Disp, VbStrConv.Narrow)
                            kt.M900 = $";ListClassName={isori.Name};"
                            lstコード検索対象名称.Add(kt)
                        End If
                        lst検索に渡す.Add(ListC)
                    Next

                    ' The code is taken from the first [,]-separated part of str選択条件. If there is
                    ' non-blank text after [_], that text is used; otherwise the whole part is
                    ' used. Example: ABC[_]1234[,]X gives 1234, and ABC[,]X gives ABC.
                    If String.IsNullOrWhiteSpace(str選択条件) = False AndAlso lstコード検索対象名称.Count > 0 Then
                        Dim strSplit = Split(Split(str選択条件, "[,]")(0), "[_]")
                        If strSplit.Length > 1 AndAlso
                            String.IsNullOrWhiteSpace(strSplit(1)) = False Then
                            strコード = strSplit(1)
                        Else
                            strコード = strSplit(0)
                        End If

                        Dim kenMeisai As List(Of KensakuTaisyoMeisai_Model) = 登録単価チェック(strコード, dic設定, lstコード検索対象名称)

                        ' list_ListClassName is set only when the registered-price check returns
                        ' exactly one hit. It then names the ● row that the selected code resolves
                        ' to.
                        If kenMeisai.Count = 1 Then
                            list_ListClassName = skData.PrmGet(kenMeisai(0).M900, "ListClassName")
                        End If
                    End If

                    ' Each detail entry is flattened into rows. If the entry has a 明細一覧
                    ' sub-dictionary, each child becomes one row under keys 0, 1, 2 and so on.
                    ' Otherwise the entry itself is the single row under key 0.
                    For Each item As KeyValuePair(Of String, Object) In dicPdfMeisaiIchiran
                        If TypeOf item.Value Is Dictionary(Of String, Object) AndAlso
                           item.Value.Count > 2 Then
                            Dim dicMeisaiIchiran = item.Value
                            Dim dic明細一覧 As New Dictionary(Of String, Object)
                            ' Assigning Nothing to an Integer gives 0, so numbering starts at 0.
                            Dim i通番 As Integer = Nothing
                            If dicMeisaiIchiran.ContainsKey("明細一覧") Then
                                For Each item明細一覧 In CType(dicMeisaiIchiran("明細一覧"), Dictionary(Of String, Object))
                                    Dim dic明細一覧_sub As Dictionary(Of String, Object) = item明細一覧.Value
                                    dic明細一覧.Add(i通番.ToString, dic明細一覧_sub)
                                    i通番 += 1
                                Next
                            Else
                                dic明細一覧.Add(i通番.ToString, dicMeisaiIchiran)
                            End If
                            For Each item明細一覧 In dic明細一覧
                                Dim dic明細一覧_sub As Dictionary(Of String, Object) = item明細一覧.Value

                                ' A row passes when no ZKRS type was derived or when it has no
                                ' SP区分 or a blank one. Only a present SP区分 that differs from the
                                ' type skips the row.
                                If String.IsNullOrEmpty(strZKRS種別) OrElse
                                    dic明細一覧_sub.ContainsKey("SP区分") = False OrElse
                                    String.IsNullOrWhiteSpace(dic明細一覧_sub("SP区分")) Then
                                ElseIf dic明細一覧_sub("SP区分") <> strZKRS種別 Then
                                    Continue For
                                End If
                                Dim kmm = New KensakuTaisyoMeisai_Model
                                If dic明細一覧_sub.ContainsKey("名称") AndAlso
                                    dic明細一覧_sub.ContainsKey("規格") Then
                                    kmm.名称 = dic明細一覧_sub("名称")
                                    kmm.規格 = dic明細一覧_sub("規格")
                                    ' lst検索 collects every detail row seen so far across all
                                    ' entries. The later registered-price checks search this list.
                                    lst検索.Add(kmm)
                                    Dim str検索 As String = dic明細一覧_sub("名称") & " " & dic明細一覧_sub("規格")
                                    ' Recycled-material names are matched as written. Other names
                                    ' are narrowed to half width. For 大阪府 they are also lowercased
                                    ' and 4t車 is removed. Then 小型車, 昼 and 夜 are stripped so that
                                    ' vehicle-size and day/night variants compare as equal.
                                    If str検索.Contains("再生粒度調整") = False AndAlso
                                        str検索.Contains("再生砕石") = False AndAlso
                                        str検索.Contains("再生砂") = False Then
                                        If strHatyuJoken = "枚方市" Then
                                            str検索 = StrConv(str検索, VbStrConv.Narrow)
                                        Else
                                            str検索 = skData.skReplace(StrConv(str検索, VbStrConv.Narrow).ToLower, "4t車", "")
                                        End If
                                        str検索 = skData.skReplace(str検索, "小型車", "")
                                        str検索 = skData.skReplace(str検索, "昼", "")
                                        str検索 = skData.skReplace(str検索, "夜", "")
                                    End If

                                    Dim get品名 As String = str検索
                                    Dim get規格 As String = str検索
                                    Dim getSP区分 = ""

                                    ' For 枚方市 concrete-spec titles, this one spec is rewritten
                                    ' into the form name(type):grade before matching.
                                    If StrConv(strRecタイトル, VbStrConv.Wide).Contains("コンクリート規格") AndAlso
                                        strHatyuJoken = "枚方市" Then
                                        If str検索 = "生ｺﾝｸﾘｰﾄ 18-8-40(高炉)" Then
                                            str検索 = "生ｺﾝｸﾘｰﾄ(高炉):18-8-40"
                                        End If
                                    End If


                                    Dim isoriListClass = New ListClass
                                    ' get_uri_name is the Name the matcher returns. The comparison
                                    ' below only runs if isoriListClass is not Nothing after the
                                    ' call, and it uses isoriListClass.Disp past its first
                                    ' character.
                                    Dim get_uri_name = clsHJ.GetHacyuJyokenValue_sub_判定("", dic設定("条件_発注者"),
                                                                                       lst検索に渡す, getSP区分, str検索, get品名, get規格,
                                                                                       isoriListClass)
                                    If IsNothing(isoriListClass) = False Then
                                        Dim i通番_採用品名 As Integer = 1
                                        ' Changes are made through lstListClass, while lst元表示
                                        ' keeps each row's original Disp and ID so the pass can be
                                        ' undone.
                                        Dim lstListClass As List(Of ListClass) = lst.ToList
                                        Dim lst元表示 = lstListClass.Select(Function(A) Tuple.Create(A.Disp, A.ID)).ToList
                                        Dim i_採用一致数 As Integer = 0
                                        Dim lst発注者の採用する品名sub As List(Of ListClass) = Nothing
                                        If bln追加フラグ = True Then
                                            lst発注者の採用する品名sub = New List(Of ListClass)
                                            lst発注者の採用する品名sub.Clear()
                                        End If

                                        For Each get_lst As ListClass In lstListClass
                                            Dim get項目 As String = get_lst.Disp
                                            ' LastIndexOf must be greater than 0, so a '[' in the
                                            ' very first position is not cut off.
                                            If get_lst.Disp.LastIndexOf("[") > 0 Then
                                                get項目 = get_lst.Disp.Substring(0, get_lst.Disp.LastIndexOf("["))
                                            End If
                                            ' A row matches when it has the returned Name, a
                                            ' non-empty Disp and an ID of 90 or less, and its text
                                            ' after the mark column equals the matcher's text.
                                            If get_lst.Name = get_uri_name AndAlso
                                                get_lst.Disp.Length > 0 AndAlso
                                                get_lst.ID <= 90 AndAlso
                                                get項目.Substring(1) = isoriListClass.Disp.Substring(1) Then
                                                get_lst.Disp = "★" & get_lst.Disp.Substring(1).Trim
                                                ' A matched row goes back to a blank mark, though it
                                                ' keeps ID -1, when the selected code finds exactly
                                                ' one registered price among the collected detail
                                                ' rows.
                                                If String.IsNullOrEmpty(list_ListClassName) = False AndAlso
                                                   lst検索.Count > 0 Then
                                                    Dim listコード検索対象名称 = 登録単価チェック(strコード, dic設定, lst検索)

                                                    If listコード検索対象名称 IsNot Nothing AndAlso listコード検索対象名称.Count = 1 Then
                                                        get_lst.Disp = "　" & get_lst.Disp.Substring(1).Trim
                                                    End If
                                                End If
                                                get_lst.ID = -1
                                                i_採用一致数 += 1
                                                If bln追加フラグ = True Then
                                                    lst発注者の採用する品名sub.Add(get_lst)
                                                End If
                                                blnコード検索フラグ = True
                                            Else
                                                ' In ● mode, other rows with the returned Name
                                                ' become ● with ID -1 and are kept. This applies to
                                                ' ● rows and D0W00001 rows, whether named directly
                                                ' or under T010/T055. Rows starting with [登録] are
                                                ' excluded.
                                                If bln追加フラグ AndAlso
                                                    get_lst.Name = get_uri_name AndAlso
                                                    get_lst.Disp.StartsWith("[登録]") = False Then
                                                    If get_lst.Disp.StartsWith("●") OrElse
                                                        get_lst.Name.StartsWith("D0W00001") OrElse
                                                        ((get_lst.Name.StartsWith("T010") OrElse
                                                        get_lst.Name.StartsWith("T055")) AndAlso
                                                        get_lst.Name.Contains("D0W00001")) Then
                                                        get_lst.Disp = "●" & get_lst.Disp.Substring(1).Trim
                                                        get_lst.ID = -1
                                                        lst発注者の採用する品名sub.Add(get_lst)
                                                        blnコード検索フラグ = True
                                                        Continue For
                                                    End If
                                                End If

                                                ' All remaining rows lose their mark. Those with ID
                                                ' below 90 are renumbered 1, 2, 3... in list order,
                                                ' while rows at 90 or above keep their ID. In ●
                                                ' mode, ● and D0W00001 rows are kept only if their
                                                ' ID is -2, and every other row is kept.
                                                If bln追加フラグ = True Then
                                                    If get_lst.Disp.StartsWith("●") OrElse
                                                        get_lst.Name.StartsWith("D0W00001") OrElse
                                                        ((get_lst.Name.StartsWith("T010") OrElse
                                                        get_lst.Name.StartsWith("T055")) AndAlso
                                                        get_lst.Name.Contains("D0W00001")) Then
                                                        If get_lst.ID = -2 Then
                                                            lst発注者の採用する品名sub.Add(get_lst)
                                                        End If
                                                    Else
                                                        get_lst.Disp = "　" & get_lst.Disp.Substring(1).Trim
                                                        If get_lst.ID < 90 Then
                                                            get_lst.ID = i通番_採用品名
                                                            i通番_採用品名 += 1
                                                        End If
                                                        lst発注者の採用する品名sub.Add(get_lst)
                                                    End If
                                                Else
                                                    get_lst.Disp = "　" & get_lst.Disp.Substring(1).Trim
                                                    If get_lst.ID < 90 Then
                                                        get_lst.ID = i通番_採用品名
                                                        i通番_採用品名 += 1
                                                    End If
                                                End If
                                            End If

                                        Next
                                        ' In ● mode, a non-empty kept list replaces lst, and Exit
                                        ' For leaves the loop over this entry's rows. The next
                                        ' detail entry is then matched against the narrowed list.
                                        If bln追加フラグ AndAlso lst発注者の採用する品名sub.Count > 0 Then
                                            lst = lst発注者の採用する品名sub.ToList
                                            Exit For
                                        End If
                                        ' Outside that early exit, one match keeps the re-marked
                                        ' list. Example: if two rows match, i_採用一致数 is 2 and every
                                        ' row's Disp and ID are restored, so an ambiguous match
                                        ' changes nothing.
                                        If i_採用一致数 = 1 Then
                                            lst = lstListClass.ToList
                                        Else
                                            For i As Integer = 0 To lstListClass.Count - 1
                                                lstListClass(i).Disp = lst元表示(i).Item1
                                                lstListClass(i).ID = lst元表示(i).Item2
                                            Next
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    Next
                    ' When nothing matched, each ● or D0W00001 row is kept only in three cases: it
                    ' is adopted in gdict421 (ID -2), its ID is already -2, or it is the row named
                    ' by the selected code. Other such rows are dropped from the list. Every other
                    ' row is kept, with ★ cleared.
                    If blnコード検索フラグ = False Then
                        Dim lst発注者の採用する品名sub = New List(Of ListClass)
                        lst発注者の採用する品名sub.Clear()
                        Dim dic採用品名 = New Dictionary(Of String, String)
                        dic採用品名.Clear()
                        ' Keys are the A012 field after コード_先頭3バイト削除. If two records give the same
                        ' key, Dictionary.Add throws and the method ends through the Catch.
                        For Each item採用品名基本 As KeyValuePair(Of String, String) In gdict421
                            Dim str管理No = skData.PrmGet(item採用品名基本.Value, "A012", vbTab)
                            Dim コード検索用管理No = コード_先頭3バイト削除(str管理No)
                            dic採用品名.Add(コード検索用管理No, item採用品名基本.Value)
                        Next

                        For Each isori As ListClass In lst
                            Dim get_uri_name As String
                            If isori.Disp.StartsWith("●") OrElse
                               isori.Name.StartsWith("D0W00001") OrElse
                               ((isori.Name.StartsWith("T010") OrElse isori.Name.StartsWith("T055")) AndAlso
                               isori.Name.Contains("D0W00001")) Then
                                ' For T010/T055 rows, the key compared with dic採用品名 is
                                ' コード_先頭3バイト削除 applied to the row's Name.
                                If isori.Name.StartsWith("T010") OrElse isori.Name.StartsWith("T055") Then
                                    get_uri_name = skData.PrmGet(skClass.ValueGet(gdicT010, isori.Name, ""), "A001", vbTab)
                                    get_uri_name = isori.Name.Substring(4)
                                    get_uri_name = コード_先頭3バイト削除(isori.Name)
                                Else
                                    get_uri_name = isori.Name
                                End If

                                If dic採用品名.ContainsKey(get_uri_name) Then
                                    isori.ID = -2

                                    lst発注者の採用する品名sub.Add(isori)
                                Else
                                    If isori.ID = -2 Then
                                        lst発注者の採用する品名sub.Add(isori)
                                    Else
                                        ' The row named by the selected code becomes ● and is
                                        ' kept. Its ID is -1 if the registered-price check finds
                                        ' exactly one hit, otherwise 0.
                                        If String.IsNullOrEmpty(list_ListClassName) = False AndAlso
                                            isori.Name = list_ListClassName AndAlso
                                            lst検索.Count > 0 Then
                                            Dim listコード検索対象名称 = 登録単価チェック(strコード, dic設定, lst検索)

                                            If listコード検索対象名称 IsNot Nothing AndAlso listコード検索対象名称.Count = 1 Then
                                                isori.ID = -1
                                            Else
                                                isori.ID = 0
                                            End If
                                            isori.Disp = "●" & isori.Disp.Substring(1).Trim
                                            lst発注者の採用する品名sub.Add(isori)
                                        End If
                                    End If
                                End If
                            Else
                                If isori.Disp.StartsWith("★") Then
                                    isori.Disp = "　" & isori.Disp.Substring(1).Trim
                                    lst発注者の採用する品名sub.Add(isori)
                                Else
                                    lst発注者の採用する品名sub.Add(isori)
                                End If
                            End If
                        Next
                        lst = lst発注者の採用する品名sub
                    End If

                End If

                ' After sorting, adopted rows (-2) come first, then matched rows (-1), then rows
                ' with ID 0, then the renumbered rows.
                lst = lst.OrderBy(Function(A) A.ID).ToList()
            ElseIf strHatyuJoken = "世羅町" Then
                ' 世羅町 uses the same single-match rule as above, without ● handling, ZKRS filtering
                ' or name normalization. Text up to 】 is also removed from both sides of the
                ' comparison.
                If dicPdfMeisaiIchiran.Count > 0 Then
                    Dim viewModelKensaku As New ViewModel_Kensaku

                    Dim lst検索に渡す = New List(Of ListClass)
                    For Each isori As ListClass In lst
                        Dim ListC = New ListClass
                        ListC.Disp = skData.skReplace(isori.Disp, "★", "　")
                        ListC.Name = isori.Name

                        If ListC.Disp.IndexOf("[") > -1 Then
                            ListC.Disp = ListC.Disp.Substring(0, ListC.Disp.IndexOf("["))
                        End If
                        If ListC.Disp.IndexOf("】") > -1 Then
                            ListC.Disp = ListC.Disp.Substring(ListC.Disp.IndexOf("】") + 1)
                        End If

                        lst検索に渡す.Add(ListC)
                    Next

                    For Each item As KeyValuePair(Of String, Object) In dicPdfMeisaiIchiran
                        ' Here every dictionary entry is used as one detail row, with no key-count
                        ' threshold and no 明細一覧 flattening.
                        If TypeOf item.Value Is Dictionary(Of String, Object) Then
                            Dim dicMeisaiIchiran = item.Value
                            If dicMeisaiIchiran.ContainsKey("名称") AndAlso
                               dicMeisaiIchiran.ContainsKey("規格") Then
                                Dim str検索 As String = dicMeisaiIchiran("名称") & " " & dicMeisaiIchiran("規格")

                                Dim get品名 As String = str検索
                                Dim get規格 As String = str検索
                                Dim getSP区分 = ""


                                Dim isoriListClass = New ListClass
                                Dim get_uri_name = clsHJ.GetHacyuJyokenValue_sub_判定("", dic設定("条件_発注者"),
                                                                                       lst検索に渡す, getSP区分, str検索, get品名, get規格,
                                                                                       isoriListClass)
                                If IsNothing(isoriListClass) = False Then
                                    Dim i通番_採用品名 As Integer = 1
                                    Dim lstListClass As List(Of ListClass) = lst.ToList
                                    Dim lst元表示 = lstListClass.Select(Function(A) Tuple.Create(A.Disp, A.ID)).ToList
                                    Dim i_採用一致数 As Integer = 0
                                    For Each get_lst As ListClass In lstListClass
                                        Dim get項目 As String = get_lst.Disp
                                        If get_lst.Disp.LastIndexOf("[") > 0 Then
                                            get項目 = get_lst.Disp.Substring(0, get_lst.Disp.LastIndexOf("["))
                                        End If
                                        If get項目.IndexOf("】") > -1 Then
                                            get項目 = get項目.Substring(get項目.IndexOf("】") + 1)
                                        End If

                                        If get_lst.Name = get_uri_name AndAlso
                                            get_lst.Disp.Length > 0 AndAlso
                                            get_lst.ID <= 90 AndAlso
                                            get項目.Substring(1) = isoriListClass.Disp.Substring(1) Then
                                            get_lst.Disp = "★" & get_lst.Disp.Substring(1).Trim
                                            get_lst.ID = -1
                                            i_採用一致数 += 1
                                        Else
                                            get_lst.Disp = "　" & get_lst.Disp.Substring(1).Trim
                                            If get_lst.ID < 90 Then
                                                get_lst.ID = i通番_採用品名
                                                i通番_採用品名 += 1
                                            End If
                                        End If
                                    Next
                                    ' With zero or several matches the snapshot is restored. With
                                    ' exactly one match, the re-marked list replaces lst.
                                    If i_採用一致数 = 1 Then
                                        lst = lstListClass.ToList
                                    Else
                                        For i As Integer = 0 To lstListClass.Count - 1
                                            lstListClass(i).Disp = lst元表示(i).Item1
                                            lstListClass(i).ID = lst元表示(i).Item2
                                        Next
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
                ' The sort runs even when no entry matched, so rows come back ordered by their
                ' current IDs.
                lst = lst.OrderBy(Function(A) A.ID).ToList()
            End If

            Return lst
        Catch ex As Exception
            ' Logging is skipped when no file log is attached. The exception is rethrown to the
            ' caller in either case.
            If Me.myFilelog IsNot Nothing Then
                Me.myFilelog.Append(ex.Message, EventLogEntryType.Error)
            End If
            Throw (ex)
        End Try
    End Function
End Class
