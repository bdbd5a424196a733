' Builds display text for a unit-price table list: a bracketed prefecture-code tag, a 0/1 flag for
' automatic row replacement, and a comma-separated list of correction names. hosei_Hantei gathers
' correction keywords from the settings dictionary and returns early if there are none. It then
' visits each detail row, asks hosei_Hantei_B判定 whether a "B" code row has a non-B counterpart,
' and passes the keywords with the row's SPKubun and SPKijyun_Code to Hosei_Hantei_Sub. The code
' reads shared globals (gstr単価表コード, gstrPDF条件, gdict421, gdict424, gdict427, gintautotan_新規).
' Option Strict Off is needed because dictionary values are Objects used late-bound (.contains,
' .trim) and compared with both numbers and strings.
Option Strict Off
Imports System.Data.SqlClient
Imports H2.Tankahyo.H2_SP_Yobidashi

Partial Public Class H2_ViewModelClass
#Region "instance member"
#End Region

    ''' <summary>
    ''' 一覧用の県コード表示文字列を返す
    ''' </summary>
    ''' <param name="strA004"></param>
    ''' <param name="strA006"></param>
    Public Function get_一覧県コード(ByVal strA004, ByVal strA006, ByVal dic設定) As String
        ' The tag appears only when the setting lacks "しない", strA006 is "D", and strA004 has at
        ' least two characters and does not start with "D"; for example, strA004 "12" with strA006
        ' "D" gives "【12】".
        If dic設定("単価一覧コンボリスト県コード表示追加機能使用フラグ").contains("しない") = False AndAlso _
            strA006 = "D" AndAlso strA004.Length > 1 AndAlso strA004.Substring(0, 1) <> "D" Then

            Return "【" & strA004 & "】"
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' 歩車道境界ブロック等に該当した場合は置換を適用する
    ''' </summary>
    ''' <param name="dic設定"></param>
    Public Function 条件指定による明細自動置換機能使用フラグ_判定(dic設定 As Dictionary(Of String, Object), intAutotan As Integer) As Integer
        ' Returns 1 when replacement applies and 0 otherwise; a new launch (intAutotan = -1)
        ' always returns 1 before any setting is read.
        Try
            '新規起動では自動設定する
            If intAutotan = -1 Then Return 1
            ' The general flag is compared numerically with 1; failing that, the boundary-block
            ' flag applies only when gstr単価表コード, from its fifth character on, is found by Contains
            ' in the fixed space-separated code list.
            If dic設定("条件指定による明細自動置換機能使用フラグ") = 1 Then
                Return 1
            ElseIf dic設定("歩車道境界ブロック等基準単位変更フラグ") = 1 AndAlso "B3K00011-422510-00  B3K00011-422520-00".Contains(gstr単価表コード.Substring(4)) Then
                '歩車道境界ブロック等基準単位変更フラグで制御する単価表
                Return 1
            End If
            Return 0
        Catch ex As Exception
            ' A code shorter than four characters makes Substring throw; the failure is logged and
            ' reported as 0, meaning no replacement.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' 補正条件の表示文字列を作成する
    ''' </summary>
    ''' <param name="lstjyokenMeisai"></param>
    ''' <param name="dic設定"></param>
    ''' <param name="str条件_発注者"></param>
    Public Function hosei_Hantei(lstjyokenMeisai As List(Of Jyoken_Meisai),
                                 lstTankahyoMeisai As List(Of Tankahyou_Meisai),
                                 dic設定 As Dictionary(Of String, Object),
                                 str条件_発注者 As String) As String

        Try
            ' Accumulates correction keywords that are later passed to Hosei_Hantei_Sub; the five
            ' surcharge checks append "割増" with no separating space, while the later keywords add
            ' a leading space.
            Dim str単価計算式 As String = ""
            Dim sm As New SkClasses.Common.SkStringMath.SkStringData
            ' Ordering class derived from the collected SPKubun values: -1, 0 or 1.
            Dim intrSp区分ForOrder As Integer

            ' Set when the PDF condition enables the under-one-day correction; it blocks the later
            ' Hiroshima City removal of that correction.
            Dim blnDfn_PDF As Boolean = False

            '生コン割増加算
            If dic設定("生ｺﾝｸﾘｰﾄ割増自動設定機能使用フラグ").contains("しない") = False Then
                str単価計算式 &= "割増"
            End If
            '夜間割増
            If dic設定("夜間割増自動設定機能使用フラグ").trim <> "0" AndAlso
              dic設定("夜間割増自動設定機能使用フラグ").contains("しない") = False Then
                ' A surcharge is off when its setting trims to "0" or contains "しない"; any other
                ' value switches it on.
                str単価計算式 &= "割増"
            End If
            '小型車割増
            If dic設定("小型車割増自動設定機能使用フラグ").trim <> "0" AndAlso
              dic設定("小型車割増自動設定機能使用フラグ").contains("しない") = False Then
                str単価計算式 &= "割増"
            End If

            '冬季割増
            If dic設定("冬季割増自動設定機能使用フラグ").trim <> "0" AndAlso
              dic設定("冬季割増自動設定機能使用フラグ").contains("しない") = False Then
                str単価計算式 &= "割増"
            End If

            '山岳割増
            If dic設定("山岳割増自動設定機能使用フラグ").trim <> "0" AndAlso
              dic設定("山岳割増自動設定機能使用フラグ").contains("しない") = False Then
                str単価計算式 &= "割増"
            End If

            'タイヤ損耗費加算
            If dic設定("タイヤ損耗費自動設定機能使用フラグ") = 1 Then
                str単価計算式 &= " タイヤ損耗費"
            End If

            '賃料補正加算
            If dic設定("賃料補正自動設定機能使用フラグ") = "1" Or dic設定("賃料補正自動設定機能使用フラグ").contains("する") = True Then
                ' Rental corrections accept either "1" or any text containing "する", so "有効にする"
                ' enables them and "有効にしない" does not.
                str単価計算式 &= " 賃料補正"
            End If

            '賃料長期補正加算
            If dic設定("賃料長期補正自動設定機能使用フラグ") = "1" Or dic設定("賃料長期補正自動設定機能使用フラグ").contains("する") = True Then
                str単価計算式 &= " 賃料長期補正"
            End If

            Dim d4 As New SkClasses.Common.Dictionary

            '損率補正条件は条件指定を行うことにより自動で補正が入るように
            If dic設定("損率補正自動設定機能使用フラグorg").contains("しない") = False Then
                ' The condition is widened to full-width characters so that it matches 選択条件
                ' values, which are widened the same way in the query below.
                Dim strJyoken As String = StrConv((d4.ValueGet(dic設定, "損率補正自動設定機能指定条件", "")), vbWide)

                ' The working flag is written back into the caller's dictionary: it is reset to
                ' "有効にしない" and becomes "有効にする" only when the correction is added.
                dic設定("損率補正自動設定機能使用フラグ") = "有効にしない"
                ' An empty condition means the loss-rate correction always applies.
                If String.IsNullOrWhiteSpace(strJyoken) Then
                    str単価計算式 &= " 損率補正"
                    dic設定("損率補正自動設定機能使用フラグ") = "有効にする"
                Else
                    ' Widening turned the separators into full-width spaces, so they are narrowed
                    ' again before Split; with "夜間 昼間", the first token found in any 選択条件 adds "
                    ' 損率補正" once and stops.
                    strJyoken = sm.skReplace(strJyoken, "　", " ")
                    Dim aryJyoken() = Split(strJyoken, " ")
                    For Each str_Jyo As String In aryJyoken
                        If String.IsNullOrWhiteSpace(str_Jyo) = False Then
                            Dim chk = From n In lstjyokenMeisai
                                      Where StrConv(n.選択条件, vbWide).Contains(str_Jyo)
                                      Select n.選択条件
                            If chk.Any Then
                                str単価計算式 &= " 損率補正"
                                dic設定("損率補正自動設定機能使用フラグ") = "有効にする"
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If

            ' Enabled by any non-blank value except exactly "有効にしない".
            If String.IsNullOrWhiteSpace(dic設定("施工量補正自動設定機能使用フラグ")) = False AndAlso
                dic設定("施工量補正自動設定機能使用フラグ") <> "有効にしない" Then
                str単価計算式 &= " 施工量補正"
            End If

            '補正単価-----------------------------------------------------------------------------------------------
            If String.IsNullOrWhiteSpace(str単価計算式) Then Return "" 'ここまでで補正指定がない場合

            '鉄筋工割増
            If dic設定("鉄筋工補正自動設定機能使用フラグ").contains("しない") = False Then
                ' This and the next two keywords are reached only after the early return, so they
                ' never produce a result by themselves.
                str単価計算式 &= " 鉄筋工補正"
            End If
            '豪雪割増加算
            If dic設定("豪雪補正自動設定機能使用フラグ").contains("しない") = False Then
                str単価計算式 &= " 豪雪割増"
            End If
            '１日未満補正加算
            If dic設定("１日未満補正自動設定機能使用フラグ").contains("しない") = False Then
                Dim flg_1日未満補正加算 As Boolean = False
                For Each mei In lstTankahyoMeisai
                    ' Enabled when any row's SPKubun starts with neither "X" nor "R"; one such row
                    ' is enough.
                    If sm.PrmGet(mei.M900, "SPKubun").StartsWith("X") = False AndAlso
                       sm.PrmGet(mei.M900, "SPKubun").StartsWith("R") = False Then
                        flg_1日未満補正加算 = True
                        Exit For
                    End If
                Next
                ' Any of these phrases in gstrPDF条件 also enables the correction and records that
                ' the PDF condition did so.
                Dim aryID_PDF() As String = Split("全ての費用,全て計上,機械費、労務費のみ,材料費のみ", ",")
                For Each strID In aryID_PDF
                    If gstrPDF条件.Contains(strID) Then
                        flg_1日未満補正加算 = True
                        blnDfn_PDF = True
                        Exit For
                    End If
                Next

                ' Hiroshima City forces the check even when neither rows nor PDF enabled it.
                If flg_1日未満補正加算 OrElse dic設定("適用基準単価") = "広島市" Then
                    Dim strJyoken As String = d4.ValueGet(dic設定, "１日未満補正_条件", "")
                    ' The condition has the form "n_text". If Split does not give exactly two
                    ' parts (an empty value gives one), the correction is added unconditionally.
                    ' Otherwise it is added only when n is numeric, positive, and the n-th
                    ' (1-based) 選択条件 equals text; for example, "3_夜間" tests lstjyokenMeisai(2). An
                    ' n past the list end throws and the method returns "".
                    If Split(strJyoken, "_").Count <> 2 Then
                        str単価計算式 &= " １日未満補正"
                    ElseIf Split(strJyoken, "_").Count = 2 AndAlso
                    IsNumeric(Split(strJyoken, "_")(0)) AndAlso
                    Split(strJyoken, "_")(0) > 0 AndAlso
                    lstjyokenMeisai(Split(strJyoken, "_")(0) - 1).選択条件 = Split(strJyoken, "_")(1) Then
                        str単価計算式 &= " １日未満補正"
                    End If

                End If
            End If


            '単価計算式
            Dim str補正後単価表示名 As String = ""
            Dim str補正_SP区分 As String = ""
            For Each mei In lstTankahyoMeisai
                Dim str明細_コード = mei.A001
                Dim blnB_F As Boolean = True
                ' blnB_F starts True and is cleared only for "B" codes that lack a non-B
                ' counterpart.
                hosei_Hantei_B判定(str明細_コード, blnB_F)
                ' A row is skipped only when all four hold: it is B-only, replacement is off, and
                ' both gdict427 and gdict424 are empty.
                If Not (blnB_F = False And
                    dic設定("条件指定による明細自動置換機能使用フラグ") = 0 And
                    gdict427.Count = 0 And gdict424.Count = 0) Then

                    Dim str補正_基準id As String = sm.PrmGet(mei.M900, "SPKijyun_Code")
                    Dim str補正_区分 As String = sm.PrmGet(mei.M900, "SPKubun")
                    Dim str単価Org補正前 As String = str単価計算式
                    ' Computes the row's result only to test whether it is empty before the
                    ' optional filter below.
                    Dim str単価Mdf補正後 As String = Hosei_Hantei_Sub(str単価Org補正前, "", "", str補正_区分, str補正_基準id, dic設定, "", "")

                    ' Collected with a leading comma, e.g. ",Z,R", so the ordering tests below can
                    ' search for ",Z".
                    If String.IsNullOrWhiteSpace(str補正_区分) = False Then
                        str補正_SP区分 &= "," & str補正_区分.Trim
                    End If

                    If str単価Mdf補正後.Trim <> "" Then
                        ' In this mode a row is kept only if some "一覧_選択" entry has a non-blank
                        ' parameter named by the row's SPKubun, or the result mentions a
                        ' small-vehicle, night or winter surcharge; otherwise Continue For skips
                        ' the row.
                        If H2_SP_Yobidashi.gblnEH公土研 AndAlso dic設定("条件自動設定機能使用フラグ") <> "1" Then
                            '公土研オプションのみ追加

                            Dim blnFuyo As Boolean = False
                            For Each strKoudoKenKoumoku In Split(d4.ValueGet(dic設定, "一覧_選択", " "), ",")
                                If String.IsNullOrWhiteSpace(sm.PrmGet(strKoudoKenKoumoku, str補正_区分)) = False Then
                                    blnFuyo = True
                                    Exit For
                                End If
                            Next

                            If blnFuyo = False Then
                                For Each str1 In Split(str単価Mdf補正後, ",")
                                    If str1.Contains("小型車割増") OrElse
                                       str1.Contains("夜間割増") OrElse
                                       str1.Contains("冬季割増") Then
                                        blnFuyo = True
                                        Exit For
                                    End If
                                Next
                                If blnFuyo = False Then Continue For
                            End If
                        End If
                        Dim str補正後単価 As String = Hosei_Hantei_Sub(str単価計算式, "", "", str補正_区分, str補正_基準id, dic設定, "", "")
                        ' Duplicates are dropped by substring test, and items are joined as ", "
                        ' plus a leading space; for example, A then B gives " A, B".
                        If str補正後単価表示名.Contains(str補正後単価) = False Then
                            If str補正後単価表示名 <> "" Then str補正後単価表示名 &= ","
                            str補正後単価表示名 &= " " & str補正後単価
                        End If
                    End If
                End If
            Next

            ' No SPKubun gives 0; no ",Z" gives -1; ",Z" alongside ",R", ",K" or ",S" gives 0;
            ' otherwise 1. So ",R" gives -1, ",Z,R" gives 0 and ",Z" gives 1.
            If String.IsNullOrWhiteSpace(str補正_SP区分) Then
                intrSp区分ForOrder = 0
            ElseIf str補正_SP区分.Contains(",Z") = False Then
                intrSp区分ForOrder = -1
            ElseIf str補正_SP区分.Contains(",R") OrElse str補正_SP区分.Contains(",K") OrElse str補正_SP区分.Contains(",S") Then
                intrSp区分ForOrder = 0
            Else
                intrSp区分ForOrder = 1
            End If

            ' Applies only when there are more than three items. The list is rebuilt with the
            ' three ready-mixed names first, in fixed order, followed by the items that Contains
            ' did not find in that fixed string.
            If str補正後単価表示名.Contains("生ｺﾝ打設量夜間割増") And Split(str補正後単価表示名, ",").Count > 3 Then

                '生ｺﾝ小型車割増,生ｺﾝ夜間割増,生ｺﾝ打設量夜間割増の順に並べる

                Dim str一時格納 As String = ""
                For Each str1 In Split(str補正後単価表示名, ",")
                    If "生ｺﾝ小型車割増,生ｺﾝ夜間割増,生ｺﾝ打設量夜間割増".Contains(str1) = False Then
                        str一時格納 &= "," & str1
                    End If
                Next
                str補正後単価表示名 = "生ｺﾝ小型車割増,生ｺﾝ夜間割増,生ｺﾝ打設量夜間割増" & str一時格納
            End If

            If String.IsNullOrWhiteSpace(str補正後単価表示名) = False Then

                ' Only Hiroshima City and Hiroshima Prefecture pricing adjusts the under-one-day
                ' entry.
                If dic設定("適用基準単価") = "広島市" OrElse dic設定("適用基準単価") = "広島県" Then
                    '広島市単価、広島県単価では１日未満補正は存在した時点で末尾に追加する
                    '特定の選択項目を除き自動設定する
                    If intrSp区分ForOrder = -1 AndAlso dic設定("適用基準単価") = "広島市" AndAlso str補正後単価表示名.Contains("１日未満補正") AndAlso blnDfn_PDF = False Then
                        ' For Hiroshima City with only non-Z kubun and no PDF trigger, the entry
                        ' is removed: the string is cleared if it is the sole item, otherwise the
                        ' matching item is filtered out.
                        If str補正後単価表示名.Trim = "１日未満補正" Then
                            str補正後単価表示名 = ""
                        Else
                            Dim ary1() As String = Split(str補正後単価表示名, ",")
                            str補正後単価表示名 = Join(ary1.Where(Function(a As String) As Boolean
                                                                 Return String.IsNullOrWhiteSpace(a) OrElse
                                                                        a.Trim <> "１日未満補正"
                                                             End Function).ToArray(), ",")
                        End If
                    End If
                    ' If the first item and a later item are both the under-one-day correction,
                    ' the first is blanked, so "１日未満補正,A,１日未満補正" becomes ",A,１日未満補正".
                    Dim ary_mdf() As String = Split(str補正後単価表示名, ",")
                    '先頭がMは１日未満補正、２つ目の文字列以降で１日未満補正は単価項目として未設定なのにいる時は
                    If ary_mdf(0).Trim = "１日未満補正" AndAlso ary_mdf.Length > 1 Then
                        For i = ary_mdf.Count - 1 To 1 Step -1
                            If ary_mdf(i).Trim = "１日未満補正" Then
                                ary_mdf(0) = ""
                                Exit For
                            End If
                        Next
                        str補正後単価表示名 = Join(ary_mdf, ",")
                    End If

                End If
            End If

            Return str補正後単価表示名

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' Any failure yields "", the same result as having no corrections.
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' B単価のみの場合自動で補正加算を行わない
    ''' </summary>
    ''' <param name="strA001"></param>
    Private Function hosei_Hantei_B判定(ByVal strA001 As String, ByRef blnB_F As Boolean) As Boolean
        ' Only writes blnB_F for codes starting with "B", so the caller must set it to True
        ' beforehand. The Boolean return only signals success and is ignored by hosei_Hantei. An
        ' empty code makes Substring throw, leaving blnB_F True.
        Try
            Dim smcm As New SkClasses.Common.SkStringMath.SkStringData
            '頭文字がＢのコードであれば補正を自動適応しない

            If strA001.Substring(0, 1) = "B" Then
                blnB_F = False

                ' On a new launch, each gdict424 entry whose tab-separated A011 matches the code
                ' is checked, with both sides passed through コード_先頭3バイト削除; any such entry whose
                ' A010 does not start with "B" re-enables corrections.
                If gintautotan_新規 = -1 Then

                    For Each KVP In gdict424

                        If コード_先頭3バイト削除(smcm.PrmGet(KVP.Value, "A011", vbTab)) =
                            コード_先頭3バイト削除(strA001) Then
                            If smcm.PrmGet(KVP.Value, "A010", vbTab).Substring(0, 1) <> "B" Then
                                blnB_F = True

                            End If
                        End If
                    Next
                Else
                    ' Otherwise the row is looked up in gdict421 under "T421_" plus the code, and
                    ' a non-empty A012 that does not start with "B" re-enables corrections.
                    If gdict421.ContainsKey("T421_" & strA001) Then
                        If smcm.PrmGet(gdict421("T421_" & strA001), "A012", vbTab).Length > 0 Then
                            If smcm.PrmGet(gdict421("T421_" & strA001), "A012", vbTab).Substring(0, 1) <> "B" Then
                                blnB_F = True
                            End If
                        End If
                    End If

                End If
            End If

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' On error the caller keeps the blnB_F value it had at the point of failure.
            Return False
        End Try
    End Function

End Class
