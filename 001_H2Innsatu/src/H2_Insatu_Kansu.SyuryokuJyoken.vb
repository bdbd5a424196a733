' Decides whether one template item is printed. It reads an output-condition string and writes the
' verdict to the ByRef flag bolSyuturyokuF; the Boolean return value only reports whether the
' condition could be processed. The string is handled in stages: 直工_/経費_ prefixes gate on the 明細種別
' returned by 印刷変数_明細種別(), a レベル form compares hierarchy levels and an output count, and a 明細種類_
' form compares the row's detail kind. Any other text is normalised and sent to a named 出力条件_ or
' 項目計算_ helper, which receives the two frame rows and sets the flag. A helper's failure only shows
' a MessageBox; the method returns False only for a malformed level spec or an exception.
Option Strict Off
Imports System.Xml.XPath

Imports H2.Kihon

Imports GrapeCity.Documents.Excel
Imports Custom = GrapeCity.Documents.Excel.Custom

Imports GrapeCity.Documents.Excel.CustomFunctions
Imports GrapeCity.Documents.Excel.Drawing
Imports GrapeCity.Documents.Excel.Charts

Imports H2Classes.Model
Imports H2Classes

Imports SkClasses.Common
Imports SkClasses.Common.SkStringMath

Imports H2.Select.Hyouji

Imports SkClasses.Common.skdata
Imports SkClasses.Common.sys

Imports System.Windows
Imports System.Windows.Documents

Imports SkClasses.Win.SkGcSpread

Imports H2.Insatu

