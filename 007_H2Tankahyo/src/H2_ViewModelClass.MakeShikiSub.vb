' Builds the displayed substitution formula for a cost estimate as WPF elements, adding symbols
' and fractions to StackPanels through MakeShikiKigo and MakeShikiBunsu and passing along a shared
' string dictionary whose "補正" and "式" entries gather correction notes and formula text.
' MakeShiki00 draws the stage 1–4 ratio block for one prefix letter, MakeShiki3 draws the
' 100-minus-rates row, and MakeShiki4 draws the result row. Values are read from the variable list
' by exact name through MakeShikiF1 (two fixed decimals) or MakeShikiF2 (thousands separators, up
' to four decimals), and both return an empty string when the name is absent. Each drawing method
' catches and logs its own exceptions.
Imports System.Data.SqlClient
Imports GrapeCity.Windows.SpreadGrid
Imports H2.Tankahyo.H2_TankahyouModel
Imports H2.Tankahyo.H2_TankahyouModel.H2_構造物データweb_DataTable
Imports H2.Tankahyo.H2_TankahyouModel.H2_構造物区分weg_DataTable
Imports H2.Tankahyo.H2_TankahyouModel.H2_工事データweb_DataTable
Imports H2.Tankahyo.H2_TankahyouModel.Tankahyo_CodeMasterTableAdapters
Imports H2.Tankahyo.H2_TankahyouModel.Tankahyo_SetteiTableAdapters
Imports H2.Tankahyo.H2_TankahyouModel.Tankahyou_KakeyoGrid_defaultTableAdapters
Imports H2.Tankahyo.H2_TankahyouModel.Tankahyou_SekisanKekkaTableAdapters
Imports H2.Tankahyo.H2_TankahyouModel.Wrkファイル出力Tableテーブル_BackupTableAdapters
Imports PropertyDSTableAdapters


