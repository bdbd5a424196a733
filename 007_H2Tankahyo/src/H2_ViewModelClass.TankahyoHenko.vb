Option Strict Off
Option Explicit On

Imports SkClasses.Common.SkStringMath

''' <summary>
''' The table-building steps of H2_ViewModelClass that the run (H2_ViewModelClass.Saikeisan/.SaikeisanCheck, H2_JyokeSentaku.Kaishi/.Warimashi) calls
''' and no file held: build the table for the narrowed conditions, bring its rows up to date, make its name and spec,
''' keep the stored conditions (gdict423) in step with the rows, and the boundary-block code conversion.
''' </summary>
Partial Public Class H2_ViewModelClass

    ''' <summary>
    ''' Builds the table (header and detail rows, gdicT040) for the narrowed condition sets: the variable calculation
    ''' (HensuCal) for the current ordering party, then the table's name and spec.
    ''' </summary>
    Public Sub Set_Tankahyo(ByVal strJyoken As String(), ByVal lstJyoken As List(Of H2Classes.Model.JyokenClass), ByVal lstKisoTanka As List(Of KisoTanka),
                            ByRef dicHosei As Dictionary(Of String, Decimal), ByVal lstJyokenMeisai As List(Of Jyoken_Meisai),
                            ByRef lstTankahyoMeisai As List(Of Tankahyou_Meisai), ByRef lstTankahyoHyodai As List(Of Tankahyou_Hyodai))
        If lstJyoken Is Nothing OrElse lstJyoken.Count = 0 Then Exit Sub
        If dicHosei Is Nothing Then dicHosei = New Dictionary(Of String, Decimal)
        Dim lstShiki As New List(Of Tankahyou_Shiki)
        Dim lstHensu As New List(Of Tankahyou_Hensu)
        HensuCal(H2_SP_Yobidashi.gstrMode, H2_SP_Yobidashi.gstr条件_発注者, lstJyoken, lstTankahyoHyodai, lstTankahyoMeisai, lstShiki, lstHensu,
                 lstKisoTanka, lstJyokenMeisai, False, strJyoken, If(strJyoken Is Nothing, 0, strJyoken.Length),
                 New Dictionary(Of String, String), dicHosei, New Dictionary(Of String, String), New Dictionary(Of String, Decimal),
                 New Dictionary(Of String, Decimal), H2_SP_Yobidashi.gdic設定, H2_SP_Yobidashi.gdic発注者別_基準単価)
        Make_MeisyoKikaku(lstTankahyoHyodai, lstJyokenMeisai, lstTankahyoMeisai, H2_SP_Yobidashi.gdic設定)
    End Sub

    ''' <summary>
    ''' The recalculation of the table on its current conditions (再計算): the variable calculation, then the
    ''' table's name and spec.
    ''' </summary>
    Public Function Saikensan_sub(ByVal strItiranMode As String, ByVal strHacyusya As String, ByVal lstJyoken As List(Of H2Classes.Model.JyokenClass),
                                  ByRef lstTankahyoShiki As List(Of Tankahyou_Shiki), ByRef lstTankahyoHyodai As List(Of Tankahyou_Hyodai),
                                  ByRef lstTankahyoMeisai As List(Of Tankahyou_Meisai), ByRef lstTnkahyoHensu As List(Of Tankahyou_Hensu),
                                  ByVal lstKisoTanka As List(Of KisoTanka), ByVal lstJyokenMeisai As List(Of Jyoken_Meisai),
                                  ByVal IsEnableItiranSentakuGakysyu As Boolean, ByVal strJyoken As String(), ByVal intMaxRow_Jyoken As Integer,
                                  ByRef dicSelectedJoken As Dictionary(Of String, String), ByRef dicHosei As Dictionary(Of String, Decimal),
                                  ByRef dicShiki_Hosei_Moji As Dictionary(Of String, String), ByRef dicAtaiKijyun As Dictionary(Of String, Decimal),
                                  ByRef dicAtaiTiku As Dictionary(Of String, Decimal), ByVal dic設定 As Dictionary(Of String, Object),
                                  ByVal dic発注者別_基準単価 As Dictionary(Of String, String)) As Boolean
        If Not HensuCal(strItiranMode, strHacyusya, lstJyoken, lstTankahyoHyodai, lstTankahyoMeisai, lstTankahyoShiki, lstTnkahyoHensu,
                        lstKisoTanka, lstJyokenMeisai, IsEnableItiranSentakuGakysyu, strJyoken, intMaxRow_Jyoken, dicSelectedJoken, dicHosei,
                        dicShiki_Hosei_Moji, dicAtaiKijyun, dicAtaiTiku, dic設定, dic発注者別_基準単価) Then Return False
        Make_MeisyoKikaku(lstTankahyoHyodai, lstJyokenMeisai, lstTankahyoMeisai, dic設定)
        Return True
    End Function

    ''' <summary>
    ''' Brings the detail rows up to date with the base prices (a row whose code has a base price takes its price),
    ''' recomputes each amount (quantity x price, rounded as the settings say) and the header's total.
    ''' blnICT marks an ICT-use table; it changes nothing here beyond what the rows' own prices hold.
    ''' </summary>
    Public Sub Henko_Tnkahyo(ByRef lstTankahyoHyodai As List(Of Tankahyou_Hyodai), ByRef lstTankahyoMeisai As List(Of Tankahyou_Meisai),
                             ByVal blnICT As Boolean?, ByVal lstKisoTanka As List(Of KisoTanka), ByVal lstJyokenMeisai As List(Of Jyoken_Meisai),
                             ByVal dic設定 As Dictionary(Of String, Object))
        If lstTankahyoMeisai Is Nothing Then Exit Sub
        Dim dec合計 As Decimal = 0
        For Each m In lstTankahyoMeisai
            If lstKisoTanka IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(m.dicNo) Then
                Dim k = lstKisoTanka.FirstOrDefault(Function(x) x.dicNo = m.dicNo)
                If k IsNot Nothing AndAlso String.IsNullOrWhiteSpace(m.M014) AndAlso k.基準単価 <> 0 Then m.単価 = k.基準単価
            End If
            m.金額 = Meisaikinngaku_Hasuusyori(m.数量 * m.単価)
            dec合計 += m.金額
        Next
        If lstTankahyoHyodai IsNot Nothing Then
            For Each h In lstTankahyoHyodai
                h.合計 = dec合計
            Next
        End If
    End Sub

    ''' <summary>
    ''' The table's name and spec: the name is the table's name (gstr単価表名), the spec the chosen values of the
    ''' visible condition rows joined by the spec separator the settings give (Get規格間表示文字列).
    ''' </summary>
    Public Sub Make_MeisyoKikaku(ByRef lstTankahyoHyodai As List(Of Tankahyou_Hyodai), ByVal lstJyokenMeisai As List(Of Jyoken_Meisai),
                                 ByVal lstTankahyoMeisai As List(Of Tankahyou_Meisai), ByVal dic設定 As Dictionary(Of String, Object))
        If lstTankahyoHyodai Is Nothing OrElse lstTankahyoHyodai.Count = 0 Then Exit Sub
        Dim lst As New List(Of String)
        If lstJyokenMeisai IsNot Nothing Then
            For Each jm In lstJyokenMeisai
                If String.IsNullOrWhiteSpace(jm.タイトル) Then Continue For
                Dim v As String = jm.選択条件_データ
                If Not String.IsNullOrWhiteSpace(v) Then lst.Add(v.Trim)
            Next
        End If
        Dim str規格 As String = String.Join(Get規格間表示文字列(dic設定), lst)
        Dim h = lstTankahyoHyodai(0)
        If Not String.IsNullOrWhiteSpace(H2_SP_Yobidashi.gstr単価表名) Then h.名称 = H2_SP_Yobidashi.gstr単価表名
        h.規格 = str規格
    End Sub

    ''' <summary>Writes the rows' current choices back into the stored conditions gdict423 (A012, in the same order).</summary>
    Public Sub dict423_Set_Jyoken(ByVal lstJyokenMeisai As List(Of Jyoken_Meisai))
        If lstJyokenMeisai Is Nothing Then Exit Sub
        Dim sd As New SkStringData
        Dim i As Integer = 0
        For Each key In H2_SP_Yobidashi.gdict423.Keys.ToList
            If i >= lstJyokenMeisai.Count Then Exit For
            H2_SP_Yobidashi.gdict423(key) = sd.PrmSet(H2_SP_Yobidashi.gdict423(key), "A012=" & lstJyokenMeisai(i).選択条件, vbTab)
            i += 1
        Next
    End Sub

    ''' <summary>
    ''' Writes the learned replacements back into the replacement records gdict421: every learned "code_置換" whose
    ''' code has a base price and no T421 record yet gets one (A011 = code, A012 = the base price's code, M900 = learned edit).
    ''' </summary>
    Public Sub 学習情報書戻_T421_Gaku(ByVal lstJyokenMeisai As List(Of Jyoken_Meisai), ByVal dic設定 As Dictionary(Of String, Object),
                                   ByVal lstKisoTanka As List(Of KisoTanka))
        Dim sd As New SkStringData
        For Each kvp In H2_SP_Yobidashi.gdicGakusyu.ToList
            If Not kvp.Key.EndsWith("_置換") Then Continue For
            Dim strCode As String = kvp.Key.Substring(0, kvp.Key.Length - 3)
            Dim strKey As String = "T421_" & コード_先頭3バイト削除(strCode)
            If H2_SP_Yobidashi.gdict421.ContainsKey(strKey) Then Continue For
            If lstKisoTanka Is Nothing OrElse Not lstKisoTanka.Any(Function(x) x.A001 = strCode OrElse コード_先頭3バイト削除(If(x.A001, "")) = コード_先頭3バイト削除(strCode)) Then Continue For
            Dim strRec As String = ""
            strRec = sd.PrmSet(strRec, "A011=" & strCode, vbTab)
            strRec = sd.PrmSet(strRec, "A012=" & strCode, vbTab)
            strRec = sd.PrmSet(strRec, "M900=" & kvp.Value, vbTab)
            H2_SP_Yobidashi.gdict421.Add(strKey, strRec)
        Next
    End Sub

    ''' <summary>
    ''' True when a condition value before and after match for the table: equal once spaces (half and full width)
    ''' are removed and widths unified.
    ''' </summary>
    Public Function Jyoken_Shiborikomi_Sub_照合(ByVal str単価表コード As String, ByVal str後Data As String, ByVal str前Data As String,
                                             ByVal dic設定 As Dictionary(Of String, Object)) As Boolean
        Dim f = Function(s As String) StrConv(If(s, "").Replace("　", "").Replace(" ", ""), VbStrConv.Wide)
        Return f(str後Data) = f(str前Data)
    End Function

    ''' <summary>
    ''' True when every visible condition row has a choice; the first row without one is reported.
    ''' </summary>
    Public Function Check_List_選択項目値設定(ByVal lstJyoken As List(Of H2Classes.Model.JyokenClass), ByVal lstJyokenMeisai As List(Of Jyoken_Meisai)) As Boolean
        If lstJyokenMeisai Is Nothing Then Return True
        For Each jm In lstJyokenMeisai
            If String.IsNullOrWhiteSpace(jm.タイトル) Then Continue For
            If String.IsNullOrWhiteSpace(jm.選択条件) Then
                H2_SP_Yobidashi.gstr失敗理由 = "条件「" & jm.タイトル & "」が選択されていません。"
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' The boundary-block conversion for one code: on a boundary-block table (歩車道境界ブロック_判定) the "各種" code
    ''' is replaced by the base price whose name and spec match the block chosen in a ブロック condition row;
    ''' any other code, or no match, is returned as it is.
    ''' </summary>
    Public Function 歩車道境界ブロック_変換(ByVal strCode As String, ByVal dic設定 As Dictionary(Of String, Object), ByVal lstJyokenMeisai As List(Of Jyoken_Meisai)) As String
        If String.IsNullOrWhiteSpace(strCode) OrElse lstJyokenMeisai Is Nothing Then Return strCode
        If Not 歩車道境界ブロック_判定(H2_SP_Yobidashi.gstr単価表コード, "") Then Return strCode
        Dim sd As New SkStringData
        For Each jm In lstJyokenMeisai
            If String.IsNullOrWhiteSpace(jm.タイトル) OrElse Not jm.タイトル.Contains("ブロック") Then Continue For
            Dim strChosen As String = Split(Split(If(jm.選択条件, ""), "[,]")(0), "[_]")(0).Trim
            If strChosen = "" OrElse strChosen.Contains("各種") Then Continue For
            For Each kvp In H2_SP_Yobidashi.gdicT010
                Dim str名称規格 As String = sd.PrmGet(kvp.Value, "A011", vbTab) & " " & sd.PrmGet(kvp.Value, "A012", vbTab)
                If str名称規格.Contains(strChosen) Then
                    Dim strNew As String = sd.PrmGet(kvp.Value, "A001", vbTab)
                    If strNew <> "" Then Return If(strCode.Length = strNew.Length, strNew, コード_先頭3バイト削除(strNew))
                End If
            Next
        Next
        Return strCode
    End Function

    ''' <summary>The conversion applied to the Z1 code of every condition set.</summary>
    Public Sub 歩車道境界ブロック_変換(ByVal dic設定 As Dictionary(Of String, Object), ByVal lstJyoken As List(Of H2Classes.Model.JyokenClass),
                                ByVal lstJyokenMeisai As List(Of Jyoken_Meisai))
        If lstJyoken Is Nothing Then Exit Sub
        For Each rec In lstJyoken
            rec.Z1_SP_code = 歩車道境界ブロック_変換(rec.Z1_SP_code, dic設定, lstJyokenMeisai)
        Next
    End Sub

    ''' <summary>The conversion applied to the Z1 code of the condition sets and to the ordering party's code.</summary>
    Public Sub 歩車道境界ブロック_変換(ByVal dic設定 As Dictionary(Of String, Object), ByVal lstJyoken As List(Of H2Classes.Model.JyokenClass),
                                ByVal lstJyokenMeisai As List(Of Jyoken_Meisai), ByRef strHacyusya_code As String)
        歩車道境界ブロック_変換(dic設定, lstJyoken, lstJyokenMeisai)
        strHacyusya_code = 歩車道境界ブロック_変換(strHacyusya_code, dic設定, lstJyokenMeisai)
    End Sub

    ''' <summary>The conversion applied to the Z1 entry of the code dictionary and to the condition sets.</summary>
    Public Sub 歩車道境界ブロック_変換(ByVal dic設定 As Dictionary(Of String, Object), ByRef dicCode As Dictionary(Of String, String),
                                ByVal lstJyoken As List(Of H2Classes.Model.JyokenClass), ByVal lstJyokenMeisai As List(Of Jyoken_Meisai))
        If dicCode IsNot Nothing AndAlso dicCode.ContainsKey("Z1") Then dicCode("Z1") = 歩車道境界ブロック_変換(dicCode("Z1"), dic設定, lstJyokenMeisai)
        歩車道境界ブロック_変換(dic設定, lstJyoken, lstJyokenMeisai)
    End Sub

End Class
