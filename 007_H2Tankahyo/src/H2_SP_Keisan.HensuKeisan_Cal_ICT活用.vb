Imports System.Windows

Imports H2.Sekisan
Imports H2Classes.Model
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports SkClasses.WPF

Partial Public Class H2_SP_Keisan

#Region "変数計算  ICT活用"
    ''' <summary>
    ''' Fills dicShiki_Hosei with ICT correction coefficients for the current unit-price table code,
    ''' and dicShiki_Hosei_Moji with display-formula text under the same keys, then sets the shared
    ''' ICT spec label. When the shared flag is 1 and the setting is not "使用しない", it formats the
    ''' base, area and composition rates into text, picks a branch by the code from its fifth
    ''' character on, and reads selections from lstJyokenMeisai by position. ＩＣＴ活用_労務選択 picks the
    ''' labor key and HensuKeisan_Cal_各種_sub checks machine names. Three ICT codes then get fixed
    ''' factors whatever the flag. Any exception is logged and shown, and the method returns False.
    ''' </summary>
    Public Function HensuKeisan_Cal_ICT活用(dicCode As Dictionary(Of String, String),
                                 ByRef dicShiki_Hosei As Dictionary(Of String, Decimal),
                                ByRef dicShiki_Hosei_Moji As Dictionary(Of String, String),
                                 lstJyokenMeisai As List(Of Jyoken_Meisai),
                                 lstKisotanka As List(Of KisoTanka),
                                 dicAtaiKijyun As Dictionary(Of String, Decimal),
                                 dicAtaiTiku As Dictionary(Of String, Decimal),
                                 dicKoseiKijyun As Dictionary(Of String, Decimal),
                                 dic設定 As Dictionary(Of String, Object)
                                 ) As Boolean
        ' Fallback separator; it is replaced by the value Get規格間表示文字列 returns for dic設定 before
        ' anything uses it, and the result is prefixed to every ICT label built below.
        Dim sep As String = "_"
        Dim vmClass As New H2_ViewModelClass

        Try
            ' Cleared first so a label left by an earlier call does not carry over; only the flag
            ' block and the 210030/211410 branches set it again, so other codes leave it empty.
            H2_SP_Yobidashi.gstrＩＣＴ活用規格 = ""

            '2022/10/08
            'ＩＣＴテキスト対応　ＩＣＴ矢印文字を設定から取得する
            sep = vmClass.Get規格間表示文字列(dic設定)

            '仮単価コードが機械１～５の場合、係数計算を行う
            If H2_SP_Yobidashi.gintＩＣＴ活用フラグ = 1 And dic設定("ＩＣＴ活用機能使用フラグ") <> "使用しない" Then
                Dim clsStrMath As New SkStringMath.SkStringMath
                Dim dicClass As New SkClasses.Common.Dictionary
                ' The three dictionaries hold already formatted text, not numbers, because they
                ' are only spliced into the display formulas; dicAbs is keyed with a trailing "r"
                ' (for example "Z1r") while the other two use the bare key ("Z1").
                Dim dicAbs As New Dictionary(Of String, String)


                Dim dicAta_str As New Dictionary(Of String, String)


                Dim dicWariai_str As New Dictionary(Of String, String)

                ' Only these four keys are prepared, so every formula string below may only look
                ' up K1, R1, R2 or Z1 and their "r" forms; any other key throws
                ' KeyNotFoundException and ends in the catch.
                Dim arr As String() = Split("K1,R1,R2,Z1", ",")
                For Each key As String In arr
                    ' Each value is fetched with 0 as the fallback and formatted with "#,#.####",
                    ' so with comma grouping 1234.5 becomes "1,234.5" and at most four decimals
                    ' survive.
                    dicWariai_str.Add(key, Format(dicClass.ValueGet(dicAtaiKijyun, key, 0), "#,#.####"))

                    dicAta_str.Add(key, Format(dicClass.ValueGet(dicAtaiTiku, key, 0), "#,#.####"))

                    dicAbs.Add(key & "r", Format(dicClass.ValueGet(dicKoseiKijyun, key & "r", 0), "#,#.####"))

                Next
                ' Codes are compared from the fifth character on, so the first four characters
                ' never affect which branch runs; a code shorter than four characters makes
                ' Substring throw and the method return False.
                Dim ichiroku As String = H2_SP_Yobidashi.gstr単価表コード.Substring(4)

                'ICTいらない30種 「水セメント比」「単位セメント量」のICTいらない30種。

                If ichiroku <> "B3K00010-410010-00".Substring(4) AndAlso ichiroku <> "B3K00010-410040-00".Substring(4) AndAlso ichiroku <> "B3K00010-410030-00".Substring(4) Then

                    ' For this code the coefficients are added only when the condition table below
                    ' yields a positive Kr1補正.
                    If ichiroku = "B3K00002-220010-00".Substring(4) Then
                        '敷均し1　[m3]　[ICT]

                        Dim Kr1補正, R1補正 As Decimal
                        Kr1補正 = 0
                        R1補正 = 0
                        Dim base1 As String
                        Dim base2 As String
                        Dim base3 As String
                        ' Needs at least three condition rows; with fewer, or with no list, all
                        ' three names are empty, the table falls through to Kr1補正 = 0 and nothing
                        ' is added.
                        If lstJyokenMeisai IsNot Nothing AndAlso lstJyokenMeisai.Count > 2 Then
                            base1 = lstJyokenMeisai.Item(0).Get選択条件_基準項目名()
                            base2 = lstJyokenMeisai.Item(1).Get選択条件_基準項目名()
                            base3 = lstJyokenMeisai.Item(2).Get選択条件_基準項目名()
                        Else
                            base1 = String.Empty
                            base2 = String.Empty
                            base3 = String.Empty
                        End If

                        ' Decision table over the first three selections: 盛土部 with both 有り, 切土部
                        ' with 有り, or an unmatched combination keeps 0. Example: 盛土部/有り/無し gives
                        ' Kr1補正 0.36 and R1補正 0.75.
                        If base1 = "盛土部" And base2 = "有り" And base3 = "有り" Then
                            Kr1補正 = 0
                        ElseIf base1 = "盛土部" And base2 = "有り" And base3 = "無し" Then
                            Kr1補正 = 0.36
                            R1補正 = 0.75

                        ElseIf base1 = "盛土部" And base2 = "無し" And base3 = "無し" Then
                            Kr1補正 = 0.4
                            R1補正 = 0.8

                        ElseIf base1 = "切土部" And base3 = "有り" Then
                            Kr1補正 = 0
                        ElseIf base1 = "切土部" And base3 = "無し" Then
                            Kr1補正 = 0.19
                            R1補正 = 0.55
                        Else
                            Kr1補正 = 0
                        End If
                        ' Kr1補正 serves both as the gate and as the Rr2係数 value, while R1補正 becomes
                        ' Rr3係数; Kr1係数, the chosen labor key and Zr1係数 each get 1/1.1 ≈ 0.90909.
                        If Kr1補正 > 0 Then
                            dicShiki_Hosei.Add("Kr1係数", 1 / 1.1)
                            dicShiki_Hosei_Moji.Add("Kr1係数", "分数1 / 1.1")
                            '------R-パターン--------------------

                            Dim R1 As String = ＩＣＴ活用_労務選択(String.Empty, dicCode)
                            Dim R2 As String = "Rr2係数"
                            Dim R3 As String = "Rr3係数"
                            dicShiki_Hosei.Add(R2, Kr1補正)
                            dicShiki_Hosei_Moji.Add(R2, "記号" & Kr1補正.ToString())

                            ' R1 is the first of R1 to R3 present in dicCode; if it resolves to
                            ' Rr2係数 or Rr3係数, which this branch also adds, Dictionary.Add throws
                            ' on the duplicate and the catch returns False.
                            dicShiki_Hosei.Add(R1, 1 / 1.1)
                            dicShiki_Hosei_Moji.Add(R1, "分数1 / 1.1")
                            dicShiki_Hosei.Add(R3, R1補正)
                            dicShiki_Hosei_Moji.Add(R3, "記号" & R1補正.ToString())

                            dicShiki_Hosei.Add("Zr1係数", 1 / 1.1)
                            dicShiki_Hosei_Moji.Add("Zr1係数", "分数1 / 1.1")


                        End If
                    ElseIf ichiroku = "B3K00001-210100-00".Substring(4) Then
                        '敷均し締固め 機械(振動ローラ)

                        Dim Kr1補正 As Decimal
                        Dim Kr1補正_str As String
                        Kr1補正 = 0
                        Kr1補正_str = ""
                        Dim base1 As String
                        Dim base2 As String
                        Dim r1補正2 As String
                        ' Needs at least four rows; the third row (index 2) is not read here, and
                        ' only base1 and base2 are widened, so r1補正2 is compared exactly as
                        ' stored.
                        If lstJyokenMeisai IsNot Nothing AndAlso lstJyokenMeisai.Count > 3 Then
                            base1 = lstJyokenMeisai.Item(0).Get選択条件_基準項目名()
                            base2 = lstJyokenMeisai.Item(1).Get選択条件_基準項目名()
                            r1補正2 = lstJyokenMeisai.Item(3).Get選択条件_基準項目名()

                            '2020/11/30 全角で保持する
                            base1 = StrConv(base1, VbStrConv.Wide)
                            base2 = StrConv(base2, VbStrConv.Wide)


                        Else
                            base1 = String.Empty
                            base2 = String.Empty
                            r1補正2 = String.Empty
                        End If

                        ' AndAlso binds tighter than OrElse, so three cases qualify: 土砂 with
                        ' オープンカット and a fourth selection of 無し, 岩塊・玉石 with オープンカット, or 土砂 with
                        ' 片切掘削. Both sides are widened so half- and full-width text compare equal.
                        If (base1 = StrConv("土砂", VbStrConv.Wide) AndAlso base2 = StrConv("オープンカット", VbStrConv.Wide) AndAlso r1補正2 = "無し") OrElse (base1 = StrConv("岩塊・玉石", VbStrConv.Wide) AndAlso base2 = StrConv("オープンカット", VbStrConv.Wide) OrElse base1 = StrConv("土砂", VbStrConv.Wide) AndAlso base2 = StrConv("片切掘削", VbStrConv.Wide)) Then

                            ' Adds Kr1係数, Rr1係数 and Zr1係数 with the same value, 0.75 + 0.25/1.1 ≈
                            ' 0.97727; the text form also splices in the formatted K1r/R1r/Z1r and
                            ' K1/R1/Z1 values prepared above.
                            Dim arrR As String() = Split("K,R,Z", ",")
                            For Each key As String In arrR
                                Kr1補正 = 0.75 + 0.25 * 1 / 1.1
                                Kr1補正_str = "分数 75/100;記号 +;分数" & dicAbs(key & "1r") & "/100;記号 *;分数" & dicAta_str(key & "1") & "/" & dicWariai_str(key & "1") & ";記号 * ;分数 25 /100 ;記号 * ;分数 1/1.1"
                                dicShiki_Hosei.Add(key & "r1係数", Kr1補正)
                                dicShiki_Hosei_Moji.Add(key & "r1係数", Kr1補正_str)

                            Next
                        End If


                    ElseIf ichiroku = "B3K00001-210510-00".Substring(4) OrElse ichiroku = "B3K00001-210520-00".Substring(4) Then
                        'フィニッシャ
                        Dim Z1r As Decimal
                        Dim Z1r2 As Decimal
                        Dim zifu_Z1r As String
                        Dim zifu_Z1r2 As String
                        Z1r = 0
                        Z1r2 = 0
                        zifu_Z1r = ""
                        zifu_Z1r2 = ""
                        ' ichiroku2 is the same trimmed code as ichiroku, so this only selects the
                        ' 210510 or 210520 sub-table.
                        Dim ichiroku2 As String = H2_SP_Yobidashi.gstr単価表コード.Substring(4)
                        Dim base1 As String
                        Dim base2 As String
                        Dim r1補正2 As String
                        Dim r1補正3 As String

                        If ichiroku2 = "B3K00001-210510-00".Substring(4) Then
                            ' 210510 needs at least five rows because indexes 0, 1, 3 and 4 are
                            ' read; otherwise every name is empty, no row below matches and Z1r
                            ' stays 0.
                            If lstJyokenMeisai.Count > 4 Then
                                base1 = lstJyokenMeisai.Item(0).Get選択条件_基準項目名()
                                base2 = lstJyokenMeisai.Item(1).Get選択条件_基準項目名()
                                r1補正2 = lstJyokenMeisai.Item(3).Get選択条件_基準項目名()    '2020/12/28 ユーザー追加工種フラグのインデックス修正(2020/11/06)
                                r1補正3 = lstJyokenMeisai.Item(4).Get選択条件_基準項目名()  '2020/12/28 ユーザー追加工種フラグのインデックス修正(2020/11/06)
                            Else
                                base1 = String.Empty
                                base2 = String.Empty
                                r1補正2 = String.Empty
                                r1補正3 = String.Empty
                            End If

                            ' The four rows differ only in volume band and the last selection;
                            ' each sets a share divided by 1.2 plus a remainder. Example:
                            ' 10,000m3未満 with 無し gives Z1r = 0.85/1.2 ≈ 0.70833 and Z1r2 = 0.15,
                            ' later summed to ≈ 0.85833.
                            If base1 = "4.0m以上" AndAlso base2 = "敷均し+締固め" AndAlso r1補正2 = "10,000m3未満" AndAlso r1補正3 = "無し" Then
                                Z1r = 0.85 * 1 / 1.2
                                Z1r2 = 0.15
                                zifu_Z1r = "記号 0.85 *;分数1 / 1.2"
                                zifu_Z1r2 = "分数" & dicAbs("Z1r") & "/100;記号 *;分数" & dicAta_str("Z1") & "/" & dicWariai_str("Z1") & ";記号 * 0.15"

                            End If

                            If base1 = "4.0m以上" AndAlso base2 = "敷均し+締固め" AndAlso r1補正2 = "10,000m3未満" AndAlso r1補正3 = "有り" Then
                                Z1r = 0.83 * 1 / 1.2
                                Z1r2 = 0.17
                                zifu_Z1r = "記号 0.83 *;分数1 / 1.2"
                                zifu_Z1r2 = "分数" & dicAbs("Z1r") & "/100;記号 *;分数" & dicAta_str("Z1") & "/" & dicWariai_str("Z1") & ";記号 * 0.17"

                            End If

                            If base1 = "4.0m以上" AndAlso base2 = "敷均し+締固め" AndAlso r1補正2 = "10,000m3以上" AndAlso r1補正3 = "無し" Then
                                Z1r = 0.86 * 1 / 1.2
                                Z1r2 = 0.14
                                zifu_Z1r = "記号 0.86 *;分数1 / 1.2"
                                zifu_Z1r2 = "分数" & dicAbs("Z1r") & "/100;記号 *;分数" & dicAta_str("Z1") & "/" & dicWariai_str("Z1") & ";記号 * 0.14"

                            End If

                            If base1 = "4.0m以上" AndAlso base2 = "敷均し+締固め" AndAlso r1補正2 = "10,000m3以上" AndAlso r1補正3 = "有り" Then
                                Z1r = 0.87 * 1 / 1.2
                                Z1r2 = 0.13
                                zifu_Z1r = "記号 0.87 *;分数1 / 1.2"
                                zifu_Z1r2 = "分数" & dicAbs("Z1r") & "/100;記号 *;分数" & dicAta_str("Z1") & "/" & dicWariai_str("Z1") & ";記号 * 0.13"

                            End If
                        ElseIf ichiroku2 = "B3K00001-210520-00".Substring(4) Then
                            ' 210520 needs at least three rows and reads the second row as the
                            ' volume band rather than as a work type.
                            If lstJyokenMeisai IsNot Nothing AndAlso lstJyokenMeisai.Count > 2 Then
                                base1 = lstJyokenMeisai.Item(0).Get選択条件_基準項目名()
                                base2 = lstJyokenMeisai.Item(1).Get選択条件_基準項目名()
                                r1補正2 = lstJyokenMeisai.Item(2).Get選択条件_基準項目名()
                            Else
                                base1 = String.Empty
                                base2 = String.Empty
                                r1補正2 = String.Empty
                            End If
                            'B3K00001-210520-00 フィニッシャ（小型[ICT]　[4.0m未満] 0.80(4.0未満),
                            'B3K00001-210520-00 フィニッシャ（小型[ICT]　[4.0m以上]10,000m3未満  　　　   0.80(4.0未満),
                            'B3K00001-210520-00 フィニッシャ（小型[ICT]　[4.0m以上]10,000m3以上  0.85(4.0以上10,000m3未満)


                            If base1 = "4.0m未満" OrElse (base1 = "4.0m以上" AndAlso base2 = "10,000m3未満" AndAlso r1補正2 = "無し") Then
                                ' Narrower than 4.0m matches whatever the other two selections
                                ' are; this row and the next both give 0.8/1.2 ≈ 0.66667 plus 0.2.
                                Z1r = 0.8 * 1 / 1.2
                                Z1r2 = 0.2
                                zifu_Z1r = "記号 0.80 *;分数1 / 1.2"
                                zifu_Z1r2 = "分数" & dicAbs("Z1r") & "/100;記号 *;分数" & dicAta_str("Z1") & "/" & dicWariai_str("Z1") & ";記号 * 0.20"

                            End If
                            If base1 = "4.0m以上" AndAlso base2 = "10,000m3未満" AndAlso r1補正2 = "有り" Then
                                Z1r = 0.8 * 1 / 1.2
                                Z1r2 = 0.2
                                zifu_Z1r = "記号 0.80 *;分数1 / 1.2"
                                zifu_Z1r2 = "分数" & dicAbs("Z1r") & "/100;記号 *;分数" & dicAta_str("Z1") & "/" & dicWariai_str("Z1") & ";記号 * 0.20"

                            End If

                            ' At 10,000m3以上 the 無し and 有り rows give the same 0.85/1.2 plus 0.15.
                            If base1 = "4.0m以上" AndAlso base2 = "10,000m3以上" AndAlso r1補正2 = "無し" Then
                                Z1r = 0.85 * 1 / 1.2
                                Z1r2 = 0.15
                                zifu_Z1r = "記号 0.85 *;分数1 / 1.2"
                                zifu_Z1r2 = "分数" & dicAbs("Z1r") & "/100;記号 *;分数" & dicAta_str("Z1") & "/" & dicWariai_str("Z1") & ";記号 * 0.15"

                            End If
                            If base1 = "4.0m以上" AndAlso base2 = "10,000m3以上" AndAlso r1補正2 = "有り" Then
                                Z1r = 0.85 * 1 / 1.2
                                Z1r2 = 0.15
                                zifu_Z1r = "記号 0.85 *;分数1 / 1.2"
                                zifu_Z1r2 = "分数" & dicAbs("Z1r") & "/100;記号 *;分数" & dicAta_str("Z1") & "/" & dicWariai_str("Z1") & ";記号 * 0.15"

                            End If

                        End If


                        ' Every coefficient for this code depends on K1 passing the bulldozer
                        ' check; if it returns False, nothing is added here and the label later
                        ' gets the 対象外 form.
                        If HensuKeisan_Cal_各種_sub(dicCode, "K1", lstKisotanka, "ブルドーザ", dic設定) Then

                            ' With a tire roller as K2, Kr1係数 is 1/1.2 ≈ 0.83333, the labor key
                            ' 0.5/1.2 + 0.5 ≈ 0.91667, and Rr2係数 a fixed 0.45.
                            If HensuKeisan_Cal_各種_sub(dicCode, "K2", lstKisotanka, "タイヤローラ", dic設定) Then
                                dicShiki_Hosei.Add("Kr1係数", 1 / 1.2)
                                dicShiki_Hosei_Moji.Add("Kr1係数", "分数 1 / 1.2")

                                Dim R1 As String = ＩＣＴ活用_労務選択(String.Empty, dicCode)
                                Dim R2 As String = "Rr2係数"

                                dicShiki_Hosei.Add(R1, 0.5 * 1 / 1.2 + 0.5)
                                dicShiki_Hosei_Moji.Add(R1, "分数 1 / 2 ;記号 * ;分数 1 / 1.2 ;記号+ ;分数 " & dicAbs("R1r") & "/ 100;記号 * ;分数" & dicAta_str("R1") & "/" & dicWariai_str("R1") & ";記号 * ;分数 1 / 2")
                                dicShiki_Hosei.Add(R2, 0.45)
                                dicShiki_Hosei_Moji.Add(R2, "記号 0.45")

                                ' Zr1係数 is only added when a table row above matched; Z1r + Z1r2
                                ' is the blended value, e.g. 0.8/1.2 + 0.2 ≈ 0.86667.
                                If Z1r > 0 Then
                                    dicShiki_Hosei.Add("Zr1係数", Z1r + Z1r2)
                                    dicShiki_Hosei_Moji.Add("Zr1係数", zifu_Z1r & ";記号 + ;" & zifu_Z1r2)
                                End If
                            Else

                                ' Without a tire roller, Kr1係数, the labor key and Zr1係数 all get
                                ' 0.5/1.2 + 0.5 ≈ 0.91667, and the table values are not used.
                                dicShiki_Hosei.Add("Kr1係数", 0.5 * 1 / 1.2 + 0.5)
                                dicShiki_Hosei_Moji.Add("Kr1係数", "分数 1 / 2 ;記号 * ;分数 1 / 1.2 ;記号+ ;分数 " & dicAbs("K1r") & "/ 100;記号 * ;分数" & dicAta_str("K1") & "/" & dicWariai_str("K1") & ";記号 * ;分数 1 / 2")
                                Dim R1 As String = ＩＣＴ活用_労務選択(String.Empty, dicCode)
                                Dim R2 As String = "Rr2係数"

                                dicShiki_Hosei.Add(R1, 0.5 * 1 / 1.2 + 0.5)
                                dicShiki_Hosei_Moji.Add(R1, "分数 1 / 2 ;記号 * ;分数 1 / 1.2 ;記号+ ;分数 " & dicAbs("R1r") & "/ 100;記号 * ;分数" & dicAta_str("R1") & "/" & dicWariai_str("R1") & ";記号 * ;分数 1 / 2")
                                dicShiki_Hosei.Add(R2, 0.45)
                                dicShiki_Hosei_Moji.Add(R2, "記号 0.45")

                                dicShiki_Hosei.Add("Zr1係数", 0.5 * 1 / 1.2 + 0.5)
                                dicShiki_Hosei_Moji.Add("Zr1係数", "分数 1 / 2 ;記号 * ;分数 1 / 1.2 ;記号+ ;分数 " & dicAbs("Z1r") & "/ 100;記号 * ;分数" & dicAta_str("Z1") & "/" & dicWariai_str("Z1") & ";記号 * ;分数 1 / 2")


                            End If


                        End If
                    End If


                End If

                'ICTいらない30種 「水セメント比」「単位セメント量」のICTいらない30種。
                '2022/4/16

                If dicShiki_Hosei.Count = 0 Then
                    ' The count covers the whole dictionary passed in, so entries the caller
                    ' placed there before the call also keep the label from getting the 対象外
                    ' suffix.
                    H2_SP_Yobidashi.gstrＩＣＴ活用規格 = sep & H2_SP_Yobidashi.gstrＩＣＴ活用文字列 & "対象外"

                Else
                    H2_SP_Yobidashi.gstrＩＣＴ活用規格 = sep & H2_SP_Yobidashi.gstrＩＣＴ活用文字列

                End If

            End If

            ' This block runs whatever the ICT flag and setting are, so these three codes always
            ' get fixed factors; a key already present in the dictionary makes Add throw.
            Dim ichiroku3 As String = H2_SP_Yobidashi.gstr単価表コード.Substring(4)

            If ichiroku3 = "B3K00001-210030-ICT".Substring(4) Then
                'ショベル系[ICT]  0.09　（バケット容量 0.8m3 級）
                'ショベル系[ICT]  0.09　（バケット容量 1.3m3 級）

                If lstJyokenMeisai Is Nothing OrElse lstJyokenMeisai.Count < 2 Then
                    ' Fewer than two rows throws, and the catch below turns it into a message and
                    ' a False return.
                    Throw New ArgumentNullException("条件明細データが不正です。")
                End If
                Dim base2 As String = lstJyokenMeisai.Item(1).Get選択条件_基準項目名()

                ' Only these two selections in the second row get 1/1.09 ≈ 0.91743 on Kr1係数, the
                ' labor key and Zr1係数; any other value marks the code as excluded.
                If base2 = "標準" OrElse base2 = "平均施工幅1m以上2m未満" Then
                    dicShiki_Hosei.Add("Kr1係数", 1 / 1.09)
                    dicShiki_Hosei_Moji.Add("Kr1係数", "分数1 / 1.09")
                    Dim R1 As String = ＩＣＴ活用_労務選択(String.Empty, dicCode)

                    dicShiki_Hosei.Add(R1, 1 / 1.09)
                    dicShiki_Hosei_Moji.Add(R1, "分数1 / 1.09")

                    dicShiki_Hosei.Add("Zr1係数", 1 / 1.09)
                    dicShiki_Hosei_Moji.Add("Zr1係数", "分数1 / 1.09")

                Else
                    H2_SP_Yobidashi.gstrＩＣＴ活用規格 = sep & H2_SP_Yobidashi.gstrＩＣＴ活用文字列 & "対象外"

                End If


            ElseIf ichiroku3 = "B3K00001-211410-ICT".Substring(4) Then
                'バックホウ（山積 0.8m3 超～バケット長さ 1.3m3 未満）［ICT］
                'バックホウ（山積 0.8m3 超～0.9m3 未満系［ICT］

                If lstJyokenMeisai Is Nothing OrElse lstJyokenMeisai.Count < 2 Then
                    Throw New ArgumentNullException("条件明細データが不正です。")
                End If
                Dim base1 As String = lstJyokenMeisai.Item(0).Get選択条件_基準項目名()
                Dim base2 As String = lstJyokenMeisai.Item(1).Get選択条件_基準項目名()

                ' Accepts the name in full-width or half-width katakana. Because this test already
                ' requires base1 to be バックホウ, the later branches can only match on base2; if base2
                ' is neither name, nothing is added and the label keeps its value.
                If base1 <> "バックホウ" AndAlso base1 <> "ﾊﾞｯｸﾎｳ" Then
                    H2_SP_Yobidashi.gstrＩＣＴ活用規格 = sep & H2_SP_Yobidashi.gstrＩＣＴ活用文字列 & "対象外"

                ElseIf base1 = "路床" OrElse base2 = "路床" Then
                    'Kr1　Kr2　Kr3　Rr1　Rr2　Rr3　Zr2
                    For Each key As String In {"Kr1", "Kr2", "Kr3", "Rr1", "Rr2", "Rr3", "Zr2"}

                        ' Each listed key gets 1/1.04 ≈ 0.96154; the 構造物基礎 list uses Rr4 in place
                        ' of Kr3.
                        dicShiki_Hosei.Add(key & "係数", 1 / 1.04)
                        dicShiki_Hosei_Moji.Add(key & "係数", "分数1 / 1.04")

                    Next

                ElseIf base1 = "構造物基礎" OrElse base2 = "構造物基礎" Then
                    'Kr1　Kr2　Rr1　Rr2　Rr3　Rr4　Zr2
                    For Each key As String In {"Kr1", "Kr2", "Rr1", "Rr2", "Rr3", "Rr4", "Zr2"}
                        dicShiki_Hosei.Add(key & "係数", 1 / 1.04)
                        dicShiki_Hosei_Moji.Add(key & "係数", "分数1 / 1.04")
                    Next

                End If

            ElseIf ichiroku3 = "B3K00007-321410-ICT".Substring(4) Then
                'ショベル（クローラ式（機械式）山積で 0.8m3 超～ 1.3m 3 級　［ICT仮］）

                dicShiki_Hosei.Add("Kr1係数", 1 / 1.09)
                ' For this code no condition rows are read and the label is left as it is; Kr1,
                ' Rr1 and Zr1 each get 1/1.09.
                dicShiki_Hosei_Moji.Add("Kr1係数", "分数1 / 1.09")
                dicShiki_Hosei.Add("Rr1係数", 1 / 1.09)
                dicShiki_Hosei_Moji.Add("Rr1係数", "分数1 / 1.09")
                dicShiki_Hosei.Add("Zr1係数", 1 / 1.09)
                dicShiki_Hosei_Moji.Add("Zr1係数", "分数1 / 1.09")


            End If

            ' True only means no exception occurred, not that any coefficient was added.
            Return True
        Catch ex As Exception
            ' Any exception, including a duplicate key in Add, a missing dictionary key or a short
            ' condition list, is logged to the event and file logs and shown; entries added before
            ' the failure stay in both dictionaries.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, EventID.Exception)      '例外が発生した時の処理
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, EventID.Exception)      '例外が発生した時の処理
            MessageBox.Show(ex.Message)
            Return False
        End Try
    End Function
#End Region

End Class
