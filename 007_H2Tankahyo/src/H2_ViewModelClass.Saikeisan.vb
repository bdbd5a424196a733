' Recalculates a package unit-price table, working on the view model's shared dictionaries
' (gdicT040, gdicT010, gdict423, gdic設定) and on the lists the caller passes ByRef. First it
' compares the previously stored condition CSV with the new one in strCSV追加 and throws when they
' no longer match. Next it normalises the price-kind parameters of each gdicT040 entry. It then
' refreshes basic prices, conditions and table rows through helper routines, running several
' code-specific checks that throw when the table must be rebuilt. Finally it compares package
' price codes before and after and records differences in gstrSaiKeisanOkikaeInfo.
Option Strict Off
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls
Imports H2.Kihon
Imports H2Classes.Model
Imports H2Classes.WPF.Design
Imports H2Classes.WPF.Design.Const
Imports H2Classes.WPF.Design.H2Enum
Imports SkClasses.Common
Imports SkClasses.Protection
Imports SkClasses.WPF.Design
Imports SkClasses.WPF.Design.Const
Imports SkClasses.WPF.Design.SkEnum
Imports SkClasses.WPF.Design.SkExtension
Imports SkClasses.WPF.Design.SkViewModel

Partial Public Class H2_ViewModelClass
    ''' <summary>
    ''' Returns True on success. Returns False when an aggregated row's basic code is not found, or
    ''' when an exception occurs outside 再計算 mode. The ByRef lists and dictionaries are updated in
    ''' place by the helpers.
    ''' </summary>
    Public Function 再計算(ByRef lstTankahyoHyodai As List(Of Tankahyou_Hyodai), ByRef lstTankahyoMeisai As List(Of Tankahyou_Meisai), intMaxRow_Jyoken As Integer, intMaxRow As Integer, ByRef strJyoken() As String, lstJyoken As List(Of JyokenClass), ByRef lstTankahyoShiki As List(Of Tankahyou_Shiki), ByRef lstTnkahyoHensu As List(Of Tankahyou_Hensu), ByRef lstJyokenMeisai As List(Of Jyoken_Meisai), lstKisoTanka As List(Of KisoTanka), strHacyusya As String, IsEnableItiranSentakuGakysyu As Boolean, ByRef dicHosei As Dictionary(Of String, Decimal), ByRef dicSelectedJoken As Dictionary(Of String, String), ByRef dicShiki_Hosei_Moji As Dictionary(Of String, String), ByRef dicAtaiKijyun As Dictionary(Of String, Decimal), ByRef dicAtaiTiku As Dictionary(Of String, Decimal), dic設定 As Dictionary(Of String, Object), str条件_発注者 As String, dic発注者別_基準単価 As Dictionary(Of String, String), strCSV追加 As String) As Boolean
        ' Becomes True only when 更新区分 is "2" and gblnEH公土研 is off; it suppresses the old/new CSV
        ' comparison below.
        Dim bln更新区分2 As Boolean = False

        Try
            ' useUserOverride:=False keeps the user's regional settings out of date parsing. When
            ' 歩掛年月 contains an era mark (令 or 平), the Japanese calendar is used so era-style dates
            ' can be parsed; otherwise the Gregorian calendar is used.
            Dim cultureInfoJp As CultureInfo = New CultureInfo(name:="ja-JP", useUserOverride:=False)
            If gdic設定("歩掛年月").ToString.Contains("令") OrElse gdic設定("歩掛年月").ToString.Contains("平") Then
                cultureInfoJp.DateTimeFormat.Calendar = New JapaneseCalendar
            Else
                cultureInfoJp.DateTimeFormat.Calendar = New GregorianCalendar
            End If
            Dim clsSkDictionary As New SkClasses.Common.Dictionary
            ' Sets 最終計算 to the string "True" in dic設定 before dic設定 is handed to the helper
            ' routines below.
            clsSkDictionary.ValueSet(dic設定, "最終計算", ("True").ToString)

            Dim objSkStringData As New SkClasses.Common.SkStringMath.SkStringData
            ' 歩掛明細
            Dim dic歩掛明細 As New Dictionary(Of String, String)
            ' Stays empty in test mode when the M900 or csvPlus marker is missing or appears more
            ' than once.
            Dim arry前Data_CSV() As String = {}
            ' Test mode reads the raw text with markers and requires exactly one occurrence of
            ' each marker (split count 2). Other modes use PrmGet parameter lookup.
            If gblnテスト Then
                If Split(gdicT040.Item(key:="T040_0"), "M900=").Count = 2 Then
                    Dim str_MasterData = Split(gdicT040.Item(key:="T040_0"), "M900=")(1)
                    If Split(str_MasterData, "csvPlus=").Count = 2 Then
                        arry前Data_CSV = Split(Split(str_MasterData, "csvPlus=")(1), vbNewLine) ' 更新されたCSV取得
                    End If
                    ' Drops a trailing ";更新日" suffix from the last line so that it does not take
                    ' part in the comparison.
                    If arry前Data_CSV.Count > 0 AndAlso Split(arry前Data_CSV(arry前Data_CSV.Count - 1), ";更新日").Count > 1 Then
                        arry前Data_CSV(arry前Data_CSV.Count - 1) = Split(arry前Data_CSV(arry前Data_CSV.Count - 1), ";更新日")(0)
                    End If
                    Dim lines前Data_CSV As Integer = arry前Data_CSV.Length - 1
                    For i = 0 To lines前Data_CSV
                        ' Each line is converted with KeywordHenkanToKey, the same conversion
                        ' applied to the new CSV, so both sides compare in the same form.
                        arry前Data_CSV(i) = objSkStringData.KeywordHenkanToKey(arry前Data_CSV(i))
                    Next
                End If
            Else
                ' Nested lookup: the M900 value from the tab-separated T040_0 entry, then the
                ' csvPlus value inside it.
                Dim strNewMaster = objSkStringData.PrmGet(objSkStringData.PrmGet(gdicT040.Item(key:="T040_0"), "M900", vbTab), "csvPlus")
                strNewMaster = objSkStringData.KeywordHenkanToKey(strNewMaster)
                arry前Data_CSV = Split(strNewMaster, vbNewLine)
            End If


            ' Split of an empty string yields one blank element, so an empty input gives a
            ' one-line array rather than an empty one.
            Dim arry後Data_CSV() As String = Split(objSkStringData.KeywordHenkanToKey(strCSV追加.Trim), vbNewLine) ' 更新された条件明細を取得

            Dim blnCSV_ERR As Boolean = False
            ' With Option Strict Off, the Object value is converted to String implicitly.
            If dic設定.ContainsKey("更新区分") Then
                Dim strKubun As String = dic設定("更新区分")
                If strKubun = "2" Then
                    ' 更新区分「2：更新」 新しいパッケージマスターで、再CSVを作成してください。
                    If gblnEH公土研 Then
                        bln更新区分2 = False
                    Else
                        bln更新区分2 = True
                    End If
                End If
            End If

            ' 実数入力で削除する条件が 残ってしまうのを修正 
            arry前Data_CSV = 再計算チェック_実数入力削除(arry前Data_CSV)
            ' Both arrays are cleaned the same way so that the line-by-line comparison stays
            ' aligned.
            arry後Data_CSV = 再計算チェック_実数入力削除(arry後Data_CSV)

            ' These four parameter items are removed from both sides, so differences in them never
            ' cause a mismatch.
            Dim aryObjItems4() As String = {"上限", "下限", "表示", "使用量"}
            For Each strObjItem In aryObjItems4
                arry前Data_CSV = 再計算チェック_指定パラメータ項目除外(strObjItem, arry前Data_CSV)
                arry後Data_CSV = 再計算チェック_指定パラメータ項目除外(strObjItem, arry後Data_CSV)
            Next
            ' The comparison is skipped when the old CSV is a single blank line, as Split returns
            ' for empty text, or in update mode 2.
            If Not (arry前Data_CSV.Count = 1 And String.IsNullOrWhiteSpace(arry前Data_CSV(0))) AndAlso Not bln更新区分2 Then
                ' A different line count means condition lines were added or removed, so the table
                ' must be rebuilt.
                If arry後Data_CSV.Count <> arry前Data_CSV.Count Then
                    blnCSV_ERR = True
                Else
                    ' 両方にある場合 2～9番目の項目を比較
                    For intLine As Integer = 0 To arry後Data_CSV.Count - 1
                        ' A line with five or fewer tab fields on either side counts as a mismatch
                        ' (see the Else branch).
                        If Split(arry後Data_CSV(intLine), vbTab).Count > 5 And Split(arry前Data_CSV(intLine), vbTab).Count > 5 Then

                            ' Columns 2 to 9 are compared. Column 4 is ignored, column 6 is
                            ' compared only up to its first "[_]", and every other column goes
                            ' through Jyoken_Shiborikomi_Sub_照合. For column 6, "A[_]x" and "A[_]y"
                            ' are treated as equal.
                            For intColumn As Integer = 2 To 9
                                Select Case intColumn
                                    Case 4
                                    Case 6
                                        If Split(arry後Data_CSV(intLine), vbTab).Count > intColumn AndAlso Split(arry前Data_CSV(intLine), vbTab).Count > intColumn AndAlso
                                            Split(Split(arry後Data_CSV(intLine), vbTab)(intColumn), "[_]")(0) <> Split(Split(arry前Data_CSV(intLine), vbTab)(intColumn), "[_]")(0) Then
                                            blnCSV_ERR = True
                                            ' Exits only the column loop; the check after Select
                                            ' exits the line loop.
                                            Exit For
                                        End If
                                    Case Else
                                        If Split(arry後Data_CSV(intLine), vbTab).Count > intColumn And Split(arry前Data_CSV(intLine), vbTab).Count > intColumn Then
                                            Dim str後Data As String = Split(arry後Data_CSV(intLine), vbTab)(intColumn)
                                            Dim str前Data As String = Split(arry前Data_CSV(intLine), vbTab)(intColumn)
                                            ' A column-5 value made of two equal halves collapses
                                            ' to one half with full-width and half-width spaces
                                            ' removed. For example, "厚 10[_]厚 10" becomes "厚10".
                                            If intColumn = 5 AndAlso Split(str後Data, "[_]").Count = 2 AndAlso Split(str後Data, "[_]")(0).Trim = Split(str後Data, "[_]")(1).Trim Then
                                                str後Data = Split(str後Data, "[_]")(0)
                                                str後Data = str後Data.Replace("　", "")
                                                str後Data = str後Data.Replace(" ", "")
                                            End If
                                            If intColumn = 5 AndAlso Split(str前Data, "[_]").Count = 2 AndAlso Split(str前Data, "[_]")(0).Trim = Split(str前Data, "[_]")(1).Trim Then
                                                str前Data = Split(str前Data, "[_]")(0)
                                                str前Data = str前Data.Replace("　", "")
                                                str前Data = str前Data.Replace(" ", "")
                                            End If
                                            If Not Jyoken_Shiborikomi_Sub_照合(gstr単価表コード, str後Data, str前Data, dic設定) Then
                                                blnCSV_ERR = True
                                                Exit For
                                            End If
                                        End If
                                End Select
                            Next
                        Else
                            blnCSV_ERR = True
                        End If
                        If blnCSV_ERR Then Exit For
                    Next
                End If
            End If

            If blnCSV_ERR Then
                ' The exception is caught by this method's Catch, which logs it and then either
                ' rethrows it or shows a message.
                Throw New ArgumentException("施工ﾊﾟｯｹｰｼﾞ単価表は再作成が必要です。", "条件追加データが変更されています。")
            End If

            ' Fills dic歩掛明細 with the basic codes that are matched against MakeKisoCode further
            ' down.
            Set_lstKisoTanka_各種(dic歩掛明細)

            Dim dic歩掛明細_US_Ch As New Dictionary(Of String, String)

            ' Each entry is rebuilt into a new dictionary with the same keys, and gdicT040 is
            ' replaced only after the loop, so the dictionary being enumerated is never changed.
            For Each 歩掛明細 In gdicT040
                Dim 歩掛明細_無し As String = 歩掛明細.Value
                Dim Meisai_M900 As String = objSkStringData.PrmGet(歩掛明細_無し, "M900", vbTab)
                Dim Saiyou_TankaMei As String = objSkStringData.PrmGet(Meisai_M900, "採用単価種類").Trim
                Dim sp_TankaMei As String = objSkStringData.PrmGet(Meisai_M900, "spTanka").Trim
                Dim decC011 As Decimal
                Dim decC014 As Decimal
                ' The adopted kind is 見積単価 but spTanka differs, so spTanka is set to 見積単価. When
                ' str見積単価 is numeric, it is written into both C011 and C014.
                If Saiyou_TankaMei = "見積単価" AndAlso sp_TankaMei <> "見積単価" Then
                    Meisai_M900 = objSkStringData.PrmSet(Meisai_M900, "spTanka=見積単価")
                    Dim str見積単価 = objSkStringData.PrmGet(Meisai_M900, "str見積単価")
                    If IsNumeric(str見積単価) Then
                        歩掛明細_無し = objSkStringData.PrmSet(歩掛明細_無し, "C011=" & str見積単価, vbTab)
                        歩掛明細_無し = objSkStringData.PrmSet(歩掛明細_無し, "C014=" & str見積単価, vbTab)
                    End If
                ElseIf gblnEH公土研 AndAlso
                            objSkStringData.PrmGet(Meisai_M900, "SPKijyun_Code").StartsWith("B") AndAlso
                            objSkStringData.PrmGet(歩掛明細_無し, "C010", vbTab) = "1" AndAlso
                            objSkStringData.PrmGet(Meisai_M900, "施工パッケージ明細集計") = "する" AndAlso
                            objSkStringData.PrmGet(Meisai_M900, "明細ユーザー集計区分") = "支給品費" _
                            AndAlso Decimal.TryParse(objSkStringData.PrmGet(歩掛明細_無し, "C014", vbTab), decC014) _
                            AndAlso Decimal.TryParse(objSkStringData.PrmGet(歩掛明細_無し, "C011", vbTab), decC011) _
                            AndAlso decC014 = decC011 Then
                    ' Reached under gblnEH公土研 for a B-coded entry with C010 "1", aggregation "する",
                    ' user category 支給品費, and numeric C014 equal to C011. C011 is then replaced by
                    ' the 施工パッケージ明細金額 value.
                    Dim 代完検索_単価 As String = objSkStringData.PrmGet(Meisai_M900, "施工パッケージ明細金額")
                    ' 代完検索_単価 を単価として更新する必要あり。
                    歩掛明細_無し = objSkStringData.PrmSet(歩掛明細_無し, "C011=" & 代完検索_単価, vbTab)
                End If
                ' An entry whose basic code is in dic歩掛明細 and that is still marked 見積単価 becomes
                ' 直接単価入力. Its C014 is zeroed and M014 receives C011.
                If dic歩掛明細.ContainsKey(MakeKisoCode(歩掛明細_無し)) AndAlso objSkStringData.PrmGet(Meisai_M900, "spTanka") = "見積単価" Then
                    Meisai_M900 = objSkStringData.PrmSet(Meisai_M900, "spTanka=直接単価入力")
                    Meisai_M900 = objSkStringData.PrmSet(Meisai_M900, "採用単価種類=直接単価入力")
                    Meisai_M900 = objSkStringData.PrmSet(Meisai_M900, "採用単価名=直接単価入力")
                    歩掛明細_無し = objSkStringData.PrmSet(歩掛明細_無し, "M900=" & Meisai_M900, vbTab)
                    歩掛明細_無し = objSkStringData.PrmSet(歩掛明細_無し, "C014=" & "0", vbTab)
                    歩掛明細_無し = objSkStringData.PrmSet(歩掛明細_無し, "M014=" & objSkStringData.PrmGet(歩掛明細_無し, "C011", vbTab), vbTab)

                    ' Writes a warning to both the event log and the file log whenever this branch
                    ' runs.
                    myEventlog.WriteEntry("2018/12/19 各種は　直接単価入力となるため以下のコードは実行されない が実行されました", EventLogEntryType.Warning, 1)
                    myFilelog.Append("2018/12/19 各種は　直接単価入力となるため以下のコードは実行されない が実行されました", EventLogEntryType.Warning, 1)
                End If
                ' The entry is stored whether or not it was changed, so the new dictionary has
                ' exactly the keys of gdicT040.
                dic歩掛明細_US_Ch.Add(歩掛明細.Key, 歩掛明細_無し)
            Next

            gdicT040 = dic歩掛明細_US_Ch

            ' Cleared here and set again only by the final comparison.
            gstrSaiKeisanOkikaeInfo = ""
            Dim str再計算変更情報 As String = ""
            ' Item throws when T040_0 is absent, and that exception reaches the Catch.
            Dim str施工パ単価 As String = objSkStringData.PrmGet(gdicT040.Item(key:="T040_0"), "M900", vbTab)
            Dim str施工パ単価_ICT活用 As String = objSkStringData.PrmGet(str施工パ単価, gstrＩＣＴ活用文字列)

            Dim blnICT活用 As Boolean = False
            check_ＩＣＴ活用(str施工パ単価_ICT活用, blnICT活用)

            ' 基礎単価を更新
            Set_lstKisoTanka(lstKisoTanka, gdicT010, gdicT040, dicHosei, dic設定)
            ' A snapshot of the package codes after the basic prices are refreshed and before the
            ' conditions are applied; it is compared with dic施工パ単価_NEW at the end.
            Dim dic施工パ単価_OLD As Dictionary(Of String, String) = GetSPKubunToA001(gdicT040, lstKisoTanka, lstJyokenMeisai, dic設定)

            ' Conditions are applied only when gdict423 holds entries.
            If gdict423.Count > 0 Then
                Jyoken_set(lstJyokenMeisai, intMaxRow_Jyoken, intMaxRow, strJyoken, lstJyoken, lstTankahyoMeisai, lstTankahyoHyodai, lstKisoTanka, dic設定, str条件_発注者)
            End If

            ' 条件設定後
            Set_Tankahyo(strJyoken, lstJyoken, lstKisoTanka, dicHosei, lstJyokenMeisai, lstTankahyoMeisai, lstTankahyoHyodai)

            ' Contains on the space-separated list means the table code only has to appear as a
            ' substring of this text.
            If "B3K00010-410030-00  B3K00010-410031-00  B3K00010-410040-00  B3K00010-410041-00 B3K00010-410080-00 B3K00010-410090-00".Contains(gstr単価表コード) Then

                ' Applies to a single condition whose J1 is 実数入力. Trace for J1_name
                ' "全仕上り厚(実数入力_a_50": the remainder "a_50" splits to "50", which is numeric. The
                ' text "(実数入力_a_50" is then appended to row 0's 選択条件, or replaces an existing
                ' "(実数入力" tail.
                If lstJyoken.Count = 1 AndAlso lstJyoken(0).J1_data.Trim = "実数入力" AndAlso
                    Split(lstJyoken(0).J1_name, "全仕上り厚(実数入力_").Count > 1 AndAlso IsNumeric(Split(Split(lstJyoken(0).J1_name, "全仕上り厚(実数入力_")(1), "_")(1)) Then

                    If lstJyokenMeisai(0).選択条件.IndexOf("(実数入力") = -1 Then
                        lstJyokenMeisai(0).選択条件 &= Split(lstJyoken(0).J1_name, "全仕上り厚")(1)
                    Else
                        lstJyokenMeisai(0).選択条件 = Split(lstJyokenMeisai(0).選択条件, "(実数入力")(0) & Split(lstJyoken(0).J1_name, "全仕上り厚")(1)
                    End If
                End If
                ' Unlike J1, the J3 text is only appended when row 2 has no "(実数入力" yet; an
                ' existing tail is not replaced. Rows 0, 2 and 3 must exist for these branches.
                If lstJyoken.Count = 1 AndAlso lstJyoken(0).J3_data.Trim = "全層実数入力" AndAlso
                        Split(lstJyoken(0).J3_name, "全仕上り厚(実数入力_").Count > 1 AndAlso IsNumeric(Split(Split(lstJyoken(0).J3_name, "全仕上り厚(実数入力_")(1), "_")(1)) Then
                    If lstJyokenMeisai(2).選択条件.IndexOf("(実数入力") = -1 Then
                        lstJyokenMeisai(2).選択条件 &= Split(lstJyoken(0).J3_name, "全仕上り厚")(1)
                    End If
                End If
                If lstJyoken.Count = 1 AndAlso lstJyoken(0).J4_data.Trim = "実数入力" AndAlso
                    Split(lstJyoken(0).J4_name, "全仕上り厚(実数入力_").Count > 1 AndAlso IsNumeric(Split(Split(lstJyoken(0).J4_name, "全仕上り厚(実数入力_")(1), "_")(1)) Then
                    If lstJyokenMeisai(3).選択条件.IndexOf("(実数入力") = -1 Then
                        lstJyokenMeisai(3).選択条件 &= Split(lstJyoken(0).J4_name, "全仕上り厚")(1)
                    End If
                End If
            End If
            ' The code with its first four characters removed is matched as a substring of the
            ' list, so the code needs at least four characters. The set date is compared with a
            ' fixed cutoff date using cultureInfoJp.
            If "B3K00011-422510-00  B3K00011-422520-00".Contains(gstr単価表コード.Substring(4)) _
                AndAlso IsDate(dic設定("歩掛年月")) AndAlso DateTime.Parse(gdic設定("歩掛年月"), cultureInfoJp) < #2015/4/1# Then
                Dim 混層記号 As String = ""
                ' The scan stops at the first row containing 再利用. A row whose widened title
                ' contains ブロック and whose name part contains 各種 selects the Z1 key.
                For Each ja In lstJyokenMeisai
                    If ja.選択条件.Contains("再利用") Then Exit For
                    ' The name part is the text before "[,]", then the part after "[_]" when that
                    ' separator is present.
                    Dim t_name As String = Split(ja.選択条件, "[,]")(0)
                    If Split(t_name, "[_]").Count > 1 Then
                        t_name = Split(t_name, "[_]")(1)
                    End If
                    If StrConv(ja.タイトル, vbWide).Contains("ブロック") And t_name.Contains("各種") Then
                        混層記号 = "Z1"
                        Exit For
                    End If
                Next
                If Not String.IsNullOrWhiteSpace(混層記号) Then

                    Dim 旧歩掛明細 = GetSPKubunToA001(gdicT040, lstKisoTanka, lstJyokenMeisai, dic設定)
                    ' With the unit-change flag 0, a Z1 unit other than 個 forces a rebuild. The
                    ' lookup throws if Z1 is missing from the map.
                    If gdic設定("歩車道境界ブロック等基準単位変更フラグ") = 0 AndAlso
                        objSkStringData.PrmGet(旧歩掛明細(混層記号), "単位", "[;]") <> "個" Then
                        Throw New ArgumentException("施工ﾊﾟｯｹｰｼﾞ単価表は再作成が必要です。", "条件数=")
                    End If
                End If
            End If
            Dim str標準再利用 As String = ""
            Dim str１日未満補正 As String = ""
            ' The drain check failure below is fatal only when str１日未満補正 is still blank after this
            ' call.
            Call 再計算_１日未満補正(lstJyokenMeisai, lstTankahyoMeisai, str１日未満補正)
            ' Only for table codes containing this fragment.
            If gstr単価表コード.Contains("0010-410510-00") Then
                str標準再利用 = 再計算_ドレーンチェック(lstTankahyoMeisai)
            End If
            If String.IsNullOrWhiteSpace(str１日未満補正) AndAlso Not String.IsNullOrWhiteSpace(str標準再利用) Then
                Throw New ArgumentException("施工ﾊﾟｯｹｰｼﾞ単価表は再作成が必要です。" & str標準再利用, "条件数=")
            End If
            ' The variable is reused; any non-blank check result is appended to the rebuild
            ' message.
            str標準再利用 = 再計算_補正チェック(lstJyokenMeisai)

            If Not String.IsNullOrWhiteSpace(str標準再利用) Then
                Throw New ArgumentException("施工ﾊﾟｯｹｰｼﾞ単価表は再作成が必要です。" & str標準再利用, "条件数=")
            End If
            str標準再利用 = 再計算_鉄筋工チェック(lstTankahyoMeisai, dic設定)
            If Not String.IsNullOrWhiteSpace(str標準再利用) Then
                Throw New ArgumentException("施工ﾊﾟｯｹｰｼﾞ単価表は再作成が必要です。" & str標準再利用, "条件数=")
            End If
            ' Throws when the Master検索 setting carries a 読込ERR parameter.
            If Not String.IsNullOrWhiteSpace(clsSkDictionary.ValueGet(dic設定, "Master検索", "")) _
                AndAlso Not String.IsNullOrWhiteSpace(objSkStringData.PrmGet(dic設定("Master検索"), "読込ERR")) Then
                Throw New ArgumentException("施工ﾊﾟｯｹｰｼﾞ単価表は再作成が必要です。")
            End If

            ' 施工パッケージ明細集計の明細ごとに比較単価を格納
            For Each 単価表明細 In lstTankahyoMeisai
                ' For each aggregated row, the basic price is looked up through a fresh view-model
                ' instance. The first match receives the row's C014 as its 比較単価.
                If objSkStringData.PrmGet(単価表明細.M900, "施工パッケージ明細集計").Contains("する") Then
                    Dim oH2_ViewModelClass = New H2_ViewModelClass
                    Dim Guyo_Cord As String = ""
                    Dim enumerable = oH2_ViewModelClass.KisoKensaku(単価表明細.A001, lstKisoTanka, Guyo_Cord, dic設定)
                    ' A missing code shows a message and returns False without throwing, so the
                    ' remaining steps are skipped.
                    If enumerable.Count = 0 Then
                        MessageBox.Show("コード" & 単価表明細.A001 & "が見つかりません。(再計算)件数⇒" & enumerable.Count)
                        Return False
                    Else
                        Dim 基礎Enumerator = enumerable.First
                        ' Under gblnEH公土研, a B-coded 標準単価表 row with a zero basic C014 copies the
                        ' row's C014 into the basic price and into its gdicT010 entry when
                        ' present.
                        If gblnEH公土研 AndAlso 単価表明細.A001.StartsWith("B") AndAlso objSkStringData.PrmGet(単価表明細.M900, "spTanka") = "標準単価表" Then
                            If 基礎Enumerator.C014 = 0 Then
                                基礎Enumerator.C014 = 単価表明細.C014
                                If gdicT010.ContainsKey(基礎Enumerator.dicNo) Then
                                    gdicT010(基礎Enumerator.dicNo) = objSkStringData.PrmSet(gdicT010(基礎Enumerator.dicNo), "C014=" & 単価表明細.C014, vbTab)
                                End If
                            End If
                            基礎Enumerator.比較単価 = 単価表明細.C014
                        Else
                            基礎Enumerator.比較単価 = 単価表明細.C014
                        End If
                    End If
                End If
            Next
            学習情報書戻_T421_Gaku(lstJyokenMeisai, dic設定, lstKisoTanka)
            ' Runs before the first Henko_Tnkahyo so the table is rebuilt from the converted
            ' conditions.
            Call 歩車道境界ブロック_変換(dic設定, lstJyoken, lstJyokenMeisai)
            '======================
            Henko_Tnkahyo(lstTankahyoHyodai, lstTankahyoMeisai, False, lstKisoTanka, lstJyokenMeisai, dic設定)
            '======================

            割増_損耗費引継ぎ("", dicHosei, strHacyusya, lstJyoken, lstTankahyoShiki, lstTankahyoHyodai, lstTankahyoMeisai, lstTnkahyoHensu, lstKisoTanka, lstJyokenMeisai, IsEnableItiranSentakuGakysyu, strJyoken, intMaxRow_Jyoken, dicSelectedJoken, dicShiki_Hosei_Moji, dicAtaiKijyun, dicAtaiTiku, dic設定, dic発注者別_基準単価)

            ' 名称規格補正は終了時に実施
            Call Make_MeisyoKikaku(
                lstTankahyoHyodai,
                lstJyokenMeisai,
                lstTankahyoMeisai, dic設定)

            ' Conditions are applied a second time after the surcharge carry-over and the
            ' name/spec correction, then stored back through dict423_Set_Jyoken before the table
            ' is rebuilt again.
            If gdict423.Count > 0 Then
                Jyoken_set(lstJyokenMeisai, intMaxRow_Jyoken, intMaxRow, strJyoken, lstJyoken, lstTankahyoMeisai, lstTankahyoHyodai, lstKisoTanka, dic設定, str条件_発注者)
                dict423_Set_Jyoken(lstJyokenMeisai)
            End If

            Henko_Tnkahyo(lstTankahyoHyodai, lstTankahyoMeisai, False, lstKisoTanka, lstJyokenMeisai, dic設定)

            ' The StackPanel only serves as the container MakeShiki writes into; it is not
            ' attached to any view here.
            Dim sp_Shiki As New StackPanel
            Call MakeShiki(sp_Shiki, lstTnkahyoHensu, dicShiki_Hosei_Moji, gdicT040, lstTankahyoHyodai, dic設定)

            ' A snapshot after all updates, compared with the earlier one below.
            Dim dic施工パ単価_NEW As Dictionary(Of String, String) = GetSPKubunToA001(gdicT040, lstKisoTanka, lstJyokenMeisai, dic設定)


            ' Same code and date conditions as above, plus the unit-change flag set to 1.
            If gstr単価表コード.Length > 4 _
                AndAlso (gstr単価表コード.Substring(4) = ("B3K00011-422510-00").Substring(4) _
                    Or gstr単価表コード.Substring(4) = ("B3K00011-422520-00").Substring(4)) _
                        AndAlso IsDate(gdic設定("歩掛年月")) AndAlso DateTime.Parse(gdic設定("歩掛年月"), cultureInfoJp) < #2015/4/1# _
                        AndAlso dic設定("歩車道境界ブロック等基準単位変更フラグ") = 1 Then
                For Each jk As JyokenClass In lstJyoken
                    ' The name is taken from J2_data: the text before "[,]", then the part before
                    ' "[_]".
                    Dim j1_name As String = Split(jk.J2_data, "[,]")(0)
                    If Split(j1_name, "[_]").Count > 1 Then
                        j1_name = Split(j1_name, "[_]")(0)
                    End If
                    Dim 輪郭種類 As String = ""
                    ' The outline kind comes from row 1's condition, taking the part after "[_]"
                    ' when present.
                    If lstJyokenMeisai.Count > 1 Then
                        If Split(Split(lstJyokenMeisai(1).選択条件, "[,]")(0), "[_]").Count > 1 Then
                            輪郭種類 = Split(Split(lstJyokenMeisai(1).選択条件, "[,]")(0), "[_]")(1)
                        Else
                            輪郭種類 = Split(lstJyokenMeisai(1).選択条件, "[,]")(0)
                        End If
                    End If
                    If gstr単価表コード.Length > 4 _
                        AndAlso (gstr単価表コード.Substring(4) = ("B3K00011-422510-00").Substring(4) _
                            Or gstr単価表コード.Substring(4) = ("B3K00011-422520-00").Substring(4)) _
                                AndAlso IsDate(gdic設定("歩掛年月")) AndAlso DateTime.Parse(gdic設定("歩掛年月"), cultureInfoJp) < #2015/4/1# _
                                AndAlso (jk.J1_data = "設置" And j1_name.Contains("各種") And (輪郭種類.Contains("C種") Or 輪郭種類.Contains("A種") Or 輪郭種類.Contains("2000"))) Then
                        ' T040_7 must exist. When its SPKijyun_単位 is blank, it is set to m for
                        ' 2000 and to 個 otherwise.
                        Dim strT041_Meisai = objSkStringData.PrmGet(gdicT040.Item(key:="T040_7"), "M900", vbTab)
                        If objSkStringData.PrmGet(strT041_Meisai, "SPKijyun_単位") = "" Then
                            If 輪郭種類.Contains("2000") Then
                                strT041_Meisai = objSkStringData.PrmSet(strT041_Meisai, "SPKijyun_単位=m")
                            Else
                                strT041_Meisai = objSkStringData.PrmSet(strT041_Meisai, "SPKijyun_単位=個")
                            End If
                            gdicT040.Item(key:="T040_7") = objSkStringData.PrmSet(gdicT040.Item(key:="T040_7"), "M900=" & strT041_Meisai, vbTab)
                            ' Making OLD equal to NEW means the comparison below reports no
                            ' change.
                            dic施工パ単価_OLD = dic施工パ単価_NEW
                        End If
                    End If
                Next
            End If
            ' When 1-day correction applies, the comparison is skipped and gstrSaiKeisanOkikaeInfo
            ' stays blank. Otherwise it is set only when the codes differ and change text was
            ' produced.
            If str１日未満補正 <> "１日未満補正" Then
                If Not dicSPKubunTankaCodeCompare(dic施工パ単価_OLD, dic施工パ単価_NEW, str再計算変更情報) Then
                    If Not String.IsNullOrEmpty(str再計算変更情報) Then
                        gstrSaiKeisanOkikaeInfo = str再計算変更情報
                    Else
                        gstrSaiKeisanOkikaeInfo = ""
                    End If
                Else
                    gstrSaiKeisanOkikaeInfo = ""
                End If
            End If
            Return True
        Catch ex As Exception
            ' Every exception is logged to the event log and the file log.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            If gstrMode = "再計算" Then
                ' Throw without an argument rethrows the original exception with its stack trace,
                ' leaving 再計算 mode callers to handle it.
                Throw
            End If
            MessageBox.Show("再計算に失敗しました")
            Return False
        End Try
    End Function

End Class
