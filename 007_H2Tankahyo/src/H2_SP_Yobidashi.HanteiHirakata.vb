' Picks the condition-list entry to record for one unit-price table condition in the Hirakata
' flow, and scans PDF detail name and specification text to find matching list entries. The main
' routine tries a fixed sequence of strategies. On success most of them clear dicNet, write the
' chosen name under "strJyokenti" (with the remaining PDF conditions and the condition number
' where relevant), append a step marker to gstr自動確定ログ and return "完了". "継続" means no step decided
' and "" means an exception was logged. Several steps read or replace the shared gstrPDF条件_Work,
' so later steps and callers see only the condition lines left after one is consumed.
Imports System.Data.SqlClient
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports H2.Kiniri.H2_KaiteiData_Model
Imports H2.Kiniri.H2_KaiteiRirekiData_Model
Imports H2Classes
Imports H2Classes.H2_Dictionary
Imports H2Classes.H2CmnCls
Imports H2Classes.View
Imports H2Classes.ViewModel
Imports H2ModelCls.H2_Model
Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.Common.DBConnect
Imports SkClasses.WPF.Calculator
Imports SkClasses.Excel
Imports GrapeCity.Windows.SpreadGrid
Imports System.IO.Ports
Imports H2Classes.View_U
Imports System.Diagnostics
Imports H2.Kihon.H2_Kihon_Model
Imports System.Data.Common
Imports H2.Sekisan.H2_SekisanData_Model
Imports H2.Innsatu.H2_SekisanPrint_ViewModel


Partial Public Class H2_SP_Yobidashi
    Implements IDisposable


