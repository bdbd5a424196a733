Imports H2.Kihon.modMain
Imports H2Classes.Model
Imports H2Classes.WPF.Design.UserControls
Imports Microsoft.VisualBasic.Interaction
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Imports System.Management.Instrumentation
Imports System.Windows

Partial Public Class H2_Insatu_Kansu
    Implements IDisposable

#Region "未使用"

    ''' <summary>
    ''' Blanks the ByRef value in place, and the True result only reports that no exception
    ''' occurred. Example: "0.00" is numeric and CDbl gives 0, so it becomes ""; "12" is kept; "abc"
    ''' is not numeric and also becomes "".
    ''' </summary>
    Public Function 出力条件_0出力しない_標準(ByRef strAtai As String) As Boolean
        MessageBox.Show("この関数は使用しない⇒[出力条件_0出力しない]")
        ' Stop breaks into an attached debugger right after the message box, before the conversion
        ' below runs.
        Stop

        Try

            If IsNumeric(strAtai) = True Then
                If CDbl(strAtai) = 0 Then
                    strAtai = ""
                End If
            Else
                strAtai = ""
            End If



            Return True

        Catch ex As Exception
            ' Failures go to both the event log and the file log, and the function returns False.
            ' A flag already assigned through ByRef keeps that value, so callers should check the
            ' return value before trusting the flag.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    '出力条件_標準_表題
    Public Function 出力条件_標準_表題単位当り_枠1_枠2(
                 rec As Row_U000_U040,
                 rec_2 As Row_U000_U040,
                 ByRef bolSyuturyokuF As Boolean) As Boolean
        ' Decides the heading output flag for the active frame. Frame 1 reads rec, and any other
        ' frame reads rec_2.
        Try

            If 印刷変数_枠() = 1 Then
                ' When the frame's integration constant is 0, bolSyuturyokuF is not assigned, and
                ' the caller's incoming value stands.
                If 印刷定数_枠１積算() <> 0 Then
                    ' A value of exactly 1 hides the heading, and any other value, such as 0 or 2,
                    ' shows it.
                    If rec.U040_C013_表題数量_経費明細_最低制限価格_調整率 = 1 Then
                        bolSyuturyokuF = False
                    Else
                        bolSyuturyokuF = True

                    End If
                End If
            Else
                If 印刷定数_枠２積算() <> 0 Then
                    If rec_2.U040_C013_表題数量_経費明細_最低制限価格_調整率 = 1 Then
                        bolSyuturyokuF = False
                    Else
                        bolSyuturyokuF = True

                    End If
                End If

            End If


            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    '出力条件_標準_明細
    Public Function 出力条件_標準_明細コード(ByRef bolSyuturyokuF As Boolean) As Boolean

        '出力する判定
        Return True
    End Function


    Public Function 出力条件_標準_明細付替コード_同値出力しない(
                     rec As Row_U000_U040,
                     rec_2 As Row_U000_U040,
                     ByRef bolSyuturyokuF As Boolean) As Boolean
        ' Compares the edited code of the two records and suppresses output when they match.
        Try

            Dim strAtai As String = ""
            ' A record without a カウントID contributes "" instead of calling M900から値の取り出し. Two such
            ' records therefore compare equal, and the row is hidden.
            If rec.U040_A000_カウントID IsNot Nothing Then
                strAtai = M900から値の取り出し(rec, "ｺｰﾄﾞ_編集", "")
            End If
            Dim strAtai_2 As String = ""
            If rec_2.U040_A000_カウントID IsNot Nothing Then
                strAtai_2 = M900から値の取り出し(rec_2, "ｺｰﾄﾞ_編集", "")
            End If

            '同値時は出力しない
            If strAtai = strAtai_2 Then
                bolSyuturyokuF = False
            Else
                bolSyuturyokuF = True
            End If

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


    Public Function 出力条件_標準_内訳表以外(
                 rec As Row_U000_U040,
                 rec_2 As Row_U000_U040,
                 ByRef bolSyuturyokuF As Boolean) As Boolean
        ' The 区分 of both records is passed to 基準枠による分岐_文字, and only the string it returns is
        ' tested.
        Try


            Dim strAtai As String = rec.U040_A006_区分
            Dim strAtai_2 As String = rec_2.U040_A006_区分

            '表題行だけは出力する
            If 基準枠による分岐_文字(strAtai, strAtai_2) = "A" Then
                ' Only a result of exactly "A" hides the row. Every other 区分 value, including "",
                ' sets the flag to True.
                bolSyuturyokuF = False
            Else
                bolSyuturyokuF = True
            End If

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    Public Function 出力条件_標準_明細規格_枠(
                     rec As Row_U000_U040,
                     rec_2 As Row_U000_U040,
                     ByRef bolSyuturyokuF As Boolean) As Boolean
        ' Depends only on the current detail kind from 印刷変数_明細種別, and both records are ignored.
        ' Other methods reuse this as the base spec check.
        Try

            If 印刷変数_明細種別() = 3 Then
                bolSyuturyokuF = False ' 規格は入力しない
            Else
                bolSyuturyokuF = True
            End If

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    '明細規格_同条件出力対象項目 「名称」「規格」

    Public Function 出力条件_標準_明細規格_同値出力判定(
                     rec As Row_U000_U040,
                     rec_2 As Row_U000_U040,
                     ByRef bolSyuturyokuF As Boolean) As Boolean

        ' Suppresses a repeated spec. When the specs differ, the result falls back to the
        ' detail-kind rule in 出力条件_標準_明細規格_枠.
        Try

            Dim strAtai As String = rec.U040_A012_規格
            ' VB string equality treats Nothing and "" as equal, so a missing spec and an empty
            ' spec count as the same value.
            Dim strAtai_2 As String = rec_2.U040_A012_規格

            '同値時は出力しない
            If strAtai = strAtai_2 Then
                bolSyuturyokuF = False
            Else
                出力条件_標準_明細規格_枠(rec, rec_2, bolSyuturyokuF)


            End If

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


    Public Function 出力条件_標準_明細規格_明細ユーザー集計区分_処分費_出力しない(
                     rec As Row_U000_U040,
                     rec_2 As Row_U000_U040,
                     ByRef bolSyuturyokuF As Boolean) As Boolean

        ' Applies two filters in order: first the detail-kind rule, then a disposal-category check
        ' that can only turn a True flag into False.
        Try
            出力条件_標準_明細規格_枠(rec, rec_2, bolSyuturyokuF)

            ' When the detail kind is 3, the flag is already False, and the category lookup is
            ' skipped.
            If bolSyuturyokuF = True Then
                Dim strAtai As String = rec.U040_A040_明細ユーザー集計区分
                Dim strAtai_2 As String = rec_2.U040_A040_明細ユーザー集計区分

                ' Only an exact "処分費" category hides the row.
                If 基準枠による分岐_文字(strAtai, strAtai_2) = "処分費" Then
                    bolSyuturyokuF = False

                End If
            End If

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    Public Function 出力条件_標準_明細規格_明細ユーザー集計区分_処分費_アスタ_出力しない(
                     rec As Row_U000_U040,
                     rec_2 As Row_U000_U040,
                     ByRef bolSyuturyokuF As Boolean,
     出力しない文字 As String) As Boolean

        ' Builds on 出力条件_標準_明細規格_明細ユーザー集計区分_処分費_出力しない and adds a name filter. If the inner call
        ' fails, this returns False without checking any names.
        Try
            If 出力条件_標準_明細規格_明細ユーザー集計区分_処分費_出力しない(rec, rec_2, bolSyuturyokuF) = True Then
                If bolSyuturyokuF = True Then
                    Dim strAtai As String = rec.U040_A011_名称
                    Dim strAtai_2 As String = rec_2.U040_A011_名称
                    ' The name used for matching is the one 基準枠による分岐_文字 picks from the two
                    ' records.
                    Dim strData As String = 基準枠による分岐_文字(strAtai, strAtai_2)

                    ' 出力しない文字 is a comma-separated list of substrings. Example: "*,※" gives "*"
                    ' and "※", so a name such as "※撤去" is hidden. An empty entry, from a trailing
                    ' comma or ",,", matches every name because Contains("") is True.
                    Dim words As String() = 出力しない文字.Split(CType(",", Char))
                    For Each word As String In words
                        If strData.Contains(word) Then
                            ' The first match is enough, so the remaining words are not checked.
                            bolSyuturyokuF = False
                            Exit For
                        End If
                    Next

                End If
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try


    End Function

    Public Function 出力条件_標準_明細単価_枠1_枠2_単位無し_出力しない(
                 rec As Row_U000_U040,
                 rec_2 As Row_U000_U040,
                 ByRef bolSyuturyokuF As Boolean,
                 ByVal recTemplateProperty As TemplateProperty) As Boolean

        ' Hides rows of the active frame whose unit is Nothing, empty or whitespace. Otherwise the
        ' standard unit-price rule decides, and its return value is passed through.
        Try
            Dim rec_Atai As New Row_U000_U040

            If 印刷変数_枠() = 1 Then
                rec_Atai = rec

            Else
                rec_Atai = rec_2

            End If
            If String.IsNullOrWhiteSpace(rec_Atai.U040_A014_単位) Then
                bolSyuturyokuF = False
            Else
                Return 出力条件_標準_明細単価_枠1_枠2(rec, rec_2, bolSyuturyokuF, recTemplateProperty)
            End If
            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    Public Function 出力条件_標準_明細単価_枠1_枠2(
                 rec As Row_U000_U040,
                 rec_2 As Row_U000_U040,
                 ByRef bolSyuturyokuF As Boolean,
                 ByVal recTemplateProperty As TemplateProperty) As Boolean

        ' Standard unit-price rule for the active frame. Frame 1 uses rec, and any other frame
        ' uses rec_2.
        Try
            Dim rec_Atai As New Row_U000_U040

            If 印刷変数_枠() = 1 Then
                rec_Atai = rec

            Else
                rec_Atai = rec_2

            End If

            '日本語の大文字と小文字を半角同一扱いとする Strconv

            If LCase(StrConv(skdata.PrmGet(recTemplateProperty.定義情報, "諸雑費表示単位"), vbWide)) = LCase(StrConv("％", vbWide)) Then
                If rec_Atai.U040_C020_係数 <> 0 Then
                    bolSyuturyokuF = True
                    Return True
                End If
            End If

            ' A unit of "式" is compared after trimming, so " 式 " also hides the price.
            If Trim(rec_Atai.U040_A014_単位) = "式" Then
                bolSyuturyokuF = False
            Else
                ' Because And binds tighter than Or, this condition reduces to: メモ行出力判定 is True
                ' and 区分 is non-empty. The non-short-circuit And calls メモ行出力判定 up to twice.
                If メモ行出力判定(rec_Atai, "") And (rec_Atai.U040_A006_区分 <> "" Or rec_Atai.U040_A006_区分 <> "" And メモ行出力判定(rec_Atai, "") And Trim(rec_Atai.U040_A014_単位) <> "式") Then
                    ' Example: a 総括表用数量 of 2.5 hides the price, while 0 or a negative value shows
                    ' it.
                    If rec_Atai.U040_C050_総括表用数量 > 0 Then
                        bolSyuturyokuF = False
                    Else
                        bolSyuturyokuF = True

                    End If
                Else

                    ' If any of the five identifying fields is non-empty, the price is hidden. If
                    ' all five are empty or Nothing, the flag is left as the caller set it.
                    If Not (rec_Atai.U040_A000_カウントID = "" And
                        rec_Atai.U040_A001_明細ID = "" And
                        rec_Atai.U040_A006_区分 = "" And
                        rec_Atai.U040_A011_名称 = "" And
                        rec_Atai.U040_A012_規格 = "") Then
                        bolSyuturyokuF = False
                    End If


                End If
            End If

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    Public Function 出力条件_標準_明細単価_枠1_枠2_空白は0固定(
                 rec As Row_U000_U040,
                 rec_2 As Row_U000_U040,
                 ByRef bolSyuturyokuF As Boolean,
                ByVal recTemplateProperty As TemplateProperty) As Boolean

        ' Same flow as 出力条件_標準_明細単価_枠1_枠2 up to the memo check.
        Try
            Dim rec_Atai As New Row_U000_U040

            If 印刷変数_枠() = 1 Then
                rec_Atai = rec

            Else
                rec_Atai = rec_2

            End If

            '日本語の大文字と小文字を半角同一扱いとする Strconv

            If LCase(StrConv(skdata.PrmGet(recTemplateProperty.定義情報, "諸雑費表示単位"), vbWide)) = LCase(StrConv("％", vbWide)) Then
                If rec_Atai.U040_C020_係数 <> 0 Then
                    bolSyuturyokuF = True
                    Return True
                End If
            End If

            If Trim(rec_Atai.U040_A014_単位) = "式" Then
                bolSyuturyokuF = False
            Else
                If メモ行出力判定(rec_Atai, "") And (rec_Atai.U040_A006_区分 <> "" Or rec_Atai.U040_A006_区分 <> "" And メモ行出力判定(rec_Atai, "") And Trim(rec_Atai.U040_A014_単位) <> "式") Then
                    If rec_Atai.U040_C050_総括表用数量 > 0 Then
                        bolSyuturyokuF = False
                    Else
                        bolSyuturyokuF = True

                    End If

                Else
                    ' This version differs only here: rows failing the memo/区分 test are always
                    ' hidden, and nothing checks whether the identifying fields are blank.
                    bolSyuturyokuF = False
                End If

            End If

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


    '単価計
    ''' <summary>
    ''' 基本的にレコード1の内容を出力し
    ''' 枠を変更した際にレコード内容が異なるときフラグを変更する
    ''' </summary>
    Public Function 出力条件_標準_明細単価_枠1_枠2_指定レベル以上出力(
                 rec As Row_U000_U040,
                 rec_2 As Row_U000_U040,
                 ByRef bolSyuturyokuF As Boolean,
                 ByVal 枠1と枠2が異なる時のみ出力する As Boolean,
                 ByVal recTemplateProperty As TemplateProperty, ByVal intレベル指定 As Integer) As Boolean
        ' Unit-price output gated by hierarchy depth. Example: at depth 3 with intレベル指定 2 the
        ' checks continue, while at depth 1 the price is hidden.
        Try

            '階層の深さにより条件分岐します

            If 印刷変数_階層の深さ() >= intレベル指定 Then

                ' The equality shortcut applies only on frame 2 when 枠1と枠2が異なる時のみ出力する is set. Both
                ' unit prices must be present; if either is Nothing, the standard rule decides.
                If 印刷変数_枠() = 2 Then
                    If 枠1と枠2が異なる時のみ出力する Then
                        If rec.U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる Is Nothing = False Then
                            If rec_2.U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる Is Nothing = False Then
                                If rec.U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる.Value = rec_2.U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる.Value Then

                                    '異ならない時は、出力しない
                                    bolSyuturyokuF = False
                                    ' Example: 1200 in both records hides the frame-2 price; 1200
                                    ' and 1150 fall through to the standard rule.
                                    Return True
                                End If
                            End If
                        End If
                    End If
                End If

                '通常処理
                Return 出力条件_標準_明細単価_枠1_枠2(rec, rec_2, bolSyuturyokuF, recTemplateProperty)

            Else
                '　指定レベルより浅い場合は、出力しない
                bolSyuturyokuF = False
                ' Shallower rows are hidden without consulting the template or either record.
                Return True
            End If


        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    Public Function 出力条件_標準_明細金額_枠1_枠2_指定レベル以上出力(
                 rec As Row_U000_U040,
                 rec_2 As Row_U000_U040,
                 ByRef bolSyuturyokuF As Boolean,
                 ByVal 枠1と枠2が異なる時のみ出力する As Boolean,
                 ByVal recTemplateProperty As TemplateProperty, ByVal intレベル指定 As Integer) As Boolean
        ' Same depth and frame-2 gating as the unit-price variant, but it compares 金額. On
        ' fall-through it calls 出力条件_標準_明細金額_枠1_枠2, which takes no template.
        Try

            '階層の深さにより条件分岐します

            If 印刷変数_階層の深さ() >= intレベル指定 Then

                ' Both 金額 values must have a value for the equality shortcut. Otherwise the amount
                ' rule decides.
                If 印刷変数_枠() = 2 Then
                    If 枠1と枠2が異なる時のみ出力する Then
                        If rec.U040_C012_金額.HasValue = True Then
                            If rec_2.U040_C012_金額.HasValue = True Then
                                If rec.U040_C012_金額.Value = rec_2.U040_C012_金額.Value Then

                                    '異ならない時は、出力しない
                                    bolSyuturyokuF = False
                                    ' Equal amounts on frame 2 hide the row before the amount rule
                                    ' runs.
                                    Return True
                                End If
                            End If
                        End If
                    End If
                End If

                '通常処理
                Return 出力条件_標準_明細金額_枠1_枠2(rec, rec_2, bolSyuturyokuF)

            Else
                '　指定レベルより浅い場合は、出力しない
                bolSyuturyokuF = False
                ' Shallower rows never show an amount.
                Return True
            End If


        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    Public Function 出力条件_標準_明細単価_枠1_枠2_値比較(
                 rec As Row_U000_U040,
                 rec_2 As Row_U000_U040,
                 ByRef bolSyuturyokuF As Boolean,
                 ByVal 枠1と枠2が異なる時のみ出力する As Boolean,
                 ByVal recTemplateProperty As TemplateProperty) As Boolean

        ' Unit-price rule with a value comparison. Its checks run in a fixed order, and the first
        ' one that decides returns.
        Try
            Dim rec_Atai As New Row_U000_U040

            ' Frame-2 equality check, the same as in the level-gated variant but without a depth
            ' limit.
            If 印刷変数_枠() = 2 Then
                If 枠1と枠2が異なる時のみ出力する Then
                    If rec.U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる Is Nothing = False Then
                        If rec_2.U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる Is Nothing = False Then
                            If rec.U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる.Value = rec_2.U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる.Value Then

                                '異ならない時は、出力しない
                                bolSyuturyokuF = False
                                Return True
                            End If
                        End If
                    End If
                End If

            End If

            ' From here on, only the active frame's record is examined.
            If 印刷変数_枠() = 1 Then
                rec_Atai = rec

            Else
                rec_Atai = rec_2

            End If

            ' A 区分 of "W" always hides the price, even in percent mode.
            If rec_Atai.U040_A006_区分 = "W" Then
                bolSyuturyokuF = False
                Return True
            End If

            '日本語の大文字と小文字を半角同一扱いとする Strconv
            If LCase(StrConv(skdata.PrmGet(recTemplateProperty.定義情報, "諸雑費表示単位"), vbWide)) = LCase(StrConv("％", vbWide)) Then
                ' In percent mode with a nonzero 係数, output depends on whether M900 holds a
                ' numeric 諸雑費対象額. Example: "3500" shows the row, and "" hides it.
                If rec_Atai.U040_C020_係数 <> 0 Then
                    If IsNumeric(M900から値の取り出し(rec_Atai, "諸雑費対象額", "")) Then
                        bolSyuturyokuF = True
                    Else
                        bolSyuturyokuF = False
                    End If
                    Return True
                End If
            End If

            ' Unit "式" hides the row next. Unlike 出力条件_標準_明細単価_枠1_枠2, no memo check is made here.
            If Trim(rec_Atai.U040_A014_単位) = "式" Then
                bolSyuturyokuF = False
                Return True

            End If

            ' Remaining rows show the price only when 総括表用数量 is 0 or less.
            If rec_Atai.U040_C050_総括表用数量 > 0 Then
                bolSyuturyokuF = False
            Else
                bolSyuturyokuF = True

            End If


            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    Public Function 出力条件_標準_明細単価_枠1_枠2_同値出力判定(
                 rec As Row_U000_U040,
                 rec_2 As Row_U000_U040,
                 ByRef bolSyuturyokuF As Boolean,
                 ByVal recTemplateProperty As TemplateProperty) As Boolean

        ' Hides the price whenever both records have the same unit price, in any frame. Otherwise
        ' it defers to the standard rule.
        Try
            ' If either value is Nothing, no comparison is made, and the standard rule decides.
            If rec.U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる Is Nothing = False Then
                If rec_2.U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる Is Nothing = False Then
                    If rec.U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる.Value = rec_2.U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる.Value Then

                        '同値時は出力しない
                        bolSyuturyokuF = False
                        Return True
                    End If
                End If
            End If
            Return 出力条件_標準_明細単価_枠1_枠2(rec, rec_2, bolSyuturyokuF, recTemplateProperty)

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


    Public Function 出力条件_標準_明細係数(
                 rec As Row_U000_U040,
                 rec_2 As Row_U000_U040,
                 ByRef bolSyuturyokuF As Boolean,
                 ByVal 枠1と枠2が異なる時のみ出力する As Boolean,
                 ByVal recTemplateProperty As TemplateProperty) As Boolean

        ' Shows the coefficient only for a fixed set of item names in the active frame's record.
        Try
            Dim rec_Atai As New Row_U000_U040

            If 印刷変数_枠() = 1 Then
                rec_Atai = rec

            Else
                rec_Atai = rec_2

            End If


            ' Matching is exact, so a name with extra spaces or a suffix, such as "諸雑費 " or
            ' "諸雑費等", falls to Case Else and is hidden.
            Select Case rec_Atai.U040_A011_名称
                Case "諸雑費", "諸材料", "雑材料", "その他", "付属品", "基礎砕石費"
                    bolSyuturyokuF = True
                Case Else
                    bolSyuturyokuF = False
            End Select

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
#End Region
#Region "【内訳表で明細項目のレベル判定】"
    '●内訳表で明細項目のレベル判定

    Public Function 出力条件_レベル判定(
                 ByVal intKaisoNoProperty As Integer,
                 ByVal intKaisoNo As Integer,
                 ByRef bolSyuturyokuF As Boolean) As Boolean
        ' Shows a detail item in the breakdown table only at the exact hierarchy level. Example: a
        ' template level of 2 and an item level of 2 give True, while an item level of 3 gives
        ' False.
        Try

            If intKaisoNoProperty = intKaisoNo Then
                bolSyuturyokuF = True
            Else
                bolSyuturyokuF = False
            End If

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

#End Region

End Class
