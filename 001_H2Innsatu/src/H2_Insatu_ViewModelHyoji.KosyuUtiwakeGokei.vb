' Holds three helpers of the print view model that shape a dictionary of rows, where each key
' orders a row and each value is a parameter string. The first drops detail rows that a
' one-day-shortfall selection condition excludes. The second appends subtotal, middle-total and
' grand-total rows into the caller's dictionary; it uses -10000000 as the "nothing pending" value
' and resets each total to it after emitting, so the caller's ByRef totals carry state between
' calls. The third fans out over record numbers into the _Sub routine. Each helper logs any
' exception to both logs and does not rethrow it.
Option Explicit On
Imports H2Classes.Model

Partial Public Class H2_Insatu_ViewModelHyoji
    Implements IDisposable, System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Returns a filtered copy of dicKaiso_Hyo, or the dictionary unchanged when no condition
    ''' applies. Only a parent record whose 明細ID starts with "B3" can trigger filtering. That parent
    ''' is found through the 親レコードID parameter of the first value, and its condition decides the
    ''' rows for the whole dictionary.
    ''' </summary>
    Private Function 施工P_１日未満補正明細非表示(dicKaiso_Hyo As Dictionary(Of Decimal, String), lstU000_U040_Kijyun As List(Of Row_U000_U040)) As Dictionary(Of Decimal, String)

        Try

            '-- 施工１日未満補正時の情報編集
            '選択条件に　１日未満補正が存在した場合に　名称に機械費や労務費のみあれば残し、材料費が含まれないもの、で材料費のみないものを選択する
            '今回　１日未満補正はひとつのL003配置されたものに一括のためひとつが材料費を含まないとその他を消す
            'U040M900M予備２選択条件 "機械費､労務費のみの１日未満補正[改行]数値での指定量"を探す

            Dim objstr As New SkClasses.Common.SkStringMath.SkStringData

            ' Stays empty unless a 選択条件 line mentions １日未満補正, and then the dictionary is returned
            ' untouched.
            Dim str選択条件 As String = ""

            ' A non-numeric 親レコードID skips all filtering, so the CInt index lookups below are only
            ' reached with a numeric value.
            If IsNumeric(objstr.PrmGet(dicKaiso_Hyo.Values(0), "親レコードID")) Then
                If lstU000_U040_Kijyun(CInt(objstr.PrmGet(dicKaiso_Hyo.Values(0), "親レコードID"))).U040_A001_明細ID.StartsWith("B3") Then
                    ' The condition lines are joined by the literal text "[改行]". The first line
                    ' containing １日未満補正 wins, with that word removed and the rest trimmed. For
                    ' example, "機械費､労務費のみの１日未満補正" becomes "機械費､労務費のみの".
                    For Each strTemp As String In Split(objstr.PrmGet(lstU000_U040_Kijyun(CInt(objstr.PrmGet(dicKaiso_Hyo.Values(0), "親レコードID"))).U040_M900_M_予備2, "選択条件"), "[改行]")
                        If strTemp.Contains("１日未満補正") Then
                            str選択条件 = Replace(strTemp, "１日未満補正", "").Trim
                            Exit For
                        End If
                    Next

                    If Not String.IsNullOrWhiteSpace(str選択条件) Then
                        Dim dicTemp As New Dictionary(Of Decimal, String)
                        For Each kvp As KeyValuePair(Of Decimal, String) In dicKaiso_Hyo
                            ' Keys above 100000 or below 0 are not list indexes; total rows such
                            ' as 11100000 + n fall here. They are kept without looking anything
                            ' up, so they are never used to index lstU000_U040_Kijyun.
                            If kvp.Key > 100000 Or kvp.Key < 0 Then
                                '合計行やL001などは表示
                                dicTemp.Add(kvp.Key, dicKaiso_Hyo(kvp.Key))
                            Else
                                ' Non-total keys are used directly as indexes into
                                ' lstU000_U040_Kijyun. The first letter of SPKubun is the cost
                                ' category that the checks below compare against.
                                Dim str費目区分 As String = objstr.PrmGet(lstU000_U040_Kijyun(kvp.Key).U040_M900_M_予備2, "SPKubun")
                                ' Both sides are converted to full-width, so half-width and
                                ' full-width spellings of the condition match alike.
                                If StrConv(str選択条件, VbStrConv.Wide).Contains(StrConv("機械費､労務費のみ", VbStrConv.Wide)) Then
                                    ' Under the machine/labour-only condition, rows starting with
                                    ' K, R or X survive; X survives under either condition.
                                    If str費目区分.StartsWith("K") Or str費目区分.StartsWith("R") Or str費目区分.StartsWith("X") Then
                                        dicTemp.Add(kvp.Key, dicKaiso_Hyo(kvp.Key))
                                    End If
                                ElseIf StrConv(str選択条件, VbStrConv.Wide).Contains(StrConv("材料費のみ", VbStrConv.Wide)) Then
                                    ' Under the material-only condition, only rows starting with Z
                                    ' or X survive.
                                    If str費目区分.StartsWith("Z") Or str費目区分.StartsWith("X") Then
                                        dicTemp.Add(kvp.Key, dicKaiso_Hyo(kvp.Key))
                                    End If
                                Else
                                    ' Any other condition text keeps every row, so an unrecognised
                                    ' condition filters nothing.
                                    dicTemp.Add(kvp.Key, dicKaiso_Hyo(kvp.Key))
                                End If
                            End If
                        Next
                        ' The swap happens only after the loop completes. If an exception is
                        ' raised earlier, the catch returns the caller's original dictionary.
                        dicKaiso_Hyo = dicTemp
                    End If
                End If
            End If

            施工P_１日未満補正明細非表示 = dicKaiso_Hyo

        Catch ex As Exception
            ' On failure the function logs the message and still returns the input, so printing
            ' continues unfiltered.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            施工P_１日未満補正明細非表示 = dicKaiso_Hyo
        End Try

    End Function

    ''' <summary>
    ''' Emits pending 小計/中計/大計 rows for the group just closed. The 直工 branch tags rows 直工明細 and the
    ''' 経費 branch tags them 経費積上 with a 名称. The row keys are 11100000, 12100000 and 13100000 plus
    ''' recDic_key, which VB converts to a number. Returns False if anything throws, including a
    ''' duplicate key on Add or a non-numeric recDic_key; rows added before the failure stay in
    ''' dicKaiso_W.
    ''' </summary>
    Private Function G2_GetAtaiData_Tankahyo_工種別内訳_合計行挿入(ByVal lstU000_U040_Kijyun As List(Of Row_U000_U040),
                                                        ByRef dicKaiso_W As Dictionary(Of Decimal, String),
                                                        recDic_key As String,
                                                        recDic_Value As String,
                                                        ByRef str明細種別_Old As String,
                                                        str最終行情報 As String,
                                                        int最終行階層の深さ As Integer,
                                                        str直接工事費で小計をとる As String,
                                                        ByRef dec小計 As Decimal,
                                                        intreckey_小計 As Integer,
                                                        str直接工事費で中計をとる As String,
                                                        ByRef dec中計 As Decimal,
                                                        intreckey_中計 As Integer,
                                                        str直接工事費で大計をとる As String,
                                                        ByRef dec大計 As Decimal,
                                                        intreckey_大計 As Integer,
                                                        str経費明細で小計をとる As String,
                                                        str経費明細で中計をとる As String,
                                                        str経費明細で大計をとる As String) As Boolean

        Try
            '-- 最終行情報を見て、小計等の情報を設定
            '2021/10 工種別内訳が最終行が工種の場合次の工種がないので工種がない場合の合計は表示しないように調整

            Dim obj_dic As New SkClasses.Common.Dictionary
            Dim objstr As New SkClasses.Common.SkStringMath.SkStringData


            ' The type of the previous detail row decides which setting set (直接工事費… or 経費明細…)
            ' governs the totals.
            If str明細種別_Old.Contains("直工") Then
                '直工データならば、最終ページだけそのデータを０とする。
                If int最終行階層の深さ = 0 AndAlso lstU000_U040_Kijyun.Count > 0 Then '１ページ全て直工で１ページを超えた場合は最後に抜けるので0になっても次のケースには入らない

                    ' When the last row is at depth 0, a total configured at level 0 and not yet
                    ' started (-1) is seeded from record 0's 金額. The intreckey parameters are
                    ' ByVal, so resetting them to 0 only affects this call.
                    If IsNumeric(str直接工事費で小計をとる) AndAlso CInt(str直接工事費で小計をとる) = 0 AndAlso intreckey_小計 = -1 Then
                        intreckey_小計 = 0
                        dec小計 = lstU000_U040_Kijyun(intreckey_小計).U040_C012_金額
                    End If
                    If IsNumeric(str直接工事費で中計をとる) AndAlso CInt(str直接工事費で中計をとる) = 0 AndAlso intreckey_中計 = -1 Then
                        intreckey_中計 = 0
                        dec中計 = lstU000_U040_Kijyun(intreckey_中計).U040_C012_金額
                    End If
                    If IsNumeric(str直接工事費で大計をとる) AndAlso CInt(str直接工事費で大計をとる) = 0 AndAlso intreckey_大計 = -1 Then
                        intreckey_大計 = 0
                        dec大計 = lstU000_U040_Kijyun(intreckey_大計).U040_C012_金額
                    End If
                    ' The setting "0 直接工事費" is not numeric, so the checks above skip it. Here the
                    ' grand total instead takes the 直接工事費 value from H2_Insatu_Kansu, and keeps
                    ' its old value when that result is not numeric.
                    If str直接工事費で大計をとる = "0 直接工事費" AndAlso intreckey_大計 = -1 Then
                        intreckey_大計 = 0
                        Dim kansu As New H2_Insatu_Kansu(_dic定数, 0, "")
                        Dim str直接工事費TTL As String = ""
                        kansu.経費_値の取得(str直接工事費TTL, "直接工事費", "")
                        If IsNumeric(str直接工事費TTL) Then
                            dec大計 = CDec(str直接工事費TTL)
                        End If
                    End If
                End If

                ' A row is emitted only when three things hold: a total is pending (above
                ' -10000000), the last row is no deeper than the configured level, and a record
                ' key exists. For example, level "2", depth 1, dec小計 5000, reckey 3 and recDic_key
                ' "40" add key 11100040 ending ";小計=5000;reckey=3".
                If IsNumeric(str直接工事費で小計をとる) And dec小計 > -10000000 AndAlso int最終行階層の深さ <= CInt(str直接工事費で小計をとる) AndAlso intreckey_小計 > -1 Then
                    Dim __dic As String = ""
                    __dic = objstr.PrmSet(recDic_Value, "階層の深さ=" & str直接工事費で小計をとる)
                    __dic = objstr.PrmSet(__dic, "明細種別=直工明細")
                    __dic = objstr.PrmSet(__dic, "合計行=小計")
                    dicKaiso_W.Add(11100000 + recDic_key, __dic & ";" & str最終行情報 & ";小計=" & dec小計.ToString & ";reckey=" & intreckey_小計.ToString) '小計
                    ' Resetting to the sentinel stops the same subtotal from being emitted again
                    ' until the caller accumulates a new one.
                    dec小計 = -10000000
                End If

                If IsNumeric(str直接工事費で中計をとる) And dec中計 > -10000000 AndAlso int最終行階層の深さ <= CInt(str直接工事費で中計をとる) AndAlso intreckey_中計 > -1 Then
                    Dim __dic As String = ""
                    __dic = objstr.PrmSet(recDic_Value, "階層の深さ=" & str直接工事費で中計をとる)
                    __dic = objstr.PrmSet(__dic, "明細種別=直工明細")
                    __dic = objstr.PrmSet(__dic, "合計行=中計")
                    dicKaiso_W.Add(12100000 + recDic_key, __dic & ";" & str最終行情報 & ";中計=" & dec中計.ToString & ";reckey=" & intreckey_中計.ToString) '中計
                    dec中計 = -10000000
                End If

                If IsNumeric(str直接工事費で大計をとる) And dec大計 > -10000000 AndAlso int最終行階層の深さ <= CInt(str直接工事費で大計をとる) AndAlso intreckey_大計 > -1 Then
                    Dim __dic As String = ""
                    __dic = objstr.PrmSet(recDic_Value, "階層の深さ=" & str直接工事費で大計をとる)
                    __dic = objstr.PrmSet(__dic, "明細種別=直工明細")
                    __dic = objstr.PrmSet(__dic, "合計行=大計")
                    dicKaiso_W.Add(13100000 + recDic_key, __dic & ";" & str最終行情報 & ";大計=" & dec大計.ToString & ";reckey=" & intreckey_大計.ToString) '大計
                    dec大計 = -10000000
                End If
                ' This is the emission path for the "0 直接工事費" grand total. It uses the same
                ' 13100000 offset as the numeric grand total, and only fires when the last row is
                ' at depth 0.
                If str直接工事費で大計をとる = "0 直接工事費" And dec大計 > -10000000 AndAlso int最終行階層の深さ <= CInt("0") AndAlso intreckey_大計 > -1 Then
                    Dim __dic As String = ""
                    __dic = objstr.PrmSet(recDic_Value, "階層の深さ=0")
                    __dic = objstr.PrmSet(__dic, "明細種別=直工明細")
                    __dic = objstr.PrmSet(__dic, "合計行=大計")
                    dicKaiso_W.Add(13100000 + recDic_key, __dic & ";" & str最終行情報 & ";大計=" & dec大計.ToString & ";reckey=" & intreckey_大計.ToString) '大計
                    dec大計 = -10000000
                End If

            End If

            If str明細種別_Old.Contains("経費") Then

                ' This mirrors the 直工 seeding at depth 0 but has no "0 直接工事費" special case.
                If int最終行階層の深さ = 0 AndAlso lstU000_U040_Kijyun.Count > 0 Then '１ページ全て直工で１ページを超えた場合は最後に抜けるので0になっても次のケースには入らない

                    If IsNumeric(str経費明細で小計をとる) AndAlso CInt(str経費明細で小計をとる) = 0 AndAlso intreckey_小計 = -1 Then
                        intreckey_小計 = 0
                        dec小計 = lstU000_U040_Kijyun(intreckey_小計).U040_C012_金額
                    End If
                    If IsNumeric(str経費明細で中計をとる) AndAlso CInt(str経費明細で中計をとる) = 0 AndAlso intreckey_中計 = -1 Then
                        intreckey_中計 = 0
                        dec中計 = lstU000_U040_Kijyun(intreckey_中計).U040_C012_金額
                    End If
                    If IsNumeric(str経費明細で大計をとる) AndAlso CInt(str経費明細で大計をとる) = 0 AndAlso intreckey_大計 = -1 Then
                        intreckey_大計 = 0
                        dec大計 = lstU000_U040_Kijyun(intreckey_大計).U040_C012_金額
                    End If
                End If
                ' Expense totals carry 名称=小計/中計/大計 as well as the amount, which the 直工 rows above
                ' do not.
                If IsNumeric(str経費明細で小計をとる) And dec小計 > -10000000 AndAlso int最終行階層の深さ <= CInt(str経費明細で小計をとる) AndAlso intreckey_小計 > -1 Then
                    Dim __dic As String = ""
                    __dic = objstr.PrmSet(recDic_Value, "階層の深さ=" & str経費明細で小計をとる)
                    __dic = objstr.PrmSet(__dic, "明細種別=経費積上")
                    __dic = objstr.PrmSet(__dic, "合計行=小計")
                    dicKaiso_W.Add(11100000 + recDic_key, __dic & ";" & str最終行情報 & ";小計=" & dec小計.ToString & ";名称=小計;reckey=" & intreckey_小計.ToString) '小計
                    dec小計 = -10000000
                End If

                If IsNumeric(str経費明細で中計をとる) And dec中計 > -10000000 AndAlso int最終行階層の深さ <= CInt(str経費明細で中計をとる) AndAlso intreckey_中計 > -1 Then
                    Dim __dic As String = ""
                    __dic = objstr.PrmSet(recDic_Value, "階層の深さ=" & str経費明細で中計をとる)
                    __dic = objstr.PrmSet(__dic, "明細種別=経費積上")
                    __dic = objstr.PrmSet(__dic, "合計行=中計")
                    dicKaiso_W.Add(12100000 + recDic_key, __dic & ";" & str最終行情報 & ";中計=" & dec中計.ToString & ";名称=中計;reckey=" & intreckey_中計.ToString) '中計
                    dec中計 = -10000000
                End If

                If IsNumeric(str経費明細で大計をとる) And dec大計 > -10000000 AndAlso int最終行階層の深さ <= CInt(str経費明細で大計をとる) AndAlso intreckey_大計 > -1 Then
                    Dim __dic As String = ""
                    __dic = objstr.PrmSet(recDic_Value, "階層の深さ=" & str経費明細で大計をとる)
                    __dic = objstr.PrmSet(__dic, "明細種別=経費積上")
                    __dic = objstr.PrmSet(__dic, "合計行=大計")
                    dicKaiso_W.Add(13100000 + recDic_key, __dic & ";" & str最終行情報 & ";大計=" & dec大計.ToString & ";名称=大計;reckey=" & intreckey_大計.ToString) '大計
                    dec大計 = -10000000
                End If

            End If

            ' True only means no exception occurred; it does not mean any row was added.
            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Splits the 明細レコード番号 parameter of strrecHyoValue on ":" and processes each mid-level record
    ''' in order. The ByRef counters (intRec, intGyo, int表末1No), strKaisoData, dic内数 and the
    ''' datasets are threaded through each _Sub call, so later records see earlier updates.
    ''' </summary>
    Private Function G2_GetAtaiData_Tanhyou_下位階層(ByRef intRec As Integer, ByRef intGyo As Integer, strrecItiran_Value As String, strLevel_Cyokuko As String, strLevel_Keihi As String, strrecHyoValue As String, strTokusyunaYoshiki As String, recTemplateProperty As TemplateProperty, dicKaiso As Dictionary(Of Decimal, String), dicHyo As Dictionary(Of Decimal, String), dicKaiso_Hyo As Dictionary(Of Decimal, String), dicA004 As Dictionary(Of String, String), lstU000_U040_Kijyun As List(Of Row_U000_U040), ByRef strKaisoData As String, ByRef dic内数 As Dictionary(Of String, Decimal), ByRef int表末1No As Integer, lstU000_U040_Taisyo As List(Of Row_U000_U040),
                                                     dicL002_L003 As Dictionary(Of Integer, Integer),
                                                     ByRef DsSekkeisyo As DataSet_Sekkeisyo, ByRef DsSagyo As DataSet_Sagyo, dicItiran As Dictionary(Of Decimal, String), recGI_U0_00U040_Kijyun_Heder As Row_U000_U040) As Boolean
        Try

            Dim sk As New SkClasses.Common.SkStringMath.SkStringData

            '２つ目以降の下位層（何層でも、Ｌ００２は基本持つはず）
            Dim list中位層レコード番号 As String() = Split(sk.PrmGet(strrecHyoValue, "明細レコード番号"), ":")

            For Each recTyuui As String In list中位層レコード番号


                ' The result of _Sub is ignored, so a False from one record does not stop the loop
                ' or change this function's result.
                G2_GetAtaiData_Tanhyou_下位階層_Sub(intRec, intGyo, strrecItiran_Value, strLevel_Cyokuko, strLevel_Keihi, recTyuui, strTokusyunaYoshiki, recTemplateProperty, dicKaiso, dicHyo, dicKaiso_Hyo, dicA004, lstU000_U040_Kijyun, strKaisoData, dic内数, int表末1No, lstU000_U040_Taisyo, dicL002_L003, DsSekkeisyo, DsSagyo, dicItiran, recGI_U0_00U040_Kijyun_Heder)

            Next

            ' False comes only from an exception raised here or escaping from _Sub.
            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False

        End Try

    End Function

End Class