Partial Public Class H2_ViewModelClass
    ''' <summary>
    ''' 共通　数式見積「代入数式」を作成する（1,2,3,4段目）
    ''' </summary>
    ''' <param name="stp01">    code/ BVItemの内容を表示するコントロール</param>
    ''' <param name="str">      str 変数を定義する文字[R.Z]</param>
    ''' <remarks></remarks>
    Private Sub MakeShiki00(ByVal stp01 As System.Windows.Controls.StackPanel, ByVal str As String,
                       ByVal lstTnkahyoHensu As List(Of Tankahyou_Hensu),
                       ByVal dicShiki_Hosei_Moji As Dictionary(Of String, String),
                       ByVal dic設定 As Dictionary(Of String, Object))
        ' Opens a parenthesis, then for stages 1 to 4 looks up the variable prefix+stage+"r"
        ' ("Z1r" to "Z4r" for prefix "Z"). Each stage that is found adds its rate over 100, times
        ' a price ratio and any correction factors. A missing stage is skipped entirely. After the
        ' loop the block is closed and multiplied by the overall rate over the sum of the stage
        ' rates, which str_不変部分 collects.
        Try
            Dim str_sub_hensu As String = ""
            Dim str_不変部分 As String = ""
            Dim str_Naibu As String = "("
            Dim str_Naibuue As String

            MakeShikiKigo(stp01, str_Naibu, dicShiki_Hosei_Moji)
            For i00 As Integer = 1 To 4
                Dim strショット名 As String = i00.ToString.Trim
                ' For str "R" and i00 2 this gives "R2r"; Trim on the Integer turns it into text.
                Dim str_Hensu As String = str + Trim(i00) + "r"
                str_sub_hensu = MakeShikiF1(str_Hensu, lstTnkahyoHensu, dicShiki_Hosei_Moji)
                ' An empty result means the variable is absent or could not be formatted, so
                ' nothing is drawn for that stage.
                If str_sub_hensu <> "" Then
                    ''足す
                    If str_不変部分 = "" Then
                        str_不変部分 = str_sub_hensu
                    Else
                        ' The plus sign is drawn only between found stages, never before the
                        ' first; with Z1r=30 and Z3r=70 the collected text becomes "30.00＋70.00".
                        str_不変部分 = str_不変部分 + "＋" + str_sub_hensu
                        MakeShikiKigo(stp01, " ＋ ", dicShiki_Hosei_Moji)
                    End If
                    ''分数
                    ''分子
                    If (gintSyanaiMode = 1) Then
                        ' In company mode with the 広島市 block-rounding setting, each stage term is
                        ' wrapped in "RoundDown(" … "カンマ5)". The opening and closing pieces use
                        ' the same three checks, so they stay paired.
                        If dic設定.ContainsKey("施工パッケージ計算ブロック端数処理") Then
                            If dic設定("施工パッケージ計算ブロック端数処理") = "広島市" Then
                                MakeShikiKigo(stp01, "RoundDown(", dicShiki_Hosei_Moji)
                            End If
                        End If
                    End If
                    ' Rate part of the stage term, e.g. "30.00" over "100".
                    MakeShikiBunsu(stp01, str_sub_hensu, "100", dicShiki_Hosei_Moji)
                    MakeShikiKigo(stp01, " × ", dicShiki_Hosei_Moji)
                    ''分母
                    If gblnEH公土研 = True AndAlso i00 = 1 AndAlso str = "Z" Then
                        ' Applies only to stage 1 of prefix "Z" with gblnEH公土研 on. When Z1_直接入力単価
                        ' exists, the ratio is the direct-input price over Z1T instead of Z1T_2
                        ' over Z1T.
                        If lstTnkahyoHensu.Where(Function(a) a.変数 = "Z1_直接入力単価").FirstOrDefault IsNot Nothing Then
                            str_Hensu = str & Trim(i00) & "_直接入力単価"
                            Dim str_直接入力単価 As String = MakeShikiF2(str_Hensu, lstTnkahyoHensu)
                            str_Hensu = str & Trim(i00) & "T"
                            Dim str_単価 As String = MakeShikiF2(str_Hensu, lstTnkahyoHensu)
                            MakeShikiBunsu(stp01, str_直接入力単価, str_単価, dicShiki_Hosei_Moji)

                            Dim itmタレパン処理時の基準加工寸法 As Tankahyou_Hensu = lstTnkahyoHensu.Where(Function(a) a.変数 = "Z1_タレパン処理時の基準加工寸法").FirstOrDefault
                            ' The size factor is drawn only when Z1_タレパン処理時の基準加工寸法 exists and its
                            ' value is numeric.
                            If IsNothing(itmタレパン処理時の基準加工寸法) = False Then
                                If IsNumeric(itmタレパン処理時の基準加工寸法.値) = True Then
                                    MakeShikiKigo(stp01, " × ", dicShiki_Hosei_Moji)

                                    ' When its 備考 mentions 個当り長さ, the factor is the reference
                                    ' input over the actual input; otherwise only the actual input
                                    ' value is shown as a multiplier.
                                    If Not String.IsNullOrEmpty(itmタレパン処理時の基準加工寸法.備考) AndAlso itmタレパン処理時の基準加工寸法.備考.Contains("個当り長さ") Then
                                        str_Hensu = str & Trim(i00) & "実数入力値_基準"
                                        Dim str_実数入力値_基準 As String = MakeShikiF2(str_Hensu, lstTnkahyoHensu)
                                        ' A blank reference value defaults to "1", so the fraction
                                        ' becomes 1 over the actual input.
                                        If String.IsNullOrWhiteSpace(str_実数入力値_基準) = True Then
                                            str_実数入力値_基準 = "1"
                                            str_Hensu = str & Trim(i00) & "実数入力値"
                                            Dim str_実数入力値 As String = MakeShikiF2(str_Hensu, lstTnkahyoHensu)
                                            MakeShikiBunsu(stp01, str_実数入力値_基準, str_実数入力値, dicShiki_Hosei_Moji)
                                        Else
                                            str_Hensu = str & Trim(i00) & "実数入力値_基準"
                                            str_実数入力値_基準 = MakeShikiF2(str_Hensu, lstTnkahyoHensu)
                                            str_Hensu = str & Trim(i00) & "実数入力値"
                                            Dim str_実数入力値 As String = MakeShikiF2(str_Hensu, lstTnkahyoHensu)
                                            MakeShikiBunsu(stp01, str_実数入力値_基準, str_実数入力値, dicShiki_Hosei_Moji)
                                        End If
                                    Else
                                        MakeShikiKigo(stp01, MakeShikiF2(str & Trim(i00) & "実数入力値", lstTnkahyoHensu), dicShiki_Hosei_Moji)
                                    End If
                                End If
                            End If
                        Else
                            ' Z1 without a direct-input price falls back to the usual T_2 over T
                            ' ratio.
                            str_Hensu = str & Trim(i00) & "T_2"
                            Dim str_T2 As String = MakeShikiF2(str_Hensu, lstTnkahyoHensu)
                            str_Hensu = str & Trim(i00) & "T"
                            Dim str_T As String = MakeShikiF2(str_Hensu, lstTnkahyoHensu)
                            MakeShikiBunsu(stp01, str_T2, str_T, dicShiki_Hosei_Moji)
                        End If
                    Else

                        ' All other stages and prefixes use the stage's T_2 value over its T
                        ' value, e.g. "R2T_2" over "R2T".
                        str_Hensu = str & Trim(i00) & "T_2"
                        Dim str_T2 As String = MakeShikiF2(str_Hensu, lstTnkahyoHensu)
                        str_Hensu = str & Trim(i00) & "T"
                        Dim str_T As String = MakeShikiF2(str_Hensu, lstTnkahyoHensu)
                        MakeShikiBunsu(stp01, str_T2, str_T, dicShiki_Hosei_Moji)
                    End If
                    If (gintSyanaiMode = 1) Then
                        If dic設定.ContainsKey("施工パッケージ計算ブロック端数処理") Then
                            If dic設定("施工パッケージ計算ブロック端数処理") = "広島市" Then
                                MakeShikiKigo(stp01, "カンマ5)", dicShiki_Hosei_Moji)
                            End If
                        End If
                    End If
                    ''補正 [施工量補正=1] => "施工量補正"
                    If lstTnkahyoHensu.Find(Function(x) x.変数.Contains(user_hosei_Value_name.施工量補正)) IsNot Nothing Then
                        ' The corrections below repeat for every drawn stage. Each uses the first
                        ' variable whose name contains the correction name. A value of 1 means no
                        ' correction, so nothing is drawn.
                        If lstTnkahyoHensu.Find(Function(x) x.変数.Contains(user_hosei_Value_name.施工量補正)).値 <> 1 Then
                            MakeShikiKigo(stp01, " × ", dicShiki_Hosei_Moji)
                            ' 施工量補正 enters as its reciprocal, 1 over the value, and its note is
                            ' written only once across stages. The "補正" key must already exist:
                            ' indexing a missing key throws, and the Catch then ends the formula
                            ' early.
                            MakeShikiBunsu(stp01, "1", MakeShikiF2("施工量補正", lstTnkahyoHensu), dicShiki_Hosei_Moji)
                            If dicShiki_Hosei_Moji("補正") Is Nothing OrElse Not dicShiki_Hosei_Moji("補正").Contains("施工量補正") Then
                                dicShiki_Hosei_Moji("補正") += " [施工量補正=" & lstTnkahyoHensu.Find(Function(x) x.変数.Contains(user_hosei_Value_name.施工量補正)).値 & "]"
                            End If
                        End If
                    End If

                    '' 締固め密度 => lstTnkahyoHensu.Find(Function(x) x.変数.Contains("締固め密度補正")).備考
                    If lstTnkahyoHensu.Find(Function(x) x.変数.Contains("締固め密度")) IsNot Nothing Then

                        ' An empty 備考 means no compaction correction. Otherwise 締固め密度補正計算 fills
                        ' the two Decimals passed by reference, and a nonzero result draws the
                        ' third argument over the second.
                        If lstTnkahyoHensu.Find(Function(x) x.変数.Contains("締固め密度")).備考 = "" Then

                        Else
                            Dim u1 As String = lstTnkahyoHensu.Find(Function(x) x.変数.Contains("締固め密度")).備考
                            Dim 川詰固め密度補正_2 As Decimal = 0
                            Dim 川詰固め密度補正_4 As Decimal = 0
                            If 締固め密度補正計算(u1, 川詰固め密度補正_4, 川詰固め密度補正_2) <> 0 Then
                                MakeShikiKigo(stp01, " × ", dicShiki_Hosei_Moji)
                                Dim s0 As String = MakeShikiF2(川詰固め密度補正_2)
                                Dim s1 As String = MakeShikiF2(川詰固め密度補正_4)
                                MakeShikiBunsu(stp01, s0, s1, dicShiki_Hosei_Moji)
                                ' The note text comes from the variable whose name contains
                                ' 締固め密度補正, a narrower match than the one used for the factor.
                                dicShiki_Hosei_Moji("補正") += " [締固め密度 " & lstTnkahyoHensu.Find(Function(x) x.変数.Contains("締固め密度補正")).備考 & "]"
                            End If
                        End If
                    End If

                    '' 厚み => 500mm
                    If lstTnkahyoHensu.Find(Function(x) x.変数.Contains("厚み補正")) IsNot Nothing Then
                        If lstTnkahyoHensu.Find(Function(x) x.変数.Contains("厚み補正")).備考 = "" Then

                        Else
                            Dim str2 As String = lstTnkahyoHensu.Find(Function(x) x.変数.Contains("厚み補正")).備考
                            Dim str2_5 As Decimal = 0
                            Dim str2_6 As Decimal = 0
                            ' Same pattern for thickness: 厚み補正計算 fills its second and third
                            ' arguments, and the fraction is the third over the second. The note
                            ' passes through 条件選択名数値項目編集 before it is appended.
                            If 厚み補正計算(str2, str2_6, str2_5) <> 0 Then
                                MakeShikiKigo(stp01, " × ", dicShiki_Hosei_Moji)
                                Dim s0 As String = MakeShikiF2(str2_5)
                                Dim s1 As String = MakeShikiF2(str2_6)

                                MakeShikiBunsu(stp01, s0, s1, dicShiki_Hosei_Moji)
                                dicShiki_Hosei_Moji("補正") += 条件選択名数値項目編集(" [厚み補正 " & lstTnkahyoHensu.Find(Function(x) x.変数.Contains("厚み補正")).備考 & "]")
                            End If
                        End If
                    End If

                    If lstTnkahyoHensu.Find(Function(x) x.変数.Contains(user_hosei_Value_name.散布量補正)) IsNot Nothing Then
                        ' 散布量補正 is shown as a plain multiplier rather than a fraction.
                        If lstTnkahyoHensu.Find(Function(x) x.変数.Contains(user_hosei_Value_name.散布量補正)).値 <> 1 Then
                            MakeShikiKigo(stp01, " × ", dicShiki_Hosei_Moji)
                            MakeShikiKigo(stp01, MakeShikiF2("散布量補正", lstTnkahyoHensu), dicShiki_Hosei_Moji)
                            dicShiki_Hosei_Moji("補正") += " [散布量補正=" & lstTnkahyoHensu.Find(Function(x) x.変数.Contains(user_hosei_Value_name.散布量補正)).値 & "]"
                        End If
                    End If

                    ' Find returns the first name containing 単価係数, which also matches names
                    ' containing 基準単価係数, so the item picked depends on list order.
                    Dim itmTankaKeisu As Tankahyou_Hensu = lstTnkahyoHensu.Find(Function(x) x.変数.Contains("単価係数"))
                    If itmTankaKeisu IsNot Nothing Then
                        Dim itmKijyunTankaKeisu As Tankahyou_Hensu = lstTnkahyoHensu.Find(Function(x) x.変数.Contains("基準単価係数"))
                        ' With a base coefficient that is neither 1 nor 0, the coefficient is
                        ' drawn over the base. A base of 0 goes to the plain-multiplier branch, so
                        ' 0 never becomes a denominator.
                        If itmKijyunTankaKeisu IsNot Nothing AndAlso itmKijyunTankaKeisu.値 <> 1 AndAlso itmKijyunTankaKeisu.値 <> 0 Then
                            MakeShikiKigo(stp01, " × ", dicShiki_Hosei_Moji)

                            Dim str_TankaKeisu As String = MakeShikiF2(itmTankaKeisu.値)
                            Dim str_KijyunTankaKeisu As String = MakeShikiF2(itmKijyunTankaKeisu.値)

                            MakeShikiBunsu(stp01, str_TankaKeisu, str_KijyunTankaKeisu, dicShiki_Hosei_Moji)
                            dicShiki_Hosei_Moji("補正") += " [単価係数=" & itmTankaKeisu.値 & "]"
                            dicShiki_Hosei_Moji("補正") += " [基準単価係数=" & itmKijyunTankaKeisu.値 & "]"
                        ElseIf itmTankaKeisu.値 <> 1 Then
                            ''単価係数
                            MakeShikiKigo(stp01, " × ", dicShiki_Hosei_Moji)
                            ' The plain multiplier is read by the exact name prefix+stage+"_単価係数"
                            ' (e.g. "Z2_単価係数"), and shows empty text when no variable has that
                            ' exact name.
                            MakeShikiKigo(stp01, MakeShikiF2(str & strショット名 & "_単価係数", lstTnkahyoHensu), dicShiki_Hosei_Moji)
                            dicShiki_Hosei_Moji("補正") += " [単価係数=" & lstTnkahyoHensu.Find(Function(x) x.変数.Contains("単価係数")).値 & "]"
                        End If
                    End If

                    If lstTnkahyoHensu.Find(Function(x) x.変数.Contains(user_hosei_Value_name.乳剤補正)) IsNot Nothing Then
                        If lstTnkahyoHensu.Find(Function(x) x.変数.Contains(user_hosei_Value_name.乳剤補正)).値 <> 1 Then
                            MakeShikiKigo(stp01, " × ", dicShiki_Hosei_Moji)
                            MakeShikiKigo(stp01, MakeShikiF2("乳剤補正", lstTnkahyoHensu), dicShiki_Hosei_Moji)
                            dicShiki_Hosei_Moji("補正") += " [乳剤補正=" & lstTnkahyoHensu.Find(Function(x) x.変数.Contains(user_hosei_Value_name.乳剤補正)).値 & "]"
                        End If
                    End If

                    If lstTnkahyoHensu.Find(Function(x) x.変数.Contains(user_hosei_Value_name.全明細補正)) IsNot Nothing Then
                        If lstTnkahyoHensu.Find(Function(x) x.変数.Contains(user_hosei_Value_name.全明細補正)).値 <> 1 Then
                            MakeShikiKigo(stp01, " × ", dicShiki_Hosei_Moji)
                            MakeShikiKigo(stp01, MakeShikiF2("全明細補正", lstTnkahyoHensu), dicShiki_Hosei_Moji)
                            ' The 全明細補正 note is appended only once, detected by its "[全明細補正"
                            ' marker.
                            If dicShiki_Hosei_Moji("補正") Is Nothing OrElse Not dicShiki_Hosei_Moji("補正").Contains("[全明細補正") Then
                                dicShiki_Hosei_Moji("補正") += " [全明細補正=" & lstTnkahyoHensu.Find(Function(x) x.変数.Contains(user_hosei_Value_name.全明細補正)).値 & "]"
                            End If
                        End If
                    End If

                    ' A per-stage coefficient kept in the dictionary itself under
                    ' prefix+"r"+stage+"係数" (e.g. "Zr1係数") is drawn with a "記号×;" prefix.
                    If dicShiki_Hosei_Moji.ContainsKey(str & "r" & Trim(i00) & "係数") Then
                        MakeShikiKigo(stp01, "記号×;" & dicShiki_Hosei_Moji(str & "r" & Trim(i00) & "係数"), dicShiki_Hosei_Moji)
                    End If
                End If
            Next
            MakeShikiKigo(stp01, "）", dicShiki_Hosei_Moji)
            MakeShikiKigo(stp01, " × ", dicShiki_Hosei_Moji)

            ' With several stages the sum is parenthesised, e.g. "(30.00＋70.00)". A single stage
            ' stays bare, and no stage leaves it empty.
            If str_不変部分.Contains("＋") Then
                str_Naibuue = "(" + str_不変部分 + ")"
            Else
                str_Naibuue = str_不変部分
            End If
            ''分子
            ''分母

            If (gintSyanaiMode = 1) Then
                If dic設定.ContainsKey("施工パッケージ計算ブロック端数処理") Then
                    If dic設定("施工パッケージ計算ブロック端数処理") = "広島市" Then
                        MakeShikiKigo(stp01, "RoundDown(", dicShiki_Hosei_Moji)
                    End If
                End If
            End If
            ' Overall fraction: prefix+"r" (e.g. "Zr") over the stage sum, wrapped in the same
            ' rounding guard as the stage terms.
            MakeShikiBunsu(stp01, MakeShikiF2(str + "r", lstTnkahyoHensu), str_Naibuue, dicShiki_Hosei_Moji)
            If (gintSyanaiMode = 1) Then
                If dic設定.ContainsKey("施工パッケージ計算ブロック端数処理") Then
                    If dic設定("施工パッケージ計算ブロック端数処理") = "広島市" Then
                        MakeShikiKigo(stp01, "カンマ5）", dicShiki_Hosei_Moji)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Failures are logged as warnings and swallowed. Elements already added to stp01 stay
            ' in place.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' 変換後数式の作成
    ''' </summary>
    ''' <param name="lstTnkahyoHensu"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MakeShikiF1(ByRef str As String,
                    ByVal lstTnkahyoHensu As List(Of Tankahyou_Hensu),
                    ByRef dicShiki_Hosei_Moji As Dictionary(Of String, String)) As String
        Try
            Dim str_GetValue As String = ""
            ' Finds the first variable whose name equals str exactly and formats it with two fixed
            ' decimals: 12.5 becomes "12.50" and 1234 becomes "1234.00", without separators. The
            ' dictionary parameter is not read.
            For Each itmTnk_Hensu1 In lstTnkahyoHensu
                If itmTnk_Hensu1.変数 = str Then
                    str_GetValue = Format(itmTnk_Hensu1.値, "##0.00")
                    Exit For
                End If
            Next
            Return str_GetValue
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' Callers treat "" as a missing variable, so an error here hides that stage or term.
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' 変換後数式の作成--値
    ''' </summary>
    ''' <param name="str値"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MakeShikiF2(ByRef str値 As String) As String
        Try
            Dim str_GetValue As String = ""
            ' Picks the format by whether the text has a period: "1234.50" becomes "1,234.5" (up
            ' to four decimals, trailing zeros dropped) and "1500" becomes "1,500".
            If InStr(str値, ".") <> 0 Then
                str_GetValue = Format(CDec(str値), "###,##0.####")
            Else
                str_GetValue = Format(CDec(str値), "###,##0")
            End If
            Return str_GetValue
        Catch ex As Exception
            ' Text CDec cannot convert yields "" instead of an error.
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' 変換後数式の作成
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MakeShikiF2(ByRef str As String,
                    ByVal lstTnkahyoHensu As List(Of Tankahyou_Hensu)) As String
        Try
            Dim str_GetValue As String = ""
            ' Exact-name lookup like MakeShikiF1 but with MakeShikiF2 formatting, so 0.95 shows as
            ' "0.95" and 1.00 as "1". An absent name returns "".
            For Each itmTnk_Hensu2 In lstTnkahyoHensu
                If itmTnk_Hensu2.変数 = str Then
                    If InStr(itmTnk_Hensu2.値, ".") <> 0 Then
                        str_GetValue = Format(itmTnk_Hensu2.値, "###,##0.####")
                    Else
                        str_GetValue = Format(itmTnk_Hensu2.値, "###,##0")
                    End If
                    Exit For
                End If
            Next
            Return str_GetValue
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' 共通　数式見積「代入数式」を作成する（5段目）
    ''' </summary>
    ''' <param name="stp">      code/ BVItemの内容を表示するコントロール</param>
    ''' <remarks></remarks>
    Private Sub MakeShiki3(ByVal stp As System.Windows.Controls.StackPanel,
                       ByVal lstTnkahyoHensu As List(Of Tankahyou_Hensu),
                       ByRef dicShiki_Hosei_Moji As Dictionary(Of String, String),
                       ByVal dic設定 As Dictionary(Of String, Object))
        Try
            ' The row is attached to stp only after all its parts are built, so a failure adds
            ' nothing to stp.
            Dim stack1 As New System.Windows.Controls.StackPanel
            MakeShikistpStyle(stack1, "H")
            MakeShikiKigo(stack1, "　　　　　＋ ", dicShiki_Hosei_Moji)
            ' Each of K, R, Z, S whose "r" variable exists is subtracted from 100. Kr=10, Rr=20
            ' and Sr=5 with no Zr give "(100 － 10.00 － 20.00 － 5.00)" over 100. The dic設定
            ' parameter is not used.
            Dim arrstr As String() = Split("K,R,Z,S", ",")
            Dim sumCalc As String = "100"
            For Each str_arr2 As String In arrstr
                Dim str As String = str_arr2 + "r"
                Dim v1 As String = MakeShikiF1(str, lstTnkahyoHensu, dicShiki_Hosei_Moji)
                If v1 <> "" Then
                    sumCalc = sumCalc + " － " + MakeShikiF1(str_arr2 + "r", lstTnkahyoHensu, dicShiki_Hosei_Moji)

                End If
            Next
            MakeShikiBunsu(stack1, "(" & sumCalc & ")", "100", dicShiki_Hosei_Moji)
            MakeShikiKigo(stack1, "｝", dicShiki_Hosei_Moji)

            stp.Children.Add(stack1)
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' 共通　数式見積「代入数式」を作成する（5段目）
    ''' </summary>
    ''' <param name="stp">      code/ BVItemの内容を表示するコントロール</param>
    ''' <remarks>　　　　　＋ ––––––––––––––––––––––––––––––––––––––––––––
    '''   （Ｋｋｒ）＋（Ｋｒｒ）－（Ｋｚｒ）－（Ｋｓｒ）</remarks>
    Private Sub MakeShiki4(ByVal stp As System.Windows.Controls.StackPanel,
                       ByVal lstTnkahyoHensu As List(Of Tankahyou_Hensu),
                       ByRef dicShiki_Hosei_Moji As Dictionary(Of String, String))
        Try
            ' Starts a new row and adds a line break to the "式" entry, then shows "＝", the P_2
            ' value and its unit label.
            Dim stack1 As New System.Windows.Controls.StackPanel
            Dim 円 As String
            MakeShikistpStyle(stack1, "H")
            dicShiki_Hosei_Moji("式") += vbCrLf
            MakeShikiKigo(stack1, "　　　　　＝ ", dicShiki_Hosei_Moji)
            ''分子
            MakeShikiKigo(stack1, MakeShikiF2("P_2", lstTnkahyoHensu), dicShiki_Hosei_Moji)
            円 = New SkClasses.Common.SkStringMath.SkStringData().PrmGet(gdicT040.Item("T040_0"), "A014", vbTab)
            ' The unit text comes from field A014 of the tab-separated gdicT040 entry "T040_0". It
            ' is reused for the supplied-goods term.
            MakeShikiKigo(stack1, "（円／" & 円 & "）", dicShiki_Hosei_Moji)
            ' The supplied-goods total is added once for each list item named 施工パッケージ明細金額_合計. Its
            ' sign is "＋" only when gstr支給品費設定 contains 支給品費; otherwise a full-width space takes
            ' its place.
            For Each itmTnk_Hensu2 In lstTnkahyoHensu
                If itmTnk_Hensu2.変数 = "施工パッケージ明細金額_合計" Then
                    If gstr支給品費設定.Contains("支給品費") Then
                        MakeShikiKigo(stack1, "＋", dicShiki_Hosei_Moji)
                    Else
                        MakeShikiKigo(stack1, "　", dicShiki_Hosei_Moji)
                    End If
                    MakeShikiKigo(stack1, MakeShikiF2("施工パッケージ明細金額_合計", lstTnkahyoHensu), dicShiki_Hosei_Moji)
                    MakeShikiKigo(stack1, "（円（支給品）／" & 円 & "）", dicShiki_Hosei_Moji)
                End If
            Next
            stp.Children.Add(stack1)
        Catch ex As Exception
            ' As in the other methods, the error is logged and swallowed, and stack1 is not
            ' attached if the failure came before that.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub
End Class
