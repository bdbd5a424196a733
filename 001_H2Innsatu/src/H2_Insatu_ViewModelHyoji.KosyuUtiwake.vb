' Builds the detail rows of the 工種別内訳 (breakdown by work type) report and writes them page by page
' into the spread grid. The single function walks design numbers 1 to 50. For each one it filters
' the hierarchy entries in dicKaiso and collects the entries that reach output into dickyari.
' Whenever the kind of detail changes or a page-break depth is reached, it first inserts total
' rows through G2_GetAtaiData_Tankahyo_工種別内訳_合計行挿入 and then hands the batch to
' G2_GetAtaiData_Tanhyou_sub for rendering. State shared with the caller travels through ByRef
' arguments (page offsets, DicPageKomoku, dicitiran) and the class-level _dic定数 constants. Any
' exception is logged and turned into a False result.
Option Explicit On
Option Strict Off
Imports System.ComponentModel
Imports H2Classes.Model
Imports jp.co.ixtevia.h2
Imports h2.H2_Insatu_ModelHyoji
Imports H2.Innsatu.Data
Imports h2.H2Utility
Imports Sk_Namespace
Imports GrapeCity.Windows.SpreadGrid
Imports System.Data.SqlClient

Partial Public Class H2_Insatu_ViewModelHyoji
    Implements IDisposable, INotifyPropertyChanged


