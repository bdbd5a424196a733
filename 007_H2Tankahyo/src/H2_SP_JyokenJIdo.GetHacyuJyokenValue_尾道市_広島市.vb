' Turns the condition lines of a PDF-derived condition string into order-condition values, with
' one function per issuer; the lines are joined by "[改行]" and the first line is treated as the
' title. Each function looks the title up with ViewModel_Kensaku.get発注書_条件リスト, then applies its
' issuer's rewrites: text substitutions, dropping lines, or re-looking up the next line. It then
' hands the lookup result, title and unit string to GetHacyuJyokenValue_sub and returns that
' result. strPDF条件 is ByRef, so the trimmed or reordered line list goes back to the caller, and
' the 神奈川県 variant also rewrites the shared H2_SP_Yobidashi.gstrPDF条件_Work. Each function catches
' every exception, writes the message to the event log and the file log, and returns "".
Option Strict Off

Imports System.Data.SqlClient
Imports System.Windows
Imports H2Classes
Imports H2Classes.ViewModel

Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.SkStringMath

Partial Public Class H2_SP_JyokenJIdo

    ' WorkData

    Private Function GetHacyuJyokenValue_尾道市(
                                ByVal str発注者_条件 As String,
                                ByVal strTankahyoMei As String,
                                ByRef strPDF条件 As String,
                                ByVal strM900_表題 As String,
                                ByVal lstCombo As List(Of ListClass),
                                ByVal intCurrentGyo As Integer,
                                ByVal intGyo_JyokenOld_自動積上 As Integer,
                                ByVal SentakuJyokenTitle As String,
                                ByRef lstJeokenMeisai As List(Of Jyoken_Meisai),
                                ByVal dic設定 As Dictionary(Of String, Object)) As String

        ' Any exception is logged and turned into "". An empty strPDF条件 splits into one empty
        ' line, so the Substring(0, 1) below throws and the function ends through this handler.
        Try
            ' One lookup helper per call; it serves both the first lookup and every re-lookup
            ' after lines are dropped.
            Dim mainC As New ViewModel_Kensaku

            Dim strTitle As String

            ' Only the first line is looked up; later lines are reached only when earlier ones are
            ' removed or skipped.
            strTitle = Split(strPDF条件, "[改行]")(0)

            If strTitle.Trim.Substring(0, 1) = "[" Then
                ' ※[]を含むものはfrom→to選択の為、条件選択ではないもの

                If strPDF条件.Contains("[Y]") Then
                    ' Every line that starts with "[Y]" and mentions 労務割増をしない is removed, and the
                    ' rest are rejoined in order. For example, "[A]x[改行][Y]労務割増をしない" becomes
                    ' "[A]x".
                    Dim ss労務割増しないDef = Split(strPDF条件, "[改行]")
                    Dim st0New = ""
                    For Each st0 In ss労務割増しないDef
                        ' Lines of three characters or fewer after trimming are kept as they are,
                        ' which also keeps the three-character Substring from running on them.
                        If st0.Trim.Length <= 3 OrElse Not st0.Substring(0, 3) = "[Y]" OrElse Not st0.Contains("労務割増をしない") Then
                            ' A separator is added only once something non-blank has been
                            ' collected, so no leading "[改行]" is produced.
                            If Not String.IsNullOrWhiteSpace(st0New) Then
                                st0New &= "[改行]"
                            End If
                            st0New &= st0
                        End If
                    Next
                    strPDF条件 = st0New
                End If

                ' The title is read again because the old first line may have just been removed.
                strTitle = Split(strPDF条件, "[改行]")(0)
                Dim str単位Jyoken As String = ""
                ' The unit variable passed here is the one forwarded to GetHacyuJyokenValue_sub.
                Dim strHacyuJyoken As String = mainC.get発注書_条件リスト(str発注者_条件, strTitle, SentakuJyokenTitle, "", H2_SP_Yobidashi.gdic設定, str単位Jyoken)

                ' The width is normalised before testing, so half-width and full-width spellings
                ' of the concrete heading both match.
                If StrConv(SentakuJyokenTitle, VbStrConv.Wide).Contains("コンクリート規格") Then
                    ' The value is compared in full-width upper case, so "w/c60%" and "W/C60%"
                    ' both match. After removal the value stays full-width: "W/C60%" becomes
                    ' "Ｗ／Ｃ６０％", loses "Ｗ／Ｃ６０", and then loses every "％".
                    If StrConv(StrConv(strHacyuJyoken, VbStrConv.Wide), VbStrConv.Uppercase).Contains("Ｗ／Ｃ６０") Then
                        strHacyuJyoken = skData.skReplace(StrConv(StrConv(strHacyuJyoken, VbStrConv.Wide), VbStrConv.Uppercase), "Ｗ／Ｃ６０", "")
                        strHacyuJyoken = skData.skReplace(strHacyuJyoken, "％", "")
                    End If
                End If

                ' The Count check guards lstCombo(0). When the first combo entry uses the longer
                ' wording, the lookup text is renamed to match it, unless it already says 1層当り in
                ' either digit width.
                If lstCombo.Count > 0 AndAlso lstCombo(0).Disp.Contains("1層当り平均仕上り厚") Then
                    If strHacyuJyoken.Contains("平均仕上厚") AndAlso Not strHacyuJyoken.Contains("１層当り") AndAlso Not strHacyuJyoken.Contains("1層当り") Then
                        strHacyuJyoken = skData.skReplace(strHacyuJyoken, "平均仕上厚", "1層当り平均仕上り厚")
                    End If
                End If

                ' A finished ("完了") or empty list with no lookup value is a normal end and gives
                ' "" without a message.
                If String.IsNullOrWhiteSpace(strPDF条件) OrElse strPDF条件.Trim = "完了" Then
                    If String.IsNullOrWhiteSpace(strHacyuJyoken) Then
                        Return ""
                    End If
                End If

                ' Any other empty lookup is reported to the user before returning "".
                If String.IsNullOrWhiteSpace(strHacyuJyoken) Then
                    MessageBox.Show("4条件選択値が抽出できません")
                    Return ""
                End If

                Return GetHacyuJyokenValue_sub(str発注者_条件, strTankahyoMei, strPDF条件, strM900_表題,
                                               lstCombo, intCurrentGyo, intGyo_JyokenOld_自動積上, SentakuJyokenTitle,
                                               strHacyuJyoken, lstJeokenMeisai, str単位Jyoken, dic設定, strTitle)
            Else
                ' This is the branch for a title that does not start with "[". It tries lines one
                ' after another until GetHacyuJyokenValue_sub accepts one.
                Dim str単位_Jyoken_New As String = ""
                Dim str発注条件 As String = mainC.get発注書_条件リスト(str発注者_条件, strTitle, SentakuJyokenTitle, "", H2_SP_Yobidashi.gdic設定, str単位_Jyoken_New)
                ' When both the list and the lookup are empty, the function returns quietly; an
                ' empty lookup alone is shown as an error.
                If String.IsNullOrWhiteSpace(strPDF条件) AndAlso String.IsNullOrWhiteSpace(str発注条件) Then
                    Return ""
                ElseIf String.IsNullOrWhiteSpace(str発注条件) Then
                    MessageBox.Show("5条件選択値が抽出できません")
                    Return ""
                End If

                Dim str発注条件New As String = ""
                ' The original lines are captured once, so on pass n strPDF条件 holds lines n onward
                ' of this split.
                Dim ss1 = Split(strPDF条件, "[改行]")
                Dim strTitleNew = ""
                For n = 0 To ss1.Count - 1

                    ' The same ByRef strPDF条件 is passed on; the value it holds after the call
                    ' decides the branch below.
                    str発注条件New = GetHacyuJyokenValue_sub(str発注者_条件, strTankahyoMei, strPDF条件, strM900_表題,
                                                 lstCombo, intCurrentGyo, intGyo_JyokenOld_自動積上, SentakuJyokenTitle,
                                                 str発注条件, lstJeokenMeisai, str単位_Jyoken_New, dic設定, strTitle)
                    ' The "異常" marker means this line was rejected. The line is set aside in
                    ' strTitleNew and strPDF条件 is rebuilt from the following lines. For example,
                    ' with "A[改行]B[改行]C" and A rejected, strTitleNew becomes "A", strPDF条件 becomes
                    ' "B[改行]C", and B is looked up next.
                    If strPDF条件 = "異常" Then
                        strPDF条件 = ""
                        If Not String.IsNullOrWhiteSpace(strTitleNew) Then
                            strTitleNew = strTitleNew & "[改行]"
                        End If
                        strTitleNew = strTitleNew & ss1(n)
                        For z = n + 1 To ss1.Count - 1
                            If Not String.IsNullOrWhiteSpace(strPDF条件) Then
                                strPDF条件 = strPDF条件 & "[改行]"
                            End If
                            strPDF条件 = strPDF条件 & ss1(z)
                        Next
                        ' When no lines remain, strPDF条件 is "" and the new title is "".
                        strTitle = Split(strPDF条件, "[改行]")(0)
                        str発注条件 = mainC.get発注書_条件リスト(str発注者_条件, strTitle, SentakuJyokenTitle, "", H2_SP_Yobidashi.gdic設定, str単位_Jyoken_New)
                    Else
                        ' Lines that were set aside are put back in front of whatever strPDF条件
                        ' holds after the accepted call, so the caller still sees them. In the
                        ' example above this gives "A[改行]" followed by that value.
                        If Not String.IsNullOrWhiteSpace(strTitleNew) Then
                            strPDF条件 = strTitleNew & "[改行]" & strPDF条件
                        End If

                        Return str発注条件New
                    End If
                Next

                ' This is reached only when every line was rejected.
                Return ""
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""

        End Try

    End Function

    ''' <summary>
    ''' Same flow as the plain lookup path, with one difference for concrete titles.
    ''' </summary>
    Private Function GetHacyuJyokenValue_庄原市(
                                        ByVal str発注者_条件 As String,
                                        ByVal strTankahyoMei As String,
                                        ByRef strPDF条件 As String,
                                        ByVal strM900_表題 As String,
                                        ByVal lstCombo As List(Of ListClass),
                                        ByVal intCurrentGyo As Integer,
                                        ByVal intGyo_JyokenOld_自動積上 As Integer,
                                        ByVal SentakuJyokenTitle As String,
                                        ByRef lstJeokenMeisai As List(Of Jyoken_Meisai),
                                        ByVal dic設定 As Dictionary(Of String, Object)) As String
        Try
            Dim mainC As New ViewModel_Kensaku

            Dim strTitle As String
            Dim strHacyuJyoken As String
            Dim str単位Jyoken As String = ""
            strTitle = Split(strPDF条件, "[改行]")(0)

            strHacyuJyoken = ""
            str単位Jyoken = ""
            ' A literal "" is passed as the unit argument, so str単位Jyoken stays "" and
            ' GetHacyuJyokenValue_sub always gets an empty unit here.
            strHacyuJyoken = mainC.get発注書_条件リスト(str発注者_条件, strTitle, SentakuJyokenTitle, "", H2_SP_Yobidashi.gdic設定, "")
            If StrConv(SentakuJyokenTitle, VbStrConv.Wide).Contains("コンクリート規格") Then
                ' Unlike the 尾道市 variant, this matches only the exact half-width text "W/C60%". No
                ' width or case is changed, and the percent sign goes with it.
                If strHacyuJyoken.Contains("W/C60%") Then
                    strHacyuJyoken = skData.skReplace(strHacyuJyoken, "W/C60%", "")
                End If
            End If

            ' Quiet "" for a finished or empty list with no lookup value; a message for any other
            ' empty lookup.
            If String.IsNullOrWhiteSpace(strPDF条件) OrElse strPDF条件.Trim = "完了" Then
                If String.IsNullOrWhiteSpace(strHacyuJyoken) Then
                    Return ""
                End If
            End If

            If String.IsNullOrWhiteSpace(strHacyuJyoken) Then
                MessageBox.Show("6条件選択値が抽出できません")
                Return ""
            End If
            Return GetHacyuJyokenValue_sub(str発注者_条件, strTankahyoMei, strPDF条件, strM900_表題,
                                           lstCombo, intCurrentGyo, intGyo_JyokenOld_自動積上, SentakuJyokenTitle,
                                           strHacyuJyoken, lstJeokenMeisai, str単位Jyoken, dic設定, strTitle)
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""

        End Try

    End Function

    ''' <summary>
    ''' The plainest variant: look up the title, check for emptiness, and delegate.
    ''' </summary>
    Private Function GetHacyuJyokenValue_岡山市(
                                        ByVal str発注者_条件 As String,
                                        ByVal strTankahyoMei As String,
                                        ByRef strPDF条件 As String,
                                        ByVal strM900_表題 As String,
                                        ByVal lstCombo As List(Of ListClass),
                                        ByVal intCurrentGyo As Integer,
                                        ByVal intGyo_JyokenOld_自動積上 As Integer,
                                        ByVal SentakuJyokenTitle As String,
                                        ByRef lstJeokenMeisai As List(Of Jyoken_Meisai),
                                        ByVal dic設定 As Dictionary(Of String, Object)) As String
        Try
            Dim mainC As New ViewModel_Kensaku

            Dim strTitle As String
            Dim strHacyuJyoken As String
            Dim str単位Jyoken As String = ""
            strTitle = Split(strPDF条件, "[改行]")(0)
            strHacyuJyoken = ""
            str単位Jyoken = ""
            ' The unit variable filled here is the one forwarded to GetHacyuJyokenValue_sub.
            strHacyuJyoken = mainC.get発注書_条件リスト(str発注者_条件, strTitle, SentakuJyokenTitle, "", H2_SP_Yobidashi.gdic設定, str単位Jyoken)
            If String.IsNullOrWhiteSpace(strPDF条件) OrElse strPDF条件.Trim = "完了" Then
                If String.IsNullOrWhiteSpace(strHacyuJyoken) Then
                    Return ""
                End If
            End If

            If String.IsNullOrWhiteSpace(strHacyuJyoken) Then
                MessageBox.Show("8条件選択値が抽出できません")
                Return ""
            End If

            Return GetHacyuJyokenValue_sub(str発注者_条件, strTankahyoMei, strPDF条件, strM900_表題,
                                           lstCombo, intCurrentGyo, intGyo_JyokenOld_自動積上, SentakuJyokenTitle,
                                           strHacyuJyoken, lstJeokenMeisai, str単位Jyoken, dic設定, strTitle)
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""

        End Try

    End Function

    ''' <summary>
    ''' intGyo_Jyoken is accepted but not read in this body.
    ''' </summary>
    Private Function GetHacyuJyokenValue_広島市(
                                        ByVal str発注者_条件 As String,
                                        ByVal strTankahyoMei As String,
                                        ByRef strPDF条件 As String,
                                        ByVal strM900_表題 As String,
                                        ByVal lstCombo As List(Of ListClass),
                                        ByVal intCurrentGyo As Integer,
                                        ByVal intGyo_JyokenOld_自動積上 As Integer,
                                        ByVal SentakuJyokenTitle As String,
                                        ByRef lstJeokenMeisai As List(Of Jyoken_Meisai),
                                        ByVal intGyo_Jyoken As Integer,
                                        ByVal dic設定 As Dictionary(Of String, Object)) As String

        Try

            ' Narrow conversion makes "夜１" match as well as "夜1". Such a list gives "" before any
            ' lookup.
            If Not String.IsNullOrWhiteSpace(strPDF条件) AndAlso
                StrConv(strPDF条件, VbStrConv.Narrow).Contains("夜1") Then
                Return ""
            End If

            Dim mainC As New ViewModel_Kensaku

            Dim strTitle As String

            ' 日付を和暦表示させる
            Dim JPCalender As New System.Globalization.CultureInfo("ja-JP", False)
            ' A 令 or 平 in the 歩掛年月 setting switches parsing to the Japanese era calendar for the
            ' date comparison further down; otherwise Gregorian is used.
            If H2_SP_Yobidashi.gdic設定("歩掛年月").ToString.Contains("令") OrElse H2_SP_Yobidashi.gdic設定("歩掛年月").ToString.Contains("平") Then
                JPCalender.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar
            Else
                JPCalender.DateTimeFormat.Calendar = New System.Globalization.GregorianCalendar
            End If

            ' A usable title must contain "[イコール]". With "完了" or a blank title the function
            ' returns "" without a message.
            strTitle = Split(strPDF条件, "[改行]")(0)
            Dim ss1 = Split(strTitle, "[イコール]")
            If ss1.Count < 2 Then
                If Not strTitle = "完了" AndAlso Not String.IsNullOrWhiteSpace(strTitle) Then
                    MessageBox.Show("9条件選択値が抽出できません")
                End If
                Return ""
            End If

            ' Comparison is done in full width so the surcharge keywords match whatever width the
            ' selection title uses.
            Dim strSentakuTemp As String = StrConv(SentakuJyokenTitle, VbStrConv.Wide)

            ' When the selection asks about a surcharge that the current line does not describe, a
            ' fixed answer is returned with no lookup and no call to GetHacyuJyokenValue_sub. For
            ' the night surcharge the answer follows the 夜間割増引継 setting.
            If strSentakuTemp.Contains("夜間割増") AndAlso
                Not strTitle.Contains("夜間割増") Then
                If H2_SP_Yobidashi.gdic設定("夜間割増引継").trim = "あり" Then
                    Return "あり"
                Else
                    Return "なし"
                End If
            ElseIf strSentakuTemp.Contains("小型車割増") AndAlso
                Not strTitle.Contains("小型車割増") Then
                Return "なし"
            End If

            '[イコール]の前を選択条件で取得
            Dim str単位_Jyoken_New As String = ""
            ' The unit variable filled here is forwarded at the end and reused by every re-lookup
            ' below.
            Dim str発注条件 As String = mainC.get発注書_条件リスト(str発注者_条件, strTitle, SentakuJyokenTitle, "", H2_SP_Yobidashi.gdic設定, str単位_Jyoken_New)
            ' Backhoe specification values are passed through 名称_カッコ内文字削除 before any comparison.
            If StrConv(SentakuJyokenTitle, VbStrConv.Wide).Contains("バックホウ") AndAlso SentakuJyokenTitle.Contains("規格") Then
                str発注条件 = mainC.名称_カッコ内文字削除(str発注条件, "")
            End If

            ' Both space widths are removed, then the value is widened and upper-cased. For
            ' example, "1層当り平均仕上り厚 Nmm" becomes "１層当り平均仕上り厚ＮＭＭ" and matches the test below.
            Dim workStr As String = skData.skReplace(str発注条件, "　", "")
            workStr = skData.skReplace(workStr, " ", "")
            workStr = StrConv(workStr, VbStrConv.Wide)
            workStr = StrConv(workStr, VbStrConv.Uppercase)
            If workStr = "１層当り平均仕上り厚ＮＭＭ" Then
                ' The unfilled thickness entry is skipped by dropping the first line and looking
                ' up the next one. With only one line, nothing changes.
                If Split(strPDF条件, "[改行]").Count > 1 Then
                    Dim strTemp As String = ""
                    For n = 1 To Split(strPDF条件, "[改行]").Count - 1
                        If Not String.IsNullOrWhiteSpace(strTemp) Then
                            strTemp &= "[改行]"
                        End If
                        strTemp &= Split(strPDF条件, "[改行]")(n)
                    Next
                    strPDF条件 = strTemp
                    strTitle = Split(strPDF条件, "[改行]")(0)
                    str発注条件 = mainC.get発注書_条件リスト(str発注者_条件, strTitle, SentakuJyokenTitle, "", H2_SP_Yobidashi.gdic設定, str単位_Jyoken_New)
                End If
            End If

            ' Codes are compared from index 3, so their first three characters are ignored. A code
            ' shorter than three characters throws here and ends up in the handler.
            If IsDate(H2_SP_Yobidashi.gdic設定("歩掛年月")) AndAlso H2_SP_Yobidashi.gstr単価表コード.Substring(3) = "B3K00010-410660-00".Substring(3) Then
                ' Both sides are widened, so half-width and full-width forms of the asphalt name
                ' match.
                If StrConv(str発注条件, VbStrConv.Wide).Contains(StrConv("開粒度ｱｽｺﾝ(13㎜)(2.05t/m3)(標準)", VbStrConv.Wide)) Then
                    'ここから
                    If Date.Parse(CStr(H2_SP_Yobidashi.gdic設定("歩掛年月")), JPCalender) < #4/1/2017# Then
                        ' The title line is removed with its trailing separator first, so the rest
                        ' does not start with "[改行]". The second replace removes the title when it
                        ' was the last or only line. Every occurrence is removed, not just the
                        ' first.
                        strPDF条件 = skData.skReplace(strPDF条件, strTitle & "[改行]", "")
                        strPDF条件 = skData.skReplace(strPDF条件, strTitle, "")
                        strTitle = Split(strPDF条件, "[改行]")(0)

                        str発注条件 = mainC.get発注書_条件リスト(str発注者_条件, strTitle, SentakuJyokenTitle, "", H2_SP_Yobidashi.gdic設定, str単位_Jyoken_New)
                    Else
                        ' For settings dated on or after the cutoff, the line is kept and only the
                        ' widened density-and-標準 suffix is removed from the value.
                        str発注条件 = skData.skReplace(str発注条件, StrConv("(2.05t/m3)(標準)", VbStrConv.Wide), "")
                    End If
                    'ここまで
                Else
                    'OK
                End If
            End If

            ' lstJeokenMeisai(1) requires at least two entries; with fewer, the index throws and
            ' the handler returns "".
            If H2_SP_Yobidashi.gstr単価表コード.Substring(3) = "B3K00010-410040-00".Substring(3) AndAlso
            strTitle.StartsWith("J04") AndAlso '(J04_7-19.42  数字の変わる)
                Not String.IsNullOrWhiteSpace(lstJeokenMeisai(1).選択条件) Then
                Dim strTitleNew As String = ""
                ' The For Each works on the split taken once at the start. strTitleNew collects
                ' every line whose trimmed text does not start with J04 or J05, and it replaces
                ' strPDF条件 after the loop. For example, "J04_1[改行]J05_2[改行]K01" becomes "K01".
                For Each suu In Split(strPDF条件, "[改行]")
                    strPDF条件 = skData.skReplace(strPDF条件, strTitle & "[改行]", "")
                    strPDF条件 = skData.skReplace(strPDF条件, strTitle, "")
                    If suu.Trim.StartsWith("J04") OrElse suu.Trim.StartsWith("J05") Then
                    Else
                        If Not String.IsNullOrWhiteSpace(strTitleNew) Then
                            strTitleNew &= "[改行]"
                        End If
                        strTitleNew = strTitleNew & suu
                    End If
                Next
                strPDF条件 = strTitleNew
                strTitle = Split(strPDF条件, "[改行]")(0)

                str発注条件 = mainC.get発注書_条件リスト(str発注者_条件, strTitle, SentakuJyokenTitle, "", H2_SP_Yobidashi.gdic設定, str単位_Jyoken_New)
            End If

            ' For code 422510 with "設置" in the first condition and "(両面R)" in the second, a fixed
            ' 実数入力 value is returned and the lookup is bypassed. The Length check protects the
            ' Substring(3) call.
            If Not String.IsNullOrWhiteSpace(SentakuJyokenTitle) AndAlso SentakuJyokenTitle.Contains("(実数入力") Then
                If H2_SP_Yobidashi.gstr単価表コード.Length > 3 Then
                    If H2_SP_Yobidashi.gstr単価表コード.Substring(3) = "B3K00011-422510-00".Substring(3) Then
                        If lstJeokenMeisai.Count > 1 Then
                            If Not String.IsNullOrWhiteSpace(lstJeokenMeisai(0).選択条件) AndAlso lstJeokenMeisai(0).選択条件 = "設置" Then
                                If Not String.IsNullOrWhiteSpace(lstJeokenMeisai(1).選択条件) AndAlso lstJeokenMeisai(1).選択条件.Contains("(両面R)") Then
                                    Return "実数入力:1.65"
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' Quiet "" for a finished or empty list with no lookup value; a message for any other
            ' empty lookup.
            If String.IsNullOrWhiteSpace(strPDF条件) OrElse strPDF条件.Trim = "完了" Then
                If String.IsNullOrWhiteSpace(str発注条件) Then
                    Return ""
                End If
            End If

            If String.IsNullOrWhiteSpace(str発注条件) Then
                MessageBox.Show("10条件選択値が抽出できません")
                Return ""
            End If

            Return GetHacyuJyokenValue_sub(str発注者_条件, strTankahyoMei, strPDF条件, strM900_表題,
                                           lstCombo, intCurrentGyo, intGyo_JyokenOld_自動積上, SentakuJyokenTitle,
                                           str発注条件, lstJeokenMeisai, str単位_Jyoken_New, dic設定, strTitle)
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""

        End Try

    End Function

    ''' <summary>
    ''' intGyo_Jyoken is accepted but not read in this body.
    ''' </summary>
    Private Function GetHacyuJyokenValue_神奈川県_県土整備局(
                                        ByVal str発注者_条件 As String,
                                        ByVal strTankahyoMei As String,
                                        ByRef strPDF条件 As String,
                                        ByVal strM900_表題 As String,
                                        ByVal lstCombo As List(Of ListClass),
                                        ByVal intCurrentGyo As Integer,
                                        ByVal intGyo_JyokenOld_自動積上 As Integer,
                                        ByVal SentakuJyokenTitle As String,
                                        ByRef lstJeokenMeisai As List(Of Jyoken_Meisai),
                                        ByVal intGyo_Jyoken As Integer,
                                        ByVal dic設定 As Dictionary(Of String, Object)) As String

        Try


            Dim mainC As New ViewModel_Kensaku

            Dim strTitle As String          'PDF条件のタイトル部分
            Dim strHacyuJyoken As String   '内訳に呼び出す文字列
            Dim str単位_Jyoken As String   ' 単位抽出用
            Dim strTitleNew As String

            strTitle = Split(strPDF条件, "[改行]")(0)
            ' The unit variable starts as the title, not "", and that starting value is what the
            ' lookup receives.
            str単位_Jyoken = strTitle
            ' strTitleNew is what reaches GetHacyuJyokenValue_sub as the title. It stays the raw
            ' title unless a thickness line below supplies a unit.
            strTitleNew = strTitle

            '※-----------------------------------------------------------------------------------------------------------------------
            'クエリーより文字値取得　
            strHacyuJyoken = mainC.get発注書_条件リスト(str発注者_条件, strTitle, SentakuJyokenTitle, "", H2_SP_Yobidashi.gdic設定, str単位_Jyoken)

            ' Exact matches on the full code, unlike the prefix-ignoring comparisons in the 広島市
            ' variant.
            If H2_SP_Yobidashi.gstr単価表コード = "B3K00010-410660-00" OrElse
            H2_SP_Yobidashi.gstr単価表コード = "B3K00010-410240-00" OrElse
            H2_SP_Yobidashi.gstr単価表コード = "B3K00010-410261-00" OrElse
            H2_SP_Yobidashi.gstr単価表コード = "B3K00010-410040-00" Then

                ' The empty Then branch means the list is rebuilt only when the selection mentions
                ' 仕上 and the title mentions 平均仕上厚.
                If Not SentakuJyokenTitle.Contains("仕上") OrElse Not strTitle.Contains("平均仕上厚") Then
                Else
                    Dim str平均仕上厚New As String = ""
                    Dim strHacyuJyokenPDF条件 As String = ""
                    ' The lines come from the shared gstrPDF条件_Work, not from strPDF条件, so earlier
                    ' rewrites of that shared string affect this pass.
                    Dim ss1 = Split(H2_SP_Yobidashi.gstrPDF条件_Work, "[改行]")
                    Dim strValueList As New List(Of String)
                    strValueList.Clear()
                    For n = 0 To ss1.Length - 1
                        If String.IsNullOrWhiteSpace(ss1(n)) Then
                        ElseIf SentakuJyokenTitle.Contains("平均") AndAlso Not ss1(n).Contains("平均仕上厚") Then
                            If Not String.IsNullOrWhiteSpace(str平均仕上厚New) Then
                                str平均仕上厚New &= "[改行]"
                            End If
                            ' An "全仕上" line is kept when its own lookup yields a unit or when the
                            ' outer unit is blank at that moment.
                            If ss1(n).Contains("全仕上") Then
                                Dim str単位_Jyoken_New As String = ""
                                strHacyuJyokenPDF条件 = mainC.get発注書_条件リスト(str発注者_条件, ss1(n), SentakuJyokenTitle, "", H2_SP_Yobidashi.gdic設定, str単位_Jyoken_New)
                                If Not String.IsNullOrWhiteSpace(str単位_Jyoken_New) OrElse String.IsNullOrWhiteSpace(str単位_Jyoken) Then
                                    strValueList.Add(ss1(n))
                                End If
                            Else
                                ' Lines go into both the joined string and the list; the list wins
                                ' whenever it has any entries.
                                str平均仕上厚New &= ss1(n)
                                strValueList.Add(ss1(n))
                            End If
                        ElseIf SentakuJyokenTitle.Contains("全仕上") AndAlso ss1(n).Contains("平均仕上厚") Then
                        ElseIf SentakuJyokenTitle.Contains("全仕上") AndAlso Not ss1(n).Contains("仕上") Then
                            If Not String.IsNullOrWhiteSpace(str平均仕上厚New) Then
                                str平均仕上厚New &= "[改行]"
                            End If
                            str平均仕上厚New &= ss1(n)
                            strValueList.Add(ss1(n))
                        Else
                            ' The outer unit is cleared before each such lookup, so its final
                            ' value comes from the last line that reached this branch.
                            str単位_Jyoken = ""
                            strHacyuJyokenPDF条件 = mainC.get発注書_条件リスト(str発注者_条件, ss1(n), SentakuJyokenTitle, "", H2_SP_Yobidashi.gdic設定, str単位_Jyoken)
                            If Not String.IsNullOrWhiteSpace(str単位_Jyoken) Then
                                ' A line that yields a unit replaces the lookup result and also
                                ' becomes the title passed on, so the title handed to
                                ' GetHacyuJyokenValue_sub is a lookup value, not a raw line.
                                strHacyuJyoken = strHacyuJyokenPDF条件
                                strTitleNew = strHacyuJyokenPDF条件
                                str平均仕上厚New = ss1(n)
                                strValueList.Add(ss1(n))
                            End If
                        End If
                    Next
                    ' Kept lines are rejoined in their original order. If none were kept, the
                    ' string built during the loop is left as it is.
                    If Not strValueList Is Nothing AndAlso strValueList.Count > 0 Then
                        str平均仕上厚New = String.Join("[改行]", strValueList)
                        strValueList.Clear()
                    End If

                    ' The rebuilt list is written to both strPDF条件 and the shared work string, so
                    ' later calls start from the filtered lines.
                    If Not String.IsNullOrWhiteSpace(strHacyuJyoken) Then
                        strPDF条件 = str平均仕上厚New
                        H2_SP_Yobidashi.gstrPDF条件_Work = str平均仕上厚New
                    End If
                End If
            End If

            If String.IsNullOrWhiteSpace(strPDF条件) OrElse strPDF条件.Trim = "完了" Then
                If String.IsNullOrWhiteSpace(strHacyuJyoken) Then
                    Return ""
                End If
            End If

            ' Instead of a message, this variant sets strPDF条件 to "異常" and returns "". That is the
            ' same marker the 尾道市 variant tests for after calling GetHacyuJyokenValue_sub.
            If String.IsNullOrWhiteSpace(strHacyuJyoken) Then
                strPDF条件 = "異常"
                Return ""
            End If

            ' strTitleNew is passed rather than strTitle, so a replacement chosen in the loop
            ' reaches GetHacyuJyokenValue_sub.
            Return GetHacyuJyokenValue_sub(str発注者_条件, strTankahyoMei, strPDF条件, strM900_表題,
                                           lstCombo, intCurrentGyo, intGyo_JyokenOld_自動積上, SentakuJyokenTitle,
                                           strHacyuJyoken, lstJeokenMeisai, str単位_Jyoken, dic設定, strTitleNew)

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""

        End Try

    End Function
End Class
