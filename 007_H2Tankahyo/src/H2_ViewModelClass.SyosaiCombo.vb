' Builds the item list for the detail-column condition combo box of a unit-price table row.
' 詳細な指定_ComboBoxList reads the global mode flags and the "[,]"-separated condition record to
' decide whether candidates are wanted at all. It gets the candidates from 詳細な指定_ComboBoxList_sub,
' then sorts, thins and stars them. It appends the fixed menu entries (IDs 99 to 102) and passes
' the result through further list filters before writing it back to the caller's list. Both
' methods read the shared dictionaries gdic参照コード, gdicT055 and gdic設定 along with the mode flags.
Imports H2.Models
Imports H2.ViewModels
Imports SkClasses.Common
Imports SkEncode.Common
Imports SkClasses.Printing.Common

Imports SkClasses.Printing.Pdf
Imports Microsoft.Win32
Imports System.Security.Permissions
Imports SkClasses.Common.SkStringMath
Imports SkClasses.Statements.SkStatementCommon
Imports SkClasses.Statements.SkStatements

Imports SkClasses.Files
Imports SkClasses.Ribbons
Imports SkClasses.WPF
Imports SkClasses.Files.LISPFile
Imports System.Data.SqlClient
Imports System.Web

Imports System.Windows
Imports System.IO.Compression
Imports System.Windows.Resources
Imports System.ComponentModel.DataAnnotations

Imports System.Windows.Markup


Imports System.Xml.Serialization
Imports SkClasses.WPF.Calculator
Imports System.Data.OleDb
Imports SkClasses.Protection
Imports System.Printing
Imports H2.Kiniri
Imports H2.Kiniri.H2_KiniriClass
Imports ClosedXML.Excel
Imports H2.Sekisan.H2_SekisanClass
Imports H2.Kihon
Imports H2.Kihon.H2_KiCommon
Imports System.Reflection.Emit
Imports IH.Sekisan
Imports IH.Sekisan.IHStatements

Partial Public Class H2_ViewModelClass
    ' データアクセス関連以外のクラス用