#Region "Get(帳票詳細)"
    ''' <summary>
    ''' Returns True when output finished, when the Esc flag stopped it, or when there were no
    ''' detail rows. Returns False when the level settings fail validation or an exception is
    ''' caught. As side effects it advances intPageOffset and intSekkeiNoOld, may append page
    ''' entries to DicPageKomoku, and replaces dicitiran with the template dictionary.
    ''' </summary>
    Private Function G2_GetAtaiData_Tanhyou_工種別内訳(intRuisekiPageNo As Integer, intSheetNo As Integer, GcSpTemplate As GcSpreadGrid, ByRef GcSp As GcSpreadGrid, recTemplateProperty As TemplateProperty, lstTemplateKomokuProperty As List(Of TemplateKomokuProperty), lstU000_U040_Kijyun As List(Of Row_U000_U040), lstU000_U040_Taisyo As List(Of Row_U000_U040), recGI_U0_00U040_Kijyun_Heder As Row_U000_U040, recGI_U0_00U040_Taisyo_Heder As Row_U000_U040, TblU000_U040 As DataTable, dicKaiso As Dictionary(Of Decimal, String), ByRef dicitiran As Dictionary(Of Decimal, String), dicL002_L003 As Dictionary(Of Integer, Integer), ByRef intRecCntPageGyo As Integer, ByRef intPageOffset As Integer, ByRef intKojiPageOffset As Integer, ByRef DicPageKomoku As Dictionary(Of Integer, String), ByRef intSekkeiNoOld As Integer, ByRef dicA004 As Dictionary(Of String, String), ByRef DsSekkeisyo As DataSet_Sekkeisyo, ByRef DsSagyo As DataSet_Sagyo) As Boolean

        Try
            ' Helper that reads and writes the "key=value" items inside the record strings used
            ' throughout. PrmGet reads an item and PrmSet replaces one; both work on the template
            ' definition and on each hierarchy record.
            Dim strwork As New SkClasses.Common.SkStringMath.SkStringData
            ' Used for ValueGet lookups in _dic定数 with an empty-string default, so a missing
            ' constant reads as "" and fails the IsNumeric checks instead of throwing. It also
            ' does the final dicCopy.
            Dim dicAsreckey As New SkClasses.Common.Dictionary
            ' Created once per call and passed to every G2_GetAtaiData_Tanhyou_sub call, so
            ' whatever the sub stores in it carries over between batches and design numbers.
            Dim dicKoumokuKousin As New Dictionary(Of Integer, String)

            ' Reports 20% progress to the view before any settings are read.
            RaiseEvent ProgressBaer_changed(20, "20%")

            ' When H2_Insatu.gintEsc is 2 the method returns True before any output.
            If H2_Insatu.gintEsc = 2 Then
                Return True
            End If


            '-------------------------
            'ページ内明細出力用リスト初期化
            '-------------------------
            Dim lstHyomatuProperty_Meisai As New List(Of HyomatuProperty)
            '行属性
            Dim recHyomatuProperty_Gyou As New HyomatuProperty
            '表題属性列
            Dim recHyomatuProperty_tutuke As New HyomatuProperty
            '行属性
            lstHyomatuProperty_Meisai.Add(recHyomatuProperty_Gyou)
            '表題属性列
            lstHyomatuProperty_Meisai.Add(recHyomatuProperty_tutuke)
            '-------------------------

            intPageOffset = 0
            ' With no base rows there is nothing to print: the Else branch shows a message and
            ' still returns True, so the caller does not treat it as an error.
            If lstU000_U040_Kijyun.Count > 0 Then
                ' Working level settings for the batch currently being built. They are empty until
                ' the first entry is processed, and because "" is not numeric the first entry
                ' always takes the batch-break branch. They are reloaded from the template
                ' whenever the detail kind switches between 直工 and 経費.
                Dim strKeihitorimei As String = ""
                Dim strKaipegeLevel As String = ""
                Dim strSyoKeisanLevel As String = ""
                Dim strTyuKeisanLevel As String = ""
                Dim strDaiKeisanLevel As String = ""
                Dim strGroupLevel As String = ""
                Dim strKaisikaipegeLevel As String = ""

                'ノートによると直工積上を特殊処理します。
                'この場合この改ページのタイミングが後からの計算でONにならないタイミングとなるので
                '帳票全体でのパラメータ「改ページグループル－トの時出す改頁位置（最初の出現）」は外します。
                'グ　ル－プ化位置、それより下位を計算する場合は必要な事

                Dim strKaipege As String = strwork.PrmGet(recTemplateProperty.定義情報, "直接工事費で改ページするレベル")
                Dim strKaisikaipege As String = strwork.PrmGet(recTemplateProperty.定義情報, "直接工事費で改ページする上位のレベル")
                Dim strKeiHmeikaipege As String = strwork.PrmGet(recTemplateProperty.定義情報, "経費明細で改ページするレベル")
                Dim strKeiHmeikaisikaipege As String = strwork.PrmGet(recTemplateProperty.定義情報, "経費明細でで改ページする上位のレベル")
                Dim dickyari As New Dictionary(Of Decimal, String)
                ' Target levels for sub, middle and grand totals, for direct work (直接工事費) and for
                ' expenses (経費明細). They are validated together below and passed unchanged to every
                ' total-row insertion.
                Dim strSyoKeisanTarget As String = strwork.PrmGet(recTemplateProperty.定義情報, "直接工事費で小計をとるレベル")
                Dim strTyuKeisanTarget As String = strwork.PrmGet(recTemplateProperty.定義情報, "直接工事費で中計をとるレベル")
                Dim strDaiKeisanTarget As String = strwork.PrmGet(recTemplateProperty.定義情報, "直接工事費で大計をとるレベル")
                Dim strGroupKaisoSyoryo As String = strwork.PrmGet(recTemplateProperty.定義情報, "直接工事費でグループ化のレベル")
                Dim strKeiHmeiSyoKeisanTarget As String = strwork.PrmGet(recTemplateProperty.定義情報, "経費明細で小計をとるレベル")
                Dim strKeiHmeiTyuKeisanTarget As String = strwork.PrmGet(recTemplateProperty.定義情報, "経費明細で中計をとるレベル")
                Dim strKeiHmeiDaiKeisanTarget As String = strwork.PrmGet(recTemplateProperty.定義情報, "経費明細で大計をとるレベル")
                Dim strGroupKeiHmei As String = strwork.PrmGet(recTemplateProperty.定義情報, "経費積上でグループ化のレベル")
                ' Depths at which a blank spacer row is inserted before an entry, one for direct
                ' work and one for expenses. They are only used when numeric.
                Dim strJikensyaKisotanka As String = strwork.PrmGet(recTemplateProperty.定義情報, "直接工事費で行間に空白行を追加するレベル")
                Dim strKeiHmeiJikensyaKisotanka As String = strwork.PrmGet(recTemplateProperty.定義情報, "経費明細で行間に空白行を追加するレベル")
                ' Selects the Tokyo water "配管材料" filtering applied to each hierarchy entry below.
                ' Any other value disables that filtering.
                Dim strTokusyuyousiki As String = strwork.PrmGet(recTemplateProperty.定義情報, "特殊な様式")
                ' Running amounts for the sub, middle and grand total levels, with the key of the
                ' row each was taken from. A key of -1 means no row has been captured yet.
                Dim 階層数量 As Decimal = 0D
                Dim 階層数量中計 As Decimal = 0D
                Dim 階層数量大計 As Decimal = 0D
                Dim 階層数量中計設定行 As Integer = -1
                Dim 階層数量大計設定行 As Integer = -1
                Dim 階層数量小計設定行 As Integer = -1

                ' strKeisansaki and intNeststrOld hold the record string and depth of the entry at
                ' the last batch break; they are passed to the total-row insertion.
                ' strSyousaimeiChk_direct tracks the detail kind of the previous entry. dicgrp
                ' maps "kind_名称" to a comma-separated list of row keys sharing that name at the
                ' grouping depth.
                Dim strKeisansaki As String = ""
                Dim intNeststrOld As Integer = 0
                Dim strSyousaimeiChk_direct As String = ""
                Dim dicgrp As New Dictionary(Of String, String)
                ' Stops the whole output with False when the page-break and total level settings
                ' do not pass the cross-check.
                If Not 工種別内訳設定値チェック(strKaipege, strKeiHmeikaipege, strSyoKeisanTarget, strKeiHmeiSyoKeisanTarget, strTyuKeisanTarget, strKeiHmeiTyuKeisanTarget, strDaiKeisanTarget, strKeiHmeiDaiKeisanTarget) Then
                    Return False
                End If

                ' Always 0 here; it is only forwarded to the output sub.
                Dim debag As Integer = 0
                ' Combine-mode setting. It decides which 経費 entries take part for individual
                ' designs and for the combined pass (design number 50). It is overwritten below
                ' when grouping is configured and the design count is numeric.
                Dim strgousan As String = strwork.PrmGet(recTemplateProperty.定義情報, "合算時の特殊な処理").Trim
                ' Only the part before the first "_" is kept, e.g. "3_2" gives "3". It is later
                ' required to be numeric and at least 1.
                Dim strkeiHsekkeiNo As String = Split(strwork.PrmGet(recTemplateProperty.定義情報, "経費積上レベル").Trim, "_")(0)

                ' Design numbers 1 to 50 are visited in order. Number 50 is the pass used for the
                ' combined (合算) output, and 31 shares some of its exceptions below.
                For Sk_SekkeiNo As Integer = 1 To 50
                    '通常は点在設計番号を抹消して「全部」をとるが
                    '配管スリーブ設計書で、非表示設計書である「配管スリーブ」を選択して
                    '点在設計書が選択された場合に限り、点在設計書選択となる。
                    If Not IsNumeric(dicAsreckey.ValueGet(_dic定数, "点在設計番号", "")) OrElse Sk_SekkeiNo = CInt(_dic定数("点在設計番号")) OrElse CInt(_dic定数("点在設計番号")) = 0 Then
                        ' When 点在設計番号 is numeric, the page-numbering key follows the design number
                        ' being processed.
                        If IsNumeric(dicAsreckey.ValueGet(_dic定数, "点在設計番号", "")) Then
                            intSekkeiNoOld = Sk_SekkeiNo
                        End If
                        '経費の直工積みあげには合算に 精査_設計（積上）はいる。
                        If IsNumeric(strGroupKaisoSyoryo) OrElse IsNumeric(strGroupKeiHmei) Then
                            '単独設計時合計行を追加する。
                            If IsNumeric(dicAsreckey.ValueGet(_dic定数, "設計数", "")) Then
                                ' Example: with 設計数 = 3, numbers 1 to 49 are skipped and only 50
                                ' runs, with combine mode forced to "combined only". With 設計数 = 1,
                                ' every number runs in "individual only" mode.
                                If CInt(dicAsreckey.ValueGet(_dic定数, "設計数", "")) > 1 Then
                                    If Sk_SekkeiNo < 50 Then
                                        Continue For
                                    End If
                                    strgousan = "｢経費詳細｣定義を合算にのみ使用する"
                                Else
                                    strgousan = "｢経費詳細｣定義を単独にのみ使用する"
                                End If
                            End If
                        End If
                        '指定した設計書が経費始まりの場合 第一階層をひとつつ減じる
                        経費明細帳票定義差し替え(Sk_SekkeiNo, dicKaiso, dicitiran, _dic定数)
                        '単独設計時でなく　合算時　の場合の判断KEYとする為
                        If Sk_SekkeiNo > 1 Then
                            ' From the second design number on, the page offset is taken from the
                            ' number of page entries already collected, so later output is
                            ' positioned after the earlier pages.
                            intPageOffset = DicPageKomoku.Count - 1
                        End If
                        ' The empty Then is the pass branch. A number proceeds when it is within
                        ' 最大工事番号, is 50, or combine mode is blank or does not mention ｢経費詳細｣定義;
                        ' otherwise it is skipped. CInt on a missing 最大工事番号 throws and ends in the
                        ' Catch.
                        If Sk_SekkeiNo <= CInt(_dic定数("最大工事番号")) OrElse Sk_SekkeiNo = 50 OrElse String.IsNullOrWhiteSpace(strgousan) OrElse Not strgousan.Contains("｢経費詳細｣定義") Then
                        Else
                            Continue For
                        End If
                        ' The last key and record added to the batch, used when flushing after the
                        ' loop and to key synthetic group rows.
                        Dim ValueGetReckeyOld As String = ""
                        Dim ValueGetRecValueOld As String = ""
                        Dim intKeisansakiGyo As Integer
                        ' Becomes True once a depth-1 entry has been seen. Until then, a depth-0
                        ' entry missing from dicitiran, or a 経費明細 entry, ends this design's pass
                        ' early.
                        Dim checkbox As Boolean = False

                        ' Keys are Decimal. Non-negative keys index lstU000_U040_Kijyun; negative
                        ' keys fail the first check below.
                        For Each RecItem In dicKaiso
                            ' "Excluding 配管材料" mode: an entry is skipped only when its レベル名称
                            ' carries the "[レベル名称]" marker and the text after it contains 配管材料.
                            If strTokusyuyousiki = "東京都水道　配管材料　以外" Then
                                If Split(strwork.PrmGet(RecItem.Value, "レベル名称"), "[レベル名称]").Count <= 1 OrElse Not Trim(Split(strwork.PrmGet(RecItem.Value, "レベル名称"), "[レベル名称]")(1)).Contains("配管材料") Then
                                Else
                                    Continue For
                                End If
                            ElseIf strTokusyuyousiki = "東京都水道　配管材料　のみ" Then
                                ' "Only 配管材料" mode: entries with the marker but without 配管材料 are
                                ' skipped. Entries with no marker at all are kept.
                                If Split(strwork.PrmGet(RecItem.Value, "レベル名称"), "[レベル名称]").Count > 1 AndAlso Not Trim(Split(strwork.PrmGet(RecItem.Value, "レベル名称"), "[レベル名称]")(1)).Contains("配管材料") Then
                                    Continue For
                                End If
                            End If
                            ' With Option Strict Off, the string 設計番号 is compared numerically with
                            ' the loop number. An entry passes when grouping is on and several
                            ' designs exist, when it has no numeric design number, or when the
                            ' number matches the current one.
                            If ((IsNumeric(strGroupKaisoSyoryo) OrElse IsNumeric(strGroupKeiHmei)) AndAlso (IsNumeric(dicAsreckey.ValueGet(_dic定数, "設計数", "")) AndAlso CInt(dicAsreckey.ValueGet(_dic定数, "設計数", "")) > 1)) OrElse
                                                                                        (Not IsNumeric(strwork.PrmGet(RecItem.Value, "設計番号")) OrElse strwork.PrmGet(RecItem.Value, "設計番号") = Sk_SekkeiNo) Then
                                ' "Both" mode lets every entry through. "Combined only" drops 経費
                                ' entries belonging to design numbers below 50. "Individual only"
                                ' drops entries belonging to design number 50.
                                If strgousan = "｢経費詳細｣定義を個別・合算の両方に使用する" OrElse
                                   (Not (strgousan = "｢経費詳細｣定義を合算にのみ使用する" AndAlso Not String.IsNullOrWhiteSpace(strwork.PrmGet(RecItem.Value, "明細種別")) AndAlso strwork.PrmGet(RecItem.Value, "明細種別").Contains("経費") AndAlso IsNumeric(strwork.PrmGet(RecItem.Value, "設計番号")) AndAlso strwork.PrmGet(RecItem.Value, "設計番号") < 50) AndAlso
                                    Not (strgousan = "｢経費詳細｣定義を個別にのみ使用する" AndAlso IsNumeric(strwork.PrmGet(RecItem.Value, "設計番号")) AndAlso strwork.PrmGet(RecItem.Value, "設計番号") = 50)) Then

                                    strKeihitorimei = strwork.PrmGet(RecItem.Value, "階層の深さ").Trim

                                    If RecItem.Key > -1 AndAlso (Not "ABCI".Contains(lstU000_U040_Kijyun(Convert.ToInt32(RecItem.Key)).U040_A006_区分) And dicAsreckey.ValueGet(_dic定数, "CheckBox_KisotankaHyoji", "") <> "True") Then
                                    ElseIf (dicitiran.ContainsKey(RecItem.Key) = "False") Then
                                        ' For design numbers 31 and 50 a missing entry is simply
                                        ' skipped. For the others, a depth-0 entry met before any
                                        ' depth-1 entry advances intSekkeiNoOld, discards the
                                        ' batch and ends this design's pass.
                                        Select Case Sk_SekkeiNo
                                            Case 31
                                                Continue For
                                            Case 50
                                                Continue For
                                        End Select
                                        If strKeihitorimei.Trim = "0" AndAlso Not checkbox Then
                                            intSekkeiNoOld = intSekkeiNoOld + 1
                                            dickyari.Clear()
                                            Exit For
                                        End If
                                        Continue For
                                    End If

                                    '経費のはじめに直工を置くか直工の始まりに経費を置くか（中ほど）を考えた時
                                    'サンプル帳票を見ると経費がものを言うはず
                                    If strSyousaimeiChk_direct = "" Then strSyousaimeiChk_direct = strwork.PrmGet(RecItem.Value, "明細種別")

                                    ' Same early exit for the first 経費明細 entry, again except for
                                    ' numbers 31 and 50. The rest of the loop runs only for
                                    ' entries seen after the pass is established.
                                    Select Case Sk_SekkeiNo
                                        Case 31
                                        Case 50
                                        Case Else
                                            If strwork.PrmGet(RecItem.Value, "明細種別") = "経費明細" AndAlso Not checkbox Then
                                                intSekkeiNoOld = intSekkeiNoOld + 1
                                                dickyari.Clear()
                                                Exit For
                                            End If
                                    End Select

                                    ' A depth-1 entry marks the pass as established, which
                                    ' disables both early exits above for the rest of this design.
                                    If IsNumeric(strKeihitorimei) AndAlso CInt(strKeihitorimei) = 1 Then
                                        checkbox = True
                                    End If

                                    ' A batch break happens when the kind differs from the
                                    ' previous entry, when any level is not numeric, or when not
                                    ' (上位 < 改ページ − depth). The strings are converted to numbers
                                    ' for the subtraction and comparison. Example: 改ページ 3, 上位 1:
                                    ' depth 1 gives 1 < 2, so no break; depth 2 gives 1 < 1 false,
                                    ' so a break.
                                    If strSyousaimeiChk_direct <> strwork.PrmGet(RecItem.Value, "明細種別") OrElse Not (IsNumeric(strKaipegeLevel) And IsNumeric(strKaisikaipegeLevel) And IsNumeric(strKeihitorimei)) OrElse Not (strKaisikaipegeLevel < strKaipegeLevel - strKeihitorimei) Then
                                        ' Records the current entry as the reference row for the
                                        ' total rows about to be inserted.
                                        intNeststrOld = CInt(strKeihitorimei)
                                        intKeisansakiGyo = Convert.ToInt32(RecItem.Key)
                                        strKeisansaki = RecItem.Value
                                        ' At this point strSyousaimeiChk_direct still holds the
                                        ' previous entry's kind. The settings loaded here
                                        ' therefore belong to the batch being closed.
                                        If strSyousaimeiChk_direct.Contains("直工") Then
                                            strKaipegeLevel = strwork.PrmGet(recTemplateProperty.定義情報, "直接工事費で改ページするレベル").Trim
                                            strSyoKeisanLevel = strwork.PrmGet(recTemplateProperty.定義情報, "直接工事費で小計をとるレベル").Trim
                                            strTyuKeisanLevel = strwork.PrmGet(recTemplateProperty.定義情報, "直接工事費で中計をとるレベル").Trim
                                            strDaiKeisanLevel = strwork.PrmGet(recTemplateProperty.定義情報, "直接工事費で大計をとるレベル").Trim
                                            strGroupLevel = strwork.PrmGet(recTemplateProperty.定義情報, "直接工事費でグループ化のレベル").Trim
                                            strKaisikaipegeLevel = strwork.PrmGet(recTemplateProperty.定義情報, "直接工事費で改ページする上位のレベル")
                                        Else
                                            strKaipegeLevel = strwork.PrmGet(recTemplateProperty.定義情報, "経費明細で改ページするレベル").Trim
                                            strSyoKeisanLevel = strwork.PrmGet(recTemplateProperty.定義情報, "経費明細で小計をとるレベル").Trim
                                            strTyuKeisanLevel = strwork.PrmGet(recTemplateProperty.定義情報, "経費明細で中計をとるレベル").Trim
                                            strDaiKeisanLevel = strwork.PrmGet(recTemplateProperty.定義情報, "経費明細で大計をとるレベル").Trim
                                            strGroupLevel = strwork.PrmGet(recTemplateProperty.定義情報, "経費積上でグループ化のレベル").Trim
                                            strKaisikaipegeLevel = strwork.PrmGet(recTemplateProperty.定義情報, "経費明細で改ページする上位のレベル")
                                        End If
                                        ' Appends total rows to the pending batch before it can be
                                        ' output. It uses the running level amounts and their row
                                        ' keys captured from earlier entries.
                                        G2_GetAtaiData_Tankahyo_工種別内訳_合計行挿入(lstU000_U040_Kijyun, dickyari,
                                                                          RecItem.Key, RecItem.Value, strSyousaimeiChk_direct,
                                                                          strKeisansaki, intNeststrOld,
                                                                          strSyoKeisanTarget, 階層数量, 階層数量小計設定行, strTyuKeisanTarget, 階層数量中計, 階層数量中計設定行, strDaiKeisanTarget, 階層数量大計, 階層数量大計設定行,
                                                                          strKeiHmeiSyoKeisanTarget, strKeiHmeiTyuKeisanTarget, strKeiHmeiDaiKeisanTarget)

                                        If IsNumeric(strKaipegeLevel) Then
                                            ' Both operands are strings, so "<=" compares text.
                                            ' This matches numeric order for single-digit levels.
                                            ' By precedence the test reads: depth ≤ break level,
                                            ' OrElse (previous kind 直工 And this entry 経費).
                                            If strKeihitorimei <= strKaipegeLevel OrElse strSyousaimeiChk_direct.Contains("直工") And strwork.PrmGet(RecItem.Value, "明細種別").Contains("経費") Then
                                                If strwork.PrmGet(RecItem.Value, "明細種別").Contains("直工") Or strwork.PrmGet(RecItem.Value, "明細種別").Contains("経費") Then
                                                    ' Captures this entry's 金額 as the running sub,
                                                    ' middle or grand total when its depth equals that
                                                    ' level. The row key is kept so the total row can be
                                                    ' placed later.
                                                    If IsNumeric(strSyoKeisanLevel) AndAlso CInt(strKeihitorimei) = CInt(strSyoKeisanLevel) Then
                                                        階層数量 = lstU000_U040_Kijyun(Convert.ToInt32(RecItem.Key)).U040_C012_金額
                                                        階層数量小計設定行 = RecItem.Key
                                                    End If
                                                    If IsNumeric(strTyuKeisanLevel) AndAlso strKeihitorimei = CInt(strTyuKeisanLevel) Then
                                                        階層数量中計 = lstU000_U040_Kijyun(Convert.ToInt32(RecItem.Key)).U040_C012_金額
                                                        階層数量中計設定行 = RecItem.Key
                                                    End If
                                                    If IsNumeric(strDaiKeisanLevel) AndAlso strKeihitorimei = CInt(strDaiKeisanLevel) Then
                                                        階層数量大計 = lstU000_U040_Kijyun(Convert.ToInt32(RecItem.Key)).U040_C012_金額
                                                        階層数量大計設定行 = RecItem.Key
                                                    End If
                                                End If
                                            End If

                                        End If
                                        ' At the grouping depth, the row key is collected under
                                        ' "kind_名称". 直工ルート kinds are pooled as 直工積上. Example: rows
                                        ' 12 and 15 both named X under 直工積上 give dicgrp("直工積上_X")
                                        ' = "12,15".
                                        If IsNumeric(strGroupLevel) AndAlso CInt(strGroupLevel) = CInt(strKeihitorimei) Then
                                            Dim strKeisyutubetu As String = strwork.PrmGet(RecItem.Value, "明細種別")
                                            If strKeisyutubetu.StartsWith("直工ルート") Then
                                                strKeisyutubetu = "直工積上"
                                            End If
                                            If dicgrp.ContainsKey(strKeisyutubetu & "_" & lstU000_U040_Kijyun(Convert.ToInt32(RecItem.Key)).U040_A011_名称) Then
                                                dicgrp(strKeisyutubetu & "_" & lstU000_U040_Kijyun(Convert.ToInt32(RecItem.Key)).U040_A011_名称) &= "," &
                                                RecItem.Key.ToString
                                            Else
                                                dicgrp.Add(strKeisyutubetu & "_" & lstU000_U040_Kijyun(Convert.ToInt32(RecItem.Key)).U040_A011_名称, RecItem.Key.ToString)
                                            End If
                                        End If
                                        ' Only non-negative keys can trigger output, because the
                                        ' header row is looked up by this key afterwards.
                                        If RecItem.Key >= 0 AndAlso IsNumeric(strKaipegeLevel) Then
                                            If strKeihitorimei <= strKaipegeLevel OrElse strSyousaimeiChk_direct.Contains("直工") And strwork.PrmGet(RecItem.Value, "明細種別").Contains("経費") Then
                                                ' With grouping, only entries shallower than the
                                                ' group depth stay. One synthetic row per group is
                                                ' added, keyed 1.41×10^7 + last key + counter; e.g.
                                                ' last key 120 and two groups give 14100120 and
                                                ' 14100121. Each synthetic row gets the group depth,
                                                ' kind 直工明細 and the plain sum of 金額.
                                                If IsNumeric(strGroupLevel) Then

                                                    Dim dicgakusyu As New Dictionary(Of Decimal, String)
                                                    For Each reckeydata1 In dickyari
                                                        If IsNumeric(strwork.PrmGet(reckeydata1.Value, "階層の深さ")) AndAlso
                                                            IsNumeric(strGroupLevel) AndAlso
                                                            CInt(strwork.PrmGet(reckeydata1.Value, "階層の深さ")) < CInt(strGroupLevel) Then

                                                            dicgakusyu.Add(reckeydata1.Key, reckeydata1.Value)
                                                        End If
                                                    Next
                                                    Dim dicmoto As Dictionary(Of Decimal, String) = dickyari
                                                    dickyari = dicgakusyu
                                                    Dim cnt As Integer = 0
                                                    For Each value In dicgrp
                                                        Dim kinou As Decimal = 0
                                                        Dim reckey As String = ""
                                                        For Each key In Split(value.Value, ",")
                                                            ' Each grouped key must already be in the pre-filter
                                                            ' batch (dicmoto). reckey ends up derived from the
                                                            ' last key in the list. CDbl on ValueGetReckeyOld
                                                            ' needs an earlier entry of this design.
                                                            reckey = strwork.PrmSet(dicmoto(CDec(key)), "階層の深さ=" & strGroupLevel)
                                                            kinou += lstU000_U040_Kijyun(Convert.ToInt32(CDec(key))).U040_C012_金額
                                                        Next
                                                        reckey = strwork.PrmSet(reckey, "明細種別=直工明細")
                                                        dickyari.Add(CDec(1.41 * 10 ^ 7 + CDbl(ValueGetReckeyOld) + cnt), reckey & strKeisansaki & ";グループ金額合計=" & kinou.ToString & ";名称=" & value.Key)
                                                        cnt += 1
                                                    Next
                                                End If
                                                ' A failed render only shows a message; processing
                                                ' continues with the next entry.
                                                If Not G2_GetAtaiData_Tanhyou_sub(intRuisekiPageNo, intSheetNo, GcSpTemplate, GcSp, recTemplateProperty, lstTemplateKomokuProperty, lstU000_U040_Kijyun, lstU000_U040_Taisyo, recGI_U0_00U040_Kijyun_Heder, recGI_U0_00U040_Taisyo_Heder, TblU000_U040, dickyari, dicitiran, dicL002_L003, intRecCntPageGyo, intPageOffset, intKojiPageOffset, lstHyomatuProperty_Meisai, 0, DicPageKomoku, 0, intSekkeiNoOld, dicA004, dicKoumokuKousin, debag) Then
                                                    System.Windows.MessageBox.Show("工種別内訳の明細出力に失敗しました。")
                                                End If

                                                ' The entry that triggered the break becomes the
                                                ' header row for the pages that follow.
                                                recGI_U0_00U040_Kijyun_Heder = lstU000_U040_Kijyun(Convert.ToInt32(RecItem.Key))
                                                ' Both collections restart empty so the next batch
                                                ' holds only entries after this break.
                                                dickyari.Clear()
                                                dicgrp.Clear()
                                            End If
                                        End If

                                        ' Now switch the tracked kind to the current entry and
                                        ' load its level settings. The amounts captured just below
                                        ' then use the correct kind's totals.
                                        strSyousaimeiChk_direct = strwork.PrmGet(RecItem.Value, "明細種別")
                                        If strSyousaimeiChk_direct.Contains("直工") Then
                                            strKaipegeLevel = strwork.PrmGet(recTemplateProperty.定義情報, "直接工事費で改ページするレベル").Trim
                                            strSyoKeisanLevel = strwork.PrmGet(recTemplateProperty.定義情報, "直接工事費で小計をとるレベル").Trim
                                            strTyuKeisanLevel = strwork.PrmGet(recTemplateProperty.定義情報, "直接工事費で中計をとるレベル").Trim
                                            strDaiKeisanLevel = strwork.PrmGet(recTemplateProperty.定義情報, "直接工事費で大計をとるレベル").Trim
                                            strGroupLevel = strwork.PrmGet(recTemplateProperty.定義情報, "直接工事費でグループ化のレベル").Trim
                                            strKaisikaipegeLevel = strwork.PrmGet(recTemplateProperty.定義情報, "直接工事費で改ページする上位のレベル")
                                        Else
                                            strKaipegeLevel = strwork.PrmGet(recTemplateProperty.定義情報, "経費明細で改ページするレベル").Trim
                                            strSyoKeisanLevel = strwork.PrmGet(recTemplateProperty.定義情報, "経費明細で小計をとるレベル").Trim
                                            strTyuKeisanLevel = strwork.PrmGet(recTemplateProperty.定義情報, "経費明細で中計をとるレベル").Trim
                                            strDaiKeisanLevel = strwork.PrmGet(recTemplateProperty.定義情報, "経費明細で大計をとるレベル").Trim
                                            strGroupLevel = strwork.PrmGet(recTemplateProperty.定義情報, "経費積上でグループ化のレベル").Trim
                                            strKaisikaipegeLevel = strwork.PrmGet(recTemplateProperty.定義情報, "経費明細で改ページする上位のレベル")
                                        End If

                                        If IsNumeric(strSyoKeisanLevel) AndAlso CInt(strKeihitorimei) = CInt(strSyoKeisanLevel) Then
                                            階層数量 = lstU000_U040_Kijyun(Convert.ToInt32(RecItem.Key)).U040_C012_金額
                                            階層数量小計設定行 = RecItem.Key
                                        End If
                                        If IsNumeric(strTyuKeisanLevel) AndAlso strKeihitorimei = CInt(strTyuKeisanLevel) Then
                                            階層数量中計 = lstU000_U040_Kijyun(Convert.ToInt32(RecItem.Key)).U040_C012_金額
                                            階層数量中計設定行 = RecItem.Key
                                        End If
                                        If IsNumeric(strDaiKeisanLevel) AndAlso strKeihitorimei = CInt(strDaiKeisanLevel) Then
                                            階層数量大計 = lstU000_U040_Kijyun(Convert.ToInt32(RecItem.Key)).U040_C012_金額
                                            階層数量大計設定行 = RecItem.Key
                                        End If


                                        ' The entry itself joins the batch only when this
                                        ' page-break test passes, which is the test used above
                                        ' without the kind change. Entries failing it are not
                                        ' output.
                                        If Not (IsNumeric(strKaipegeLevel) And IsNumeric(strKaisikaipegeLevel) And IsNumeric(strKeihitorimei)) OrElse Not (strKaisikaipegeLevel < strKaipegeLevel - strKeihitorimei) Then

                                            strSyousaimeiChk_direct = strwork.PrmGet(RecItem.Value, "明細種別")
                                            ' For a 直工 entry at the spacer depth whose 設計書階層行 is
                                            ' above 1, a copy with name, spec, quantity, unit and
                                            ' level names blanked is added first under the negated
                                            ' key. Example: key 35 gets spacer key -35 ahead of
                                            ' it.
                                            If strwork.PrmGet(RecItem.Value, "明細種別").Contains("直工") AndAlso IsNumeric(strJikensyaKisotanka) AndAlso CInt(strKeihitorimei) = CInt(strJikensyaKisotanka) Then
                                                If lstU000_U040_Kijyun(Convert.ToInt32(RecItem.Key)).U000_L003_設計書階層行 > 1 Then
                                                    Dim dicwork As String = RecItem.Value
                                                    dicwork = strwork.PrmSet(dicwork, "名称=")
                                                    dicwork = strwork.PrmSet(dicwork, "規格=")
                                                    dicwork = strwork.PrmSet(dicwork, "数量=")
                                                    dicwork = strwork.PrmSet(dicwork, "単位=")
                                                    dicwork = strwork.PrmSet(dicwork, "名称編集=")
                                                    dicwork = strwork.PrmSet(dicwork, "規格編集=")
                                                    dicwork = strwork.PrmSet(dicwork, "数量編集=")
                                                    dicwork = strwork.PrmSet(dicwork, "単位編集=")
                                                    dicwork = strwork.PrmSet(dicwork, "レベル名称=")
                                                    dicwork = strwork.PrmSet(dicwork, "レベル１名称=")
                                                    dickyari.Add((-RecItem.Key), dicwork)
                                                End If
                                            End If
                                            ' Same spacer rule for 経費 entries, using the expense
                                            ' spacer depth.
                                            If strwork.PrmGet(RecItem.Value, "明細種別").Contains("経費") AndAlso IsNumeric(strKeiHmeiJikensyaKisotanka) AndAlso CInt(strKeihitorimei) = CInt(strKeiHmeiJikensyaKisotanka) Then
                                                If lstU000_U040_Kijyun(Convert.ToInt32(RecItem.Key)).U000_L003_設計書階層行 > 1 Then
                                                    Dim dicwork As String = RecItem.Value
                                                    dicwork = strwork.PrmSet(dicwork, "名称=")
                                                    dicwork = strwork.PrmSet(dicwork, "規格=")
                                                    dicwork = strwork.PrmSet(dicwork, "数量=")
                                                    dicwork = strwork.PrmSet(dicwork, "単位=")
                                                    dicwork = strwork.PrmSet(dicwork, "名称編集=")
                                                    dicwork = strwork.PrmSet(dicwork, "規格編集=")
                                                    dicwork = strwork.PrmSet(dicwork, "数量編集=")
                                                    dicwork = strwork.PrmSet(dicwork, "単位編集=")
                                                    dicwork = strwork.PrmSet(dicwork, "レベル名称=")
                                                    dicwork = strwork.PrmSet(dicwork, "レベル１名称=")
                                                    dickyari.Add((-RecItem.Key), dicwork)
                                                End If
                                            End If

                                            ' Adds the entry and remembers it as the last one, for
                                            ' group-row keys and the final flush.
                                            dickyari.Add(RecItem.Key, RecItem.Value)
                                            ValueGetReckeyOld = RecItem.Key
                                            ValueGetRecValueOld = RecItem.Value

                                            ' In combined-only mode on pass 50, each 経費明細 entry
                                            ' pulls in matching 経費積上 entries. For every design 1
                                            ' to 29, the first entry with the same レベル１名称 is
                                            ' handed to 合算合計列積上. Both outcomes leave the inner
                                            ' loop after that first match.
                                            If strgousan = "｢経費詳細｣定義を合算にのみ使用する" AndAlso Sk_SekkeiNo = 50 AndAlso
                                                strwork.PrmGet(RecItem.Value, "明細種別") = "経費明細" AndAlso IsNumeric(strkeiHsekkeiNo) AndAlso CInt(strkeiHsekkeiNo) >= 1 Then
                                                Dim strLevel1sentaku As String = strwork.PrmGet(RecItem.Value, "レベル１名称")
                                                For cnt As Integer = 1 To 29
                                                    For Each item In dicKaiso
                                                        If strwork.PrmGet(item.Value, "設計番号") = cnt.ToString AndAlso strwork.PrmGet(item.Value, "明細種別") = "経費積上" AndAlso strLevel1sentaku = strwork.PrmGet(item.Value, "レベル１名称") Then
                                                            Dim kaisoKey As String = item.Key.ToString
                                                            If Not 合算合計列積上(strkeiHsekkeiNo, cnt, kaisoKey, dicKaiso, dickyari) Then
                                                                Exit For
                                                            End If
                                                            Exit For
                                                        End If
                                                    Next
                                                Next
                                            End If

                                        End If
                                    End If
                                End If
                            End If
                        Next
                        ' Flushes whatever is left after the last entry. Totals are inserted using
                        ' the last added key and record, with the reference depth reset to 0.
                        If dickyari.Count > 0 Then
                            intNeststrOld = 0
                            G2_GetAtaiData_Tankahyo_工種別内訳_合計行挿入(lstU000_U040_Kijyun, dickyari,
                                                                          ValueGetReckeyOld, ValueGetRecValueOld, strSyousaimeiChk_direct,
                                                                          strKeisansaki, intNeststrOld,
                                                                          strSyoKeisanTarget, 階層数量, 階層数量小計設定行, strTyuKeisanTarget, 階層数量中計, 階層数量中計設定行, strDaiKeisanTarget, 階層数量大計, 階層数量大計設定行,
                                                                          strKeiHmeiSyoKeisanTarget, strKeiHmeiTyuKeisanTarget, strKeiHmeiDaiKeisanTarget)

                            ' Without a numeric page-break level no break ever set a header, so
                            ' the first base row is used.
                            If Not IsNumeric(strKaipegeLevel) Then
                                recGI_U0_00U040_Kijyun_Heder = lstU000_U040_Kijyun(0)
                            End If

                            ' When grouping is configured, the batch is rebuilt into dicgakusyu.
                            ' Only entries copied into it reach the final output.
                            If IsNumeric(strGroupKaisoSyoryo) OrElse IsNumeric(strGroupKeiHmei) Then
                                Dim dicgakusyu As New Dictionary(Of Decimal, String)
                                ' 直工 rows are kept only at the group depth, and only if they are
                                ' the first key listed for their 直工積上 group, so each group prints
                                ' once.
                                If IsNumeric(strGroupKaisoSyoryo) Then
                                    Dim strkaisoLevel As Integer = CInt(strGroupKaisoSyoryo)
                                    For Each reckeydata1 In dickyari
                                        If strwork.PrmGet(reckeydata1.Value, "明細種別").Contains("直工") AndAlso
                                                IsNumeric(strwork.PrmGet(reckeydata1.Value, "階層の深さ")) AndAlso
                                                CInt(strwork.PrmGet(reckeydata1.Value, "階層の深さ")) = strkaisoLevel AndAlso
                                                dicgrp.ContainsKey("直工積上" & "_" & lstU000_U040_Kijyun(Convert.ToInt32(reckeydata1.Key)).U040_A011_名称) AndAlso
                                                                                            CDbl(Split(dicgrp("直工積上" & "_" & lstU000_U040_Kijyun(Convert.ToInt32(reckeydata1.Key)).U040_A011_名称), ",")(0)) = reckeydata1.Key Then
                                            dicgakusyu.Add(reckeydata1.Key, reckeydata1.Value)
                                        End If
                                    Next
                                Else
                                    ' Without 直工 grouping, every 直工 row is kept with グループ金額合計 set
                                    ' to its own 金額.
                                    For Each reckeydata1 In dickyari
                                        If strwork.PrmGet(reckeydata1.Value, "明細種別").Contains("直工") Then
                                            Dim reckeys As String = reckeydata1.Value
                                            reckeys = strwork.PrmSet(reckeys, "グループ金額合計=" & lstU000_U040_Kijyun(Convert.ToInt32(reckeydata1.Key)).U040_C012_金額)
                                            dicgakusyu.Add(reckeydata1.Key, reckeys)
                                        End If
                                    Next
                                End If

                                ' 経費積上 rows are reduced to one per group as above. 経費明細 rows are
                                ' always kept with their own amount as the group total.
                                If IsNumeric(strGroupKeiHmei) Then
                                    Dim strkaisoLevel As Integer = CInt(strGroupKeiHmei)
                                    For Each reckeydata1 In dickyari
                                        Dim strmeisai As String = strwork.PrmGet(reckeydata1.Value, "明細種別")
                                        If strmeisai.Contains("経費積上") AndAlso
                                                IsNumeric(strwork.PrmGet(reckeydata1.Value, "階層の深さ")) AndAlso
                                                CInt(strwork.PrmGet(reckeydata1.Value, "階層の深さ")) = strkaisoLevel AndAlso
                                                dicgrp.ContainsKey("経費積上" & "_" & lstU000_U040_Kijyun(Convert.ToInt32(reckeydata1.Key)).U040_A011_名称) AndAlso
                                                                                            CDbl(Split(dicgrp("経費積上" & "_" & lstU000_U040_Kijyun(Convert.ToInt32(reckeydata1.Key)).U040_A011_名称), ",")(0)) = reckeydata1.Key Then
                                            dicgakusyu.Add(reckeydata1.Key, reckeydata1.Value)
                                        End If
                                        If strmeisai.Contains("経費明細") Then
                                            Dim reckeys As String = reckeydata1.Value
                                            reckeys = strwork.PrmSet(reckeys, "グループ金額合計=" & lstU000_U040_Kijyun(Convert.ToInt32(reckeydata1.Key)).U040_C012_金額)
                                            dicgakusyu.Add(reckeydata1.Key, reckeys)
                                        End If
                                    Next
                                Else
                                    ' Without expense grouping, every non-negative 経費 row is kept.
                                    ' On pass 50, a レベル１名称 of "非表示" is replaced by the row's 名称 so
                                    ' the combined output shows a visible level name.
                                    For Each reckeydata1 In dickyari
                                        If 0 <= reckeydata1.Key AndAlso strwork.PrmGet(reckeydata1.Value, "明細種別").Contains("経費") Then
                                            Dim reckeys As String = reckeydata1.Value
                                            reckeys = strwork.PrmSet(reckeys, "グループ金額合計=" & lstU000_U040_Kijyun(Convert.ToInt32(reckeydata1.Key)).U040_C012_金額)
                                            If Sk_SekkeiNo = 50 AndAlso strwork.PrmGet(reckeys, "レベル１名称") = "非表示" Then
                                                reckeys = strwork.PrmSet(reckeys, "レベル１名称=" & strwork.PrmGet(reckeys, "名称"))
                                            End If
                                            dicgakusyu.Add(reckeydata1.Key, reckeys)
                                        End If
                                    Next
                                End If
                                ' Group total = Σ 金額 × 階層数量 over the group's keys; e.g. keys 12
                                ' (1000 × 2) and 15 (500 × 1) give 2500. The total is written onto
                                ' the group's first row together with the group key as 名称. The
                                ' first key must be in dicgakusyu, or the lookup throws into the
                                ' Catch.
                                For Each value In dicgrp
                                    Dim kinou As Decimal = 0
                                    Dim reckey As String = dicgakusyu(CDec(Split(value.Value, ",")(0)))
                                    For Each key In Split(value.Value, ",")
                                        kinou += lstU000_U040_Kijyun(Convert.ToInt32(CDec(key))).U040_C012_金額 * lstU000_U040_Kijyun(Convert.ToInt32(CDec(key))).U040_O010_階層数量
                                    Next
                                    If IsNumeric(Split(value.Value, ",")(0)) Then
                                        reckey = strwork.PrmSet(reckey, "reckey=" & Split(value.Value, ",")(0))
                                        dicgakusyu(CDec(Split(value.Value, ",")(0))) = reckey & ";グループ金額合計=" & kinou.ToString & ";名称=" & value.Key
                                    End If
                                Next

                                ' The rebuilt dictionary replaces the batch, so rows not selected
                                ' above are not rendered.
                                dickyari = dicgakusyu
                            End If

                            ' Renders the final batch of this design number; a failure only shows
                            ' a message.
                            If Not G2_GetAtaiData_Tanhyou_sub(intRuisekiPageNo, intSheetNo, GcSpTemplate, GcSp, recTemplateProperty, lstTemplateKomokuProperty, lstU000_U040_Kijyun, lstU000_U040_Taisyo, recGI_U0_00U040_Kijyun_Heder, recGI_U0_00U040_Taisyo_Heder, TblU000_U040, dickyari, dicitiran, dicL002_L003, intRecCntPageGyo, intPageOffset, intKojiPageOffset, lstHyomatuProperty_Meisai, 0, DicPageKomoku, 0, intSekkeiNoOld, dicA004, dicKoumokuKousin, debag) Then
                                System.Windows.MessageBox.Show("工種別内訳の明細出力に失敗しました。")
                            End If

                        End If
                        ' Batch and groups are cleared so the next design number starts fresh.
                        dickyari.Clear()
                        dicgrp.Clear()
                    End If
                Next

                ' After all design numbers, dicitiran is handed back to the caller as a copy of
                ' the 帳票テンプレート entry of dicItiran, or as an empty dictionary when that entry is
                ' absent.
                Dim dickaipage As New Dictionary(Of Decimal, String)
                If _dic定数.ContainsKey("dicItiran") AndAlso _
                                _dic定数("dicItiran").ContainsKey("帳票テンプレート") = True Then
                    dicAsreckey.dicCopy(dickaipage, _dic定数("dicItiran")("帳票テンプレート"))
                End If

                dicitiran = dickaipage
            Else
                System.Windows.MessageBox.Show("この設計書には明細がありません。出力を中止します")
                Return True
            End If

            ' For report type 1 with a third output range, an extra page entry may be needed. With
            ' a single page, page 2 is added using page 1's text before "[表題属性]".
            If recTemplateProperty.帳票種類 = 1 AndAlso Not String.IsNullOrWhiteSpace(recTemplateProperty.出力範囲3) Then
                If DicPageKomoku.Count = 1 Then
                    DicPageKomoku.Add(2, Split(DicPageKomoku(1), "[表題属性]")(0))
                Else
                    ' Otherwise the last page's highest ページ内レコード番号 is compared with the capacity
                    ' of range 3. Example: records 5 to 14 give capacity 10, and a maximum of 12
                    ' adds one more page. The page keys are assumed to run 1..Count.
                    Dim komokus As String = DicPageKomoku(DicPageKomoku.Count)
                    Dim maxreckeyNo As Integer = 0
                    For Each komoku In Split(komokus, "[項目]")
                        If maxreckeyNo < CInt(strwork.PrmGet(komoku, "ページ内レコード番号", "[;]")) Then maxreckeyNo = strwork.PrmGet(komoku, "ページ内レコード番号", "[;]")
                    Next
                    If maxreckeyNo > recTemplateProperty.終了レコード3 - recTemplateProperty.開始レコード3 + 1 Then
                        DicPageKomoku.Add(DicPageKomoku.Count + 1, Split(DicPageKomoku(1), "[表題属性]")(0))
                    End If
                End If
            End If

            Return True
        Catch ex As Exception
            ' Any failure is logged as a warning to both the event log and the file log, and the
            ' caller gets False.
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try

    End Function


#End Region

End Class
