' Computes a rounded quantity for record 042 by multiplying the row's U040_C010_数量 into the ByRef
' decC010 and rounding the product with settings taken from dic定数 under the key "計算設定" plus
' intL001. The parent row's U040_A006_区分 first fixes a default power-of-ten exponent and offset;
' for category A, 明細種別 and 階層の深さ read from strJishin also feed that choice. Rows dated on or after
' a cutoff literal may override those defaults through keys built from strA001, including a
' significant-figure mode. Any exception is logged and reported as a False return.
Option Explicit On
Imports H2.Innsatu.Settings_Innsatu
Imports H2.R010.ComFunc
Imports H2Classes.Model
Imports GrapeCity.Spreadsheet
Imports SkClasses
Imports SkClasses.Common.SkExceptions
Imports SkClasses.Common.SkStringMath
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkUtil

Imports Utility = SkClasses.WPF.Utility

Partial Public Class Innsatu_ViewModel

    ''' <summary>レコード042の数量計算</summary>
    Public Function Get_Rec042_SuuRyou_Keisan(ByVal dic定数 As Dictionary(Of String, Object),
                                              ByVal strJishin As String,
                                              ByVal recU000_U040 As Row_U000_U040,
                                              ByVal recU000_U040_Oya As Row_U000_U040,
                                              ByRef decC010 As Decimal,
                                              ByVal intL000 As Integer,
                                              ByVal intL001 As Integer,
                                              ByVal intL002 As Integer,
                                              ByVal strA001 As String) As Boolean
        ' decC010 is both input and output: the caller passes a factor, and on success it is
        ' replaced by U040_C010_数量 times that factor, rounded or not as chosen below. Each
        ' assignment to it is the last step of its branch, so an exception leaves the caller's
        ' value unchanged.
        Try
            Dim strPrm As New SkStringData
            Dim DicKeisanS As New Dictionary(Of String, Object)
            Dim strWk As String
            Dim strKJN As String
            Dim intKKD As Integer
            Dim intKTKH As Integer

            Dim intL010 As Integer
            Dim intL011 As Integer
            ' Stays 0 unless the settings carry I056; only the value 1 switches the default-path
            ' rounding of negative products to the symmetric Fix form.
            Dim intI056 As Integer = 0
            Dim decW_Ss As Decimal
            Dim decW_Hs As Decimal
            Dim fltW_Sbai As Single

            Dim SS As Decimal
            Dim HS As Decimal
            Dim intWK As Integer
            Dim strA04 As String
            Dim decW As Decimal

            ' Without a settings entry for intL001 no rounding is done and the plain product is
            ' returned at the outer Else.
            If dic定数.ContainsKey("計算設定" & intL001.ToString) Then
                DicKeisanS = dic定数("計算設定" & intL001.ToString)
                If DicKeisanS.ContainsKey("I056") Then
                    intI056 = CInt(DicKeisanS("I056"))
                End If
                ' This first pass only sets decW_Ss, the exponent, and decW_Hs, the offset added
                ' before truncation. Each stored value is negated, and a missing or unparseable
                ' key leaves the variable at 0, which with both at 0 means truncation to a whole
                ' number.
                Select Case recU000_U040_Oya.U040_A006_区分
                    Case "A"
                        '[明細種別]0x0:直接行オフセットA-K-4行 直工積上計算
                        strKJN = strPrm.PrmGet(strJishin, "明細種別")
                        ' If 階層の深さ is not an integer, intKKD stays 0 and is compared as depth 0.
                        strWk = strPrm.PrmGet(strJishin, "階層の深さ")
                        If Integer.TryParse(strWk, intKTKH) Then
                            intKKD = intKTKH
                        End If
                        ' A 明細種別 other than these two leaves both defaults at 0.
                        Select Case strKJN
                            Case "直工積上"
                                If DicKeisanS.ContainsKey("L010") Then
                                    strWk = CStr(DicKeisanS.Item("L010"))
                                Else
                                    strWk = ""
                                End If
                                ' A missing or non-numeric L010 gives 0, so only a depth of 0 or
                                ' less takes the I010/H011 pair and any positive depth takes
                                ' I015/H016.
                                Integer.TryParse(strWk, intL010)
                                Select Case intKKD
                                    Case Is <= intL010
                                        If DicKeisanS.ContainsKey("I010") Then
                                            strWk = CStr(DicKeisanS.Item("I010"))
                                        Else
                                            strWk = ""
                                        End If
                                        ' Example: I010 = "-2" gives decW_Ss = 2, so rounding
                                        ' happens at the hundredths. When parsing fails, decW_Ss
                                        ' keeps its earlier value.
                                        If Decimal.TryParse(strWk, decW) Then
                                            decW_Ss = -decW
                                        End If
                                        If DicKeisanS.ContainsKey("H011") Then
                                            strWk = CStr(DicKeisanS.Item("H011"))
                                        Else
                                            strWk = ""
                                        End If
                                        If Decimal.TryParse(strWk, decW) Then
                                            decW_Hs = -decW
                                        End If
                                    Case Is > intL010
                                        If DicKeisanS.ContainsKey("I015") Then
                                            strWk = CStr(DicKeisanS.Item("I015"))
                                        Else
                                            strWk = ""
                                        End If
                                        If Decimal.TryParse(strWk, decW) Then
                                            decW_Ss = -decW
                                        End If
                                        If DicKeisanS.ContainsKey("H016") Then
                                            strWk = CStr(DicKeisanS.Item("H016"))
                                        Else
                                            strWk = ""
                                        End If
                                        If Decimal.TryParse(strWk, decW) Then
                                            decW_Hs = -decW
                                        End If
                                End Select

                            ' Same shape as 直工積上, but driven by L011 and the I012/H013 or
                            ' I017/H018 pairs.
                            Case "共通仮設費"
                                If DicKeisanS.ContainsKey("L011") Then
                                    strWk = CStr(DicKeisanS.Item("L011"))
                                Else
                                    strWk = ""
                                End If
                                Integer.TryParse(strWk, intL011)
                                Select Case intKKD
                                    Case Is <= intL011
                                        If DicKeisanS.ContainsKey("I012") Then
                                            strWk = CStr(DicKeisanS.Item("I012"))
                                        Else
                                            strWk = ""
                                        End If
                                        If Decimal.TryParse(strWk, decW) Then
                                            decW_Ss = -decW
                                        End If
                                        If DicKeisanS.ContainsKey("H013") Then
                                            strWk = CStr(DicKeisanS.Item("H013"))
                                        Else
                                            strWk = ""
                                        End If
                                        If Decimal.TryParse(strWk, decW) Then
                                            decW_Hs = -decW
                                        End If
                                    Case Is > intL011
                                        If DicKeisanS.ContainsKey("I017") Then
                                            strWk = CStr(DicKeisanS.Item("I017"))
                                        Else
                                            strWk = ""
                                        End If
                                        If Decimal.TryParse(strWk, decW) Then
                                            decW_Ss = -decW
                                        End If
                                        If DicKeisanS.ContainsKey("H018") Then
                                            strWk = CStr(DicKeisanS.Item("H018"))
                                        Else
                                            strWk = ""
                                        End If
                                        If Decimal.TryParse(strWk, decW) Then
                                            decW_Hs = -decW
                                        End If
                                End Select
                        End Select

                    ' Categories B, C and J ignore 明細種別 and depth and read one fixed pair each.
                    Case "B"
                        '[明細種別]0x0:直接行オフセットB-K-4行 直接仮設費計算
                        If DicKeisanS.ContainsKey("I020") Then
                            strWk = CStr(DicKeisanS.Item("I020"))
                        Else
                            strWk = ""
                        End If
                        If Decimal.TryParse(strWk, decW) Then
                            decW_Ss = -decW
                        End If
                        If DicKeisanS.ContainsKey("H021") Then
                            strWk = CStr(DicKeisanS.Item("H021"))
                        Else
                            strWk = ""
                        End If
                        If Decimal.TryParse(strWk, decW) Then
                            decW_Hs = -decW
                        End If
                    Case "C"
                        '[明細種別]0x0:直接行オフセットC-K-4行 役務費計算
                        If DicKeisanS.ContainsKey("I030") Then
                            strWk = CStr(DicKeisanS.Item("I030"))
                        Else
                            strWk = ""
                        End If
                        If Decimal.TryParse(strWk, decW) Then
                            decW_Ss = -decW
                        End If
                        If DicKeisanS.ContainsKey("H031") Then
                            strWk = CStr(DicKeisanS.Item("H031"))
                        Else
                            strWk = ""
                        End If
                        If Decimal.TryParse(strWk, decW) Then
                            decW_Hs = -decW
                        End If

                    Case "J"
                        '[明細種別]0x0:計上行計算
                        If DicKeisanS.ContainsKey("I040") Then
                            strWk = CStr(DicKeisanS.Item("I040"))
                        Else
                            strWk = ""
                        End If
                        If Decimal.TryParse(strWk, decW) Then
                            decW_Ss = -decW
                        End If
                        If DicKeisanS.ContainsKey("H041") Then
                            strWk = CStr(DicKeisanS.Item("H041"))
                        Else
                            strWk = ""
                        End If
                        If Decimal.TryParse(strWk, decW) Then
                            decW_Hs = -decW
                        End If
                End Select
                Select Case recU000_U040_Oya.U040_A006_区分
                    Case "A", "B", "C", "J"
                        ' Rows dated on or after the cutoff literal may override the defaults with
                        ' the keys "BM-" and "BH-" followed by strA001; earlier rows always use
                        ' the defaults.
                        If recU000_U040.U040_D000_対象年月日 >= #8/1/2011# Then
                            strA04 = strA001
                            intWK = 0
                            If DicKeisanS.ContainsKey("BM-" & strA04) Then
                                strWk = CStr(DicKeisanS.Item("BM-" & strA04))
                            Else
                                strWk = ""
                            End If
                            ' The BM- value is negated into SS like the defaults. Each missing or
                            ' unparseable key adds one to intWK and falls back to its default.
                            If Decimal.TryParse(strWk, decW) Then
                                SS = -decW
                            Else
                                intWK += 1
                                SS = decW_Ss
                            End If
                            If DicKeisanS.ContainsKey("BH-" & strA04) Then
                                strWk = CStr(DicKeisanS.Item("BH-" & strA04))
                            Else
                                strWk = ""
                            End If

                            ' Unlike BM-, the BH- value is used as stored, without negation.
                            If Decimal.TryParse(strWk, decW) Then
                                HS = decW
                            Else
                                intWK += 1
                                HS = decW_Hs
                            End If
                            ' intWK = 2 means neither override applied, so the same I056-aware
                            ' rounding as the earlier-date path is used. If only one key applied,
                            ' the branches below mix it with the other default and always round
                            ' negatives symmetrically.
                            If intWK = 2 Then
                                If (recU000_U040.U040_C010_数量 * decC010 < 0) AndAlso (intI056 = 1) Then
                                    ' Example with decW_Ss = 2, decW_Hs = 0.5 and product -12.345:
                                    ' Fix(-1234.5 - 0.5) = -1235, giving -12.35. The Int form
                                    ' below would give Int(-1234.5 + 0.5) = -1234, giving -12.34.
                                    decC010 = Fix((recU000_U040.U040_C010_数量 * decC010 * (Math.Pow(10, CDbl(decW_Ss)))) - CDbl(decW_Hs)) / (Math.Pow(10, CDbl(decW_Ss)))
                                Else
                                    decC010 = Int((recU000_U040.U040_C010_数量 * decC010 * (Math.Pow(10, CDbl(decW_Ss)))) + CDbl(decW_Hs)) / (Math.Pow(10, CDbl(decW_Ss)))
                                End If

                            Else
                                ' An SS of -10 or less selects significant-figure rounding with
                                ' Abs(SS) - 10 digits instead of a fixed decimal position.
                                If SS <= New Decimal(-10) Then
                                    ' A zero product is handled apart because the logarithm below
                                    ' is undefined for zero.
                                    If (recU000_U040.U040_C010_数量 * decC010 = 0) Then
                                        decC010 = 0
                                    Else
                                        decW = CDec(recU000_U040.U040_C010_数量 * decC010)
                                        ' The scale is 10 to the power of the digit count minus
                                        ' the floor of log10 of the absolute product, and it is
                                        ' held as a Single. Example: BM = 13 gives 3 digits; for
                                        ' 0.012345 the floor is -2, so the scale is 10^5, and with
                                        ' BH = 0.5 the result is Int(1234.5 + 0.5) / 10^5 =
                                        ' 0.01235.
                                        fltW_Sbai = CSng(Math.Pow(10, (Math.Abs(SS) - New Decimal(10)) - Int(Math.Log(CDbl(Math.Abs(decW))) / Math.Log(10))))
                                        If (recU000_U040.U040_C010_数量 * decC010 < 0) Then
                                            ' Negative products are shifted down by HS and
                                            ' truncated toward zero with Fix, so they mirror the
                                            ' rounding of positives.
                                            decC010 = Fix((recU000_U040.U040_C010_数量 * decC010 * fltW_Sbai) - CSng(HS)) / fltW_Sbai
                                        Else
                                            decC010 = Int((recU000_U040.U040_C010_数量 * decC010 * fltW_Sbai) + CSng(HS)) / fltW_Sbai
                                        End If
                                    End If
                                Else
                                    If (recU000_U040.U040_C010_数量 * decC010 < 0) Then
                                        ' Fixed-position rounding by SS. Example: SS = 1, HS = 0.5
                                        ' and product 3.14 give Int(31.4 + 0.5) / 10 = 3.1.
                                        decC010 = Fix((recU000_U040.U040_C010_数量 * decC010 * (Math.Pow(10, CDbl(SS)))) - CDbl(HS)) / (Math.Pow(10, CDbl(SS)))
                                    Else
                                        decC010 = Int((recU000_U040.U040_C010_数量 * decC010 * (Math.Pow(10, CDbl(SS)))) + CDbl(HS)) / (Math.Pow(10, CDbl(SS)))
                                    End If
                                End If
                            End If
                        Else
                            ' For earlier-dated rows, negative products use symmetric Fix rounding
                            ' only when I056 is 1. Otherwise Int floors them, so -12.345 with
                            ' exponent 2 and offset 0 becomes -12.35, whereas Fix would give
                            ' -12.34.
                            If (recU000_U040.U040_C010_数量 * decC010 < 0) AndAlso
                                intI056 = 1 Then
                                decC010 = Fix((recU000_U040.U040_C010_数量 * decC010 * (Math.Pow(10, CDbl(decW_Ss)))) - CDbl(decW_Hs)) / (Math.Pow(10, CDbl(decW_Ss)))
                            Else
                                decC010 = Int((recU000_U040.U040_C010_数量 * decC010 * (Math.Pow(10, CDbl(decW_Ss)))) + CDbl(decW_Hs)) / (Math.Pow(10, CDbl(decW_Ss)))
                            End If
                        End If
                    ' Categories outside A, B, C and J skip rounding and return the plain product.
                    Case Else
                        decC010 = recU000_U040.U040_C010_数量 * decC010
                End Select
            Else
                decC010 = recU000_U040.U040_C010_数量 * decC010
            End If

            Return True
        Catch ex As System.Exception
            ' The exception message is written as a warning to the event log and then to the file
            ' log, and False tells the caller the quantity was not computed.
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

End Class
