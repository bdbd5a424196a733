Option Explicit On
Imports H2Classes.Model
Imports H2Classes.WPF.Design
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF.Common
Imports SkClasses.WPF.Design

Partial Public Class H2_Insatu_Kansu
#Region "クラス共通変数"
#End Region
    ''' <summary>
    ''' '明細数量の出力条件　-> 枠１（内訳以外）＆枠２（内訳以外）
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="bolSyuturyokuF"></param>
    ''' <returns></returns>
    Public Function 出力条件_標準_明細数量_内訳以外_枠1_枠2(ByVal rec As Row_U000_U040,
                                ByVal rec_2 As Row_U000_U040,
                                ByRef bolSyuturyokuF As Boolean) As Boolean
        ' Frame selection drives this method. When 印刷変数_枠() returns 1 the decision comes from rec
        ' alone, and any other value uses rec_2 alone. If the chosen record is Nothing, the
        ' property read throws and the catch returns False.
        Try
            If 印刷変数_枠() = 1 Then
                Dim stryousiki As String = M900から値の取り出し(rec, "経費明細", "")
                ' The parentheses group the And/Or mix. A quantity must be present, the 区分 must
                ' not be "A", and a "W" 区分 passes only when the 経費明細 value is "自動計上". For example,
                ' 区分 "W" with "自動計上" and quantity 5 prints, while 区分 "A" never prints.
                If rec.U040_C010_数量.HasValue AndAlso (rec.U040_A006_区分 <> "W" Or
                   stryousiki = "自動計上") AndAlso rec.U040_A006_区分 <> "A" Then
                    bolSyuturyokuF = True
                Else
                    bolSyuturyokuF = False
                End If
            Else
                ' In this branch the 経費明細 value is read from rec_2, so the "自動計上" exception
                ' follows the frame-2 record.
                Dim stryousiki As String = M900から値の取り出し(rec_2, "経費明細", "")
                If rec_2.U040_C010_数量.HasValue AndAlso (rec_2.U040_A006_区分 <> "W" Or
                   stryousiki = "自動計上") AndAlso rec_2.U040_A006_区分 <> "A" Then
                    '数量を出力
                    bolSyuturyokuF = True
                Else
                    '数量を出力しない
                    bolSyuturyokuF = False
                End If
            End If
            ' True only reports that the check completed. The print decision itself travels in
            ' bolSyuturyokuF alone.
            Return True
        Catch ex As Exception
            ' Exceptions are logged as warnings to both the event log and the file log and become
            ' a False return. bolSyuturyokuF keeps whatever value it had when the exception
            ' occurred.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' '明細単位の出力条件　-> 枠１（内訳以外）＆枠２（内訳以外）
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="bolSyuturyokuF"></param>
    ''' <returns></returns>
    Public Function 出力条件_標準_明細単位_内訳以外_枠1_枠2(ByVal rec As Row_U000_U040,
                                ByVal rec_2 As Row_U000_U040,
                                ByRef bolSyuturyokuF As Boolean) As Boolean
        Try
            If 印刷変数_枠() = 1 Then
                Dim stryousiki As String = M900から値の取り出し(rec, "経費明細", "")
                ' This is the same rule as the quantity check, with a non-Nothing unit in place of
                ' a present quantity. An empty-string unit is not Nothing, so it still passes this
                ' test.
                If rec.U040_A014_単位 IsNot Nothing AndAlso (rec.U040_A006_区分 <> "W" Or
                   stryousiki = "自動計上") AndAlso rec.U040_A006_区分 <> "A" Then
                    bolSyuturyokuF = True
                Else
                    bolSyuturyokuF = False
                End If
            Else
                Dim stryousiki As String = M900から値の取り出し(rec_2, "経費明細", "")
                If rec_2.U040_A014_単位 IsNot Nothing AndAlso (rec_2.U040_A006_区分 <> "W" Or
                   stryousiki = "自動計上") AndAlso rec_2.U040_A006_区分 <> "A" Then
                    bolSyuturyokuF = True
                Else
                    bolSyuturyokuF = False
                End If
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' '明細金額の出力条件　-> 枠１（内訳以外）＆枠２（内訳以外）
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="bolSyuturyokuF"></param>
    ''' <returns></returns>
    Public Function 出力条件_標準_明細金額_枠1_枠2(ByVal rec As Row_U000_U040,
                                 ByVal rec_2 As Row_U000_U040,
                                 ByRef bolSyuturyokuF As Boolean) As Boolean
        Try
            If 印刷変数_枠() = 1 Then
                ' A zero position skips the decision entirely, so bolSyuturyokuF keeps the
                ' caller's value and the method still returns True. A non-zero position goes to
                ' 支給品費の判定, and a False answer there suppresses the amount.
                Dim pos As Integer = 印刷定数_枠１積算()
                If pos = 0 Then
                Else
                    If Not 支給品費の判定(rec, pos) Then
                        bolSyuturyokuF = False
                    Else
                        Dim stryousiki As String = M900から値の取り出し(rec, "経費明細", "")

                        ' Or does not short-circuit, so メモ行出力判定 runs even when the 経費明細 value is
                        ' "自動計上". Either one being true lets the amount print.
                        If メモ行出力判定(rec, "") Or stryousiki = "自動計上" Then
                            '金額を出力する
                            bolSyuturyokuF = True
                        Else
                            bolSyuturyokuF = False
                        End If
                    End If
                End If
            Else
                ' Frame 2 repeats the frame 1 path, using 印刷定数_枠２積算() and rec_2.
                Dim pos As Integer = 印刷定数_枠２積算()
                If pos = 0 Then

                Else
                    If Not 支給品費の判定(rec_2, pos) Then
                        bolSyuturyokuF = False
                    Else
                        Dim stryousiki As String = M900から値の取り出し(rec_2, "経費明細", "")

                        If メモ行出力判定(rec_2, "") Or stryousiki = "自動計上" Then
                            '金額を出力する
                            bolSyuturyokuF = True
                        Else
                            bolSyuturyokuF = False
                        End If
                    End If
                End If
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 明細数量の出力条件　-> 枠１（内訳以外）＆枠２（内訳以外）　値比較
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="bolSyuturyokuF"></param>
    ''' <returns></returns>
    Public Function 出力条件_標準_明細数量_枠1_枠2_値比較(ByVal rec As Row_U000_U040,
                                ByVal rec_2 As Row_U000_U040,
                                ByRef bolSyuturyokuF As Boolean,
                                ByVal 枠1と枠2が異なる時のみ出力する As Boolean,
                                ByVal recTemplateProperty As TemplateProperty) As Boolean


        Try
            ' The value comparison applies only while printing frame 2 and only when the flag is
            ' set. Equal quantities suppress and return at once. If either quantity is missing,
            ' the comparison is skipped and the frame rules below decide.
            If 印刷変数_枠() = 2 Then
                If 枠1と枠2が異なる時のみ出力する Then
                    If rec.U040_C010_数量.HasValue AndAlso rec_2.U040_C010_数量.HasValue Then
                        If rec.U040_C010_数量.Value = rec_2.U040_C010_数量.Value Then
                            bolSyuturyokuF = False
                            Return True
                        End If
                    End If
                End If
            End If
            ' 印刷変数_枠() is read again here. A value of 1 uses rec, and every other value falls to
            ' the rec_2 branch.
            If 印刷変数_枠() = 1 Then
                Dim stryousiki As String = M900から値の取り出し(rec, "経費明細", "")

                If rec.U040_C010_数量.HasValue Then

                    ' With OrElse, a "W" 区分 prints only when its 経費明細 value is "自動計上". Unlike the
                    ' plain quantity rule, 区分 "A" is not excluded here.
                    If rec.U040_A006_区分 <> "W" OrElse stryousiki = "自動計上" Then
                        ' A zero quantity is hidden only when the unit is also blank or
                        ' whitespace. For example, 0 with "m" prints, while 0 with "" or " " does
                        ' not. A missing quantity never prints.
                        If rec.U040_C010_数量.Value = 0 AndAlso String.IsNullOrWhiteSpace(rec.U040_A014_単位) Then
                            bolSyuturyokuF = False
                        Else
                            bolSyuturyokuF = True
                        End If

                    Else
                        bolSyuturyokuF = False
                    End If
                Else
                    bolSyuturyokuF = False
                End If
            Else
                ' Frame 2 applies the same presence, 区分 and zero-with-blank-unit rules to rec_2.
                Dim stryousiki As String = M900から値の取り出し(rec_2, "経費明細", "")

                If rec_2.U040_C010_数量.HasValue Then
                    If rec_2.U040_A006_区分 <> "W" OrElse stryousiki = "自動計上" Then
                        If rec_2.U040_C010_数量.Value = 0 AndAlso String.IsNullOrWhiteSpace(rec_2.U040_A014_単位) Then
                            bolSyuturyokuF = False
                        Else
                            bolSyuturyokuF = True
                        End If

                    Else
                        bolSyuturyokuF = False
                    End If
                Else
                    bolSyuturyokuF = False
                End If
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 明細数量の出力条件　-> 枠１（内訳以外）＆枠２（内訳以外）　同値比較出力条件判定
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="bolSyuturyokuF"></param>
    ''' <returns></returns>
    Public Function 出力条件_標準_明細数量_枠1_枠2_同値出力判定(ByVal rec As Row_U000_U040,
                                ByVal rec_2 As Row_U000_U040,
                                ByRef bolSyuturyokuF As Boolean) As Boolean

        Try
            ' Equality is checked whatever the current frame is, and both quantities must be
            ' present and equal to suppress. In every other case, including one side missing, the
            ' decision and the return value come from 出力条件_標準_明細数量_内訳以外_枠1_枠2.
            If rec.U040_C010_数量.HasValue AndAlso rec_2.U040_C010_数量.HasValue Then
                If rec.U040_C010_数量.Value = rec_2.U040_C010_数量.Value Then
                    bolSyuturyokuF = False
                    Return True
                End If
            End If
            Return 出力条件_標準_明細数量_枠1_枠2(rec, rec_2, bolSyuturyokuF)
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 明細金額の出力条件　-> 枠１（内訳以外）＆枠２（内訳以外）　値比較
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="bolSyuturyokuF"></param>
    ''' <returns></returns>
    Public Function 出力条件_標準_明細金額_枠1_枠2_値比較(ByVal rec As Row_U000_U040,
                                ByVal rec_2 As Row_U000_U040,
                                ByRef bolSyuturyokuF As Boolean,
                                ByVal 枠1と枠2が異なる時のみ出力する As Boolean,
                                ByVal recTemplateProperty As TemplateProperty) As Boolean

        Try
            ' This is the same early equality exit as the quantity comparison, applied to
            ' U040_C012_金額 in frame 2.
            If 印刷変数_枠() = 2 Then
                If 枠1と枠2が異なる時のみ出力する Then
                    If rec.U040_C012_金額.HasValue AndAlso rec_2.U040_C012_金額.HasValue Then
                        If rec.U040_C012_金額.Value = rec_2.U040_C012_金額.Value Then
                            bolSyuturyokuF = False
                            Return True
                        End If
                    End If
                End If
            End If
            If 印刷変数_枠() = 1 Then
                ' In frame 1 a "W" 区分 suppresses the amount before the position is fetched.
                If rec.U040_A006_区分 = "W" Then
                    bolSyuturyokuF = False
                    Return True
                End If
                ' A zero position suppresses here and returns. In 出力条件_標準_明細金額_枠1_枠2, by contrast,
                ' a zero position leaves the flag as the caller passed it.
                Dim pos As Integer = 印刷定数_枠１積算()
                If pos = 0 Then
                    bolSyuturyokuF = False
                    Return True
                End If
                If Not 支給品費の判定(rec, pos) Then
                    bolSyuturyokuF = False
                Else
                    Dim stryousiki As String = M900から値の取り出し(rec, "経費明細", "")

                    If rec.U040_A006_区分 <> "W" Or stryousiki = "自動計上" Then
                        '金額を出力する
                        bolSyuturyokuF = True
                    Else
                        bolSyuturyokuF = False
                    End If
                End If
            End If
            ' This is a separate If rather than an Else. A frame value other than 1 or 2 runs
            ' neither block, and the method returns True with bolSyuturyokuF unchanged.
            If 印刷変数_枠() = 2 Then
                If rec_2.U040_A006_区分 = "W" Then
                    bolSyuturyokuF = False
                    Return True
                End If
                Dim pos As Integer = 印刷定数_枠２積算()
                If pos = 0 Then
                    bolSyuturyokuF = False
                    Return True
                End If
                ' In frame 2 a False answer from 支給品費の判定 suppresses and returns at once, so 経費明細
                ' is not read for that record.
                If Not 支給品費の判定(rec_2, pos) Then
                    bolSyuturyokuF = False
                    Return True
                End If

                Dim stryousiki As String = M900から値の取り出し(rec_2, "経費明細", "")

                If rec_2.U040_A006_区分 <> "W" Or stryousiki = "自動計上" Then
                    '金額を出力する
                    bolSyuturyokuF = True
                Else
                    bolSyuturyokuF = False
                End If

            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 明細金額の出力条件　-> 枠１（内訳以外）＆枠２（内訳以外）　同値比較出力判定
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="bolSyuturyokuF"></param>
    ''' <returns></returns>
    Public Function 出力条件_標準_明細金額_枠1_枠2_同値出力判定(ByVal rec As Row_U000_U040,
                                ByVal rec_2 As Row_U000_U040,
                                ByRef bolSyuturyokuF As Boolean) As Boolean

        Try
            ' Both amounts must be present and equal to suppress, whatever the current frame.
            ' Otherwise the flag and the True/False return both come from 出力条件_標準_明細金額_枠1_枠2.
            If rec.U040_C012_金額.HasValue AndAlso rec_2.U040_C012_金額.HasValue Then
                If rec.U040_C012_金額.Value = rec_2.U040_C012_金額.Value Then
                    bolSyuturyokuF = False
                    Return True
                End If
            End If
            Return 出力条件_標準_明細金額_枠1_枠2(rec, rec_2, bolSyuturyokuF)
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 施工パッケージの出力条件　-> 枠１（内訳以外）＆枠２（内訳以外）
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="bolSyuturyokuF"></param>
    ''' <returns></returns>
    Public Function 出力条件_標準_施工パッケージ_同値出力判定(ByVal rec As Row_U000_U040,
                                 ByVal rec_2 As Row_U000_U040,
                                 ByRef bolSyuturyokuF As Boolean, ByVal M900キー名 As String) As Boolean
        Try
            ' Both records are looked up under the caller's key, with "" as the third argument,
            ' and the two results are compared as text. Equal values suppress and any difference
            ' prints.
            Dim S1 As String = M900から値の取り出し(rec, M900キー名, "")
            Dim S2 As String = M900から値の取り出し(rec_2, M900キー名, "")
            If S1 = S2 Then
                bolSyuturyokuF = False
            Else
                bolSyuturyokuF = True
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' '明細数量の出力条件　-> 枠１（内訳以外）＆枠２（内訳以外）
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="bolSyuturyokuF"></param>
    ''' <returns></returns>
    Public Function 出力条件_標準_明細数量_官庁金抜_枠1_枠2(ByVal rec As Row_U000_U040,
                                ByVal rec_2 As Row_U000_U040,
                                ByRef bolSyuturyokuF As Boolean) As Boolean
        Try
            Dim 対象レコード As Row_U000_U040
            ' Frame 1 selects rec and any other frame value selects rec_2. The rest of the method
            ' reads only 対象レコード.
            If 印刷変数_枠() = 1 Then
                対象レコード = rec
            Else
                対象レコード = rec_2
            End If


            ' This method only ever sets bolSyuturyokuF to True, so when nothing matches the
            ' caller's value stands. For 区分 "D" or "E", printing needs 集計区分 0 or 4, a non-zero
            ' 燃料区分, or a trimmed unit of "式". For example, 区分 "D" with 集計区分 2, 燃料区分 0 and unit "式"
            ' prints.
            If 対象レコード.U040_A006_区分 = "D" Or 対象レコード.U040_A006_区分 = "E" Then
                If (対象レコード.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = 0 _
                    OrElse 対象レコード.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価 = 4) _
                    OrElse
                   (対象レコード.U040_I027_燃料区分_計算式区分 <> 0 _
                    OrElse Trim(対象レコード.U040_A014_単位) = "式") Then
                    bolSyuturyokuF = True
                End If

            Else
                ' Every 区分 other than "D", "E", "W", "J" and "H" prints, including an empty 区分.
                If 対象レコード.U040_A006_区分 <> "W" And 対象レコード.U040_A006_区分 <> "J" And 対象レコード.U040_A006_区分 <> "H" Then
                    bolSyuturyokuF = True
                End If

            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' '単位式の時のみ出力判定
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="bolSyuturyokuF"></param>
    ''' <returns></returns>
    Public Function 出力条件_標準_単位式の時のみ出力(ByVal rec As Row_U000_U040,
                                ByVal rec_2 As Row_U000_U040,
                                ByRef bolSyuturyokuF As Boolean) As Boolean
        Try
            Dim 対象レコード As New Row_U000_U040
            If 印刷変数_枠() = 1 Then
                対象レコード = rec
            Else
                対象レコード = rec_2
            End If
            ' Visual Basic's Trim returns "" for Nothing, so a missing unit counts as not "式" and
            ' suppresses. Spaces around "式" are ignored.
            If Trim(対象レコード.U040_A014_単位) = "式" Then
                bolSyuturyokuF = True
            Else
                bolSyuturyokuF = False
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 「科目」「中科目」「細目」以外は出力しない
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <returns></returns>
    Public Function 出力条件_標準_明細種類_科目_中科目_細目のみ出力(ByVal rec As Row_U000_U040,
                                 ByVal rec_2 As Row_U000_U040, ByVal RecTemplateKomokuProperty As TemplateKomokuProperty, ByVal strRecValue As String,
                                 ByRef bolSyuturyokuF As Boolean) As Boolean
        Try
            Dim 対象レコード As New Row_U000_U040

            If 印刷変数_枠() = 1 Then
                対象レコード = rec
            Else
                対象レコード = rec_2
            End If
            ' The template formula and the fixed name are both converted to full-width and lower
            ' case before the name is removed, so half-width and full-width spellings match. If
            ' the remaining text is numeric, it becomes the level index.
            Dim strTourokuKeisiki As String = LCase(StrConv(RecTemplateKomokuProperty.項目計算式, VbStrConv.Wide))
            Dim strTourokuKeisiki2 As String = LCase(StrConv("標準_レベル名称", VbStrConv.Wide))
            Dim strレベル名称階層の深さw As Integer = 0
            If IsNumeric(Replace(strTourokuKeisiki, strTourokuKeisiki2, "")) Then
                strレベル名称階層の深さw = CInt(Replace(strTourokuKeisiki, strTourokuKeisiki2, ""))
            Else
                ' Without a numeric remainder, the index is the "階層の深さ" parameter from strRecValue
                ' minus one, so a depth of 3 gives index 2. A non-numeric depth makes CInt throw,
                ' and the catch returns False.
                strレベル名称階層の深さw = CInt(skdata.PrmGet(strRecValue, "階層の深さ")) - 1
            End If

            Dim strMeisaiShurui As String = ""

            Dim meisainm As String = skdata.PrmGet(strRecValue, "明細種類")

            ' The index is zero-based into the segments split on "[明細種類]", so index 2 needs at
            ' least three segments. The chosen segment is split on "[:]", and its first piece
            ' becomes the type only when there are two or more pieces. Otherwise the type stays ""
            ' and printing is suppressed.
            If Split(meisainm, "[明細種類]").Count > strレベル名称階層の深さw Then
                meisainm = Split(meisainm, "[明細種類]")(strレベル名称階層の深さw)
                Dim kana As String() = Split(meisainm, "[:]")
                If kana.Count >= 2 Then
                    strMeisaiShurui = kana(0)
                End If
            End If
            ' Only the exact names "科目", "中科目" and "細目" print.
            If strMeisaiShurui = "科目" OrElse strMeisaiShurui = "中科目" OrElse strMeisaiShurui = "細目" Then
                bolSyuturyokuF = True
            Else
                bolSyuturyokuF = False
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' '表末合計の出力条件　-> 枠１（内訳以外）＆枠２（内訳以外）　
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="bolSyuturyokuF"></param>
    ''' <returns></returns>
    Public Function 出力条件_標準_表末合計_枠1_枠2(ByVal rec As Row_U000_U040,
                                  ByVal rec_2 As Row_U000_U040,
                                  ByRef bolSyuturyokuF As Boolean) As Boolean

        Try

            If 印刷変数_枠() = 1 Then

                Dim pos As Integer = 印刷定数_枠１積算()
                ' A zero position leaves bolSyuturyokuF as the caller passed it. The method
                ' returns True in both frame branches.
                If pos <> 0 Then
                    ' In Visual Basic, And binds tighter than Or. This reads as (rec's 区分 not "W"
                    ' and not "") Or (rec's 区分 empty and rec_2's 区分 not "W"). For example, an
                    ' empty 区分 on rec with "D" on rec_2 meets the second part.
                    If rec.U040_A006_区分 <> "W" And rec.U040_A006_区分 <> "" _
                                                 Or
                       rec.U040_A006_区分 = "" And rec_2.U040_A006_区分 <> "W" _
                        Then
                        bolSyuturyokuF = True
                    Else
                        bolSyuturyokuF = False
                    End If

                    bolSyuturyokuF = False
                End If
                Return True
            Else

                Dim pos As Integer = 印刷定数_枠２積算()
                If pos <> 0 Then
                    ' In frame 2 the condition needs rec_2's 区分 not to be "W" and rec's 区分 not to
                    ' be empty.
                    If rec_2.U040_A006_区分 <> "W" And rec.U040_A006_区分 <> "" Then
                        bolSyuturyokuF = True
                    Else
                        bolSyuturyokuF = False
                    End If
                    bolSyuturyokuF = False
                End If
                Return True
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' '表末合計の出力条件　-> 枠１（内訳以外）＆枠２（内訳以外）　値比較
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="bolSyuturyokuF"></param>
    ''' <returns></returns>
    Public Function 出力条件_標準_表末合計_枠1_枠2_値比較(ByVal rec As Row_U000_U040,
                                ByVal rec_2 As Row_U000_U040,
                                ByRef bolSyuturyokuF As Boolean,
                                ByVal 枠1と枠2が異なる時のみ出力する As Boolean) As Boolean
        Try
            ' This gate compares the current frame with 印刷定数_基準枠() instead of testing for frame 2,
            ' unlike the detail comparisons. The equality exit needs both U040_C014 values present
            ' and equal.
            If 印刷定数_基準枠() <> 印刷変数_枠() Then
                If 枠1と枠2が異なる時のみ出力する Then
                    If rec.U040_C014_表題合計_経費明細_最低制限価格_調整金額.HasValue AndAlso
                        rec_2.U040_C014_表題合計_経費明細_最低制限価格_調整金額.HasValue Then
                        If rec.U040_C014_表題合計_経費明細_最低制限価格_調整金額.Value =
                            rec_2.U040_C014_表題合計_経費明細_最低制限価格_調整金額.Value Then
                            bolSyuturyokuF = False
                            Return True
                        End If
                    End If
                End If
            End If

            ' Frame 1 reads its position from 印刷定数_枠１積算(). Any other frame value uses 印刷定数_枠２積算()
            ' and the frame 2 rule.
            If 印刷変数_枠() = 1 Then
                Dim pos As Integer = 印刷定数_枠１積算()
                If pos <> 0 Then
                    ' AndAlso binds tighter than OrElse, which gives the same grouping as the
                    ' non-comparing 表末合計 check.
                    If rec.U040_A006_区分 <> "W" AndAlso rec.U040_A006_区分 <> "" _
                                                 OrElse
                       rec.U040_A006_区分 = "" AndAlso rec_2.U040_A006_区分 <> "W" _
                        Then
                        bolSyuturyokuF = True
                    Else
                        bolSyuturyokuF = False
                    End If

                    bolSyuturyokuF = False
                Else
                    ' Here a zero position suppresses explicitly, whereas the non-comparing
                    ' version leaves the flag untouched.
                    bolSyuturyokuF = False
                End If
            Else
                Dim pos As Integer = 印刷定数_枠２積算()
                If pos <> 0 Then
                    If rec_2.U040_A006_区分 <> "W" AndAlso rec.U040_A006_区分 <> "" Then
                        bolSyuturyokuF = True
                    Else
                        bolSyuturyokuF = False
                    End If
                    bolSyuturyokuF = False
                Else
                    bolSyuturyokuF = False
                End If
            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The 表末合計金額 and 表末単位当り金額 values are produced as text by the two 項目計算 methods and then
    ''' compared. strhyomatutani_tanka_wk receives the total amount and strhyomatukin_wk the
    ''' per-unit amount.
    ''' </summary>
    Public Function 出力条件_標準_表末合計金額と表末単位当り金額が同じ時出力しない(ByVal lstHyomatuProperty As List(Of HyomatuProperty), ByVal rec As Row_U000_U040,
                                ByVal rec_2 As Row_U000_U040,
                                ByVal RecTemplateKomokuProperty As TemplateKomokuProperty,
                                ByRef bolSyuturyokuF As Boolean) As Boolean
        Try
            Dim strhyomatutani_tanka_wk As String = ""
            項目計算_標準_表末合計金額_枠1_枠2(lstHyomatuProperty, strhyomatutani_tanka_wk, rec, rec_2, False, RecTemplateKomokuProperty)
            Dim strhyomatukin_wk As String = ""
            項目計算_標準_表末単位当り金額_枠1_枠2(lstHyomatuProperty, strhyomatukin_wk, rec, rec_2, False, RecTemplateKomokuProperty)

            ' The comparison is textual, so two empty strings count as equal and suppress
            ' printing. Any textual difference lets the value print.
            If strhyomatutani_tanka_wk = strhyomatukin_wk Then
                bolSyuturyokuF = False
            Else
                bolSyuturyokuF = True
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

End Class
