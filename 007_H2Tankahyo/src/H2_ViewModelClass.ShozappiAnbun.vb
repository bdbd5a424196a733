' Spreads a miscellaneous-expense amount over unit-price detail rows, builds specification text
' from correction keywords, sets the ICT usage flag, and records condition-list basic price codes.
' The T040 rows are tab-separated key=value strings that SkStringData PrmGet and PrmSet read and
' rewrite. Row key "…_N" is mirrored at index N-1 of the Tankahyou_Meisai list, so the two are
' changed together. Shared state lives in the globals gdicKeisan, gdict421, gdicGakusyu and
' gintＩＣＴ活用フラグ. Errors are written to the event log and the file log as warnings instead of being
' thrown.
Option Strict Off
Imports H2.Kihon.H2_KihonData
Imports H2.Kihon.H2_KihonData.KihonhyoData
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports IH.Sekisan
Imports SkClasses.Common
Imports SkClasses.Common.SkStringMath
Imports skClasses.WPF.Gakusyu
Imports System.Windows
Imports H2.Tankahyo.NengoCommon


Partial Public Class H2_ViewModelClass

    ''' <summary>
    ''' Divides P_2 over the rows by their SPr_2 shares, skipping rows marked Xr, and puts any
    ''' rounding difference on the largest row and then on the XXr row. Returns True both when it
    ''' skips the work and when it finishes. Returns False only after an exception has been logged,
    ''' and by then the rows may be partly rewritten.
    ''' </summary>
    Private Function 諸雑費行_按分数量計算_諸雑費業その他業を除いて案分(ByVal dicKoseiHosei As Dictionary(Of String, String), ByRef dicT040 As Dictionary(Of String, String), ByRef lstTankahyou_Meisai As List(Of Tankahyou_Meisai), ByVal dic設定 As Dictionary(Of String, Object)) As Boolean
        Try
            Dim X1 As New SkClasses.Common.SkStringMath.SkStringData()
            Dim skDic As New SkClasses.Common.Dictionary
            ' dcm対象額 is the whole amount to distribute; a non-numeric P_2 makes CDec throw, which
            ' ends in False.
            Dim dcm対象額 As Decimal = CDec(dicKoseiHosei("P_2"))
            Dim dcm案分_対象額 As Decimal = 0
            Dim dcm案分_100dc As Decimal = 0
            ' Adds up the shares of the rows taking part; M900 is a nested parameter string read
            ' with PrmGet's default separator.
            For Each keyvalue As KeyValuePair(Of String, String) In dicT040
                Dim 共通Ｊ040 As String = X1.PrmGet(keyvalue.Value, "M900", vbTab)
                If Not X1.PrmGet(共通Ｊ040, "SPkubun").Contains("Xr") Then
                    dcm案分_100dc = dcm案分_100dc + CDec(X1.PrmGet(共通Ｊ040, "SPr_2"))
                End If
            Next

            ' When the shares total exactly 100, nothing is allocated or changed here.
            If dcm案分_100dc = 100 Then Return True

            Dim dcm総計 As Decimal = 0
            Dim 積上げ行 As String = ""
            Dim 数量案分計算_数量値 As Decimal = 0
            Dim 数量案分計算_金額値 As Decimal = 0
            Dim 数量案分計算_単価値 As Decimal = 0
            Dim 行_数量按分用 As String = ""
            Dim T040index As Integer = 0
            Dim 積上げ行_数量キー As String = ""
            Dim 積上げ行_金額キー As String = ""
            Dim str端数数量規格 As String = ""
            Dim 数量案分計算_数量キー As String = ""
            Dim 数量案分計算_金額キー As String = ""
            ' The loop walks over a copy because it writes back into dicT040, and assigning into a
            ' Dictionary during its own For Each throws.
            Dim dicT040_コピー As New Dictionary(Of String, String)
            For Each keyvalue As KeyValuePair(Of String, String) In dicT040
                dicT040_コピー.Add(keyvalue.Key, keyvalue.Value)
            Next

            '■■保全工事区分の「諸雑費(業その他業を除く)」の行の単価は、工種選択画面で入力された単価相当金額で、それから先は他の行と同じく端数処理等を行う
            For Each keyvalue As KeyValuePair(Of String, String) In dicT040_コピー
                行_数量按分用 = keyvalue.Key
                ' Key "T040_3" maps to list index 2.
                T040index = CInt(Split(keyvalue.Key, "_")(1)) - 1
                Dim 共通Ｊ040 As String = X1.PrmGet(dicT040(行_数量按分用), "M900", vbTab)
                数量案分計算_数量キー = ""
                数量案分計算_金額キー = ""
                Dim str歩掛区分 As String = X1.PrmGet(keyvalue.Value, "A006", vbTab)
                ' Picks the gdicKeisan keys that control quantity and amount rounding from A006;
                ' for D they are offset by I020, so I020=2 gives keisan_12 and keisan_21. Any
                ' other type leaves both keys blank.
                If LCase(str歩掛区分) = LCase("D") Then
                    数量案分計算_数量キー = "keisan_" & Trim(Str(10 + Int(X1.PrmGet(keyvalue.Value, "I020", vbTab))))
                    数量案分計算_金額キー = "keisan_" & Trim(Str(19 + Int(X1.PrmGet(keyvalue.Value, "I020", vbTab))))
                ElseIf LCase(str歩掛区分) = LCase("H") Then
                    数量案分計算_数量キー = "keisan_16"
                    数量案分計算_金額キー = "keisan_25"
                ElseIf LCase(str歩掛区分) = LCase("B") Then
                    数量案分計算_数量キー = "keisan_8"
                    数量案分計算_金額キー = "keisan_17"
                ElseIf LCase(str歩掛区分) = LCase("J") Then
                    数量案分計算_数量キー = "keisan_9"
                    数量案分計算_金額キー = "keisan_18"
                End If

                Dim spkubun As String = X1.PrmGet(共通Ｊ040, "SPkubun")
                ' Excluded rows are reset to quantity 1 with zero price and amount; "XXr" also
                ' contains "Xr", so the XXr row is reset here too and kept as the row that takes
                ' the final leftover.
                If spkubun.Contains("Xr") Then
                    dicT040(行_数量按分用) = X1.PrmSet(dicT040(行_数量按分用), "C010=1", vbTab)
                    dicT040(行_数量按分用) = X1.PrmSet(dicT040(行_数量按分用), "C011=0", vbTab)
                    dicT040(行_数量按分用) = X1.PrmSet(dicT040(行_数量按分用), "C012=0", vbTab)
                    dicT040(行_数量按分用) = X1.PrmSet(dicT040(行_数量按分用), "M014=", vbTab)

                    lstTankahyou_Meisai(T040index).数量 = 1
                    lstTankahyou_Meisai(T040index).単価 = 0
                    lstTankahyou_Meisai(T040index).金額 = 0
                    lstTankahyou_Meisai(T040index).M014 = ""

                    If spkubun.Contains("XXr") Then
                        str端数数量規格 = keyvalue.Key
                    End If
                Else
                    ' Package rows use the fixed package amount as both price and amount at
                    ' quantity 1. Under the 神奈川県仕様 setting this amount is not added to the
                    ' allocated total, so it ends up inside the leftover.
                    If IsNumeric(X1.PrmGet(共通Ｊ040, "施工パッケージ明細金額")) Then
                        数量案分計算_数量値 = 1
                        数量案分計算_単価値 = CDec(X1.PrmGet(共通Ｊ040, "施工パッケージ明細金額"))
                        数量案分計算_金額値 = 数量案分計算_単価値
                        If dic設定("支給品計算方法関する機能使用フラグ") <> "神奈川県仕様" Then
                            dcm案分_対象額 = dcm案分_対象額 + 数量案分計算_金額値
                        End If
                    Else
                        ' Share rows get target × share / total shares, e.g. 10,000 × 30 / 60 =
                        ' 5,000. A quantity is then derived from the C011 unit price under the
                        ' row's rounding keys, and the amount is rebuilt as price × quantity and
                        ' rounded, so it can differ from the share.
                        Dim 積上げ金額 As Decimal = CDec(X1.PrmGet(共通Ｊ040, "SPr_2"))
                        数量案分計算_単価値 = CDec(X1.PrmGet(keyvalue.Value, "C011", vbTab))
                        数量案分計算_金額値 = dcm対象額 * (積上げ金額 / dcm案分_100dc)
                        数量案分計算_数量値 = (New SkStringMath).SuuryouHsusyori_Keisan(CInt(gdicKeisan(数量案分計算_数量キー)), gdicKeisan(数量案分計算_金額キー), 数量案分計算_単価値, 数量案分計算_金額値)
                        数量案分計算_金額値 = 数量案分計算_単価値 * 数量案分計算_数量値
                        数量案分計算_金額値 = Meisaikinngaku_Hasuusyori(数量案分計算_金額値)
                        ' Keeps the row with the largest rounded amount, with its rounding keys,
                        ' as the row that absorbs the difference; on a tie the first row seen
                        ' stays.
                        If dcm総計 < 数量案分計算_金額値 Then
                            dcm総計 = 数量案分計算_金額値
                            積上げ行 = keyvalue.Key
                            積上げ行_数量キー = 数量案分計算_数量キー
                            積上げ行_金額キー = 数量案分計算_金額キー
                        End If
                        dcm案分_対象額 = dcm案分_対象額 + 数量案分計算_金額値
                    End If
                    ' Quantity goes to C010 and amount to C012, while the C011 unit price is left
                    ' as it was.
                    dicT040(行_数量按分用) = X1.PrmSet(dicT040(行_数量按分用), "C010=" & 数量案分計算_数量値, vbTab)
                    dicT040(行_数量按分用) = X1.PrmSet(dicT040(行_数量按分用), "C012=" & 数量案分計算_金額値, vbTab)
                    lstTankahyou_Meisai(T040index).数量 = 数量案分計算_数量値
                    lstTankahyou_Meisai(T040index).金額 = 数量案分計算_金額値
                End If

            Next
            ' The gap between the target and what the rows now add up to.
            Dim dcm端数処理額 As Decimal = dcm対象額 - dcm案分_対象額

            数量案分計算_単価値 = CDec(X1.PrmGet(dicT040(積上げ行), "C011", vbTab))
            Dim dcm積上げ行単価 As Decimal = CDec(X1.PrmGet(dicT040(積上げ行), "C012", vbTab))
            ' The gap is folded into the largest row: that row's amount plus the gap becomes its
            ' new target, and its old amount is taken out of the total. Example: target 10,000,
            ' total 9,990 and largest row 5,000 give a row target of 5,010, with 4,990 left for
            ' the other rows.
            Dim dcm端数処理_積上げ行追加額 As Decimal = dcm端数処理額 + dcm積上げ行単価
            dcm案分_対象額 = dcm案分_対象額 - dcm積上げ行単価
            ' Quantity is recomputed only for a nonzero unit price; the amount is then rebuilt and
            ' rounded as in the loop.
            If 数量案分計算_単価値 <> 0 Then 数量案分計算_数量値 = (New SkStringMath).SuuryouHsusyori_Keisan(CInt(gdicKeisan(積上げ行_数量キー)), gdicKeisan(積上げ行_金額キー), 数量案分計算_単価値, dcm端数処理_積上げ行追加額)
            dcm端数処理_積上げ行追加額 = 数量案分計算_単価値 * 数量案分計算_数量値
            dcm端数処理_積上げ行追加額 = Meisaikinngaku_Hasuusyori(dcm端数処理_積上げ行追加額)
            dicT040(積上げ行) = X1.PrmSet(dicT040(積上げ行), "C010=" & 数量案分計算_数量値, vbTab)
            dicT040(積上げ行) = X1.PrmSet(dicT040(積上げ行), "C012=" & dcm端数処理_積上げ行追加額, vbTab)
            lstTankahyou_Meisai(CInt(Split(積上げ行, "_")(1)) - 1).数量 = 数量案分計算_数量値
            lstTankahyou_Meisai(CInt(Split(積上げ行, "_")(1)) - 1).金額 = dcm端数処理_積上げ行追加額
            ' Whatever rounding could not absorb remains; if the row came back at 5,100, then
            ' 10,000 − (4,990 + 5,100) = −90.
            dcm端数処理額 = dcm対象額 - (dcm案分_対象額 + dcm端数処理_積上げ行追加額)
            ' A nonzero remainder is booked on the XXr row as quantity 1, with price and amount
            ' equal to it and M014 holding it in single quotes. This needs an XXr row to have been
            ' seen, or the lookup throws and the function returns False.
            If dcm端数処理額 <> 0 Then
                dicT040(str端数数量規格) = X1.PrmSet(dicT040(str端数数量規格), "C010=1".ToString, vbTab)
                dicT040(str端数数量規格) = X1.PrmSet(dicT040(str端数数量規格), "C011=" & dcm端数処理額.ToString, vbTab)
                dicT040(str端数数量規格) = X1.PrmSet(dicT040(str端数数量規格), "C012=" & dcm端数処理額.ToString, vbTab)
                dicT040(str端数数量規格) = X1.PrmSet(dicT040(str端数数量規格), "M014='" & dcm端数処理額.ToString & "'", vbTab)
                lstTankahyou_Meisai(CInt(Split(str端数数量規格, "_")(1)) - 1).数量 = 1
                lstTankahyou_Meisai(CInt(Split(str端数数量規格, "_")(1)) - 1).単価 = dcm端数処理額
                lstTankahyou_Meisai(CInt(Split(str端数数量規格, "_")(1)) - 1).金額 = dcm端数処理額
                lstTankahyou_Meisai(CInt(Split(str端数数量規格, "_")(1)) - 1).M014 = "'" & dcm端数処理額.ToString & "'"
            End If

            Return True
        Catch ex As Exception
            ' The warning is written to both logs, and False tells the caller that the rows may be
            ' partly updated.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Walks the comma-separated correction names in strHosei. strM011 collects an expression such
    ''' as "明細規格 &amp; '_…あり'" and strA012 the matching plain suffixes. Each suffix is added only
    ''' when not already contained, so repeated calls do not duplicate it.
    ''' </summary>
    Private Function Kikaku_Hosei(ByVal strHosei As String, ByVal strM900 As String, ByRef strM011 As String, ByRef strA012 As String, ByVal dic設定 As Dictionary(Of String, Object)) As Boolean
        Try
            Dim X1 As New SkClasses.Common.SkStringMath.SkStringData()
            Dim indexAry = Split(strHosei, ",")
            Dim strデバッグ用 = ""
            Dim st鋼床版処理補正除く = ""
            Dim 単価 = X1.PrmGet(strM900, "spTanka")
            For Each inxstr In indexAry
                If Not String.IsNullOrWhiteSpace(inxstr) Then
                    ' The search word is the name passed through skReplace for three material
                    ' words with an empty replacement; the night concrete surcharge is still read
                    ' under its full name inxstr.
                    Dim 検索ワード = inxstr
                    検索ワード = X1.skReplace(検索ワード, "ｱｽﾌｧﾙﾄ", "") + " ".Trim
                    検索ワード = X1.skReplace(検索ワード, "生ｺﾝ", "") + " ".Trim
                    検索ワード = X1.skReplace(検索ワード, "砕石", "") + " ".Trim
                    ' A correction applies when its stored value starts with "あり", or, for the
                    ' night concrete surcharge, when any non-blank value is stored under its full
                    ' name.
                    If ((X1.PrmGet(strM900, 検索ワード).Length > 1 AndAlso X1.PrmGet(strM900, 検索ワード).Substring(0, 2) = "あり") Or (inxstr = "生ｺﾝ打設量夜間割増" AndAlso Not String.IsNullOrWhiteSpace(X1.PrmGet(strM900, inxstr)))) Then
                        If inxstr = "タイヤ損耗費" Then
                            ' With the tyre-wear auto-setting flag at 0, the "_…を含む" part is
                            ' removed instead of added, and an expression left as only "明細規格" is
                            ' cleared.
                            If dic設定("タイヤ損耗費自動設定機能使用フラグ") = 0 Then
                                If strM011.Contains(" & '_" + 検索ワード + "を含む'") Then
                                    strM011 = X1.skReplace(strM011, " & '_" + 検索ワード + "を含む'", "") + " ".Trim
                                    If strM011 = "明細規格" Then strM011 = ""
                                End If
                            Else
                                If Not strM011.Contains(" & '_" + 検索ワード + "を含む'") Then
                                    strM011 += " & '_" + 検索ワード + "を含む'"
                                End If
                                If Not strA012.Contains("_" + 検索ワード + "を含む") Then
                                    strA012 += "_" + 検索ワード + "を含む"
                                End If
                            End If
                        ElseIf inxstr = "生ｺﾝ打設量夜間割増" Then
                            ' The stored value itself becomes the suffix unless it contains "なし".
                            If Not X1.PrmGet(strM900, inxstr).Contains("なし") Then
                                If Not strM011.Contains(" & '_" + X1.PrmGet(strM900, inxstr) + "'") Then
                                    strM011 += " & '_" + X1.PrmGet(strM900, inxstr) + "'"
                                End If
                                If Not strA012.Contains("_" + X1.PrmGet(strM900, inxstr)) Then
                                    strA012 += "_" + X1.PrmGet(strM900, inxstr)
                                End If
                            End If
                        Else
                            ' Every other applying correction gets the suffix "_<word>あり".
                            If Not strM011.Contains(" & '_" + 検索ワード + "あり'") Then
                                strM011 += " & '_" + 検索ワード + "あり'"
                            End If
                            If Not strA012.Contains("_" + 検索ワード + "あり") Then
                                strA012 += "_" + 検索ワード + "あり"
                            End If
                        End If
                    End If

                    '■規格にキーワードを「なし」も計上する場合で、指定キーワードが「なし」でも明細規格への表記が必要と思われる場合、明細規格表記処理を追加する。

                    If dic設定("規格にキーワードを計上する機能使用フラグ").trim = "「なし」も計上" Then
                        ' Under the "「なし」も計上" setting, an exact value of "なし" adds "_<word>なし" for
                        ' every correction except tyre wear.
                        If X1.PrmGet(strM900, 検索ワード) = "なし" Then
                            If inxstr <> "タイヤ損耗費" Then
                                If Not strM011.Contains(" & '_" + 検索ワード + "なし'") Then
                                    strM011 += " & '_" + 検索ワード + "なし'"
                                End If
                            End If
                            If inxstr <> "タイヤ損耗費" Then
                                If Not strA012.Contains("_" + 検索ワード + "なし") Then
                                    strA012 += "_" + 検索ワード + "なし"
                                End If
                            End If
                        End If
                    End If
                    If inxstr.Contains("賃料長期補正") Then
                        ' The value is a comma list of "x_name" items, and the loop keeps the part
                        ' after "_" of the last item, so "1_A,2_B" gives "B". An item without "_"
                        ' throws and ends in False. These suffixes begin with " _".
                        Dim 長期割増 = Split(X1.PrmGet(strM900, "賃料長期補正"), ",")
                        Dim 長期名称 = ""
                        For Each avブロック割増テーブル In 長期割増
                            長期名称 = Split(avブロック割増テーブル, "_")(1)
                        Next
                        If Not strA012.Contains(長期名称) Then
                            strA012 += " _" + 長期名称
                        End If
                        If Not strM011.Contains(長期名称) Then
                            strM011 += " & ' _" + 長期名称 + "'"
                        End If
                    End If
                    If inxstr.Contains("損率補正") Then
                        ' Same rule as the long-term rent correction: the name after "_" in the
                        ' last comma item is kept.
                        Dim 損率補正 = Split(X1.PrmGet(strM900, "損率補正"), ",")
                        Dim 損率補正名称 = ""
                        For Each av損率補正名称 In 損率補正
                            損率補正名称 = Split(av損率補正名称, "_")(1)
                        Next
                        If Not strA012.Contains(損率補正名称) Then
                            strA012 += " _" + 損率補正名称
                        End If
                        If Not strM011.Contains(損率補正名称) Then
                            strM011 += " & ' _" + 損率補正名称 + "'"
                        End If
                    End If
                    If inxstr.Contains("施工量補正") Then
                        ' The stored value is used as the name directly, with the same " _" suffix
                        ' form.
                        Dim 施工量補正名称 = X1.PrmGet(strM900, "施工量補正")
                        If Not strA012.Contains(施工量補正名称) Then
                            strA012 += " _" + 施工量補正名称
                        End If
                        If Not strM011.Contains(施工量補正名称) Then
                            strM011 += " & ' _" + 施工量補正名称 + "'"
                        End If
                    End If
                    If inxstr.Contains("鉄筋工補正") Then
                        Dim 鉄筋補正名称 = X1.PrmGet(strM900, "鉄筋工補正")
                        If Not strA012.Contains(鉄筋補正名称) Then
                            strA012 += " _" + 鉄筋補正名称
                        End If
                        If Not strM011.Contains(鉄筋補正名称) Then
                            strM011 += " & ' _" + 鉄筋補正名称 + "'"
                        End If
                    End If

                End If
            Next
            If Not strM011.Contains(strデバッグ用) Then
                strM011 += strデバッグ用
            End If
            ' An expression that starts with "&" has no base before it, so "明細規格 " is put in
            ' front; " & '_夜間あり'" becomes "明細規格  & '_夜間あり'".
            If strM011.Trim.IndexOf("&") = 0 Then
                strM011 = "明細規格 " & strM011
            End If
            If Not strA012.Contains(st鋼床版処理補正除く) Then
                strA012 += st鋼床版処理補正除く
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Only the exact text "する" checks the box and sets the global flag to 1; any other text gives
    ''' unchecked and 0, so the two always agree after the call.
    ''' </summary>
    Public Function check_ＩＣＴ活用(ByVal strＩＣＴ活用 As String, ByRef blncheckboxＩＣＴ活用 As Boolean) As Boolean
        Try
            If strＩＣＴ活用 = "する" Then
                blncheckboxＩＣＴ活用 = True
                gintＩＣＴ活用フラグ = 1
            Else
                blncheckboxＩＣＴ活用 = False
                gintＩＣＴ活用フラグ = 0
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Records the condition-list basic price code of row strGyo in gdict421 and then in
    ''' gdicGakusyu. It first calls T421_dicGakusyu_削除 with that code and the detail list.
    ''' </summary>
    Public Sub JyokenItiranT421(ByVal dic設定 As Dictionary(Of String, Object), ByVal strDicNo As String, ByVal strGyo As String, ByVal strRecDest As String, ByVal lstJyoken As List(Of JyokenClass),
                                ByVal lstJyokenMeisai As List(Of Jyoken_Meisai), ByRef lstTankahyoMeisai As List(Of Tankahyou_Meisai),
                                ByVal lstKisotanka As List(Of KisoTanka))
        Try
            Dim X1 As New SkClasses.Common.SkStringMath.SkStringData()
            Dim dic条件 As New Dictionary(Of String, String)
            Dim str基礎単価コード As String = ""
            ' KijyunCode fills dic条件, which is then indexed by strGyo; a missing row key throws
            ' and ends in the message box.
            KijyunCode(dic設定, dic条件, lstJyoken, lstJyokenMeisai, lstKisotanka)
            Dim strKisoCode As String = ""
            str基礎単価コード = dic条件(strGyo)

            Call T421_dicGakusyu_削除(str基礎単価コード, lstTankahyoMeisai)

            ' An existing entry whose A011 matches by CompareKisoCode is overwritten, with both
            ' A012 and A013 set to strRecDest.
            For Each kvp As KeyValuePair(Of String, String) In gdict421
                If (CompareKisoCode(str基礎単価コード, X1.PrmGet(kvp.Value, "A011", vbTab))) Then
                    strKisoCode = kvp.Key
                    Exit For
                End If
            Next

            If strKisoCode <> "" Then
                gdict421(strKisoCode) =
                    "A010=条件一覧" + vbTab +
                    "A011=" + str基礎単価コード + vbTab +
                    "A012=" + strRecDest + vbTab +
                    "A013=" + strRecDest
            Else
                ' Otherwise the key is the first two "_" parts of strDicNo, so "T421_5_2" gives
                ' "T421_5". This entry stores the code, not strRecDest, in A013, and strDicNo
                ' needs at least two parts.
                If gdict421.ContainsKey(Split(strDicNo, "_")(0) & "_" & Split(strDicNo, "_")(1)) Then
                    gdict421(Split(strDicNo, "_")(0) & "_" & Split(strDicNo, "_")(1)) = "A011=" + str基礎単価コード + vbTab + "A012=" + (strRecDest) + vbTab + "A013=" + (str基礎単価コード) + vbTab + "A010=条件一覧"
                Else
                    gdict421.Add(Split(strDicNo, "_")(0) & "_" & Split(strDicNo, "_")(1), "A011=" + str基礎単価コード + vbTab + "A012=" + (strRecDest) + vbTab + "A013=" + (str基礎単価コード) + vbTab + "A010=条件一覧")
                End If
            End If

            ' strKisoCode is not cleared before this search, so a key found in gdict421 carries
            ' over. If no gdicGakusyu entry matches, the assignment below writes under that key
            ' and adds it if absent.
            For Each kvp As KeyValuePair(Of String, String) In gdicGakusyu
                If (CompareKisoCode(str基礎単価コード, X1.PrmGet(kvp.Value, "A011", vbTab))) Then
                    strKisoCode = kvp.Key
                    Exit For
                End If
            Next

            If strKisoCode <> "" Then
                gdicGakusyu(strKisoCode) =
                    "A010=条件一覧" + vbTab +
                    "A011=" + str基礎単価コード + vbTab +
                    "A012=" + strRecDest + vbTab +
                    "A013=" + strRecDest
            Else
                If gdicGakusyu.ContainsKey(Split(strDicNo, "_")(0) & "_" & Split(strDicNo, "_")(1)) Then
                    gdicGakusyu(Split(strDicNo, "_")(0) & "_" & Split(strDicNo, "_")(1)) = "A011=" + str基礎単価コード + vbTab + "A012=" + (strRecDest) + vbTab + "A013=" + (str基礎単価コード) + vbTab + "A010=条件一覧"
                Else
                    gdicGakusyu.Add(Split(strDicNo, "_")(0) & "_" & Split(strDicNo, "_")(1), "A011=" + str基礎単価コード + vbTab + "A012=" + (strRecDest) + vbTab + "A013=" + (str基礎単価コード) + vbTab + "A010=条件一覧")
                End If
            End If
        Catch ex As Exception
            ' The failure is logged and shown, but nothing is thrown, so the caller cannot tell,
            ' and either table may already be changed.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("JyokenItiranT421 に失敗しました")
        End Try
    End Sub

End Class
