' Builds the price dictionaries that one unit-price table needs before its variables are
' calculated. HensuKeisan asks H2_ViewModelClass for the basis code of each key and looks up a
' basis unit price for each one, letting learned values from gdicGakusyu override it. It then maps
' each key to a representative code taken from gdict421 or gdicGakusyu, rebuilds dicCode from that
' mapping and fills the composition rates from the first condition. Next it calls GetKisoTanka_New
' and adjusts the area prices by truncation and unit conversion, patches one condition-detail row
' for real-number input, and finishes with jyoken_Jisu and HensuKeisan_Cal. Along the way it reads
' and writes the shared globals of H2_SP_Yobidashi (gdict421, gdicT010, gdicGakusyu, gstrMode,
' gstr単価表コード), so their contents carry over between calls.
Imports H2.Tankahyo
Imports System.Globalization
Imports System.Windows
Imports DORVEVIA.Tankahyo.H2_SP_Yobidashi
Imports DORVEVIA.Tankahyo.MainWindow
Imports H2Classes.Model
Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.Common.SkStringMath

    Partial Public Class H2_SP_Keisan
        ''' <summary>
        ''' The event and file loggers are taken from the application-wide property bag when the
        ''' instance is created. The catch block of HensuKeisan uses both of them.
        ''' </summary>
        Private myEventlog As SkClasses.Common.SkLog.SKEventLog _
        = CType(System.Windows.Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)

        Private myFilelog As SkClasses.Common.SkLog.SKFileLog _
        = CType(System.Windows.Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)

        Private Global_Protect As SkProtection.SkProtection.SkProtection_GI _
            = CType(System.Windows.Application.Current.Properties("protect"),
                    SkProtection.SkProtection.SkProtection_GI)

        Private Global_CultureInfo As System.Globalization.CultureInfo _
            = CType(System.Windows.Application.Current.Properties("ci"), System.Globalization.CultureInfo)

        ''' <summary>
        ''' One parser instance is shared by every PrmGet and PrmSet call below that reads or writes
        ''' named values inside packed parameter strings.
        ''' </summary>
        Dim skData As New SkClasses.Common.SkStringMath.SkStringData

        ''' <summary>
        ''' Returns True only when every step, including HensuKeisan_Cal, succeeds. dicAtaiKijyun
        ''' and dicAtaiTiku are cleared and refilled, and dicCode is replaced by the
        ''' key-to-representative-code mapping. dicCode_Kijyun receives a snapshot of the basis
        ''' codes taken before that remapping, and dicKoseiKijyun gains nineteen rate and price
        ''' keys.
        ''' </summary>
        Function HensuKeisan(strHacyusya As String, lstJyoken As IList(Of JyokenClass), ByRef lstTankahyoMeisai As List(Of Tankahyou_Meisai), ByRef lstTankahyoHyodai As List(Of Tankahyou_Hyodai), ByRef lstTankahyoShiki As List(Of Tankahyou_Shiki), ByRef lstTnkahyoHensu As List(Of Tankahyou_Hensu), ByRef dicCode As Dictionary(Of String, String), ByRef dicCode_Kijyun As Dictionary(Of String, String), ByRef dicName As Dictionary(Of String, String), ByRef dicKoseiKijyun As Dictionary(Of String, Decimal), ByRef dicKoseiHosei As Dictionary(Of String, String), lstKisotanka As List(Of KisoTanka), lstJyokenMeisai As List(Of Jyoken_Meisai), ByRef dicMitumoritnkaOrg As Dictionary(Of String, Decimal), ByRef dicHosei As Dictionary(Of String, Decimal), ByRef dicShiki_Hosei_Moji As Dictionary(Of String, String), ByRef dicAtaiKijyun As Dictionary(Of String, Decimal), ByRef dicAtaiTiku As Dictionary(Of String, Decimal), dic発注者別_基準単価 As Dictionary(Of String, String), dic設定 As Dictionary(Of String, Object)) As Boolean

            Try

                Dim str基準単価 As String = ""
                Dim strKisoSinkiCode As String = ""
                Dim temp_ataiKijyun As New Dictionary(Of String, Decimal)
                ' Both price dictionaries start empty on each call, because the Add calls below
                ' would otherwise meet keys left over from an earlier run.
                dicAtaiKijyun.Clear()
                dicAtaiTiku.Clear()

                ' The early False return needs all of the following: no conditions, mode 置換, and a
                ' 条件開始行 setting that parses as an integer of 0 or more. For example, "0" returns
                ' False, while "-1" or a missing setting lets the method continue.
                If lstJyoken Is Nothing OrElse (lstJyoken.Count() = 0) Then
                    If (H2_SP_Yobidashi.gstrMode = "置換") Then
                        If dic設定.ContainsKey("条件開始行") Then
                            Dim _kaisibangou As Integer
                            ' IsNumeric accepts "1.5" but Integer.TryParse rejects it, so a
                            ' fractional setting never triggers the early return.
                            If IsNumeric(dic設定("条件開始行")) = True Then
                                If Integer.TryParse(dic設定("条件開始行"), _kaisibangou) = True Then
                                    If _kaisibangou > -1 Then
                                        Return False
                                    End If
                                End If
                            End If

                        End If
                    End If
                End If

                ' KijyunCode receives dicCode together with the settings, the conditions and the
                ' base prices. From here on, dicCode is read as key to basis code.
                Dim Calc As New H2_ViewModelClass
                Calc.KijyunCode(dic設定, dicCode, lstJyoken, lstJyokenMeisai, lstKisotanka)
                Dim _skD As New SkClasses.Common.Dictionary
                ' dicCopy takes the destination first, so dicCode_Kijyun keeps the codes as they
                ' are before the remapping further down replaces dicCode.
                _skD.dicCopy(dicCode_Kijyun, dicCode)
                Dim DAIHYOU_key As String = ""
                Dim DAIHYOU_code As String = ""
                ' The new mapping is collected here and swapped into dicCode only after the loop,
                ' because dicCode is being enumerated.
                Dim DAIHYOU_bcode As New Dictionary(Of String, String)
                For Each kvp As KeyValuePair(Of String, String) In dicCode

                    ' The basis price comes back as a string and is computed from the first
                    ' condition only; text that is not numeric means no price was found.
                    str基準単価 = Calc.TankaKeisan(strHacyusya, lstJyoken(0), kvp.Key, dic発注者別_基準単価, dic設定, lstJyokenMeisai)

                    If IsNumeric(str基準単価) = False Then
                        ' A key with a blank code and no price is skipped silently; only non-blank
                        ' codes produce the message.
                        If String.IsNullOrWhiteSpace(kvp.Value) = False Then
                            MessageBox.Show("基準単価が存在しません。⇒発注者:" & strHacyusya & "  Key:" & kvp.Key & "[" & kvp.Value & "]")
                        End If

                    Else

                        ' Three entries start with the same value. The key itself and "_org"
                        ' follow the learned overrides, while "_org1" keeps the calculated price.
                        ' For example, with a calculated 1200 and a learned 変更基準単価 of 1300, the
                        ' key and _org become 1300 and _org1 stays 1200.
                        dicAtaiKijyun.Add(kvp.Key, CDec(str基準単価))
                        dicAtaiKijyun.Add(kvp.Key & "_org", dicAtaiKijyun(kvp.Key))

                        dicAtaiKijyun.Add(kvp.Key & "_org1", dicAtaiKijyun(kvp.Key))
                        '学習した基準単価
                        If H2_SP_Yobidashi.gdicGakusyu.ContainsKey(kvp.Key & "_基準") = True Then

                            If IsNumeric(skData.PrmGet(H2_SP_Yobidashi.gdicGakusyu.Item(kvp.Key & "_基準"), "変更基準単価")) Then
                                dicAtaiKijyun.Item(kvp.Key) = CDec(skData.PrmGet(H2_SP_Yobidashi.gdicGakusyu.Item(kvp.Key & "_基準"), "変更基準単価"))
                                dicAtaiKijyun.Item(kvp.Key & "_org") = dicAtaiKijyun(kvp.Key)
                            End If
                            ' 手入力基準単価 is checked after 変更基準単価, so when both are numeric the
                            ' manually entered value wins.
                            If IsNumeric(skData.PrmGet(H2_SP_Yobidashi.gdicGakusyu.Item(kvp.Key & "_基準"), "手入力基準単価")) Then
                                dicAtaiKijyun.Item(kvp.Key) = CDec(skData.PrmGet(H2_SP_Yobidashi.gdicGakusyu.Item(kvp.Key & "_基準"), "手入力基準単価"))
                                dicAtaiKijyun.Item(kvp.Key & "_org") = dicAtaiKijyun(kvp.Key)
                            End If

                        End If

                    End If
                    ' By default each key maps to its own basis code, and a match found below
                    ' replaces that default.
                    strKisoSinkiCode = ""
                    DAIHYOU_bcode.Add(kvp.Key, kvp.Value)
                    ' The first search uses gdict421. Entries whose A010 contains 置換開始 are
                    ' skipped, and the first entry whose A011 matches the key's code through
                    ' CompareKisoCode supplies the representative code from A012.
                    For Each kvp4_2_1 In H2_SP_Yobidashi.gdict421
                        If String.IsNullOrWhiteSpace(skData.PrmGet(kvp4_2_1.Value, "A010")) = False Then
                            If skData.PrmGet(kvp4_2_1.Value, "A010").Contains("置換開始") Then
                                Continue For
                            End If
                        End If
                        Dim value = kvp4_2_1.Value
                        If Calc.CompareKisoCode(kvp.Value, skData.PrmGet(value, "A011")) And kvp.Value <> "" Then
                            strKisoSinkiCode = kvp.Key
                            DAIHYOU_code = skData.PrmGet(kvp4_2_1.Value, "A012")
                            ' When KisoKensaku finds base-price records for the A012 code, the
                            ' A001 of the first record replaces it; otherwise the raw A012 value
                            ' is kept.
                            Dim _kisoList = Calc.KisoKensaku(DAIHYOU_code, lstKisotanka, "", dic設定)
                            If _kisoList.Count() > 0 Then
                                DAIHYOU_code = _kisoList.First().A001
                            End If
                            DAIHYOU_key = skData.PrmGet(kvp4_2_1.Value, "A010")

                            Exit For
                        End If
                    Next
                    ' Only when gdict421 gives no match does the second search over the learned
                    ' entries run.
                    If strKisoSinkiCode <> "" Then
                        DAIHYOU_bcode(strKisoSinkiCode) = DAIHYOU_code
                    Else


                        For Each kvp4_2_1 In H2_SP_Yobidashi.gdicGakusyu
                            'v.(405][5]基準単価を歩掛単価に置き換える
                            Dim kv = kvp4_2_1.Value
                            ' In Visual Basic, And binds tighter than Or, so this reads as two
                            ' complete three-part tests joined by Or. Each one compares the table
                            ' code from its fifth character on, the key's basis code and the
                            ' entry's A011. A hit takes A012 as it stands, without KisoKensaku,
                            ' and runs before the 置換開始 skip.
                            If H2_SP_Yobidashi.gstr単価表コード.Substring(4) = "B3K00011-422510-00".Substring(4) And kvp.Value = "D0 D011050100150000000000" And skData.PrmGet(kv, "A011") = "D0 D099000000014000000000" _
                                Or H2_SP_Yobidashi.gstr単価表コード.Substring(4) = "B3K00011-422520-00".Substring(4) And kvp.Value = "D0 D011050100350000000000" And skData.PrmGet(kv, "A011") = "D0 D099000000016000000000" Then
                                strKisoSinkiCode = kvp.Key
                                DAIHYOU_code = skData.PrmGet(kvp4_2_1.Value, "A012")
                                DAIHYOU_key = skData.PrmGet(kvp4_2_1.Value, "A010")
                                ' The match is copied into gdict421, replacing any entry already
                                ' stored under the same key.
                                H2_SP_Yobidashi.gdict421(kvp4_2_1.Key) = kvp4_2_1.Value
                                Exit For
                            End If

                            ' The same 置換開始 skip as in the first search applies to learned
                            ' entries.
                            If String.IsNullOrWhiteSpace(skData.PrmGet(kvp4_2_1.Value, "A010")) = False Then
                                If skData.PrmGet(kvp4_2_1.Value, "A010").Contains("置換開始") Then
                                    Continue For
                                End If
                            End If
                            ' On an ordinary match the learned entry is also added to gdict421, so
                            ' the first search finds it for later keys and later calls.
                            If Calc.CompareKisoCode(kvp.Value, skData.PrmGet(kv, "A011")) And kvp.Value <> "" Then
                                strKisoSinkiCode = kvp.Key
                                DAIHYOU_code = skData.PrmGet(kvp4_2_1.Value, "A012")
                                Dim _kisoList = Calc.KisoKensaku(DAIHYOU_code, lstKisotanka, "", dic設定)
                                If _kisoList.Count() > 0 Then
                                    DAIHYOU_code = _kisoList.First().A001
                                End If

                                DAIHYOU_key = skData.PrmGet(kvp4_2_1.Value, "A010")
                                H2_SP_Yobidashi.gdict421.Add(kvp4_2_1.Key, kvp4_2_1.Value)
                                Exit For
                            End If

                        Next

                        ' If neither search matches, the key keeps the code placed in
                        ' DAIHYOU_bcode at the start of the iteration.
                        If strKisoSinkiCode <> "" Then
                            DAIHYOU_bcode(strKisoSinkiCode) = DAIHYOU_code
                        End If
                    End If
                Next

                'DAIHYOU_Bcode
                dicCode.Clear()
                ' dicCode is refilled in the order the keys were first met, now holding
                ' representative codes instead of basis codes.
                For Each kvp In DAIHYOU_bcode
                    dicCode.Add(kvp.Key, kvp.Value)
                Next
                ' Each rate comes from the first condition, and any value that is not numeric
                ' becomes 0. For example, an empty k1_Percentage gives K1r = 0, and "12.5" gives
                ' 12.5.
                dicKoseiKijyun.Add("K1r", CDec(IIf(IsNumeric(lstJyoken(0).k1_Percentage), lstJyoken(0).k1_Percentage, 0)))
                dicKoseiKijyun.Add("K2r", CDec(IIf(IsNumeric(lstJyoken(0).k2_Percentage), lstJyoken(0).k2_Percentage, 0)))
                dicKoseiKijyun.Add("K3r", CDec(IIf(IsNumeric(lstJyoken(0).k3_Percentage), lstJyoken(0).k3_Percentage, 0)))
                dicKoseiKijyun.Add("Kr", CDec(IIf(IsNumeric(lstJyoken(0).kikai_Percentage), lstJyoken(0).kikai_Percentage, 0)))

                dicKoseiKijyun.Add("R1r", CDec(IIf(IsNumeric(lstJyoken(0).R1_Percentage), lstJyoken(0).R1_Percentage, 0)))
                dicKoseiKijyun.Add("R2r", CDec(IIf(IsNumeric(lstJyoken(0).R2_Percentage), lstJyoken(0).R2_Percentage, 0)))
                dicKoseiKijyun.Add("R3r", CDec(IIf(IsNumeric(lstJyoken(0).R3_Percentage), lstJyoken(0).R3_Percentage, 0)))
                dicKoseiKijyun.Add("R4r", CDec(IIf(IsNumeric(lstJyoken(0).R4_Percentage), lstJyoken(0).R4_Percentage, 0)))
                dicKoseiKijyun.Add("Rr", CDec(IIf(IsNumeric(lstJyoken(0).Roumu_Percentage), lstJyoken(0).Roumu_Percentage, 0)))


                dicKoseiKijyun.Add("Z1r", CDec(IIf(IsNumeric(lstJyoken(0).Z1_Percentage), lstJyoken(0).Z1_Percentage, 0)))
                dicKoseiKijyun.Add("Z2r", CDec(IIf(IsNumeric(lstJyoken(0).Z2_Percentage), lstJyoken(0).Z2_Percentage, 0)))
                dicKoseiKijyun.Add("Z3r", CDec(IIf(IsNumeric(lstJyoken(0).Z3_Percentage), lstJyoken(0).Z3_Percentage, 0)))
                dicKoseiKijyun.Add("Z4r", CDec(IIf(IsNumeric(lstJyoken(0).Z4_Percentage), lstJyoken(0).Z4_Percentage, 0)))
                dicKoseiKijyun.Add("Zr", CDec(IIf(IsNumeric(lstJyoken(0).Zairyou_Percentage), lstJyoken(0).Zairyou_Percentage, 0)))

                dicKoseiKijyun.Add("S1r", CDec(IIf(IsNumeric(lstJyoken(0).S1_Percentage), lstJyoken(0).S1_Percentage, 0)))
                dicKoseiKijyun.Add("S2r", CDec(IIf(IsNumeric(lstJyoken(0).S2_Percentage), lstJyoken(0).S2_Percentage, 0)))
                dicKoseiKijyun.Add("S3r", CDec(IIf(IsNumeric(lstJyoken(0).S3_Percentage), lstJyoken(0).S3_Percentage, 0)))
                dicKoseiKijyun.Add("Sr", CDec(IIf(IsNumeric(lstJyoken(0).Shijou_Percentage), lstJyoken(0).Shijou_Percentage, 0)))
                ' P holds the standard price rather than a rate, with the same fallback to 0.
                dicKoseiKijyun.Add("P", CDec(IIf(IsNumeric(lstJyoken(0).Standard_price), lstJyoken(0).Standard_price, 0)))

                ' Nothing above this call adds to dicAtaiTiku, so every area price read below has
                ' been filled in by GetKisoTanka_New or by the later steps of this method.
                GetKisoTanka_New(dicCode, dicCode_Kijyun, dicAtaiKijyun, dicAtaiTiku, lstKisotanka, lstTankahyoMeisai, dicMitumoritnkaOrg, dicHosei, dic設定)

                Dim sm As New SkClasses.Common.SkStringMath.SkStringMath

                ' Truncation applies only when the basis-price source is 建設物価調査会, 歩掛年月 is a valid
                ' date, and GetBukaNen falls inside the half-open range below, which includes the
                ' lower bound and excludes the upper one.
                If _skD.ValueGet(dic設定, "適用基準単価") = "建設物価調査会" Then
                    If IsDate(_skD.ValueGet(dic設定, "歩掛年月", "")) Then
                        If GetBukaNen(dic設定) >= 20190401 AndAlso GetBukaNen(dic設定) < 20220401 Then
                            For Each _tanka In lstTankahyoMeisai
                                ' A detail row qualifies only when its stripped SPKijyun_DCode
                                ' also equals the row's own A001. The area price stored under the
                                ' row's SPKubun is then passed through HasuSyori with 切り捨て and 3.
                                If String.IsNullOrWhiteSpace(skData.PrmGet(_tanka.M900, "SPKijyun_DCode")) = False Then
                                    Dim _code = Calc.コード_先頭3バイト削除(skData.PrmGet(_tanka.M900, "SPKijyun_DCode"))
                                    ' Contains tests for a substring of the joined code list, so
                                    ' any code that appears inside one of the four listed codes
                                    ' passes this test.
                                    If "D003030570040000000000 D003030578220000000000 D003030574080000000000 D003030178220000000000".Contains(_code) Then
                                        Dim _kubun = skData.PrmGet(_tanka.M900, "SPKubun")
                                        If dicAtaiTiku.ContainsKey(_kubun) Then
                                            If IsNumeric(dicAtaiTiku.Item(_kubun)) Then
                                                If _code = _tanka.A001 Then
                                                    dicAtaiTiku.Item(_kubun) = CDec(sm.HasuSyori("", "切り捨て", 3, dicAtaiTiku.Item(_kubun)))
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If


                Dim vmCa0 As New H2Classes.ViewModel.ViewModel_Calc
                ' Iterating over a copy lets the loop reassign dicCode entries without disturbing
                ' the enumeration.
                Dim dicCodeCopy As New Dictionary(Of String, String)
                _skD.dicCopy(dicCodeCopy, dicCode)
                For Each kvp In dicCodeCopy
                    ' Only codes that are two characters or shorter, or that have Z as their
                    ' second character, are considered. OrElse ensures Substring runs only on
                    ' codes of length three or more.
                    If skData.PrmGet(kvp.Value, "コード", vbTab).Length <= 2 OrElse skData.PrmGet(kvp.Value, "コード", vbTab).Substring(1, 1) = "Z" Then

                        '検索キーの保存
                        Dim key As String = skData.PrmGet(dicCode(kvp.Key), "dicNo", vbTab)

                        Dim _stu_tmp As String = skData.PrmGet(H2_SP_Yobidashi.gdicT010(key), "M900", vbTab)

                        Dim _kiso単価 As String = skData.PrmGet(H2_SP_Yobidashi.gdicT010(key), "C014", vbTab)

                        Dim 単価表単位 As String = skData.PrmGet(dicCode(kvp.Key), "単位", vbTab)
                        Dim M014 As String = skData.PrmGet(dicCode(kvp.Key), "M014", vbTab)
                        Dim tempM900 As String = skData.PrmGet(dicCode(kvp.Key), "M900", vbTab)

                        Dim kijyunTankaTanni As String = skData.PrmGet(tempM900, "SPKijyun_単位")
                        Dim kkk As String = skData.PrmGet(_stu_tmp, "換算単位")
                        Dim rH5 As String = skData.PrmGet(_stu_tmp, "換算単価")

                        ' Conversion needs three things: the basis-price unit equals 換算単位, it
                        ' differs from the table unit, and 換算単価 has the form "a:b" with both parts
                        ' numeric. For example, "350:2" passes 350 to Cal_M014, and the 2 is only
                        ' checked.
                        If kijyunTankaTanni = kkk AndAlso kijyunTankaTanni <> 単価表単位 AndAlso Not IsNothing(rH5) AndAlso Split(rH5, ":").Count = 2 _
                        AndAlso IsNumeric(Split(rH5, ":")(0)) AndAlso IsNumeric(Split(rH5, ":")(1)) Then

                            Dim 単価 As String = Split(rH5, ":")(0)
                            単価 = Cal_M014(M014, 単価, tempM900, dic設定, kvp.Value).ToString
                            ' The converted price replaces the area price. 換算単位 is then written as
                            ' M013 into three places: the dicCode entry, the gdicT010 record and
                            ' the first base-price record found for that record's A001.
                            dicAtaiTiku(kvp.Key) = CDec(単価)
                            dicCode(kvp.Key) = skData.PrmSet(dicCode(kvp.Key), "M013='" & kkk & "'", vbTab)

                            H2_SP_Yobidashi.gdicT010(key) = skData.PrmSet(H2_SP_Yobidashi.gdicT010(key), "M013 ='" & kkk & "'", vbTab)
                            Dim _a001 As String = skData.PrmGet(H2_SP_Yobidashi.gdicT010(key), "A001", vbTab)
                            Calc.KisoKensaku(_a001, lstKisotanka, "", dic設定).First().M013 = "'" & kkk & "'"
                        End If

                    End If
                Next

                ' This value is used both as an index into the comma-separated 条件選択番号 and as the
                ' row index into lstJyokenMeisai. It is 3 for tables whose code contains 410040
                ' and 0 for others, while the default of 1 is never used as an index because this
                ' block is skipped.
                Dim int残材加算行 As Integer = 1
                If Calc.Check_Combolist_RobanSekokubun(H2_SP_Yobidashi.gstr単価表コード, 1, lstJyokenMeisai) Then
                    If lstJyoken.Count() = 1 Then

                        Dim _名前 As String

                        If H2_SP_Yobidashi.gstr単価表コード.Contains("410040") Then
                            _名前 = lstJyoken(0).J4_name
                            int残材加算行 = 3
                        Else
                            _名前 = lstJyoken(0).J1_name
                            int残材加算行 = 0
                        End If

                        Dim _種別, _ScaleID As String
                        Dim _selectNum As Integer
                        ' For example, a 条件選択番号 of "2,5,1" at index 0 gives 2, and a part that is
                        ' not an integer gives -1.
                        If Integer.TryParse(Split(skData.PrmGet(lstJyoken(0).Rem2, "条件選択番号"), ",")(int残材加算行), _selectNum) = False Then
                            _selectNum = -1
                        End If

                        ' A name such as "実数入力_S1_T2" gives a _ScaleID of S1 and a _種別 of T2.
                        If _名前.Contains("実数入力_") Then
                            _種別 = Split(Split(_名前, "実数入力_")(1), "_")(1)
                            _ScaleID = Split(Split(_名前, "実数入力_")(1), "_")(0)

                            With lstJyokenMeisai(int残材加算行)
                                If .タイトル <> _名前 Then
                                    .タイトル = _名前
                                    ' The rebuilt condition keeps the text before the first 実数入力_
                                    ' and appends "実数入力_S1_T2_nm)" for the example above, because
                                    ' of the {1}_{0} order in the format string.
                                    Dim _選択 As String = Split(.選択条件, "実数入力_")(0)
                                    _選択 &= String.Format("実数入力_{1}_{0}_nm)", _種別, _ScaleID)
                                    .選択条件 = _選択
                                    ' A selection number of 2 is stored as 1; values of 0 or less,
                                    ' including the -1 fallback, leave 選択番号 unchanged.
                                    If _selectNum > 0 Then
                                        .選択番号 = _selectNum - 1
                                    End If
                                End If
                            End With

                        End If

                    End If
                End If

                ''用途変数計算式**************
                '//律速判定
                '//残材処分加算　振分
                jyoken_Jisu(dicAtaiKijyun, dicKoseiHosei, lstJyokenMeisai, dicAtaiTiku)

                ' jyoken_Jisu has just run with the basis prices, the correction texts, the
                ' condition details and the area prices. HensuKeisan_Cal then does the final
                ' calculation, and its False result is passed straight back.
                If HensuKeisan_Cal(dicCode, dicKoseiKijyun, dicKoseiHosei, dicAtaiKijyun, dicAtaiTiku, lstTankahyoMeisai, lstTankahyoHyodai, lstJyokenMeisai, lstKisotanka, dicShiki_Hosei_Moji, strHacyusya, dic設定) = False Then
                    Return False
                End If

                Return True
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message,
                     EventLogEntryType.Warning, 1)

                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                MessageBox.Show("HensuKeisanに失敗しました" & ex.Message)
                Return False
            End Try
        End Function


    End Class
