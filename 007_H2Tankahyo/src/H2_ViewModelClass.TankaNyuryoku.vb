' Opens the calculator dialog for entering a unit price directly on one row of a unit-price table,
' then writes the accepted price back into that row, into the shared learning dictionary
' gdicGakusyu and into the matching gdicT040 entry. The single function first resolves base codes
' through KisoKensaku, checks one-shot flags kept in gdicGakusyu, and refuses rows whose active
' corrections forbid direct input. It then builds a semicolon key=value spec that the calculator
' uses for its explanation, unit, limits and decimals. After the dialog it stores the price either
' as an estimate price or as a direct price, can restore the base price, and finally calls
' 名称_規格_単位_再表示 to refresh the shown name, spec and unit. True means the row was handled or
' deliberately skipped; False means a cancel, an unknown code, a blocking correction or a logged
' exception.
Imports GrapeCity.SpreadGrid
Imports H2.Kihon
Imports H2.Sekisan
Imports H2.Kiniri
Imports H2.Innsatu
Imports GrapeCity.SpreadSheets.Excel
Imports H2.Select
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2Classes.View
Imports SkClasses.Common
Imports System.Windows

Imports System.Runtime.Serialization.Formatters.Binary
Imports SkClasses.WPF.Calculator
Imports SkClasses.WPF.Gakusyu
Imports SkClasses.WPF
Partial Public Class H2_ViewModelClass

    ''' <summary>
    ''' intGyo is a zero-based index into lstTankahyoMeisai, while the same row is written to
    ''' gdicT040 under "T040_" &amp; (intGyo + 1), so row 0 maps to "T040_1". The ByRef decTanka
    ''' receives the final price, decC014 the base price of the resolved code, and strtankaOrgTitle
    ''' the price kind ("見積単価", "直接単価入力" or the formatted base price). resultMode is only passed on
    ''' to Chikan_Jiko_Sub, and dic設定 and lstJyokenMeisai are changed in place.
    ''' </summary>
    Public Function Label_単価入力_Daialog(ByVal strMode As String, ByRef lstTankahyoMeisai As List(Of Tankahyou_Meisai), ByVal lstKisotanka As List(Of KisoTanka), ByVal lstJyoken As List(Of H2Classes.Model.JyokenClass), ByVal intGyo As Integer, ByRef resultMode As String, ByRef strtankaOrgTitle As String, ByRef decTanka As Decimal, ByRef decC014 As Decimal, ByVal dic設定 As Dictionary(Of String, Object), ByVal lstJyokenMeisai As List(Of Jyoken_Meisai), Optional ByVal strCode_New_1 As String = "", Optional ByVal strKijyun_Code As String = "", Optional ByVal str条件選択 As String = "", Optional ByVal strタイトル As String = "") As Boolean
        Try
            ' stc supplies PrmGet/PrmSet for the M900 parameter strings, stm the price
            ' calculation, and skd the lookup of dic設定 with a default value.
            Dim stc As New SkStringMath.SkStringData, stm As New SkStringMath.SkStringMath
            Dim skd As New SkClasses.Common.Dictionary
            '' デフォルト引数を追加 2025/2/1
            Dim b直接単価設定 As Boolean = False
            ' Set only when a 夜間割増 or 小型車割増 correction is active under the 広島市 standard; direct
            ' input is then allowed and the correction text of M014 is kept after the new price.
            Dim b補正設定 As Boolean = False
            ' Holds the correction text that follows the price in M014, so it can be appended
            ' after the newly entered price.
            Dim str補正Memo As String = Nothing
            Dim kiso単価Select As KisoTanka = Nothing
            ' Becomes True when the dialog asks for a price per base unit SPKijyun_単位 instead of
            ' the screen unit; the save step then also writes 単位_編集 with that unit.
            Dim b単位_編集_Overwrite As Boolean = False

            ' In automatic build-up mode no dialog is shown: estimate-priced rows (decC014 = -1)
            ' and 各種 mode are only appended to gstr失敗理由 as "[mode]title:condition" and reported as
            ' handled.
            If skd.ValueGet(dic設定, "自動積み上げ", "") = "する" Then
                If decC014 = -1 OrElse strMode = "各種" Then
                    gstr失敗理由 &= "[" & strMode & "]" & strタイトル & ":" & str条件選択
                    Return True
                End If
            End If

            ' Each code is normalised through KisoKensaku: when exactly one base price matches,
            ' its A001 replaces the given code; zero or several matches leave the code as it was.
            Dim resultList As IEnumerable(Of KisoTanka) = KisoKensaku(strKijyun_Code, lstKisotanka, "", dic設定)
            If resultList.Count = 1 Then
                strKijyun_Code = resultList.First.A001
            End If

            ' The previous base code comes from the row's M900 parameters; it, not the new code,
            ' is the key under which the results are stored in gdicGakusyu.
            Dim strKijyun_Code_OLD As String = stc.PrmGet(lstTankahyoMeisai(intGyo).M900, "SPKijyun_Code")

            Dim resultList_OLD As IEnumerable(Of KisoTanka) = KisoKensaku(strKijyun_Code_OLD, lstKisotanka, "", dic設定)
            If resultList_OLD.Count = 1 Then
                strKijyun_Code_OLD = resultList_OLD.First.A001
            End If

            Dim resultList_New As IEnumerable(Of KisoTanka) = KisoKensaku(strCode_New_1, lstKisotanka, "", dic設定)
            If IsNothing(resultList_New) = False Then
                If resultList_New.Count = 1 Then
                    strCode_New_1 = resultList_New.First.A001
                End If
            End If


            ' strCode_New_1 is the code chosen by the caller; it fills strKijyun_Code only when
            ' that is still empty.
            If strKijyun_Code = "" Then
                strKijyun_Code = strCode_New_1
            End If

            ' In 各種 mode, a learned code longer than two characters is first replaced in the row
            ' via Chikan_Jiko_Sub when its three-byte-prefixed form is not learned or it already
            ' carries a 直接単価入力 value. The replacement source is strCode_New_1, or the row's
            ' SPKijyun_DCode when that is blank.
            If strKijyun_Code.Length > 2 And strMode = "各種" Then
                If gdicGakusyu.ContainsKey(strKijyun_Code) = True Then


                    If gdicGakusyu.ContainsKey(コード_先頭3バイト付加(strKijyun_Code.Substring(0, 1), strKijyun_Code)) = False OrElse
                    stc.PrmGet(gdicGakusyu(strKijyun_Code), "直接単価入力") <> "" Then

                        If lstTankahyoMeisai(intGyo).A001.Substring(0, 1) = "B" Or strMode = "各種" Then
                            Dim str種別 As String = stc.PrmGet(lstTankahyoMeisai(intGyo).M900, "SPkubun")
                            Dim strSPKijyun_DCode As String = stc.PrmGet(lstTankahyoMeisai(intGyo).M900, "SPKijyun_DCode")

                            Dim str置換元 As String = ""
                            If String.IsNullOrWhiteSpace(strCode_New_1) Then
                                str置換元 = strSPKijyun_DCode
                            Else
                                str置換元 = strCode_New_1
                            End If

                            Chikan_Jiko_Sub(intGyo, lstTankahyoMeisai, lstJyoken, lstKisotanka, resultMode, dic設定, lstJyokenMeisai, str置換元, "", "各種", "")

                        End If
                    End If
                End If
            End If


            '各種
            If gblnEH公土研 AndAlso strKijyun_Code.Length > 1 AndAlso strKijyun_Code.StartsWith("B") AndAlso strMode = "各種" Then

                ' With gblnEH公土研 set, a B code in 各種 mode is only removed from the learned data,
                ' unless the title contains "の一覧"; no dialog is opened in that case.
                If strタイトル.Contains("の一覧") = False Then
                    Gakusyu_T011_指定コード_削除(strKijyun_Code)
                    Return True
                End If
            End If

            ' The "_直接単価入力" flag acts as a one-shot gate. An existing flag that reads False ends
            ' the call as handled. An existing True flag lets this call through and is reset to
            ' False. A missing flag is created as "False" and this call proceeds. Later calls for
            ' the same code therefore return early until the flag is set True again or removed.
            If gdicGakusyu.ContainsKey(strKijyun_Code & "_直接単価入力") = True Then
                If gdicGakusyu.ContainsKey(strKijyun_Code & "_直接単価入力") = True AndAlso
                Not CBool(gdicGakusyu(strKijyun_Code & "_直接単価入力")) Then
                    Return True
                End If
                gdicGakusyu(strKijyun_Code & "_直接単価入力") = False
            Else
                If gdicGakusyu.ContainsKey(strKijyun_Code & "_直接単価入力") = True Then
                    gdicGakusyu(strKijyun_Code & "_直接単価入力") = "False"
                Else
                    gdicGakusyu.Add(strKijyun_Code & "_直接単価入力", "False")
                End If
            End If

            ' The 階層表示 and 全登録単価表示 flags are consumed. When set, they are removed and the call
            ' ends without a dialog, so the next call proceeds normally.
            If gdicGakusyu.ContainsKey(strKijyun_Code & "_階層表示") = True AndAlso
            CBool(gdicGakusyu(strKijyun_Code & "_階層表示")) = True Then
                gdicGakusyu.Remove(strKijyun_Code & "_階層表示")
                Return True
            End If

            If gdicGakusyu.ContainsKey(strKijyun_Code & "_全登録単価表示") = True AndAlso
            CBool(gdicGakusyu(strKijyun_Code & "_全登録単価表示")) = True Then
                gdicGakusyu.Remove(strKijyun_Code & "_全登録単価表示")
                Return True
            End If
            ' strCode is the base code whose price is edited: strCode_New_1 when given, else the
            ' row's SPKijyun_Dcode for a B row outside 各種, else the row's own A001. A B row
            ' without such a code cannot take a direct price, so a message is shown and True is
            ' returned.
            Dim strCode As String = ""
            If String.IsNullOrWhiteSpace(strCode_New_1) = False Then
                strCode = strCode_New_1
            Else
                If lstTankahyoMeisai(intGyo).A001.Substring(0, 1) = "B" And strMode <> "各種" Then
                    strCode = stc.PrmGet(lstTankahyoMeisai(intGyo).M900, "SPKijyun_Dcode")
                    If String.IsNullOrWhiteSpace(strCode) Then
                        MessageBox.Show("このデータは直接単価入力できません。コンボリストから基礎単価を選択してください。")
                        Return True
                    End If
                Else
                    strCode = lstTankahyoMeisai(intGyo).A001
                End If
            End If


            '単価置き換え
            strCode = CodeOkikae(gdicT041, strCode)

            '' 補正かかっている場合は直接単価入力不可
            For Each str補正 In Split(gstrHosei, ",")

                ' Each name in the comma list gstrHosei is looked up in M900, and a value starting
                ' with "あり" means that correction is applied. Only 夜間割増 and 小型車割増 under the 広島市
                ' standard are tolerated, by setting b補正設定; any other active correction ends the
                ' call with False.
                Dim str内容 As String = stc.PrmGet(lstTankahyoMeisai(intGyo).M900, str補正.Trim)
                If str内容.Length > 1 AndAlso str内容.Substring(0, 2) = "あり" Then
                    If "夜間割増,小型車割増,".Contains(str補正) AndAlso dic設定("適用基準単価") = "広島市" Then
                        b補正設定 = True
                    Else
                        MessageBox.Show("[" & str補正 & "]がかかっている単価のため、直接入力できません。補正を外してから直接入力してください。")
                        Return False
                    End If
                End If

                ' For 生ｺﾝ打設量夜間割増, a value longer than one character blocks input unless it
                ' contains "夜間割増なし".
                If str内容.Length > 1 AndAlso str補正 = "生ｺﾝ打設量夜間割増" AndAlso
                    str内容.Contains("夜間割増なし") = False Then
                    MessageBox.Show("[" & str補正 & "]がかかっている単価のため、直接入力できません。補正を外してから直接入力してください。")
                    Return False
                End If

                If str補正 = "賃料補正" Or
                        str補正 = "賃料長期補正" Or
                        str補正 = "損率補正" Or
                        str補正 = "鉄筋工補正" Then
                    ' A rate correction blocks input when its text after the first ":" is a number
                    ' other than 1, when it contains "以外", or when it names 損率補正 or 損率長期補正 without
                    ' "補正しない". Example: a value whose second ":" part is 0.9 blocks, while one
                    ' whose second part is 1 passes.
                    If (Split(str内容, ":").Count > 1 AndAlso
                            IsNumeric(Split(str内容, ":")(1)) AndAlso
                            Split(str内容, ":")(1) <> 1) Or
                            str内容.Contains("以外") Or
            (str内容.Contains("損率補正") And str内容.Contains("補正しない") = False) Or
            (str内容.Contains("損率長期補正") And str内容.Contains("補正しない") = False) Then
                        MessageBox.Show("[" & stc.PrmGet(lstTankahyoMeisai(intGyo).M900, str補正) & "]がかかっている単価のため、直接入力できません。補正を外してから直接入力してください。")
                        Return False
                    End If

                End If


            Next

            Dim strTanka As String = ""
            ' strTanka stays empty unless a learned entry exists for the three-byte-prefixed code
            ' in 各種 or 明細 mode. It then holds that entry's numeric 直接単価入力 value, or "0" when the
            ' value is not numeric. A non-empty strTanka later selects the title "直接単価入力".
            If gdicGakusyu.ContainsKey(コード_先頭3バイト付加(strCode.Substring(0, 1), strCode)) And (strMode = "各種" Or strMode = "明細") Then

                If IsNumeric(stc.PrmGet(gdicGakusyu(コード_先頭3バイト付加(strCode.Substring(0, 1), strCode)), "直接単価入力")) Then
                    strTanka = stc.PrmGet(gdicGakusyu(コード_先頭3バイト付加(strCode.Substring(0, 1), strCode)), "直接単価入力").ToString
                Else
                    strTanka = "0"
                End If

            End If

            ' A separate H2_ViewModelClass instance is used for the base-price lookups and for the
            ' final refresh.
            Dim cls基礎単価 As New H2_ViewModelClass
            Dim strUnit As String = ""
            Dim str名称 As String = ""
            Dim str規格 As String = ""
            ' A Decimal set to Nothing is 0, so decTanka_1 starts at 0 and later becomes the value
            ' currently shown for the row.
            Dim decTanka_1 As Decimal = Nothing
            Dim str名称hyouji As String = ""
            Dim str規格hyouji As String = ""
            Dim str単位hyouji As String = ""
            Dim strMemo As String = ""

            ' B rows outside 各種 take name, spec, unit and decC014 from the row itself; every other
            ' row is resolved against the base price list.
            If lstTankahyoMeisai(intGyo).A001.Substring(0, 1) = "B" And strMode <> "各種" Then
                strMemo = ""
                decTanka_1 = Nothing
                str規格 = ""
                decC014 = lstTankahyoMeisai(intGyo).C014
                str名称hyouji = lstTankahyoMeisai(intGyo).名称
                str規格hyouji = lstTankahyoMeisai(intGyo).規格
                str単位hyouji = lstTankahyoMeisai(intGyo).単位
            Else
                Dim strMemo_1 As String = ""
                '' 賃料長期補正_なし 賃料長期割引なしコード
                If gstrMode = "変更" AndAlso
                dic設定.ContainsKey("賃料長期補正自動設定機能使用フラグ") AndAlso dic設定("賃料長期補正自動設定機能使用フラグ").contains("する") AndAlso
                stc.PrmGet(lstTankahyoMeisai(intGyo).M900, "賃料長期補正") = "賃料長期補正_なし" Then
                    ' In 変更 mode, with automatic 賃料長期補正 enabled and the row set to 賃料長期補正_なし, "なし"
                    ' & strCode is recorded in dic設定("賃料長期割引なしコード"). Entries are joined by "[,]",
                    ' and a substring check keeps each code from being added twice.
                    If Not dic設定.ContainsKey("賃料長期割引なしコード") Then
                        dic設定.Add("賃料長期割引なしコード", "なし" & strCode)
                    ElseIf String.IsNullOrWhiteSpace(dic設定("賃料長期割引なしコード")) Then
                        dic設定("賃料長期割引なしコード") = "なし" & strCode
                    Else
                        If dic設定("賃料長期割引なしコード").ToString.Contains(strCode) = False Then
                            dic設定("賃料長期割引なしコード") &= "[,]なし" & strCode
                        End If
                    End If
                End If

                '基礎単価より取得
                resultList = cls基礎単価.KisoKensaku(strCode, lstKisotanka, strMemo_1, dic設定)
                ' An unknown code ends the call with False after a message; the count test and the
                ' FirstOrDefault test report the same case.
                If resultList.Count = 0 Then
                    MessageBox.Show("コード" & strCode & "が見つかりません。(Label_単価入力_Daialog_1)件数⇒" & resultList.Count)
                    Return False
                End If
                Dim driK基礎単価 As KisoTanka = resultList.FirstOrDefault
                If driK基礎単価 Is Nothing Then
                    MessageBox.Show("コード" & strCode & "が見つかりません。(Label_単価入力_Daialog_1)件数⇒0")
                    Return False
                End If
                str名称hyouji = driK基礎単価.名称
                str規格hyouji = driK基礎単価.規格
                str単位hyouji = driK基礎単価.単位
                ' The title records where the shown price comes from. C014 = -1 marks an estimate
                ' price, and a learned direct value marks direct input. Otherwise the base price
                ' formatted as "#,##0.###" is used (1234.5 gives "1,234.5"), and a non-zero base
                ' price is appended to the dialog spec as ";初期値=1234.5".
                If driK基礎単価.C014 = -1 Then
                    strtankaOrgTitle = "見積単価"
                    strMemo = ""
                Else
                    If String.IsNullOrWhiteSpace(strTanka) = False Then
                        strtankaOrgTitle = "直接単価入力"
                    Else
                        strtankaOrgTitle = Format(driK基礎単価.C014, "#,##0.###")
                        If driK基礎単価.C014 <> 0 Then
                            strMemo = ";初期値=" & driK基礎単価.C014
                        End If
                    End If
                End If
                ' decC014 is overwritten with the base price of the resolved code even when the
                ' row carries another price; the restore button and the restore test both compare
                ' against it.
                decC014 = driK基礎単価.C014   '' 基礎単価を優先
                '2021/11/8 到達度対応
                If strtankaOrgTitle = "見積単価" Then
                    ' Choosing the dialog value: estimate prices use the row's C014, and a numeric
                    ' M014 is used as is. A row with a direct price plus a correction uses the
                    ' learned strTanka, or else the number before the first space of M014 ("1500
                    ' +割増" gives 1500). Any other row uses the base price.
                    decTanka_1 = lstTankahyoMeisai(intGyo).C014
                Else
                    If IsNumeric(lstTankahyoMeisai(intGyo).M014) Then
                        decTanka_1 = CDec(lstTankahyoMeisai(intGyo).M014)

                    Else
                        If lstTankahyoMeisai(intGyo).IsTyokusetuTankaAndHosei Then

                            If IsNumeric(strTanka) Then
                                decTanka_1 = CDec(strTanka)
                            Else
                                str補正Memo = lstTankahyoMeisai(intGyo).M014
                                str補正Memo = str補正Memo.Substring(0, str補正Memo.IndexOf(" "))
                                decTanka_1 = CDec(str補正Memo)
                                str補正Memo = Nothing
                            End If

                        Else
                            decTanka_1 = driK基礎単価.C014
                        End If
                    End If
                End If

                ' The initial-value memo is kept only when the shown value differs from the base
                ' price and the title is the formatted base price.
                If decTanka_1 = driK基礎単価.C014 Or strtankaOrgTitle = "見積単価" Or strtankaOrgTitle = "直接単価入力" Then
                    strMemo = ""
                End If

                ' For 置換明細 rows, an edited unit (単位_編集) wins over the base unit.
                If String.IsNullOrWhiteSpace(stc.PrmGet(lstTankahyoMeisai(intGyo).M900, "単位_編集")) = False AndAlso
                    stc.PrmGet(lstTankahyoMeisai(intGyo).M900, "SPMeisai") = "置換明細" Then
                    strUnit = stc.PrmGet(lstTankahyoMeisai(intGyo).M900, "単位_編集")
                Else
                    strUnit = driK基礎単価.単位
                End If
                ' Name and spec come from the row, or from the base price when a new code was
                ' chosen; the spec is prefixed with " / " for the dialog text.
                str名称 = lstTankahyoMeisai(intGyo).名称
                str規格 = " / " & lstTankahyoMeisai(intGyo).規格
                If String.IsNullOrWhiteSpace(strCode_New_1) = False Then
                    str名称 = driK基礎単価.名称
                    str規格 = " / " & driK基礎単価.規格
                End If

            End If
            Dim decTanka_0 As Decimal = Nothing
            ' In 各種 mode the dialog opens at 0 with no memo and no spec text; otherwise it opens
            ' at the current value. decTanka_0 is also the value that counts as unchanged after
            ' the dialog.
            If strMode = "各種" Then
                strMemo = ""
                decTanka_0 = Nothing
                str規格 = ""
            Else
                decTanka_0 = decTanka_1
            End If
            ' B rows always edit a direct price and use the row's own name, spec and unit.
            If lstTankahyoMeisai(intGyo).A001.Substring(0, 1) = "B" Then
                strtankaOrgTitle = "直接単価入力"
                strUnit = lstTankahyoMeisai(intGyo).単位
                str名称 = lstTankahyoMeisai(intGyo).名称
                str規格 = " / " & lstTankahyoMeisai(intGyo).規格
            End If

            Dim strSPKijyun_単位 As String = Nothing
            Dim syousai As String = ""
            ' syousai is the semicolon key=value string given to CalculatorWindow. It holds the
            ' explanation, the unit as "円/unit", limits of ±9,999,999,999 with their conditions
            ' and messages, 2 decimals, and the optional initial-value memo.
            If lstTankahyoMeisai(intGyo).A001.Substring(0, 1) = "B" Then

                syousai = "説明=明細のある単価表[" & str名称 & str規格 & "]を基礎単価に置き換えます。条件の再設定で元の単価表に戻せます。" & _
                "" & vbCrLf & "単位当たりの単価を入力してください。" & _
                ";単位=円/" & strUnit & _
                ";最小値=-9999999999" & _
                ";最大値=9999999999" & _
                ";最小値条件=>" & _
                ";最大値条件=≦" & _
                ";最小値条件メッセージ=最小値[-9,999,999,999]より小さい値です。" & _
                ";最大値条件メッセージ=最大値[9,999,999,999]より大きい値です。" & _
                ";小数点桁数=2" & strMemo 'edit 199R 出来高率
            Else

                '広島県舗装　ビチューマス　AtoﾋﾞﾁｭｰﾏｽOsup3
                'Z1 LD037 広島県舗装　ビチューマス　AstoﾋﾞﾁｭｰﾏｽOsup3
                '広島県 舗装  AtoﾋﾞﾁｭｰﾏｽOsup- Z1 "B6B
                If (stc.PrmGet(lstTankahyoMeisai(intGyo).M900, "SPkubun") = "Z1") AndAlso 歩車道境界ブロック_判定(gstr単価表コード, lstJyokenMeisai) Then
                    ' For Z1 rows accepted by 歩車道境界ブロック_判定, the unit is fixed to "m" when
                    ' 歩車道境界ブロック各種大阪府 is true and to "個" otherwise.
                    If 歩車道境界ブロック各種大阪府() Then
                        strUnit = "m"
                    Else
                        strUnit = "個"
                    End If
                    syousai = "説明=[" & str名称 & str規格 & "]の単位当たりの単価を入力してください。" &
                                        ";単位=円/" & strUnit &
                                        ";最小値=-9999999999" &
                                        ";最大値=9999999999" &
                                        ";最小値条件=>" &
                                        ";最大値条件=≦" &
                                        ";最小値条件メッセージ=最小値[-9,999,999,999]より小さい値です。" &
                                        ";最大値条件メッセージ=最大値[9,999,999,999]より大きい値です。" &
                                        ";小数点桁数=2" & strMemo 'edit 199R 出来高率
                ElseIf (stc.PrmGet(lstTankahyoMeisai(intGyo).M900, "SPkubun") = "Z1") AndAlso 鉄筋コンクリート台付管_判定(gstr単価表コード, "") Then
                    ''　鉄筋コンクリート台付管,「単位：本」
                    strUnit = "本"
                    ' Z1 rows accepted by 鉄筋コンクリート台付管_判定 use the unit "本", leave out spec and
                    ' memo, and open the dialog at 0.
                    syousai = "説明=[" & str名称 & "]の単位当たりの単価を入力してください。" &
                                        ";単位=円/" & strUnit &
                                        ";最小値=-9999999999" &
                                        ";最大値=9999999999" &
                                        ";最小値条件=>" &
                                        ";最大値条件=≦" &
                                        ";最小値条件メッセージ=最小値[-9,999,999,999]より小さい値です。" &
                                        ";最大値条件メッセージ=最大値[9,999,999,999]より大きい値です。" &
                                        ";小数点桁数=2"
                    decTanka_0 = Nothing
                Else
                    ' For 明細置換 rows, the base unit is compared with the screen unit after
                    ' conversion to full width, so "m" and "ｍ" match. When they differ, the dialog
                    ' shows the registered price and asks for the price per base unit, and the
                    ' unit is then saved together with the price.
                    strSPKijyun_単位 = stc.PrmGet(lstTankahyoMeisai(intGyo).M900, "SPKijyun_単位")
                    ''2021/11/24 画面単位と基準単位が異なる場合、基準単位当たりの単価を求める。
                    If StrConv(strSPKijyun_単位, vbWide).Trim <> StrConv(strUnit, vbWide).Trim AndAlso
                        stc.PrmGet(lstTankahyoMeisai(intGyo).M900, "SPMeisai") = "明細置換" Then
                        Dim str登録単価 As String
                        ' Whole prices print without decimals (1200 gives "1,200"); others print
                        ' with up to seven decimals (1200.5 gives "1,200.5").
                        If decTanka_1 = Int(decTanka_1) Then
                            str登録単価 = decTanka_1.ToString("#,###0")
                        Else
                            str登録単価 = decTanka_1.ToString("#,###0.#######")
                        End If
                        syousai = "説明=[" & str名称 & str規格 & "]は、「" & strUnit & "」当たりの単価" & str登録単価 & "円で登録されています。基準単位「" & strSPKijyun_単位 & "」当たりの単価を入力してください。" &
                                            ";単位=円/" & strSPKijyun_単位 &
                                            ";最小値=-9999999999" &
                                            ";最大値=9999999999" &
                                            ";最小値条件=>" &
                                            ";最大値条件=≦" &
                                            ";最小値条件メッセージ=最小値[-9,999,999,999]より小さい値です。" &
                                            ";最大値条件メッセージ=最大値[9,999,999,999]より大きい値です。" &
                                            ";小数点桁数=2" & strMemo 'edit 199R 出来高率
                        b単位_編集_Overwrite = True

                    Else
                        syousai = "説明=[" & str名称 & str規格 & "]の単位当たりの単価を入力してください。" &
                                            ";単位=円/" & strUnit &
                                            ";最小値=-9999999999" &
                                            ";最大値=9999999999" &
                                            ";最小値条件=>" &
                                            ";最大値条件=≦" &
                                            ";最小値条件メッセージ=最小値[-9,999,999,999]より小さい値です。" &
                                            ";最大値条件メッセージ=最大値[9,999,999,999]より大きい値です。" &
                                            ";小数点桁数=2" & strMemo 'edit 199R 出来高率
                    End If
                End If
            End If
            ' The dialog opens at decTanka_0 with syousai. A restore button with decC014 as its
            ' value is offered only when a memo exists and either M014 is numeric or a tolerated
            ' correction is active on a direct-price-plus-correction row.
            Dim calculator = New CalculatorWindow(decTanka_0, syousai)
            Dim bRet As Boolean = False
            Dim 元に戻す As String = ""
            If IsNumeric(lstTankahyoMeisai(intGyo).M014) And Not String.IsNullOrWhiteSpace(strMemo) Then
                calculator.元に戻すボタン表示("表示", decC014.ToString)
            ElseIf b補正設定 AndAlso Not String.IsNullOrWhiteSpace(strMemo) AndAlso lstTankahyoMeisai(intGyo).IsTyokusetuTankaAndHosei() Then
                calculator.元に戻すボタン表示("表示", decC014.ToString)
            End If

            calculator.ShowDialog()
            bRet = calculator.DialogResult
            ' Outside 各種, accepting the same value as the initial one counts as no change. bRet
            ' becomes False, but b直接単価設定 records that the dialog was confirmed, which leaves the
            ' condition row untouched below.
            If bRet Then
                '一覧の単価と同値入力の場合実行されず
                If strMode <> "各種" AndAlso
                decTanka_0 = calculator.LastValue Then

                    bRet = False
                    b直接単価設定 = True
                Else
                    decTanka = calculator.LastValue
                    元に戻す = calculator.str元に戻す
                    'edit 199R S 2023/6/5  出来高率
                    If b補正設定 Then
                        If lstTankahyoMeisai(intGyo).M014.Contains("明細単価") Then
                            str補正Memo = lstTankahyoMeisai(intGyo).M014.Replace("明細単価", "")
                            lstTankahyoMeisai(intGyo).M014 = lstTankahyoMeisai(intGyo).M014.Replace("明細単価", decTanka.ToString)
                        ElseIf lstTankahyoMeisai(intGyo).M014.IndexOf("+") > 1 Then
                            str補正Memo = lstTankahyoMeisai(intGyo).M014.Substring(lstTankahyoMeisai(intGyo).M014.IndexOf("+") - 1)
                            lstTankahyoMeisai(intGyo).M014 = decTanka.ToString & str補正Memo
                        Else
                            str補正Memo = ""
                            lstTankahyoMeisai(intGyo).M014 = ""
                        End If
                    Else
                        lstTankahyoMeisai(intGyo).M014 = ""
                    End If
                    'edit 199R E 2023/6/5
                End If
            End If
            ' The window is disposed only after its values have been copied into decTanka and
            ' 元に戻す.
            calculator.Dispose()
            calculator = Nothing

            ' Handles a cancel or an unchanged value. A real cancel of a 直接単価入力 condition clears
            ' that condition's 選択条件 in lstJyokenMeisai and stores its index in dic設定 as 条件開始行.
            If bRet = False Then
                If String.IsNullOrWhiteSpace(str条件選択) = False AndAlso str条件選択.Contains("直接単価入力") AndAlso b直接単価設定 = False Then
                    For max = 0 To lstJyokenMeisai.Count - 1
                        If lstJyokenMeisai(max).タイトル = strタイトル Then
                            If dic設定.ContainsKey("条件開始行") = True Then
                                dic設定("条件開始行") = max
                            Else
                                dic設定.Add("条件開始行", max)
                            End If
                            lstJyokenMeisai(max).選択条件 = ""
                            Exit For
                        End If
                    Next
                End If
                ' When gintautotan is -1, it is switched to -2 and the call ends with False.
                If gintautotan = -1 Then
                    gintautotan = -2
                    Return False
                End If
                ' Otherwise the initial value is kept as the price. Processing continues only for
                ' the three listed codes, and only when gblnEH公土研 is off; the list test is a
                ' substring match on the space-separated string.
                decTanka = decTanka_0

                If gblnEH公土研 = True Or "B0K00000-CB000000-01 B0K00000-CB000000-02 B0K00000-CB000000-03".Contains(lstTankahyoMeisai(intGyo).A001) = False Then
                    Return False
                End If

            End If

            Dim drK基礎単価 As KisoTanka = Nothing
            ' B rows and 各種 mode replace the row with its base code via Chikan_Jiko_Sub, and in 各種
            ' a non-B strCode overrides SPKijyun_DCode. strCode is reassigned so that the later
            ' 各種-master lookup and the restore lookup use the same code.
            If lstTankahyoMeisai(intGyo).A001.Substring(0, 1) = "B" Or strMode = "各種" Then
                Dim str種別 As String = stc.PrmGet(lstTankahyoMeisai(intGyo).M900, "SPkubun")
                Dim strSPKijyun_DCode As String = stc.PrmGet(lstTankahyoMeisai(intGyo).M900, "SPKijyun_DCode")
                If strMode = "各種" AndAlso strCode.Length > 0 Then
                    If strCode.Substring(0, 1) <> "B" Then
                        strSPKijyun_DCode = strCode
                    End If
                End If
                strCode = strSPKijyun_DCode
                Chikan_Jiko_Sub(intGyo, lstTankahyoMeisai, lstJyoken, lstKisotanka, resultMode, dic設定, lstJyokenMeisai, strSPKijyun_DCode, "", "各種", str名称)

                drK基礎単価 = cls基礎単価.KisoKensaku(strSPKijyun_DCode, lstKisotanka, "", dic設定).FirstOrDefault

                ''  直接単価入力でない・単価区分<>Bである・各種マスタでない場合
                If bRet = False AndAlso lstTankahyoMeisai(intGyo).A001.Substring(0, 1) <> "B" Then
                    Return True
                End If

                Dim str名称_搬入 As String = str名称

                Dim str条件項目_規格 As String = ""
                Dim str表示指定 As String = ""
                ' The spec to show is the part of str条件選択 after "[_]". A "[表示...]" marker
                ' overrides it, a leading "×" is dropped, full-width spaces and characters are
                ' narrowed, and everything from "[絞込" is cut. Example: "A[_]×50[表示50mm]" gives
                ' "×50", then "50", and finally the override "50mm".
                If String.IsNullOrWhiteSpace(str条件選択) = False AndAlso Split(str条件選択, "[_]", -1, CompareMethod.Binary).Count > 1 Then
                    str条件項目_規格 = Split(str条件選択, "[_]", -1, CompareMethod.Binary)(1)

                    'edit 202H s 規格指定表示対応 2024/2/19 
                    If Split(str条件項目_規格, "[表示", -1, CompareMethod.Binary).Count > 1 Then
                        Dim str表示指定1 = Split(str条件項目_規格, "[表示", -1, CompareMethod.Binary)(1)
                        str表示指定1 = Split(str表示指定1, "]", -1, CompareMethod.Binary)(0)

                        str条件項目_規格 = stc.skReplace(str条件項目_規格, "[表示" & str表示指定1 & "]", "")
                        str表示指定 = str表示指定1.Trim
                    End If
                    'edit 202H e 規格指定表示対応 2024/2/19 

                    If str条件項目_規格.StartsWith("×") AndAlso str条件項目_規格.Length > 1 Then
                        str条件項目_規格 = str条件項目_規格.Substring(1)
                    End If
                End If

                If String.IsNullOrEmpty(str表示指定) = False Then
                    str条件項目_規格 = str表示指定
                End If

                str条件項目_規格 = stc.skReplace(str条件項目_規格, "　", " ")
                str条件項目_規格 = StrConv(str条件項目_規格, vbNarrow)
                'edit 202H s
                If str条件項目_規格.Contains("[絞込") Then
                    str条件項目_規格 = str条件項目_規格.Substring(0, str条件項目_規格.IndexOf("[絞込"))
                End If
                'edit 202H e

                Dim vmk As New H2Classes.ViewModel.ViewModel_Kensaku
                Dim str基準側 = stc.skReplace(stc.skReplace(vmk.MojiSeiri_Itigenka(str名称_搬入), "　", ""), " ", "")
                Dim str規格側 = stc.skReplace(stc.skReplace(vmk.MojiSeiri_Itigenka(str条件項目_規格), "　", ""), " ", "")
                ' If the normalised name already contains the normalised spec (after
                ' MojiSeiri_Itigenka and removal of spaces), the spec is dropped so it is not
                ' shown twice; an empty spec is always contained and stays empty.
                If str基準側.Length > 0 AndAlso str基準側.Contains(str規格側) Then
                    str条件項目_規格 = ""
                End If

                ' The replacement record for the old base code keeps the edited name, spec and
                ' unit, both as 編集 values and as A011/A012/A014, plus the originals under the …org
                ' keys.
                gdicGakusyu(strKijyun_Code_OLD & "_置換") = "M900_名称編集=" & str名称_搬入 &
                                    ";M900_規格編集=" & str条件項目_規格 &
                                    ";M900_単位編集=" & lstTankahyoMeisai(intGyo).単位 &
                                    ";M900_A011=" & str名称_搬入 &
                                    ";M900_A012=" & str条件項目_規格 &
                                    ";M900_A014=" & lstTankahyoMeisai(intGyo).単位 &
                                    ";M900_A011org=" & str名称hyouji &
                                    ";M900_A012org=" & str規格hyouji &
                                    ";M900_A014org=" & str単位hyouji
            End If

            ' Codes found in the 各種 master are always stored as direct prices.
            Dim dicKisoTanka = New Dictionary(Of String, String)
            '各種マスタより単価取得
            Set_lstKisoTanka_各種(dicKisoTanka)
            If dicKisoTanka.ContainsKey(strCode) Then
                strtankaOrgTitle = "直接単価入力"
            End If

            ' Estimate path: the title is 見積単価, or the direct base price is itself an estimate
            ' (採用単価種類 = 見積単価 and C014 = -1). The price passes through TankaHsusyori_Keisan with
            ' the keisan_7 rule into both C014 and 単価, and M014 is cleared.
            If strtankaOrgTitle = "見積単価" OrElse (strtankaOrgTitle = "直接単価入力" AndAlso drK基礎単価 IsNot Nothing AndAlso stc.PrmGet(drK基礎単価.M900, "採用単価種類") = "見積単価" AndAlso drK基礎単価.C014 = -1) Then

                lstTankahyoMeisai(intGyo).M014 = ""

                decTanka = stm.TankaHsusyori_Keisan(gdicKeisan("keisan_7"), decTanka, "", 0, "", "", "", "", "", "", "", "")
                lstTankahyoMeisai(intGyo).C014 = decTanka
                lstTankahyoMeisai(intGyo).単価 = decTanka

                ' The learned entry for the old code, the row's M900 and the M900 nested in the
                ' tab-separated gdicT040 entry all receive 見積単価 and spTanka, so the three copies
                ' agree.
                If gdicGakusyu.ContainsKey(strKijyun_Code_OLD) = True Then
                    gdicGakusyu(strKijyun_Code_OLD) = "見積単価=" & decTanka
                Else
                    gdicGakusyu.Add(strKijyun_Code_OLD, "見積単価=" & decTanka)
                End If


                lstTankahyoMeisai(intGyo).M900 = stc.PrmSet(lstTankahyoMeisai(intGyo).M900, "見積単価=" & decTanka)
                lstTankahyoMeisai(intGyo).M900 = stc.PrmSet(lstTankahyoMeisai(intGyo).M900, "spTanka =見積単価")

                Dim str見M900 As String = stc.PrmGet(gdicT040.Item("T040_" & intGyo + 1), "M900", vbTab)
                str見M900 = stc.PrmSet(str見M900, "spTanka =見積単価")
                str見M900 = stc.PrmSet(str見M900, "見積単価=" & decTanka.ToString)
                gdicT040.Item("T040_" & intGyo + 1) = stc.PrmSet(gdicT040.Item("T040_" & intGyo + 1), "M900=" & str見M900, vbTab)

                ' Switching to an estimate price removes the 直接単価入力 gate and sets the 見積単価 flag to
                ' "False".
                If gdicGakusyu.ContainsKey(strKijyun_Code_OLD & "_直接単価入力") = True Then
                    gdicGakusyu.Remove(strKijyun_Code_OLD & "_直接単価入力")
                End If
                If gdicGakusyu.ContainsKey(strKijyun_Code_OLD & "_見積単価") = True Then
                    gdicGakusyu(strKijyun_Code_OLD & "_見積単価") = "False"
                Else
                    gdicGakusyu.Add(strKijyun_Code_OLD & "_見積単価", "False")
                End If
            Else

                ' Direct path: M014 holds the price text, plus the correction suffix when one is
                ' kept. Str puts a leading space before non-negative numbers, which is why Trim is
                ' applied. With a correction, 単価 comes from Cal_M014 on that text; without one, it
                ' comes from TankaHsusyori_Keisan with keisan_7.
                If b補正設定 AndAlso Not String.IsNullOrWhiteSpace(str補正Memo) Then
                    lstTankahyoMeisai(intGyo).M014 = Trim(Str(decTanka)) & str補正Memo
                    lstTankahyoMeisai(intGyo).単価 = (New H2_SP_Keisan).Cal_M014(lstTankahyoMeisai(intGyo).M014, decTanka, lstTankahyoMeisai(intGyo).M900, dic設定, lstTankahyoMeisai(intGyo).A001)

                Else
                    lstTankahyoMeisai(intGyo).M014 = Trim(Str(decTanka))
                    lstTankahyoMeisai(intGyo).単価 = stm.TankaHsusyori_Keisan(gdicKeisan("keisan_7"), decTanka, "", 0, "", "", "", "", "", "", "", "")

                End If

                ' As in the estimate path, the learned entry, the row's M900 and the gdicT040 M900
                ' are updated together. The base unit is saved as 単位_編集 only when the dialog asked
                ' for a price per base unit.
                If gdicGakusyu.ContainsKey(strKijyun_Code_OLD) = True Then
                    gdicGakusyu(strKijyun_Code_OLD) = "直接単価入力=" & decTanka
                Else
                    gdicGakusyu.Add(strKijyun_Code_OLD, "直接単価入力=" & decTanka)
                End If

                lstTankahyoMeisai(intGyo).M900 = stc.PrmSet(lstTankahyoMeisai(intGyo).M900, "直接単価入力=" & decTanka)
                lstTankahyoMeisai(intGyo).M900 = stc.PrmSet(lstTankahyoMeisai(intGyo).M900, "spTanka =直接単価入力")

                Dim str直接M900 As String = stc.PrmGet(gdicT040.Item("T040_" & intGyo + 1), "M900", vbTab)
                str直接M900 = stc.PrmSet(str直接M900, "spTanka =直接単価入力")
                str直接M900 = stc.PrmSet(str直接M900, "直接単価入力=" & decTanka.ToString)
                If b単位_編集_Overwrite AndAlso Not String.IsNullOrWhiteSpace(strSPKijyun_単位) Then
                    str直接M900 = stc.PrmSet(str直接M900, "単位_編集=" & strSPKijyun_単位)
                    lstTankahyoMeisai(intGyo).M900 = stc.PrmSet(lstTankahyoMeisai(intGyo).M900, "単位_編集=" & strSPKijyun_単位)
                End If

                gdicT040.Item("T040_" & intGyo + 1) = stc.PrmSet(gdicT040.Item("T040_" & intGyo + 1), "M900=" & str直接M900, vbTab)

                ' strG is the learned direct value of the old code, read back after it was written
                ' above; it takes part in the restore test below.
                Dim strG As String = ""
                If gdicGakusyu.ContainsKey(strKijyun_Code_OLD) = True AndAlso
                        IsNumeric(stc.PrmGet(gdicGakusyu(strKijyun_Code_OLD), "直接単価入力")) = True Then
                    strG = stc.PrmGet(gdicGakusyu(strKijyun_Code_OLD), "直接単価入力")
                End If
                ' The 見積単価 flag is removed and the 直接単価入力 gate is reset to "False", so a later
                ' call that checks this gate for the same code returns early.
                If gdicGakusyu.ContainsKey(strKijyun_Code_OLD & "_見積単価") = True Then
                    gdicGakusyu.Remove(strKijyun_Code_OLD & "_見積単価")
                End If
                If gdicGakusyu.ContainsKey(strKijyun_Code_OLD & "_直接単価入力") = True Then
                    gdicGakusyu(strKijyun_Code_OLD & "_直接単価入力") = "False"
                Else
                    gdicGakusyu.Add(strKijyun_Code_OLD & "_直接単価入力", "False")
                End If

                ' The stored direct price is undone in two cases: the user pressed restore, or the
                ' restore button was hidden, the price equals decC014, the title is not 直接単価入力 and
                ' no learned direct value exists. M014 and the price keys of M900 are then
                ' cleared. Name, spec, unit, 採用単価名 and 資料名 are reloaded from the base price of
                ' strCode, and the learned direct input for the old code is deleted.
                If 元に戻す = "元に戻す" OrElse (元に戻す = "非表示" AndAlso strtankaOrgTitle <> "直接単価入力" AndAlso decTanka = decC014 AndAlso String.IsNullOrWhiteSpace(strG)) Then
                    ''2023/9/15
                    lstTankahyoMeisai(intGyo).M014 = ""
                    lstTankahyoMeisai(intGyo).M900 = stc.PrmSet(lstTankahyoMeisai(intGyo).M900, "spTanka=")
                    lstTankahyoMeisai(intGyo).M900 = stc.PrmSet(lstTankahyoMeisai(intGyo).M900, "見積単価=")
                    lstTankahyoMeisai(intGyo).M900 = stc.PrmSet(lstTankahyoMeisai(intGyo).M900, "直接単価入力=")
                    lstTankahyoMeisai(intGyo).M900 = stc.PrmSet(lstTankahyoMeisai(intGyo).M900, "単位_編集=")

                    Dim strMemo_2 As String = ""
                    resultList = KisoKensaku(strCode, lstKisotanka, strMemo_2, dic設定)
                    If resultList.Count = 0 Then
                        MessageBox.Show("コード" & コード_先頭3バイト削除(strCode) & "が見つかりません。(Label_単価入力_Daialog_2)件数⇒" & resultList.Count)
                        Return False
                    End If
                    kiso単価Select = resultList.FirstOrDefault
                    If kiso単価Select Is Nothing Then
                        MessageBox.Show("コード" & コード_先頭3バイト削除(strCode) & "が見つかりません。(Label_単価入力_Daialog_2)件数⇒0")
                        Return False
                    End If
                    lstTankahyoMeisai(intGyo).名称 = kiso単価Select.名称
                    lstTankahyoMeisai(intGyo).規格 = kiso単価Select.規格
                    lstTankahyoMeisai(intGyo).単位 = kiso単価Select.単位
                    lstTankahyoMeisai(intGyo).採用単価名 = kiso単価Select.採用単価名
                    lstTankahyoMeisai(intGyo).資料名 = kiso単価Select.資料名
                    Gakusyu_直接単入力_指定コード_削除(strKijyun_Code_OLD)


                End If

            End If

            ' The refresh runs on every path that gets this far, using the updated gdicGakusyu and
            ' gdicT040.
            cls基礎単価.名称_規格_単位_再表示(gdicGakusyu, lstTankahyoMeisai, gdicT040, lstKisotanka, lstJyokenMeisai, dic設定)
            Return True
        Catch ex As Exception
            ' Any exception is written as a warning to both the event log and the file log, shown
            ' to the user, and reported as False.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("Label_単価入力_Daialog に失敗しました " & vbCrLf & ex.Message)
            Return False
        End Try

    End Function
End Class
