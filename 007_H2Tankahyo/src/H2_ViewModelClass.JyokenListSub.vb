' Builds the choice list for one condition row of a unit-price table combo box. Candidate values
' come from one J-column of the condition records. Entries from gdic追加コンボリスト whose tab-separated
' key targets that row are then merged in, and they replace matching candidates with rebuilt keys.
' Keys are "[,]"-separated fields whose first field may carry "×", "[_]", "[絞込" and "[表示" markers.
' get_JyokenList_sub_MakeDisp turns each key into display text and an ordering ID, the two Check
' functions decide when entries marked "[削除]" stay listed, and both list builders may write an
' automatic selection back into the row's Jyoken_Meisai.
Imports H2.Tankahyo.H2_SP_Yobidashi
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF

Partial Public Class H2_ViewModelClass

    ''' <summary>
    ''' コンボボックスの一覧取得
    ''' </summary>
    ''' <param name="intGyo"></param>
    ''' <param name="lstJyoken"></param>
    ''' <param name="lstCombo"></param>
    ''' <returns></returns>
    Public Function get_JyokenList_sub(intGyo As Integer, lstJyoken As List(Of JyokenClass), ByRef lstCombo As List(Of ListClass), lstJyokenMeisai As List(Of Jyoken_Meisai)) As List(Of ListClass)
        ' Declared outside the Try so the Finally block can release it.
        Dim lst_sakujogai As List(Of ListClass) = Nothing
        Try

            ' In H2 mode the IH variant does all the work; it matches supplementary entries
            ' through a lookup table and does not strip [削除] markers.
            If gblnH2Mode = True Then
                Return get_JyokenList_sub_IH(intGyo, lstJyoken, lstCombo, lstJyokenMeisai)
            End If
            Dim cls As New SkStringData

            Dim DIC1 = New Dictionary(Of String, String)
            Dim clsCS As New ViewModel_Jacic

            ' intGyo 0 to 10 selects J1_data to J11_data; any other row number leaves Data empty,
            ' so no candidates are collected and the method returns an emptied list. The first
            ' record carrying a given value wins, so its C_code_branch is the one kept.
            For Each rec In lstJyoken
                Dim Data = ""
                Select Case intGyo
                    Case 0
                        Data = rec.J1_data
                    Case 1
                        Data = rec.J2_data
                    Case 2
                        Data = rec.J3_data
                    Case 3
                        Data = rec.J4_data
                    Case 4
                        Data = rec.J5_data
                    Case 5
                        Data = rec.J6_data
                    Case 6
                        Data = rec.J7_data
                    Case 7
                        Data = rec.J8_data
                    Case 8
                        Data = rec.J9_data
                    Case 9
                        Data = rec.J10_data
                    Case 10
                        Data = rec.J11_data
                End Select
                If String.IsNullOrWhiteSpace(Data) = False Then
                    If DIC1.ContainsKey(Data) = False Then
                        DIC1.Add(Data, rec.C_code_branch)
                    End If
                End If
            Next

            ' Only this path clears lstCombo; otherwise new items are appended to whatever list
            ' the caller passed in.
            If DIC1.Count = 0 Then
                lstCombo.Clear()
                Return lstCombo
            End If

            Dim cls_Hosyu_Jyoken As New ViewModel_Hosyu_Jyoken

            ' Each key is tab-separated: s(1) names the target row as "タイトル" plus a 1-based
            ' number, and s(2) may hold a [絞込 condition. For example, a key whose s(1) is "タイトル3"
            ' applies when intGyo is 2.
            For Each pair In gdic追加コンボリスト
                Dim s() = Split(pair.Key, vbTab)

                If IsNumeric(cls.skReplace(s(1), "タイトル", "")) Then
                    If CInt(cls.skReplace(s(1), "タイトル", "")) = intGyo + 1 Then
                        If s(2).Contains("[絞込") Then
                            ' Starts from the 条件選択番号 list stored on the first record and
                            ' overwrites positions 0 to intGyo-1 with the rows already chosen,
                            ' converted from 0-based 選択番号 to 1-based, so 選択番号 "2" becomes 3. Pairs
                            ' whose condition fails against this list are skipped.
                            Dim strArrNum = Split(cls.PrmGet(lstJyoken(0).Rem2, "条件選択番号"), ",")
                            For i = 0 To intGyo - 1
                                If IsNumeric(lstJyokenMeisai(i).選択番号) Then
                                    strArrNum(i) = CDbl(lstJyokenMeisai(i).選択番号) + 1
                                End If
                            Next
                            If clsCS.Jacic_csv判定式_比較(s(2), "条件選択番号=" & Join(strArrNum, ",")) = False Then
                                Continue For
                            End If
                        End If

                        Dim TekiyoTankaGrp_Data = ""
                        Dim data As String()
                        ' The value holds entries separated by "[;]"; each entry is
                        ' "[,]"-separated fields whose first field may be "group[_]label".
                        data = Split(pair.Value, "[;]")
                        For Each p In data
                            Dim cls_Front As New ViewModel_Kensaku

                            Dim s2() = Split(p, "[,]")
                            Dim s3() = Split(s2(0), "[_]")

                            ' Normalised text is compared so spelling variants still match; a
                            ' candidate written as "×" plus the group also matches and keeps the
                            ' "×" prefix.
                            Dim s_gousyu = cls_Front.MojiSeiri_Itigenka(s3(0), "")

                            For Each key_ As String In DIC1.Keys
                                Dim s_ = cls_Front.MojiSeiri_Itigenka(key_, "")

                                If s_ = "×" & s_gousyu Then
                                    Dim c = "×"

                                    ' Removing during the Keys loop works only because the loop is
                                    ' left straight away.
                                    DIC1.Remove(key_)
                                    TekiyoTankaGrp_Data = c & Split(s2(0), "[_]")(0)
                                    Exit For
                                ElseIf s_ = s_gousyu Then
                                    Dim c = ""

                                    DIC1.Remove(key_)
                                    TekiyoTankaGrp_Data = c & Split(s2(0), "[_]")(0)
                                    Exit For
                                End If
                            Next
                            ' The rebuilt key replaces the entry's first [_] segment with the
                            ' matched prefix, or prepends prefix and "[_]" when there is none:
                            ' with prefix "×A", entry "A[_]B[,]..." becomes "×A[_]B[,]..." and
                            ' entry "A[,]..." becomes "×A[_]A[,]...".
                            Dim s_Tankahyo_KumiawasekatuyoKoteidata = ""
                            If String.IsNullOrWhiteSpace(TekiyoTankaGrp_Data) = False Then
                                If Split(s2(0), "[_]").Count > 1 Then
                                    s_Tankahyo_KumiawasekatuyoKoteidata = TekiyoTankaGrp_Data & p.Substring(Split(p, "[_]")(0).Length)
                                Else
                                    s_Tankahyo_KumiawasekatuyoKoteidata = TekiyoTankaGrp_Data & "[_]" & p
                                End If

                                ' Field 4 is set to field 2 plus an extra separator, so after the
                                ' join field 4 repeats field 2 and an empty field follows,
                                ' shifting every later field one place: "a[,]b[,]c[,]d[,]e[,]f"
                                ' becomes "a[,]b[,]c[,]d[,]c[,][,]f". At least five fields are
                                ' needed here.
                                Dim A1 = Split(s_Tankahyo_KumiawasekatuyoKoteidata, "[,]")
                                A1(4) = A1(2) & "[,]"
                                s_Tankahyo_KumiawasekatuyoKoteidata = Join(A1, "[,]")

                                ' In the -2 mode of gintMode_EH東京土木, rows accepted by the EH check
                                ' lose the [削除] marker, so the entry is listed normally below.
                                If s_Tankahyo_KumiawasekatuyoKoteidata.Contains("[削除]") Then
                                    If gintMode_EH東京土木 = -2 Then
                                        If Check_ComboListSakujoJogai_EH(gstr単価表コード, intGyo, lstJyokenMeisai) = True Then
                                            s_Tankahyo_KumiawasekatuyoKoteidata = s_Tankahyo_KumiawasekatuyoKoteidata.Replace("[削除]", "")
                                        End If
                                    End If
                                End If

                                ' The Integer 0 is stored as the string "0". Add throws on a key
                                ' already present, and the Catch turns that into a Nothing result.
                                DIC1.Add(s_Tankahyo_KumiawasekatuyoKoteidata, 0)
                            End If
                        Next
                    End If
                End If
            Next

            Dim DIC2 = New Dictionary(Of String, String)
            Dim intSelNo = 0
            If DIC1.Count > 0 Then
                Dim strArr = Split(DIC1.Keys(0), "[,]")
                If strArr.Count > 7 Then
                    If strArr(7) = "1" Then
                    End If
                End If
            End If
            ' DIC2 collects display texts from MakeDisp, so a key is skipped only when it equals
            ' an earlier display text. Keys without [削除] are listed; keys with it are listed only
            ' when they also carry [絞込 and the 施工区分 check passes.
            For Each Rec In DIC1
                If DIC2.ContainsKey(Rec.Key) = False Then
                    If Rec.Key.Contains("[削除]") = False Then
                        If Rec.Key <> "" Then
                            ' MakeDisp also advances intSelNo through ByRef, and the new value
                            ' becomes this item's ID.
                            Dim strDisp = get_JyokenList_sub_MakeDisp(Rec.Key, DIC2, intSelNo)
                            ' Text inside "[表示...]" overrides the display, so "x[表示Shown]" gives
                            ' "Shown".
                            If Split(strDisp, "[表示").Count > 1 Then
                                strDisp = Split(Split(strDisp, "[表示")(1), "]")(0)
                            End If

                            lstCombo.Add(New ListClass(intSelNo, Rec.Key, strDisp))
                        End If
                    Else
                        If DIC2.ContainsKey(Rec.Key) = False AndAlso Rec.Key.Contains("[削除]") AndAlso Rec.Key.Contains("[絞込") Then
                            If Check_Combolist_RobanSekokubun(gstr単価表コード, intGyo, lstJyokenMeisai) = True Then
                                If Rec.Key <> "" Then
                                    Dim strDisp = get_JyokenList_sub_MakeDisp(Rec.Key, DIC2, intSelNo)
                                    If Split(strDisp, "[表示").Count > 1 Then
                                        strDisp = Split(Split(strDisp, "[表示")(1), "]")(0)
                                    End If

                                    ' Kept [削除] items are tracked here so the auto-selection below
                                    ' can tell them apart from ordinary items.
                                    If lst_sakujogai Is Nothing Then
                                        lst_sakujogai = New List(Of ListClass)
                                        lst_sakujogai.Clear()
                                    End If

                                    Dim obj As New ListClass(intSelNo, Rec.Key, strDisp)

                                    lstCombo.Add(obj)

                                    lst_sakujogai.Add(obj)


                                End If
                            End If
                        End If
                    End If
                End If
            Next
            ' OrderBy is stable, so items with equal IDs keep their insertion order; the sorted
            ' copy replaces the caller's list through ByRef.
            lstCombo = lstCombo.OrderBy(Function(A) A.ID).ToList

            If lst_sakujogai IsNot Nothing Then
                ' When every item but one came from the [削除] exception, that one item is selected
                ' automatically: its text and its index in the sorted list are written to this
                ' row's Jyoken_Meisai. For example, three items of which two are kept-deleted
                ' select the remaining one.
                If lst_sakujogai.Count = lstCombo.Count - 1 Then
                    For i = 0 To lstCombo.Count - 1
                        If lst_sakujogai.Contains(lstCombo(i)) = False Then
                            lstJyokenMeisai(intGyo).選択条件 = lstCombo(i).Disp
                            lstJyokenMeisai(intGyo).選択番号 = CStr(i)

                            Exit For
                        End If
                    Next
                End If
            End If


            Return lstCombo

        Catch ex As Exception
            ' Any exception is written to both the event log and the file log, and the caller gets
            ' Nothing instead of a list, though lstCombo may already hold added items.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return Nothing
        Finally
            If lst_sakujogai IsNot Nothing Then
                lst_sakujogai.Clear()
                lst_sakujogai = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Returns True only for a B3K code containing one of the six listed numbers when the target
    ''' row is titled 施工区分; get_JyokenList_sub and get_JyokenList_sub_IH use it to keep [削除] entries
    ''' that carry [絞込.
    ''' </summary>
    Public Function Check_Combolist_RobanSekokubun(strTankahyoCode As String, intGyo As Integer, lstJoken As List(Of Jyoken_Meisai)) As Boolean
        Try
            ' 電気設備・機械設備・電気機械一括補正・空調機設置(40年度版・31年度公表対応)
            '単価表コード:■　電気設備工事………………B3K-410030-01~
            '単価表コード:■　機械設備工事………………B3K-410031-01~
            ' 電気機械設備、機械設備一括補正…………B3K-410040-01~, 　 B3K-410041-01~
            ' 空調機設置工事……………………………B3K-410080-01~, 　 B3K-410090-01~ 

            If strTankahyoCode.StartsWith("B3K") = False Then
                Return False
            End If

            If strTankahyoCode.Contains("410031-") OrElse strTankahyoCode.Contains("410030-") OrElse
                    strTankahyoCode.Contains("410040-") OrElse strTankahyoCode.Contains("410041-") OrElse
                    strTankahyoCode.Contains("410080-") OrElse strTankahyoCode.Contains("410090-") Then

                ' AndAlso binds tighter than OrElse, so the row is looked up by title when the
                ' code has 410040- and intGyo is 1, or whenever intGyo is negative. For example, a
                ' 410040- code with intGyo 1 and 施工区分 at index 3 gives intGyo 3 and returns True.
                If strTankahyoCode.Contains("410040-") AndAlso intGyo = 1 OrElse intGyo < 0 Then
                    For i = 0 To lstJoken.Count - 1
                        If lstJoken(i).タイトル = "施工区分" Then
                            intGyo = i
                            Exit For
                        End If
                    Next
                End If

                ' Row 0 never qualifies, and a negative intGyo that found no 施工区分 row stays
                ' negative and returns False.
                If intGyo > 0 Then
                    If lstJoken.Count > intGyo Then
                        If lstJoken(intGyo).タイトル = "施工区分" Then
                            Return True
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
        ' Swallowed exceptions also end here and give False.
        Return False
    End Function

    ''' <summary>
    ''' Returns True only for a B3K code containing 422510 or 422520 when the row title contains
    ''' 均し基礎ｺﾝｸﾘｰﾄ規格; a True result lets a [削除] entry be listed after its marker is removed.
    ''' </summary>
    Private Function Check_ComboListSakujoJogai_EH(strTankahyoCode As String, intGyo As Integer, lstJoken As List(Of Jyoken_Meisai)) As Boolean
        Try
            If String.IsNullOrWhiteSpace(strTankahyoCode) Then Return False
            ' A negative intGyo passes this guard, and the index exception that follows is logged
            ' and returns False.
            If lstJoken Is Nothing OrElse lstJoken.Count <= intGyo Then Return False

            If strTankahyoCode.StartsWith("B3K") Then
                If strTankahyoCode.Contains("422510") OrElse strTankahyoCode.Contains("422520") Then
                    If Not String.IsNullOrWhiteSpace(lstJoken(intGyo).タイトル) AndAlso lstJoken(intGyo).タイトル.Contains("均し基礎ｺﾝｸﾘｰﾄ規格") Then
                        Return True
                    End If
                End If
            End If

        Catch ex As Exception
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' コンボボックスの一覧取得（IH）
    ''' </summary>
    ''' <param name="intGyo"></param>
    ''' <param name="lstJyoken"></param>
    ''' <param name="lstCombo"></param>
    ''' <returns></returns>
    Public Function get_JyokenList_sub_IH(intGyo As Integer, lstJyoken As List(Of JyokenClass), ByRef lstCombo As List(Of ListClass), lstJyokenMeisai As List(Of Jyoken_Meisai)) As List(Of ListClass)
        ' Same flow as get_JyokenList_sub, with lookup-based matching, no [削除] unmarking and no
        ' Finally cleanup.
        Try
            Dim cls As New SkStringData

            Dim DIC1 = New Dictionary(Of String, String)
            Dim clsCS As New ViewModel_Jacic

            For Each rec In lstJyoken
                Dim Data = ""
                Select Case intGyo
                    Case 0
                        Data = rec.J1_data
                    Case 1
                        Data = rec.J2_data
                    Case 2
                        Data = rec.J3_data
                    Case 3
                        Data = rec.J4_data
                    Case 4
                        Data = rec.J5_data
                    Case 5
                        Data = rec.J6_data
                    Case 6
                        Data = rec.J7_data
                    Case 7
                        Data = rec.J8_data
                    Case 8
                        Data = rec.J9_data
                    Case 9
                        Data = rec.J10_data
                    Case 10
                        Data = rec.J11_data
                End Select
                If String.IsNullOrWhiteSpace(Data) = False Then
                    If DIC1.ContainsKey(Data) = False Then
                        DIC1.Add(Data, rec.C_code_branch)
                    End If
                End If
            Next

            If DIC1.Count = 0 Then
                lstCombo.Clear()
                Return lstCombo
            End If

            Dim cls_Hosyu_Jyoken As New ViewModel_Hosyu_Jyoken

            For Each pair In gdic追加コンボリスト
                Dim s() = Split(pair.Key, vbTab)

                If IsNumeric(cls.skReplace(s(1), "タイトル", "")) Then
                    If CInt(cls.skReplace(s(1), "タイトル", "")) = intGyo + 1 Then
                        If s(2).Contains("[絞込") Then
                            Dim strArrNum = Split(cls.PrmGet(lstJyoken(0).Rem2, "条件選択番号"), ",")
                            For i = 0 To intGyo - 1
                                If IsNumeric(lstJyokenMeisai(i).選択番号) Then
                                    strArrNum(i) = CDbl(lstJyokenMeisai(i).選択番号) + 1
                                End If
                            Next
                            If clsCS.Jacic_csv判定式_比較(s(2), "条件選択番号=" & Join(strArrNum, ",")) = False Then
                                Continue For
                            End If
                        End If

                        Dim TekiyoTankaGrp_Data = ""
                        Dim cls_Front As New ViewModel_Kensaku
                        ' Maps each candidate's normalised text to its original key. It is built
                        ' once per pair before that pair's entries are processed, so keys added by
                        ' this pair are not matched by its later entries. Two candidates that
                        ' normalise to the same text make Add throw, which ends in Nothing.
                        Dim dic_Front As New Dictionary(Of String, String)

                        For Each rec_Front In DIC1
                            dic_Front.Add(cls_Front.MojiSeiri_Itigenka(rec_Front.Key, ""), rec_Front.Key)
                        Next

                        Dim data As String()
                        data = Split(pair.Value, "[;]")

                        For Each p In data
                            Dim s2() = Split(p, "[,]")
                            Dim s3() = Split(s2(0), "[_]")

                            Dim s_gousyu = cls_Front.MojiSeiri_Itigenka(s3(0), "")

                            ' Both checks run for each entry: when the "×" form and the plain form
                            ' are both present, both candidates are removed and the plain match
                            ' sets the prefix without "×".
                            If dic_Front.ContainsKey("×" & s_gousyu) Then
                                Dim c = "×"
                                DIC1.Remove(dic_Front.Item("×" & s_gousyu))
                                TekiyoTankaGrp_Data = c & Split(s2(0), "[_]")(0)

                            End If
                            If dic_Front.ContainsKey(s_gousyu) Then
                                Dim c = ""
                                ' dic_Front is not updated after removals, so a later entry may
                                ' name a key already removed, in which case Remove just returns
                                ' False.
                                DIC1.Remove(dic_Front.Item(s_gousyu))
                                TekiyoTankaGrp_Data = c & Split(s2(0), "[_]")(0)
                            End If

                            Dim s_Tankahyo_KumiawasekatuyoKoteidata = ""

                            If String.IsNullOrWhiteSpace(TekiyoTankaGrp_Data) = False Then
                                If Split(s2(0), "[_]").Count > 1 Then
                                    s_Tankahyo_KumiawasekatuyoKoteidata = TekiyoTankaGrp_Data & p.Substring(Split(p, "[_]")(0).Length)
                                Else
                                    s_Tankahyo_KumiawasekatuyoKoteidata = TekiyoTankaGrp_Data & "[_]" & p
                                End If

                                Dim A1 = Split(s_Tankahyo_KumiawasekatuyoKoteidata, "[,]")
                                A1(4) = A1(2) & "[,]"
                                s_Tankahyo_KumiawasekatuyoKoteidata = Join(A1, "[,]")
                                ' Same duplicate rule as get_JyokenList_sub: Add on an existing
                                ' key throws, and the result is Nothing.
                                DIC1.Add(s_Tankahyo_KumiawasekatuyoKoteidata, 0)
                            End If
                        Next
                    End If
                End If
            Next

            Dim DIC2 = New Dictionary(Of String, String)
            Dim intSelNo = 0
            If DIC1.Count > 0 Then
                Dim strArr = Split(DIC1.Keys(0), "[,]")
                If strArr.Count > 7 Then
                    If strArr(7) = "1" Then
                    End If
                End If
            End If
            Dim lst_sakujogai As List(Of ListClass) = Nothing

            For Each Rec In DIC1
                If DIC2.ContainsKey(Rec.Key) = False Then
                    If Rec.Key.Contains("[削除]") = False Then
                        If Rec.Key <> "" Then
                            Dim strDisp = get_JyokenList_sub_MakeDisp(Rec.Key, DIC2, intSelNo)
                            If Split(strDisp, "[表示").Count > 1 Then
                                strDisp = Split(Split(strDisp, "[表示")(1), "]")(0)
                            End If

                            lstCombo.Add(New ListClass(intSelNo, Rec.Key, strDisp))
                        End If
                    Else
                        If DIC2.ContainsKey(Rec.Key) = False AndAlso Rec.Key.Contains("[削除]") AndAlso Rec.Key.Contains("[絞込") Then
                            If Check_Combolist_RobanSekokubun(gstr単価表コード, intGyo, lstJyokenMeisai) = True Then
                                If Rec.Key <> "" Then
                                    Dim strDisp = get_JyokenList_sub_MakeDisp(Rec.Key, DIC2, intSelNo)
                                    If Split(strDisp, "[表示").Count > 1 Then
                                        strDisp = Split(Split(strDisp, "[表示")(1), "]")(0)
                                    End If

                                    If lst_sakujogai Is Nothing Then
                                        lst_sakujogai = New List(Of ListClass)
                                        lst_sakujogai.Clear()
                                    End If

                                    Dim obj As New ListClass(intSelNo, Rec.Key, strDisp)

                                    lstCombo.Add(obj)

                                    lst_sakujogai.Add(obj)

                                End If
                            End If
                        End If
                    End If
                End If
            Next

            lstCombo = lstCombo.OrderBy(Function(A) A.ID).ToList

            If lst_sakujogai IsNot Nothing Then
                ' As in get_JyokenList_sub, a single remaining ordinary item is auto-selected by
                ' its index in the sorted list.
                If lst_sakujogai.Count = lstCombo.Count - 1 Then
                    For i = 0 To lstCombo.Count - 1
                        If lst_sakujogai.Contains(lstCombo(i)) = False Then
                            lstJyokenMeisai(intGyo).選択条件 = lstCombo(i).Disp
                            lstJyokenMeisai(intGyo).選択番号 = CStr(i)

                            Exit For
                        End If
                    Next
                End If
            End If


            Return lstCombo

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Turns one key into its display text and updates the shared counter intCnt_1, which callers
    ''' use as the item ID; dic receives every display text produced.
    ''' </summary>
    Public Function get_JyokenList_sub_MakeDisp(strRec_Key As String, ByRef dic As Dictionary(Of String, String), ByRef intCnt_1 As Integer) As String
        Try
            Dim strDisp = Split(strRec_Key, "[,]")(0)
            ' A leading "×" is dropped from the display; an empty first field makes Substring
            ' throw, so the result is "" and the counter is left unchanged.
            If strDisp.Substring(0, 1) = "×" Then
                strDisp = strDisp.Substring(1)
            End If

            ' A numeric field 7 sets the counter outright; otherwise the counter advances by one.
            ' Starting from 0, keys without field 7, with "5", and without field 7 again get IDs
            ' 1, 5 and 6.
            If Split(strRec_Key, "[,]").Count > 7 Then
                If IsNumeric(Split(strRec_Key, "[,]")(7)) Then
                    intCnt_1 = Split(strRec_Key, "[,]")(7)
                Else
                    Dim intint = 90 + intCnt_1
                    intCnt_1 += 1
                End If
            Else
                Dim intint = 90 + intCnt_1
                intCnt_1 += 1
            End If

            ' From "group[_]label" only the label is shown; when there are more segments, only the
            ' second is used.
            If Split(strDisp, "[_]").Count > 1 Then
                strDisp = Split(strDisp, "[_]")(1)
            End If

            ' Everything from [絞込 onward is dropped, so "Label[絞込...]" shows "Label".
            If Split(strDisp, "[絞込").Count > 1 Then
                strDisp = Split(strDisp, "[絞込")(0)
            End If

            strDisp = 条件選択名数値項目編集(strDisp)

            ' Two keys with the same display text are recorded once, and each key keeps its own
            ' display text.
            dic(strDisp) = ""

            ' The edited text is returned, and get_JyokenList_sub and get_JyokenList_sub_IH may
            ' narrow it further to the text inside [表示...].
            Return strDisp
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try
    End Function

End Class
