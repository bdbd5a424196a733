' Builds the list of choices shown in a unit-price table's condition combo box. KisoItiranHyoji
' works in one of two ways. When the condition title contains 一覧, it looks up the matching detail
' row and passes the work to JyokenItiran_Disp, and possibly to KisoItiranHyoji_Sub. Otherwise, or
' when that call returns one of four pass-through results, it builds entries from
' lstKisotankaItiran through Set_lst_条件コンボリスト, appends fixed entries with IDs 99 to 103, and runs
' two post-processing passes. PDF明細一覧_神奈川県 later picks one entry whose 【code】 matches the PDF
' detail settings. Every method logs exceptions to both logs and returns Nothing or an empty list.
Imports System.Diagnostics


Imports System.Windows
Imports System.Windows.Controls
Imports H2Classes.ViewModel
Imports Microsoft.VisualBasic.FileIO
Imports H2.Kiniri
Imports H2Classes.Model
Imports System.Globalization.CultureInfo
Imports SkClasses.Common.SkStringMath
Imports H2Classes.ViewModel.ViewModel_Kensaku
Imports SkClasses.Common.FilterClass
Imports SkClasses.Common.SkLog

Partial Public Class H2_ViewModelClass

    ''' <summary>
    ''' 条件表示　呼び出し機能単価表用
    ''' </summary>
    ''' <param name="strItiranMode">呼び出しモード</param>
    ''' <param name="strRet">呼び出し結果</param>
    ''' <param name="str条件タイトル">条件タイトル</param>
    ''' <param name="strHacyusya">表2画面へ返す発注者</param>
    ''' <param name="intMaxRowJyoken">リスト表示行数</param>
    ''' <param name="lstKisotankaItiran">基礎単価一覧</param>
    ''' <param name="lstJyoken">条件一覧</param>
    ''' <param name="dicSelectedJoken">選択された条件</param>
    Public Function KisoItiranHyoji(ByVal strItiranMode As String, ByRef strRet As String, ByVal str条件タイトル As String,
                                    ByVal strHacyusya As String, ByVal intMaxRowJyoken As Integer, ByRef lstKisotankaItiran As List(Of KisoTanka), lstJyoken As List(Of JyokenClass),
                                    ByRef lstTankahyoShiki As List(Of Tankahyou_Shiki),
                                    ByRef lstTankahyoHyodai As List(Of Tankahyou_Hyodai),
                                    ByRef lstTankahyoMeisai As List(Of Tankahyou_Meisai),
                                    ByRef lstTnkahyoHensu As List(Of Tankahyou_Hensu),
                                    lstKisoTanka As List(Of KisoTanka),
                                    lstJyokenMeisai As List(Of Jyoken_Meisai),
                                    IsEnableItiranSentakuGakysyu As Boolean,
                                    ByVal strJyoken() As String, ByVal intMaxRow_Jyoken As Integer,
                                    ByRef dicSelectedJoken As Dictionary(Of String, String),
                                    ByRef dicHosei As Dictionary(Of String, Decimal),
                                    ByRef dicShiki_Hosei_Moji As Dictionary(Of String, String),
                                    ByRef dicAtaiKijyun As Dictionary(Of String, Decimal),
                                    ByRef dicAtaiTiku As Dictionary(Of String, Decimal),
                                    ByVal dic設定 As Dictionary(Of String, Object),
                                    ByVal dic発注者別_基準単価 As Dictionary(Of String, String),
                                    ByVal intJyoken_Gyo As Integer
                                    ) As List(Of ListClass)

        Try
            Dim _skData As New SkClasses.Common.SkStringMath.SkStringData
            Dim viewmodelkarisage As New H2_ViewModelClass
            'dic No を引く
            Dim strコード As String = ""
            ' InStr gives a position, and any non-zero position counts as True. The genre is the
            ' title text before the first underscore, so "X_コード一覧" gives "X".
            If InStr(str条件タイトル, "一覧") Then 'タイトルがコード一覧などの場合呼び出し
                Dim strジャンル As String = Split(str条件タイトル, "_")(0)
                Dim strdicNo As String = ""
                Dim str摘要名称 As String = ""
                Dim Selected_lstTankahyoMeisai As New Tankahyou_Meisai
                '単価一覧の場合　明細からジャンルを検索
                For Each 明細row In lstTankahyoMeisai
                    ' The first detail row whose SPkubun parameter equals the genre decides the
                    ' result. If that row's search finds nothing, the whole method shows a message
                    ' and returns Nothing rather than trying later rows.
                    If _skData.PrmGet(明細row.M900, "SPkubun") = strジャンル Then 'コード指定選択
                        Dim strKaisou13Byete As String = ""
                        ' The search key is 区分 and ユーザー joined with a space to A001 after
                        ' コード_先頭3バイト削除. dicNo from the first hit is what identifies the condition
                        ' for JyokenItiran_Disp.
                        Dim alst As IEnumerable(Of KisoTanka) = viewmodelkarisage.KisoKensaku(明細row.区分 & 明細row.ユーザー & " " & コード_先頭3バイト削除(明細row.A001), lstKisoTanka, strKaisou13Byete, dic設定)
                        If alst.Count = 0 Then
                            MessageBox.Show("コード" & 明細row.A001 & "が見つかりません。(KisoItiranHyoji)件数⇒" & alst.Count)
                            Return Nothing
                        Else
                            strコード = 明細row.A001
                            strdicNo = alst.First.dicNo '明細摘要（within区分があった場合hitできないため) 'dicNoがあれば一意で拾える
                            Selected_lstTankahyoMeisai = 明細row
                            Exit For
                        End If
                    End If
                Next
                ' strdicNo stays empty when no detail row carries this genre. Exit Function then
                ' returns Nothing, so callers must handle a Nothing list.
                If strdicNo = "" Then
                    MessageBox.Show("条件一覧でdicNoが取得できません")
                    Exit Function
                End If

                ' str摘要名称 is still empty at this point. strRet is ByRef, so the result also
                ' reaches the caller.
                strRet = viewmodelkarisage.JyokenItiran_Disp(strItiranMode,
                                        strジャンル,
                                        strdicNo, str摘要名称, IsEnableItiranSentakuGakysyu, strJyoken, intMaxRowJyoken, lstJyoken,
                                        lstJyokenMeisai, dicSelectedJoken,
                                        lstKisoTanka, dic設定, lstKisotankaItiran, Selected_lstTankahyoMeisai, intJyoken_Gyo, lstTankahyoMeisai)

                ' These four results fall through to the list building below. Any other result is
                ' handed to KisoItiranHyoji_Sub, and Exit Function returns Nothing.
                Select Case strRet
                    Case "0"
                    Case "コンボリスト表示"
                    Case "一覧確認"
                    Case "引継ぎによる置換情報あり"
                    Case Else
                        KisoItiranHyoji_Sub(strItiranMode, strdicNo, str摘要名称, strジャンル, strHacyusya,
                                            lstJyoken, lstTankahyoShiki, lstTankahyoHyodai, lstTankahyoMeisai, lstTnkahyoHensu, lstKisoTanka, lstJyokenMeisai,
                                            IsEnableItiranSentakuGakysyu, strJyoken, intMaxRow_Jyoken,
                                            dicSelectedJoken, dicHosei, dicShiki_Hosei_Moji, dicAtaiKijyun, dicAtaiTiku,
                                            dic設定, dic発注者別_基準単価
                                       )
                        Exit Function
                End Select
            End If

            Dim kensakuViewModel = New ViewModel_Kensaku ' このViewmodelは使わないのでそのまま

            '登録単価ひさい
            ''図面指定非選択単価
            Dim lst図面指定非選択単価 As New List(Of KensakuTaisyoMeisai_Model)
            ''図面指定非選択 or 見積単価
            Dim lst選択する単価 As New List(Of KensakuTaisyoMeisai_Model)

            ' Collects registered-price rows, meaning those whose 名称_規格 starts with ● or [登録].
            ' L003 keeps the row's index as text so that rows picked by 登録単価チェック can be traced
            ' back to lstKisotankaItiran.
            For i As Integer = 0 To lstKisotankaItiran.Count - 1
                '図面指定非選択単価
                If (lstKisotankaItiran(i).名称_規格.Substring(0, 1) = "●" OrElse lstKisotankaItiran(i).名称_規格.StartsWith("[登録]")) Then
                    Dim row As New KensakuTaisyoMeisai_Model
                    ' The name is narrowed from full-width to half-width before 登録単価チェック compares
                    ' it.
                    row.名称 = StrConv(lstKisotankaItiran(i).名称_規格, VbStrConv.Narrow)
                    row.L003 = i.ToString
                    lst図面指定非選択単価.Add(row)
                End If
            Next

            '条件タイトルからコード取得
            Dim strSplit As String = str条件タイトル
            ' Only the text after the first underscore is used when there is one. skReplace is
            ' then called with 種類 and の一覧 to leave the middle-category keyword.
            If Split(strSplit, "_").Count > 1 Then
                strSplit = Split(strSplit, "_")(1)
            End If
            Dim str中分類 As String = _skData.skReplace(strSplit, "種類", "")
            str中分類 = _skData.skReplace(str中分類, "の一覧", "")
            ' Guards against skReplace returning Nothing, so 登録単価チェック always receives a string.
            If str中分類 Is Nothing Then
                str中分類 = ""
            End If


            Dim 検索キーワード = New H2Classes.Model.Row_Select_検索キーワード
            検索キーワード.名称_規格 = str中分類

            '単価ひさい件数
            If Not IsNothing(lst図面指定非選択単価) Then
                If lst図面指定非選択単価.Count > 0 Then
                    ' 登録単価チェック is called only when registered rows exist; otherwise lst選択する単価
                    ' stays empty and no row is cut.
                    lst選択する単価 = 登録単価チェック(str中分類, dic設定, lst図面指定非選択単価)
                End If
            End If
            '単価ひさいした分足切り
            For Each row As KensakuTaisyoMeisai_Model In lst選択する単価
                ' L003 is text and is converted implicitly to an index. 行 = -2 makes these rows
                ' sort first in Set_lst_条件コンボリスト, and it becomes their entry ID unless the name
                ' starts with [登録], which resets 行 to 0.
                lstKisotankaItiran(row.L003).行 = -2

            Next

            'コンボリスト設定
            Dim lst条件コンボリスト As New List(Of ListClass)
            Dim str階層表示Code As String = ""
            ' str階層表示Code is ByRef and comes back holding the code of the last ★ row in 行 order.
            ' The fixed entries 99 and 100 below use it.
            lst条件コンボリスト = Set_lst_条件コンボリスト(str階層表示Code, lstKisotankaItiran, dic設定)

            ' When the list has exactly one entry, its first character is replaced with 継. For
            ' example, "★掘削/..." becomes "継掘削/...".
            If strRet = "引継ぎによる置換情報あり" Then
                '条件コンボリストが一つの場合継続を付ける
                If lst条件コンボリスト.Count = 1 AndAlso lst条件コンボリスト(0).Disp.Length > 1 Then
                    lst条件コンボリスト(0).Disp = "継" & lst条件コンボリスト(0).Disp.Substring(1)
                End If
            End If
            ' Lists for 治山労務 are returned at this point, without the fixed entries or the ★ and
            ' requester post-processing.
            If Split(str条件タイトル, "_").Count > 1 AndAlso Split(str条件タイトル, "_")(1) = "治山労務の一覧" Then
                Return lst条件コンボリスト
            End If

            If lstKisotankaItiran.Count > 0 Then
                ' ID 99 is added only when not in 公土研 mode and registered prices exist. The 広島非表示
                ' setting adds nothing. IDs 100 to 103 are added whenever the list has rows; 101
                ' and 103 carry strコード, which stays empty unless the 一覧 path set it.
                If H2_SP_Yobidashi.gblnEH公土研 = False AndAlso Not IsNothing(H2_SP_Yobidashi.gdic登録単価) AndAlso H2_SP_Yobidashi.gdic登録単価.Count > 0 Then
                    Select Case H2_SP_Yobidashi.gint登録単価表示
                        Case H2_SP_Yobidashi.TorokuTankaHyoji.広島非表示 ' 広島非表示
                        Case H2_SP_Yobidashi.TorokuTankaHyoji.広島見積単価 '広島見積単価
                            lst条件コンボリスト.Add(New ListClass(99, str階層表示Code, "　(全見積単価表示)"))
                        Case Else 'コンボリストに全登録単価表示
                            lst条件コンボリスト.Add(New ListClass(99, str階層表示Code, "　(全登録単価表示)"))
                    End Select
                End If
                ' 階層表示
                lst条件コンボリスト.Add(New ListClass(100, str階層表示Code, "　(階層表示)"))
                '直接入力
                lst条件コンボリスト.Add(New ListClass(101, strコード, "　(各種) 直接単価入力"))
                'コード指定
                lst条件コンボリスト.Add(New ListClass(102, "コード指定", "　(コード指定)"))
                '計上しない
                lst条件コンボリスト.Add(New ListClass(103, strコード, "　計上しない"))
            End If

            'テクリス用の表示にする
            If dic設定("選択リストに★を表示機能使用フラグ").contains("表示しない") Then
                ' A leading ★ is swapped for a full-width space, so the displayed text keeps its
                ' alignment.
                For Each row In lst条件コンボリスト
                    If row.Disp.Length > 1 AndAlso row.Disp.Substring(0, 1) = "★" Then
                        row.Disp = "　" & row.Disp.Substring(1)
                    End If
                Next
            End If
            ' Each pass returns a new list that replaces the current one. The order matters: the
            ' Kanagawa registered-price pass runs first, and the requester ★ adjustment sees its
            ' result.
            lst条件コンボリスト = viewmodelkarisage.登録単価_神奈川県県土整備局("選択列", lst条件コンボリスト, lstTankahyoMeisai, str条件タイトル, "", dic設定)
            ' 発注者の要件によるリストの星の有無の変更
            lst条件コンボリスト = viewmodelkarisage.発注図者の要件によるリスト星変更(lst条件コンボリスト, dic設定, str条件タイトル, "")


            Return lst条件コンボリスト
        Catch ex As Exception
            ' The exception is written to the event log and the file log, a message is shown, and
            ' the method falls through to return Nothing.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            MessageBox.Show("KisoItiranHyoji に失敗しました")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Makes one entry per KisoTanka, ordered by 行. The entry's ID is 行, its value is dicNo, and
    ''' its text joins the name, 規格 and the comparison price. str階層表示Code is also set here as a side
    ''' result.
    ''' </summary>
    Private Function Set_lst_条件コンボリスト(ByRef str階層表示Code As String, lstKisotankaItiran As List(Of KisoTanka), dic設定 As Dictionary(Of String, Object)) As List(Of ListClass)
        Try
            Dim lst条件コンボリスト As New List(Of ListClass)
            For Each row As KisoTanka In lstKisotankaItiran.OrderBy(Function(a) a.行)

                ' For example, 12345 is formatted as "12,345".
                Dim str比較単価 As String = Format(row.比較単価, "#,###")

                ' Each ★ row whose A001 has more than three characters overwrites the hierarchy
                ' code, so the last one in order wins.
                If row.名称.Length > 1 AndAlso (row.名称.Substring(0, 1) = "★" And row.A001.Length > 3) Then
                    str階層表示Code = コード_先頭3バイト削除(row.A001)
                End If

                ' A 比較単価 of -1 means the price is shown as 見積単価. A D0 code row is dropped entirely
                ' when the combo-list flag is neither "0" nor "する" and the estimate display
                ' setting is "表示しない". Other rows lose ★定 and ★ from their name, and this changes
                ' the caller's object.
                If row.比較単価 = -1 Then
                    ' 階層表示コード
                    If Not String.IsNullOrWhiteSpace(row.コード) AndAlso row.コード.StartsWith("D0") Then
                        If dic設定("単価一覧コンボリスト表示機能使用フラグ") <> "0" And dic設定("単価一覧コンボリスト表示機能使用フラグ") <> "する" AndAlso
                           dic設定("単価一覧に見積単価の表示フラグ") = "表示しない" Then
                            Continue For
                        End If
                        str比較単価 = "見積単価"
                    Else
                        row.名称 = skData.skReplace(skData.skReplace(row.名称, "★定", ""), "★", "")
                        str比較単価 = "見積単価"
                    End If
                End If


                Dim str登録単価_ As String = ""
                Dim str行数先頭文字列 As String = row.名称
                ' [登録] is four characters. A name of "[登録]ABC" with コード "123" becomes
                ' "[登録]【123】ABC", and 行 becomes 0, so the entry's ID is 0. PDF明細一覧_神奈川県 later
                ' reads the 【】 part.
                If row.名称.Length > 4 AndAlso row.名称.Substring(0, 4) = "[登録]" Then
                    str登録単価_ = "【" & row.コード & "】"
                    str行数先頭文字列 = "[登録]" & str登録単価_ & row.名称.Substring(4)
                    row.行 = 0
                End If

                ' When "条件リスト改行" is "使用する" after trimming, a line break separates the name from
                ' 規格. Otherwise a slash does, as in "掘削/標準[12,345]".
                If dic設定("条件リスト改行").trim = "使用する" Then '@"<条項１>: [摘要]\r\n　　[見積単価]" 改行する
                    lst条件コンボリスト.Add(New ListClass(row.行, row.dicNo, str行数先頭文字列 & vbCrLf & row.規格 & "[" & str比較単価 & "]"))
                Else
                    lst条件コンボリスト.Add(New ListClass(row.行, row.dicNo, str行数先頭文字列 & "/" & row.規格 & "[" & str比較単価 & "]"))
                End If
            Next

            Return lst条件コンボリスト
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            ' A failure discards any entries built so far and returns an empty list.
            Return New List(Of ListClass)
        End Try
    End Function

    ''' <summary>
    ''' Returns a list with at most one entry. It is empty when the settings have no DicPdf明細一覧,
    ''' when no entry matches, or when the match does not start with ★ or ●.
    ''' </summary>
    Public Function PDF明細一覧_神奈川県(ByVal lst As List(Of ListClass), ByVal dic設定 As Dictionary(Of String, Object)) As List(Of ListClass)
        Dim lst条件リスト１_PDF明細一覧 As List(Of ListClass)
        Try
            lst条件リスト１_PDF明細一覧 = New List(Of ListClass)

            If dic設定.ContainsKey("DicPdf明細一覧") Then
                Dim dicPdf明細一覧元 As Dictionary(Of String, Object) = dic設定("DicPdf明細一覧")
                Dim lst摘要 As ListClass = New ListClass
                Dim cnt As Integer = 0
                For Each row As ListClass In lst
                    Dim str摘要 As String = row.Disp
                    ' Takes the text between the first 【 and the next 】, so "[登録]【123】ABC" yields
                    ' "123". Text without both brackets yields an empty string.
                    If str摘要.IndexOf("【") > -1 AndAlso str摘要.IndexOf("】") > -1 Then
                        str摘要 = str摘要.Substring(str摘要.IndexOf("【") + 1)
                        str摘要 = str摘要.Substring(0, str摘要.IndexOf("】"))
                    Else
                        str摘要 = ""
                    End If
                    ' Entries starting with ● whose ID is 90 or more are skipped.
                    If Not String.IsNullOrWhiteSpace(row.Disp) AndAlso (row.Disp.StartsWith("●") = True AndAlso row.ID >= 90) Then
                    Else
                        For Each kvp As KeyValuePair(Of String, Object) In dicPdf明細一覧元
                            If TypeOf kvp.Value Is Dictionary(Of String, Object) Then
                                If kvp.Value.Count > 2 Then
                                    Dim dic As Dictionary(Of String, Object) = kvp.Value
                                    ' Only nested dictionaries with more than two keys and a 標準コード
                                    ' longer than four characters are compared. Their コード value is
                                    ' matched against the bracketed text.
                                    If dic.ContainsKey("標準コード") AndAlso Not IsNothing(dic("標準コード")) AndAlso dic("標準コード").length > 4 Then

                                        Dim コード As Object = dic("コード")
                                        ' cnt grows only while lst摘要.Disp is Nothing, so the first
                                        ' matching entry is kept and later matches are ignored.
                                        If str摘要 = コード AndAlso IsNothing(lst摘要.Disp) Then
                                            lst摘要 = row
                                            cnt += 1
                                        End If
                                    End If
                                End If
                            End If
                        Next

                    End If

                Next
                ' The kept entry is returned only if its text is longer than one character and
                ' starts with ★ or ●.
                If cnt = 1 AndAlso lst摘要.Disp.Length > 1 Then
                    If lst摘要.Disp.Substring(0, 1) = "★" OrElse lst摘要.Disp.Substring(0, 1) = "●" Then
                        lst条件リスト１_PDF明細一覧.Add(lst摘要)
                    End If
                End If

            End If

            Return lst条件リスト１_PDF明細一覧

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            ' Any exception yields an empty list rather than Nothing.
            Return New List(Of ListClass)
        End Try
    End Function
End Class