Partial Public Class H2_Insatu_Kansu
    Implements IDisposable
    '印刷条件における比較結果がFalse判定の場合出力対象外とするスタイルのコード群
    'Before～の中ではPrintShIsheetにアクセスできない為
    Public Function SyuryokuJyokenBefore(ByRef bolSyuturyokuF As Boolean, strSyuturyoku As String, intLevelNo As Integer,
                                         recU000_U040_Waku_1 As Row_U000_U040,
                                         recU000_U040_Waku_2 As Row_U000_U040,
                                         recTemplateProperty As TemplateProperty,
                                         lstHyomatuProperty As List(Of HyomatuProperty),
                                         RecTemplateKomokuProperty As TemplateKomokuProperty,
                                         strRecValue As String,
                                         intMeiSyuOutCount As Integer
                                         ) As Boolean
        ' Any exception raised while parsing or inside a helper is caught below, logged and turned
        ' into a False return, and the flag keeps whatever value it had at that moment.
        Try
            '出力条件無し
            If strSyuturyoku Is Nothing OrElse strSyuturyoku.Trim = "" Then
                ' A blank or missing condition returns before bolSyuturyokuF is touched, so the
                ' caller's incoming value stays as the verdict.
                Return True
            End If

            ' Empty row substituted for a missing frame row, so helpers can read 枠1 and 枠2 fields
            ' without null checks; when both frames are missing, both variables end up pointing at
            ' this same instance, so a change made through one is seen through the other.
            Dim recU000_U040_Dummy As New Row_U000_U040

            ' 枠2 is replaced only when the item's 項目計算式 lacks "空白は0固定"; with that marker a missing
            ' 枠2 stays Nothing, which the 単価, 数量 and 金額 cases below test for to choose their
            ' blank-as-zero handling.
            If IsNothing(recU000_U040_Waku_2) Then
                If Not RecTemplateKomokuProperty.項目計算式.Contains("空白は0固定") Then
                    recU000_U040_Waku_2 = recU000_U040_Dummy
                    recU000_U040_Waku_2.U040_A006_区分 = ""
                End If
            End If
            ' 枠1 is always replaced when missing and its 区分 is cleared, so every later branch may
            ' read 枠1 fields unconditionally.
            If IsNothing(recU000_U040_Waku_1) Then
                recU000_U040_Waku_1 = recU000_U040_Dummy
                recU000_U040_Waku_1.U040_A006_区分 = ""
            End If

            bolSyuturyokuF = True '適用外は判定無しの為真をセット

            ' A condition containing 直工_レベル applies only while the current 明細種別 is 直接工; for any
            ' other kind the item is suppressed and the method returns at once. Otherwise the
            ' prefix is removed so the rest parses as an ordinary level condition, e.g. "直工_レベル2"
            ' becomes "レベル2".
            If strSyuturyoku.Trim.Contains("直工_レベル") Then
                If 印刷変数_明細種別() <> eHYOJI_ID_明細種類._01_直接工 Then
                    bolSyuturyokuF = False
                    Return True
                End If
                ' Replace removes every "直工_" occurrence in the trimmed text, not only the leading
                ' one.
                strSyuturyoku = Replace(strSyuturyoku.Trim, "直工_", "")
            End If
            ' Mirror of the gate above: 経費_レベル applies only when the 明細種別 is not 直接工, and the
            ' "経費_" prefix is then removed the same way.
            If strSyuturyoku.Trim.Contains("経費_レベル") Then
                If 印刷変数_明細種別() = eHYOJI_ID_明細種類._01_直接工 Then
                    bolSyuturyokuF = False
                    Return True
                End If
                strSyuturyoku = Replace(strSyuturyoku.Trim, "経費_", "")
            End If
            ' After "レベル" is removed, the text is split on "/". With no slash it is a list of
            ' levels joined by "_"; with one slash, the part after it is an output number. A spec
            ' with two or more slashes matches neither branch, so the flag stays False and the
            ' method still returns True.
            If strSyuturyoku.StartsWith("レベル") Then
                ''レベル2/内訳単位当り_枠1_枠2/_枠1_枠2/なし1/本,
                ''レベル2/内訳単位当り_枠1_枠2,
                ''レベル2/項_枠1_枠2,
                ''レベル1/中科目/_枠1_枠2_SP構成比_地区のみ_同値出力しない,
                ''レベル1/中科目_補助_枠1_枠2/_枠1_枠2_SP構成比_地区のみ_同値出力しない,
                strSyuturyoku = skReplace(strSyuturyoku, "レベル", "")
                ' Default to suppressed; only a matching level, plus a matching output number in
                ' the slash form, turns output back on.
                bolSyuturyokuF = False
                Dim vntX() As String
                Dim lngX As Integer
                Dim strX As String

                Dim vntZ() As String = Split(strSyuturyoku, "/")
                ' Single-part form, e.g. "レベル2_3" becomes "2_3" and is tested against levels 2 and
                ' 3 in that order.
                If UBound(vntZ) = 0 Then
                    strSyuturyoku = vntZ(0)
                    vntX = Split(strSyuturyoku, "_")
                    For Each strX In vntX
                        ' Each part must be numeric; a non-numeric part shows a message and the
                        ' whole call returns False with the flag left as the loop had it.
                        If IsNumeric(strX) Then
                            lngX = CType(strX, Integer)
                            ' The flag is passed to 出力条件_レベル判定 and read back right after; a False
                            ' return from the helper only raises a message and the loop carries
                            ' on.
                            If Not 出力条件_レベル判定(lngX, intLevelNo, bolSyuturyokuF) Then
                                System.Windows.MessageBox.Show("出力条件のエラーです " & strSyuturyoku)
                            End If
                            ' The loop stops at the first level that leaves the flag True, so one
                            ' matching level is enough to allow output.
                            If bolSyuturyokuF Then
                                Exit For
                            End If
                        Else
                            System.Windows.MessageBox.Show("レベル指定が正しくありません。レベル番号を数値で指定してください。→ " & strSyuturyoku)
                            Return False
                        End If
                    Next
                ElseIf UBound(vntZ) = 1 Then
                    ' Two-part form, e.g. "レベル1/2": "1" lists the levels and "2" is the output
                    ' number compared with intMeiSyuOutCount.
                    strSyuturyoku = vntZ(0)
                    vntX = Split(strSyuturyoku, "_")
                    '複数のレベル指定
                    For Each strX In vntX
                        ' Unlike the single-part loop there is no early exit, so every listed
                        ' level is passed to 出力条件_レベル判定 in turn before the output number is looked
                        ' at.
                        If IsNumeric(strX) Then
                            lngX = CType(strX, Integer)
                            If Not 出力条件_レベル判定(lngX, intLevelNo, bolSyuturyokuF) Then
                                System.Windows.MessageBox.Show("出力条件のエラーです " & strSyuturyoku)
                            End If
                        Else
                            System.Windows.MessageBox.Show("レベル指定が正しくありません。レベル番号を数値で指定してください。→ " & strSyuturyoku)
                            Return False
                        End If
                    Next
                    'レベルが一致し且つ出力番号が一致した場合出力する
                    If bolSyuturyokuF = True Then
                        ' The level result is reset so the output number alone decides from here:
                        ' with "レベル1/2" and a matching level, intMeiSyuOutCount = 2 gives True and
                        ' intMeiSyuOutCount = 3 gives False.
                        bolSyuturyokuF = False
                        ' The output number is validated only after a level matched; a non-numeric
                        ' part after the slash then shows a message and returns False, while a
                        ' non-matching level never reaches this check.
                        If IsNumeric(vntZ(1)) Then
                            If CType(vntZ(1), Integer) = intMeiSyuOutCount Then
                                bolSyuturyokuF = True
                            End If
                            If bolSyuturyokuF = True Then
                                Return True
                            End If
                        Else
                            System.Windows.MessageBox.Show("レベル指定が正しくありません。出力番号を数値で指定してください。→ " & strSyuturyoku)
                            Return False
                        End If
                    End If
                End If
                ' Every level condition ends here, so none of the 明細種類 or named-condition handling
                ' below applies to it.
                Return True
            End If

            ' Same prefix gating as for levels, applied to 明細種類 conditions: 直工_ limits them to the
            ' 直接工 kind and 経費_ to every other kind, and the prefix is then stripped.
            If strSyuturyoku.Trim.Contains("直工_明細種類") Then
                If 印刷変数_明細種別() <> eHYOJI_ID_明細種類._01_直接工 Then
                    bolSyuturyokuF = False
                    Return True
                End If
                strSyuturyoku = Replace(strSyuturyoku.Trim, "直工_", "")
            End If
            If strSyuturyoku.Trim.Contains("経費_明細種類") Then
                If 印刷変数_明細種別() = eHYOJI_ID_明細種類._01_直接工 Then
                    bolSyuturyokuF = False
                    Return True
                End If
                strSyuturyoku = Replace(strSyuturyoku.Trim, "経費_", "")
            End If
            ' For example, "明細種類_A_B" allows output when the row's kind equals A or B; any other
            ' kind leaves the flag False.
            If strSyuturyoku.StartsWith("明細種類_") Then
                strSyuturyoku = Replace(strSyuturyoku, "明細種類_", "")
                bolSyuturyokuF = False
                ' The kind comes from the "明細種類" parameter inside 枠1's U040_M900_M_予備2, read
                ' through PrmGet. A non-blank "帳票出力明細種類" parameter takes precedence over it.
                Dim strMeisaiSyurui As String = PrmGet(recU000_U040_Waku_1.U040_M900_M_予備2, "明細種類")

                If Not String.IsNullOrWhiteSpace(PrmGet(recU000_U040_Waku_1.U040_M900_M_予備2, "帳票出力明細種類")) Then
                    strMeisaiSyurui = PrmGet(recU000_U040_Waku_1.U040_M900_M_予備2, "帳票出力明細種類")
                End If
                Dim vntX() As String = Split(strSyuturyoku, "_")
                For Each strSyurui As String In vntX
                    ' Both sides are trimmed before comparing, so surrounding spaces in the
                    ' condition list or in the stored parameter do not prevent a match; the first
                    ' match returns immediately.
                    If strSyurui.Trim = strMeisaiSyurui.Trim Then
                        bolSyuturyokuF = True
                        Return True
                    End If
                Next
                ' No listed kind matched; the flag stays False and the call still counts as
                ' successful.
                Return True
            End If

            ' The incoming text and each case label both go through StrConv Wide and LCase, so
            ' half-width and full-width letters and digits, and case differences, meet on the same
            ' form. For example, "0出力しない" typed with a half-width 0 matches the full-width label.
            ' Labels made only of full-width kana and kanji, such as ページ番号出力指定 and 設定しない, are
            ' compared as written because conversion leaves them unchanged.
            Select Case LCase(StrConv(strSyuturyoku, VbStrConv.Wide))
                ' This label has an empty body, so the flag keeps the True it was given before the
                ' prefix checks.
                Case LCase(StrConv("0出力しない", VbStrConv.Wide))
                Case "ページ番号出力指定"
                    ' Page-number output follows the "ページ番号出力指定" entry in _dic定数: the value 無効にする
                    ' suppresses it and any other value allows it.
                    If _dic定数("ページ番号出力指定") = "無効にする" Then
                        bolSyuturyokuF = False
                    Else
                        bolSyuturyokuF = True
                    End If
                ' From here each label forwards the frame rows and the flag to a helper whose name
                ' mirrors the label. A helper returning False only raises a MessageBox, and the
                ' method still returns True with whatever flag the helper left.
                Case LCase(StrConv("標準_表題単位当り_枠1_枠2", VbStrConv.Wide))
                    If Not 出力条件_標準_表題単位当り_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If

                Case LCase(StrConv("標準_明細付替コード_同値出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_明細付替コード_同値出力しない(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                Case LCase(StrConv("標準_内訳表以外", VbStrConv.Wide))
                    If Not 出力条件_標準_内訳表以外(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If

                Case LCase(StrConv("標準_明細規格_枠", VbStrConv.Wide))
                    If Not 出力条件_標準_明細規格_枠(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                Case LCase(StrConv("標準_明細規格_同値出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_明細規格_同値出力判定(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If

                Case LCase(StrConv("標準_明細規格_明細ユーザー集計区分_処分費_出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_明細規格_明細ユーザー集計区分_処分費_出力しない(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                ' The 借地料, 再生土 and combined labels share one helper and differ only in the last
                ' argument, a comma-separated list such as "借地料,再生土".
                Case LCase(StrConv("標準_明細規格_明細ユーザー集計区分_処分費_借地料_出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_明細規格_明細ユーザー集計区分_処分費_アスタ_出力しない(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, "借地料") Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                Case LCase(StrConv("標準_明細規格_明細ユーザー集計区分_処分費_再生土_出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_明細規格_明細ユーザー集計区分_処分費_アスタ_出力しない(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, "再生土") Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                Case LCase(StrConv("標準_明細規格_明細ユーザー集計区分_処分費_借地料_再生土_出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_明細規格_明細ユーザー集計区分_処分費_アスタ_出力しない(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, "借地料,再生土") Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If

                Case LCase(StrConv("標準_明細単価_枠1_枠2", VbStrConv.Wide))
                    ' Without the 空白は0固定 marker, 枠2 was already filled with the empty row above,
                    ' so the ordinary unit-price check always runs.
                    If Not RecTemplateKomokuProperty.項目計算式.Contains("空白は0固定") Then
                        If Not 出力条件_標準_明細単価_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, recTemplateProperty) Then
                            System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                        End If
                    Else
                        ' With the marker, a missing 枠2 while 印刷変数_枠() returns 2 selects the
                        ' blank-as-zero variant; a present 枠2, or any other return value, uses the
                        ' ordinary check.
                        If IsNothing(recU000_U040_Waku_2) And 2 = 印刷変数_枠() Then
                            If Not 出力条件_標準_明細単価_枠1_枠2_空白は0固定(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, recTemplateProperty) Then
                                System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                            End If
                        Else
                            If Not 出力条件_標準_明細単価_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, recTemplateProperty) Then
                                System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                            End If
                        End If
                    End If
                Case LCase(StrConv("標準_明細単価_枠1_枠2_単位無し_出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_明細単価_枠1_枠2_単位無し_出力しない(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, recTemplateProperty) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If

                ' The Boolean argument is False for the 同値出力する label and True for 同値出力しない, and the
                ' trailing 1 matches the レベル1以上 part of the label.
                Case LCase(StrConv("標準_明細単価_枠1_枠2_レベル1以上出力_同値出力する", VbStrConv.Wide))
                    If Not 出力条件_標準_明細単価_枠1_枠2_指定レベル以上出力(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, False, recTemplateProperty, 1) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                Case LCase(StrConv("標準_明細単価_枠1_枠2_レベル1以上出力_同値出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_明細単価_枠1_枠2_指定レベル以上出力(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, True, recTemplateProperty, 1) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If

                ' Same pairing as above: the Boolean passed to the 値比較 helper is True only for the
                ' 同値出力しない label.
                Case LCase(StrConv("標準_明細単価_枠1_枠2_同値出力する", VbStrConv.Wide))
                    If Not 出力条件_標準_明細単価_枠1_枠2_値比較(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, False, recTemplateProperty) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                Case LCase(StrConv("標準_明細単価_枠1_枠2_同値出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_明細単価_枠1_枠2_値比較(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, True, recTemplateProperty) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                ' The 同値出力する form needs no comparison, so output is forced on; its 同値出力しない
                ' counterpart below delegates the decision to a helper.
                Case LCase(StrConv("標準_明細単価_同値出力する", VbStrConv.Wide))
                    bolSyuturyokuF = True

                Case LCase(StrConv("標準_明細単価_同値出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_明細単価_枠1_枠2_同値出力判定(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, recTemplateProperty) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If

                Case LCase(StrConv("標準_明細係数", VbStrConv.Wide))
                    If Not 出力条件_標準_明細係数(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, False, recTemplateProperty) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If

                Case LCase(StrConv("標準_明細備考_割以外", VbStrConv.Wide))
                    If Not 出力条件_標準_明細備考_割以外(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, False, recTemplateProperty) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                Case LCase(StrConv("標準_明細備考_同値出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_明細備考_同値出力判定(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If

                Case LCase(StrConv("標準_明細数量_枠1_枠2", VbStrConv.Wide))
                    If Not RecTemplateKomokuProperty.項目計算式.Contains("空白は0固定") Then
                        '枠の印刷指定によるチェック済み
                        If Not 出力条件_標準_明細数量_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF) Then
                            System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                        End If
                    Else
                        ' With the marker and no 枠2, the quantity helper is skipped entirely and
                        ' the flag stays True from the earlier default.
                        If Not IsNothing(recU000_U040_Waku_2) Then
                            If Not 出力条件_標準_明細数量_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF) Then
                                System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                            End If
                        End If
                    End If
                Case LCase(StrConv("標準_明細数量_単位_式_l_m3_t_材料_市場単価_機械運転以外表示", VbStrConv.Wide))
                    If Not 出力条件_標準_明細数量_単位_式_l_m3_t_材料_市場単価_機械運転以外表示(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                Case LCase(StrConv("標準_明細数量_単位_人(交通誘導含む時のみ)_l(軽油_GS以外)_式_m3_t_材料費_市場単価_出力する", VbStrConv.Wide))
                    If Not 出力条件_標準_明細数量_単位_人_交通誘導含む時のみ__l_軽油_GS以外__式_m3_t_材料費_市場単価_出力する(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                Case LCase(StrConv("標準_明細数量_材料費_機械運転_出力する", VbStrConv.Wide))
                    If Not 出力条件_標準_明細数量_材料費_機械運転_出力する(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                Case LCase(StrConv("標準_明細数量_単位_人(交通誘導含む時のみ)_l(軽油_GS以外)_式_m3_t_材料費_市場単価_出力する_日_出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_明細数量_単位_人_交通誘導含む時のみ__l_軽油_GS以外__式_m3_t_材料費_市場単価_出力する_日_出力しない(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                Case LCase(StrConv("標準_明細備考_先頭が「割」以外_同値出力する", VbStrConv.Wide))
                    If Not 出力条件_標準_明細備考_先頭が割以外(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, False) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                Case LCase(StrConv("標準_明細備考_先頭が「割」以外_同値出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_明細備考_先頭が割以外(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, True) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                Case LCase(StrConv("標準_明細数量_機械運転以外は材料or損料or(労務費and単位「式」)表示", VbStrConv.Wide))
                    If Not 出力条件_標準_明細数量_機械運転以外は材料or損料or_労務費and単位_式表示(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                Case LCase(StrConv("標準_明細数量_枠1_枠2_同値出力する", VbStrConv.Wide))
                    If Not 出力条件_標準_明細数量_枠1_枠2_値比較(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, False, recTemplateProperty) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                Case LCase(StrConv("標準_明細数量_枠1_枠2_同値出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_明細数量_枠1_枠2_値比較(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, True, recTemplateProperty) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If

                ' Forced on without any helper call, like the matching 単価 and 金額 labels.
                Case LCase(StrConv("標準_明細数量_同値出力する", VbStrConv.Wide))
                    bolSyuturyokuF = True

                Case LCase(StrConv("標準_明細数量_同値出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_明細数量_枠1_枠2_同値出力判定(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If

                Case LCase(StrConv("標準_明細数量_内訳以外_枠1_枠2", VbStrConv.Wide))
                    If Not 出力条件_標準_明細数量_内訳以外_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If

                Case LCase(StrConv("標準_明細単位_内訳以外_枠1_枠2", VbStrConv.Wide))
                    If Not 出力条件_標準_明細単位_内訳以外_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                Case LCase(StrConv("標準_明細金額_枠1_枠2", VbStrConv.Wide))
                    If Not RecTemplateKomokuProperty.項目計算式.Contains("空白は0固定") Then
                        '枠の印刷指定によるチェック済み
                        If Not 出力条件_標準_明細金額_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF) Then
                            System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                        End If
                    Else
                        ' As for quantities: with the marker and no 枠2, the amount helper is
                        ' skipped and the flag stays True.
                        If Not IsNothing(recU000_U040_Waku_2) Then
                            If Not 出力条件_標準_明細金額_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF) Then
                                System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                            End If
                        End If
                    End If
                Case LCase(StrConv("標準_明細金額_枠1_枠2_レベル1以上出力_同値出力する", VbStrConv.Wide))
                    If Not 出力条件_標準_明細金額_枠1_枠2_指定レベル以上出力(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, False, recTemplateProperty, 1) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                Case LCase(StrConv("標準_明細金額_枠1_枠2_レベル1以上出力_同値出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_明細金額_枠1_枠2_指定レベル以上出力(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, True, recTemplateProperty, 1) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If

                Case LCase(StrConv("標準_明細金額_枠1_枠2_同値出力する", VbStrConv.Wide))
                    If Not 出力条件_標準_明細金額_枠1_枠2_値比較(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, False, recTemplateProperty) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                Case LCase(StrConv("標準_明細金額_枠1_枠2_同値出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_明細金額_枠1_枠2_値比較(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, True, recTemplateProperty) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                Case LCase(StrConv("標準_明細金額_同値出力する", VbStrConv.Wide))
                    bolSyuturyokuF = True

                Case LCase(StrConv("標準_明細金額_同値出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_明細金額_枠1_枠2_同値出力判定(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                ' The 施工パッケージ labels all call one helper and differ only in the short key string
                ' passed last, such as "SPr_2" or "SPKr".
                Case LCase(StrConv("標準_明細金額_SP構成比_地区のみ_同値出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_施工パッケージ_同値出力判定(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, "SPr_2") Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                Case LCase(StrConv("標準_表題SP機械構成比_同値出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_施工パッケージ_同値出力判定(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, "SPKr") Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                Case LCase(StrConv("標準_表題SP労務構成比_同値出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_施工パッケージ_同値出力判定(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, "SPRr") Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                Case LCase(StrConv("標準_表題SP材料構成比_同値出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_施工パッケージ_同値出力判定(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, "SPZr") Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                Case LCase(StrConv("標準_表題SP市場単価構成比_同値出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_施工パッケージ_同値出力判定(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, "SPSr") Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                Case LCase(StrConv("標準_表題SP標準単価_同値出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_施工パッケージ_同値出力判定(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, "SPT") Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                Case LCase(StrConv("標準_明細SP地区単価_同値出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_施工パッケージ_同値出力判定(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, "SPT_2") Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                Case LCase(StrConv("標準_明細数量_官庁金抜_枠1_枠2", VbStrConv.Wide))
                    If Not 出力条件_標準_明細数量_官庁金抜_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                ' Besides the rows, this helper also receives the item's template property and the
                ' raw value strRecValue.
                Case LCase(StrConv("標準_明細種類_科目_中科目_細目のみ出力", VbStrConv.Wide))
                    '直工単価表の数量出力指定は 標準_明細備考_先頭が「割」以外_同値出力する
                    If Not 出力条件_標準_明細種類_科目_中科目_細目のみ出力(recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, strRecValue, bolSyuturyokuF) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                ' The 表末 helpers also receive the list of table-end properties lstHyomatuProperty
                ' and the item's template property.
                Case LCase(StrConv("標準_表末合計金額_同値出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_表末合計金額_同値出力判定(lstHyomatuProperty, recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, bolSyuturyokuF) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                Case LCase(StrConv("標準_表末単位当り金額_同値出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_表末単位当り金額_同値出力判定(lstHyomatuProperty, recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, bolSyuturyokuF) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                Case LCase(StrConv("標準_表末算定数量_同値出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_表末算定数量_同値出力判定(lstHyomatuProperty, recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, bolSyuturyokuF) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If

                Case LCase(StrConv("標準_表末合計_枠1_枠2", VbStrConv.Wide))
                    If Not 出力条件_標準_表末合計_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                Case LCase(StrConv("標準_表末合計_枠1_枠2_同値出力する", VbStrConv.Wide))
                    If Not 出力条件_標準_表末合計_枠1_枠2_値比較(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, False) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                Case LCase(StrConv("標準_表末合計_枠1_枠2_同値出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_表末合計_枠1_枠2_値比較(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, True) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If

                Case LCase(StrConv("標準_表末合計金額と表末単位当り金額が同じ時出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_表末合計金額と表末単位当り金額が同じ時出力しない(lstHyomatuProperty, recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, bolSyuturyokuF) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                ' Combined condition: the second check runs only when the first succeeded and left
                ' the flag True. The second check can then switch output off, so output needs the
                ' first condition to allow it and the second to keep it allowed.
                Case LCase(StrConv("標準_表末合計金額と表末単位当り金額が同じ時出力しない_AND_表末合計金額_同値出力しない", VbStrConv.Wide))
                    If Not 出力条件_標準_表末合計金額と表末単位当り金額が同じ時出力しない(lstHyomatuProperty, recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, bolSyuturyokuF) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    ElseIf bolSyuturyokuF = True Then
                        If Not 出力条件_標準_表末合計金額_同値出力判定(lstHyomatuProperty, recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, bolSyuturyokuF) Then
                            System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                        End If
                    End If
                Case LCase(StrConv("標準_表末合計金額と表末単位当り金額が同じ時出力しない_AND_標準_表末単位当り金額_同値出力しない", VbStrConv.Wide))
                    ' Same two-step chaining as the previous label, with the 表末単位当り金額 comparison
                    ' as the second step.
                    If Not 出力条件_標準_表末合計金額と表末単位当り金額が同じ時出力しない(lstHyomatuProperty, recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, bolSyuturyokuF) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    ElseIf bolSyuturyokuF = True Then
                        If Not 出力条件_標準_表末単位当り金額_同値出力判定(lstHyomatuProperty, recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, bolSyuturyokuF) Then
                            System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                        End If
                    End If
                ' Two-stage condition: the unit-price frame check runs first. Only if it allows
                ' output is 項目計算_標準_部材集計 asked for the 管材費 単価 text of the detail row.
                Case LCase(StrConv("標準_部材集計_管材費_単価_有り時出力", VbStrConv.Wide))
                    Dim strSyuturyokuKatachi As String = ""
                    '標準_明細単価_枠1_枠2でチェック
                    If Not 出力条件_標準_明細単価_枠1_枠2(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF, recTemplateProperty) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If
                    If bolSyuturyokuF Then
                        '基準に管材費が含まれているかどうかチェック
                        If Not 項目計算_標準_部材集計(recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, "管材費", strSyuturyokuKatachi, "単価", "明細", False) Then
                            System.Windows.MessageBox.Show("項目計算式のエラーです  標準_部材集計_管材費_単価_有り時出力")
                        End If
                        ' The final verdict depends only on whether that text is non-blank,
                        ' overriding the True left by the first stage.
                        If String.IsNullOrWhiteSpace(strSyuturyokuKatachi) Then
                            bolSyuturyokuF = False
                        Else
                            bolSyuturyokuF = True
                        End If
                    End If
                ' The 金額 label skips the unit-price stage and decides only on whether 項目計算_標準_部材集計
                ' returns non-blank 管材費 金額 text.
                Case LCase(StrConv("標準_部材集計_管材費_金額_有り時出力", VbStrConv.Wide))
                    Dim strSyuturyokuKatachi As String = ""
                    '基準に管材費が含まれているかどうかチェック
                    If Not 項目計算_標準_部材集計(recU000_U040_Waku_1, recU000_U040_Waku_2, RecTemplateKomokuProperty, "管材費", strSyuturyokuKatachi, "金額", "明細", False) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです  標準_部材集計_管材費_単価_有り時出力")
                    End If
                    If String.IsNullOrWhiteSpace(strSyuturyokuKatachi) Then
                        bolSyuturyokuF = False
                    Else
                        bolSyuturyokuF = True
                    End If
                Case LCase(StrConv("標準_単位式の時のみ出力", VbStrConv.Wide))
                    If Not 出力条件_標準_単位式の時のみ出力(recU000_U040_Waku_1, recU000_U040_Waku_2, bolSyuturyokuF) Then
                        System.Windows.MessageBox.Show("項目計算式のエラーです " & strSyuturyoku)
                    End If

                ' Explicit "no condition" label: always output.
                Case "設定しない"
                    bolSyuturyokuF = True
                ' An unknown label shows a message naming the text but still returns True, and the
                ' flag stays at the True default set before the prefix checks.
                Case Else
                    System.Windows.MessageBox.Show("出力条件関数[" & strSyuturyoku & "]の定義がBeforeh2_kansu上に有りません")
            End Select
            ' Reached after every named case, including those whose helper reported an error.
            Return True
        Catch ex As Exception
            ' The exception message is written as a warning with event id 1 to both the event log
            ' and the file log before False is returned.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

End Class