#Region "条件指定_ComboBoxListNEW　ー詳細列の作成"
    ''' <summary>
    ''' Because lst is cleared first and is also passed ByRef, every early Return below leaves the
    ''' caller with an empty list.
    ''' </summary>
    Public Sub 詳細な指定_ComboBoxList(intGyo As Integer, ByRef lst As List(Of ListClass), str基準コード As String, strRec選択条件 As String, strRecタイトル As String, ByRef lstTankahyoMeisai As List(Of Tankahyou_Meisai), dic設定 As Dictionary(Of String, Object), lstKisotanka As List(Of KisoTanka))
        Try
            Dim sd As New SkClasses.Common.Dictionary

            Dim cls As New H2_ViewModelClass

            lst.Clear()

            Dim star As String = ""

            Dim int見積単価F As Integer = 0
            ' Fields are split on the literal "[,]" separator; the checks that read field 9 are
            ' guarded by Count, so a short record skips them.
            Dim arr選択条件() As String = Split(strRec選択条件, "[,]")
            Dim tgtStr = arr選択条件(0)
            If Split(tgtStr, "[_]").Count > 1 Then
                tgtStr = Split(tgtStr, "[_]")(1)
            End If

            ' Outside EH公土研 mode the candidates always come from the sub; in EH公土研 mode they are
            ' fetched only by the branch further down.
            If gblnEH公土研 = False Then
                lst = 詳細な指定_ComboBoxList_sub(lst, dic設定, str基準コード, int見積単価F, strRec選択条件, lstKisotanka)
            End If
            ' In EH公土研 mode, a non-blank field 9 other than "各種" means no detail list at all, so
            ' the method returns with lst left empty.
            If gblnEH公土研 = True AndAlso arr選択条件.Count > 9 AndAlso
                Not String.IsNullOrWhiteSpace(arr選択条件(9)) AndAlso arr選択条件(9) <> "各種" Then Return
            ' The EH公土研 path runs only in mode 0 of gintMode_EH東京土木 with more than nine fields;
            ' any other case falls through with lst still empty, and the fixed entries may still
            ' be added below.
            If gblnEH公土研 = True AndAlso gintMode_EH東京土木 = 0 AndAlso arr選択条件.Count > 9 Then
                ' Unless the material-condition add-on flag is "全て使用する", nothing is listed.
                If gdic設定("材料の条件コンボリスト追加機能使用フラグ") = "全て使用する" Then

                    Dim toku As String = arr選択条件(1)

                    ' Looks for a gdicT055 entry whose key, split on "_", has a numeric third part
                    ' ending in "000", a value not starting with "×", and a second part equal to
                    ' the selected code after コード_先頭3バイト削除. Such a match ends the method, unless
                    ' the value is the ｱｽﾌｧﾙﾄ乳剤の一覧 entry and automatic replacement is set to 1.
                    For Each kvp In gdicT055
                        Dim arrKey() As String = Split(kvp.Key, "_")
                        If arrKey.Length > 2 Then
                            If arrKey(2).EndsWith("000") AndAlso IsNumeric(arrKey(2)) Then
                                If kvp.Value IsNot Nothing AndAlso Not kvp.Value.Trim.StartsWith("×") Then
                                    If toku = コード_先頭3バイト削除(arrKey(1)) Then
                                        If Not (kvp.Value.Contains("ｱｽﾌｧﾙﾄ乳剤の一覧") AndAlso dic設定("条件指定による明細自動置換機能使用フラグ") = 1) Then
                                            Return
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next

                    ' Only when no field is exactly "各種" is anything added: codes starting with
                    ' "B" get no list, and any other code gets the sub's candidates.
                    If arr選択条件.Contains("各種") = False Then
                        If toku.StartsWith("B") Then
                            Return
                        End If
                        lst = 詳細な指定_ComboBoxList_sub(lst, dic設定, str基準コード, int見積単価F, strRec選択条件, lstKisotanka)
                    End If
                Else
                    Return
                End If
            End If


            ' Sorts by ID ascending, then Name descending, so entries sharing an ID are grouped
            ' and the thinning loop sees them in a fixed order.
            lst = lst.OrderBy(Function(A) A.ID).ThenByDescending(Function(A) A.Name).ToList


            ' 整理コード名 remembers the first non-empty 整理 code met among ID -1 entries and is not
            ' updated after that.
            Dim 整理コード名 As String = ""
            Dim lst2 As New List(Of ListClass)
            For Each obj In lst
                ' Only ID -1 entries take part in 整理-code thinning; all other entries pass
                ' straight to lst2.
                If obj.ID = -1 Then
                    Dim key As String = obj.Name + "_詳細列"
                    Dim strW整理 As String
                    ' The 整理 code is field 6 of the gdic参照コード record, looked up first under Name +
                    ' "_詳細列" and then under the bare Name, with brackets stripped, so "[12]"
                    ' becomes "12".
                    If gdic参照コード.ContainsKey(key) Then
                        strW整理 = Split(gdic参照コード(key), "[,]")(6)
                    Else
                        If gdic参照コード.ContainsKey(obj.Name) Then
                            strW整理 = Split(gdic参照コード(obj.Name), "[,]")(6)
                        Else
                            strW整理 = ""
                        End If
                    End If
                    strW整理 = skData.skReplace(skData.skReplace(strW整理, "[", ""), "]", "")
                    If 整理コード名 <> "" Then
                        ' With a 適用基準単価 starting with "広島", a later ID -1 entry whose numeric 整理
                        ' code equals the first one is dropped; two entries both coded "12" leave
                        ' only the first.
                        If dic設定("適用基準単価").StartsWith("広島") = True AndAlso IsNumeric(strW整理) Then
                            If 整理コード名.Trim = strW整理.Trim Then
                                Continue For
                            End If
                        End If
                    Else
                        整理コード名 = strW整理
                    End If
                End If

                ' star ends up as the Name of the last kept entry whose Disp starts with ★; it
                ' becomes the key of the ID 99 and 100 menu entries.
                If obj.Disp.StartsWith("★") Then
                    star = obj.Name
                End If
                lst2.Add(obj)
            Next

            ' str選択条件1 is field 0 with any "[_]" prefix removed, so "A[_]各種" gives "各種".
            Dim arrstr選択条件() As String = arr選択条件
            Dim str選択条件1 = arrstr選択条件(0)
            If Split(str選択条件1, "[_]").Count > 1 Then
                str選択条件1 = Split(str選択条件1, "[_]")(1)
            Else
                str選択条件1 = Split(str選択条件1, "[_]")(0)
            End If
            ' The fixed menu entries are added in any of these cases: there are candidates; the
            ' sub held some back (int見積単価F = 1); in EH公土研 mode, the condition mentions "各種" or the
            ' add-on flag is "全て使用する" in mode 0; outside that mode, field 2 is filled.
            If (lst2.Count > 0 Or int見積単価F = 1 Or (gblnEH公土研 = True AndAlso (str選択条件1.Contains("各種") OrElse (gintMode_EH東京土木 = 0 AndAlso gdic設定("材料の条件コンボリスト追加機能使用フラグ") = "全て使用する"))) Or (gblnEH公土研 = False AndAlso arr選択条件.Count > 8 AndAlso String.IsNullOrWhiteSpace(arr選択条件(2)) = False)) Then
                '登録単価の自動表示機能設定有り、広島県という条件を追加する。広島県EH歩掛は登録単価DBデータが空なので意味がないが、全選択リストに(全登録単価表示)が表示されてしまう為
                If gblnEH公土研 = False AndAlso gdic登録単価 IsNot Nothing _
                AndAlso gdic登録単価.Count > 0 Then
                    ' The ID 99 "show all" entry is labelled for estimate prices in 広島見積単価 mode,
                    ' omitted in 広島非表示 mode, and labelled for registered prices in every other
                    ' mode.
                    Select Case gint登録単価表示
                        Case TorokuTankaHyoji.広島見積単価
                            lst2.Add(New ListClass(99, star, "　(全見積単価表示)"))
                        Case TorokuTankaHyoji.広島非表示
                        Case Else
                            lst2.Add(New ListClass(99, star, "　(全登録単価表示)"))
                    End Select
                End If

                ' When 鉄筋コンクリート台付管_判定 holds, only the direct-input entry (101) is offered.
                ' Otherwise the hierarchy (100), direct-input (101) and code (102) entries are
                ' appended, with 100 keyed by star and the others by str基準コード.
                If cls.鉄筋コンクリート台付管_判定(gstr単価表コード, "") Then
                    Dim obj3 As ListClass = New ListClass(101, str基準コード, "　(各種) 直接単価入力")
                    lst2.Add(obj3)
                Else
                    Dim obj As ListClass = New ListClass(100, star, "　(階層表示)")
                    lst2.Add(obj)
                    Dim obj3 As ListClass = New ListClass(101, str基準コード, "　(各種) 直接単価入力")
                    lst2.Add(obj3)

                    Dim obj2 As ListClass = New ListClass(102, str基準コード, "　(コード指定)")
                    lst2.Add(obj2)
                End If
            End If

            ' When stars are switched off, a leading ★ is swapped for a full-width space so the
            ' text keeps its width; a one-character Disp is left as is.
            If dic設定("選択リストに★を表示機能使用フラグ").contains("表示しない") Then
                For Each obj In lst2
                    If obj.Disp.Length > 1 AndAlso obj.Disp.Substring(0, 1) = "★" Then
                        obj.Disp = "　" + obj.Disp.Substring(1)
                    End If
                Next
            End If
            ' Further star changes are delegated to 発注図者の要件によるリスト星変更, and the list it returns is
            ' used from here on.
            lst2 = 発注図者の要件によるリスト星変更(lst2, dic設定, strRecタイトル, strRec選択条件)

            ' Under automatic stacking or either automatic-calculation mode, starred entries are
            ' made unique by Name, keeping the first of each, while unstarred entries are all
            ' kept.
            If dic設定("自動積み上げ") = "する" OrElse
                        (sd.ValueGet(dic設定, "条件自動設定機能使用フラグ", "").trim = "1" AndAlso gintautotan_自動計上 = -1) OrElse
                        gintautotan = -1 Then
                Dim lstW As New Dictionary(Of String, String)
                Dim lst3 As New List(Of ListClass)
                For Each obj In lst2
                    If obj.Disp.Length > 1 AndAlso obj.Disp.Substring(0, 1) = "★" Then
                        If lstW.ContainsKey(obj.Name) = False Then
                            lstW.Add(obj.Name, "")
                            lst3.Add(obj)
                        End If
                    Else
                        lst3.Add(obj)
                    End If
                Next
                ' lst2 is replaced only when something was removed; starred entries named X, X and
                ' Y shrink to X and Y.
                If lst2.Count <> lst3.Count Then
                    lst2 = lst3
                End If
            End If

            ' tgtStr is rebuilt from field 0, dropping any "[_]" prefix and one leading ×, so
            ' "A[_]×B01" gives "B01". It is then passed to the 詳細列 filter of 登録単価_神奈川県県土整備局.
            tgtStr = Split(strRec選択条件, "[,]")(0)
            If Split(tgtStr, "[_]").Count > 1 Then
                tgtStr = Split(tgtStr, "[_]")(1)
            End If
            If tgtStr.StartsWith("×") AndAlso tgtStr.Length > 1 Then
                tgtStr = tgtStr.Substring(1)
            End If
            lst2 = cls.登録単価_神奈川県県土整備局("詳細列", lst2, lstTankahyoMeisai, strRecタイトル, tgtStr, dic設定)

            ' Writing lst2 back through the ByRef parameter is what hands the finished list to the
            ' caller.
            lst = lst2

        Catch ex As Exception
            ' Failures are logged to both the event log and the file log and are not rethrown, so
            ' the caller keeps whatever lst held at that point.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub
    ''' <summary>
    ''' Appends to lst one ListClass per matching gdic参照コード record and returns it. int見積単価F is set
    ''' to 1 when a match is held back, either as a hidden estimate price or as a "各種" record. In
    ''' gblnH2Mode the work goes to 詳細な指定_ComboBoxList_sub_IH instead.
    ''' </summary>
    Public Function 詳細な指定_ComboBoxList_sub(lst As List(Of ListClass), dic設定 As Dictionary(Of String, Object), str基準コード As String, ByRef int見積単価F As Integer, str選択条件 As String, lstKisotanka As List(Of KisoTanka)) As List(Of ListClass)
        Try

            If gblnH2Mode Then
                Return 詳細な指定_ComboBoxList_sub_IH(lst, dic設定, str基準コード, int見積単価F, str選択条件, lstKisotanka)
            End If

            ' strFlag comes from field 9 of the condition, a comma-separated list: field 1 "X01"
            ' with field 9 "X01=a[:]F1,X02=b" gives "F1". Entries without "[:]" are passed over
            ' and the search continues.
            Dim strFlag As String = ""
            If Split(str選択条件, "[,]").Count > 9 AndAlso
                Not String.IsNullOrWhiteSpace(Split(str選択条件, "[,]")(9)) Then

                Dim arrStr() As String = Split(Split(str選択条件, "[,]")(9), ",")
                For Each tgtStr In arrStr
                    If Split(str選択条件, "[,]")(1) = Split(tgtStr, "=")(0) Then
                        If Split(tgtStr, "[:]").Count > 1 Then
                            strFlag = Split(tgtStr, "[:]")(1)
                            Exit For
                        End If
                    End If
                Next
            End If

            Dim dic明細一覧 As New Dictionary(Of String, Object)
            If dic設定.ContainsKey("DicPdf明細一覧") Then
                dic明細一覧 = dic設定("DicPdf明細一覧")
            End If

            ' dicW is handed to 星消去, and the keys it holds afterwards serve below as code prefixes
            ' whose ★ marks are removed.
            Dim dicW As New Dictionary(Of String, String)

            星消去(dic設定, dicW)

            ' lstW records each Disp already added, so identical display texts appear only once.
            Dim lstW As New Dictionary(Of String, String)

            For Each obj In gdic参照コード
                ' Field 2 of each record is its code; records without one are skipped.
                Dim strW As String = Split(obj.Value, "[,]")(2)
                If String.IsNullOrWhiteSpace(strW) Then Continue For

                Dim strStr As String = obj.Value

                If gblnH2Mode = True Then
                    If Split(strStr, "[,]").Count > 9 Then
                        If String.IsNullOrWhiteSpace(Split(strStr, "[,]")(9)) OrElse
                            Split(strStr, "[,]")(9).StartsWith("登録単価") = False Then
                            Dim strW1 As String = Split(strStr, "[,]")(2)
                            Dim list As List(Of KisoTanka) = lstKisotanka 'ParameterByteカラムにシリアライズされた値 全件を取得(抽出条件なし）
                            Dim strエラーメッセージ As String = ""
                            Dim listData As IEnumerable(Of KisoTanka) = KisoKensaku(strW1, list, strエラーメッセージ, dic設定)
                            If listData.Count = 1 Then
                                Dim cls As New H2_SP_JyokenJIdo
                                Dim strTargetStr As String = ""
                                Dim int条件自動設定 As Integer = 0

                                strStr = gdicT010(listData.First.dicNo)

                                Dim strW条件コード As String = ""
                                For Each kvp2 In gdicT055
                                    If skData.PrmGet(kvp2.Value, "A001", vbTab) = strW Then
                                        strW条件コード = kvp2.Key
                                        Exit For
                                    End If
                                Next

                                cls.参照コードデータ取込_dicT010_dicT055(gdicT040, strW条件コード, strStr, strTargetStr, int条件自動設定, dic設定)
                                strStr = strTargetStr
                            End If
                        End If
                    End If
                End If

                str基準コード = CodeOkikae(gdict421, str基準コード)

                ' N8, taken from field 8 of the record, stays empty for records with nine or fewer
                ' fields.
                Dim N8 As String = ""

                If Split(strStr, "[,]").Count > 8 Then
                    N8 = Split(strStr, "[,]")(8)
                End If
                ' A record is matched automatically when strFlag equals its field 10.
                Dim 条件自動設定 As Boolean = False
                If Not String.IsNullOrWhiteSpace(strFlag) AndAlso Split(strStr, "[,]").Count > 10 Then
                    If strFlag = Split(strStr, "[,]")(10) Then
                        条件自動設定 = True
                    End If
                End If

                Dim 一覧消去 As Boolean = False
                ' Field 1 of the condition is the selected combo code, and field 4 (N5) is the
                ' code compared against records.
                Dim 選択Comboコード As String = Split(str選択条件, "[,]")(1)
                Dim N5 = Split(str選択条件, "[,]")(4)
                If 一覧消去 = False Then
                    ' A record's ★ becomes a full-width space when the record code, N5 or the
                    ' selected code starts with any dicW key; field 3 is read by its first
                    ' character, so it must be non-empty.
                    For Each kvp In dicW
                        If strW.StartsWith(kvp.Key) OrElse N5.StartsWith(kvp.Key) OrElse 選択Comboコード.StartsWith(kvp.Key) Then
                            If Split(strStr, "[,]")(3).Substring(0, 1) = "★" Then
                                Dim strWarrStr() As String = Split(strStr, "[,]")
                                strWarrStr(3) = "　" + strWarrStr(3).Substring(1)
                                strStr = Join(strWarrStr, "[,]")
                            End If
                        End If
                    Next
                End If

                ' In 表示する_発注者コード mode, starred records whose code starts with "D" and whose field
                ' 7 is blank lose the star.
                If dic設定("選択リストに★を表示機能使用フラグ") = "表示する_発注者コード" Then
                    If Not String.IsNullOrWhiteSpace(strW) AndAlso strW.StartsWith("D") _
                    AndAlso Split(strStr, "[,]")(3).Substring(0, 1) = "★" _
                    AndAlso String.IsNullOrWhiteSpace(Split(strStr, "[,]")(7)) Then
                        Dim strWarrStr() As String = Split(strStr, "[,]")
                        strWarrStr(3) = "　" + strWarrStr(3).Substring(1)
                        strStr = Join(strWarrStr, "[,]")
                    End If
                End If

                ' A record is listed when it is auto-matched, when its name is marked ●, or when
                ' N5 is set and, after コード_先頭3バイト削除, equals either the record code or N8.
                If 条件自動設定 = True OrElse (Split(strStr, "[,]")(3).Substring(0, 1) = "●" _
                            Or (Not String.IsNullOrWhiteSpace(N5) _
                            And (コード_先頭3バイト削除(strW) = コード_先頭3バイト削除(N5) Or コード_先頭3バイト削除(N5) = コード_先頭3バイト削除(N8)))) Then
                    Dim intW As Integer = 0
                    Dim st整理コード As String
                    Dim st名称 As String
                    Dim obj3 As ListClass
                    ' The first character of field 3 picks the ListOrder: ● gives 登録単価, ★ gives
                    ' 各種, and anything else leaves 0.
                    If Split(strStr, "[,]")(3).Substring(0, 1) = "●" Then
                        intW = ListClass.ListOrder.登録単価

                        ' In the 土研見積単価 and 広島見積単価 modes, ● records are shown only when
                        ' gstrpdf登録単価参照 is set.
                        Select Case gint登録単価表示
                            Case TorokuTankaHyoji.土研見積単価, TorokuTankaHyoji.広島見積単価
                                If Not String.IsNullOrWhiteSpace(gstrpdf登録単価参照) Then
                                    '何もしない
                                Else
                                    Continue For
                                End If
                            Case Else
                                '何もしない
                        End Select

                    ElseIf Split(strStr, "[,]")(3).Substring(0, 1) = "★" Then
                        intW = ListClass.ListOrder.各種
                    Else
                        ' Unmarked records are held back, with int見積単価F raised, when estimate
                        ' prices are hidden and field 6 contains "[見積単価]", or when field 3
                        ' contains "各種"; both tests need more than six fields.
                        If Split(strStr, "[,]").Count > 6 Then
                            If dic設定("単価一覧に見積単価の表示フラグ") = "表示しない" AndAlso Split(strStr, "[,]")(6).Contains("[見積単価]") Then
                                int見積単価F = 1
                                Continue For
                            End If
                        End If
                        If Split(strStr, "[,]").Count > 6 Then
                            If Split(strStr, "[,]")(3).Contains("各種") Then
                                int見積単価F = 1
                                Continue For
                            End If
                        End If
                    End If

                    ' Field 7 is shown in 【】 brackets in EH公土研 mode or when the 県コード display flag
                    ' does not contain "しない", provided it is longer than one character and does
                    ' not start with "D".
                    st整理コード = ""
                    If gblnEH公土研 OrElse dic設定("単価一覧コンボリスト県コード表示追加機能使用フラグ").contains("しない") = False Then
                        If Split(strStr, "[,]").Count > 7 AndAlso
                           Split(strStr, "[,]")(7).Length > 1 AndAlso
                           Split(strStr, "[,]")(7).Substring(0, 1) <> "D" Then
                            st整理コード = "【" & Split(strStr, "[,]")(7) & "】"
                        End If
                    End If

                    ' The bracketed code goes right after the mark, so mark ●, name "Pipe" and
                    ' field 7 "12" give "●【12】Pipe".
                    st名称 = Split(strStr, "[,]")(3).Substring(0, 1) + st整理コード + Split(strStr, "[,]")(3).Substring(1)
                    ' Disp adds fields 4 and 6 either on an indented second line or after a colon,
                    ' depending on 条件リスト改行; Name is the record key without "_詳細列".
                    If dic設定("条件リスト改行").trim = "使用する" Then
                        obj3 = New ListClass(intW, obj.Key, st名称 + vbCrLf + "    " + Split(strStr, "[,]")(4) + Split(strStr, "[,]")(6))
                    Else
                        obj3 = New ListClass(intW, obj.Key, st名称 + ":" + Split(strStr, "[,]")(4) + Split(strStr, "[,]")(6))
                    End If
                    obj3.Name = skData.skReplace(obj3.Name, "_詳細列", "")
                    If lstW.ContainsKey(obj3.Disp) = False Then
                        lst.Add(obj3)
                        lstW.Add(obj3.Disp, "")
                    End If
                    If 一覧消去 = True Then
                        Exit For
                    End If
                End If
                If 一覧消去 = True Then
                    Exit For
                End If
            Next

            ' For 鉄筋コンクリート台付管 tables, a candidate is dropped when its code finds exactly one
            ' KisoKensaku match whose unit is "m". The unit is narrowed and lower-cased first, so
            ' "Ｍ" also counts; codes with no match or several matches are kept.
            If 鉄筋コンクリート台付管_判定(gstr単価表コード, "") = True Then
                '台付管コード探し
                Dim lst1 As New List(Of ListClass)
                For Each ls In lst
                    Dim Code As String = ls.Name
                    Dim list As List(Of KisoTanka) = lstKisotanka 'ParameterByteカラムにシリアライズされた値 全件を取得(抽出条件なし）
                    Dim strエラーメッセージ As String = ""
                    Dim listData As IEnumerable(Of KisoTanka) = KisoKensaku(Code, list, strエラーメッセージ, dic設定)
                    If IsNothing(listData) = True OrElse listData.Count <> 1 Then
                        lst1.Add(ls)
                    Else
                        If StrConv(StrConv(listData.First.単位, VbStrConv.Narrow), VbStrConv.Lowercase) = "m" Then
                        Else
                            lst1.Add(ls)
                        End If
                    End If
                Next
                lst = lst1
            End If
            Return lst
        Catch ex As Exception
            ' The exception goes back to 詳細な指定_ComboBoxList, whose Catch logs it.
            Throw ex
        End Try
    End Function
#End Region

End Class
