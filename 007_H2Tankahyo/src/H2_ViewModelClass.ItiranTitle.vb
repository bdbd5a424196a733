' Builds the 一覧 list for a unit price table and turns matching condition-detail rows into visible
' 一覧 selectors whose title has the form kubun_name の一覧. The list comes either from the 一覧_選択
' setting (filtered, normalized to kubun and base-code pairs, and deduplicated) or from the plain
' 一覧 setting, and may be extended with a 治山労務 entry when that feature applies. Each list item is
' screened against the correction mode, zero prices and the condition rows. Its key is then
' resolved through the gdicT055 names, after which the first Jyoken_Meisai row with a blank or
' equal title is claimed. The method also writes to the shared gdicT055, gdicT010 and gdic参照コード
' dictionaries and to dic設定 itself, and any exception is logged and reported in a message box
' rather than rethrown.
Imports System.Windows
Imports SkClasses.Common
Imports SkClasses.Common.SkStringMath
Imports H2Classes.Model

Partial Public Class H2_ViewModelClass


    ''' <summary>
    ''' lstJyokenMeisai rows are changed in place (CbxDisp, タイトル, 備考). dic設定 is read with late
    ''' binding, so its Object values are used directly as strings and numbers, and its 一覧 and
    ''' 治山労務選択機能使用フラグ entries may be rewritten for the caller.
    ''' </summary>
    Public Sub jyokenItiranTitle(lstJyoken As List(Of JyokenClass),
                                 ByRef lstJyokenMeisai As List(Of Jyoken_Meisai),
                                 lstKisoTanka As List(Of KisoTanka),
                                 lstTankahyouMeisai As List(Of Tankahyou_Meisai),
                                 dic設定 As Dictionary(Of String, Object))

        Try
            ' With no table detail rows, no key can be resolved to a kubun or code, so nothing is
            ' done and no row is touched.
            If lstTankahyouMeisai.Count = 0 Then
                Exit Sub
            End If

            Dim cStrData As New SkStringData
            Dim cDic As New Dictionary
            Dim cSP As New H2_SP_JyokenJIdo

            Dim lst一覧 As String() = {}

            ' The selection list is used only when it holds the "[:]" separator and not the
            ' mixed-condition message; otherwise the plain 一覧 setting is used.
            If Not String.IsNullOrWhiteSpace(dic設定("一覧_選択")) _
                AndAlso dic設定("一覧_選択").contains("[:]") = True _
                AndAlso dic設定("一覧_選択").contains("一覧条件が混在しているため") = False Then

                lst一覧 = Split(dic設定("一覧_選択"), ",")

                ' Drops each selection item whose key equals the second "[,]" segment of some
                ' condition row's 選択条件. Cleared items add neither text nor a comma, so the rebuilt
                ' string has no empty entries between commas.
                If gblnEH公土研 = False Then
                    Dim str一覧 As String = ""
                    For Each strItems In lst一覧
                        For Each jmei In lstJyokenMeisai
                            If Split(jmei.選択条件, "[,]").Count > 1 Then
                                If Split(strItems, "=")(0) = Split(jmei.選択条件, "[,]")(1) Then
                                    strItems = ""
                                End If
                            End If
                        Next
                        If Not String.IsNullOrWhiteSpace(strItems) AndAlso Not String.IsNullOrWhiteSpace(str一覧) Then
                            str一覧 = str一覧 & ","
                        End If
                        str一覧 = str一覧 & strItems
                    Next
                    lst一覧 = Split(str一覧, ",")
                End If

                ' Maps each item, keyed by its trimmed key plus its index so repeated keys stay
                ' distinct, to a kubun_basecode pair, where the base code is SPKijyun_Code after
                ' コード_先頭3バイト削除. For example, "AB=x" and "XYZ123=y" both map to "AB_XYZ123" when
                ' one detail row has SPkubun AB and base code XYZ123, which makes them duplicates
                ' below.
                Dim dic_一覧 As New Dictionary(Of String, String)
                For i = 0 To lst一覧.Count - 1
                    Dim 一覧 = lst一覧(i)
                    Dim str項目 = Split(一覧, "=")(0).Trim
                    Dim str条件コード As String = ""
                    ' A key longer than two characters is a base code looked up for its kubun; if
                    ' no row matches, str条件コード stays empty and the pair becomes "_" plus the key.
                    If str項目.Length > 2 Then
                        For Each tmei In lstTankahyouMeisai
                            If コード_先頭3バイト削除(cStrData.PrmGet(tmei.M900, "SPKijyun_Code")) = str項目 Then
                                str条件コード = cStrData.PrmGet(tmei.M900, "SPkubun")
                                Exit For
                            End If
                        Next
                    Else
                        ' A short key is a kubun looked up for its base code; with no match the
                        ' pair becomes the kubun twice, joined by "_".
                        str条件コード = str項目
                        For Each tmei In lstTankahyouMeisai
                            If cStrData.PrmGet(tmei.M900, "SPkubun") = str条件コード Then
                                str項目 = コード_先頭3バイト削除(cStrData.PrmGet(tmei.M900, "SPKijyun_Code"))
                                Exit For
                            End If
                        Next
                    End If
                    dic_一覧.Add(Split(一覧, "=")(0).Trim & "_" & CStr(i), str条件コード & "_" & str項目)
                Next

                Dim dic_一覧_削除 As New Dictionary(Of String, String)
                cDic.dicCopy(dic_一覧_削除, dic_一覧)

                ' The loop reads from the copy and removes from dic_一覧, since removing from a
                ' dictionary while enumerating it throws. A key of two characters or fewer is
                ' the short kubun form; such an entry is dropped whenever another kept entry
                ' resolves to the same kubun and base-code pair, so the longer base-code form
                ' is the one kept.
                For i = 0 To lst一覧.Count - 1
                    Dim str一覧値 As String = ""
                    str一覧値 = dic_一覧_削除(Split(lst一覧(i), "=")(0).Trim & "_" & CStr(i))
                    Dim str一覧キー As String = ""
                    str一覧キー = Split(lst一覧(i), "=")(0).Trim & "_" & CStr(i)
                    For Each kvp In dic_一覧_削除
                        If str一覧値 = kvp.Value AndAlso str一覧キー <> kvp.Key AndAlso dic_一覧.ContainsKey(str一覧キー) Then
                            If Split(kvp.Key, "_")(0).Length <= 2 Then
                                dic_一覧.Remove(kvp.Key)
                            End If
                        End If
                    Next
                Next

                ' Kept items are rejoined in their original order with vbCrLf, then split and
                ' joined again with commas.
                Dim str一覧_後 As String = ""
                For i = 0 To lst一覧.Count - 1
                    If dic_一覧.ContainsKey(Split(lst一覧(i), "=")(0).Trim & "_" & CStr(i)) Then
                        If Not String.IsNullOrWhiteSpace(str一覧_後) Then
                            str一覧_後 = str一覧_後 & vbCrLf
                        End If
                        str一覧_後 = str一覧_後 & lst一覧(i)
                    End If
                Next
                lst一覧 = Split(str一覧_後, vbCrLf)

                Dim str一覧項目数変更後 As String = ""
                str一覧項目数変更後 = Join(lst一覧, ",")

                'PGM追加 タイトルに関係なく移動する項目 2024/02/29
                For Each str1 As String In Split(dic設定("一覧"), ",")
                    ' Entries of the plain 一覧 setting starting with "K" are appended after the
                    ' selection items, whatever the selection holds.
                    If str1.StartsWith("K") Then
                        If Not String.IsNullOrWhiteSpace(str一覧項目数変更後) Then
                            str一覧項目数変更後 = str一覧項目数変更後 & ","
                        End If
                        str一覧項目数変更後 = str一覧項目数変更後 & str1
                    End If
                Next

                lst一覧 = Split(str一覧項目数変更後, ",")
            Else
                lst一覧 = Split(dic設定("一覧"), ",")
            End If

            Dim flg治山労務 = False
            ' When lstJyoken is Nothing or empty, the list is emptied at the end of this block, so
            ' the item loop below does nothing.
            If lstJyoken IsNot Nothing AndAlso lstJyoken.Count > 0 Then
                ' Only the first "|" segment of the flag setting decides whether the feature is
                ' configured; a Nothing or blank first attribute leaves flg治山労務 False.
                Dim cod As String() = cStrData.ParameterCenter属性名配列(Split(dic設定("治山労務選択機能使用フラグ"), "|")(0))
                If cod IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(cod(0)) Then
                    Dim flg民由来の公有水面埋立工事の場合 = False
                    For Each tmei In lstTankahyouMeisai
                        ' The feature needs at least one detail row whose SPKijyun_Code contains
                        ' this code; without one, the flag stays False.
                        If cStrData.PrmGet(tmei.M900, "SPKijyun_Code").Contains("D081010200000000000000") Then
                            flg民由来の公有水面埋立工事の場合 = True
                        End If
                    Next
                    If flg民由来の公有水面埋立工事の場合 = False Then
                        flg治山労務 = False
                    Else
                        For Each cod名 As String In Split(dic設定("治山労務選択機能使用フラグ"), "|")
                            Dim strCode = cStrData.ParameterCenter値取出(dic設定("歩掛年月"), cod名, cod, "コード")
                            ' A four-character strCode always passes. A longer one passes when its
                            ' text after the fourth character is a prefix of gstr単価表コード after its
                            ' fourth character. Each "|" segment that passes appends one more
                            ' entry.
                            If strCode.Length = 4 OrElse (strCode.Length >= 4 AndAlso gstr単価表コード.Substring(4).StartsWith(strCode.Substring(4))) Then
                                flg治山労務 = True
                                Dim str工種コード = ""
                                For Each tmei In lstTankahyouMeisai
                                    If cStrData.PrmGet(tmei.M900, "SPKijyun_DCode").Length > 3 AndAlso
                                    cStrData.PrmGet(tmei.M900, "SPKijyun_DCode").Substring(3) = "D081010200000000000000" Then
                                        str工種コード = cStrData.PrmGet(tmei.M900, "spKubun")
                                        If Not String.IsNullOrWhiteSpace(dic設定("一覧")) Then
                                            dic設定("一覧") = dic設定("一覧") & ","
                                        End If
                                        ' Appends kubun=D0 plus the code to the 一覧 setting in
                                        ' dic設定, so the change persists for the caller; if no row
                                        ' has that SPKijyun_DCode after its first three
                                        ' characters, nothing is appended.
                                        dic設定("一覧") = dic設定("一覧") & str工種コード & "=" & "D0 D081010200000000000000"
                                        Exit For
                                    End If
                                Next
                                ' lst一覧 is rebuilt from the whole 一覧 setting, which replaces any
                                ' list built from 一覧_選択 above.
                                lst一覧 = Split(dic設定("一覧"), ",")
                            End If
                        Next
                    End If
                End If
            Else
                lst一覧 = {}
            End If

            Dim str補正区分 As String = ""
            ' When several １日未満補正 rows exist, the last one sets the mode; within one row, 材料費のみ
            ' wins because it is tested second.
            For Each jmei In (From c In lstJyokenMeisai Where c.タイトル = "１日未満補正")
                If jmei.選択条件.Contains("機械費、労務費のみ") Then str補正区分 = "機械費、労務費のみ"
                If jmei.選択条件.Contains("材料費のみ") Then str補正区分 = "材料費のみ"
            Next

            For Each strA In lst一覧
                ' Items are skipped by value prefix: D or B values under 機械費、労務費のみ, and H values
                ' under 材料費のみ. For three table codes compared without their first four characters,
                ' an item is also skipped when any detail row whose SPKubun equals its first two
                ' characters has a 比較単価 of zero.
                If (str補正区分 = "機械費、労務費のみ") AndAlso
                    Split(strA, "=").Count > 1 AndAlso
                    (Split(strA, "=")(1).StartsWith("D") OrElse Split(strA, "=")(1).StartsWith("B")) Then
                    Continue For
                ElseIf (str補正区分 = "材料費のみ") AndAlso
                    Split(strA, "=").Count > 1 AndAlso
                    Split(strA, "=")(1).StartsWith("H") Then
                    Continue For
                ElseIf (gstr単価表コード.Contains("B3K00006-310070-00".Substring(4)) Or
                        gstr単価表コード.Contains("B3K00001-211410-00".Substring(4)) Or
                        gstr単価表コード.Contains("B3K00002-223110-00".Substring(4))) Then
                    '一覧にある要素の単価が0なら表示しない
                    If (From c In lstTankahyouMeisai
                        Let braA = cStrData.PrmGet(c.M900, "SPKubun")
                        Where strA.Length > 2 AndAlso
                              strA.Substring(0, 2) = braA AndAlso
                              c.比較単価 = 0).Any Then
                        Continue For
                    End If
                End If

                ' Takes the base code of the first detail row whose SPKubun equals the item key.
                ' The item is skipped when a condition row with more than two "[,]" segments in
                ' 選択条件_データ has a non-blank second segment contained in that base code; when no row
                ' matches, the base code is empty and the item is kept.
                If gblnEH公土研 = False Then
                    '単価表に一覧の施工が存在しなければ表示しない
                    Dim bln一覧存在チェック As Boolean = True
                    Dim str一覧 As String = Split(strA, "=")(0)
                    Dim str施工コード As String = ""
                    For Each Tmei In lstTankahyouMeisai
                        If cStrData.PrmGet(Tmei.M900, "SPKubun") = str一覧 Then
                            str施工コード = コード_先頭3バイト削除(cStrData.PrmGet(Tmei.M900, "SPKijyun_Code"))
                            Exit For
                        End If
                    Next
                    For Each jmei In lstJyokenMeisai
                        If Split(jmei.選択条件_データ, "[,]").Count > 2 Then
                            If Not String.IsNullOrWhiteSpace(Split(jmei.選択条件_データ, "[,]")(1)) AndAlso
                                str施工コード.Contains(Split(jmei.選択条件_データ, "[,]")(1)) Then
                                bln一覧存在チェック = False
                                Exit For
                            End If
                        End If
                    Next

                    If bln一覧存在チェック = False Then
                        Continue For
                    End If
                End If

                ' This block runs for every item that gets this far, so the _1000 title and the
                ' _1001/_1002 names are rewritten each time, and a missing-price message can show
                ' once per item.
                If flg治山労務 = True Then
                    If Not gdicT055.ContainsKey("T055_D0 D081010200000000000000_1000") Then
                        gdicT055.Add("T055_D0 D081010200000000000000_1000", "治山労務の一覧")
                    Else
                        gdicT055("T055_D0 D081010200000000000000_1000") = "治山労務の一覧"
                    End If

                    ' When gblnH2Mode is set, each of the two codes is looked up and only a single
                    ' hit is used. Its T010 name and dicNo go to cSP.参照コードデータ取込_dicT010_dicT055,
                    ' and dic参照コードデータ is then stored under the code in gdic参照コード, replacing any
                    ' earlier value; lngCnt is shared by both calls.
                    If gblnH2Mode Then
                        Dim コード = ""
                        Dim str検索キー = "D081010200000000000000"
                        Dim lst As IEnumerable(Of KisoTanka) = KisoKensaku(str検索キー, lstKisoTanka, コード, dic設定)
                        Dim lngCnt = 0
                        If Not IsNothing(lst) AndAlso lst.Count = 1 Then
                            '単価表のT010の名称を取得する
                            Dim str名称 As String = gdicT010(lst.First.dicNo)
                            Dim dic参照コードデータ As String = ""
                            cSP.参照コードデータ取込_dicT010_dicT055(gdicT040, lst.First.dicNo, str名称, dic参照コードデータ, lngCnt, dic設定)
                            If gdic参照コード.ContainsKey(str検索キー) Then
                                gdic参照コード(str検索キー) = dic参照コードデータ
                            Else
                                gdic参照コード.Add(str検索キー, dic参照コードデータ)
                            End If
                        End If
                        str検索キー = "D081013100000000000000"
                        lst = KisoKensaku(str検索キー, lstKisoTanka, コード, dic設定)
                        If Not IsNothing(lst) AndAlso lst.Count = 1 Then
                            '単価表のT010の名称を取得する
                            Dim str名称 As String = gdicT010(lst.First.dicNo)
                            Dim dic参照コードデータ As String = ""
                            cSP.参照コードデータ取込_dicT010_dicT055(gdicT040, lst.First.dicNo, str名称, dic参照コードデータ, lngCnt, dic設定)
                            If gdic参照コード.ContainsKey(str検索キー) Then
                                gdic参照コード(str検索キー) = dic参照コードデータ
                            Else
                                gdic参照コード.Add(str検索キー, dic参照コードデータ)
                            End If
                        End If

                    End If

                    ' The single hit's dicNo selects the T010 name, which is stored under the same
                    ' _1001 key in both gdicT055 and gdicT010 so that lookups through either
                    ' dictionary find it.
                    Dim コード1 = ""
                    Dim str検索キー1 = "D081010200000000000000"
                    Dim lst1 As IEnumerable(Of KisoTanka) = KisoKensaku(str検索キー1, lstKisoTanka, コード1, dic設定)
                    If Not IsNothing(lst1) AndAlso lst1.Count = 1 Then
                        'ややこしいＤコードを普通作業員コードに変換する
                        Dim コード1A As String = lst1.First.dicNo
                        Dim str名称1A As String = gdicT010(コード1A)

                        '単価表のT055の名称を取得する
                        '単価表ファイル名は歩掛年月とkbnStrSekisanHyoukijunが同じであることが前提です。
                        'コード1Aの所がNothingの時、多分古い単価表を開いていると思われます。
                        If Not gdicT055.ContainsKey("T055_D0 D081010200000000000000_1001") Then
                            gdicT055.Add("T055_D0 D081010200000000000000_1001", str名称1A)
                        Else
                            gdicT055("T055_D0 D081010200000000000000_1001") = str名称1A
                        End If
                        If Not gdicT010.ContainsKey("T055_D0 D081010200000000000000_1001") Then
                            gdicT010.Add("T055_D0 D081010200000000000000_1001", str名称1A)
                        Else
                            gdicT010("T055_D0 D081010200000000000000_1001") = str名称1A
                        End If
                    Else
                        ' Clearing the flag setting in dic設定 affects later calls only; flg治山労務
                        ' stays True for the rest of this run.
                        MessageBox.Show("治山労務の一覧の指定がありますが、普通作業員の労務単価が存在しません。")
                        dic設定("治山労務選択機能使用フラグ") = ""
                    End If

                    ' コード1 is reused as the output argument; the name goes under the _1002 key,
                    ' and a lookup that is not a single hit clears the flag setting the same way.
                    str検索キー1 = "D081013100000000000000"
                    lst1 = KisoKensaku(str検索キー1, lstKisoTanka, コード1, dic設定)
                    If Not IsNothing(lst1) AndAlso lst1.Count = 1 Then
                        'ややこしいＤコードを山林砂防工コードに変換する
                        Dim コード2A As String = lst1.First.dicNo
                        Dim str名称2A As String = gdicT010(コード2A)

                        '単価表のT055の名称を取得する
                        '単価表ファイル名は歩掛年月とkbnStrSekisanHyoukijunが同じであることが前提です。
                        'コード2Aの所がNothingの時、多分古い単価表を開いていると思われます。
                        If Not gdicT055.ContainsKey("T055_D0 D081010200000000000000_1002") Then
                            gdicT055.Add("T055_D0 D081010200000000000000_1002", str名称2A)
                        Else
                            gdicT055("T055_D0 D081010200000000000000_1002") = str名称2A
                        End If
                        If Not gdicT010.ContainsKey("T055_D0 D081010200000000000000_1002") Then
                            gdicT010.Add("T055_D0 D081010200000000000000_1002", str名称2A)
                        Else
                            gdicT010("T055_D0 D081010200000000000000_1002") = str名称2A
                        End If
                    Else
                        MessageBox.Show("治山労務の一覧の指定がありますが、山林砂防工の労務単価が存在しません。")
                        dic設定("治山労務選択機能使用フラグ") = ""
                    End If

                End If


                ' Items without "=" are never matched against condition rows.
                If strA <> "" AndAlso Split(strA, "=").Count > 1 Then
                    '明細入れ替え用にstrA編集（直接入力と表の時、補正を挿入で使用する名前）
                    Dim strA_項目 As String

                    ' For values containing D0110302, when gblnEH公土研 is False, the item is skipped
                    ' if the auto-replace flag is 1 or if a 瀝青材料種類 row's first "[,]" segment
                    ' contains 各種 or なし.
                    If Not gblnEH公土研 AndAlso Split(strA, "=")(1).Contains("D0110302") Then
                        If dic設定("条件指定による明細自動置換機能使用フラグ") = 1 Then
                            Continue For
                        End If

                        'Jyoken_Meisai->選択条件＝="各種" or 選択条件＝="なし"→条件指定=アスファルト舗装工事(表層（再生）工)が存在する場合
                        Dim num As Integer = 0
                        For Each jmei In lstJyokenMeisai
                            If jmei.タイトル.Contains("瀝青材料種類") AndAlso
                                (Split(jmei.選択条件, "[,]")(0).Contains("各種") Or Split(jmei.選択条件, "[,]")(0).Contains("なし")) Then
                                num = 1
                                Exit For
                            End If
                        Next
                        If num = 1 Then
                            Continue For
                        End If

                    End If

                    strA_項目 = strA

                    For Each jmei In lstJyokenMeisai
                        ' strA is restored for every condition row because the "[:]" branch below
                        ' rewrites it.
                        strA = strA_項目

                        Dim strKey = ""
                        ' strKey is resolved in this order: the T055 _1000 name for the value,
                        ' then the one for the key, then the "[:]" split. For example, "AB=名称[:]D0
                        ' X" gives strKey "AB_名称" and strA "AB=D0 X" when T055_D0 X_1000 exists.
                        If gdicT055.ContainsKey("T055_" & Split(strA, "=")(1) & "_1000") Then
                            strKey = Split(strA, "=")(0) & "_" & Trim(gdicT055("T055_" & Split(strA, "=")(1) & "_1000"))
                        Else
                            If gdicT055.ContainsKey("T055_" & Split(strA, "=")(0) & "_1000") Then
                                strKey = Split(strA, "=")(0) & "_" & Trim(gdicT055("T055_" & Split(strA, "=")(0) & "_1000"))
                            Else
                                If Split(Split(strA, "=")(1), "[:]").Count > 1 AndAlso
                                   gdicT055.ContainsKey("T055_" & Split(Split(strA, "=")(1), "[:]")(1) & "_1000") Then
                                    strKey = Split(strA, "=")(0) & "_" & Split(Split(strA, "=")(1), "[:]")(0)
                                    strA = Split(strA, "=")(0) & "=" & Split(Split(strA, "=")(1), "[:]")(1)

                                    ' A key part longer than two characters is a base code. It is
                                    ' replaced by the SPKubun of the detail row with that base
                                    ' code, and a key with no such row skips this condition row.
                                    If Split(strKey, "_").Count = 2 AndAlso Split(strKey, "_")(0).Length > 2 Then
                                        'strKeyで一覧の存在をチェック
                                        Dim bln一覧存在チェック = False
                                        Dim str一覧 As String = Split(strKey, "_")(0)
                                        For Each Tmei In lstTankahyouMeisai
                                            If コード_先頭3バイト削除(cStrData.PrmGet(Tmei.M900, "SPKijyun_Code")) = str一覧 Then
                                                Dim 分割1() = Split(dic設定("一覧_選択"), ",")
                                                For i90 = 0 To 分割1.Count - 1
                                                    If Split(分割1(i90), "=")(0).Trim = Split(strKey, "_")(0) Then
                                                        分割1(i90) = cStrData.PrmGet(Tmei.M900, "SPKubun") & "=" & 分割1(i90).Substring(分割1(i90).IndexOf("=") + 1)
                                                    End If
                                                Next
                                                strKey = cStrData.PrmGet(Tmei.M900, "SPKubun") & "_" & strKey.Substring(strKey.IndexOf("_") + 1)
                                                bln一覧存在チェック = True
                                                Exit For
                                            End If
                                        Next
                                        If bln一覧存在チェック = False Then
                                            Continue For
                                        End If
                                    End If
                                Else
                                    ' With no name found, this condition row is passed over and
                                    ' the next one is tried.
                                    Continue For
                                End If
                            End If
                        End If

                        ' Titles end in の一覧; a key of three characters or fewer is left as it is.
                        If strKey.Length > 3 AndAlso strKey.Substring(strKey.Length - 3) <> "の一覧" Then
                            strKey = strKey & "の一覧"
                        End If

                        ' A row is claimed only when its title is blank or already equals strKey.
                        ' A row whose 選択条件 marks hierarchy or code selection ends the search for
                        ' this item and stays unchanged.
                        If jmei.タイトル = "" Or jmei.タイトル = strKey Then
                            If jmei.選択条件.Contains("階層から選択") Or
                                jmei.選択条件.Contains("階層表示") Or
                                jmei.選択条件.Contains("コード指定") Then
                                Exit For
                            Else
                                Dim codetmp As String = ""
                                Dim lst As IEnumerable(Of KisoTanka) = Nothing
                                Dim strコード As String = ""
                                Dim str検索キー11 = ""
                                ' lst starts as Nothing, so this lookup always runs. CodeOkikae is
                                ' applied to the matching row's SPKijyun_DCode once per gdict421
                                ' entry, until an entry's A011 matches and its A012 is searched.
                                ' Failing that, the converted DCode is searched, then the row's
                                ' SPKijyun_Code; only the first row with the key's kubun is tried.
                                If lst Is Nothing OrElse lst.Count = 0 Then
                                    For Each tmei24 In lstTankahyouMeisai
                                        If cStrData.PrmGet(tmei24.M900, "SPkubun") = Split(strKey, "_")(0) Then
                                            str検索キー11 = cStrData.PrmGet(tmei24.M900, "SPKijyun_DCode")
                                            For Each a4 In gdict421
                                                str検索キー11 = CodeOkikae(gdicT041, str検索キー11)
                                                If CompareKisoCode(cStrData.PrmGet(a4.Value, "A011", vbTab), str検索キー11) = True Then
                                                    lst = KisoKensaku(cStrData.PrmGet(a4.Value, "A012", vbTab), lstKisoTanka, codetmp, dic設定)
                                                    Exit For
                                                End If
                                            Next

                                            If IsNothing(lst) OrElse lst.Count = 0 Then
                                                lst = KisoKensaku(str検索キー11, lstKisoTanka, codetmp, dic設定)
                                            End If

                                            If IsNothing(lst) OrElse lst.Count = 0 Then
                                                str検索キー11 = cStrData.PrmGet(tmei24.M900, "SPKijyun_Code")
                                                lst = KisoKensaku(str検索キー11, lstKisoTanka, codetmp, dic設定)
                                            Else
                                                Exit For
                                            End If
                                            Exit For
                                        End If
                                    Next
                                    ' If no row matched, or KisoKensaku returned Nothing, a last
                                    ' search runs on CodeOkikae of the current key, which is empty
                                    ' when no detail row matched.
                                    If IsNothing(lst) Then
                                        str検索キー11 = CodeOkikae(gdicT041, str検索キー11)
                                        lst = KisoKensaku(str検索キー11, lstKisoTanka, codetmp, dic設定)
                                    End If
                                End If

                                ' With no selection list and auto-replace on, ｱｽﾌｧﾙﾄ乳剤 titles are
                                ' not assigned to this row, and the next row is tried.
                                If String.IsNullOrWhiteSpace(dic設定("一覧_選択")) AndAlso
                                    dic設定("条件指定による明細自動置換機能使用フラグ") = 1 AndAlso
                                    strKey.Contains("ｱｽﾌｧﾙﾄ乳剤の一覧") Then
                                    Continue For
                                End If

                                ' Zero or several base prices give no unique entry, so the item
                                ' leaves every row unchanged.
                                If IsNothing(lst) = True OrElse lst.Count <> 1 Then
                                    Exit For
                                End If

                                strコード = lst.First.C014
                                Dim str名称 As String = lst.First.名称
                                Dim str規格 As String = lst.First.規格
                                Dim str歩掛種別 As String = lst.First.A001
                                Dim str非表示 As String = lst.First.dicNo
                                Dim 直接単価入力 As Boolean = jmei.選択条件.Contains("直接単価入力")

                                ' Claims the row: it shows its combo box, titles it with strKey so
                                ' that items with other keys no longer match it, and sets 補正挿入=0
                                ' in its 備考 parameters. Exit For means each item claims at most
                                ' one row.
                                jmei.CbxDisp = "Visible"
                                jmei.タイトル = strKey
                                jmei.備考 = cStrData.PrmSet(jmei.備考, "補正挿入=0")
                                Exit For
                            End If
                        End If
                    Next

                End If

            Next
        Catch ex As Exception
            ' The error is written to both the event log and the file log before the user is told.
            ' Rows changed before the error keep their changes.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("jyokenItiranTitle に失敗しました。")
            Exit Sub
        End Try

    End Sub


End Class
