' Builds condition records (JyokenClass) per title level from tab-separated CSV text, in two
' stages. dic追加コンボリスト_準備 splits the text into lines and runs 新一覧定義の適用 on each line to merge
' base-item parameters into Itiran of the Keisu entries. For each line accepted by
' Get_Parameter_sub it rewrites fields 5 and 6 from the newest SP_CsvPlus and passes the line to
' 条件追加データ取込, which fills the combo dictionary. 条件追加_sub later walks that dictionary for one level
' and filters by the customer expression, and 条件追加_sub2 clones a template record and either
' appends it to the two lists or replaces their last entry. Every step logs exceptions to the
' event log and the file log, then returns False or an empty dictionary.
Option Strict Off
Imports H2.Tankahyo.H2_SP_Yobidashi
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath

Partial Public Class H2_SP_JyokenJIdo

    'イベント・ログオブジェクト▼
    'イベント・ログオブジェクト▲

    ''' <summary>
    ''' ２）Jyokenオブジェクトに対して、レベル毎にタイトルとデータをペアで追加
    ''' </summary>
    ''' <returns>True:成功、False:失敗</returns>
    Private Function 条件追加_sub(ByVal JyokenClass1 As JyokenClass, ByRef lstJyokenClass As List(Of JyokenClass), ByRef lstJyokenClass_ワーク As List(Of JyokenClass), ByRef dic追加コンボリスト_ワーク As Dictionary(Of String, String), intLebel As Integer, ByVal JyokenClass2 As JyokenClass, strHacyusya As String) As Object

        Try
            Dim wJacic As New ViewModel_Jacic
            Dim H2_SP_Models As New H2_SP_Models
            ' A blank C_code means there is nothing to add; it counts as success, so the caller
            ' carries on.
            If Trim(JyokenClass1.C_code) = "" Then '通常nullにはならない
                Return True
            End If

            ' Rem2 holds the customer expression, which is tested against the second tab field of
            ' each dictionary key.
            Dim str判定式 = JyokenClass1.Rem2 '顧客判定式 '

            ' Each key is read as "タイトルN<tab>…". Field 0 picks the level, and field 1 is both
            ' judged and later used by 条件追加_sub2 as the title text. Entries for other levels are
            ' skipped.
            For Each strKey As KeyValuePair(Of String, String) In dic追加コンボリスト_ワーク
                Dim strtki() = Split(strKey.Key, vbTab)
                ' Substring(4) drops the four-character prefix "タイトル", so "タイトル3" gives 3. A
                ' shorter key or a non-numeric tail throws, and the catch returns False.
                If intLebel = CInt(strtki(0).Substring(4)) Then  'タイトルの区分1～ で　顧客判定式評価する
                    If wJacic.Jacic_csv判定式_比較(strtki(1), str判定式) Then '顧客判定式評価
                        ' Width-converting and lower-casing both sides lets half-width and
                        ' full-width digits in the key reach the same case.
                        Select Case StrConv(strtki(0), VbStrConv.Wide).ToLower

                            Case StrConv("タイトル1", VbStrConv.Wide).ToLower, "１"

                                ' Each case passes the matching J1_data…J10_data of the source
                                ' record, plus the dictionary value, to 条件追加_sub2. The first
                                ' failure returns False at once, and entries already added to the
                                ' lists stay there.
                                If Not 条件追加_sub2(1, strtki, JyokenClass1.J1_data, strKey.Value, lstJyokenClass, lstJyokenClass_ワーク, JyokenClass2, strHacyusya) Then Return False 'J1
                            Case StrConv("タイトル2", VbStrConv.Wide).ToLower, "２"

                                If Not 条件追加_sub2(2, strtki, JyokenClass1.J2_data, strKey.Value, lstJyokenClass, lstJyokenClass_ワーク, JyokenClass2, strHacyusya) Then Return False 'J2
                            Case StrConv("タイトル3", VbStrConv.Wide).ToLower, "３"

                                If Not 条件追加_sub2(3, strtki, JyokenClass1.J3_data, strKey.Value, lstJyokenClass, lstJyokenClass_ワーク, JyokenClass2, strHacyusya) Then Return False 'J3
                            Case StrConv("タイトル4", VbStrConv.Wide).ToLower, "４"

                                If Not 条件追加_sub2(4, strtki, JyokenClass1.J4_data, strKey.Value, lstJyokenClass, lstJyokenClass_ワーク, JyokenClass2, strHacyusya) Then Return False 'J4
                            Case StrConv("タイトル5", VbStrConv.Wide).ToLower, "５"

                                If Not 条件追加_sub2(5, strtki, JyokenClass1.J5_data, strKey.Value, lstJyokenClass, lstJyokenClass_ワーク, JyokenClass2, strHacyusya) Then Return False 'J5
                            Case StrConv("タイトル6", VbStrConv.Wide).ToLower, "６"

                                If Not 条件追加_sub2(6, strtki, JyokenClass1.J6_data, strKey.Value, lstJyokenClass, lstJyokenClass_ワーク, JyokenClass2, strHacyusya) Then Return False 'J6
                            Case StrConv("タイトル7", VbStrConv.Wide).ToLower, "７"

                                If Not 条件追加_sub2(7, strtki, JyokenClass1.J7_data, strKey.Value, lstJyokenClass, lstJyokenClass_ワーク, JyokenClass2, strHacyusya) Then Return False 'J7
                            Case StrConv("タイトル8", VbStrConv.Wide).ToLower, "８"

                                If Not 条件追加_sub2(8, strtki, JyokenClass1.J8_data, strKey.Value, lstJyokenClass, lstJyokenClass_ワーク, JyokenClass2, strHacyusya) Then Return False 'J8
                            Case StrConv("タイトル9", VbStrConv.Wide).ToLower, "９"

                                If Not 条件追加_sub2(9, strtki, JyokenClass1.J9_data, strKey.Value, lstJyokenClass, lstJyokenClass_ワーク, JyokenClass2, strHacyusya) Then Return False 'J9
                            Case StrConv("タイトル10", VbStrConv.Wide).ToLower, "１０"

                                If Not 条件追加_sub2(10, strtki, JyokenClass1.J10_data, strKey.Value, lstJyokenClass, lstJyokenClass_ワーク, JyokenClass2, strHacyusya) Then Return False 'J10
                            Case Else
                                ' An unknown title only shows a message; the loop goes on with the
                                ' next key.
                                System.Windows.MessageBox.Show("タイトル番号が不正です⇒" & strtki(0))
                        End Select
                    End If
                End If
            Next

            Return True
        Catch ex As Exception
            ' Any exception, such as a malformed key, is logged as a warning in both logs and
            ' reported as False.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Jyokenオブジェクトに対して、レベル毎にタイトルとデータをペアで追加　サブ2
    ''' </summary>
    Private Function 条件追加_sub2(intTitleNo As Integer, strArray() As String, strData As String, dicRec_Value As String, ByRef lstJyokenClass As List(Of JyokenClass), ByRef lstJyokenClass_ワーク As List(Of JyokenClass), ByVal JyokenClass1 As JyokenClass, strHacyusya As String) As Boolean
        ' Adds one entry per record only when the title matches the data head. The title is
        ' strArray(1) without "×", cut before "[絞込". The data head is the first "[,]" field of
        ' strData without "×", cut before "[_]". Both are trimmed and lower-cased. Example: title
        ' "費目[絞込 P]" and data "×費目[_]施設利用料[,]…" both reduce to "費目", so they match. Blank strData
        ' or a mismatch adds nothing and still returns True.
        Try
            Dim H2_SP_Models As New H2_SP_Models
            '読込データから絞込を切り捨て標準配列のタイトル名を作成
            Dim strJyokenTitle = skData.skReplace(strArray(1), "×", "")
            '比較するデータも「 × 」を除いておく
            Dim strJyokensData = skData.skReplace(Split(strData, "[,]")(0), "×", "")

            '標準配列対応
            strJyokenTitle = Split(strJyokenTitle, "[絞込")(0)
            'データは空でなく、絞込を排除しデータの頭（[_]の左側）を比較する
            If Trim(strData) = "" Then
            ElseIf strJyokenTitle.ToLower.Trim = Split(strJyokensData, "[_]")(0).ToLower.Trim Then

                'まず、【入力パラメータ】対応で１行に，区切りで複数条件があった場合、行をコピーして採用する
                Dim strZyoukensplit = Split(dicRec_Value, "[;]")
                '次に対象データを設定

                For Each smallJyokenClass_Rec In strZyoukensplit
                    ' The dictionary value may hold several records separated by "[;]". Each one
                    ' gets its own clone of JyokenClass1, so two records yield two entries.
                    Dim smallJyokenClass As New JyokenClass
                    smallJyokenClass = smallJyokenClass.JyokenClassClone(JyokenClass1)
                    ' A leading "×" on strData is copied onto the record, so an excluded condition
                    ' stays excluded when applied. An empty record makes Substring throw, which
                    ' returns False.
                    If strData.Substring(0, 1) = "×" And smallJyokenClass_Rec.Substring(0, 1) <> "×" Then
                        'Jyoken側が × ならば 適用時も×
                        smallJyokenClass_Rec = "×" & smallJyokenClass_Rec
                    End If
                    Dim strPara() = Split(smallJyokenClass_Rec, "[,]")

                    ' Rebuilds the record as seven "[,]" fields: its fields 0–2, the data head
                    ' before "[_]", its field 2 again, then its fields 3 and 4. Example:
                    ' "A[,]B[,]C[,]D[,]E" with strData "X[_]Y" gives "A[,]B[,]C[,]X[,]C[,]D[,]E".
                    ' A record with fewer than five fields throws.
                    smallJyokenClass_Rec = Split(smallJyokenClass_Rec, "[,]")(0) & "[,]" &
                            Split(smallJyokenClass_Rec, "[,]")(1) & "[,]" &
                            Split(smallJyokenClass_Rec, "[,]")(2) & "[,]" &
                            Split(Split(strData, "[,]")(0), "[_]")(0) & "[,]" &
                            Split(smallJyokenClass_Rec, "[,]")(2) & "[,]" &
                            Split(smallJyokenClass_Rec, "[,]")(3) & "[,]" &
                            Split(smallJyokenClass_Rec, "[,]")(4)

                    Dim bl = True
                    ' The title number picks which J slot receives the rebuilt record; every other
                    ' slot keeps the clone's value.
                    Select Case intTitleNo
                        Case 1 'strtki(0)="タイトル1"
                            smallJyokenClass.J1_data = smallJyokenClass_Rec  ' "大科目[,]中科目[,]大科目[,]中科目"
                        Case 2 'strtki(0)="タイトル2"
                            smallJyokenClass.J2_data = smallJyokenClass_Rec  'パラメータがここに入る
                        Case 3 'strtki(0)="タイトル3"
                            smallJyokenClass.J3_data = smallJyokenClass_Rec
                        Case 4 'strtki(0)="タイトル4"
                            smallJyokenClass.J4_data = smallJyokenClass_Rec
                        Case 5 'strtki(0)="タイトル5"
                            smallJyokenClass.J5_data = smallJyokenClass_Rec
                        Case 6 'strtki(0)="タイトル6"
                            smallJyokenClass.J6_data = smallJyokenClass_Rec
                        Case 7 'strtki(0)="タイトル7"
                            smallJyokenClass.J7_data = smallJyokenClass_Rec
                        Case 8 'strtki(0)="タイトル8"
                            smallJyokenClass.J8_data = smallJyokenClass_Rec
                        Case 9 'strtki(0)="タイトル9"
                            smallJyokenClass.J9_data = smallJyokenClass_Rec
                        Case 10 'strtki(0)="タイトル10"
                            smallJyokenClass.J10_data = smallJyokenClass_Rec
                        Case Else
                            System.Windows.MessageBox.Show("タイトル番号が不正です⇒" & intTitleNo)
                    End Select
                    '事前比較
                    bl = True
                    ' bl stays True only if every slot below intTitleNo equals the same slot of
                    ' the last work-list entry, meaning the new record shares all higher-level
                    ' conditions with it. Title 1 skips every check. For any higher title an empty
                    ' work list throws, which returns False.
                    If intTitleNo > 1 Then
                        bl = JyokenClass_Hikaku(smallJyokenClass.J1_data, lstJyokenClass_ワーク(lstJyokenClass_ワーク.Count - 1).J1_data)
                    End If
                    If intTitleNo > 2 And bl = True Then
                        bl = JyokenClass_Hikaku(smallJyokenClass.J2_data, lstJyokenClass_ワーク(lstJyokenClass_ワーク.Count - 1).J2_data)
                    End If
                    If intTitleNo > 3 And bl = True Then
                        bl = JyokenClass_Hikaku(smallJyokenClass.J3_data, lstJyokenClass_ワーク(lstJyokenClass_ワーク.Count - 1).J3_data)
                    End If
                    If intTitleNo > 4 And bl = True Then
                        bl = JyokenClass_Hikaku(smallJyokenClass.J4_data, lstJyokenClass_ワーク(lstJyokenClass_ワーク.Count - 1).J4_data)
                    End If
                    If intTitleNo > 5 And bl = True Then
                        bl = JyokenClass_Hikaku(smallJyokenClass.J5_data, lstJyokenClass_ワーク(lstJyokenClass_ワーク.Count - 1).J5_data)
                    End If
                    If intTitleNo > 6 And bl = True Then
                        bl = JyokenClass_Hikaku(smallJyokenClass.J6_data, lstJyokenClass_ワーク(lstJyokenClass_ワーク.Count - 1).J6_data)
                    End If
                    If intTitleNo > 7 And bl = True Then
                        bl = JyokenClass_Hikaku(smallJyokenClass.J7_data, lstJyokenClass_ワーク(lstJyokenClass_ワーク.Count - 1).J7_data)
                    End If
                    If intTitleNo > 8 And bl = True Then
                        bl = JyokenClass_Hikaku(smallJyokenClass.J8_data, lstJyokenClass_ワーク(lstJyokenClass_ワーク.Count - 1).J8_data)
                    End If
                    If intTitleNo > 9 And bl = True Then
                        bl = JyokenClass_Hikaku(smallJyokenClass.J9_data, lstJyokenClass_ワーク(lstJyokenClass_ワーク.Count - 1).J9_data)
                    End If
                    If intTitleNo > 10 And bl = True Then
                        bl = JyokenClass_Hikaku(smallJyokenClass.J10_data, lstJyokenClass_ワーク(lstJyokenClass_ワーク.Count - 1).J10_data)
                    End If
                    '同じ場合は追加せず置き換える


                    strJyokenTitle = skData.skReplace(Split(smallJyokenClass_Rec, "[,]")(0), "×", "")
                    ' The replace test below uses the whole strData without "×", not only its
                    ' first "[,]" field.
                    strJyokensData = skData.skReplace(strData, "×", "")
                    ' Replace when the parents matched and the whole data equals the head before
                    ' "[_]" of the record's first field. Otherwise append. Both lists get the same
                    ' object at the same end, so they must stay the same length, and replacement
                    ' needs them non-empty.
                    If bl = True And strJyokensData.ToLower.Trim = Split(strJyokenTitle, "[_]")(0).ToLower.Trim Then
                        lstJyokenClass(lstJyokenClass.Count - 1) = smallJyokenClass
                        lstJyokenClass_ワーク(lstJyokenClass_ワーク.Count - 1) = smallJyokenClass
                    Else
                        lstJyokenClass.Add(smallJyokenClass)
                        lstJyokenClass_ワーク.Add(smallJyokenClass)
                    End If
                Next
            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            ' On failure, records added before the exception remain in both lists.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 顧客判定式 
    ''' </summary>
    Private Function JyokenClass_Hikaku(strA As String, strB As String) As Boolean
        ' Plain VB string equality, under which Nothing and "" compare equal. Used to check that
        ' the higher-level slots of two records hold the same text.
        Try

            If strA = strB Then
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
    ''' Merges name=value parameters from one CSV line into Itiran of matching Keisu entries. The
    ''' line qualifies only when field 6 contains "基準" and field 10 is not blank.
    ''' </summary>
    Private Function 新一覧定義の適用(ByVal strRec As String, ByRef glstsp_Keisu As List(Of JyokenClass)) As Boolean
        Try

            ' Needs at least 11 tab fields; shorter lines are ignored and still return True.
            If Split(strRec, vbTab).Count > 10 Then
                If Split(strRec, vbTab)(6).Contains("基準") _
                    AndAlso Not String.IsNullOrWhiteSpace(Split(strRec, vbTab)(10)) Then

                    '条件設定　施設利用料[費目]=施設利用料
                    Dim strパラメータ = ""

                    ' Only comma items with exactly one "=" are used, and they accumulate. With
                    ' field 10 "a=1,b,c=2", "b" is skipped, and the entries are updated first with
                    ' "a=1", then with "a=1,c=2".
                    For Each str As String In Split(Split(strRec, vbTab)(10), ",")
                        If Split(str, "=").Count = 2 Then
                            If Not String.IsNullOrWhiteSpace(strパラメータ) Then
                                strパラメータ &= ","
                            End If
                            strパラメータ &= str
                            ' For title 1, entries are matched on the head of field 5 before
                            ' "[_]".
                            Dim strSc絞込項目名 As String = Split(Split(strRec, vbTab)(5), "[_]")(0)
                            For Each objj In glstsp_Keisu
                                ' Field 3 is width-converted, so "タイトル1" and "タイトル１" reach the
                                ' same case. Any other value leaves every entry untouched.
                                Select Case StrConv(Split(strRec, vbTab)(3), VbStrConv.Wide) 'list番号
                                    Case "タイトル１"
                                        If objj.J1_data.Contains(strSc絞込項目名) Then
                                            objj.Itiran = skData.PrmSet(objj.Itiran, strパラメータ, ",")
                                        End If
                                        ' "条件なし" overwrites Itiran with the accumulated parameters
                                        ' instead of merging them through PrmSet.
                                        If strSc絞込項目名 = "条件なし" Then
                                            objj.Itiran = strパラメータ
                                        End If
                                    ' Titles 2–10 match on the whole text of field 6, not on the
                                    ' field 5 head, and call PrmSet without the "," argument.
                                    Case "タイトル２"
                                        If objj.J2_data.Contains(Split(strRec, vbTab)(6)) Then
                                            objj.Itiran = skData.PrmSet(objj.Itiran, strパラメータ)
                                        End If
                                    Case "タイトル３"
                                        If objj.J3_data.Contains(Split(strRec, vbTab)(6)) Then
                                            objj.Itiran = skData.PrmSet(objj.Itiran, strパラメータ)
                                        End If
                                    Case "タイトル４"
                                        If objj.J4_data.Contains(Split(strRec, vbTab)(6)) Then
                                            objj.Itiran = skData.PrmSet(objj.Itiran, strパラメータ)
                                        End If
                                    Case "タイトル５"
                                        If objj.J5_data.Contains(Split(strRec, vbTab)(6)) Then
                                            objj.Itiran = skData.PrmSet(objj.Itiran, strパラメータ)
                                        End If
                                    Case "タイトル６"
                                        If objj.J6_data.Contains(Split(strRec, vbTab)(6)) Then
                                            objj.Itiran = skData.PrmSet(objj.Itiran, strパラメータ)
                                        End If
                                    Case "タイトル７"
                                        If objj.J7_data.Contains(Split(strRec, vbTab)(6)) Then
                                            objj.Itiran = skData.PrmSet(objj.Itiran, strパラメータ)
                                        End If
                                    Case "タイトル８"
                                        If objj.J8_data.Contains(Split(strRec, vbTab)(6)) Then
                                            objj.Itiran = skData.PrmSet(objj.Itiran, strパラメータ)
                                        End If
                                    Case "タイトル９"
                                        If objj.J9_data.Contains(Split(strRec, vbTab)(6)) Then
                                            objj.Itiran = skData.PrmSet(objj.Itiran, strパラメータ)
                                        End If
                                    Case "タイトル１０"
                                        If objj.J10_data.Contains(Split(strRec, vbTab)(6)) Then
                                            objj.Itiran = skData.PrmSet(objj.Itiran, strパラメータ)
                                        End If
                                End Select


                            Next
                        End If
                    Next


                End If
            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            ' Any exception ends the pass; entries updated before it keep their new Itiran.
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Builds the combo dictionary that 条件追加_sub consumes, reading CSV text split on CRLF; the
    ''' first line is also handed to Get_Parameter_sub as the header. Returns an empty dictionary on
    ''' any exception.
    ''' </summary>
    Public Function dic追加コンボリスト_準備(strHacyusya As String, lstSP_CsvPlus As List(Of SP_CsvPlus), strCsvPlus As String, lstsp_Keisu As List(Of JyokenClass)) As Dictionary(Of String, String)

        Try
            Dim dic追加コンボリスト As New Dictionary(Of String, String)
            Dim wJyokenJIdo As New H2_SP_JyokenJIdo
            Dim H2_SP_Keisan As New H2_SP_Keisan
            Dim vw_Hosyu_Jyoken As New ViewModel_Hosyu_Jyoken

            Dim strCsvPlusvb = Split(strCsvPlus, vbCrLf)

            Dim dics As New Dictionary(Of Integer, String)
            Dim intNo As Integer = 1
            Dim strKoumokuName As String = ""
            Dim strKomknm As String = ""
            Dim intGroupCut As Integer = 0 'group
            Dim blbasekomoku = False


            Dim strKihonKei As String 'ヘッダ読込のため

            '4個目の項目が1なら_c_時
            If strCsvPlusvb.Count > 0 AndAlso Split(strCsvPlusvb(0), vbTab).Count > 4 Then
                ' A "1" in field 4 of the first line sets blbasekomoku, which is passed unchanged
                ' to 条件追加データ取込 for every line.
                If Split(strCsvPlusvb(0), vbTab)(4).Trim = "1" Then
                    blbasekomoku = True
                End If
            End If
            ' Trace timestamps bracket the loop, giving its run time in the trace output.
            Trace.WriteLine(Date.Now.ToString("1-1-0 yyyy/MM/dd/ HH:mm:ss:fff"))
            ' Every line, header included, first goes through 新一覧定義の適用 to update Itiran on
            ' lstsp_Keisu; its return value is ignored.
            For Each strRec In strCsvPlusvb
                '新一覧定義の適用
                新一覧定義の適用(strRec, lstsp_Keisu)

                ' Only lines accepted by Get_Parameter_sub are processed further. intNo counts
                ' accepted lines, and intNo, dics and strKoumokuName carry state from one call to
                ' the next.
                If vw_Hosyu_Jyoken.Get_Parameter_sub(strCsvPlusvb(0), strRec, intNo, dics, strKoumokuName, H2_SP_Yobidashi.glstsp_Keisu, lstSP_CsvPlus, H2_SP_Yobidashi.gdic設定) Then
                    intGroupCut += 1
                    Dim strSpritrec = Split(strRec, vbTab)

                    ' An eight-field line gets the group counter inserted at index 4, shifting the
                    ' old fields 4–7 to 5–8. Example: "a b c d e f g h" as the second accepted
                    ' line becomes "a b c d 2 e f g h". Other lengths are used as they are, and a
                    ' line with fewer than seven fields throws at the assignments below.
                    If strSpritrec.Count = 8 Then
                        Dim strRec108 = strSpritrec(0)
                        For intA = 1 To 3
                            strRec108 &= vbTab & strSpritrec(intA)
                        Next
                        strRec108 &= vbTab & intGroupCut.ToString
                        For intA = 4 To 5
                            strRec108 &= vbTab & strSpritrec(intA)
                        Next
                        strRec108 &= vbTab & strSpritrec(6) & vbTab & strSpritrec(7)

                        strSpritrec = Split(strRec108, vbTab)
                        strRec = strRec108
                    End If
                    Dim wcsvplus = New SP_CsvPlus
                    ' Fields 5 and 6 are built from the last element of lstSP_CsvPlus; an empty
                    ' list throws and yields an empty dictionary.
                    wcsvplus = lstSP_CsvPlus(lstSP_CsvPlus.Count - 1)

                    Dim str絞り込み1 = ""
                    If Not String.IsNullOrWhiteSpace(wcsvplus.判定式) Then
                        str絞り込み1 = "[絞込 " & wcsvplus.判定式 & "]"
                    End If
                    Dim strパラメータ1 = ""
                    If Not String.IsNullOrWhiteSpace(wcsvplus.パラメータ) Then
                        strパラメータ1 = wcsvplus.パラメータ
                    End If
                    ' A line with a base item name starts a new group: strKomknm keeps that name
                    ' for the following lines, and field 6 is set to "基準" so 新一覧定義の適用 treats it as
                    ' a base line.
                    If Not String.IsNullOrWhiteSpace(wcsvplus.基準項目名) Then
                        strKomknm = wcsvplus.基準項目名
                        ' Example: base "費目", judgement "P", display "施設利用料" and no parameter give
                        ' "費目[絞込 P][_]施設利用料[絞込 P]".
                        strSpritrec(5) = strKomknm & str絞り込み1 & "[_]" & wcsvplus.表示項目名 & str絞り込み1 & strパラメータ1
                        strSpritrec(6) = "基準"
                    Else
                        ' A non-base line borrows the latest base name. Before any base line,
                        ' strKomknm is still "", so field 5 starts with "[_]".
                        strSpritrec(5) = strKomknm & "[_]" & wcsvplus.表示項目名 & str絞り込み1 & strパラメータ1
                        strSpritrec(6) = strKomknm & str絞り込み1
                    End If

                    ' A fresh H2_SP_JyokenJIdo instance imports the rewritten line together with
                    ' the shared global dictionaries and adds its entries to dic追加コンボリスト.
                    wJyokenJIdo.条件追加データ取込(blbasekomoku, strHacyusya, dic追加コンボリスト, H2_SP_Yobidashi.gdic発注者別_追加データ置換,
                        Join(strSpritrec, vbTab), H2_SP_Yobidashi.gdic設定, H2_SP_Yobidashi.gdic条件, strCsvPlus)
                    intNo += 1
                End If
            Next
            Trace.WriteLine(Date.Now.ToString("1-1-1 yyyy/MM/dd/ HH:mm:ss:fff"))
            Return dic追加コンボリスト
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            ' Partial results are dropped; callers receive an empty dictionary, not the entries
            ' built before the failure.
            Return New Dictionary(Of String, String)
        End Try
    End Function

End Class
