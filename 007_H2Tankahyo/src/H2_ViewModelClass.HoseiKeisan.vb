Option Strict Off
Option Explicit On

''' <summary>
''' The density and thickness corrections of H2_ViewModelClass that their callers use and no file held. The condition
''' carries them as View_Hosyu_Jyoken writes them: "[締固め密度国_2.35:都_2.30]", "[厚み補正国_50:都_40]" (also with
''' "変数_" before the name); H2_SP_Keisan.get_選択項目パラメータ hands on the text after the name, e.g. "国_2.35:都_2.30".
''' </summary>
Partial Public Class H2_ViewModelClass

    ''' <summary>Reads the 国 and 都 values of a correction parameter; False when either is missing or no number.</summary>
    Private Shared Function 国都値取出(ByVal strPara As String, ByRef dec国 As Decimal, ByRef dec都 As Decimal) As Boolean
        dec国 = 0D
        dec都 = 0D
        If String.IsNullOrWhiteSpace(strPara) Then Return False
        Dim str As String = strPara.Replace("]", "")
        Dim p国 As Integer = str.IndexOf("国_")
        Dim p都 As Integer = str.IndexOf("都_")
        If p国 < 0 OrElse p都 < 0 Then Return False
        Dim str国 As String = str.Substring(p国 + 2)
        If str国.Contains(":") Then str国 = str国.Substring(0, str国.IndexOf(":"))
        Dim str都 As String = str.Substring(p都 + 2)
        If str都.Contains(":") Then str都 = str都.Substring(0, str都.IndexOf(":"))
        If Not IsNumeric(str国.Trim) OrElse Not IsNumeric(str都.Trim) Then Return False
        dec国 = CDec(str国.Trim)
        dec都 = CDec(str都.Trim)
        Return True
    End Function

    ''' <summary>
    ''' The compacted-density correction: dec国 and dec都 get the two densities of the parameter and the factor 都/国 is
    ''' returned (the fraction H2_ViewModelClass.MakeShikiSub shows). 0 when the parameter gives no two densities or 国 is 0.
    ''' </summary>
    Public Function 締固め密度補正計算(ByVal strPara As String, ByRef dec国 As Decimal, ByRef dec都 As Decimal) As Decimal
        If Not 国都値取出(strPara, dec国, dec都) OrElse dec国 = 0D Then Return 0D
        Return dec都 / dec国
    End Function

    ''' <summary>The thickness correction: as 締固め密度補正計算, with the two thicknesses (factor 都/国).</summary>
    Public Function 厚み補正計算(ByVal strPara As String, ByRef dec国 As Decimal, ByRef dec都 As Decimal) As Decimal
        If Not 国都値取出(strPara, dec国, dec都) OrElse dec国 = 0D Then Return 0D
        Return dec都 / dec国
    End Function

End Class
