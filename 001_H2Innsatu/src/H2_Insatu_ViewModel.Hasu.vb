Imports SkClasses.Common

''' <summary>
''' Rounding of the Excel formulas the printing writes (H2_Insatu_ViewModel.ExcelFormula.vb wraps "表題単位当り金額(...)" and
''' "明細金額(...)" formulas). The rules come from 005 (VB6_Innsatu.ConvertInnsatuDic.vb) as the nested dictionary
''' _dic定数("dic端数処理"), keyed "積算{n}" & rule name, n = the estimate number 1-4. Rounding codes are those of
''' the 端数処理 enum of 002: 0 四捨五入, 1 切り上げ, 2 切り捨て, 3 処理しない.
''' </summary>
Partial Public Class H2_Insatu_ViewModel

    ''' <summary>Reads the rounding rules of the estimate _dic定数("積算No") (1 when missing or out of 1-4) into the fields.</summary>
    Public Sub 端数処理計算式用変数取得(ByVal dic定数 As Dictionary(Of String, Object))
        Dim dic As New SkClasses.Common.Dictionary
        Dim dic端数処理 As Dictionary(Of String, Object) = TryCast(dic.ValueGet(dic定数, "dic端数処理", Nothing), Dictionary(Of String, Object))
        If dic端数処理 Is Nothing Then dic端数処理 = New Dictionary(Of String, Object)
        Dim int積算 As Integer = 1
        Dim obj積算No As Object = dic.ValueGet(dic定数, "積算No", 1)
        If IsNumeric(obj積算No) AndAlso CInt(obj積算No) >= 1 AndAlso CInt(obj積算No) <= 4 Then int積算 = CInt(obj積算No)
        Dim pre As String = "積算" & CStr(int積算)
        Dim get値 = Function(name As String) As Decimal
                        Dim v As Object = dic.ValueGet(dic端数処理, pre & name, "0")
                        If IsNumeric(v) Then Return CDec(v)
                        Return 0D
                    End Function

        直工_内訳表_R_Ｎ_丸め桁 = get値("直工_内訳表＜Ｎ_丸め桁")
        直工_内訳表_R_Ｎ_端数処理 = get値("直工_内訳表＜Ｎ_端数処理")
        直工_Ｎ_階層数 = get値("直工_Ｎ_階層数")
        直工_内訳表_L_Ｎ_丸め桁 = get値("直工_内訳表＞Ｎ_丸め桁")
        直工_内訳表_L_Ｎ_端数処理 = get値("直工_内訳表＞Ｎ_端数処理")
        直工_内訳表_R_Ｎ_表題端数処理 = get値("直工_内訳表＜Ｎ_表題端数処理")
        直工_内訳表_L_Ｎ_表題端数処理 = get値("直工_内訳表＞Ｎ_表題端数処理")
        共通仮設費_内訳表_R_Ｎ_表題端数処理 = get値("共通仮設費_内訳表＜Ｎ_表題端数処理")
        共通仮設費_内訳表_L_Ｎ_表題端数処理 = get値("共通仮設費_内訳表＞Ｎ_表題端数処理")
        特別単端表_明細丸め桁 = get値("特別単端表_明細丸め桁")
        特別単端表_明細端数処理 = get値("特別単端表_明細端数処理")
        特別単端表_表題端数処理 = get値("特別単端表_表題端数処理")
        特別単端表_表題有効桁 = get値("特別単端表_表題有効桁")
        標準単価表_明細丸め桁 = get値("標準単価表_明細丸め桁")
        標準単価表_明細端数処理 = get値("標準単価表_明細端数処理")
        標準単価表_表題端数処理 = get値("標準単価表_表題端数処理")
        標準単価表_表題有効桁 = get値("標準単価表_表題有効桁")
        施工パッケージ_明細丸め桁 = get値("施工パッケージ_明細丸め桁")
        施工パッケージ_明細端数処理 = get値("施工パッケージ_明細端数処理")
        施工パッケージ_表題端数処理 = get値("施工パッケージ_表題端数処理")
        施工パッケージ_表題有効桁 = get値("施工パッケージ_表題有効桁")
        機械運転単価表_明細丸め桁 = get値("機械運転単価表_明細丸め桁")
        機械運転単価表_明細端数処理 = get値("機械運転単価表_明細端数処理")
        機械運転単価表_表題端数処理 = get値("機械運転単価表_表題端数処理")
        機械運転単価表_表題有効桁 = get値("機械運転単価表_表題有効桁")
        共通仮設費_内訳表_R_Ｎ_丸め桁 = get値("共通仮設費_内訳表＜Ｎ_丸め桁")
        共通仮設費_内訳表_R_Ｎ_端数処理 = get値("共通仮設費_内訳表＜Ｎ_端数処理")
        共通仮設費_Ｎ_階層数 = get値("共通仮設費_Ｎ_階層数")
        共通仮設費_内訳表_L_Ｎ_丸め桁 = get値("共通仮設費_内訳表＞Ｎ_丸め桁")
        共通仮設費_内訳表_L_Ｎ_端数処理 = get値("共通仮設費_内訳表＞Ｎ_端数処理")
        端数処理_マイナス = get値("端数処理_マイナス")
    End Sub

    ''' <summary>
    ''' Wraps the formula str計算式 ("=RC[-1]*RC[-2]") in the Excel rounding function of the rule that fits:
    ''' str種類 "算定単位当たり" uses the title rule, "明細金額" the detail rule. The unit-price tables are told
    ''' by str親明細区分/str明細種別 naming them; common temporary costs (共通仮設) and direct costs split at the
    ''' level count Ｎ (levels below Ｎ use the ＜Ｎ rules). A title rule with significant digits (有効桁) rounds
    ''' to that many digits.
    ''' </summary>
    Public Sub 端数処理計算式(ByVal str種類 As String, ByVal str明細種別 As String, ByVal str親明細区分 As String,
                          ByVal int階層の深さ As Integer, ByRef str計算式 As String)
        Dim is表題 As Boolean = (str種類 = "算定単位当たり")
        Dim str区分 As String = If(str親明細区分, "") & " " & If(str明細種別, "")
        Dim dec丸め桁 As Decimal
        Dim dec端数処理 As Decimal
        Dim dec有効桁 As Decimal = 0D

        If str区分.Contains("特別単") Then
            dec丸め桁 = 特別単端表_明細丸め桁
            dec端数処理 = If(is表題, 特別単端表_表題端数処理, 特別単端表_明細端数処理)
            If is表題 Then dec有効桁 = 特別単端表_表題有効桁
        ElseIf str区分.Contains("標準単価") Then
            dec丸め桁 = 標準単価表_明細丸め桁
            dec端数処理 = If(is表題, 標準単価表_表題端数処理, 標準単価表_明細端数処理)
            If is表題 Then dec有効桁 = 標準単価表_表題有効桁
        ElseIf str区分.Contains("施工パッケージ") Then
            dec丸め桁 = 施工パッケージ_明細丸め桁
            dec端数処理 = If(is表題, 施工パッケージ_表題端数処理, 施工パッケージ_明細端数処理)
            If is表題 Then dec有効桁 = 施工パッケージ_表題有効桁
        ElseIf str区分.Contains("機械運転") Then
            dec丸め桁 = 機械運転単価表_明細丸め桁
            dec端数処理 = If(is表題, 機械運転単価表_表題端数処理, 機械運転単価表_明細端数処理)
            If is表題 Then dec有効桁 = 機械運転単価表_表題有効桁
        ElseIf str区分.Contains("共通仮設") Then
            Dim isR As Boolean = (int階層の深さ < 共通仮設費_Ｎ_階層数)
            dec丸め桁 = If(isR, 共通仮設費_内訳表_R_Ｎ_丸め桁, 共通仮設費_内訳表_L_Ｎ_丸め桁)
            If is表題 Then
                dec端数処理 = If(isR, 共通仮設費_内訳表_R_Ｎ_表題端数処理, 共通仮設費_内訳表_L_Ｎ_表題端数処理)
            Else
                dec端数処理 = If(isR, 共通仮設費_内訳表_R_Ｎ_端数処理, 共通仮設費_内訳表_L_Ｎ_端数処理)
            End If
        Else
            Dim isR As Boolean = (int階層の深さ < 直工_Ｎ_階層数)
            dec丸め桁 = If(isR, 直工_内訳表_R_Ｎ_丸め桁, 直工_内訳表_L_Ｎ_丸め桁)
            If is表題 Then
                dec端数処理 = If(isR, 直工_内訳表_R_Ｎ_表題端数処理, 直工_内訳表_L_Ｎ_表題端数処理)
            Else
                dec端数処理 = If(isR, 直工_内訳表_R_Ｎ_端数処理, 直工_内訳表_L_Ｎ_端数処理)
            End If
        End If

        Dim str関数 As String
        Select Case CInt(dec端数処理)
            Case 0 : str関数 = "ROUND"
            Case 1 : str関数 = "ROUNDUP"
            Case 2 : str関数 = "ROUNDDOWN"
            Case Else : Return
        End Select

        Dim str式 As String = If(str計算式, "")
        If str式.StartsWith("=") Then str式 = str式.Substring(1)
        If str式.Trim = "" Then Return
        If dec有効桁 > 0 Then
            str計算式 = "=IF((" & str式 & ")=0,0," & str関数 & "(" & str式 & "," & CInt(dec有効桁).ToString & "-1-INT(LOG10(ABS(" & str式 & ")))))"
        Else
            str計算式 = "=" & str関数 & "(" & str式 & "," & CInt(dec丸め桁).ToString & ")"
        End If
    End Sub

End Class
