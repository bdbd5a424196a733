' Decides, row by row, whether a line of breakdown data goes into the generated output. It reads
' settings from the template's 定義情報 string and from the row's own parameter string, and compares
' the copy-source row with the copy-target row mapped to it. The main function first applies the
' exclusions shared by every report kind, then one of three rule sets chosen by 帳票種類 (1, 2 or 3),
' and asks 支給品判定 whether the row or one of its ancestors is marked as supplied goods. The only
' state carried between calls is the ByRef depth flag, so the order in which the caller passes
' rows decides which rows that flag hides.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Reflection.Emit
Imports System.Windows.Ink
Imports System.Windows.Media.Media3D
Imports GrapeCity.Windows.SpreadGrid
Imports H2Classes.Model
Imports SkClasses
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF

Partial Public Class H2_Insatu_ViewModelHyoji
    Implements IDisposable, INotifyPropertyChanged

    ''' <summary>
    ''' 内訳書出力生成における出力レコードの判定
    ''' </summary>
    ''' <param name="recTemplateProperty">TemploatePropertyオブジェクト</param>
    ''' <param name="dicReckey">内訳データのレコードID</param>
    ''' <param name="dicRecValue">内訳データのLValueオブジェクト</param>
    ''' <param name="recU000_U040_Kijyun">コピー元明細表の該当行データ</param>
    ''' <param name="dicA004">工事関連情報 枝番・ユーザーIDリスト</param>
    ''' <param name="lstU000_U040_Kijyun">コピー元内訳書データリスト</param>
    ''' <param name="int工種別内訳階層非表示F">工種別内訳において非表示行とする開始設計書階層カウントNO</param>
    ''' <param name="dicL002_L003">内訳出力データと明細表データとの対照リスト</param>
    ''' <param name="lstU000_U040_Taisyo">コピー対象内訳書データリスト</param>
    ''' <returns>出力対象:True, 出力対象外:False</returns>
    Private Function Syosaijyoho_SyuturyokuHantei(ByVal recTemplateProperty As TemplateProperty,
                                         ByVal dicReckey As Integer,
                                         ByVal dicRecValue As String,
                                         ByVal recU000_U040_Kijyun As Row_U000_U040,
                                         ByVal dicA004 As Dictionary(Of String, String),
                                         ByVal lstU000_U040_Kijyun As List(Of Row_U000_U040),
                                         ByRef int工種別内訳階層非表示F As Integer,
                                         ByVal dicL002_L003 As Dictionary(Of Integer, Integer),
                                         ByVal lstU000_U040_Taisyo As List(Of Row_U000_U040),
                                         recGI_U0_00U040_Kijyun_Heder As H2Classes.Model.Row_U000_U040,
                                         dicKaiso As Dictionary(Of Decimal, String)
                                         ) As Boolean

        ' These stay zero when no target row is mapped, so the zero tests below then depend on the
        ' source row alone.
        Dim koujyou数量 As Decimal
        Dim koujyou金額 As Decimal

        ' Any exception in here ends in the Catch, which rejects the row. That includes a
        ' KeyNotFoundException when dicReckey has no entry in dicL002_L003, or a list index out of
        ' range.
        Try
            ' Keys above 10000000 or below zero are accepted at once, before any setting is read;
            ' key 0 is within range and goes on through every check.
            Dim cmn As SkStringData = New SkStringData

            '行Key=0（ヘッダー行　除外）
            If dicReckey > 10000000 Or dicReckey < 0 Then Return True

            'メモ表示行の出力がFalse　かつ　転記元の行区分がWのとき　除外
            If LCase(Trim(cmn.PrmGet(recTemplateProperty.定義情報, "メモ行の出力"))) = LCase("False") And
                   LCase(recU000_U040_Kijyun.U040_A006_区分) = LCase("W") Then
                ' The setting is trimmed and compared case-insensitively, so " FALSE " also drops
                ' W rows. When W rows are kept they skip every report-type block below, since each
                ' block requires a non-W 区分, and they end in Return True.
                Return False
            End If

            ' These start from the source row, but for report type 2 they may be replaced from the
            ' rows listed in dicA004.
            Dim kihon_suryou, kihon_kingaku As Decimal
            kihon_suryou = recU000_U040_Kijyun.U040_C010_数量
            kihon_kingaku = recU000_U040_Kijyun.U040_C012_金額
            Dim recU000_U040_Taisyou As New Row_U000_U040 '対象頁 明細データレコード
            ' The mapped value is an index into lstU000_U040_Taisyo. A negative value means the
            ' row has no counterpart, leaving the koujyou values at zero and recU000_U040_Taisyou
            ' as a blank row. With an empty list, AndAlso stops before the dictionary is read.
            If lstU000_U040_Taisyo IsNot Nothing AndAlso
               lstU000_U040_Taisyo.Count > 0 AndAlso
               dicL002_L003(dicReckey) >= 0 Then

                koujyou数量 = lstU000_U040_Taisyo(dicL002_L003(dicReckey)).U040_C010_数量
                koujyou金額 = lstU000_U040_Taisyo(dicL002_L003(dicReckey)).U040_C012_金額
                ' Kept so that its 集計 value can be tested by the "数量0は出力しない" branches.
                recU000_U040_Taisyou = lstU000_U040_Taisyo(dicL002_L003(dicReckey)) '数量・金額がゼロ時集計F用
            End If

            ' Only 直工積上 rows and kinds containing 経費 get a zero-row setting. For any other kind
            ' the string stays empty and no Select Case branch below matches.
            Dim strSyuturyoku_temp As String = ""
            If cmn.PrmGet(dicRecValue, "明細種別") = "直工積上" Then
                strSyuturyoku_temp = cmn.PrmGet(recTemplateProperty.定義情報, "直接工事費金額0円行の出力")
            ElseIf cmn.PrmGet(dicRecValue, "明細種別").Contains("経費") Then
                strSyuturyoku_temp = cmn.PrmGet(recTemplateProperty.定義情報, "経費明細金額0円行の出力")
            End If

            ' Report type 1 rules. After this block, control falls past the type 2 and type 3
            ' checks to Return True.
            If recTemplateProperty.帳票種類 = 1 And
               LCase(recU000_U040_Kijyun.U040_A006_区分) <> LCase("W") Then

                '科目名称の行は除外（改頁グルーピングの名称行は除外）
                If cmn.PrmGet(dicRecValue, "明細種別").Contains("積上") Then
                    ' The ByRef flag holds the depth of the last row dropped by a zero rule. For
                    ' example, with the flag at 2, a 積上 row at depth 3 returns False. A later row
                    ' at depth 2 fails this test and resets the flag, so its own checks run.
                    If IsNumeric(cmn.PrmGet(dicRecValue, "階層の深さ")) AndAlso
                       int工種別内訳階層非表示F < CInt(cmn.PrmGet(dicRecValue, "階層の深さ")) Then
                        Return False
                    Else
                        ' After the reset to 100, this test only cuts rows deeper than 100.
                        int工種別内訳階層非表示F = 100
                    End If
                End If

                '名称に指定の文字を含む行を非表示にする処理
                If Not String.IsNullOrWhiteSpace(cmn.PrmGet(recTemplateProperty.定義情報, "指定文字を名称に含む行を非表示")) Then
                    If cmn.PrmGet(dicRecValue, "明細種別").Contains("経費") Then
                        ' Only rows whose kind contains 経費 are tested. The list is comma
                        ' separated, each entry is trimmed, blank entries are skipped, and a name
                        ' containing any entry drops the row.
                        For Each chrstr In Split(cmn.PrmGet(recTemplateProperty.定義情報, "指定文字を名称に含む行を非表示"), ",")
                            If chrstr.Trim <> "" AndAlso recU000_U040_Kijyun.U040_A011_名称.Contains(chrstr.Trim) Then
                                Return False
                            End If
                        Next
                    End If
                End If

                '名称が指定の文字に一致する行を非表示にする処理
                If Not String.IsNullOrWhiteSpace(cmn.PrmGet(recTemplateProperty.定義情報, "指定文字に一致の名称行を非表示")) Then
                    If cmn.PrmGet(dicRecValue, "明細種別").Contains("経費") Then
                        For Each chrstr In Split(cmn.PrmGet(recTemplateProperty.定義情報, "指定文字に一致の名称行を非表示"), ",")
                            ' Here the whole trimmed name must equal a trimmed entry, rather than
                            ' merely contain it.
                            If recU000_U040_Kijyun.U040_A011_名称.Trim = chrstr.Trim Then
                                Return False
                            End If
                        Next
                    End If
                End If

                ' Type 1 also covers 経費明細, while types 2 and 3 handle only 直工積上 and 経費積上.
                If cmn.PrmGet(dicRecValue, "明細種別") = "直工積上" Or
                   cmn.PrmGet(dicRecValue, "明細種別") = "経費積上" Or
                   cmn.PrmGet(dicRecValue, "明細種別") = "経費明細" Then

                    '直接工事費・経費項目が出力対象外の場合は除外
                    Select Case LCase(Trim(strSyuturyoku_temp))
                        ' These four settings exclude supplied goods. The check runs before the
                        ' zero tests, so a supplied row is dropped even when its amounts are
                        ' nonzero.
                        Case LCase("出力しない(支給品費もしない)"), LCase("出力する(数量0、支給品費は出力しない(諸雑費でも出力する))"), LCase("出力する(数量0、支給品費は出力しない)"), LCase("出力する(支給品費は出力しない)")
                            If 支給品判定(dicRecValue, recU000_U040_Kijyun, lstU000_U040_Kijyun, dicKaiso) = True Then
                                Return False
                            End If
                    End Select

                    '直接工事費・経費項目が出力対象外の場合は除外
                    Select Case LCase(Trim(strSyuturyoku_temp))
                        ' The row is dropped only when both the source and target amounts are
                        ' zero; quantities play no part. Storing the depth makes later, deeper 積上
                        ' rows return False.
                        Case LCase("出力しない"), LCase("出力しない(支給品費もしない)")
                            '下代・諸費とも0は除外
                            If kihon_kingaku = 0 And koujyou金額 = 0 Then
                                If IsNumeric(cmn.PrmGet(dicRecValue, "階層の深さ")) Then
                                    int工種別内訳階層非表示F = CInt(cmn.PrmGet(dicRecValue, "階層の深さ"))
                                End If
                                Return False
                            End If

                        ' For 直工積上 the quantities decide. For 経費積上 the row is in effect dropped
                        ' only when both quantities and both amounts are zero, whatever its depth.
                        ' For 経費明細 only the amounts decide.
                        Case LCase("出力する(数量0は出力しない(諸雑費でも出力する))"), LCase("出力する(数量0、支給品費は出力しない(諸雑費でも出力する))")
                            '下代・諸費とも0は除外
                            '経費の時は、経費積上の時のみ数量0の時の例外処理（運賃等のみなら明細行を出力する）
                            If Not cmn.PrmGet(dicRecValue, "明細種別").Contains("経費") Then
                                '経費項目明細の時は、名称行（項目名称が設定されている行）も除外にする
                                If kihon_suryou = 0 And koujyou数量 = 0 Then
                                    If IsNumeric(cmn.PrmGet(dicRecValue, "階層の深さ")) Then
                                        int工種別内訳階層非表示F = CInt(cmn.PrmGet(dicRecValue, "階層の深さ"))
                                    End If
                                    Return False
                                End If
                            ElseIf cmn.PrmGet(dicRecValue, "明細種別") = "経費積上" Then
                                If (kihon_suryou = 0 And koujyou数量 = 0) AndAlso
                                   ((IsNumeric(cmn.PrmGet(dicRecValue, "階層の深さ")) AndAlso
                                   CInt(cmn.PrmGet(dicRecValue, "階層の深さ")) = 1 AndAlso
                                   (kihon_kingaku = 0 And koujyou金額 = 0)) OrElse
                                   (kihon_suryou = 0 And koujyou数量 = 0 And kihon_kingaku = 0 And koujyou金額 = 0)) Then
                                    If IsNumeric(cmn.PrmGet(dicRecValue, "階層の深さ")) Then
                                        int工種別内訳階層非表示F = CInt(cmn.PrmGet(dicRecValue, "階層の深さ"))
                                    End If
                                    Return False
                                End If
                            Else
                                'コピー元かコピー対象のどちらかに金額が入っていれば出力
                                If kihon_kingaku = 0 And koujyou金額 = 0 Then
                                    ' No depth is stored on this path, so dropping a 経費明細 row does
                                    ' not hide the rows after it.
                                    Return False
                                End If
                            End If

                        ' The source counts as empty when it has a nonzero 集計 with a zero amount,
                        ' or a zero amount and a zero quantity. A mapped target row then gets the
                        ' same test, and if it has content the row is kept. For example, a source
                        ' with amount 0 and quantity 0 and a target with amount 500 returns True.
                        Case LCase("出力する(数量0は出力しない)"), LCase("出力する(数量0、支給品費は出力しない)")
                            If (recU000_U040_Kijyun.U040_I011_集計 <> 0 AndAlso kihon_kingaku = 0) OrElse
                               (kihon_kingaku = 0 And kihon_suryou = 0) Then
                                If lstU000_U040_Taisyo IsNot Nothing AndAlso
                                   lstU000_U040_Taisyo.Count > 0 AndAlso
                                   dicL002_L003(dicReckey) >= 0 Then
                                    ' If(…, 0) treats a missing 集計 on the target as zero.
                                    If Not ((If(recU000_U040_Taisyou.U040_I011_集計, 0) <> 0 AndAlso koujyou金額 = 0) OrElse
                                            (koujyou金額 = 0 And koujyou数量 = 0)) Then
                                        ' Returning here leaves at once, so the 運転単価表 check at the
                                        ' end of type 1 is skipped for this row.
                                        Return True
                                    End If
                                End If
                                If IsNumeric(cmn.PrmGet(dicRecValue, "階層の深さ")) Then
                                    int工種別内訳階層非表示F = CInt(cmn.PrmGet(dicRecValue, "階層の深さ"))
                                End If
                                Return False
                            End If
                    End Select
                End If

' Every type 1 non-W row not decided above reaches this point. When the setting is True, source
' rows whose 区分 is "J" are dropped.
GoTo_Next01:
                '本設計書 運転単価表を除く
                If LCase(cmn.PrmGet(recTemplateProperty.定義情報, "運転単価表を除いて出力する")) = LCase("True") And
                          recU000_U040_Kijyun.U040_A006_区分 = "J" Then

                    Return False

                End If

            End If

            ' Report type 2 rules. Unlike type 1, these read the depth flag but never assign it.
            If recTemplateProperty.帳票種類 = 2 And
               LCase(recU000_U040_Kijyun.U040_A006_区分) <> LCase("W") Then

                'コピー元の階層の深さの取得
                Dim sbuynmn_temp As String = ""
                sbuynmn_temp = CType(recU000_U040_Kijyun.U040_A004_ユーザーID, String)

                ' The value 1000 comes from the caller, since this method never assigns it. Each
                ' numeric entry for the row's user ID is an index into lstU000_U040_Kijyun. The
                ' last nonzero quantity and the last nonzero amount among those rows replace the
                ' source values. For example, with "3,7", row 3 quantity 5 and row 7 quantity 0
                ' give 5; if row 7 has quantity 2, the result is 2.
                If int工種別内訳階層非表示F = 1000 AndAlso
               dicA004.ContainsKey(sbuynmn_temp) Then

                    For Each wkstr In Split(dicA004(sbuynmn_temp), ",")
                        If IsNumeric(wkstr) AndAlso
                           lstU000_U040_Kijyun(CInt(wkstr)).U040_C010_数量 <> 0 Then
                            kihon_suryou = lstU000_U040_Kijyun(CInt(wkstr)).U040_C010_数量
                        End If

                        If IsNumeric(wkstr) AndAlso
                           lstU000_U040_Kijyun(CInt(wkstr)).U040_C012_金額 <> 0 Then
                            kihon_kingaku = lstU000_U040_Kijyun(CInt(wkstr)).U040_C012_金額
                        End If
                    Next
                End If

                'コピー元がバックホウの場合は処理除外
                Dim blnBH365F As Boolean = False
                ' The header ID must be longer than three characters and start with B3K in any
                ' letter case. When it does, the zero-row rules below are skipped and the row ends
                ' in Return True.
                If recGI_U0_00U040_Kijyun_Heder.U040_A001_明細ID.Length > 3 AndAlso
                   UCase(recGI_U0_00U040_Kijyun_Heder.U040_A001_明細ID.Substring(0, 3)) = UCase("B3K") Then
                    blnBH365F = True
                End If

                If blnBH365F = False AndAlso
           (cmn.PrmGet(dicRecValue, "明細種別") = "直工積上" Or
                             cmn.PrmGet(dicRecValue, "明細種別") = "経費積上") Then

                    '直接工事費・経費項目が出力対象外の場合は除外
                    Select Case LCase(Trim(strSyuturyoku_temp))
                        Case LCase("出力しない(支給品費もしない)"), LCase("出力する(数量0、支給品費は出力しない(諸雑費でも出力する))"), LCase("出力する(数量0、支給品費は出力しない)"), LCase("出力する(支給品費は出力しない)")
                            If 支給品判定(dicRecValue, recU000_U040_Kijyun, lstU000_U040_Kijyun, dicKaiso) = True Then
                                Return False
                            End If
                    End Select

                    Select Case LCase(Trim(strSyuturyoku_temp))
                        ' A nonzero amount jumps to GoTo_Next02. Since 帳票種類 is 2, the type 3 block
                        ' there is skipped, so the jump ends in Return True.
                        Case LCase("出力しない"), LCase("出力しない(支給品費もしない)")
                            '下代・諸費とも０でないときは処理②へ
                            If Not (kihon_kingaku = 0 And koujyou金額 = 0) Then
                                GoTo GoTo_Next02
                            End If
                            Return False

                        ' Under type 2 only the quantities decide here, for both 直工積上 and 経費積上;
                        ' amounts are not consulted.
                        Case LCase("出力する(数量0は出力しない(諸雑費でも出力する))"), LCase("出力する(数量0、支給品費は出力しない(諸雑費でも出力する))")
                            '下代・諸費とも０でないときは処理②へ
                            If Not (kihon_suryou = 0 And koujyou数量 = 0) Then
                                GoTo GoTo_Next02
                            End If
                            Return False

                        ' Same test as in type 1, but no depth is stored before dropping the row.
                        Case LCase("出力する(数量0は出力しない)"), LCase("出力する(数量0、支給品費は出力しない)")
                            If (recU000_U040_Kijyun.U040_I011_集計 <> 0 AndAlso kihon_kingaku = 0) OrElse
                               (kihon_kingaku = 0 And kihon_suryou = 0) Then
                                If lstU000_U040_Taisyo IsNot Nothing AndAlso
                                   lstU000_U040_Taisyo.Count > 0 AndAlso
                                   dicL002_L003(dicReckey) >= 0 Then
                                    If Not ((If(recU000_U040_Taisyou.U040_I011_集計, 0) <> 0 AndAlso koujyou金額 = 0) OrElse
                                            (koujyou金額 = 0 And koujyou数量 = 0)) Then
                                        Return True
                                    End If
                                End If
                                Return False
                            End If
                    End Select

                End If

            End If

GoTo_Next02:
            ' Type 3 repeats the type 2 zero rules without the dicA004 replacement and without the
            ' B3K exemption. The W check and the kind check are folded into one condition.
            If recTemplateProperty.帳票種類 = 3 And
               LCase(recU000_U040_Kijyun.U040_A006_区分) <> LCase("W") AndAlso
               (cmn.PrmGet(dicRecValue, "明細種別") = "直工積上" Or
               cmn.PrmGet(dicRecValue, "明細種別") = "経費積上") Then

                '直接工事費・経費項目が出力対象外の場合は除外
                Select Case LCase(Trim(strSyuturyoku_temp))
                    Case LCase("出力しない(支給品費もしない)"), LCase("出力する(数量0、支給品費は出力しない(諸雑費でも出力する))"), LCase("出力する(数量0、支給品費は出力しない)"), LCase("出力する(支給品費は出力しない)")
                        If 支給品判定(dicRecValue, recU000_U040_Kijyun, lstU000_U040_Kijyun, dicKaiso) = True Then
                            Return False
                        End If
                End Select

                '直接工事費・経費項目が出力対象外の場合は除外
                Select Case LCase(Trim(strSyuturyoku_temp))
                    Case LCase("出力しない"), LCase("出力しない(支給品費もしない)")
                        '下代・諸費とも０でないときは処理②へ
                        If Not (kihon_kingaku = 0 And koujyou金額 = 0) Then
                            ' Jumps straight to Return True.
                            GoTo GoTo_Next03
                        End If
                        Return False

                    Case LCase("出力する(数量0は出力しない(諸雑費でも出力する))"), LCase("出力する(数量0、支給品費は出力しない(諸雑費でも出力する))")
                        '下代・諸費とも０でないときは処理②へ
                        If Not (kihon_suryou = 0 And koujyou数量 = 0) Then
                            GoTo GoTo_Next03
                        End If
                        Return False

                    Case LCase("出力する(数量0は出力しない)"), LCase("出力する(数量0、支給品費は出力しない)")
                        If (recU000_U040_Kijyun.U040_I011_集計 <> 0 AndAlso kihon_kingaku = 0) OrElse
                           (kihon_kingaku = 0 And kihon_suryou = 0) Then
                            If lstU000_U040_Taisyo IsNot Nothing AndAlso
                               lstU000_U040_Taisyo.Count > 0 AndAlso
                               dicL002_L003(dicReckey) >= 0 Then
                                If Not ((If(recU000_U040_Taisyou.U040_I011_集計, 0) <> 0 AndAlso koujyou金額 = 0) OrElse
                                        (koujyou金額 = 0 And koujyou数量 = 0)) Then
                                    Return True
                                End If
                            End If
                            Return False
                        End If
                End Select

            End If

GoTo_Next03:

            ' Report types other than 1, 2 and 3 only meet the early checks and end here.
            Return True

        Catch ex As Exception
            ' An error is logged to both the event log and the file log. Returning False drops the
            ' row rather than stopping the whole output.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns True when the row itself, or an ancestor reached through parent links, has a
    ''' 明細ユーザー集計区分 containing 支給. The 親レコードID value is used directly as an index into
    ''' lstU000_U040_Kijyun. Each next parent's ID is read from that ancestor's parameter string in
    ''' dicKaiso.
    ''' </summary>
    Private Function 支給品判定(dicRecValue As String, recU000_U040_Kijyun As Row_U000_U040, lstU000_U040_Kijyun As List(Of Row_U000_U040), dicKaiso As Dictionary(Of Decimal, String)) As Boolean
        支給品判定 = False

        Try
            Dim cmn As SkStringData = New SkStringData
            Dim parentIDwork As Integer

            '自身に支給品集計区分が設定されている場合
            If IsNothing(recU000_U040_Kijyun.U040_A040_明細ユーザー集計区分) = False AndAlso
               recU000_U040_Kijyun.U040_A040_明細ユーザー集計区分.Contains("支給") = True Then
                支給品判定 = True
            ElseIf IsNumeric(cmn.PrmGet(dicRecValue, "親レコードID")) AndAlso
                    CInt(cmn.PrmGet(dicRecValue, "親レコードID")) > 0 Then

                '親レコードIDを取得
                parentIDwork = CInt(cmn.PrmGet(dicRecValue, "親レコードID"))
                ' The climb continues only while the ancestor's 設計書階層カウントNo has a value above 99.
                ' The first ancestor with no value, or 99 or less, ends the loop unchecked. For
                ' example, a parent at 105 without 支給 whose dicKaiso entry points to a grandparent
                ' at 50 gives False.
                Dim kaisou = lstU000_U040_Kijyun(parentIDwork).U000_L002_設計書階層カウントNo

                '設計書階層カウントNoが100以上の間、親レコードを遡って繰り返し
                Do While kaisou.HasValue AndAlso kaisou.Value > 99
                    If IsNothing(lstU000_U040_Kijyun(parentIDwork).U040_A040_明細ユーザー集計区分) = False AndAlso
                       lstU000_U040_Kijyun(parentIDwork).U040_A040_明細ユーザー集計区分.Contains("支給") = True Then
                        支給品判定 = True
                        Exit Do
                    End If
                    ' dicKaiso is keyed by Decimal, so the Integer ID widens for the lookup. A
                    ' missing entry stops the climb with the result still False.
                    If dicKaiso.ContainsKey(parentIDwork) = False Then Exit Do
                    parentIDwork = CInt(cmn.PrmGet(dicKaiso(parentIDwork), "親レコードID"))
                    kaisou = lstU000_U040_Kijyun(parentIDwork).U000_L002_設計書階層カウントNo
                Loop
            End If

        Catch ex As Exception
            ' The result stays False after an exception, since True is set only immediately before
            ' leaving the If or the loop.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Function

End Class
