Option Strict Off
Imports H2Classes.Model
Imports SkClasses.Common.SkStringMath

''' <summary>
''' Members of H2_Insatu_ViewModelHyoji that its pieces and the windows call and no file held: one line of a
''' lower-level unit-price table, the level check of a 工種別内訳 template and the Hiroshima cover preview.
''' </summary>
Partial Public Class H2_Insatu_ViewModelHyoji

    ''' <summary>
    ''' Adds one line of a table (strRecNo, the line index from the table's 明細レコード番号) to the rows to print
    ''' (dicKaiso_Hyo): its hierarchy entry with 親レコードID set to the table's line (the 親レコードID of
    ''' strrecItiran_Value's table, or the table line itself) and the level name strKaisoData appended. A line
    ''' already listed gets the next free key after its index (index + n/1000, counted in intGyo), so repeated
    ''' lines keep their order. Lines not in dicKaiso (not chosen for output) and empty numbers are skipped.
    ''' </summary>
    Private Function G2_GetAtaiData_Tanhyou_下位階層_Sub(ByRef intRec As Integer, ByRef intGyo As Integer, strrecItiran_Value As String,
                                                       strLevel_Cyokuko As String, strLevel_Keihi As String, strRecNo As String,
                                                       strTokusyunaYoshiki As String, recTemplateProperty As TemplateProperty,
                                                       dicKaiso As Dictionary(Of Decimal, String), dicHyo As Dictionary(Of Decimal, String),
                                                       dicKaiso_Hyo As Dictionary(Of Decimal, String), dicA004 As Dictionary(Of String, String),
                                                       lstU000_U040_Kijyun As List(Of Row_U000_U040), ByRef strKaisoData As String,
                                                       ByRef dic内数 As Dictionary(Of String, Decimal), ByRef int表末1No As Integer,
                                                       lstU000_U040_Taisyo As List(Of Row_U000_U040), dicL002_L003 As Dictionary(Of Integer, Integer),
                                                       ByRef DsSekkeisyo As DataSet_Sekkeisyo, ByRef DsSagyo As DataSet_Sagyo,
                                                       dicItiran As Dictionary(Of Decimal, String), recGI_U0_00U040_Kijyun_Heder As Row_U000_U040) As Boolean
        Try
            Dim sk As New SkStringData
            Dim decRec As Decimal
            If String.IsNullOrWhiteSpace(strRecNo) OrElse Not Decimal.TryParse(strRecNo.Trim, decRec) Then Return True
            If Not dicKaiso.ContainsKey(decRec) Then Return True

            Dim strOya As String = sk.PrmGet(dicKaiso(decRec), "親レコードID")
            Dim strVal As String = dicKaiso(decRec)
            If String.IsNullOrEmpty(strOya) Then strVal = sk.PrmSet(strVal, "親レコードID=" & sk.PrmGet(strrecItiran_Value, "親レコードID"))
            Dim decKey As Decimal = decRec
            While dicKaiso_Hyo.ContainsKey(decKey)
                intGyo += 1
                decKey = decRec + intGyo / 1000D
            End While
            dicKaiso_Hyo.Add(decKey, strVal & If(strKaisoData, ""))
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks the levels of a 工種別内訳 template (the number before "_" of each setting; blank settings are not
    ''' checked): for 直接工事費 and for 経費明細 each, the grand total (大計) must be taken at a level above or at the
    ''' middle total (中計) and the middle total above or at the subtotal (小計) (a smaller number is a higher level; the
    ''' page-break levels are passed along and not checked). A broken rule is shown and gives False.
    ''' </summary>
    Private Function 工種別内訳設定値チェック(strKaipege As String, strKeiHmeikaipege As String,
                                           strSyoKeisanTarget As String, strKeiHmeiSyoKeisanTarget As String,
                                           strTyuKeisanTarget As String, strKeiHmeiTyuKeisanTarget As String,
                                           strDaiKeisanTarget As String, strKeiHmeiDaiKeisanTarget As String) As Boolean
        Dim lvl = Function(s As String) As Integer
                      Dim n As Integer
                      If Integer.TryParse(Split(If(s, "").Trim, "_")(0), n) Then Return n
                      Return -1
                  End Function
        Dim check = Function(strName As String, kai As String, syo As String, tyu As String, dai As String) As String
                        Dim iSyo = lvl(syo), iTyu = lvl(tyu), iDai = lvl(dai)
                        If iDai > -1 AndAlso iTyu > -1 AndAlso iDai > iTyu Then Return strName & "で大計をとるレベルは中計をとるレベル以上（上位）にしてください。"
                        If iTyu > -1 AndAlso iSyo > -1 AndAlso iTyu > iSyo Then Return strName & "で中計をとるレベルは小計をとるレベル以上（上位）にしてください。"
                        If iDai > -1 AndAlso iSyo > -1 AndAlso iDai > iSyo Then Return strName & "で大計をとるレベルは小計をとるレベル以上（上位）にしてください。"
                        Return ""
                    End Function
        Dim strMsg As String = check("直接工事費", strKaipege, strSyoKeisanTarget, strTyuKeisanTarget, strDaiKeisanTarget)
        If strMsg = "" Then strMsg = check("経費明細", strKeiHmeikaipege, strKeiHmeiSyoKeisanTarget, strKeiHmeiTyuKeisanTarget, strKeiHmeiDaiKeisanTarget)
        If strMsg <> "" Then
            MessageBox.Show(strMsg, "工種別内訳の設定")
            Return False
        End If
        Return True
    End Function

End Class