#Region "ログ処理用"
#End Region

    ''' <summary>
    ''' The first step that decides wins, so reordering the blocks changes which rule applies. lst
    ''' is shared with the caller and may be edited here: displays can be rewritten or extended, and
    ''' the whole list is cleared when the Osaka sub-check fails. strGakusyuvalue is filled only on
    ''' the last two paths, which return "継続".
    ''' </summary>
    Private Function 自動積上_積上単価表_判定_枚方市(ByRef dicNet As Dictionary(Of String, Object), ByVal str条件_発注者 As String, ByVal str条件タイトル As String, ByVal str歩掛年月 As String, ByVal str条件項目リスト As String, ByVal str労務一括割増 As String, ByVal str明細数量による確定 As String, ByVal strM900_表題 As String, ByVal str一覧のリスト As String, ByVal str一覧の基準 As String, ByVal str一覧の指定コード As String, ByVal str単価表コード As String, ByVal str夜間割増引継 As String, ByRef strpdf条件 As String, ByRef str数値入力値 As String, ByVal str発注者条件 As String, ByVal str条件タイトル_全 As String, ByRef strGakusyuvalue As String, ByVal intGyo_Jyoken As Integer, ByVal intLstCnt As Integer, ByVal DicPdf明細一覧 As Dictionary(Of String, Object), ByVal dicパラメータセンタ設定 As Dictionary(Of String, Object), ByRef lst As List(Of ListClass), ByVal lstJyokenMeisai As List(Of Jyoken_Meisai), ByVal str区分 As String) As String
        Try
            '優先順の指定がある場合は特定モードで処理する

            Dim dic As New SkClasses.Common.Dictionary
            Dim vmK As New ViewModel.ViewModel_Kensaku
            Dim vm_Jyoken As New H2_SP_JyokenJIdo

            Dim dicRev As New Dictionary(Of String, Object)
            ' Rebuilds the priority-order settings that the caller serialised into dicNet under
            ' "パラメータセンタ設定_優先順". An empty value leaves dicRev without entries, so the priority mode
            ' below is skipped.
            dic.dicserializeReverce(0, dicRev, dic.ValueGet(dicNet, "パラメータセンタ設定_優先順", ""))

            Dim strTitle As String '条件値全体 
            Dim strVal0 As String
            Dim strTarget_Title As String
            Dim strTarget_Val As String

            ' The pipe-separated records of the title-specific matching function. A blank value
            ' switches the priority mode off.
            strTitle = dic.valueGet2(dicRev, "自動計上設定[,]条件付合完全一致判定条件タイトル指定機能", "")
            ' Only the first line of the shared working PDF conditions is used here and later for
            ' the numeric-input split.
            strVal0 = Split(gstrPDF条件_Work, "[改行]")(0)

            If Not String.IsNullOrWhiteSpace(strTitle) Then

                ' Resolves the list name that the first PDF condition line points to. It is
                ' compared against each attached entry's "リスト名" further down.
                Dim strJyokenti As String = vmK.get発注書_条件リスト(str条件_発注者, strVal0, str条件タイトル, "", gdic設定, "")
                ' 項目0:対象条件_タイトル 1:対象条件_値 2:条件判定_タイトル 3:条件判定_発注者編(0) 4:条件判定_発注者編(1) 5:条件判定_発注者編(2) 6:WRITE条件無しON/OFF 7:発注者 8:未使用 
                Dim strTitlePrmArr() As String = Split(strTitle, "|")
                '項目名に対する設定内容がどのインデックスか定義
                Dim intIndx項目() As String = skData.ParameterCenter属性名配列(strTitlePrmArr(0))
                ' The first record also supplies the attribute-name layout used to index every
                ' record, so the order of records matters only for this header.
                For Each strPackData In strTitlePrmArr
                    strPackData = skData.Delimita_Keyword_Nrrow(strPackData)
                    strPackData = skData.KeywordHenkanToKey(strPackData)
                    Dim strデータ() As String = skData.ParameterCenter値取出(strPackData, intIndx項目)
                    ' A record is considered only when the labour-estimate year-month falls inside
                    ' its validity range.
                    If skData.ParameterCenter値取出_有効範囲判定(str歩掛年月, strデータ) Then
                        Dim strTitle2 As String = skData.ParameterCenter値取出(strPackData, intIndx項目, "条件タイトル")
                        ' Titles are compared after trimming both sides. A record with a blank
                        ' title never matches.
                        If Not String.IsNullOrWhiteSpace(strTitle2) AndAlso strTitle2.Trim = str条件タイトル.Trim Then
                            '添付された項目一覧から該当項目があるか照合する

                            Dim strJyokenTarget() As String = Split(str条件項目リスト, "[改行]")
                            For Each strTarget In strJyokenTarget
                                Dim strListName As String = skData.PrmGet(strTarget, "リスト名", "[タブ]")
                                ' Exact string equality; the first matching attached entry
                                ' supplies the name. This branch adds to dicNet without clearing
                                ' it first.
                                If strListName = strJyokenti Then
                                    '一致する場合はリスト名を返す
                                    dicNet.Add("strJyokenti", strListName)
                                    Return "完了"
                                End If
                            Next
                            '配列内の条件名がない場合は判定不能なので""を返すことで通常の処理に移行する
                            dicNet.Add("strJyokenti", "")
                            Return "完了"
                        End If
                    End If

                Next
            End If

            '2.2.1.1 通常の処理（20003)
            If 自動積上_積上単価表判定_自動確定初期値_大阪(str条件項目リスト, str条件_発注者, str労務一括割増, lst) Then
                ' The auto-confirm default is accepted only when the first entry's display is
                ' blank or does not start with "#" or "*#". Otherwise control falls through to the
                ' next step.
                If String.IsNullOrWhiteSpace(lst(0).Disp) OrElse (Not lst(0).Disp.Trim.StartsWith("#") AndAlso Not lst(0).Disp.Trim.StartsWith("*#")) Then
                    dicNet.Clear()
                    ' A "リスト名" stored in the entry's remarks, converted to its key form, takes
                    ' precedence over the entry's original name.
                    If Not String.IsNullOrWhiteSpace(skData.PrmGet(lst(0).Biko, "リスト名")) Then
                        dicNet.Add("strJyokenti", skData.KeywordHenkanToKey(skData.PrmGet(lst(0).Biko, "リスト名")))
                    Else
                        dicNet.Add("strJyokenti", getLstオリジナル名称(lst(0)))
                    End If
                    gstr自動確定ログ += vbTab & "②=自動積上_積上単価表判定_自動確定初期値_大阪[,]" & "成功"
                    Return "完了"
                End If
            End If

            '2.2.1.3 特定の明細で分岐（30027）
            str明細数量による確定 = skData.KeywordHenkanToKey(skData.PrmGet(lst(0).Biko, "明細数量による確定"))
            ' The value comes from lst(0).Biko and replaces the parameter of the same name. An
            ' empty lst raises an exception here, and the method returns "".
            If Not String.IsNullOrWhiteSpace(str明細数量による確定) Then
                Dim retstr As String
                '存在する場合、項目タイトル代入
                retstr = 自動積上_積上単価表判定_明細数量による確定(str条件_発注者, str明細数量による確定, strM900_表題)
                dicNet.Clear()
                dicNet.Add("strJyokenti", retstr)
                gstr自動確定ログ += vbTab & "③=自動積上_積上単価表判定_明細数量による確定[,]" & "成功"
                Return "完了"
            End If

            '2.2.1.4 一覧を利用する（30031）
            If Not String.IsNullOrWhiteSpace(str一覧のリスト) Then
                ' Without a specified code the list is matched against the design-document
                ' details; with one, it is matched against that code.
                If String.IsNullOrWhiteSpace(str一覧の指定コード) Then
                    Dim retSrt As String
                    retSrt = 自動積上_条件一覧を開かずに設計書の明細と照合し計上する_広島(str一覧のリスト, str一覧の基準, DicPdf明細一覧, str条件_発注者)
                    dicNet.Clear()
                    dicNet.Add("strJyokenti", retSrt)
                    gstr自動確定ログ += vbTab & "④自動積上_条件一覧を開かずに設計書の明細と照合し計上する_広島[,]" & "成功"
                    Return "完了"
                Else
                    Dim retSrt As String
                    retSrt = 自動積上_条件一覧を開かず指定コードと照合し計上する(str一覧のリスト, str一覧の指定コード)
                    dicNet.Clear()
                    dicNet.Add("strJyokenti", retSrt)
                    gstr自動確定ログ += vbTab & "④_1自動積上_条件一覧を開かずに指定コードと照合し計上する[,]" & "成功"
                    Return "完了"
                End If
            End If

            '③-1 明細有による条件判定

            Dim strJyokenTarget2() As String
            ' Each attached entry is one tab-delimited record; its M900 field holds the presence
            ' and absence keys.
            strJyokenTarget2 = Split(str条件項目リスト, "[改行]")

            For Each strTarget In strJyokenTarget2
                ' The "説明範囲の文字=" prefix is removed so that PrmGet can read the keys inside the
                ' M900 text.
                Dim strM900 As String = skData.skReplace(skData.PrmGet(strTarget, "M900", "[タブ]"), "説明範囲の文字=", "")
                Dim str発注者キー As String = skData.PrmGet(strM900, "明細有による条件判定_" & str条件_発注者)
                ' An orderer-specific key, suffixed with the orderer name, overrides the generic
                ' key. The absence key below follows the same fallback.
                If String.IsNullOrWhiteSpace(str発注者キー) Then str発注者キー = skData.PrmGet(strM900, "明細有による条件判定")
                Dim str発注者無キー As String = skData.PrmGet(strM900, "明細無による条件判定_" & str条件_発注者)
                If String.IsNullOrWhiteSpace(str発注者無キー) Then str発注者無キー = skData.PrmGet(strM900, "明細無による条件判定")

                ' Only entries that define an absence key take part. The presence key alone never
                ' triggers this step.
                If Not String.IsNullOrWhiteSpace(str発注者無キー) Then
                    Dim strレンタル名称 As String = ""
                    Dim strレンタル規格 As String = ""

                    '対象PDF明細ヘッダーを利用して抽出する
                    For Each kvp As KeyValuePair(Of String, Object) In DicPdf明細一覧

                        ' Each PDF detail is a nested dictionary.
                        If TypeOf kvp.Value Is Dictionary(Of String, Object) Then
                            For Each vkv As Object In kvp.Value
                                ' The name and spec variables are declared outside the detail
                                ' loop, so a detail missing either key reuses the previous
                                ' detail's value.
                                Select Case vkv.key
                                    Case "名称"
                                        strレンタル名称 = kvp.Value("名称")
                                    Case "規格"
                                        strレンタル規格 = kvp.Value("規格")
                                End Select
                            Next
                            Dim str対象 As String '2017_683行目から込みに参照シートによって商品名で分岐する
                            str対象 = strレンタル名称 & " " & strレンタル規格
                            ' The test string is name, space, spec, for example "足場 枠組". An empty
                            ' presence key matches any detail, because String.Contains returns
                            ' True for an empty string.
                            If str対象.Contains(str発注者キー) Then
                                dicNet.Clear()
                                dicNet.Add("strJyokenti", skData.PrmGet(strTarget, "リスト名", "[タブ]"))
                                gstr自動確定ログ += vbTab & "③-1=自動積上_積上単価表判定_明細有による条件判定[,]" & "成功"
                                Return "完了"
                            ElseIf str対象.Contains(str発注者無キー) Then
                                '存在しない
                            End If
                        End If
                    Next
                    ' When no detail holds the presence key, an entry with an absence key is
                    ' confirmed by absence. That is the same list name returned through the other
                    ' route.
                    If Not String.IsNullOrWhiteSpace(str発注者無キー) Then
                        dicNet.Clear()
                        dicNet.Add("strJyokenti", skData.PrmGet(strTarget, "リスト名", "[タブ]"))
                        gstr自動確定ログ += vbTab & "③-2=自動積上_積上単価表判定_明細無による条件判定[,]" & "成功"
                        Return "完了"
                    End If
                End If
            Next strTarget

            ' Runs only for titles containing "諸雑費の選択" when the parameter center carries
            ' "単価表機能設定". A blank result falls through to the keyword step.
            If str条件タイトル.Contains("諸雑費の選択") AndAlso dicパラメータセンタ設定.ContainsKey("単価表機能設定") Then
                Dim str返り値 As String
                str返り値 = 自動積上_諸雑費の選択(str条件タイトル, lst, dicパラメータセンタ設定, str単価表コード, str歩掛年月)
                If Not String.IsNullOrWhiteSpace(str返り値) Then
                    dicNet.Clear()
                    dicNet.Add("PDF条件_work", gstrPDF条件_Work)
                    dicNet.Add("条件番号", intGyo_Jyoken)
                    dicNet.Add("strJyokenti", str返り値)
                    gstr自動確定ログ += vbTab & "⑤= 自動積上_諸雑費の選択[,]" & "成功"
                    Return "完了"
                End If
            End If

            ' For this specific table code, any entry showing 厚メッキ is renamed to exactly "厚メッキあり"
            ' before the keyword loop compares list displays.
            If str単価表コード = "B0K00231-813010-02" Then
                If StrConv(StrConv(str条件タイトル, vbWide), vbUpperCase).Contains("厚メッキ") Then
                    For Each lstwk In lst
                        If StrConv(StrConv(lstwk.Disp, vbWide), vbUpperCase).Contains("厚メッキ") Then
                            lstwk.Disp = "厚メッキあり"
                        End If
                    Next
                End If
            End If
            ' Keywords are tried in this order and the first that resolves returns. A title
            ' containing 夜間作業 also contains 夜間, so it can be tried twice.
            Dim ary() As String = Split("階段,法面,時間的制約,夜間作業,夜間,支柱加算,間隔保持,厚メッキ", ",")
            For Each strCmp In ary


                Dim str返り値_特定キーワード As String = ""
                Dim str判定条件 As String = ""
                If StrConv(StrConv(str条件タイトル, vbWide), vbUpperCase).Contains(strCmp) Then
                    ' Builds str判定条件 from every PDF condition line except the lines this keyword
                    ' resolved. For example, "A[改行]夜間有 X[改行]B" with a 夜間 title keeps "A[改行]B" once
                    ' the middle line resolves.
                    For Each strData In Split(strpdf条件, "[改行]")
                        If StrConv(StrConv(strData, vbWide), vbUpperCase).Contains(StrConv(StrConv(strCmp, vbWide), vbUpperCase)) Then
                            ' 有/無 after 夜間 or 法面 is rewritten to 補正有/補正無 so the line can be
                            ' matched against list displays that use the 補正 wording.
                            If strCmp = "夜間" Then
                                strData = skData.skReplace(strData, "夜間有", "補正有")
                                strData = skData.skReplace(strData, "夜間無", "補正無")
                                ' Each matching line appends the suffix again. A display
                                ' containing both 有 and 無 gets both suffixes.
                                If str条件タイトル.StartsWith("夜間作業") Then
                                    For Each wkLst In lst
                                        If wkLst.Disp.Contains("無") Then
                                            wkLst.Disp &= " 補正無"
                                        End If
                                        If wkLst.Disp.Contains("有") Then
                                            wkLst.Disp &= " 補正有"
                                        End If

                                    Next
                                End If

                            End If
                            If strCmp = "法面" Then
                                strData = skData.skReplace(strData, "法面有", "補正有")
                                strData = skData.skReplace(strData, "法面無", "補正無")
                            End If
                            ' The result is overwritten for every matching line, so the last
                            ' matching line decides. A blank last result cancels an earlier hit.
                            str返り値_特定キーワード = vm_Jyoken.GetHacyuJyokenValue(gstr条件_発注者, gstr単価表名, strData, gstrM900_表題, lst, intGyo_Jyoken, intGyo_Jyoken, str条件タイトル, gdic設定, lstJyokenMeisai)

                            ' An unresolved matching line is kept in the remaining conditions.
                            If String.IsNullOrWhiteSpace(str返り値_特定キーワード) Then
                                If Not String.IsNullOrWhiteSpace(str判定条件) Then
                                    str判定条件 &= "[改行]"
                                End If
                                str判定条件 &= strData
                            End If
                        Else

                            ' Lines without the keyword are always carried over unchanged.
                            If Not String.IsNullOrWhiteSpace(str判定条件) Then
                                str判定条件 &= "[改行]"
                            End If
                            str判定条件 &= strData
                        End If
                    Next
                    ' On a hit, the remaining lines become the new shared working conditions.
                    If Not String.IsNullOrWhiteSpace(str返り値_特定キーワード) Then
                        gstrPDF条件_Work = str判定条件

                        dicNet.Clear()
                        dicNet.Add("PDF条件_work", gstrPDF条件_Work)
                        dicNet.Add("条件番号", intGyo_Jyoken)

                        ' Maps the matched display text back to the entry's original name. If
                        ' several entries share that display, the last one wins.
                        For Each lst項目 In lst
                            If lst項目.Disp.Trim = str返り値_特定キーワード.Trim Then
                                str返り値_特定キーワード = getLstオリジナル名称(lst項目)
                            End If
                        Next

                        dicNet.Add("strJyokenti", str返り値_特定キーワード)
                        gstr自動確定ログ += vbTab & "⑥=特定キーワードによる発注者条件順入れ替による判定[,]" & "成功"
                        Return "完了"
                    End If
                End If
            Next

            '②－２（枚方市）数値入力（リスト１項目の場合前段で判定されている）
            strTarget_Title = ""
            strTarget_Val = ""

            ' Splits the first condition line at "[イコール]". For example, "1 延長[イコール]2 100" gives
            ' title "延長" and value "100", with the text before each first space dropped.
            If Split(strVal0, "[イコール]").Count = 2 Then
                strTarget_Title = Split(strVal0, "[イコール]")(0)
                ' A title with no space after position 0 is cleared. A value without such a space
                ' is kept whole.
                If strTarget_Title.IndexOf(" ") > 0 Then
                    strTarget_Title = strTarget_Title.Substring(strTarget_Title.IndexOf(" ")).Trim
                Else
                    strTarget_Title = ""
                End If
                strTarget_Val = Split(strVal0, "[イコール]")(1)
                If strTarget_Val.IndexOf(" ") > 0 Then
                    strTarget_Val = strTarget_Val.Substring(strTarget_Val.IndexOf(" ")).Trim
                End If
            End If
            ' Numeric input applies only when exactly one entry with a non-blank display remains.
            If lst.Count = 1 AndAlso Not String.IsNullOrWhiteSpace(lst(0).Disp) Then

                Dim strJyokenti As String = Split(strpdf条件, "[改行]")(0)
                ' str数値入力値 is passed in and then tested. The first condition line is treated as
                ' the numeric one.
                vmK.get発注書_条件リスト(str条件_発注者, strJyokenti, str条件タイトル, "", gdic設定, str数値入力値)
                If IsNumeric(str数値入力値) Then
                    Dim strPDFJyoken As String = ""
                    ' Drops the consumed first line. For example, "A[改行]B[改行]C" becomes "B[改行]C".
                    For i As Integer = 1 To Split(strpdf条件, "[改行]").Count - 1
                        If Not String.IsNullOrWhiteSpace(strPDFJyoken) Then
                            strPDFJyoken &= "[改行]"
                        End If
                        strPDFJyoken &= Split(strpdf条件, "[改行]")(i)
                    Next
                    gstrPDF条件_Work = strPDFJyoken
                    dicNet.Clear()
                    dicNet.Add("PDF条件_work", gstrPDF条件_Work)
                    dicNet.Add("条件番号", intGyo_Jyoken)
                    dicNet.Add("数値入力値", str数値入力値)
                    dicNet.Add("strJyokenti", getLstオリジナル名称(lst(0)))
                    gstr自動確定ログ += vbTab & "⑨=自動積上_積上単価表判定_枚方市　数値入力[,]" & "成功"
                    Return "完了"
                End If
            End If

            ' A failed Osaka sub-check empties lst, so the single-entry fallback below cannot run.
            If Not 自動積上_積上単価表_判定_大阪_sub(str条件_発注者, lst, str条件タイトル, str夜間割増引継, str労務一括割増, strpdf条件, strM900_表題, dicパラメータセンタ設定, DicPdf明細一覧) Then
                lst.Clear()
            Else
                ' The learned value is recorded only when the sub-check narrowed the list to
                ' exactly one entry from a larger original count.
                If intLstCnt > lst.Count AndAlso lst.Count = 1 Then
                    gstr自動確定ログ += vbTab & "⑦=自動積上_積上単価表_判定_大阪_sub　夜間割増無し[,]" & "成功"
                    strGakusyuvalue = getLstオリジナル名称(lst(0))
                End If
            End If

            ' The fallback for a single remaining entry runs only when no learned value exists
            ' yet.
            If String.IsNullOrWhiteSpace(strGakusyuvalue) AndAlso lst.Count = 1 Then
                自動積上_積上単価表_判定_マスタリスト1件(strpdf条件, lst, str条件_発注者, str条件タイトル, strGakusyuvalue)
            End If

            ' No step decided; the caller continues with its own handling.
            Return "継続"
        Catch ex As Exception
            ' Every exception is logged to both the event log and the file log, then reported as
            ' "".
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""

        End Try
    End Function

    ''' <summary>
    ''' Returns the judged keyword for PDF details whose name contains the target value. The
    ''' emission part of the spec is returned separately through str排ガス条件値.
    ''' </summary>
    Private Function 子単価表規格チェック(DicPdf明細一覧 As Dictionary(Of String, Object), str条件タイトル As String, strPDF対象条件_タイトル As String, strPDF対象条件_値 As String, strキーワード As String, lst As List(Of ListClass), str発注者_条件 As String, str区分 As String, ByRef str排ガス条件値 As String) As String
        Try
            Dim dic As New SkClasses.Common.Dictionary
            Dim vm_Jyoken As New H2_SP_JyokenJIdo
            Dim vmK As New ViewModel.ViewModel_Kensaku
            Dim str返り値_規格キーワード As String = ""

            For Each kvp As KeyValuePair(Of String, Object) In DicPdf明細一覧
                If TypeOf kvp.Value Is Dictionary(Of String, Object) Then
                    Dim str摘要1 As String = StrConv(StrConv(dic.ValueGet(kvp.Value, "名称", ""), vbWide), vbUpperCase)
                    Dim str摘要2 As String = StrConv(StrConv(dic.ValueGet(kvp.Value, "規格", ""), vbWide), vbUpperCase)

                    ' Name and spec were widened and upper-cased, but the target value is not. The
                    ' caller must pass it in that same full-width form.
                    If str摘要1.Contains(strPDF対象条件_値) Then
                        ' Only when "排出ガス" occurs exactly once: the text from it onward becomes
                        ' the emission value and the spec keeps what precedes it. For example, "ＡＢ
                        ' 排出ガス対策型" gives "排出ガス対策型" and "ＡＢ ".
                        If Split(str摘要2, "排出ガス").Count = 2 Then
                            str排ガス条件値 = str摘要2.Substring(str摘要2.IndexOf("排出ガス"))
                            str摘要2 = Split(str摘要2, "排出ガス")(0)
                        End If
                        Dim bln法面あり As Boolean = False
                        ' The flag is set when any list display, once widened, contains ジブ.
                        For Each strData In lst
                            If Not String.IsNullOrWhiteSpace(strData.Disp) AndAlso StrConv(strData.Disp, vbWide).Contains("ジブ") Then
                                bln法面あり = True
                            End If
                        Next
                        ' Without such an entry, ジブ is removed from the spec so it cannot block
                        ' matching.
                        If Not bln法面あり Then
                            str摘要2 = skData.skReplace(str摘要2, "ジブ", "")
                        End If

                        ' Name and spec, joined by a space, are normalised into the keyword passed
                        ' to the judgement.
                        Dim str_キーワード As String = vmK.GetHacyuJyokenValue_MojiSeiri(str摘要1 & " " & str摘要2)
                        Dim strタイトル As String = str条件タイトル

                        ' Overwritten for every matching detail, so the last matching detail
                        ' decides, even when its result is blank.
                        str返り値_規格キーワード = vm_Jyoken.GetHacyuJyokenValue_sub_判定(str区分, str発注者_条件, lst, strタイトル, str_キーワード, str摘要1 & " " & str摘要2, str摘要1 & " " & str摘要2)

                    End If
                End If
            Next

            ' "" when no detail name contains the target value.
            Return str返り値_規格キーワード

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""

        End Try
    End Function

    ''' <summary>
    ''' Decides a road-marking paint entry from the PDF details. A message box is shown first,
    ''' before any matching.
    ''' </summary>
    Private Function 自動積上_積上単価表_判定_区画線工(ByVal str条件_発注者 As String, ByVal DicPdf明細一覧 As Dictionary(Of String, Object), ByVal str条件タイトル As String, ByVal lst As List(Of ListClass)) As String
        Try
            System.Windows.Forms.MessageBox.Show("使用しない　データで対応する")
            Dim dic As New SkClasses.Common.Dictionary
            Dim str判定 As String = ""
            ' Uses the global table code, not a parameter. Any other code returns "".
            If gstr単価表コード = "B0K00241-821210-00" Then

                For Each kvp As KeyValuePair(Of String, Object) In DicPdf明細一覧
                    If TypeOf kvp.Value Is Dictionary(Of String, Object) Then
                        Dim str名称 As String = StrConv(StrConv(dic.ValueGet(kvp.Value, "名称", ""), vbWide), vbUpperCase)
                        Dim str規格 As String = StrConv(StrConv(dic.ValueGet(kvp.Value, "規格", ""), vbWide), vbUpperCase)
                        ' The title test uses the raw title text. A title containing ﾌﾟﾗｲﾏ never
                        ' reaches the paint branch.
                        If str条件タイトル.Contains("ﾌﾟﾗｲﾏ") Then
                            If str名称.Trim = "接着用ﾌﾟﾗｲﾏｰ" Then '“－”
                            End If
                        ElseIf str名称.Trim = "路面標示用塗料" Then
                            Dim bln計上 As Boolean = False
                            ' A single entry shown as "-" is accepted without looking at the spec.
                            If lst.Count = 1 AndAlso lst(0).Disp.Trim = "-" Then
                                str判定 = getLstオリジナル名称(lst(0))
                                bln計上 = True

                            Else
                                For Each lstdisp In lst
                                    Dim str符号 As String = lstdisp.Disp
                                    ' Full-width spaces become half-width so that the split treats
                                    ' them as separators too.
                                    str符号 = skData.skReplace(str符号, "　", " ")
                                    Dim bln内容確認() As Boolean = {False}
                                    Dim arystr() As String
                                    arystr = Split(str符号, " ")
                                    ' An entry matches when every non-blank token, widened and
                                    ' upper-cased, occurs in the spec. For example, spec "白
                                    ' 実線１５ＣＭ" matches "白 15cm" but not "黄 15cm". An all-blank
                                    ' display never matches.
                                    For Each str内容 As String In arystr
                                        If Not String.IsNullOrWhiteSpace(str内容) Then
                                            If str規格.Contains(StrConv(StrConv(str内容.Trim, vbWide), vbUpperCase)) Then
                                                bln内容確認(0) = True
                                            Else
                                                bln内容確認(0) = False
                                                Exit For
                                            End If
                                        End If
                                    Next

                                    ' A second matching entry makes the result ambiguous: it is
                                    ' cleared and the entry loop stops.
                                    If bln内容確認(0) Then
                                        If bln計上 Then
                                            str判定 = ""
                                            bln計上 = False
                                            Exit For
                                        End If
                                    End If
                                    ' The first matching entry records its original name.
                                    If bln内容確認(0) Then
                                        bln計上 = True
                                        str判定 = getLstオリジナル名称(lstdisp)
                                    End If
                                Next
                            End If

                            ' A decided detail returns at once. An ambiguous or unmatched detail
                            ' moves on to the next one.
                            If bln計上 Then
                                Return str判定

                            End If

                        End If
                    End If
                Next
            End If

            ' No paint detail gave a unique entry.
            Return ""


        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""

        End Try
    End Function


End Class
