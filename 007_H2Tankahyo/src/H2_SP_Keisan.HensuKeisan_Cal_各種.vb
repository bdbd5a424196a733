Imports H2.Tankahyo.H2_SP_Yobidashi
Imports SkClasses.Common.SkStringMath
Imports System.Math
Imports SkClasses.Common.SkLog
Imports H2.Sekisan
Imports System.Windows
Imports System.Windows.Input
Imports SkClasses.Common
Imports H2.Kiniri


Partial Public Class H2_SP_Keisan

#Region "変数　（各種）"

    ''' <summary>
    ''' 変数（各種）を計算します。
    ''' </summary>
    ''' <param name="lstJyokenMeisai">条件明細データ</param>
    Public Function HensuKeisan_Cal_各種(ByVal dicCode As Dictionary(Of String, String), ByRef dicShiki_Hosei As Dictionary(Of String, Decimal), ByRef dicShiki_Hosei_Moji As Dictionary(Of String, String), ByVal lstJyokenMeisai As List(Of Jyoken_Meisai), ByVal lstKisotanka As List(Of KisoTanka), ByVal dicAtaiKijyun As Dictionary(Of String, Decimal), ByVal dicAtaiTiku As Dictionary(Of String, Decimal), ByVal dic設定 As Dictionary(Of String, Object)) As Boolean

        ' Fallback separator, overwritten from dic設定 by Get規格間表示文字列 before any label below uses
        ' it.
        Dim _Kankaku As String = "_"
        Dim viewModel As New H2_ViewModelClass

        Try

            ' Cleared so a label from a previous call does not remain; only the flag block and the
            ' 210030 case set it again.
            gstrＩＣＴ活用規格 = ""

            _Kankaku = viewModel.Get規格間表示文字列(dic設定)


            ' `And` evaluates both sides, so the "情報化施工機能使用フラグ" setting is read even when the flag
            ' is not 1; a missing setting key throws and ends in the catch.
            If gintＩＣＴ活用フラグ = 1 And dic設定("情報化施工機能使用フラグ") <> "使用しない" Then

                Dim key As String

                ' Compared from the fifth character on; the same trimmed code also drives the
                ' Select Case after this block.
                Dim strCode As String = gstr単価表コード.Substring(4)
                If strCode = "B3K00010-410010-00".Substring(4) OrElse strCode = "B3K00010-410040-00".Substring(4) OrElse strCode = "B3K00010-410030-00".Substring(4) Then

                    ' Grader case: Kr1係数 = 1/1.5 ≈ 0.66667 and the labor key = (1/3)(1/1.5) + 2/3
                    ' ≈ 0.88889. Zr1係数 is stored as a fixed 0.85, which equals the displayed
                    ' 54/120 × 1/1.5 + 66/120 = 0.3 + 0.55.
                    If HensuKeisan_Cal_各種_sub(dicCode, "K1", lstKisotanka, "グレーダ", dic設定) = True Then
                        dicShiki_Hosei.Add("Kr1係数", 1 / 1.5)
                        dicShiki_Hosei_Moji.Add("Kr1係数", "分数1 / 1.5")

                        key = ＩＣＴ活用_労務選択("", dicCode)
                        dicShiki_Hosei.Add(key, (1 / 3) * (1 / 1.5) + (2 / 3))
                        dicShiki_Hosei_Moji.Add(key, "記号(;分数1 / 3;記号 * ;分数1 / 1.5;記号 + ;分数2 / 3;記号)")

                        ' If the labor key chosen above is also Rr2係数, this Add throws on the
                        ' duplicate and the method returns False.
                        key = "Rr2係数"
                        dicShiki_Hosei.Add(key, 1 / 3)
                        dicShiki_Hosei_Moji.Add(key, "分数1 / 3")

                        dicShiki_Hosei.Add("Zr1係数", 0.85)
                        dicShiki_Hosei_Moji.Add("Zr1係数", "記号(;分数54 / 120;記号* ;分数1 / 1.5;記号+;分数66 / 120;記号)")
                    End If

                ElseIf strCode = "B3K00002-220010-00".Substring(4) Then

                    ' Backhoe as K1: Kr1係数, the labor key and Zr1係数 all get 1/1.1 ≈ 0.90909.
                    If HensuKeisan_Cal_各種_sub(dicCode, "K1", lstKisotanka, "バックホウ", dic設定) = True Then

                        dicShiki_Hosei.Add("Kr1係数", 1 / 1.1)
                        dicShiki_Hosei_Moji.Add("Kr1係数", "分数1 / 1.1")
                        key = ＩＣＴ活用_労務選択("", dicCode)
                        dicShiki_Hosei.Add(key, 1 / 1.1)
                        dicShiki_Hosei_Moji.Add(key, "分数1 / 1.1")
                        dicShiki_Hosei.Add("Zr1係数", 1 / 1.1)
                        dicShiki_Hosei_Moji.Add("Zr1係数", "分数1 / 1.1")

                    End If

                ElseIf strCode = "B3K00001-210100-00".Substring(4) Then

                    ' Same pattern as the previous code, with 1/1.2 ≈ 0.83333.
                    If HensuKeisan_Cal_各種_sub(dicCode, "K1", lstKisotanka, "バックホウ", dic設定) = True Then

                        dicShiki_Hosei.Add("Kr1係数", 1 / 1.2)
                        dicShiki_Hosei_Moji.Add("Kr1係数", "分数1 / 1.2")

                        key = ＩＣＴ活用_労務選択("", dicCode)
                        dicShiki_Hosei.Add(key, 1 / 1.2)
                        dicShiki_Hosei_Moji.Add(key, "分数1 / 1.2")

                        dicShiki_Hosei.Add("Zr1係数", 1 / 1.2)
                        dicShiki_Hosei_Moji.Add("Zr1係数", "分数1 / 1.2")

                    End If

                ElseIf strCode = "B3K00001-210510-00".Substring(4) OrElse strCode = "B3K00001-210520-00".Substring(4) Then

                    ' Nothing gives 0 for a Decimal; tyusyahan1 stays 0 when no table row matches,
                    ' and the checks after the Select Case test for exactly that.
                    Dim tyusyahan1 As Decimal = Nothing
                    Dim bulldozer1 As Decimal = Nothing
                    Dim dataBack1 As String = ""
                    Dim dataBack2 As String = ""

                    '' 機械運転（ブルドーザ）
                    Select Case gstr単価表コード.Substring(4)

                        ' Reads rows 0, 1, 3 and 4 through 選択条件_データ; with fewer than five rows the
                        ' List indexer throws and the method returns False. `And` evaluates every
                        ' comparison.
                        Case "B3K00001-210510-00".Substring(4)

                            If lstJyokenMeisai(0).選択条件_データ = "4.0m以上" And
                            lstJyokenMeisai(1).選択条件_データ = "敷均し+締固め" And
                            lstJyokenMeisai(3).選択条件_データ = "10,000m3未満" And
                            lstJyokenMeisai(4).選択条件_データ = "無し" Then

                                ' Each Decimal pair equals the fractions in its text: 100/690 ×
                                ' 113 ≈ 16.37681 and 100/1330 × 38 ≈ 2.85714, so changing a row
                                ' means updating both the numbers and the strings.
                                tyusyahan1 = 16.3768115942029D
                                bulldozer1 = 2.85714285714286D
                                dataBack1 = "分数100 / 690;記号 * 113"
                                dataBack2 = "分数100 / 1330;記号 * 38"

                            End If

                            If lstJyokenMeisai(0).選択条件_データ = "4.0m以上" And
                               lstJyokenMeisai(1).選択条件_データ = "敷均し+締固め" And
                               lstJyokenMeisai(3).選択条件_データ = "10,000m3未満" And
                               lstJyokenMeisai(4).選択条件_データ = "有り" Then

                                tyusyahan1 = 32.2857142857143D
                                bulldozer1 = 6.78571428571428D
                                dataBack1 = "分数100 / 350;記号 * 113"
                                dataBack2 = "分数100 / 560;記号 * 38"

                            End If

                            If lstJyokenMeisai(0).選択条件_データ = "4.0m以上" And
                            lstJyokenMeisai(1).選択条件_データ = "敷均し+締固め" And
                            lstJyokenMeisai(3).選択条件_データ = "10,000m3以上" And
                            lstJyokenMeisai(4).選択条件_データ = "無し" Then

                                tyusyahan1 = 16.8367346938776D
                                bulldozer1 = 2.85714285714286D
                                dataBack1 = "分数100 / 980;記号 * 165"
                                dataBack2 = "分数100 / 1330;記号 * 38"

                            End If

                            If lstJyokenMeisai(0).選択条件_データ = "4.0m以上" And
                               lstJyokenMeisai(1).選択条件_データ = "敷均し+締固め" And
                               lstJyokenMeisai(3).選択条件_データ = "10,000m3以上" And
                               lstJyokenMeisai(4).選択条件_データ = "有り" Then

                                tyusyahan1 = 28.9473684210526D
                                bulldozer1 = 6.78571428571428D
                                dataBack1 = "分数100 / 570;記号 * 165"
                                dataBack2 = "分数100 / 560;記号 * 38"

                            End If

                        ' 210520 reads rows 0 to 2, so it needs at least three rows; widths below
                        ' 4.0m match no row here.
                        Case "B3K00001-210520-00".Substring(4)

                            If lstJyokenMeisai(0).選択条件_データ = "4.0m以上" And
                               lstJyokenMeisai(1).選択条件_データ = "10,000m3未満" And
                               lstJyokenMeisai(2).選択条件_データ = "無し" Then

                                tyusyahan1 = 20.9259259259259D
                                bulldozer1 = 6.55172413793104D
                                dataBack1 = "分数100 / 540;記号 * 113"
                                dataBack2 = "分数100 / 580;記号 * 38"

                            End If

                            If lstJyokenMeisai(0).選択条件_データ = "4.0m以上" And
                                lstJyokenMeisai(1).選択条件_データ = "10,000m3未満" And
                                lstJyokenMeisai(2).選択条件_データ = "有り" Then

                                tyusyahan1 = 40.3571428571429D
                                bulldozer1 = 23.75D
                                dataBack1 = "分数100 / 280;記号 * 113"
                                dataBack2 = "分数100 / 160;記号 * 38"

                            End If

                            If lstJyokenMeisai(0).選択条件_データ = "4.0m以上" And
                                lstJyokenMeisai(1).選択条件_データ = "10,000m3以上" And
                                lstJyokenMeisai(2).選択条件_データ = "無し" Then

                                tyusyahan1 = 21.4285714285714D
                                bulldozer1 = 6.55172413793104D
                                dataBack1 = "分数100 / 770;記号 * 165"
                                dataBack2 = "分数100 / 580;記号 * 38"


                            End If

                            If lstJyokenMeisai(0).選択条件_データ = "4.0m以上" And
                                lstJyokenMeisai(1).選択条件_データ = "10,000m3以上" And
                                lstJyokenMeisai(2).選択条件_データ = "有り" Then

                                tyusyahan1 = 36.6666666666667D
                                bulldozer1 = 23.75D
                                dataBack1 = "分数100 / 450;記号 * 165"
                                dataBack2 = "分数100 / 160;記号 * 38"
                            End If

                    End Select

                    ' `Or` does not short-circuit, so the bulldozer check always runs; the block
                    ' is entered when a table row matched or K1 is a bulldozer.
                    If tyusyahan1 <> Decimal.Zero Or HensuKeisan_Cal_各種_sub(dicCode, "K1", lstKisotanka, "ブルドーザ", dic設定) = True Then

                        ' The blended Zr1係数 needs both a matched row and a tire roller as K2. With
                        ' 16.37681 and 2.85714 the shares are ≈ 0.85145 and 0.14855, giving
                        ' 0.85145/1.35 + 0.14855 ≈ 0.77926; the labor key gets 0.5/1.35 + 0.5 ≈
                        ' 0.87037.
                        If tyusyahan1 <> Decimal.Zero AndAlso HensuKeisan_Cal_各種_sub(dicCode, "K2", lstKisotanka, "タイヤローラ", dic設定) = True Then

                            dicShiki_Hosei.Add("Kr1係数", 1 / 1.35)
                            dicShiki_Hosei_Moji.Add("Kr1係数", "分数1 / 1.35")

                            Dim key2 As String = ＩＣＴ活用_労務選択("", dicCode)
                            dicShiki_Hosei.Add(key2, 1 / 2 * 1 / 1.35 + 1 / 2)
                            dicShiki_Hosei_Moji.Add(key2, "記号(;分数 1 / 2 ;記号* ;分数 1 / 1.35 ;記号+ ;分数 1 / 2;記号)")

                            dicShiki_Hosei.Add("Zr1係数", tyusyahan1 / (tyusyahan1 + bulldozer1) * 1 / 1.35 + bulldozer1 / (tyusyahan1 + bulldozer1))
                            dicShiki_Hosei_Moji.Add("Zr1係数", "記号(;" & dataBack1 & ";記号/(;" & dataBack1 & ";記号+;" & dataBack2 & ";記号) * ;分数1 / 1.35 ;記号+;" & dataBack2 & ";記号/(;" & dataBack1 & ";記号+;" & dataBack2 & ";記号))")

                        Else

                            ' Otherwise Kr1係数, the labor key and Zr1係数 all get 1/1.35 ≈ 0.74074,
                            ' including when a row matched but K2 is not a tire roller.
                            dicShiki_Hosei.Add("Kr1係数", 1 / 1.35)
                            dicShiki_Hosei_Moji.Add("Kr1係数", "分数1 / 1.35")
                            Dim key3 As String = ＩＣＴ活用_労務選択("", dicCode)
                            dicShiki_Hosei.Add(key3, 1 / 1.35)
                            dicShiki_Hosei_Moji.Add(key3, "分数1 / 1.35")
                            dicShiki_Hosei.Add("Zr1係数", 1 / 1.35)
                            dicShiki_Hosei_Moji.Add("Zr1係数", "分数1 / 1.35")

                        End If

                    End If

                End If

                ' The count includes any entries the caller already placed in the dictionary.
                If dicShiki_Hosei.Count = 0 Then
                    gstrＩＣＴ活用規格 = _Kankaku & gstrＩＣＴ活用文字列 & "対象外"
                Else
                    gstrＩＣＴ活用規格 = _Kankaku & gstrＩＣＴ活用文字列
                End If

            End If

            ' Runs regardless of the flag, so these codes get their factors even with ICT turned
            ' off.
            Select Case gstr単価表コード.Substring(4)

                Case "B3K00001-210030-ICT".Substring(4)

                    dicShiki_Hosei.Add("Kr1係数", 1 / 1.09)
                    dicShiki_Hosei_Moji.Add("Kr1係数", "分数1 / 1.09")

                    Dim key As String = ＩＣＴ活用_労務選択("", dicCode)
                    dicShiki_Hosei.Add(key, 1 / 1.09)
                    dicShiki_Hosei_Moji.Add(key, "分数1 / 1.09")

                    dicShiki_Hosei.Add("Zr1係数", 1 / 1.09)
                    dicShiki_Hosei_Moji.Add("Zr1係数", "分数1 / 1.09")

                    ' Sets the plain label unconditionally for this code, replacing any 対象外 form
                    ' set in the flag block.
                    gstrＩＣＴ活用規格 = _Kankaku & gstrＩＣＴ活用文字列

                Case "B3K00001-211410-ICT".Substring(4)

                    ' Fewer than two rows throws; the catch turns it into a message and False.
                    If lstJyokenMeisai Is Nothing OrElse lstJyokenMeisai.Count < 2 Then
                        Throw New ArgumentNullException("条件明細データが不正です。")
                    End If

                    ' Either of the first two rows may carry the work type; if neither is 路床 or
                    ' 構造物基礎, nothing is added. Each key gets 1/1.04 ≈ 0.96154.
                    If lstJyokenMeisai(0).選択条件_データ = "路床" OrElse lstJyokenMeisai(1).選択条件_データ = "路床" Then

                        For Each strKey As String In New String() {"Kr1", "Kr2", "Kr3", "Rr1", "Rr2", "Rr3", "Zr2"}
                            dicShiki_Hosei.Add(strKey & "係数", 1 / 1.04)
                            dicShiki_Hosei_Moji.Add(strKey & "係数", "分数1 / 1.04")
                        Next

                    ElseIf lstJyokenMeisai(0).選択条件_データ = "構造物基礎" OrElse lstJyokenMeisai(1).選択条件_データ = "構造物基礎" Then

                        For Each strKey As String In New String() {"Kr1", "Kr2", "Rr1", "Rr2", "Rr3", "Rr4", "Zr2"}
                            dicShiki_Hosei.Add(strKey & "係数", 1 / 1.04)
                            dicShiki_Hosei_Moji.Add(strKey & "係数", "分数1 / 1.04")
                        Next

                    End If

                ' Reads no condition rows and leaves the label as it is.
                Case "B3K00007-321410-ICT".Substring(4)

                    dicShiki_Hosei.Add("Kr1係数", 1 / 1.09)
                    dicShiki_Hosei_Moji.Add("Kr1係数", "分数1 / 1.09")

                    dicShiki_Hosei.Add("Rr1係数", 1 / 1.09)
                    dicShiki_Hosei_Moji.Add("Rr1係数", "分数1 / 1.09")

                    dicShiki_Hosei.Add("Zr1係数", 1 / 1.09)
                    dicShiki_Hosei_Moji.Add("Zr1係数", "分数1 / 1.09")

            End Select

            ' True only says no exception occurred.
            Return True

        Catch ex As Exception
            ' Logs with event ID 1, shows the message and returns False; coefficients added before
            ' the failure remain in the dictionaries.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show(ex.Message)
            Return (False)
        End Try

    End Function

    ''' <summary>
    ''' Picks the labor coefficient key by scanning R1, R2 and R3 in dicCode. Every caller in these
    ''' files passes "", and String.Contains("") is always True, so the result is the key of the
    ''' first R entry present; with only R2 and R3 present it gives "Rr2係数".
    ''' </summary>
    Private Function ＩＣＴ活用_労務選択(ByVal str労務コード As String, ByVal dicCode As Dictionary(Of String, String)) As String

        For intCnt = 1 To 3

            If dicCode.ContainsKey("R" & intCnt.ToString.Trim) Then

                ' The entry is read through skData.PrmGet with "コード" and a tab separator; when
                ' that yields blank text, the whole stored entry is taken as the code.
                Dim strCode As String = skData.PrmGet(dicCode.Item("R" & intCnt.ToString.Trim), "コード", vbTab)

                If String.IsNullOrWhiteSpace(strCode) Then
                    strCode = dicCode.Item("R" & intCnt.ToString.Trim)
                End If

                ' With a non-empty code this is a substring test, so a shorter code can match a
                ' longer stored one.
                If strCode.Contains(str労務コード) Then
                    Return "Rr" & intCnt.ToString.Trim & "係数"
                End If

            End If

        Next

        ' Returned when no R1 to R3 entry exists or none contains the code; callers use the result
        ' as a dictionary key without checking it.
        Return ""

    End Function 'ＩＣＴ活用_労務選択

    ''' <summary>
    ''' 機種名称がキーワードを含むか確認
    ''' </summary>
    ''' <param name="dicCode">辞書</param>
    ''' <param name="strKubun">検査する区分</param>
    ''' <param name="lstKisotanka">基礎単価リスト</param>
    ''' <param name="strKeyWord">機種名称（キーワード）</param>
    ''' <returns>False:キーワードに一致しない，True:キーワードに一致</returns>
    Function HensuKeisan_Cal_各種_sub(ByVal dicCode As Dictionary(Of String, String), ByVal strKubun As String, ByVal lstKisotanka As List(Of KisoTanka), ByVal strKeyWord As String, ByRef dic設定 As Dictionary(Of String, Object)) As Boolean

        Try

            ' A missing category, for example no "K2" entry, counts as no match.
            If (dicCode.ContainsKey(strKubun) = False) Then Return (False)

            Dim viewModel As New H2_ViewModelClass
            Dim str機種コード As String = ""
            Dim data As String = dicCode(strKubun)

            ' Same fallback as in ＩＣＴ活用_労務選択: a blank PrmGet result means the raw entry is the
            ' machine code.
            If skData.PrmGet(data, "コード", vbTab) = "" Then
                str機種コード = data
            Else
                str機種コード = skData.PrmGet(data, "コード", vbTab)
            End If

            Dim errName As String = ""
            ' Only an unambiguous lookup counts: zero or several base prices give False even if a
            ' name contains the keyword.
            Dim kisoTanka As IEnumerable(Of KisoTanka) = viewModel.KisoKensaku(str機種コード, lstKisotanka, errName, dic設定)

            If kisoTanka.Count = 1 Then

                ' Both sides are widened with StrConv so half-width and full-width katakana
                ' compare alike; the keyword may appear anywhere in the name.
                If StrConv(kisoTanka.First().名称, VbStrConv.Wide).Contains(StrConv(strKeyWord, VbStrConv.Wide)) = True Then
                    Return True
                Else
                    Return False
                End If

            Else
                Return False
            End If

        Catch ex As Exception
            ' Any exception, such as a failing lookup, reports True, so callers treat the machine
            ' as matching and apply their ICT coefficients.
            Return True
        End Try

    End Function 'HensuKeisan_Cal_各種_sub

#End Region


End Class
