' Derives percentage-style variables from four groups of measured values (K, R, Z, S) and writes
' them back into a string dictionary, as one method of the partial class H2_SP_Keisan. The
' caller's dicKoseiHosei_w values are parsed into a working object dictionary and combined with
' reference values from dicKoseiKijyun and the scalars P, P_2, Kr, Rr, Zr and Sr. Each result is
' rounded through SkStringMath.HasuSyori and stored with SkClasses.Common.Dictionary.ValueSet.
' Afterwards, any key not already present is appended to dicKoseiHosei_w as text.
Option Strict Off

Partial Public Class H2_SP_Keisan

    ''' <summary>
    ''' Requires dicKoseiHosei_w to hold K1–K3, R1–R4, Z1–Z4 and S1–S3, and dicKoseiKijyun to hold
    ''' the matching "r" keys; a missing key throws and is handled by the Catch below. The caller
    ''' sees results only through the entries this method adds to dicKoseiHosei_w.
    ''' </summary>
    Private Sub HensuKeisan_Cal_Sub(P_2 As Decimal, dicKoseiKijyun As Dictionary(Of String, Decimal),
                                    ByRef dicKoseiHosei_w As Dictionary(Of String, String),
                                    P As Decimal, K As String, R As String, Z As String, S As String,
                                    Kr As Decimal, Rr As Decimal, Zr As Decimal, Sr As Decimal)
        Try
            ' Works on a typed copy so the arithmetic can use Decimal, while the caller's
            ' dictionary stays text. A non-numeric or empty value becomes 0 here, so such an input
            ' counts as zero in every sum below.
            Dim dic As New Dictionary(Of String, Object)
            For Each pair As KeyValuePair(Of String, String) In dicKoseiHosei_w
                If Not IsNumeric(pair.Value) Then
                    dic.Add(pair.Key, 0)
                Else
                    dic.Add(pair.Key, CType(pair.Value, Decimal))
                End If
            Next

            Dim cStrMath = New SkClasses.Common.SkStringMath.SkStringMath
            Dim skDic = New SkClasses.Common.Dictionary
            skDic.ValueSet(dic, "P_2", P_2)

            ' Each CType reads the parsed copy, so a value like "abc" arrives as 0, not as an
            ' exception.
            Dim K1 = CType(dic("K1"), Decimal)
            Dim K2 = CType(dic("K2"), Decimal)
            Dim K3 = CType(dic("K3"), Decimal)
            Dim K1r As Decimal = dicKoseiKijyun("K1r")
            Dim K2r As Decimal = dicKoseiKijyun("K2r")
            Dim K3r As Decimal = dicKoseiKijyun("K3r")
            Dim R1 = CType(dic("R1"), Decimal)
            Dim R2 = CType(dic("R2"), Decimal)
            Dim R3 = CType(dic("R3"), Decimal)
            Dim R4 = CType(dic("R4"), Decimal)
            Dim R1r As Decimal = dicKoseiKijyun("R1r")
            Dim R2r As Decimal = dicKoseiKijyun("R2r")
            Dim R3r As Decimal = dicKoseiKijyun("R3r")
            Dim R4r As Decimal = dicKoseiKijyun("R4r")
            Dim Z1 = CType(dic("Z1"), Decimal)
            Dim Z2 = CType(dic("Z2"), Decimal)
            Dim Z3 = CType(dic("Z3"), Decimal)
            Dim Z4 = CType(dic("Z4"), Decimal)
            Dim Z1r As Decimal = dicKoseiKijyun("Z1r")
            Dim Z2r As Decimal = dicKoseiKijyun("Z2r")
            Dim Z3r As Decimal = dicKoseiKijyun("Z3r")
            Dim Z4r As Decimal = dicKoseiKijyun("Z4r")
            Dim S1 = CType(dic("S1"), Decimal)
            Dim S2 = CType(dic("S2"), Decimal)
            Dim S3 = CType(dic("S3"), Decimal)
            Dim S1r As Decimal = dicKoseiKijyun("S1r")
            Dim S2r As Decimal = dicKoseiKijyun("S2r")
            Dim S3r As Decimal = dicKoseiKijyun("S3r")

            Dim K1r_2 As Decimal
            Dim K2r_2 As Decimal
            Dim K3r_2 As Decimal
            ' P_2 is the divisor of every share below, so all of them fall back to 0 when it is
            ' zero instead of dividing by zero.
            If P_2 = 0 Then
                K1r_2 = 0
                K2r_2 = 0
                K3r_2 = 0
            Else
                ' Share of P·K1 relative to P_2, in percent, rounded to 3 places with the 四捨五入
                ' mode; e.g. P=200, K1=5, P_2=1000 gives 200·5/1000·100 = 100.
                K1r_2 = CType(cStrMath.HasuSyori("四捨五入", 3, (P * K1) / P_2 * 100), Decimal)
                K2r_2 = CType(cStrMath.HasuSyori("四捨五入", 3, (P * K2) / P_2 * 100), Decimal)
                K3r_2 = CType(cStrMath.HasuSyori("四捨五入", 3, (P * K3) / P_2 * 100), Decimal)
            End If
            skDic.ValueSet(dic, "K1r_2", K1r_2)
            skDic.ValueSet(dic, "K2r_2", K2r_2)
            skDic.ValueSet(dic, "K3r_2", K3r_2)

            Dim KXr As Decimal
            ' Both the reference sum and P_2 appear as divisors in the expression, so either being
            ' zero forces KXr to 0.
            If K1r + K2r + K3r = 0 Or P_2 = 0 Then
                KXr = 0
            Else
                ' Scales the group total by how far Kr departs from the reference sum; e.g. P=100,
                ' K1+K2+K3=10, Kr=12, K1r+K2r+K3r=10, P_2=200 gives 100·(10·(12/10−1))/200·100 =
                ' 100. When Kr equals the reference sum the result is 0.
                KXr = CType(
                    cStrMath.HasuSyori("四捨五入", 3,
                                       (P * ((K1 + K2 + K3) * (Kr / (K1r + K2r + K3r) - 1))) / P_2 * 100), Decimal)
            End If
            skDic.ValueSet(dic, "KXr", KXr)

            Dim R1r_2 As Decimal
            Dim R2r_2 As Decimal
            Dim R3r_2 As Decimal
            Dim R4r_2 As Decimal
            If P_2 = 0 Then
                R1r_2 = 0
                R2r_2 = 0
                R3r_2 = 0
                R4r_2 = 0
            Else
                R1r_2 = CType(cStrMath.HasuSyori("四捨五入", 3, (P * R1) / P_2 * 100), Decimal)
                R2r_2 = CType(cStrMath.HasuSyori("四捨五入", 3, (P * R2) / P_2 * 100), Decimal)
                R3r_2 = CType(cStrMath.HasuSyori("四捨五入", 3, (P * R3) / P_2 * 100), Decimal)
                R4r_2 = CType(cStrMath.HasuSyori("四捨五入", 3, (P * R4) / P_2 * 100), Decimal)
            End If
            skDic.ValueSet(dic, "R1r_2", R1r_2)
            skDic.ValueSet(dic, "R2r_2", R2r_2)
            skDic.ValueSet(dic, "R3r_2", R3r_2)
            skDic.ValueSet(dic, "R4r_2", R4r_2)

            Dim RXr As Decimal
            ' Same pattern as KXr, but with four R terms; the guard again checks both divisors.
            If R1r + R2r + R3r + R4r = 0 Or P_2 = 0 Then
                RXr = 0
            Else
                RXr = CType(
                    cStrMath.HasuSyori("四捨五入", 3,
                                       (P * ((R1 + R2 + R3 + R4) * (Rr / (R1r + R2r + R3r + R4r) - 1))) / P_2 *
                                       100), Decimal)
            End If
            skDic.ValueSet(dic, "RXr", RXr)

            Dim Z1r_2 As Decimal
            Dim Z2r_2 As Decimal
            Dim Z3r_2 As Decimal
            Dim Z4r_2 As Decimal
            If P_2 = 0 Then
                Z1r_2 = 0
                Z2r_2 = 0
                Z3r_2 = 0
                Z4r_2 = 0
            Else
                Z1r_2 = CType(cStrMath.HasuSyori("四捨五入", 3, (P * Z1) / P_2 * 100), Decimal)
                Z2r_2 = CType(cStrMath.HasuSyori("四捨五入", 3, (P * Z2) / P_2 * 100), Decimal)
                Z3r_2 = CType(cStrMath.HasuSyori("四捨五入", 3, (P * Z3) / P_2 * 100), Decimal)
                Z4r_2 = CType(cStrMath.HasuSyori("四捨五入", 3, (P * Z4) / P_2 * 100), Decimal)
            End If
            skDic.ValueSet(dic, "Z1r_2", Z1r_2)
            skDic.ValueSet(dic, "Z2r_2", Z2r_2)
            skDic.ValueSet(dic, "Z3r_2", Z3r_2)
            skDic.ValueSet(dic, "Z4r_2", Z4r_2)

            Dim ZXr As Decimal
            ' Same zero guard as RXr, here over the four Z reference values.
            If Z1r + Z2r + Z3r + Z4r = 0 Or P_2 = 0 Then
                ZXr = 0
            Else
                ZXr = CType(
                    cStrMath.HasuSyori("四捨五入", 3,
                                       (P * ((Z1 + Z2 + Z3 + Z4) * (Zr / (Z1r + Z2r + Z3r + Z4r) - 1))) / P_2 *
                                       100), Decimal)
            End If
            skDic.ValueSet(dic, "ZXr", ZXr)

            Dim S1r_2 As Decimal
            Dim S2r_2 As Decimal
            Dim S3r_2 As Decimal
            If P_2 = 0 Then
                S1r_2 = 0
                S2r_2 = 0
                S3r_2 = 0
            Else
                ' S uses three terms like K, with the same P/P_2 scaling and rounding.
                S1r_2 = CType(cStrMath.HasuSyori("四捨五入", 3, (P * S1) / P_2 * 100), Decimal)
                S2r_2 = CType(cStrMath.HasuSyori("四捨五入", 3, (P * S2) / P_2 * 100), Decimal)
                S3r_2 = CType(cStrMath.HasuSyori("四捨五入", 3, (P * S3) / P_2 * 100), Decimal)
            End If
            skDic.ValueSet(dic, "S1r_2", S1r_2)
            skDic.ValueSet(dic, "S2r_2", S2r_2)
            skDic.ValueSet(dic, "S3r_2", S3r_2)

            Dim SXr As Decimal
            If S1r + S2r + S3r = 0 Or P_2 = 0 Then
                SXr = 0
            Else
                SXr = CType(
                    cStrMath.HasuSyori("四捨五入", 3,
                                       (P * ((S1 + S2 + S3) * (Sr / (S1r + S2r + S3r) - 1))) / P_2 * 100), Decimal)
            End If
            skDic.ValueSet(dic, "SXr", SXr)

            Dim XXr As Decimal
            ' Remainder after subtracting every individual share and every correction term from
            ' 100; it is not rounded again, so it carries whatever rounding the 18 terms already
            ' had. If all shares are 0 (for example when P_2 = 0), XXr is 100.
            XXr = 100 - K1r_2 - K2r_2 - K3r_2 - KXr - R1r_2 - R2r_2 - R3r_2 - R4r_2 - RXr -
                  Z1r_2 - Z2r_2 - Z3r_2 - Z4r_2 - ZXr - S1r_2 - S2r_2 - S3r_2 - SXr

            skDic.ValueSet(dic, "XXr", XXr)

            ' Only keys absent from the caller's dictionary are added, so any input key (including
            ' one named like a result, e.g. "KXr") keeps its original text and is not overwritten.
            ' Non-numeric inputs therefore stay as their original strings. Since this loop runs
            ' last, an exception earlier leaves dicKoseiHosei_w unchanged.
            For Each item As KeyValuePair(Of String, Object) In dic
                If dicKoseiHosei_w.ContainsKey(item.Key) Then Continue For
                dicKoseiHosei_w.Add(item.Key, item.Value.ToString)
            Next
        Catch e As Exception
            ' Any failure, including a missing dictionary key, is logged to both the event log and
            ' the file log. It is then shown in a message box rather than rethrown, so the caller
            ' continues without the computed entries.
            myEventlog.WriteEntry(e.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(e.Message, EventLogEntryType.Warning, 1)
            System.Windows.MessageBox.Show("HensuKeisan_Cal_Sub に失敗しました。" & e.Message)
        End Try
    End Sub

End Class
