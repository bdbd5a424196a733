' Builds the detail rows of a unit-price table from the component codes in dicCode. Each row is
' written twice, to lstTankahyou_Meisai and to dicT040, under the same running row number. The
' codes are first regrouped in the fixed order K, R, Z, S, and an "その他" (Xr) row is inserted after
' each group whose Xr correction is non-zero. Each ordinary row then works out its price category,
' comparison price, rounded quantity and amount, and records its working values as SP* fields in
' its code string. After all groups, a final miscellaneous-expense row takes the part of P_2 not
' yet used by the rows. Its quantity is then distributed by one of two apportioning routines,
' chosen from dic設定. The shared globals (gdicT010, gdicKeisan, gdicGakusyu, gstrMode, gintautotan,
' gblnH2Mode) must be loaded before the call.
Option Strict Off
Option Explicit On

Imports H2.Tankahyo
Imports System.Windows
Imports DORVEVIA.Kiniri.Common
Imports H2Classes.Model
Imports DORVEVIA.Select.Common
Imports DORVEVIA.Kihon.Common
Imports DORVEVIA.Sekisan.Common
Imports DORVEVIA.Sekisan
Imports DORVEVIA.ViewModel
Imports DORVEVIA.Select
Imports DORVEVIA.Innsatu

Partial Public Class H2_ViewModelClass

    ''' <summary>
    ''' ByRef outputs are lstTankahyou_Meisai, which is cleared and refilled; dicT040, which gets
    ''' one "T040_n" entry per row; intSaikeisanF, which is set to 2 when a stored 見積単価 category
    ''' goes blank; and the correction dictionaries, which the callees may update. dicT040 must not
    ''' already hold the "T040_n" keys this method adds, because Dictionary.Add throws on a
    ''' duplicate key and the Catch then ends the run.
    ''' </summary>
    Private Sub lstTankahyouMeisai_Sub(strItiranMode As String, ByRef intSaikeisanF As Integer, ByRef dicT040 As Dictionary(Of String, String), ByRef lstTankahyou_Meisai As List(Of Tankahyou_Meisai), dicCode As Dictionary(Of String, String), dicCode_Kijyun As Dictionary(Of String, String),
                                dicName As Dictionary(Of String, String), dicKoseiKijyun As Dictionary(Of String, Decimal), dicKoseiHosei As Dictionary(Of String, String), dicMitumoritnkaOrg As Dictionary(Of String, Decimal), lstJyoken As List(Of JyokenClass),
                                lstKisoTanka As List(Of KisoTanka), IsEnableItiranSentakuGakysyu As Boolean, strJyoken As String(), intMaxRow_Jyoken As Integer, lstJyokenMeisai As List(Of Jyoken_Meisai), ByRef dicSelectedJoken As Dictionary(Of String, String), ByRef dicAtaiKijyun As Dictionary(Of String, Decimal),
                                dic設定 As Dictionary(Of String, Object), dic発注者別_基準単価 As Dictionary(Of String, String), dicAtaitiku As Dictionary(Of String, Decimal))
        ' Every failure lands in the single Catch at the end. A failure in the middle leaves
        ' lstTankahyou_Meisai and dicT040 holding only the rows completed so far.
        Try
            ' Running row number shared by the list rows and the "T040_n" keys. It only advances
            ' for entries with a non-blank value, so the keys stay contiguous from 1, and the
            ' miscellaneous row takes the next number after the loop.
            Dim intRow_T040 As Integer = 0
            ' Helper instances used throughout. e.PrmGet and e.PrmSet read and write the keyed
            ' fields inside tab- or semicolon-delimited record strings, a and K do the rounding
            ' and price calculations, s reads settings, and p fills T040 records.
            Dim e As New SkClasses.Common.SkStringMath.SkStringData
            Dim a As New SkClasses.Common.SkStringMath.SkStringMath
            Dim s As New SkClasses.Common.Dictionary
            Dim K As New H2_SP_Keisan

            Dim dblTanka2 As Decimal
            Dim dblSuuryou2 As Decimal
            Dim dblMeisai_kingaku As Decimal
            Dim dblTismjitusiyou As Decimal
            Dim dblTismsusuryou As Decimal
            Dim dblTmsizanteisuuryou As Decimal
            Dim dblTismsusuryou2 As Decimal
            Dim dblTismjitusiyou2 As Decimal
            ' Assigned at 573 and reset to 0 at the start of each row.
            Dim dblSanteiSuuryou As Double

            Dim strHyouziKubun As String = ""
            Dim str摘要 As String = ""
            Dim str品名 As String = ""
            Dim str規格 As String = ""
            Dim str単位 As String = ""
            Dim str単位_編集 As String = ""
            Dim strTukekae_kubun As String = ""
            Dim strTukekae_sizai As String = ""
            Dim strTukekae_keihi As String = ""
            Dim str拾い数量 As String = ""
            Dim strJyokenKakitu As String = ""
            Dim strTish_tani2 As String = ""
            Dim strTanka As String = ""
            Dim strT010KizonCode As String = ""
            Dim strT010Key As String = ""
            Dim str適用 As String = ""
            Dim str小数変換 As Integer = 0
            Dim intT010_端数処理 As Integer = 0
            ' 2021.05.08a

            Dim intJyoken_code_convert As Integer = 0
            Dim strS223_dll As String = ""
            Dim strTanka_Keisansiki As String = Nothing

            Dim dblT040_M014 As Decimal = 0

            Dim strKijyunT010Key As String

            ' Stays at -1 when the record's C014 holds -1. That value drives the recalculation
            ' guard and the quoted-price hold further down. It is not reset per row, so an Xr row
            ' or the miscellaneous row passes on whatever the last ordinary row left.
            Dim dbl見積単価 As Decimal
            Dim dbltmp As Nullable(Of Decimal)
            Dim IsNyuuryokuHikaku As Boolean

            ' Set per row by the price category. It tells the later steps whether the price was
            ' typed in directly, which blocks the recalculation of the comparison price from the
            ' base record.
            Dim blnTankaNyuuryoku As Boolean = False
            '諸雑費行
            Dim dblHosei_Kei_P2 As Decimal = dicKoseiHosei("P_2")
            Dim dblSyozappiSuuryou As Decimal

            Dim p As New H2Classes.Model.H2_SP_Models
            Dim strT040Data As String = ""
            ' Ordered row keys, such as "K1" or "KXr", mapped to their T010 record strings. The
            ' main loop walks this in the order it is filled here.
            Dim dickxr As New Dictionary(Of String, String)
            Dim strTukekaeCode_1 As String = ""
            ' A digit is prefixed to each key so that the sorted order groups K (1), R (2), Z (3)
            ' and S (4). For example, keys Z1, K2 and K1 sort as "1K1", "1K2", "3Z1".
            Dim dicForSort As New SortedDictionary(Of String, String)

            Dim strKKubun As String
            Dim strKKubun_next As String

            Dim strT010KizonKey As String
            Dim strCodeKakutei As String

            Dim strwork As String


            For Each diccode2 As KeyValuePair(Of String, String) In dicCode
                Dim sortkey As String = ""
                ' Only the first letter, lower-cased, picks the group digit.
                Dim key = Mid(LCase(diccode2.Key), 1, 1)
                'オリジナルに頭にソート用のキーをつける
                If key = LCase("k") Then
                    sortkey = "1" & diccode2.Key
                ElseIf key = LCase("r") Then
                    sortkey = "2" & diccode2.Key
                ElseIf key = LCase("Z") Then
                    sortkey = "3" & diccode2.Key
                ElseIf key = LCase("s") Then
                    sortkey = "4" & diccode2.Key
                End If
                dicForSort.Add(sortkey, diccode2.Value)
            Next
            strKKubun = ""

            ' strKKubun holds the digit-and-letter prefix of the previous key, such as "1K". A
            ' change of prefix closes the previous group.
            For Each dicCode2_sort As KeyValuePair(Of String, String) In dicForSort
                If strKKubun <> Mid(dicCode2_sort.Key, 1, 2) And strKKubun <> "" Then
                    ' On a group change, "KXr", "RXr" and so on are added for the group just
                    ' finished, but only when its Xr correction exists and is non-zero. The Xr row
                    ' therefore follows that group's own rows.
                    If dicKoseiHosei.ContainsKey(Mid(strKKubun, 2) & "Xr") = True Then
                        If CDbl(dicKoseiHosei(Mid(strKKubun, 2) & "Xr")) <> 0 Then
                            dickxr.Add(Mid(strKKubun, 2) & "Xr", "その他")
                        End If
                    End If
                    strKKubun = Mid(dicCode2_sort.Key, 1, 2)
                Else
                    strKKubun = Mid(dicCode2_sort.Key, 1, 2)
                End If
                ' The digit is dropped again, so "1K1" is stored as "K1". With K1, K2, Z1 and
                ' non-zero KXr and ZXr, the order becomes K1, K2, KXr, Z1, ZXr.
                dickxr.Add(Mid(dicCode2_sort.Key, 2), dicCode2_sort.Value)
            Next

            ' The last group has no following key to trigger the check inside the loop, so its Xr
            ' row is added here.
            If dicKoseiHosei.ContainsKey(Mid(strKKubun, 2) & "Xr") Then
                If CDbl(dicKoseiHosei(Mid(strKKubun, 2) & "Xr")) <> 0 Then
                    dickxr.Add(Mid(strKKubun, 2) & "Xr", "その他")
                End If
            End If
            ' The list is rebuilt from scratch on every call.
            lstTankahyou_Meisai.Clear()

            Dim strA017 As String = ""
            Dim strA020 As String = ""

            For Each kvp As KeyValuePair(Of String, String) In dickxr
                ' Entries with a blank record string produce no row and use no row number.
                If Trim(kvp.Value) <> "" Then

                    ' Per-row fields are reset so that values from the previous row never leak
                    ' into this one. strA017, strA020, blnTankaNyuuryoku and dbl見積単価 are not reset
                    ' here.
                    str品名 = ""
                    str規格 = ""
                    str単位 = ""
                    str単位_編集 = ""
                    strTukekae_kubun = ""
                    strTukekae_sizai = ""
                    strTukekae_keihi = ""
                    str拾い数量 = ""
                    strJyokenKakitu = ""
                    strTish_tani2 = ""
                    strTanka = ""
                    strT010KizonCode = ""
                    strT010Key = ""
                    str適用 = ""
                    str小数変換 = 0
                    intT010_端数処理 = 0
                    dblSanteiSuuryou = 0

                    strTukekaeCode_1 = Nothing

                    intRow_T040 = intRow_T040 + 1

                    ' The original record string. It stays unchanged apart from the 比較単価=-1 mark,
                    ' and it is the source of the base code and, for most categories, of the
                    ' comparison price.
                    strKijyunT010Key = kvp.Value

                    '基準のT010値
                    If InStr(kvp.Key, "Xr") = 0 Then

                        strT010KizonKey = strKijyunT010Key

                        ' The M900 field holds the row's code string of SP* settings. Later steps
                        ' read it and extend it, and it is written back to the row at the end.
                        strT010KizonCode = e.PrmGet(strT010KizonKey, "M900", vbTab)

                        Dim strKoujiSyubetuCD As String = ""
                        Dim strKoukeiKubun As String = ""
                        ' The base code saved by an earlier run, from the SPKijyun_Code field
                        ' written below. When KisoKensaku finds exactly one base record for it,
                        ' that record's A001 replaces it; otherwise the stored code is used as it
                        ' is.
                        strwork = e.PrmGet(strT010KizonCode, "SPKijyun_Code")

                        Dim 基準検索 As IEnumerable(Of KisoTanka) = KisoKensaku(strwork, lstKisoTanka, "", dic設定)
                        If Not IsNothing(基準検索) Then
                            If 基準検索.Count = 1 Then
                                strwork = 基準検索.First.A001
                            End If
                        End If

                        strKKubun_next = e.PrmGet(strT010KizonCode, "SPKubun")

                        ' A learned direct-price entry for this base code takes priority over the
                        ' record's M014. M014 is only used when the stored SPKubun equals the
                        ' current row key, so a row whose group position changed starts with a
                        ' blank price.
                        If gdicGakusyu.ContainsKey(strwork & "_直接単価入力") = True AndAlso gdicGakusyu.ContainsKey(strwork) Then
                            strTanka = e.PrmGet(gdicGakusyu(strwork), "直接単価入力")
                        Else
                            If kvp.Key = strKKubun_next Then
                                strTanka = Trim(e.PrmGet(strT010KizonKey, "M014", vbTab))
                            Else
                                strTanka = ""
                            End If
                        End If

                        ' A real-number surcharge turns the price into an expression over the
                        ' detail price, such as "明細単価 + 500".
                        If dicKoseiHosei.ContainsKey(kvp.Key & "割増額実数入力値") Then
                            strTanka = "明細単価 + " & dicKoseiHosei(kvp.Key & "割増額実数入力値").ToString
                        End If

                        ' strKoukeiKubun and strKoujiSyubetuCD start out empty, and the direct and
                        ' quoted cases below test strKoukeiKubun for 小型車割増 and 夜間割増. Those cases
                        ' therefore only apply when this call supplies a value.
                        Call Hosei_Hantei_Sub("割増　タイヤ損耗費 鉄筋工補正", strKoukeiKubun, strKoujiSyubetuCD, strKKubun_next, strwork, dic設定, "", "")


                        strT010Key = Trim(e.PrmGet(strT010KizonKey, "DicNo", vbTab))
                        '単価区分
                        Dim strTanka_kubun As String = ""
                        ' A record without a DicNo has no price category at all, and its price is
                        ' cleared.
                        If strT010Key <> "" Then
                            '単価区分判定
                            strTanka_kubun = CehckTankaKubun_Hantei(strTanka, strT010Key, strwork)

                            ' spTanka is the category stored by an earlier run. It is compared
                            ' below to detect a change away from 見積単価.
                            strTukekaeCode_1 = e.PrmGet(strT010KizonCode, "spTanka") '見積単価、標準単価表の理由
                            Select Case strTanka_kubun

                                Case "直接単価入力"
                                    blnTankaNyuuryoku = True
                                    ' Direct input marks the record's 規格 as "_".
                                    strT010KizonKey = e.PrmSet(strT010KizonKey, "規格=_", vbTab)
                                    If String.IsNullOrWhiteSpace(strKoukeiKubun) = False Then
                                        If strKoukeiKubun.Contains("小型車割増") = True OrElse strKoukeiKubun.Contains("夜間割増") = True Then
                                            If IsNumeric(strTanka) Then
                                                strTanka_Keisansiki = Trim(e.PrmGet(strKijyunT010Key, "M014", vbTab))
                                                ' For a numeric direct price with a small-vehicle or
                                                ' night surcharge, the part of the M014 expression
                                                ' from its first space onward is appended. For
                                                ' example, "1200" with M014 "明細単価 + 50" becomes
                                                ' "1200 + 50".
                                                If CheckNyryokuTankaAndKeisansiki(strTanka_Keisansiki) Then
                                                    'スペースの後ろをトリム
                                                    strTanka_Keisansiki = strTanka_Keisansiki.Substring(strTanka_Keisansiki.IndexOf(" "))
                                                    strTanka &= strTanka_Keisansiki
                                                End If
                                            End If
                                        End If
                                    End If

                                Case "計算単価"
                                    blnTankaNyuuryoku = False
                                Case "見積単価"
                                    blnTankaNyuuryoku = False
                                    ' Marking the base record's 比較単価 as -1 makes the comparison
                                    ' price below come out as -1 for quoted rows, and that value
                                    ' skips the real-input search.
                                    strKijyunT010Key = e.PrmSet(strKijyunT010Key, "比較単価=-1", vbTab)
                                    If String.IsNullOrWhiteSpace(strKoukeiKubun) = False Then
                                        If strKoukeiKubun.Contains("小型車割増") = True OrElse strKoukeiKubun.Contains("夜間割増") = True Then
                                            strTanka_Keisansiki = Trim(e.PrmGet(strKijyunT010Key, "M014", vbTab))
                                            ' A quoted row keeps its price text only when a
                                            ' surcharge applies and the M014 expression refers to
                                            ' 明細単価. Every other quoted case clears it.
                                            If strTanka_Keisansiki.Contains("明細単価") Then
                                            Else
                                                strTanka = ""
                                            End If
                                        Else
                                            strTanka = ""
                                        End If

                                    Else
                                        strTanka = ""
                                    End If

                                Case "標準単価表"
                                    blnTankaNyuuryoku = False
                                    strTanka = ""
                                ' With no category, the stored spTanka is blanked. If it had been
                                ' 見積単価, intSaikeisanF = 2 tells the caller that a quoted price was
                                ' dropped.
                                Case ""
                                    strT010KizonCode = e.PrmSet(strT010KizonCode, "spTanka=")
                                    blnTankaNyuuryoku = False
                                    strTanka = ""
                                    If strTukekaeCode_1 = "見積単価" Then
                                        intSaikeisanF = 2 ' 2021.05.08a
                                    End If
                            End Select

                        Else
                            strTanka = ""
                        End If
                        ' C014 is the record's quoted price. A non-numeric value counts as 0, and
                        ' -1 is kept as a marker.
                        If IsNumeric(e.PrmGet(strT010KizonKey, "C014", vbTab)) Then
                            dbl見積単価 = CDec(e.PrmGet(strT010KizonKey, "C014", vbTab))
                        Else
                            dbl見積単価 = 0
                        End If


                        Dim strConvert_Jyouken_Join1 As String = e.PrmGet(dic設定("一覧"), kvp.Key, ",")
                        'T010のキーを求めます
                        If strT010KizonKey = "" Then
                            strT010KizonKey = dicCode(kvp.Key)
                        End If

                        ' Standard-table rows take 比較単価 from the possibly edited working record.
                        ' All other categories read it from the original record string.
                        If strTanka_kubun = "標準単価表" Then
                            If IsNumeric(e.PrmGet(strT010KizonKey, "比較単価", vbTab)) Then
                                dblT040_M014 = CDec(e.PrmGet(strT010KizonKey, "比較単価", vbTab))
                            Else
                                dblT040_M014 = 0
                            End If
                        Else
                            ' On a non-numeric comparison price a message is shown, and
                            ' dblT040_M014 is set to 0.
                            If IsNumeric(e.PrmGet(kvp.Value, "比較単価", vbTab)) = False Then
                                MessageBox.Show("比較単価　が正しくありません→" & e.PrmGet(kvp.Value, "比較単価", vbTab))
                                dblT040_M014 = 0
                            Else
                                dblT040_M014 = CDec(e.PrmGet(kvp.Value, "比較単価", vbTab))
                            End If

                        End If

                        ' During recalculation, a row that has become quoted without a stored
                        ' quoted price stops the whole run. The flag and message are set first, so
                        ' the Catch rethrows this exception to the caller instead of only showing
                        ' it.
                        If gstrMode = "再計算" AndAlso strTanka_kubun = "見積単価" AndAlso dbl見積単価 = -1 AndAlso dblT040_M014 >= 0 AndAlso String.IsNullOrEmpty(e.PrmGet(strT010KizonCode, "見積単価")) Then
                            str品名 = e.PrmGet(kvp.Value, "名称", vbTab)
                            gstrSaiKeisanMitumoriTanka = String.Format(" {1}:{0}が見積単価に変更されています。", str品名, kvp.Key)
                            gblnSaiKeisanMitumoriTankaNG = True
                            Throw New ArgumentException("施工ﾊﾟｯｹｰｼﾞ単価表は再作成が必要です。")
                        End If

                        ' When gintautotan is -1, the row must be both in the 見積単価 category and
                        ' marked -1. For any other gintautotan value, the -1 mark alone is enough.
                        If (gintautotan = -1 AndAlso strTanka_kubun = "見積単価" AndAlso dbl見積単価 = -1) OrElse (gintautotan <> -1 AndAlso dbl見積単価 = -1) Then
                            ' In the list-check mode, the quoted-price hold is never evaluated.
                            If strItiranMode = "一覧確認" Then
                            Else
                                'コード入力⇒条件設定へ(同一の基準単価で見積単価が登録されている場合設定をしない)
                                Dim strCode_銘税実 As String = e.PrmGet(strKijyunT010Key, "コード", vbTab)
                                ' In new mode, a code already registered in gdicT055 under its
                                ' "_1001" key is left alone.
                                If strItiranMode = "新規" AndAlso gdicT055.ContainsKey("T055_" & strCode_銘税実 & "_1001") Then

                                Else
                                    ' The hold starts as set, and any condition below may release
                                    ' it. Only a hold that survives both loops triggers automatic
                                    ' stacking or the calculator input.
                                    Dim b見積単価保留 As Boolean = True
                                    For Each condition As Jyoken_Meisai In lstJyokenMeisai
                                        If String.IsNullOrWhiteSpace(condition.タイトル) = False Then
                                            ' A condition titled with this row key whose selection
                                            ' names none of the five listed markers releases the
                                            ' hold, but only when gintjyoukentab is non-zero. When
                                            ' it is 0, the hold stays.
                                            If Split(condition.タイトル, "_")(0) = kvp.Key Then
                                                ' 条件欄に 見積単価が設定されていない時 かつ 条件欄に階層表示がない時 かつ 条件欄に 全登録単価表示がない時 かつ　条件欄に　全見積単価表示がない
                                                If condition.選択条件.Contains("見積単価") = False AndAlso condition.選択条件.Contains("階層表示") = False _
                                                AndAlso condition.選択条件.Contains("全登録単価表示") = False AndAlso condition.選択条件.Contains("全見積単価表示") = False AndAlso condition.選択条件.Contains("コード指定") = False Then
                                                    If gintjyoukentab = 0 Then
                                                        '内部構造変更
                                                        '見積単価に置換はしたい、今回は出来ない　あんちょこの修正が必要
                                                    Else
                                                        '見積単価にしなくても良い
                                                        b見積単価保留 = False
                                                        Exit For
                                                    End If

                                                End If
                                            End If
                                            ' A 1日未満補正 condition releases the hold when 材料 is
                                            ' selected on a non-Z row, or 機械 on a Z row.
                                            If condition.タイトル.Contains("１日未満補正") Then
                                                If condition.選択条件.Contains("材料") AndAlso kvp.Key.StartsWith("Z") = False Then
                                                    b見積単価保留 = False
                                                    Exit For
                                                ElseIf condition.選択条件.Contains("機械") AndAlso kvp.Key.StartsWith("Z") = True Then
                                                    b見積単価保留 = False
                                                    Exit For
                                                End If
                                            End If
                                        End If
                                    Next
                                    For Each condition As Jyoken_Meisai In lstJyokenMeisai
                                        ' Applies only when the base code, after its 3-character
                                        ' prefix is removed, is this one code, and the 生コン
                                        ' automatic surcharge setting includes both real-input
                                        ' options.
                                        If コード_先頭3バイト削除(strwork) = "B0K00000-CB000000-01" Then
                                            If dic設定("生ｺﾝｸﾘｰﾄ割増自動設定機能使用フラグ").contains("生ｺﾝ小型車割増(実数入力)_生ｺﾝその他割増(実数入力)") = True Then
                                                If condition.タイトル.Contains("生ｺﾝｸﾘｰﾄ割増の有無") Then
                                                    For Each 条件検索やつ As Jyoken_Meisai In lstJyokenMeisai
                                                        ' The selection is split on "[,]". A condition whose
                                                        ' second part equals this base code, while the 有無
                                                        ' condition reads あり, is reset. That condition and
                                                        ' the two list entries at positions 行+1 and 行+2 are
                                                        ' set to なし. The inner Exit For only leaves the
                                                        ' inner loop.
                                                        If Split(条件検索やつ.選択条件, "[,]").Count > 2 AndAlso Split(条件検索やつ.選択条件, "[,]")(1) = コード_先頭3バイト削除(strwork) AndAlso condition.選択条件.Contains("あり") Then
                                                            MessageBox.Show("生ｺﾝ単価が直接単価入力のため、条件「あり」を選択できません。" & vbCrLf &
                                                                             "補正があるときは入力する単価に補正の額を加えて入力してください。" & vbCrLf &
                                                                             "設定を「なし」に変更します。")
                                                            condition.選択条件 = "なし"
                                                            condition.選択番号 = "0"
                                                            lstJyokenMeisai(condition.行 + 1).選択条件 = "なし"
                                                            lstJyokenMeisai(condition.行 + 2).選択条件 = "なし"
                                                            b見積単価保留 = False
                                                            Exit For
                                                        End If
                                                    Next

                                                End If
                                            End If
                                        End If
                                    Next

                                    If b見積単価保留 Then
                                        ' With automatic stacking on, gintautotan = -2 reports the
                                        ' pending quoted row and the method returns at once. The
                                        ' rows built so far remain, and no miscellaneous row is
                                        ' added.
                                        If dic設定("自動積み上げ") = "する" Then
                                            gintautotan = -2
                                            Exit Sub
                                        Else
                                            ' The calculator input only runs after the automatic
                                            ' replacement by conditions has completed. Otherwise
                                            ' the hold is dropped and the row goes on unchanged.
                                            If s.ValueGet(dic設定, "指定条件による自動置換", "") = "完了" Then
                                                ' Called for its effects on the ByRef arguments. The
                                                ' row then takes the 見積単価 category, and its quoted
                                                ' price becomes the comparison price this call
                                                ' leaves in dblT040_M014.
                                                Call 見積単価_電卓入力(strCode_銘税実, strT010KizonKey, dblT040_M014, dbltmp, kvp.Key, strKijyunT010Key,
                                                                        dicMitumoritnkaOrg, IsNyuuryokuHikaku, intSaikeisanF,
                                                                           lstJyokenMeisai, strT010KizonCode, dic設定)
                                                strTanka_kubun = "見積単価"
                                                dbl見積単価 = dblT040_M014
                                                '見積単価を設定をする時、登録単価表、更新単価表に見積単価値が登録ある場合、単価種別を直接単価入力とする　2019/12/04
                                                Dim dic名称コード As New Dictionary(Of String, String)
                                                Set_lstKisoTanka_各種(dic名称コード)
                                                ' When the base code is in the registered or updated
                                                ' name-code set, the row is switched to direct
                                                ' input, with the comparison price as the typed
                                                ' price.
                                                If dic名称コード.ContainsKey(e.PrmGet(strT010KizonKey, "コード", vbTab)) Then
                                                    blnTankaNyuuryoku = True
                                                    strT010KizonCode = e.PrmSet(strT010KizonCode, "spTanka=直接単価入力")
                                                    strTanka = dblT040_M014.ToString
                                                    dbl見積単価 = dblT040_M014
                                                End If
                                            Else
                                                b見積単価保留 = False
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                        End If

                        ' A comparison price of -1, such as a quoted row marked above, skips the
                        ' real-input adjustment.
                        If dblT040_M014 <> -1 Then
                            For Each 条件検索やつ As Jyoken_Meisai In lstJyokenMeisai
                                ' Only conditions whose title contains "(実数入力" are candidates. In
                                ' that tail of the title, the part after the first "_" must equal
                                ' the row key.
                                If 条件検索やつ.タイトル.IndexOf("(実数入力") > -1 Then
                                    Dim str条件の話 As String = 条件検索やつ.タイトル.Substring(条件検索やつ.タイトル.IndexOf("(実数入力"))
                                    If Split(str条件の話, "_").Count > 1 AndAlso Split(str条件の話, "_")(1) = kvp.Key Then
                                        ' The selection text before "[_]" and "(実数入力_" must have
                                        ' the form label:number, with a numeric part after the
                                        ' colon, before the price is recalculated.
                                        Dim str検索用の文字列 As String = Split(条件検索やつ.選択条件, "[_]")(0)
                                        str検索用の文字列 = Split(str検索用の文字列, "(実数入力_")(0)

                                        If Split(str検索用の文字列, ":").Count > 1 AndAlso IsNumeric(Split(str検索用の文字列, ":")(1)) Then
                                            Dim strKubm As String = e.PrmGet(strKijyunT010Key, "コード", vbTab)
                                            Dim 基準検索_実数 As IEnumerable(Of KisoTanka) = KisoKensaku(strKubm, lstKisoTanka, "", dic設定)

                                            ' When exactly one base record matches and its C014 is
                                            ' not -1, non-standard rows without direct input are
                                            ' repriced. The base C014 goes through Cal_M014
                                            ' together with the row's price text.
                                            If Not IsNothing(基準検索_実数) AndAlso 基準検索_実数.Count = 1 AndAlso 基準検索_実数.First.C014 <> -1 Then
                                                If strTanka_kubun <> "標準単価表" AndAlso blnTankaNyuuryoku = False Then
                                                    dblT040_M014 = 基準検索_実数.First().C014
                                                    dblT040_M014 = K.Cal_M014(strTanka, dblT040_M014, strT010KizonCode, dic設定, strKubm)
                                                End If

                                            End If


                                            '2022.01.06 歩道境界ブロック（大阪市※案分もれ）
                                            If dicKoseiHosei.ContainsKey("Z1T_2") AndAlso kvp.Key.StartsWith("Z1") AndAlso 歩車道境界ブロック_判定(gstr単価表コード, lstJyokenMeisai) = True Then
                                                If CDbl(dicKoseiHosei("Z1T_2")) = -1 Then
                                                    Exit For
                                                Else
                                                    dblT040_M014 = CDec(dicKoseiHosei("Z1T_2"))
                                                    strT010KizonKey = e.PrmSet(strT010KizonKey, "M013 ='m'", vbTab)

                                                    If strTanka_kubun = "見積単価" OrElse strTanka_kubun = "直接単価入力" Then
                                                        Exit For
                                                    End If
                                                    Exit For
                                                End If

                                                '材料のときの補正にT数-1がいりこみ　2022/04/12
                                            ElseIf dicKoseiHosei.ContainsKey("Z1T_2") AndAlso kvp.Key.StartsWith("Z1") AndAlso 鉄筋コンクリート台付管_判定(gstr単価表コード, "") = True Then ' 2022/04/19
                                                If CDbl(dicKoseiHosei("Z1T_2")) = -1 Then
                                                    Exit For
                                                Else
                                                    dblT040_M014 = CDec(dicKoseiHosei("Z1T_2"))
                                                    strT010KizonKey = e.PrmSet(strT010KizonKey, "M013 ='m'", vbTab)

                                                    If strTanka_kubun = "見積単価" OrElse strTanka_kubun = "直接単価入力" Then
                                                        Exit For
                                                    End If
                                                    Exit For
                                                End If

                                            Else
                                                ' Otherwise, rows that are not quoted, not
                                                ' standard-table and have a base match are
                                                ' recalculated from the base C014.
                                                If strTanka_kubun = "見積単価" OrElse strTanka_kubun = "標準単価表" OrElse 基準検索_実数.Count = 0 Then

                                                Else
                                                    dblT040_M014 = K.Cal_M014(strTanka, 基準検索_実数.First().C014, strT010KizonCode, dic設定, strKubm)
                                                End If

                                            End If

                                            ' Only the first matching real-input condition is
                                            ' used.
                                            Exit For

                                        End If
                                    End If
                                End If
                            Next

                        End If

                        ' The row amount is its r_2 percentage of P_2, rounded afterwards. For
                        ' example, P_2 = 200000 and r_2 = 12.5 give 25000. dicKoseiHosei must
                        ' contain the key with "r_2", "T" and "T_2" appended, and dicKoseiKijyun
                        ' the key with "r", or a lookup throws.
                        dblTismjitusiyou = CDbl(dicKoseiHosei(kvp.Key & "r_2")) * dblHosei_Kei_P2 / 100

                        dblTismjitusiyou = Meisaikinngaku_Hasuusyori(dblTismjitusiyou) '実数明細金額算出　2023.03.13

                        dblTismsusuryou = dicKoseiHosei(kvp.Key & "r_2") 'Tismの割合数量　2018/09/19
                        dblTmsizanteisuuryou = dicKoseiKijyun(kvp.Key & "r") 'Tismの算定基準数量の内訳データ　2018/09/19

                        dblTismsusuryou2 = dicKoseiHosei(kvp.Key & "T")

                        dblTismjitusiyou2 = dicKoseiHosei(kvp.Key & "T_2")

                        str摘要 = e.PrmGet(strT010KizonKey, "備考", vbTab)

                        ' Name, specification and unit come from the helper lookups against the
                        ' base data. The specification then gets the long-term rental correction.
                        str品名 = get_T040_A011_名称(strT010KizonKey, lstKisoTanka, dic設定, "名称")
                        str規格 = get_T040_A012_規格(strT010KizonKey, lstKisoTanka, dic設定, lstJyokenMeisai, "規格")
                        str規格 = 規格編集_賃料長期補正(str規格, strT010KizonCode)

                        str単位 = get_T040_A014_単位(strT010KizonKey, lstKisoTanka, dic設定, "単位")
                        str拾い数量 = e.PrmGet(strT010KizonKey, "M010", vbTab)
                        strJyokenKakitu = e.PrmGet(strT010KizonKey, "M011", vbTab)
                        strTish_tani2 = e.PrmGet(strT010KizonKey, "M013", vbTab)

                        ' For codes not starting with "H", a 供用日 unit in M013 is cleared. For "H"
                        ' codes, it is forced to '供用日'. The Length check keeps Substring from
                        ' running on an empty code.
                        If e.PrmGet(strT010KizonKey, "コード", vbTab).Length > 0 AndAlso e.PrmGet(strT010KizonKey, "コード", vbTab).Substring(0, 1) <> "H" And strTish_tani2.Contains("供用日") Then
                            strTish_tani2 = ""
                        ElseIf e.PrmGet(strT010KizonKey, "コード", vbTab).Length > 0 AndAlso e.PrmGet(strT010KizonKey, "コード", vbTab).Substring(0, 1) = "H" Then
                            strTish_tani2 = "'供用日'"
                        End If


                        ' lstJyoken must have at least one entry, because the base name, SP code
                        ' and K code all come from its first element.
                        Dim strKijyunMeisyo As String = getlstJyoken_Property(kvp.Key & "_name", lstJyoken(0))
                        Dim strKijyunCode As String = getlstJyoken_Property(kvp.Key & "_SP_code", lstJyoken(0))           '#####大阪は名称コード###
                        Dim strKijyunKCode As String = e.PrmGet(lstJyoken(0).Tanka, "C_" & kvp.Key, ",")
                        Dim strKijyunDCode As String = ""
                        ' The orderer-specific base code is only looked up when the K code is
                        ' registered. Otherwise it stays empty.
                        If dic発注者別_基準単価.ContainsKey(strKijyunKCode) = True Then
                            strKijyunDCode = e.PrmGet(dic発注者別_基準単価(strKijyunKCode), "A001")
                        End If
                        Dim 基準検索_等 As IEnumerable(Of KisoTanka) = KisoKensaku(strKijyunCode, lstKisoTanka, "", dic設定)
                        ' A missing base code is only reported here. Outside recalculation, .First
                        ' below then throws on the empty result and the Catch ends the run.
                        If 基準検索_等.Count = 0 Then
                            MessageBox.Show("コード" & strKijyunCode & "が見つかりません。( lstTankahyouMeisai_Sub)件数⇒" & 基準検索_等.Count)
                        End If
                        Dim strKijyunTani As String = ""
                        ' Recalculation reuses the base unit stored by the previous run and only
                        ' falls back to the base record when that is blank.
                        If gstrMode <> "再計算" Then
                            strKijyunTani = 基準検索_等.First.単位

                        Else
                            Dim strCode_銘税実 As String = e.PrmGet(strT010KizonKey, "コード", vbTab)
                            strKijyunTani = e.PrmGet(strT010KizonCode, "SPKijyun_単位")
                            If String.IsNullOrWhiteSpace(strKijyunTani) Then
                                strKijyunTani = 基準検索_等.First.単位
                            End If
                            ' An "H" code with a blank unit and no numeric package amount gets the
                            ' base unit in quotes, for example 'm'.
                            If ((strCode_銘税実.Length > 1 AndAlso String.IsNullOrWhiteSpace(strTish_tani2) AndAlso strCode_銘税実.Substring(0, 1) = "H") = True) _
                               And IsNumeric(e.PrmGet(strT010KizonCode, "施工パッケージ明細金額")) = False Then
                                strTish_tani2 = "'" & strKijyunTani & "'"
                            End If
                        End If


                        ' Stores the row's working values in its code string: group key,
                        ' percentages, base name, prices, codes and unit. The next run reads
                        ' SPKubun, SPKijyun_Code and SPKijyun_単位 back, and this run reads SPr and
                        ' SPT further down.
                        strT010KizonCode = e.PrmSet(strT010KizonCode, "SPkubun=" & kvp.Key)
                        strT010KizonCode = e.PrmSet(strT010KizonCode, "SPr_2=" & dicKoseiHosei(kvp.Key & "r_2"))
                        strT010KizonCode = e.PrmSet(strT010KizonCode, "SPr=" & dicKoseiKijyun(kvp.Key & "r"))
                        strT010KizonCode = e.PrmSet(strT010KizonCode, "SPT_2=" & dicKoseiHosei(kvp.Key & "T_2"))
                        strT010KizonCode = e.PrmSet(strT010KizonCode, "SPT=" & dicKoseiHosei(kvp.Key & "T"))
                        strT010KizonCode = e.PrmSet(strT010KizonCode, "SPKijyun_Meisyo=" & strKijyunMeisyo)
                        strT010KizonCode = e.PrmSet(strT010KizonCode, "SPKijyun_Tanka=" & dicAtaiKijyun(kvp.Key))           '表示金額 2018/11/01
                        strT010KizonCode = e.PrmSet(strT010KizonCode, "SPKijyun_TankaOrg=" & dicAtaiKijyun(kvp.Key & "_org1"))           '表示金額 2018/11/01
                        strT010KizonCode = e.PrmSet(strT010KizonCode, "SPKijyun_Code=" & strKijyunCode)
                        strT010KizonCode = e.PrmSet(strT010KizonCode, "SPKijyun_KCode=" & strKijyunKCode)
                        strT010KizonCode = e.PrmSet(strT010KizonCode, "SPKijyun_DCode=" & strKijyunDCode)
                        strT010KizonCode = e.PrmSet(strT010KizonCode, "SPKijyun_単位=" & strKijyunTani)

                        strT010Key = e.PrmGet(strT010KizonKey, "DicNo", vbTab)

                        ' A zero price gives quantity 0. This also keeps the quantity division
                        ' below from dividing by zero.
                        If dblT040_M014 = 0 Then
                            dblSuuryou2 = 0

                        ElseIf IsNumeric(e.PrmGet(strT010KizonCode, "施工パッケージ明細金額")) AndAlso e.PrmGet(strT010KizonCode, "明細ユーザー集計区分") = "支給品費" Then

                            dblSuuryou2 = 1
                            dblT040_M014 = CDec(e.PrmGet(strT010KizonCode, "施工パッケージ明細金額"))
                            dblTismjitusiyou = dblT040_M014  '実数の場合,端数処理した金額をそのまま入れる
                            strTanka = dblT040_M014.ToString
                            If gblnEH公土研 = True AndAlso strKijyunCode.StartsWith("B") Then
                                Dim dblT040_M014_単価なし As Decimal = CDec(e.PrmGet(gdicT010(strT010Key), "C014", vbTab))
                                If dblT040_M014_単価なし <> 0 Then
                                    dbl見積単価 = dblT040_M014_単価なし
                                End If
                            Else
                                dbl見積単価 = CDec(e.PrmGet(gdicT010(strT010Key), "C014", vbTab))
                            End If
                        Else
                            ' When a package amount exists, the price text is kept only for direct
                            ' input, and taken from the stored 直接単価入力 field.
                            If IsNumeric(e.PrmGet(strT010KizonCode, "施工パッケージ明細金額")) Then
                                If blnTankaNyuuryoku Then
                                    strTanka = e.PrmGet(strT010KizonCode, "直接単価入力")
                                Else
                                    strTanka = ""
                                End If
                            End If

                            Dim str集計区分 As String = e.PrmGet(gdicT010(strT010Key), "A006", vbTab)

                            ' The price is rounded according to the aggregation class A006.
                            ' intT010_端数処理 is still 0 at this point, because the row's I020 is
                            ' only read afterwards.
                            dblT040_M014 = a.TankaHsusyori_Keisan(gdicKeisan("keisan_7"), dblT040_M014,
                                                                  str集計区分, intT010_端数処理, gdicKeisan("keisan_30"), gdicKeisan("keisan_31"), gdicKeisan("keisan_32"),
                                                                  gdicKeisan("keisan_33"), gdicKeisan("keisan_34"), gdicKeisan("keisan_35"), gdicKeisan("keisan_36"), gdicKeisan("keisan_37"))

                            ' The class picks the quantity rounding keys. D uses I020 as an
                            ' offset, so I020 = 2 gives keisan_12 and keisan_21. H, B and J use
                            ' fixed pairs. Any other class keeps the keys of the previous row, and
                            ' they start out empty.
                            If LCase(str集計区分) = LCase("D") Then
                                strA017 = "keisan_" & Trim(Str(10 + Int(e.PrmGet(gdicT010(strT010Key), "I020", vbTab))))
                                strA020 = "keisan_" & Trim(Str(19 + Int(e.PrmGet(gdicT010(strT010Key), "I020", vbTab))))
                            ElseIf LCase(str集計区分) = LCase("H") Then
                                strA017 = "keisan_16"
                                strA020 = "keisan_25"
                            ElseIf LCase(str集計区分) = LCase("B") Then
                                strA017 = "keisan_8"
                                strA020 = "keisan_17"
                            ElseIf LCase(str集計区分) = LCase("J") Then
                                strA017 = "keisan_9"
                                strA020 = "keisan_18"
                            End If

                            Dim dblTism割合 As Decimal = dicKoseiHosei(kvp.Key & "r_2") 'Tismの算定基準数量の内訳データ2　2019/1/15
                            Dim dblHosei_Kei As Decimal = dblHosei_Kei_P2 'Tismの割合数量　2019/1/15
                            ' The quantity is the row amount divided by the price, rounded by the
                            ' chosen keys. For example, 200000 × 12.5 / 100 / 5000 = 5. The amount
                            ' is then price × rounded quantity, rounded again.
                            dblSuuryou2 = a.SuuryouHsusyori_Keisan(gdicKeisan(strA017), gdicKeisan(strA020), 1, (dblHosei_Kei * dblTism割合 / 100) / dblT040_M014)
                            dblSanteiSuuryou = (dblHosei_Kei * dblTism割合 / 100) / dblT040_M014 ' 2019/01/20

                            dblTismjitusiyou = dblT040_M014 * dblSuuryou2

                            dblTismjitusiyou = Meisaikinngaku_Hasuusyori(dblTismjitusiyou) '実数明細金額算出　2023.06.13

                        End If

                        ' -1 means that no decimal setting has been found yet. In that case the
                        ' T010 record's I000 is used further down.
                        str小数変換 = -1


                        strCodeKakutei = e.PrmGet(strKijyunT010Key, "コード", vbTab)

                        ' The confirmed-condition table, keyed by base code, overrides the decimal
                        ' setting and the specification.
                        If gdicJyokenKakutei.ContainsKey(strCodeKakutei) = True Then
                            With gdicJyokenKakutei(strCodeKakutei)
                                str小数変換 = e.PrmGet(gdicJyokenKakutei(strCodeKakutei), "I000", vbTab)
                                str規格 = e.PrmGet(gdicJyokenKakutei(strCodeKakutei), "A012", vbTab)
                            End With
                        Else
                            ' When gblnH2Mode is True, a B code with a non-space third character
                            ' is retried with its 3-character prefix replaced by "B".
                            If (gblnH2Mode = True) AndAlso (strCodeKakutei.Length > 3) AndAlso (strCodeKakutei.StartsWith("B")) AndAlso (strCodeKakutei.Substring(2, 1) <> " ") Then
                                Dim strCodeKakutei2 As String = コード_先頭3バイト削除(strCodeKakutei)
                                strCodeKakutei2 = コード_先頭3バイト付加("B", strCodeKakutei2)
                                If gdicJyokenKakutei.ContainsKey(strCodeKakutei2) = True Then
                                    With gdicJyokenKakutei(strCodeKakutei2)
                                        str小数変換 = e.PrmGet(gdicJyokenKakutei(strCodeKakutei2), "I000", vbTab)
                                        str規格 = e.PrmGet(gdicJyokenKakutei(strCodeKakutei2), "A012", vbTab) '2019.05.30
                                    End With
                                End If
                            End If
                        End If

                        ' The price category is checked again with the finished code string and
                        ' price text.
                        Call CehckTankaKubun(dic設定, strT010KizonCode, strTanka, strT010Key, strTanka_kubun, lstJyoken, lstJyokenMeisai, lstKisoTanka)

                        ' The row's T010 record, which must exist under its DicNo, supplies the
                        ' unit edit, applied code, display class and replacement flags.
                        strT040Data = gdicT010(strT010Key)

                        If str小数変換 = -1 Then
                            str小数変換 = e.PrmGet(strT040Data, "I000", vbTab)
                        End If
                        str単位_編集 = e.PrmGet(strT040Data, "A004", vbTab)
                        str適用 = e.PrmGet(strT040Data, "A001", vbTab)
                        strHyouziKubun = MakeTukekaeCode(e.PrmGet(strT040Data, "M900", vbTab))

                        ' A space is appended before the first character is taken, so an empty
                        ' field yields " " rather than an empty string.
                        strTukekae_kubun = Mid(e.PrmGet(strT040Data, "A006", vbTab) & " ", 1, 1)
                        strTukekae_sizai = Mid(e.PrmGet(strT040Data, "A007", vbTab) & " ", 1, 1)
                        strTukekae_keihi = Mid(e.PrmGet(strT040Data, "A008", vbTab) & " ", 1, 1)

                        If IsNumeric(e.PrmGet(strT040Data, "I020", vbTab)) Then
                            intT010_端数処理 = e.PrmGet(strT040Data, "I020", vbTab)
                        Else
                            intT010_端数処理 = 0
                        End If

                        If str規格 Is Nothing Then
                            str規格 = ""
                        End If

                        Call Kikaku_Hosei(strKoukeiKubun, strT010KizonCode, strJyokenKakitu, str規格, dic設定)

                        '2020.03.25 空白の見積単価の目視対応
                        Dim 明細見積単価 As Decimal = 0
                        ' SPr holds the base breakdown percentage stored above, so dividing by 100
                        ' turns 10 into 0.1. SPT is the standard share.
                        If IsNumeric(e.PrmGet(strT010KizonCode, "SPr")) Then
                            明細見積単価 = CDec(e.PrmGet(strT010KizonCode, "SPr")) / 100
                        End If

                        Dim 明細標準見積単価 As Decimal = 0
                        If IsNumeric(e.PrmGet(strT010KizonCode, "SPT")) Then
                            明細標準見積単価 = CDec(e.PrmGet(strT010KizonCode, "SPT"))
                        End If

                        ' dblS and dblG are the base and entered real-input values for the row's
                        ' group, and both default to 1. The ratio is P × share / (base price × S /
                        ' G). For example, 100000 × 0.1 / (5000 × 1 / 1) = 2.
                        Dim 実数入力値_対価 As String = "0"
                        Dim 実数入力_基準単価_基 As Decimal = dicAtaiKijyun(kvp.Key & "_org")
                        Dim dblS As Decimal = 1
                        Dim dblG As Decimal = 1
                        If dicKoseiHosei.ContainsKey(strKKubun_next & "実数入力値_基準") = True Then
                            dblS = CDec(dicKoseiHosei(strKKubun_next & "実数入力値_基準"))
                        End If
                        If dicKoseiHosei.ContainsKey(strKKubun_next & "実数入力値") = True Then
                            dblG = CDec(dicKoseiHosei(strKKubun_next & "実数入力値"))
                        End If

                        '2022.04.22
                        If 歩車道境界ブロック_判定(gstr単価表コード, lstJyokenMeisai) = True OrElse 鉄筋コンクリート台付管_判定(gstr単価表コード, "") Then
                            dblG = 1
                        End If

                        ' Rows with a quantity get the ratio rounded by HasuSyori. Rows with only
                        ' an unrounded calculated quantity get it unrounded. A zero in G, S or the
                        ' base price gives "0" instead of a division.
                        If dblSuuryou2 <> 0 AndAlso 明細標準見積単価 <> 0 Then
                            If dblG = 0 OrElse 実数入力_基準単価_基 = 0 OrElse dblS = 0 Then
                                実数入力値_対価 = "0"
                            Else
                                実数入力値_対価 = CDec(a.HasuSyori("四捨五入", 5, dicKoseiKijyun("P") * 明細見積単価 * 1 / ((実数入力_基準単価_基 * dblS) / dblG))).ToString
                            End If
                            '　decimalだの、doubleだの計算する際は基本decimalに寄せれ基本的にはおけ　2023.02.15
                        ElseIf dblSanteiSuuryou <> 0 AndAlso 明細標準見積単価 <> 0 Then
                            If dblG = 0 OrElse 実数入力_基準単価_基 = 0 OrElse dblS = 0 Then
                                実数入力値_対価 = "0"
                            Else
                                実数入力値_対価 = (dicKoseiKijyun("P") * 明細見積単価 * 1 / ((実数入力_基準単価_基 * dblS) / dblG)).ToString
                            End If
                        End If

                        '2022.11.17

                        If 歩車道境界ブロック_判定(gstr単価表コード, lstJyokenMeisai) AndAlso kvp.Key = "Z1" Then
                            dblT040_M014 = K.Cal_M014(e.PrmGet(strT010KizonKey, "M014", vbTab), CDec(e.PrmGet(strT010KizonKey, "C014", vbTab)), strT010KizonCode, dic設定, e.PrmGet(strT010KizonKey, "A001", vbTab))
                            If dblT040_M014 <> 0 Then
                                dblSuuryou2 = a.SuuryouHsusyori_Keisan(gdicKeisan(strA017), gdicKeisan(strA020), 1, dblTismjitusiyou / dblT040_M014)
                            End If

                            ' A unit of m becomes ｍ or 個 depending on the prefecture check. Any
                            ' other unit is kept. The chosen unit is also written to the code
                            ' string and to the learned replacement entry.
                            If e.PrmGet(strT010KizonKey, "単位", vbTab) = "m" Then
                                If 歩車道境界ブロック各種大阪府() = True Then
                                    str単位 = "ｍ"
                                Else
                                    str単位 = "個"
                                End If
                            Else
                                str単位 = e.PrmGet(strT010KizonKey, "単位", vbTab)
                            End If

                            strTish_tani2 = "'" & str単位 & "'"
                            strT010KizonCode = e.PrmSet(strT010KizonCode, "単位_編集=" & str単位)

                            '20230718 コンクリート側溝 (歩車道境界ブロック) 単位編集にも加工入れておく
                            If (gdicGakusyu.ContainsKey(strKijyunCode & "_置換")) Then
                                gdicGakusyu(strKijyunCode & "_置換") = e.PrmSet(gdicGakusyu(strKijyunCode & "_置換"), "M900_単位編集=" & str単位)
                            End If

                            ' For the real-input ratio, the third condition in lstJyokenMeisai
                            ' must exist. Its selection before "(実数入力" must read 実数入力…:n.
                            If dblSuuryou2 = 0 OrElse dblG = 0 OrElse 実数入力_基準単価_基 = 0 OrElse dblS = 0 Then
                                実数入力値_対価 = "0"
                            Else
                                '20220718 台付管だけ 注1と注2で実数の位置が逆
                                strwork = Split(lstJyokenMeisai(2).選択条件, "(実数入力")(0) 'Z1-70
                                If strwork.StartsWith("実数入力") AndAlso Split(strwork, ":").Count = 2 AndAlso IsNumeric(Split(strwork, ":")(1)) = True Then
                                    ' Hiroshima rules: a 製品長 title gives 1/n (0 gives "0"), a
                                    ' 100m当 title gives n/100 (250 gives 2.5), and any other title
                                    ' gives n. Tokyo with a 1個当り長さ title gives 1/n, where 0 gives
                                    ' "1".
                                    If gdic設定("適用基準単価").contains("広島県") = True Then
                                        If lstJyokenMeisai(2).タイトル IsNot Nothing AndAlso lstJyokenMeisai(2).タイトル.Contains("製品長") Then
                                            If CDec(Split(strwork, ":")(1)) = 0 Then
                                                実数入力値_対価 = "0"
                                            Else
                                                実数入力値_対価 = (1 / CDec(Split(strwork, ":")(1))).ToString
                                            End If
                                        ElseIf lstJyokenMeisai(2).タイトル IsNot Nothing AndAlso lstJyokenMeisai(2).タイトル.Contains("100m当") Then
                                            実数入力値_対価 = CDec(CDbl(Split(strwork, ":")(1)) / 100).ToString
                                        Else
                                            実数入力値_対価 = Split(strwork, ":")(1)

                                        End If
                                    ElseIf gstr条件_発注者 = "東京都" AndAlso lstJyokenMeisai(2).タイトル IsNot Nothing AndAlso lstJyokenMeisai(2).タイトル.Contains("1個当り長さ") Then
                                        If CDec(Split(strwork, ":")(1)) = 0 Then
                                            実数入力値_対価 = "1"
                                        Else
                                            実数入力値_対価 = (1 / CDec(Split(strwork, ":")(1))).ToString
                                        End If
                                    Else
                                        実数入力値_対価 = Split(strwork, ":")(1)
                                    End If
                                Else
                                    ' Without a numeric entry, the base price is first turned into
                                    ' a per-unit price by dividing by the quantity, and the usual
                                    ' ratio formula is applied.
                                    Dim 実数入力_基準単価_本体 As New Decimal
                                    実数入力_基準単価_本体 = 実数入力_基準単価_基 / (dblSuuryou2)
                                    実数入力値_対価 = (dicKoseiKijyun("P") * 明細見積単価 * 1 / ((実数入力_基準単価_本体 * dblS) / dblG)).ToString

                                End If
                            End If

                        End If

                        ' Reinforced-concrete pipe Z1 rows are handled like sidewalk blocks,
                        ' except that the quantity is not rounded, m becomes 本, and a numeric
                        ' entry n gives 1/n, with 0 giving "1".
                        If 鉄筋コンクリート台付管_判定(gstr単価表コード, "") AndAlso kvp.Key = "Z1" Then
                            dblT040_M014 = K.Cal_M014(e.PrmGet(strT010KizonKey, "M014", vbTab), CDec(e.PrmGet(strT010KizonKey, "C014", vbTab)), strT010KizonCode, dic設定, e.PrmGet(strT010KizonKey, "A001", vbTab))
                            If dblT040_M014 <> 0 Then
                                dblSuuryou2 = CDec(dblTismjitusiyou / dblT040_M014)
                            End If
                            If e.PrmGet(strT010KizonKey, "単位", vbTab) = "m" Then
                                str単位 = "本"     '　2022/04/20　現状はm*√ｍ を個*本に変換だけ

                            Else
                                str単位 = e.PrmGet(strT010KizonKey, "単位", vbTab)     '　2022/04/20　現状はm*√ｍ を個*本に変換だけ
                            End If

                            strTish_tani2 = "'" & str単位 & "'"
                            strT010KizonCode = e.PrmSet(strT010KizonCode, "単位_編集=" & str単位)
                            If (gdicGakusyu.ContainsKey(strKijyunCode & "_置換")) Then
                                gdicGakusyu(strKijyunCode & "_置換") = e.PrmSet(gdicGakusyu(strKijyunCode & "_置換"), "M900_単位編集=" & str単位)
                            End If
                            If dblSuuryou2 = 0 OrElse dblG = 0 OrElse 実数入力_基準単価_基 = 0 OrElse dblS = 0 Then
                                実数入力値_対価 = "0"
                            Else
                                strwork = Split(lstJyokenMeisai(2).選択条件, "(実数入力")(0)
                                If strwork.StartsWith("実数入力") AndAlso Split(strwork, ":").Count = 2 AndAlso IsNumeric(Split(strwork, ":")(1)) = True Then
                                    If CDec(Split(strwork, ":")(1)) = 0 Then
                                        実数入力値_対価 = "1"
                                    Else
                                        実数入力値_対価 = CStr(1 / CDbl(CDec(Split(strwork, ":")(1))))
                                    End If
                                Else
                                    Dim 実数入力_基準単価_本体 As New Decimal
                                    実数入力_基準単価_本体 = 実数入力_基準単価_基 / (dblSuuryou2)
                                    実数入力値_対価 = (dicKoseiKijyun("P") * 明細見積単価 * 1 / ((実数入力_基準単価_本体 * dblS) / dblG)).ToString
                                End If
                            End If
                        End If


                        ' The ratio is stored as 機労材数量, and a ";" delimiter is appended to the
                        ' code string.
                        strT010KizonCode = e.PrmSet_Delimita付加(e.PrmSet(strT010KizonCode, "機労材数量=" & 実数入力値_対価), ";")

                        Call CehckTankaKubun(dic設定, strT010KizonCode, strTanka, strT010Key, strTanka_kubun, lstJyoken, lstJyokenMeisai, lstKisoTanka)

                        ' The list row and the T040 record receive the same values, so the screen
                        ' and the saved data agree.
                        lstTankahyou_Add(lstTankahyou_Meisai, intRow_T040, str単位_編集, strTukekae_kubun, strTukekae_sizai, strTukekae_keihi, str品名, str規格, dblTmsizanteisuuryou, dblTismsusuryou, dblSuuryou2, str単位, dblT040_M014, dblTismjitusiyou,
                                         "端数処理", dblTismsusuryou2, dblTismjitusiyou2, str拾い数量, strJyokenKakitu, strTish_tani2, strTanka, strT010KizonCode, strT010Key, strHyouziKubun, str摘要, dbl見積単価, str適用, str小数変換, intT010_端数処理, "", "", "", intJyoken_code_convert, strS223_dll)
                        p.T040_Data_Set(strT040Data, str適用, str品名, str規格, str単位, dblSuuryou2, dblT040_M014, dblTismjitusiyou, str拾い数量, strJyokenKakitu, strTish_tani2, strTanka, strT010KizonCode, str小数変換, dbl見積単価)

                        ' Rows not stored as 見積単価 get their original quoted price back into C014
                        ' when dicMitumoritnkaOrg holds one for the key.
                        If e.PrmGet(strT010KizonCode, "spTanka").Trim() <> "見積単価" Then
                            If dicMitumoritnkaOrg.ContainsKey(kvp.Key) = True Then
                                strT040Data = e.PrmSet(strT040Data, "C014=" & Trim(dicMitumoritnkaOrg(kvp.Key)), vbTab)
                            End If
                        End If

                        strwork = e.PrmGet(strT010KizonCode, "SPKijyun_Code")
                        ' Non-B base codes with an orderer-specific code use that code instead,
                        ' after prefix removal and the sidewalk-block conversion.
                        If (strwork.Substring(0, 1) <> "B") And (String.IsNullOrWhiteSpace(e.PrmGet(strT010KizonCode, "SPKijyun_DCode")) = False) Then
                            strwork = e.PrmGet(strT010KizonCode, "SPKijyun_DCode")

                            strwork = 歩車道境界ブロック_変換(コード_先頭3バイト削除(strwork), dic設定, lstJyokenMeisai)
                        End If

                        ' A000 stores the base code without its 3-character prefix. M032 nests
                        ' name and specification as "A011=…;A012=…".
                        strT040Data = e.PrmSet(strT040Data, "A000=" & コード_先頭3バイト削除(strwork), vbTab)
                        strT040Data = e.PrmSet(strT040Data, "M011=" & strJyokenKakitu, vbTab)
                        strT040Data = e.PrmSet(strT040Data, "M032=A011=" & str品名 & ";A012=" & str規格, vbTab)
                        ' Keys are "T040_" plus the row number, so T040_3 matches the third list
                        ' row.
                        dicT040.Add("T040_" & Trim(Str(intRow_T040)), strT040Data)


                    Else
                        '基準のT010値
                        strT040Data = ""
                        ' The Xr key picks a group label whose leading digit, 1 to 4, is used to
                        ' build the lookup codes below.
                        Dim str基準コード As String = ""
                        Select Case LCase(kvp.Key)
                            Case LCase("KXr")
                                str基準コード = "1機械"
                            Case LCase("RXr")
                                str基準コード = "2労務"
                            Case LCase("ZXr")
                                str基準コード = "3材料"
                            Case LCase("SXr")
                                str基準コード = "4市場単価"
                        End Select

                        ' The "その他" amount is the group's Xr percentage of P_2, rounded by
                        ' keisan_7. For example, 3 % of 200000 is 6000.
                        dblTanka2 = CDbl(dicKoseiHosei(Mid(kvp.Key, 1, 1) & "Xr")) * dblHosei_Kei_P2 / 100
                        dblTanka2 = a.TankaHsusyori_Keisan(gdicKeisan("keisan_7"), dblTanka2, "", 0, "", "", "", "", "", "", "", "")

                        Dim strT010Key諸雑費 As String = ""

                        dblTismjitusiyou = dblTanka2 '実数明細金額算出　2023.03.13


                        dblTismjitusiyou = Meisaikinngaku_Hasuusyori(dblTismjitusiyou) '実数明細金額算出　2023.06.13


                        If gblnH2Mode = True Then


                            Dim bln諸雑費コードあり As Boolean = False
                            ' When gblnH2Mode is True, the record is found by scanning gdicT010
                            ' for this A001 code. The loop does not stop early, so the last match
                            ' wins. Without a match, the last element of lstKisoTanka after
                            ' KisoKensaku_get supplies the key.
                            Dim strT010Kizon諸雑費 As String = "D08J00009000" & Mid(str基準コード, 1, 1) & "000000000"
                            For Each kvpT010 In gdicT010
                                If e.PrmGet(kvpT010.Value, "A001", vbTab) = strT010Kizon諸雑費 Then
                                    bln諸雑費コードあり = True
                                    strT010Key諸雑費 = kvpT010.Key
                                End If
                            Next
                            If bln諸雑費コードあり = False Then
                                Call KisoKensaku_get(strT010Kizon諸雑費, lstKisoTanka, "", dic設定)
                                If IsNothing(lstKisoTanka) = False AndAlso lstKisoTanka.Count > 0 Then
                                    strT010Key諸雑費 = lstKisoTanka(lstKisoTanka.Count - 1).dicNo
                                End If
                            End If
                            strT040Data = gdicT010(strT010Key諸雑費)
                            If IsNumeric(e.PrmGet(strT040Data, "I020", vbTab)) Then
                                intT010_端数処理 = e.PrmGet(strT040Data, "I020", vbTab)
                            Else
                                intT010_端数処理 = 0
                            End If
                        Else
                            ' Otherwise the record is "T010_100" plus the group digit. When that
                            ' key is missing, a new record from T040_Data_New is used instead.
                            If gdicT010.ContainsKey("T010_100" & Mid(str基準コード, 1, 1)) = False Then
                                p.T040_Data_New(strT040Data)
                                If IsNumeric(e.PrmGet(strT040Data, "I020", vbTab)) Then
                                    intT010_端数処理 = e.PrmGet(strT040Data, "I020", vbTab)
                                Else
                                    intT010_端数処理 = 0
                                End If
                            Else
                                strT040Data = gdicT010("T010_100" & Mid(str基準コード, 1, 1))
                                If IsNumeric(e.PrmGet(strT040Data, "I020", vbTab)) Then
                                    intT010_端数処理 = e.PrmGet(strT040Data, "I020", vbTab)
                                Else
                                    intT010_端数処理 = 0
                                End If
                            End If
                        End If


                        str単位_編集 = e.PrmGet(strT040Data, "A004", vbTab)
                        str適用 = e.PrmGet(strT040Data, "A001", vbTab)
                        strTukekae_kubun = Mid(e.PrmGet(strT040Data, "A006", vbTab) & " ", 1, 1)
                        strTukekae_sizai = Mid(e.PrmGet(strT040Data, "A007", vbTab) & " ", 1, 1)
                        strTukekae_keihi = Mid(e.PrmGet(strT040Data, "A008", vbTab) & " ", 1, 1)
                        strHyouziKubun = MakeTukekaeCode(e.PrmGet(strT040Data, "M900", vbTab))
                        str摘要 = e.PrmGet(strT040Data, "A013", vbTab)
                        str品名 = e.PrmGet(strT040Data, "A011", vbTab) '名称-1
                        str単位 = e.PrmGet(strT040Data, "A014", vbTab)

                        ' The share column shows the Xr percentage. These rows use quantity 1,
                        ' with the amount as the price.
                        dblTismsusuryou = dicKoseiHosei(Mid(kvp.Key, 1, 1) & "Xr")

                        str小数変換 = e.PrmGet(strT040Data, "I000", vbTab)
                        strTanka = Trim(CStr(dblTanka2))

                        ' The code string for an Xr row carries only its key and share, with no
                        ' base fields.
                        strT010KizonCode = "SPkubun=" & kvp.Key & ";SPr_2=" & dicKoseiHosei(kvp.Key)

                        lstTankahyou_Add(lstTankahyou_Meisai, intRow_T040, str単位_編集, strTukekae_kubun, strTukekae_sizai, strTukekae_keihi, str品名, "", 0, dblTismsusuryou, 1, str単位,
                                          dblTanka2, dblTismjitusiyou, "端数処理", 0, 0, str拾い数量, strJyokenKakitu, strTish_tani2, strTanka,
                                            strT010KizonCode, "", strHyouziKubun, e.PrmGet(strT040Data, "A013", vbTab), dbl見積単価, str適用, str小数変換, intT010_端数処理, "", "", "", intJyoken_code_convert, strS223_dll)

                        p.T040_Data_Set(strT040Data, str適用, str品名, "", str単位, 1, dblTanka2, dblTismjitusiyou, str拾い数量, strJyokenKakitu, strTish_tani2, strTanka, strT010KizonCode, str小数変換, "")
                        dicT040.Add("T040_" & Trim(CStr(intRow_T040)), strT040Data)


                    End If

                    ' Running total of every row amount, including the Xr rows, used for the
                    ' miscellaneous remainder.
                    dblMeisai_kingaku = dblMeisai_kingaku + dblTismjitusiyou
                End If

            Next
            ' The miscellaneous amount is whatever P_2 the rows did not use. For example, 200000 −
            ' 198500 = 1500. It is negative when the rows exceed P_2.
            dblSyozappiSuuryou = dblHosei_Kei_P2 - dblMeisai_kingaku
            dblTismjitusiyou = dblSyozappiSuuryou
            strT040Data = ""
            Dim strキー名 As String = ""
            '2020/1/30

            If gblnH2Mode = True Then


                ' Same lookup as for the Xr rows, with one fixed code: the last gdicT010 match
                ' wins, or else the last lstKisoTanka element after KisoKensaku_get.
                Dim bln諸雑費コードあり As Boolean = False
                Dim strSearch諸雑費 As String = "D08J000010001000000000"
                For Each kvpT010 In gdicT010
                    If e.PrmGet(kvpT010.Value, "A001", vbTab) = strSearch諸雑費 Then
                        bln諸雑費コードあり = True
                        strキー名 = kvpT010.Key
                    End If
                Next
                If bln諸雑費コードあり = False Then
                    Call KisoKensaku_get(strSearch諸雑費, lstKisoTanka, "", dic設定)
                    If IsNothing(lstKisoTanka) = False AndAlso lstKisoTanka.Count > 0 Then
                        strキー名 = lstKisoTanka(lstKisoTanka.Count - 1).dicNo
                    End If
                End If
                strT040Data = gdicT010(strキー名)
            Else
                ' Outside DORVEVIA mode T010_1005 is required. Without it only a message is shown,
                ' and the row is built from an empty record.
                strキー名 = "T010_1005"
                If gdicT010.ContainsKey("T010_1005") = False Then
                    MessageBox.Show("諸雑費　T010_1005　が含まれていません。担当者に連絡してください。")
                Else
                    strT040Data = gdicT010("T010_1005")
                End If
            End If

            str単位_編集 = e.PrmGet(strT040Data, "A004", vbTab)
            ' The applied code comes from MakeKisoCode rather than from the record's A001 field.
            str適用 = MakeKisoCode(strT040Data)
            strHyouziKubun = MakeTukekaeCode(e.PrmGet(strT040Data, "M900", vbTab))
            strTukekae_kubun = Mid(e.PrmGet(strT040Data, "A006", vbTab) & " ", 1, 1)
            strTukekae_sizai = Mid(e.PrmGet(strT040Data, "A007", vbTab) & " ", 1, 1)
            strTukekae_keihi = Mid(e.PrmGet(strT040Data, "A008", vbTab) & " ", 1, 1)
            str摘要 = e.PrmGet(strT040Data, "A013", vbTab)
            str品名 = e.PrmGet(strT040Data, "A011", vbTab)
            ' Non-numeric I000 or I020 values count as 0.
            If IsNumeric(e.PrmGet(strT040Data, "I000", vbTab)) Then
                str小数変換 = e.PrmGet(strT040Data, "I000", vbTab)
            Else
                str小数変換 = 0
            End If
            If IsNumeric(e.PrmGet(strT040Data, "I020", vbTab)) Then
                intT010_端数処理 = e.PrmGet(strT040Data, "I020", vbTab)
            Else
                intT010_端数処理 = 0
            End If
            str単位 = e.PrmGet(strT040Data, "A014", vbTab)

            ' dicKoseiHosei must hold "XXr", which supplies both the share shown and the SPr_2
            ' field of the code string.
            dblTismsusuryou = dicKoseiHosei("XXr")

            strTanka = Trim(CStr(dblSyozappiSuuryou))

            strT010KizonCode = "SPkubun=XXr;SPr_2=" & dicKoseiHosei("XXr")

            ' The miscellaneous row takes the number after the last component row.
            intRow_T040 = intRow_T040 + 1

            lstTankahyou_Add(lstTankahyou_Meisai, intRow_T040, str単位_編集, strTukekae_kubun, strTukekae_sizai, strTukekae_keihi, str品名, "", 0, dblTismsusuryou, 1, str単位,
                                          dblSyozappiSuuryou, dblTismjitusiyou, "端数処理", 0, 0, str拾い数量, strJyokenKakitu, strTish_tani2, strTanka, strT010KizonCode, "", strHyouziKubun, str摘要, dbl見積単価, str適用, str小数変換, intT010_端数処理, "", "", "", intJyoken_code_convert, strS223_dll)

            ' Str puts a leading space before non-negative numbers, so 1500 is passed as " 1500".
            p.T040_Data_Set(strT040Data, str適用, str品名, "", str単位, 1, Str(dblSyozappiSuuryou), Str(dblTismjitusiyou), "", "", "", strTanka, strT010KizonCode, str小数変換, "")
            dicT040.Add("T040_" & Trim(Str(intRow_T040)), strT040Data)

            '//諸雑費の補正はproperty.Tankaにてここで書き込み・・・①-1【現場諸雑費】
            If (dic設定("その他行等非表示機能使用フラグ").ToString = "1" And dic設定("明細の参考数量算方法選択使用フラグ") = "その他行を非表示にするときのみ案分する") OrElse dic設定("明細の参考数量算方法選択使用フラグ") = "その他行の金額を機労材に案分する" Then
                Call 諸雑費行_按分数量計算_諸雑費業その他業を除いて案分(dicKoseiHosei, dicT040, lstTankahyou_Meisai, dic設定)
            Else
                Call 諸雑費行_按分数量計算_単純に計算(dicKoseiHosei, dicT040, lstTankahyou_Meisai, dic設定)

            End If

        Catch ex As Exception
            ' A recalculation stopped by a changed quoted price is logged to file and rethrown, so
            ' the caller sees the failure.
            If gstrMode = "再計算" AndAlso gblnSaiKeisanMitumoriTankaNG Then
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                Throw
            End If
            ' Any other error is logged to the event log and the file and shown to the user, but
            ' not rethrown. The caller then continues with whatever rows were built.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("lstTankahyouMeisai_Sub に失敗しました。" & vbCrLf & ex.Message)
        End Try

    End Sub

End Class
