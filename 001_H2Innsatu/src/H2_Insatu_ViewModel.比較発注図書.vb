Imports System.ComponentModel
Imports System.Windows.Documents
Imports System.Text
Imports H2.Kihon
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF.Design
Imports System.Windows
Imports System.Text.RegularExpressions

Partial Public Class H2_Insatu_ViewModel
    Implements INotifyPropertyChanged
    Implements IDisposable

    ''' <summary>
    ''' Strips every run of hiragana from strMoji, then returns "" when nothing was removed, so a
    ''' non-empty result means the input held hiragana. For example, "バックホウの運転" gives "バックホウ運転",
    ''' while "バックホウ" gives "". Nothing gives "". Exceptions are rethrown unchanged to the caller.
    ''' </summary>
    Private Function Getひらがな削除文字(strMoji As String) As String
        If strMoji Is Nothing Then Return String.Empty
        Try
            Dim strBuf As String = System.Text.RegularExpressions.Regex.Replace(strMoji, "[ぁ-ん]+", String.Empty)
            ' The result is cleared when the regex changed nothing, so input without hiragana
            ' can't be mistaken for a stripped value.
            If strMoji = strBuf Then
                strBuf = String.Empty
            End If
            Return strBuf
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Pairs each child of recTreeview_00 with the first child of recTreeview_01 whose 名規, 単位 and
    ''' 数量 marks contain no "×". The marks and the overall 比較 result are written into the child's
    ''' Item, and a "×" is copied onto recTreeview_00. When units match, it recurses into the
    ''' children of the matched pair. It returns False only when an exception is caught and logged.
    ''' </summary>
    Public Function 比較_発注図書_積算(ByRef recTreeview_00 As TreeView_Model, ByRef recTreeview_01 As TreeView_Model, lstU000_U040_Kijyun_00 As List(Of Row_U000_U040), lstU000_U040_Kijyun_01 As List(Of Row_U000_U040), ByRef dicPrm As Dictionary(Of String, Object)) As Boolean

        Try
            Dim gclsComon As New Common.Dictionary
            ' Records the comparison mode in the shared H2_insatu_Hikaku.gdicPrm, not in the
            ' dicPrm passed in.
            gclsComon.ValueSet(H2_insatu_Hikaku.gdicPrm, "比較モード", "発注比較")


            ' dicPrm must hold "名称規格置換" and "チェック_比較項目". A missing key throws, which ends in the
            ' Catch and returns False.
            Dim dic名称規格置換 As Dictionary(Of String, String) = dicPrm("名称規格置換")

            Dim clsData As New SkClasses.Common.SkStringMath.SkStringData
            For Each rec00 In recTreeview_00.Children
                Dim decSuryo As Decimal
                ' RecNo indexes the row list directly, so every tree node's RecNo must be a valid
                ' index into the matching list.
                decSuryo = lstU000_U040_Kijyun_00(rec00.RecNo).U040_C010_数量
                Dim str数量 As String = ""

                ' Name and spec start from the A011 and A012 parameters of M_予備1. Edited values
                ' found in M_予備2 can then override them.
                Dim str名称 As String = clsData.PrmGet(lstU000_U040_Kijyun_00(rec00.RecNo).U040_M032_M_予備1, "A011")
                Dim str規格 As String = clsData.PrmGet(lstU000_U040_Kijyun_00(rec00.RecNo).U040_M032_M_予備1, "A012")

                Dim str名規 As String = ""
                Dim str単位 As String = lstU000_U040_Kijyun_00(rec00.RecNo).U040_A014_単位
                Dim str単位比較 As String = ""
                Dim Be_同定 As Boolean = False
                '区分Aは式扱いとし、比較対象の数量は1
                If lstU000_U040_Kijyun_00(rec00.RecNo).U040_A006_区分.Trim = "A" Then
                    decSuryo = 1
                    str単位 = "式"
                End If

                '編集があった場合

                If Not String.IsNullOrWhiteSpace(get編集_名称規格単位_取得("名称_編集", lstU000_U040_Kijyun_00(rec00.RecNo).U040_M900_M_予備2)) Then
                    str名称 = get編集_名称規格単位_取得("名称_編集", lstU000_U040_Kijyun_00(rec00.RecNo).U040_M900_M_予備2)
                End If
                If Not String.IsNullOrWhiteSpace(get編集_名称規格単位_取得("規格_編集", lstU000_U040_Kijyun_00(rec00.RecNo).U040_M900_M_予備2)) Then
                    str規格 = get編集_名称規格単位_取得("規格_編集", lstU000_U040_Kijyun_00(rec00.RecNo).U040_M900_M_予備2)
                End If
                If Not String.IsNullOrWhiteSpace(get編集_名称規格単位_取得("単位_編集", lstU000_U040_Kijyun_00(rec00.RecNo).U040_M900_M_予備2)) Then
                    str単位 = get編集_名称規格単位_取得("単位_編集", lstU000_U040_Kijyun_00(rec00.RecNo).U040_M900_M_予備2)
                End If


                Dim rec00_積算 As New TreeView_Model
                '名称規格置換
                str名称 = clsData.KeywordHenkanToKey(str名称)
                str規格 = clsData.KeywordHenkanToKey(str規格)

                ' Keys are "name[/]spec". A value such as "X[/]Y" sets name X and spec Y. A value
                ' without "[/]" is ignored, and parts after the second are dropped.
                If dic名称規格置換.ContainsKey(str名称 & "[/]" & str規格) Then
                    Dim str置換名 As String
                    str置換名 = dic名称規格置換(str名称 & "[/]" & str規格)
                    If Strings.Split(str置換名, "[/]").Count > 1 Then
                        str名称 = Strings.Split(str置換名, "[/]")(0)
                        str規格 = Strings.Split(str置換名, "[/]")(1)
                    End If
                End If


                ' Candidates are scanned in order, and the first one that passes ends the scan.
                ' When none passes, the marks left over from the last candidate compared are the
                ' ones written.
                For Each rec01 In recTreeview_01.Children
                    Dim str名称_rec As String = ""
                    Dim str規格_rec As String = ""
                    ' Rows whose 明細ID starts with B3K prefer pdf名称 and pdf規格. When the pdf name is
                    ' blank, both name and spec fall back to A011 and A012.
                    If lstU000_U040_Kijyun_01(rec01.RecNo).U040_A001_明細ID.StartsWith("B3K") Then
                        str名称_rec = clsData.PrmGet(lstU000_U040_Kijyun_01(rec01.RecNo).U040_M900_M_予備2, "pdf名称")
                        str規格_rec = clsData.PrmGet(lstU000_U040_Kijyun_01(rec01.RecNo).U040_M900_M_予備2, "pdf規格")
                    End If
                    If String.IsNullOrWhiteSpace(str名称_rec) Then
                        str名称_rec = clsData.PrmGet(lstU000_U040_Kijyun_01(rec01.RecNo).U040_M032_M_予備1, "A011")
                        str規格_rec = clsData.PrmGet(lstU000_U040_Kijyun_01(rec01.RecNo).U040_M032_M_予備1, "A012")
                    End If
                    Dim str単位_rec As String = lstU000_U040_Kijyun_01(rec01.RecNo).U040_A014_単位

                    '編集があった場合
                    If Not String.IsNullOrWhiteSpace(get編集_名称規格単位_取得("名称_編集", lstU000_U040_Kijyun_01(rec01.RecNo).U040_M900_M_予備2)) Then
                        str名称_rec = get編集_名称規格単位_取得("名称_編集", lstU000_U040_Kijyun_01(rec01.RecNo).U040_M900_M_予備2)
                    End If
                    If Not String.IsNullOrWhiteSpace(get編集_名称規格単位_取得("規格_編集", lstU000_U040_Kijyun_01(rec01.RecNo).U040_M900_M_予備2)) Then
                        str規格_rec = get編集_名称規格単位_取得("規格_編集", lstU000_U040_Kijyun_01(rec01.RecNo).U040_M900_M_予備2)
                    End If
                    If Not String.IsNullOrWhiteSpace(get編集_名称規格単位_取得("単位_編集", lstU000_U040_Kijyun_01(rec01.RecNo).U040_M900_M_予備2)) Then
                        str単位_rec = get編集_名称規格単位_取得("単位_編集", lstU000_U040_Kijyun_01(rec01.RecNo).U040_M900_M_予備2)
                    End If

                    ' Full-width and half-width spaces are removed only for the special-item test
                    ' and the 諸雑費 or 雑材料 unit test. The name comparison still uses the unstripped
                    ' values.
                    Dim str名称_発注図書 As String = Replace(Replace(str名称, "　", ""), " ", "")
                    Dim str名称_積算 As String = Replace(Replace(str名称_rec, "　", ""), " ", "")
                    Dim str特殊条件 As String = "諸雑費,雑材料,その他"

                    Dim str特殊単位 As String = "式,％,%"
                    Dim BlSP単位00 As Boolean = False
                    Dim BlSP単位01 As Boolean = False
                    ' A row is a special item when its name contains 諸雑費, 雑材料 or その他 and its unit
                    ' contains 式, ％ or %, or when its 明細ID starts with D08J. In VB, And binds
                    ' tighter than Or, so the D08J test stands alone. A 区分 A ordering row already
                    ' carries the unit 式.
                    For Each str特殊単位_item As String In Strings.Split(str特殊単位, ",")
                        For Each str特殊条件_item As String In Strings.Split(str特殊条件, ",")
                            If str名称_発注図書.Contains(str特殊条件_item) And str単位.Contains(str特殊単位_item) Or lstU000_U040_Kijyun_00(rec00.RecNo).U040_A001_明細ID.StartsWith("D08J") Then
                                BlSP単位00 = True
                            End If
                            If str名称_積算.Contains(str特殊条件_item) And str単位_rec.Contains(str特殊単位_item) Or lstU000_U040_Kijyun_01(rec01.RecNo).U040_A001_明細ID.StartsWith("D08J") Then
                                BlSP単位01 = True
                            End If
                            If BlSP単位00 And BlSP単位01 Then
                                Exit For
                            End If
                        Next
                        If BlSP単位00 And BlSP単位01 Then
                            Exit For
                        End If
                    Next
                    ' Only pairs that are both special or both ordinary are compared. A mixed pair
                    ' is skipped, so it can never become the match.
                    If (BlSP単位00 And BlSP単位01) OrElse (BlSP単位00 = False And BlSP単位01 = False) Then
                        ' The marks are reset for each candidate, so a result from an earlier
                        ' candidate doesn't carry over.
                        str名規 = "" : str単位比較 = "" : str数量 = ""
                        ' Pass 0 requires an exact match of the trimmed, full-width name and spec.
                        ' Pass 1 runs the name check only if pass 0 failed, using keyword
                        ' conversion and 比較_名規. Unit and quantity are evaluated in both passes.
                        For i As Integer = 0 To 1

                            ' An item missing from チェック_比較項目 keeps the mark "", and "" doesn't
                            ' block a match.
                            If dicPrm("チェック_比較項目").contains("名規") = True Then
                                If i = 0 Then
                                    ' Converting both sides to full width makes half-width and
                                    ' full-width forms of the same text compare equal.
                                    If Strings.StrConv(str名称.Trim, vbWide) = Strings.StrConv(str名称_rec.Trim, vbWide) And Strings.StrConv(str規格.Trim, vbWide) = Strings.StrConv(str規格_rec.Trim, vbWide) Then
                                        str名規 = "○"
                                    End If
                                Else
                                    If Not str名規.Contains("○") Then
                                        ' The candidate's name and spec are converted the same way
                                        ' as the ordering row's, so both go to 比較_名規 in one form.
                                        str名称_rec = clsData.KeywordHenkanToKey(str名称_rec)
                                        str規格_rec = clsData.KeywordHenkanToKey(str規格_rec)

                                        ' Ordering "質量60~80kg" and estimate "質量60~100kg", in
                                        ' either order, are treated as the same spec by rewriting
                                        ' both. str規格 belongs to the ordering row, so the rewrite
                                        ' stays in effect for the later candidates of this row.
                                        If Strings.StrConv(str名称, vbWide).Contains("タンパ") And Strings.StrConv(str名称_rec, vbWide).Contains("タンパ") Then
                                            '特別処理 タンパ
                                            If (Strings.StrConv(str規格, vbNarrow).Contains("質量60~80kg") And Strings.StrConv(str規格_rec, vbNarrow).Contains("質量60~100kg")) _
                                                Or (Strings.StrConv(str規格, vbNarrow).Contains("質量60~100kg") And Strings.StrConv(str規格_rec, vbNarrow).Contains("質量60~80kg")) Then
                                                str規格 = "質量60～80kg"
                                                str規格_rec = "質量60～80kg"
                                            End If
                                        End If
                                        ' Two special items count as the same name whatever their
                                        ' text.
                                        If BlSP単位00 And BlSP単位01 Then
                                            str名規 = "○"
                                        ElseIf BlSP単位00 = False And BlSP単位01 = False Then
                                            If 比較_名規(str名称, str規格, str名称_rec, str規格_rec, dicPrm) Then
                                                str名規 = "○"
                                            Else
                                                str名規 = "×"
                                                ' On a mismatch between a パトロ ordering node and a
                                                ' スタンド candidate, the candidate's ID is written into
                                                ' rec00.Item as ID=. That Item is the base of the
                                                ' result string built after the scan, so the ID
                                                ' stays.
                                                If Strings.StrConv(rec00.Text, vbWide).Contains("パトロ") AndAlso Strings.StrConv(rec01.Text, vbWide).Contains("スタンド") Then
                                                    rec00.Item = clsData.PrmSet(rec00.Item, "ID=" & rec01.ID)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            '単位
                            If dicPrm("チェック_比較項目").contains("単位") = True Then
                                ' A blank ordering unit gives "△" rather than "×", so it doesn't
                                ' prevent a match.
                                If String.IsNullOrWhiteSpace(str単位) Then
                                    str単位比較 = "△"
                                ElseIf Not str単位比較.Contains("○") Then
                                    If str名称_発注図書 Is Nothing Then str名称_発注図書 = ""
                                    If str名称_積算 Is Nothing Then str名称_積算 = ""
                                    ' For 諸雑費 or 雑材料 pairs, or a 諸雑費 row against a candidate whose
                                    ' text starts with D08J, a ％ unit on the ordering side is
                                    ' treated as ％ on the candidate too. This happens when the
                                    ' candidate's unedited unit lacks ％.
                                    If (str名称_発注図書.Contains("諸雑費") And str名称_積算.Contains("諸雑費")) _
                                       OrElse (str名称_発注図書.Contains("雑材料") And str名称_積算.Contains("雑材料")) _
                                       OrElse (str名称_発注図書.Contains("諸雑費") And rec01.Text.StartsWith("D08J")) Then
                                        If Strings.StrConv(str単位, vbWide).Contains("％") Then
                                            If lstU000_U040_Kijyun_01(rec01.RecNo).U040_A014_単位.Contains("％") = False Then
                                                str単位_rec = "％"
                                            End If
                                        End If
                                    End If

                                    If 比較_単位(str単位, str単位_rec) Then
                                        str単位比較 = "○"
                                    Else
                                        str単位比較 = "×"
                                    End If
                                End If
                            End If
                            If dicPrm("チェック_比較項目").contains("数量") = True Then
                                ' A zero ordering quantity gives "△" and is not compared. 区分 A
                                ' rows never reach here with zero, because their quantity was set
                                ' to 1.
                                If decSuryo = 0 Then
                                    str数量 = "△"
                                ElseIf Not str数量.Contains("○") Then
                                    Dim decSuryo_rec As Decimal = lstU000_U040_Kijyun_01(rec01.RecNo).U040_C010_数量
                                    ' For a 諸雑費 pair where only the ordering side is in ％, the
                                    ' candidate's 係数 is scaled to a percentage. For example, 0.03
                                    ' becomes 3 and matches an ordering quantity of 3.
                                    If str名称.Contains("諸雑費") And str名称_rec.Contains("諸雑費") Then
                                        '係数と単位比較
                                        If lstU000_U040_Kijyun_01(rec01.RecNo).U040_C020_係数 IsNot Nothing AndAlso Strings.StrConv(str単位, vbWide).Contains("％") _
                                       And Not Strings.StrConv(lstU000_U040_Kijyun_01(rec01.RecNo).U040_A014_単位, vbWide).Contains("％") Then
                                            decSuryo_rec = lstU000_U040_Kijyun_01(rec01.RecNo).U040_C020_係数 * 100
                                        End If
                                    End If
                                    ' Quantity is judged only after the name matched in pass 0, or
                                    ' after both name and unit matched in pass 1. Otherwise its
                                    ' mark keeps its earlier value.
                                    If (i = 0 And str名規 = "○") Or (i = 1 And str名規 = "○" And str単位比較 = "○") Then
                                        If decSuryo = decSuryo_rec Then
                                            str数量 = "○"
                                        Else
                                            '総括表用数量
                                            If lstU000_U040_Kijyun_01(rec01.RecNo).U040_C050_総括表用数量.Value = decSuryo Then
                                                str数量 = "○"
                                            Else
                                                str数量 = "×"
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next

                        ' "△" and "" both count as acceptable, so only an explicit "×" rejects a
                        ' candidate.
                        If str数量.Contains("×") = False And str名規.Contains("×") = False And str単位比較.Contains("×") = False Then
                            rec00_積算 = rec01
                            Be_同定 = True
                            Exit For
                        End If
                    End If
                Next

                ' The marks are merged into the node's existing parameter string with PrmSet,
                ' keeping its other keys.
                Dim str比較文字 As String = rec00.Item
                str比較文字 = clsData.PrmSet(str比較文字, "数量=" & str数量)
                str比較文字 = clsData.PrmSet(str比較文字, "名規=" & str名規)
                str比較文字 = clsData.PrmSet(str比較文字, "単位=" & str単位比較)
                ' An existing 比較=× on the node is kept, even when this pass found a match.
                If Be_同定 = False Or clsData.PrmGet(str比較文字, "比較") = "×" Then
                    str比較文字 = clsData.PrmSet(str比較文字, "比較=×")
                Else
                    str比較文字 = clsData.PrmSet(str比較文字, "比較=○")
                End If
                '名称違い
                If str単位比較 = "○" Then
                    ' The icon's first character decides whether to descend. When there is no
                    ' icon, any "A" anywhere in Item is treated as icon A.
                    Dim strアイコン As String = clsData.PrmGet((rec00.Item), "アイコン")
                    If Not String.IsNullOrWhiteSpace(strアイコン) Then
                        strアイコン = strアイコン.Substring(0, 1)
                    Else
                        If rec00.Item.Contains("A") Then
                            strアイコン = "A"
                        End If
                    End If
                    Dim clsKens As New ViewModel_Kensaku
                    Dim str文字1 As String = clsKens.MojiSeiri_Itigenka(rec00.Text)
                    Dim str文字2 As String = clsKens.MojiSeiri_Itigenka(rec00_積算.Text)

                    ' Children are compared only for non-A nodes with children whose first child
                    ' has no 比較 value yet. That check keeps an already compared subtree from being
                    ' compared again.
                    If rec00.Children.Count > 0 And strアイコン <> "A" Then
                        '項目、単位合っている場合、名称違いのため、下の階層の詳細データを比較する
                        If String.IsNullOrWhiteSpace(clsData.PrmGet(rec00.Children(0).Item, "比較")) Then
                            Dim Be_同定子要素あり As Boolean = False
                            ' The method descends when the names matched and both nodes have the
                            ' same number of children. For バックホウ nodes it also descends, paired
                            ' with the last estimate child whose normalised text contains バックホウ.
                            If str名規 = "○" And rec00.Children.Count = rec00_積算.Children.Count Then
                                Be_同定子要素あり = True
                            ElseIf str文字1.Contains("バックホウ") Then

                                For Each rec01_1 As TreeView_Model In recTreeview_01.Children
                                    If clsKens.MojiSeiri_Itigenka(rec01_1.Text).Contains("バックホウ") Then
                                        Be_同定子要素あり = True
                                        rec00_積算 = rec01_1
                                    End If
                                Next
                            End If
                            ' The recursive call's return value is ignored. Its effect comes back
                            ' through the children's 比較 marks, which are read next.
                            If Be_同定子要素あり Then
                                比較_発注図書_積算(rec00, rec00_積算, lstU000_U040_Kijyun_00, lstU000_U040_Kijyun_01, dicPrm)
                            End If
                        End If
                    End If
                End If

                ' Any child marked 比較=× turns this node's result into ×, even when the node itself
                ' matched.
                If rec00.Children.Count > 0 Then
                    For Each rec00_0 As TreeView_Model In rec00.Children
                        If clsData.PrmGet((rec00_0.Item), "比較") = "×" Then
                            str比較文字 = clsData.PrmSet(str比較文字, "比較=×")
                            Exit For
                        End If
                    Next
                End If
                ' ID_積算 is written only when the matched node has a positive ID.
                If rec00_積算.ID > 0 Then
                    str比較文字 = clsData.PrmSet(str比較文字, "ID_積算=" & rec00_積算.ID.ToString)
                End If

                rec00.Item = str比較文字

                ' A "×" on any child is copied onto the parent tree node. The caller can therefore
                ' see a failure one level up without rescanning.
                If clsData.PrmGet((rec00.Item), "比較") = "×" Then
                    recTreeview_00.Item = clsData.PrmSet((recTreeview_00.Item), "比較=×")
                End If
            Next
            Return True
        Catch ex As Exception
            ' Items already updated in earlier iterations keep their new values. The error is
            ' logged to both the event log and the file log.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Loose name and spec match used when the exact match fails. Several tests must all pass: the
    ''' T- numbers, the パトロ－ル keyword, and the numbers in the normalised text. Each number in the
    ''' first text needs an equal number in the second. Exceptions return False.
    ''' </summary>
    Private Function 比較_名規(str名称1 As String, str規格1 As String, str名称2 As String, str規格2 As String, dicPrm As Dictionary(Of String, Object)) As Boolean
        Try
            Dim clsKens As New ViewModel_Kensaku

            Dim str文字1_主 As String = str名称1 & " " & str規格1
            Dim str文字2_主 As String = str名称2 & " " & str規格2
            str文字1_主 = clsKens.MojiSeiri_Itigenka(str文字1_主, "空白許可")
            str文字2_主 = clsKens.MojiSeiri_Itigenka(str文字2_主, "空白許可")

            ' The digits right after the first "T-" must be identical. For example, "T-25A"
            ' against "T-20" compares "25" with "20" and fails. When only the first name has T-,
            ' its digits are compared with "".
            If str名称1.IndexOf("T-") > -1 Then
                Dim strNo1 As String = "", strNo2 As String = ""
                For no As Integer = str名称1.IndexOf("T-") + 2 To str名称1.Length - 1
                    If IsNumeric(str名称1.Substring(no, 1)) = False Then Exit For
                    strNo1 &= str名称1.Substring(no, 1)
                Next
                If str名称2.IndexOf("T-") > -1 Then
                    For no As Integer = str名称2.IndexOf("T-") + 2 To str名称2.Length - 1
                        If IsNumeric(str名称2.Substring(no, 1)) = False Then Exit For
                        strNo2 &= str名称2.Substring(no, 1)
                    Next
                End If
                If strNo1 <> strNo2 Then Return False
            End If

            str名称1 = Replace(str名称1, "　", "")
            str名称1 = Replace(str名称1, " ", "")
            str規格1 = Replace(str規格1, "　", "")
            str規格1 = Replace(str規格1, " ", "")

            'キーワード:パトロ－ル
            '名称に存在
            Dim Be_キーワードOK As Boolean
            Dim str名称キーワード As String = ""
            str名称キーワード = "パトロ－ル"
            ' The パトロ－ル test fails when exactly one side contains the keyword.
            Be_キーワードOK = 比較_キーワード判定_1(str名称キーワード, str文字1_主, str文字2_主)

            If 比較_キーワード判定("", str文字1_主, str文字2_主) And Be_キーワードOK Then
                Return True
            End If


            ' The first "□" is removed along with the four characters after it, but only when
            ' those four form a number. Every copy of that same five-character string is removed.
            If (str文字1_主.IndexOf("□") > -1 AndAlso str文字1_主.Length - str文字1_主.IndexOf("□") > 4) AndAlso IsNumeric(str文字1_主.Substring(str文字1_主.IndexOf("□") + 1, 4)) Then
                str文字1_主 = Strings.Replace(str文字1_主, "□" & str文字1_主.Substring(str文字1_主.IndexOf("□") + 1, 4), "")
            End If
            If (str文字2_主.IndexOf("□") > -1 AndAlso str文字2_主.Length - str文字2_主.IndexOf("□") > 4) AndAlso IsNumeric(str文字2_主.Substring(str文字2_主.IndexOf("□") + 1, 4)) Then
                str文字2_主 = Strings.Replace(str文字2_主, "□" & str文字2_主.Substring(str文字2_主.IndexOf("□") + 1, 4), "")
            End If

            Dim strNum1 As String() = {""}
            Dim strNum2 As String() = {""}
            Dim clsMath As New SkClasses.Common.SkStringMath.SkStringMath
            ' The markers are made of "j", StrSuti("D2", i) for i from 0 to 10, and "=", converted
            ' to full width. Each is replaced with a space, so its characters don't join the
            ' numbers extracted next.
            For i As Integer = 0 To 10
                str文字1_主 = Strings.Replace(str文字1_主, Strings.StrConv("j" & clsMath.StrSuti("D2", i) & "=", vbWide), " ")
                str文字2_主 = Strings.Replace(str文字2_主, Strings.StrConv("j" & clsMath.StrSuti("D2", i) & "=", vbWide), " ")
            Next
            clsKens.GetHacyuJyokenValue_数値取り出し(str文字1_主, strNum1)
            clsKens.GetHacyuJyokenValue_数値取り出し(str文字2_主, strNum2)

            Dim BeNumeric_Com1 As Boolean = False
            Dim intCount1 As Integer = strNum1.Count
            Dim intCount2 As Integer = strNum2.Count
            ' Both arrays start as a single blank element. A blank-only first array means there
            ' are no numbers to check, which passes.
            If strNum1.Count = 0 OrElse (strNum1.Count = 1 AndAlso String.IsNullOrWhiteSpace(strNum1(0))) Then
                BeNumeric_Com1 = True
            Else
                ' Each non-blank number in the first text needs an equal decimal value in the
                ' second. For example, {60, 80} against {60, 100} fails on 80. Extra numbers in
                ' the second text are not checked.
                For Each str数字1 As String In strNum1
                    If String.IsNullOrWhiteSpace((str数字1)) = False Then
                        BeNumeric_Com1 = False
                        For Each str数字2 As String In strNum2
                            If Not String.IsNullOrWhiteSpace((str数字2)) Then

                                If IsNumeric(str数字1) = True And IsNumeric(str数字2) = True Then
                                    If CDec(str数字1) = CDec(str数字2) Then
                                        BeNumeric_Com1 = True
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                        If BeNumeric_Com1 = False Then Exit For
                    End If
                Next
            End If
            ' Both the keyword test and the number test must hold. Beyond that, the name text
            ' itself is not compared here.
            If Be_キーワードOK = False Or BeNumeric_Com1 = False Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' The keyword string holds groups split by "[;]", which act as OR, and items split by "[,]".
    ''' It returns True at the first passing group. The flag is reset to True for each item, so a
    ''' group's result is set by its last item alone. A blank group sets the flag to False.
    ''' </summary>
    Private Function 比較_キーワード判定(ByVal strキーワード As String, str文字列1 As String, str文字列2 As String) As Boolean
        Try
            ' Full-width spaces become half-width, and one pass collapses double spaces.
            strキーワード = Strings.Replace(strキーワード, "　", " ")
            strキーワード = Strings.Replace(strキーワード, "  ", " ")
            Dim strWord As String()
            strWord = Strings.Split(strキーワード, "[;]")
            Dim be条件判定OK As Boolean = True
            For Each str条件 As String In strWord

                If String.IsNullOrWhiteSpace(str条件) Then
                    be条件判定OK = False
                Else
                    For Each strWordItem As String In Strings.Split(str条件, "[,]")
                        be条件判定OK = True
                        If str文字列1.Contains(strWordItem) = False Then be条件判定OK = False
                        If str文字列2.Contains(strWordItem) = False Then be条件判定OK = False
                    Next
                    If (be条件判定OK) Then
                        Return True
                    End If
                End If
            Next
            Return be条件判定OK
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns False when one string contains the whole keyword and the other doesn't, and True
    ''' otherwise. For example, "パトロ－ルカー" against "散水車" gives False. The test uses the whole
    ''' keyword, not the split items.
    ''' </summary>
    Private Function 比較_キーワード判定_1(ByVal strキーワード As String, str文字列1 As String, str文字列2 As String) As Boolean
        Try
            'キーワード　;（or) ,(and)
            strキーワード = Strings.Replace(strキーワード, "ー", "－")
            strキーワード = Strings.Replace(strキーワード, "  ", " ")
            Dim strWord As String()
            strWord = Strings.Split(strキーワード, "[;]")
            Dim be条件判定OK As Boolean = True
            For Each str条件 As String In strWord
                If Not String.IsNullOrWhiteSpace(str条件) Then
                    For Each strWordItem As String In Strings.Split(str条件, "[,]")
                        be条件判定OK = True
                        If ((Not String.IsNullOrWhiteSpace(str文字列1) And Not String.IsNullOrWhiteSpace(str文字列2) AndAlso str文字列1.Contains(strキーワード)) _
                                Or str文字列2.Contains(strキーワード)) _
                                AndAlso (Not str文字列1.Contains(strキーワード) Or Not str文字列2.Contains(strキーワード)) Then
                            Return False
                        End If
                    Next
                End If
            Next
            Return be条件判定OK
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' Unlike the other helpers, a failure here also shows a message box with the full
            ' exception.
            MessageBox.Show("比較_キーワード判定_1 に失敗しました" & vbCrLf & ex.ToString)
            Return False
        End Try
    End Function
End Class
