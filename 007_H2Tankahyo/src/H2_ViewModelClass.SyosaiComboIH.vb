Option Strict Off


Imports H2.Kiniri
Imports H2.Tankahyo.Com
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses
Imports SkClasses.Common.SkStringMath.SkStringData
Imports SkClasses.Common.Dictionary
Imports SkClasses.WPF

Partial Public Class H2_ViewModelClass


    ''' <summary>
    ''' 詳細な指定_コンボ生成
    ''' </summary>
    Public Function 詳細な指定_ComboBoxList_sub_IH(lst As List(Of ListClass),
                                            dic設定 As Dictionary(Of String, Object),
                                            str基準コード As String,
                                            ByRef int見積単価F As Integer,
                                            str選択条件 As String,
                                            lstKisotanka As List(Of KisoTanka)) As List(Of ListClass)
        ' The caller's lst is cleared and rebuilt only on the list-definition path below. On the
        ' main path, entries are appended to whatever lst already holds, and the list is then
        ' returned or replaced by a filtered copy.
        Try
            Dim c As New SkClasses.Common.Dictionary
            Dim sp As New H2_SP_JyokenJIdo
            Dim kiniri As New H2.Kiniri.Kiniri_ViewModel
            Dim str単価一覧定義コード As String
            ' str選択条件 is a record whose fields are separated by "[,]". Field 8, when present,
            ' names a list definition that switches the method to the early-return calendar path.
            If Split(str選択条件, "[,]").Count > 8 Then
                str単価一覧定義コード = Split(str選択条件, "[,]")(8)
            Else
                str単価一覧定義コード = ""
            End If

            '選択処理用パラメータ設定

            Dim strTourokuNO As String = ""
            ' Field 9 is a comma list of entries shaped like "key=...[:]number". For example, with
            ' field 1 "X" and field 9 "X=a[:]12,Y=b[:]34", the entry before "=" matches "X", so
            ' strTourokuNO becomes "12". An entry without "[:]" is passed over.
            If Split(str選択条件, "[,]").Count > 9 AndAlso Not String.IsNullOrWhiteSpace(Split(str選択条件, "[,]")(9)) Then
                For Each s In Split(Split(str選択条件, "[,]")(9), ",")
                    If Split(str選択条件, "[,]")(1) = Split(s, "=")(0) Then
                        If Split(s, "[:]").Count > 1 Then
                            strTourokuNO = Split(s, "[:]")(1)
                            Exit For
                        End If
                    End If
                Next
            End If

            Dim dic単価一覧 As New Dictionary(Of String, Object)



            If dic設定.ContainsKey("DicPdf明細一覧") Then
                dic単価一覧 = dic設定("DicPdf明細一覧")
            End If

            ' 星消去 fills this dictionary. Its keys are later used as prefixes that decide whether a
            ' leading ★ is replaced with a full-width space.
            Dim dicPdf出力設定 As New Dictionary(Of String, String)
            星消去(dic設定, dicPdf出力設定)       '★マークを消した単価コードだけの設定を作る

            ' This records each display text already added, so that a repeated text is added only
            ' once and the earliest entry wins.
            Dim dicサブ = New Dictionary(Of String, String)


            ' Field 4 is indexed without a count check, so str選択条件 needs at least five "[,]"
            ' fields. With fewer, the exception goes to the caller. When strTourokuNO is set,
            ' heading keys in the loops below overwrite this value.
            Dim strDaibikoudo = Split(str選択条件, "[,]")(4)

            Dim int改訂版プログレスバーカウント = 0

            '条件一覧定義から処理
            Dim dic条件一覧定義 As New Dictionary(Of String, String)
            ' The loop works on a copy of gdicT055, so the shared dictionary is only read here.
            c.dicCopy(dic条件一覧定義, gdicT055)
            '20250515_条件グループ見出しの追加対応
            If Not String.IsNullOrWhiteSpace(str単価一覧定義コード) Then
                Dim VML = New ViewModel_Hosyu_kisoItiran
                Dim vm = New H2Classes.ViewModel.ViewModel_Kensaku
                Dim strtaisyoSyubetu As String = ""     '検索対象種別
                Dim strkensakuKubunA As String = ""     '検索区分(A)
                Dim strkensakuKubunB As String = ""     '検索区分(B)
                Dim strkensakuKubunC As String = ""     '検索区分(C)
                Dim strkensakuKubunD As String = ""     '検索区分(D)
                Dim dic基礎単価検索結果階層 As New Dictionary(Of Integer, String)
                ' The definition string is looked up under "一覧定義_" plus the code. If it is missing
                ' or blank, the method falls through to the normal path.
                Dim dic一覧定義 As Dictionary(Of String, String) = c.ValueGet(dic設定, "dic一覧定義", New Dictionary(Of String, String))

                Dim strカレンダー一覧定義 As String = CStr(c.ValueGet(dic一覧定義, $"一覧定義_{str単価一覧定義コード}", ""))
                If Not String.IsNullOrWhiteSpace(strカレンダー一覧定義) Then
                    Dim lst一覧定義 = VML.一覧定義文字列ToList(strカレンダー一覧定義)
                    Dim lst検索対象 = New List(Of 検索対象)
                    lst検索対象 = vm.マスターテキスト読込("", lst検索対象)
                    dic基礎単価検索結果階層 = TryCast(System.Windows.Application.Current.Properties("T116_基礎単価_明細_dic階層"), Dictionary(Of Integer, String))
                    Dim lstカレンダー = VML.検索実行(lst検索対象, lst一覧定義.lst一覧定義詳細, strtaisyoSyubetu, strkensakuKubunA, strkensakuKubunB, strkensakuKubunC, strkensakuKubunD, dic基礎単価検索結果階層)
                    Dim int一覧番号 = 0
                    ' This path replaces the caller's list entirely. It adds one entry for each
                    ' search row whose A010 resolves through KisoKensaku to exactly one KisoTanka.
                    ' Rows with zero or several matches are skipped.
                    lst.Clear()
                    For Each row In lstカレンダー
                        Dim listkiso = KisoKensaku(row.A010, lstKisotanka, "", dic設定)
                        If listkiso.Count = 1 Then
                            Dim li As New ListClass
                            Dim itemName As String = ""
                            Dim itemSyousai As String = ""
                            ' The "名称_規格" value must split on "[:]" into exactly two parts (name
                            ' and specification). Otherwise both stay empty and only the price
                            ' part is shown.
                            If Split(skData.PrmGet(row.M900, "名称_規格"), "[:]").Count = 2 Then
                                itemName = Split(skData.PrmGet(row.M900, "名称_規格"), "[:]")(0)
                                itemSyousai = Split(skData.PrmGet(row.M900, "名称_規格"), "[:]")(1)
                            End If
                            Dim Disp単価 As String = ""
                            ' A 比較単価 of -1 is shown as the text 見積単価. Any other value is formatted
                            ' with thousands separators and up to three decimals, so 1234.5
                            ' becomes "1,234.5".
                            If listkiso(0).比較単価 = -1 Then
                                Disp単価 = "見積単価"
                            Else
                                Disp単価 = Format(listkiso(0).比較単価, "#,##0.###")
                            End If
                            ' When 条件リスト改行 is "使用する", the specification goes on an indented second
                            ' line. Otherwise it follows a colon on the same line. int一覧番号 is
                            ' passed unchanged, so every entry here gets 0.
                            If dic設定("条件リスト改行").trim = "使用する" Then
                                li = New ListClass(int一覧番号, row.A010, $"　{itemName}{vbNewLine}    {itemSyousai}[{Disp単価}]")
                            Else

                                li = New ListClass(int一覧番号, row.A010, $"　{itemName}:{itemSyousai}[{Disp単価}]")
                            End If
                            lst.Add(li)
                        End If
                    Next
                    Return lst
                End If
            End If


            For Each item In dic条件一覧定義
                ' With a registration number, a key of three "_" parts whose third part is numeric
                ' and a multiple of 1000 acts as a group heading. For example, "a_B12_3000" sets
                ' strDaibikoudo to "B12", and the rows after it are compared against that.
                If Not String.IsNullOrWhiteSpace(strTourokuNO) AndAlso Split(item.Key, "_").Count = 3 AndAlso IsNumeric(Split(item.Key, "_")(2)) AndAlso CDbl(Split(item.Key, "_")(2)) Mod 1000 = 0 Then
                    strDaibikoudo = Split(item.Key, "_")(1)

                Else
                    ' Without a registration number, every row is checked. With one, only rows
                    ' under a heading whose code equals strTourokuNO are checked.
                    If String.IsNullOrWhiteSpace(strTourokuNO) OrElse strTourokuNO = strDaibikoudo Then
                        Dim strLine = item.Value
                        '列のキーを取得(3コード)
                        Dim strKey1 = Split(item.Key, "_")(1)
                        Dim strCode = strKey1
                        ' The code is converted through gdicT041 and trimmed by コード_先頭3バイト削除 only
                        ' when there is no registration number. Otherwise the raw key part is
                        ' compared.
                        If String.IsNullOrWhiteSpace(strTourokuNO) Then
                            strCode = CodeOkikae(gdicT041, strKey1)
                            strCode = コード_先頭3バイト削除(strCode)
                        End If

                        If strCode = strDaibikoudo Then
                            ' The search code is the A001 parameter of the tab-separated
                            ' definition line.
                            Dim str検索コード = skData.PrmGet(strLine, "A001", vbTab)
                            If String.IsNullOrWhiteSpace(strTourokuNO) Then
                                ' The 検索一覧 flag in dic設定 is set to "True" only for the KisoKensaku
                                ' call in this first pass, and is cleared to an empty string right
                                ' after it.
                                c.ValueSet(dic設定, "検索一覧", "True")
                            End If
                            Dim lstKiso As IEnumerable(Of KisoTanka) = KisoKensaku(str検索コード, lstKisotanka, "", dic設定)
                            c.ValueSet(dic設定, "検索一覧", "")

                            For Each row In lstKiso
                                ' For each match, the line is taken from gdicT010 by dicNo. The
                                ' reference code is built by the shared sp helper, which is always
                                ' given the first match's dicNo.
                                strLine = gdicT010(row.dicNo)
                                Dim str参照コード = ""
                                sp.参照コードデータ取込_dicT010_dicT055(gdicT040, lstKiso.First.dicNo, strLine, str参照コード, int改訂版プログレスバーカウント, dic設定)
                                ' Results go into the shared gdic参照コード under "searchcode_dicNo",
                                ' and an existing key is overwritten. So a later pass replaces an
                                ' earlier one for the same key.
                                If gdic参照コード.ContainsKey(str検索コード & "_" & row.dicNo) Then
                                    gdic参照コード(str検索コード & "_" & row.dicNo) = str参照コード
                                Else
                                    gdic参照コード.Add(str検索コード & "_" & row.dicNo, str参照コード)
                                End If
                            Next
                        End If
                    End If
                End If
            Next

            ' This repeats the pass directly over gdicT055, without the 検索一覧 flag. strDaibikoudo
            ' starts from whatever value the first pass left.
            For Each item In gdicT055
                If Not String.IsNullOrWhiteSpace(strTourokuNO) AndAlso Split(item.Key, "_").Count = 3 AndAlso IsNumeric(Split(item.Key, "_")(2)) AndAlso CDbl(Split(item.Key, "_")(2)) Mod 1000 = 0 Then
                    strDaibikoudo = Split(item.Key, "_")(1)

                Else
                    If String.IsNullOrWhiteSpace(strTourokuNO) OrElse strTourokuNO = strDaibikoudo Then
                        Dim strLine = item.Value
                        '列のキーを取得(3コード)
                        Dim strKey1 = Split(item.Key, "_")(1)
                        Dim strCode = strKey1
                        If String.IsNullOrWhiteSpace(strTourokuNO) Then
                            strCode = CodeOkikae(gdicT041, strKey1)
                            strCode = コード_先頭3バイト削除(strCode)
                        End If

                        If strCode = strDaibikoudo Then
                            Dim str検索コード = skData.PrmGet(strLine, "A001", vbTab)
                            Dim lstKiso As IEnumerable(Of KisoTanka) = KisoKensaku(str検索コード, lstKisotanka, "", dic設定)
                            For Each row In lstKiso
                                strLine = gdicT010(row.dicNo)
                                Dim str参照コード = ""
                                sp.参照コードデータ取込_dicT010_dicT055(gdicT040, lstKiso.First.dicNo, strLine, str参照コード, int改訂版プログレスバーカウント, dic設定)
                                If gdic参照コード.ContainsKey(str検索コード & "_" & row.dicNo) Then
                                    gdic参照コード(str検索コード & "_" & row.dicNo) = str参照コード
                                Else
                                    gdic参照コード.Add(str検索コード & "_" & row.dicNo, str参照コード)
                                End If
                            Next
                        End If
                    End If
                End If
            Next


            Dim dic見積優先順 As New Dictionary(Of String, Object)
            Call c.dicserializeReverce(0, dic見積優先順, dic設定("パラメータセンタ設定_優先順"))
            ' Each gdic参照コード value is a "[,]" record. Records are skipped when they are empty,
            ' have fewer than four fields, have a blank field 3 (the display name), or have a
            ' blank field 2 (the search code). This also guarantees that field 3 has a first
            ' character for the mark checks below.
            For Each item In gdic参照コード
                If String.IsNullOrWhiteSpace(item.Value) Then
                    Continue For
                End If
                If Split(item.Value, "[,]").Count < 4 OrElse String.IsNullOrWhiteSpace(Split(item.Value, "[,]")(3)) Then
                    Continue For
                End If
                Dim str検索コード = Split(item.Value, "[,]")(2)
                If String.IsNullOrWhiteSpace(str検索コード) Then
                    Continue For
                End If
                Dim strLine = item.Value

                ' str基準コード is passed through CodeOkikae with gdict421 again on every iteration,
                ' and the result replaces the parameter value.
                str基準コード = CodeOkikae(gdict421, str基準コード)

                '選択処理用パラメータ設定
                Dim strDaibikoudo1 As String = ""
                If Split(strLine, "[,]").Count > 8 Then strDaibikoudo1 = Split(strLine, "[,]")(8)

                Dim blnTourokubangou As Boolean = False
                ' A record is tied to the registration number when its field 10 equals
                ' strTourokuNO.
                If Not String.IsNullOrWhiteSpace(strTourokuNO) AndAlso Split(strLine, "[,]").Count > 10 AndAlso strTourokuNO = Split(strLine, "[,]")(10) Then
                    '登録番号があるときは番号で絞り込む
                    blnTourokubangou = True
                End If

                ' It is also tied when any ":"-separated piece longer than three characters
                ' appears in the key once its first three characters are dropped. For example,
                ' "ABC123" matches any key that contains "123".
                For Each strNo In Split(strTourokuNO, ":")
                    If strNo.Length > 3 AndAlso item.Key.Contains(strNo.Substring(3)) Then
                        blnTourokubangou = True
                        Exit For
                    End If
                Next
                Dim blnSousho As Boolean = False

                kiniri.dic設定 = dic設定


                ' A record is listed when any of these hold: it is tied to the registration
                ' number, its name starts with ●, the selection code in field 4 matches its search
                ' code, the base code matches its field 8, or field 4 matches its field 8. All
                ' code comparisons are made after コード_先頭3バイト削除.
                If blnTourokubangou OrElse Split(strLine, "[,]")(3).Substring(0, 1) = "●" OrElse
                        (Not String.IsNullOrWhiteSpace(Split(str選択条件, "[,]")(4)) AndAlso
                        (コード_先頭3バイト削除(str検索コード) = コード_先頭3バイト削除(Split(str選択条件, "[,]")(4)) OrElse
                        コード_先頭3バイト削除(str基準コード) = コード_先頭3バイト削除(strDaibikoudo1))) OrElse
                        コード_先頭3バイト削除(Split(str選択条件, "[,]")(4)) = コード_先頭3バイト削除(strDaibikoudo1) Then

                    Dim intType As Integer = 0
                    Dim strshubetu = Split(str選択条件, "[,]")(1)
                    Dim strBuhinKey = Split(str選択条件, "[,]")(4)
                    If Not blnSousho Then
                        If dicPdf出力設定.Count > 0 Then
                            For Each soshoItem In dicPdf出力設定
                                If str検索コード.StartsWith(soshoItem.Key) OrElse strBuhinKey.StartsWith(soshoItem.Key) OrElse strshubetu.StartsWith(soshoItem.Key) Then
                                    If Split(strLine, "[,]")(3).Substring(0, 1) = "★" Then
                                        Dim line = Split(strLine, "[,]")
                                        line(3) = "　" & line(3).Substring(1)
                                        strLine = Join(line, "[,]")
                                    End If
                                End If
                            Next
                        End If
                    End If
                    ' The same ★ removal is applied when the flag is "表示する_発注者コード", the search
                    ' code starts with "D" and field 7 is blank.
                    If dic設定("選択リストに★を表示機能使用フラグ") = "表示する_発注者コード" AndAlso
                    Not String.IsNullOrWhiteSpace(str検索コード) AndAlso
                    str検索コード.StartsWith("D") AndAlso
                    Split(strLine, "[,]")(3).Substring(0, 1) = "★" AndAlso
                    String.IsNullOrWhiteSpace(Split(strLine, "[,]")(7)) Then
                        Dim line = Split(strLine, "[,]")
                        line(3) = "　" & line(3).Substring(1)
                        strLine = Join(line, "[,]")
                    End If


                    ' The leading mark decides the type: ● gives 100, ★ gives -1, and anything
                    ' else gives 0. When gint登録単価表示 is 1 or 2, a ● record is listed only if
                    ' gstrpdf登録単価参照 is not blank.
                    If Split(strLine, "[,]")(3).Substring(0, 1) = "●" Then
                        intType = 100
                        Select Case gint登録単価表示
                            Case 1, 2
                                If Not String.IsNullOrWhiteSpace(gstrpdf登録単価参照) Then
                                Else
                                    Continue For
                                End If
                            Case Else
                        End Select
                    Else
                        If Split(strLine, "[,]")(3).Substring(0, 1) = "★" Then
                            intType = -1
                        Else
                            ' Records whose field 6 contains "[見積単価]" while display is "表示しない", or
                            ' whose name contains 各種, are left out. int見積単価F is then set to 1 so
                            ' the caller can tell that some were hidden.
                            If Split(strLine, "[,]").Count > 6 AndAlso dic設定("単価一覧に見積単価の表示フラグ") = "表示しない" AndAlso Split(strLine, "[,]")(6).Contains("[見積単価]") Then
                                int見積単価F = 1
                                Continue For
                            ElseIf Split(strLine, "[,]").Count > 6 AndAlso Split(strLine, "[,]")(3).Contains("各種") Then
                                int見積単価F = 1
                                Continue For
                            End If
                        End If

                    End If
                    Dim strZokusei As String = ""
                    ' When gblnEH公土研 is set, or the flag text does not contain "しない", a field 7
                    ' longer than one character and not starting with "D" is inserted in 【】 right
                    ' after the mark. For example, "●Pipe" with "K01" becomes "●【K01】Pipe".
                    If gblnEH公土研 OrElse dic設定("単価一覧コンボリスト県コード表示追加機能使用フラグ").contains("しない") = False Then
                        If Split(strLine, "[,]").Count > 7 AndAlso
                        Split(strLine, "[,]")(7).Length > 1 AndAlso
                        Split(strLine, "[,]")(7).Substring(0, 1) <> "D" Then
                            strZokusei = "【" & Split(strLine, "[,]")(7) & "】"
                        End If
                    End If

                    Dim strAddName As String = $"{Split(strLine, "[,]")(3).Substring(0, 1)}{strZokusei}{Split(strLine, "[,]")(3).Substring(1)}"
                    Dim li As ListClass
                    If dic設定("条件リスト改行").trim = "使用する" Then
                        li = New ListClass(intType, item.Key, $"{strAddName}{vbNewLine}    {Split(strLine, "[,]")(4)}{Split(strLine, "[,]")(6)}")
                    Else
                        li = New ListClass(intType, item.Key, $"{strAddName}:{Split(strLine, "[,]")(4)}{Split(strLine, "[,]")(6)}")
                    End If
                    ' Name starts as the gdic参照コード key. After the replacement, only the text
                    ' before the first "_" is kept as the code.
                    li.Name = skData.skReplace(li.Name, "_詳細列", "")
                    li.Name = Split(li.Name, "_")(0)


                    If Not dicサブ.ContainsKey(li.Disp) Then
                        lst.Add(li)
                        dicサブ.Add(li.Disp, "")
                    End If
                    If blnSousho Then Exit For
                End If
                If blnSousho Then Exit For
            Next
            ' For this unit-price table code, entries whose code resolves to exactly one KisoTanka
            ' with unit "m" are dropped. The unit is narrowed and lowercased first, so a
            ' full-width "Ｍ" counts as well. Entries with no match or several matches are kept.
            If 鉄筋コンクリート台付管_判定(gstr単価表コード, "") Then
                Dim lst2 As New List(Of ListClass)
                For Each item In lst
                    Dim line = KisoKensaku(item.Name, lstKisotanka, "", dic設定)

                    If IsNothing(line) OrElse line.Count <> 1 OrElse StrConv(StrConv(line.First.単位, VbStrConv.Narrow), VbStrConv.Lowercase) <> "m" Then
                        lst2.Add(item)
                    End If
                Next
                lst = lst2
            End If

            Return lst
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class
