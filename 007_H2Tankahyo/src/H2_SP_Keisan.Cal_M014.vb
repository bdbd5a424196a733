' Computes an adjusted quantity from decC014 using an optional expression in strM014 and a
' percentage rate taken from strM900's parameters, with rounding applied at up to two stages. The
' rate name is chosen from the prefix of the stripped strA001 code, and the spTanka parameter
' decides whether the rate is applied at all. When strM014 has text, it may carry a rounding
' wrapper with a digit count. Its inner arithmetic is evaluated left to right against decC014 and
' rounded with SkStringMath.HasuSyori, then multiplied by the rate. When a rate name exists,
' HasuKeisan then applies the configured rounding. Any exception is logged, shown in a message box
' and turned into 0.
Option Explicit On
Imports System.Text.RegularExpressions
Imports SkClasses.Common
Imports SkClasses.Common.SkStringMath

Partial Public Class H2_SP_Keisan

    ''' <summary>
    ''' C014(数量)の工区オプションの多段の端数処理の中に計算があればされる
    ''' </summary>
    ''' <remarks>2021/07/19  追加</remarks>
    Public Function Cal_M014(ByVal strM014 As String, ByVal decC014 As Decimal, ByVal strM900 As String, ByVal dic設定 As Dictionary(Of String, Object), ByVal strA001 As String) As Decimal
        ' Created only when a rounding mode was parsed from strM014.
        Dim s As SkClasses.Common.SkStringMath.SkStringMath = Nothing
        Dim bolGenkaSetting As Boolean = False
        Dim intHasu As Integer = 0
        Dim strHasusyori As String = String.Empty

        Dim bolHasuZero As Boolean = False
        Dim strHendo As String
        ' A value above zero sends rounding to the significant-digits overload of HasuSyori
        ' instead of the decimal-places one.
        Dim intAriKeta As Integer = 0
        Try
            Dim strARate As String = ""
            Dim cvm As New H2_ViewModelClass
            ' D0M is tested before D0 because D0M codes also start with D0. Any other prefix
            ' leaves strARate empty, which skips the configured rounding at the end.
            strA001 = cvm.コード_先頭3バイト削除(strA001)
            If strA001.StartsWith("D0M") Then
                strARate = "施工Ｐ_賃料_明細_単価_端数処理"
            ElseIf strA001.StartsWith("D0") Then
                strARate = "施工Ｐ_明細_単価_端数処理"
            End If


            Dim decKeisan3 As Decimal = 0
            Dim decHasuResult As Decimal
            '計算設定参照
            Dim stringHasuMode As String = CType(dic設定("計算設定_端数処理"), String)
            Dim intAfterPointKeta As Integer = 0
            Dim stringHasuCal As String = ""
            Dim stringShousu As String = ""
            Dim hasuKZ As New H2.Kihon.HasuKeisan
            Dim dec掛額率 As Decimal = 1
            Dim strKatori As String
            Dim strKzkatu As String
            Dim strSpTanka As String = Me.skData.PrmGet(strM900, "spTanka")
            ' The rate is ignored only for these two spTanka values when GetBukaNen returns less
            ' than 20190401.
            If strSpTanka = "見積単価" OrElse strSpTanka = "直接単価入力" Then
                If GetBukaNen(dic設定) < 20190401 Then
                    bolGenkaSetting = True
                Else
                    bolGenkaSetting = False
                End If
            Else
                bolGenkaSetting = False
            End If
            If bolGenkaSetting = False AndAlso IsNumeric(Me.skData.PrmGet(strM900, "率掛額率")) Then
                ' The parameter is a percentage, so "80" gives a multiplier of 0.8.
                dec掛額率 = CDec(Me.skData.PrmGet(strM900, "率掛額率")) / 100D
            End If
            If String.IsNullOrWhiteSpace(strM014) Then
                If dec掛額率 = 1 Then
                    Return decC014
                Else
                    If String.IsNullOrWhiteSpace(strA001) OrElse String.IsNullOrWhiteSpace(strARate) Then
                        decKeisan3 = decC014 * dec掛額率
                        ' Trims long results to 6 decimals, so 3.3333333333333333 (18 characters)
                        ' becomes 3.333333.
                        If decKeisan3.ToString().Length > 16 Then
                            decKeisan3 = Math.Round(decKeisan3, 6)
                        End If
                        Return decKeisan3
                    Else
                        decKeisan3 = decC014 * dec掛額率
                        ' A True result returns decHasuResult exactly as the helper produced it.
                        ' Otherwise it is trimmed in the same way as the branch above.
                        If hasuKZ.端数処理計算with設定値(strARate, decKeisan3,
                                 stringHasuMode, intAfterPointKeta, decHasuResult, stringHasuCal, stringShousu) = True Then

                        Else
                            If String.IsNullOrWhiteSpace(stringHasuCal) = False Then
                            End If
                            If decHasuResult.ToString().Length > 16 Then
                                decHasuResult = Math.Round(decHasuResult, 6)
                            End If
                        End If
                        Return decHasuResult
                    End If
                End If
            Else
                ' For a converted form such as 四捨五入(X,2), the text between the first comma and the
                ' next comma or ")" becomes intHasu, here 2. Text that is not an integer gives 0.
                If strM014.Contains("(") Then
                    strM014 = Me.skData.KeywordHenkanToKey(strM014)

                    If strM014.Contains(",") AndAlso strM014.Contains(")") Then
                        strKatori = strM014.Substring(strM014.IndexOf(",") + 1)
                        If strKatori.Contains(",") Then
                            strKatori = strKatori.Substring(0, strKatori.IndexOf(","))
                        Else
                            strKatori = strKatori.Substring(0, strKatori.IndexOf(")"))
                        End If
                        If Integer.TryParse(strKatori.Trim(), intHasu) = False Then
                            intHasu = 0
                        End If
                        If strM014.StartsWith("切り捨て") Then
                            strHasusyori = "切り捨て"
                        ElseIf strM014.StartsWith("四捨五入") Then
                            strHasusyori = "四捨五入"
                        ElseIf strM014.StartsWith("切り上げ") Then
                            strHasusyori = "切り上げ"
                        ElseIf strM014.StartsWith("有効桁") Then
                            ' In the 有効桁 form the number counts significant digits, and the mode
                            ' comes from the first quoted text, so 有効桁(X,3,'切り上げ') gives 3 digits
                            ' with 切り上げ. Any other quoted word clears the mode, and then no
                            ' rounding happens.
                            intAriKeta = intHasu
                            If strM014.Contains("'") Then
                                strKzkatu = strM014.Substring(strM014.IndexOf("'") + 1)
                                strKzkatu = strKzkatu.Substring(0, strKzkatu.IndexOf("'"))
                            Else
                                strKzkatu = String.Empty
                            End If

                            If strKzkatu = "切り捨て" OrElse strKzkatu = "四捨五入" OrElse strKzkatu = "切り上げ" Then
                                strHasusyori = strKzkatu
                            Else
                                strHasusyori = String.Empty
                            End If
                        End If

                        ' Only the expression between "(" and the first comma is kept for
                        ' evaluation.
                        strM014 = strM014.Substring(strM014.IndexOf("(") + 1)
                        strM014 = strM014.Substring(0, strM014.IndexOf(",")).Trim()
                    End If
                End If
                ' Removing quotes, the 明細単価 token and spaces turns "明細単価 * 1.1" into "*1.1", which
                ' is then applied to decC014.
                strM014 = Replace(strM014, "'", "")
                strM014 = Replace(strM014, "明細単価", "")
                strM014 = Replace(strM014, " ", "")

                Dim strM014_Sign As String = ""
                Dim strM014_Num As String = ""
                '2024/02/08 PCでM014に%×%の計算式を渡した時、100*100%みたいな計算が出るため変更
                Dim strM014_Regex As String = "^\d+(\.\d+)?([+-/*]\d+(\.\d+)?)+$"
                ' True only for a string that starts with a number and is followed by one or more
                ' operator-number pairs, such as "5*2".
                Dim bolM014 As Boolean = System.Text.RegularExpressions.Regex.IsMatch(strM014, strM014_Regex)

                ' Digits and dots build up the pending number. Any other character settles that
                ' number using the previous operator and then becomes the next operator. There is
                ' no precedence: with decC014 = 10, "*2+3" gives 23. Dividing by zero throws and
                ' ends in the Catch.
                For i As Integer = 0 To strM014.Length - 1
                    If Not IsNumeric(strM014.Substring(i, 1)) And strM014.Substring(i, 1) <> "." Then
                        If Not String.IsNullOrWhiteSpace(strM014_Num) Then
                            If strM014_Sign = "+" Then
                                decC014 = decC014 + CDec(strM014_Num)
                            ElseIf strM014_Sign = "-" Then
                                decC014 = decC014 - CDec(strM014_Num)
                            ElseIf strM014_Sign = "*" Then
                                decC014 = decC014 * CDec(strM014_Num)
                            ElseIf strM014_Sign = "/" Then
                                decC014 = decC014 / CDec(strM014_Num)
                            ElseIf bolM014 = True AndAlso strM014_Sign = "" Then
                                If decC014 <> CDec(strM014_Num) Then
                                    decC014 = strM014_Num
                                End If
                            Else
                                System.Windows.MessageBox.Show("M014の計算式が対応できません⇒" & strM014)
                            End If
                        End If
                        strM014_Sign = strM014.Substring(i, 1)
                        strM014_Num = ""
                    Else
                        strM014_Num = strM014_Num & strM014.Substring(i, 1)
                    End If
                Next
                ' The last number is applied here. A bare number with no operator, such as "7",
                ' replaces decC014 outright.
                If Not String.IsNullOrWhiteSpace(strM014_Num) Then
                    If strM014_Sign = "+" Then
                        decC014 = decC014 + CDec(strM014_Num)
                    ElseIf strM014_Sign = "-" Then
                        decC014 = decC014 - CDec(strM014_Num)
                    ElseIf strM014_Sign = "*" Then
                        decC014 = decC014 * CDec(strM014_Num)
                    ElseIf strM014_Sign = "/" Then
                        decC014 = decC014 / CDec(strM014_Num)
                    ElseIf IsNumeric(strM014_Num) Then
                        decC014 = CDec(strM014_Num)
                    End If
                End If

                ' Rounding from the wrapper happens after the arithmetic and before the rate
                ' multiplier.
                If String.IsNullOrWhiteSpace(strHasusyori) = False Then
                    If s Is Nothing Then
                        s = New SkClasses.Common.SkStringMath.SkStringMath
                    End If
                    If intAriKeta > 0 Then
                        decC014 = s.HasuSyori("", strHasusyori, intAriKeta, decC014)
                    Else
                        decC014 = s.HasuSyori(strHasusyori, intHasu, decC014)
                    End If
                End If


                ' Without a rate, a code or a rate name, the product is returned with no further
                ' rounding.
                If dec掛額率 = 1 OrElse String.IsNullOrWhiteSpace(strA001) OrElse String.IsNullOrWhiteSpace(strARate) Then
                    Return decC014 * dec掛額率
                Else
                    decKeisan3 = decC014 * dec掛額率
                    If hasuKZ.端数処理計算with設定値(strARate, decKeisan3,
                             stringHasuMode, intAfterPointKeta, decHasuResult, stringHasuCal, stringShousu) = True Then

                    Else
                        If String.IsNullOrWhiteSpace(stringHasuCal) = False Then
                        End If
                    End If
                    ' Unlike the empty-strM014 branch, decHasuResult is not trimmed to 6 decimals
                    ' here.
                    Return decHasuResult
                End If
            End If

        Catch ex As Exception
            ' Return Nothing on a Decimal function yields 0, so callers cannot tell a failure
            ' apart from a zero quantity.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            System.Windows.MessageBox.Show(ex.Message)
            Return Nothing
        End Try

    End Function
End Class
