' Reads a name-to-value bundle of linked settings and spreads it into shared settings
' dictionaries, numeric mode flags, per-table dictionaries (T010, T040, T041, T055, T420, T421,
' T423, T424, T427) and the caller's ByRef outputs. Each entry is dispatched either by its full
' trimmed key or by the lowercased text before its first underscore. Once the loop has finished,
' the learning keywords are turned into inherited conditions, the orderer condition gets a
' fallback, and the collected update parameters are applied. Because the パラメータセンタ設定_優先順 branch
' clears gdic設定, settings stored there by entries enumerated earlier are lost. The method returns
' True on success, or logs, shows the error and returns False.
Imports System.Windows.Forms

Imports H2.Kihon
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common
Imports SkClasses.WPF
Imports SkClasses.WPF.Gakusyu
Imports Lanmelio.wpfBase

Partial Public Class H2_SP_Yobidashi
    Implements IDisposable
    ''' <summary>
    ''' The ByRef outputs for orderer, prefecture variant and master name are assigned only when
    ''' their keys are present; otherwise they keep the caller's values. dicSelectedJokenOld gets
    ''' its own copy of every T523 pair so the caller keeps the selection as it was read.
    ''' </summary>
    Private Function Read_renkeiData(ByVal dicNet As Dictionary(Of String, Object), ByRef dicSelectedJokenOld As Dictionary(Of String, String), ByRef strHacyusya_県別 As String,
                                     ByRef strHacyusya As String, ByRef str発注者マスター名 As String, ByRef lstsp_Keisu As List(Of JyokenClass)) As Boolean
        Try
            Dim swJyoken As New H2_SP_JyokenJIdo
            Dim _vm As New H2_ViewModelClass
            Dim skd As New SkClasses.Common.SkStringMath.SkStringData
            ' These globals are reset to their defaults before the loop so that only keys present
            ' in this bundle can override them; the jyoukensentaku default of 2 matches the
            ' fallback its branch uses for non-numeric values.
            gintjyoukensentaku = 2
            gintjyoukentab = 0
            gstrPDF条件 = String.Empty

            Dim s更新パラメータ As String = ""
            Dim strキーワード As String = ""
            ' This is the nested-dictionary helper used to serialize and deserialize dictionaries
            ' to text and back, and to copy them.
            Dim dics As New Dictionary
            Dim s As New SkClasses.Common.SkStringMath.SkStringMath

            Dim strName As String = Join(dicNet.Keys.ToArray, vbCrLf)
            Dim dicKeywordToKey As New Dictionary(Of String, String)
            ' It maps keyword spellings of calculation keys to internal keys and is consulted only
            ' by the keisan branch.
            dicKeywordToKey = 計算設定kyeword変換()
            For Each list1 In dicNet
                ' The key is trimmed and compared case-insensitively. Only the 施工パッケージ設定
                ' sub-dictionary of the deserialized value is kept: it is serialized to text, has
                ' its names rewritten, and is then deserialized into gdic設定.
                If (LCase(list1.Key.Trim) = LCase("パラメータセンタ設定_優先順")) Then
                    _strパラメータセンタ設定_優先順 = list1.Value

                    Dim dic1 As New Dictionary(Of String, Object)
                    dics.dicserializeReverce(0, dic1, _strパラメータセンタ設定_優先順)
                    Dim dic2 As New Dictionary(Of String, Object)
                    dics.dicCopy(dic2, dic1("施工パッケージ設定"))

                    Dim sTmp As String = ""
                    dics.dicserialize(0, dic2, sTmp)

                    ' The replacements run on the serialized text, so they change keys and values
                    ' alike wherever the substring occurs, not just whole entries.
                    sTmp = skReplace(sTmp, "アスコン", "ｱｽﾌｧﾙﾄ")
                    sTmp = skReplace(sTmp, "生コン", "生ｺﾝ")
                    sTmp = skReplace(sTmp, "夜間労務割増自動設定機能使用フラグ", "夜間割増自動設定機能使用フラグ")

                    ' Clearing here discards anything earlier entries already put into gdic設定; the
                    ' raw string is stored back afterwards under its own key.
                    gdic設定.Clear()
                    dics.dicserializeReverce(0, gdic設定, sTmp)
                    dics.ValueSet(gdic設定, "パラメータセンタ設定_優先順", _strパラメータセンタ設定_優先順)
                ElseIf (LCase(list1.Key.Trim) = LCase("追加コンボリスト")) Then
                    _str追加コンボリスト = list1.Value
                    Dim dic1 As New Dictionary(Of String, Object)
                    dics.dicserializeReverce(0, dic1, _str追加コンボリスト)
                    Dim dic2 As New Dictionary(Of String, Object)
                    dics.dicserializeReverce(0, dic2, _str追加コンボリスト)
                    ' Entries are added rather than overwritten, so each combo-list name may
                    ' appear only once in gdic追加コンボリスト.
                    For Each l2 In dic2
                        gdic追加コンボリスト.Add(l2.Key, l2.Value)
                    Next
                ElseIf list1.Key.Trim = "計算設定_端数処理" OrElse list1.Key.Trim = "表題単価端数処理" OrElse list1.Key.Trim = "明細単価端数処理" Then
                    ' These three rounding keys are matched exactly and case-sensitively after
                    ' trimming, and they are stored under the untrimmed key.
                    gdic設定.Add(list1.Key, list1.Value)
                Else
                    ' Only the text before the first underscore selects a branch, lowercased and
                    ' trimmed. For example, "T055_01_K001" gives "t055". That is why the later
                    ' branches can compare against lowercase literals.
                    Dim keys As String() = Split(list1.Key, "_")
                    Dim key1 As String = LCase(keys(0)).Trim
                    If key1 = LCase("L000") OrElse key1 = LCase("L001") OrElse key1 = LCase("L002") OrElse key1 = LCase("M900") OrElse key1 = LCase("対象年度") OrElse key1 = LCase("タイプ") Then
                        ' For these prefixes the whole original key is stored, so every suffixed
                        ' variant becomes its own setting.
                        gdic設定.Add(list1.Key, list1.Value)
                    ElseIf key1 = LCase("mode") Then
                        ' This is the pattern for numeric flags: a non-numeric value falls back to
                        ' a fixed default (2 here, 0 for most others), and a numeric value is
                        ' assigned directly.
                        If Not IsNumeric(list1.Value) Then
                            gintSyanaiMode = 2
                        Else
                            gintSyanaiMode = list1.Value
                        End If
                    ElseIf key1 = LCase("施工P条件名対応") Then
                        ' The raw value is handed to the view model along with gdic設定 and
                        ' _str施工P条件名対応.
                        _vm.施工P条件名対応(list1.Value, gdic設定, _str施工P条件名対応)
                    ElseIf key1 = LCase("更新パラメータ") Then
                        ' This is only collected here; it is applied after the loop in
                        ' set_更新パラメータ, once all other settings are in place.
                        s更新パラメータ = list1.Value.trim()
                    ElseIf key1 = LCase("発注者") Then
                        strHacyusya = list1.Value.trim
                    ElseIf key1 = LCase("発注者マスター名") Then
                        str発注者マスター名 = list1.Value.trim
                    ElseIf key1 = LCase("ProKiniri") Then
                        If Not IsNumeric(list1.Value) Then
                            gintProKiniri = 0
                        Else
                            gintProKiniri = list1.Value
                        End If
                    ElseIf key1 = LCase("ProJidoSekisan") Then
                        If Not IsNumeric(list1.Value) Then
                            gintProJidoSekisan = 0
                        Else
                            gintProJidoSekisan = list1.Value
                        End If
                    ElseIf key1 = LCase("県別仕様区分") Then
                        strHacyusya_県別 = list1.Value.trim
                    ElseIf key1 = LCase("条件_発注者") OrElse
                        key1 = LCase("条件") Then
                        gstr条件_発注者 = Trim(list1.Value)
                    ElseIf key1 = LCase("歩掛年月") Then
                        gstr歩掛年月 = Trim(list1.Value)
                        ' A value that is not a date is replaced by a fixed far-future date
                        ' string, so later code always sees a parseable date.
                        If Not IsDate(gstr歩掛年月) Then
                            gstr歩掛年月 = Trim("2099/04/04")
                        End If
                    ElseIf key1 = LCase("mitumorihyoji") Then
                        If Not IsNumeric(list1.Value) Then
                            gintMitumjoriHyoji = 0
                        Else
                            gintMitumjoriHyoji = list1.Value
                        End If
                    ElseIf key1 = LCase("モード") Then
                        If Not IsNumeric(list1.Value) Then
                            gintモード = 0
                        Else
                            gintモード = list1.Value
                        End If
                    ElseIf key1 = LCase("prokubu") Then
                        If Not IsNumeric(list1.Value) Then
                            gintProKubu = 0
                        Else
                            gintProKubu = list1.Value
                        End If
                    ElseIf key1 = LCase("標準mdb") Then
                        gstr標準mdb = Trim(list1.Value)
                    ElseIf key1 = LCase("ﾕｰｻﾞｰmdb") Then
                        gstrﾕｰｻﾞｰmdb = Trim(list1.Value)
                    ElseIf key1 = LCase("支給品費設定") Then
                        gstr支給品費設定 = Trim(list1.Value)
                    ElseIf key1 = LCase("tankahyogamen") Then
                        If Not IsNumeric(list1.Value) Then
                            gintGamenNo = 0
                        Else
                            gintGamenNo = list1.Value
                        End If
                    ElseIf key1 = LCase("条件自動設定") Then
                        If Not IsNumeric(list1.Value) Then
                            ' For these two keys a non-numeric value becomes 0, and a numeric
                            ' value is stored as an Integer in gdic設定.
                            gdic設定("条件自動設定") = 0
                        Else
                            gdic設定("条件自動設定") = CInt(list1.Value)
                        End If
                    ElseIf key1 = LCase("工種未契約") Then
                        If Not IsNumeric(list1.Value) Then
                            gdic設定("工種未契約") = 0
                        Else
                            gdic設定("工種未契約") = CInt(list1.Value)
                        End If
                    ElseIf key1 = LCase("jyoukensentaku") Then
                        ' A non-numeric value falls back to 2, the same value the method set
                        ' before the loop.
                        If Not IsNumeric(list1.Value) Then
                            gintjyoukensentaku = 2
                        Else
                            gintjyoukensentaku = list1.Value
                        End If
                    ElseIf key1 = LCase("名称表示") Then
                        If Not IsNumeric(list1.Value) Then
                            gint名称表示 = 0
                        Else
                            gint名称表示 = list1.Value
                        End If
                    ElseIf key1 = LCase("規格表示") Then
                        If Not IsNumeric(list1.Value) Then
                            gint規格表示 = 0
                        Else
                            gint規格表示 = list1.Value
                        End If
                    ElseIf key1 = LCase("基準単価編集") Then
                        _str基準単価_編集 = CStr(list1.Value)
                        ' The text is converted from keyword form to key form before use; for the
                        ' editing variant, the converted text is also deserialized into
                        ' gdic基準単価_編集.
                        _str基準単価_編集 = KeywordHenkanToKey(_str基準単価_編集)
                        dics.dicserializeReverce(0, gdic基準単価_編集, _str基準単価_編集)
                    ElseIf key1 = LCase("基準単価") Then
                        _str基準単価 = CStr(list1.Value)
                        _str基準単価 = KeywordHenkanToKey(_str基準単価)
                    ElseIf key1 = LCase("参照リスト") Then
                        _str参照リスト = CStr(list1.Value)
                    ElseIf key1 = LCase("置換コード") Then
                        _str置換コード = CStr(list1.Value)
                        _str置換コード = KeywordHenkanToKey(_str置換コード)
                    ElseIf key1 = LCase("タイヤ損耗費引継") Then
                        _dic設定ワーク.Add("タイヤ損耗費引継", CStr(list1.Value))
                    ElseIf key1 = LCase("夜間割増引継") Then
                        _dic設定ワーク.Add("夜間割増引継", CStr(list1.Value))
                    ElseIf key1 = LCase("自動積み上げ") Then
                        ' This check-then-set pattern lets a repeated key overwrite the earlier
                        ' value instead of failing on Add.
                        If gdic設定.ContainsKey("自動積み上げ") Then
                            gdic設定("自動積み上げ") = list1.Value
                        Else
                            gdic設定.Add("自動積み上げ", list1.Value)
                        End If
                    ElseIf key1 = LCase("明細ユーザー集計区分") Then
                        _Str明細ユーザー集計区分 = CStr(list1.Value)
                        If gdic設定.ContainsKey("明細ユーザー集計区分") Then
                            gdic設定("明細ユーザー集計区分") = list1.Value
                        Else
                            gdic設定.Add("明細ユーザー集計区分", list1.Value)
                        End If
                    ElseIf key1 = LCase("県土木部単価") Then
                        _Str県土木部単価 = CStr(list1.Value)
                    ElseIf key1 = LCase("明細種類機能") Then
                        If gdic設定.ContainsKey("明細種類機能") Then
                            gdic設定("明細種類機能") = list1.Value
                        Else
                            gdic設定.Add("明細種類機能", list1.Value)
                        End If
                    ElseIf key1 = LCase("明細区分毎") Then
                        ' The short key 明細区分毎 is stored under the longer setting name
                        ' 明細区分毎_明細種類_初期値.
                        If gdic設定.ContainsKey("明細区分毎_明細種類_初期値") Then
                            gdic設定("明細区分毎_明細種類_初期値") = list1.Value
                        Else
                            gdic設定.Add("明細区分毎_明細種類_初期値", list1.Value)
                        End If

                    ElseIf key1 = "keisan" Then
                        Dim keyStr = ""
                        ' The trimmed full key is looked up in the keyword map. When it is not
                        ' found, the original untrimmed key is used for gdicKeisan.
                        If dicKeywordToKey.ContainsKey(Trim(list1.Key)) Then
                            keyStr = dicKeywordToKey(Trim(list1.Key))
                        Else
                            keyStr = list1.Key
                        End If
                        gdicKeisan.Add(keyStr, list1.Value)
                    ElseIf key1 = "keyword" Then
                        _strキーワード = list1.Value
                        ' Each CRLF-separated line of the keyword text is fed separately to the
                        ' condition reader together with the master substitution list.
                        For Each l0 In Split(CStr(list1.Value), vbCrLf)
                            swJyoken.Yomikomi_CT_Kiso(l0, gdic土木マスター置換用リスト)
                        Next
                    ElseIf key1 = "csv+" Then
                        _strCSV追加 = list1.Value
                    ElseIf key1 = "csv" Then
                        _strCSV = list1.Value
                    ElseIf key1 = LCase("GAKU") Then
                        Dim sguid = ""
                        Dim skey = ""
                        If Split(list1.Value, vbTab)(0).Length > 0 Then
                            sguid = skReplace(Split(list1.Value, vbTab)(0), "T055", "T421")
                            skey = If(CStr(list1.Value).IndexOf(vbTab) >= 0, CStr(list1.Value).Substring(CStr(list1.Value).IndexOf(vbTab) + 1), "")
                        Else
                            sguid = list1.Value
                            skey = list1.Value
                        End If
                        If Not gdicGakusyu.ContainsKey(sguid) Then
                            gdicGakusyu.Add(sguid, skey)
                        Else
                            gdicGakusyu(sguid) = skey
                        End If
                    ElseIf key1 = "t040" Then
                        gdicT040.Add(Trim(list1.Key), list1.Value)
                    ElseIf key1 = "t041" Then
                        ' Unlike T040, a repeated T041 key keeps its first value and ignores later
                        ' ones.
                        If Not gdicT041.ContainsKey(Trim(list1.Key)) Then
                            gdicT041.Add(Trim(list1.Key), list1.Value)
                        End If
                    ElseIf key1 = "t055" Then
                        If gblnH2Mode Then
                            Dim skes = Split(list1.Key, "_")
                            ' In H2 mode, only keys with exactly three parts and a four-character
                            ' third part are normalized; a value that is whitespace only stores
                            ' nothing.
                            If skes.Count = 3 AndAlso skes(2).Length = 4 Then
                                Dim str = CStr(list1.Value)
                                If Not String.IsNullOrWhiteSpace(str) Then
                                    ' A comma list is expanded into one entry per element. Each
                                    ' key is built from the first two parts, the first character
                                    ' of the third part and a counter formatted by StrSuti with
                                    ' "D3", starting at 1; each value becomes "A001=" plus the
                                    ' element. For example, value "x,y" gives two entries with
                                    ' values "A001=x" and "A001=y".
                                    If Split(str, ",").Count > 1 Then
                                        Dim n = 1
                                        Dim str1 = Split(list1.Key, "_")(0) & "_" & Split(list1.Key, "_")(1)
                                        For Each i1 In Split(str, ",")
                                            gdicT055.Add(str1 & "_" & Split(list1.Key, "_")(2).Substring(0, 1) & s.StrSuti("D3", n), "A001=" & i1)
                                            n = n + 1
                                        Next

                                    Else
                                        ' A single value gets the "A001=" prefix unless it already
                                        ' contains A001=, contains 一覧, or the key's third part
                                        ' ends in "000". For example, key "T055_01_K000" keeps its
                                        ' value as is.
                                        If Not str.Contains(",") AndAlso Not str.Contains("一覧") AndAlso Not str.Contains("A001=") AndAlso Not Split(list1.Key, "_")(2).Substring(1, 3) = "000" Then
                                            gdicT055.Add(Trim(list1.Key), "A001=" & str)
                                        Else
                                            gdicT055.Add(Trim(list1.Key), str)
                                        End If
                                    End If
                                End If
                                str = Nothing
                            Else
                                ' Keys of any other shape, and all T055 keys outside H2 mode, are
                                ' stored with their raw value.
                                gdicT055.Add(Trim(list1.Key), list1.Value)
                            End If
                        Else
                            gdicT055.Add(Trim(list1.Key), list1.Value)
                        End If
                    ElseIf key1 = "t420" Then
                        Dim str = CStr(list1.Value)
                        ' A T420 row whose A011 contains 置換 is not kept as a T420 row. Instead,
                        ' A011 cut just after "_置換" becomes a learning key holding the row's M900.
                        ' For example, A011 "X_置換_2" gives the key "X_置換".
                        If skData.PrmGet(str, "A011").Contains("置換") Then
                            Dim key = skData.PrmGet(str, "A011")
                            key = key.Substring(0, key.IndexOf("_置換") + 3)
                            If Not gdicGakusyu.ContainsKey(key) Then
                                gdicGakusyu.Add(key, skData.PrmGet(str, "M900"))
                            Else
                                gdicGakusyu(key) = skData.PrmGet(str, "M900")
                            End If
                        Else
                            gdict420.Add(Trim(list1.Key), list1.Value)
                        End If

                    ElseIf key1 = "t421" Then
                        Dim keyT421 = CStr(list1.Key)
                        keyT421 = list1.Key
                        gdict421.Add(Trim(keyT421), list1.Value)
                    ElseIf key1 = "t423" Then
                        gdict423.Add(Trim(list1.Key), list1.Value)
                    ElseIf key1 = "t521" Then
                        Dim str = CStr(list1.Value)
                        ' The row's A010 becomes the key and its A011 the value.
                        gdicSelecteditiran.Add(skd.PrmGet(str, "A010"), skd.PrmGet(str, "A011"))
                    ElseIf key1 = "t523" Then
                        Dim str = CStr(list1.Value)
                        gdicSelectedJoken.Add(skd.PrmGet(str, "A010"), skd.PrmGet(str, "A011"))
                        ' dicSelectedJokenOld is a plain Dictionary, so a repeated A010 throws
                        ' here and the method returns False through the Catch.
                        dicSelectedJokenOld.Add(skd.PrmGet(str, "A010"), skd.PrmGet(str, "A011"))

                    ElseIf key1 = "t424" Then
                        If gdict424.ContainsKey(list1.Key) Then
                            ' A duplicate key only triggers a message; the first value is kept and
                            ' reading continues.
                            MessageBox.Show("引継条件のキーが重複しています。引継条件を見直してください。T424➡" & list1.Key)
                        Else
                            gdict424.Add(list1.Key, list1.Value)
                        End If
                    ElseIf key1 = "t427" Then
                        Dim st421 = CStr(list1.Value)
                        ' Both the A011 name and the table key are checked before either
                        ' dictionary is written, so gdicHikitugiJyoken and gdict427 gain entries
                        ' together or not at all.
                        If gdicHikitugiJyoken.ContainsKey(skd.PrmGet(st421, "A011")) Then
                            MessageBox.Show("引継条件のキーが重複しています。引継条件を見直してください。" & "dicHikitugiJyoken➡" & skd.PrmGet(st421, "A011"))
                        ElseIf gdict427.ContainsKey(list1.Key) Then
                            MessageBox.Show("引継条件のキーが重複しています。引継条件を見直してください。T427➡" & list1.Key)
                        Else
                            Dim key41 = skd.PrmGet(st421, "A011")
                            Dim val41 = skd.PrmGet(st421, "A012")
                            ' Split with "[_]" uses the whole string as the delimiter. When A012
                            ' has exactly one such separator, only the part after it is kept; for
                            ' example, "abc[_]def" becomes "def".
                            If Split(val41, "[_]").Count = 2 Then
                                val41 = Split(val41, "[_]")(1)
                            End If
                            gdicHikitugiJyoken.Add(key41, val41)

                            gdict427.Add(list1.Key, list1.Value)
                        End If
                    ElseIf key1 = "autotan" Then
                        ' On failure TryParse already leaves 0; the explicit assignment only makes
                        ' that default visible.
                        If Not Integer.TryParse(list1.Value, gintautotan) Then
                            gintautotan = 0
                        End If
                    ElseIf key1 = "t010" Then
                        gdicT010.Add(Trim(list1.Key), list1.Value)
                    ElseIf key1 = LCase("jyoukensentaku") Then
                        If Not Integer.TryParse(list1.Value, gintjyoukensentaku) Then
                            gintjyoukensentaku = 2
                        End If
                    ElseIf key1 = LCase("jyoukentab") Then
                        If Not Integer.TryParse(list1.Value, gintjyoukentab) Then
                            gintjyoukentab = 0
                        End If
                    ElseIf key1 = LCase("pdfjyouken") Then
                        gstrPDF条件 = CStr(list1.Value)
                    ElseIf key1 = "更新区分" Then
                        ' A Nothing value becomes an empty string, and any other value is stored
                        ' as its string form. The result is mirrored into gdic設定.
                        If (list1.Value Is Nothing) Then
                            _gstr更新区分 = ""
                        Else
                            If (TypeOf list1.Value Is String) Then
                                _gstr更新区分 = CStr(list1.Value)
                            Else
                                _gstr更新区分 = list1.Value.ToString()
                            End If
                        End If

                        If gdic設定.ContainsKey("更新区分") Then
                            gdic設定("更新区分") = _gstr更新区分
                        Else
                            gdic設定.Add("更新区分", _gstr更新区分)
                        End If
                    ElseIf key1 = "学習条件" Then
                        ' This is held back until after the loop, so the inherited conditions are
                        ' built once, after every other entry has been read.
                        strキーワード = list1.Value
                    ElseIf key1 = "再作成要" Then
                        If gdic設定.ContainsKey("再作成要") Then
                            gdic設定("再作成要") = list1.Value
                        Else
                            gdic設定.Add("再作成要", list1.Value)
                        End If
                    Else
                        If (InStr(LCase(list1.Key), LCase("tankahyoresult"))) Then

                        End If
                    End If
                End If
            Next
            CreatHikitugiFromGakusyuData(strキーワード)
            ' This fallback applies only when the trimmed value ended up empty and the bundle has
            ' the exact key 条件_発注者; the value is then taken untrimmed.
            If String.IsNullOrEmpty(gstr条件_発注者) AndAlso dicNet.ContainsKey("条件_発注者") Then
                gstr条件_発注者 = dicNet("条件_発注者")
            End If

            set_更新パラメータ(s更新パラメータ)
            Return True
        Catch ex As Exception
            ' Any exception stops the loop, so the state already written stays partly filled. The
            ' message goes to the event log, the file log and a message box before False is
            ' returned.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("Read_renkeiData" & vbCrLf & ex.Message)
            Return False
        End Try
    End Function

End Class
