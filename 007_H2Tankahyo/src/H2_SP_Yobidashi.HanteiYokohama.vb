' Decides whether one condition item of a unit-price sheet can be settled automatically from its
' master list, and if so writes the chosen value into dicNet under "strJyokenti". The first
' function normalises the order-document condition text (strpdf条件, mirrored in the shared
' gstrPDF条件_Work). It then tries a fixed sequence of rules; the first that matches fills dicNet,
' usually appends a step marker to gstr自動確定ログ, and ends with "完了", while falling through all rules
' yields "継続". The second function unpacks a registered-price request from dicNet, stores its
' header values in shared globals, runs the registered-price matcher and writes "result" or
' "faile" back into the same dictionary.
Imports System.Data.SqlClient
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports H2.Kiniri
Imports H2Classes.ViewModel
Imports SkClasses.Common
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF
Imports H2Classes.Model
Imports SkClasses.Common.SkLog
Imports System.Runtime.CompilerServices
Imports H2.Sekisan

Partial Public Class H2_SP_Yobidashi
    Implements IDisposable

    ''' <summary>
    ''' Returns "完了" when a rule settled the item, "継続" when none did, and an empty string when an
    ''' exception was caught. dicNet is cleared before each write, so it holds only the last rule's
    ''' keys. strpdf条件, strGakusyuvalue, str数値入力値 and lst are ByRef and may be rewritten, or in
    ''' lst's case cleared, for the caller. str条件タイトル is ByVal, so edits to it only affect later
    ''' steps of this call.
    ''' </summary>
    Private Function 自動積上_積上単価表_判定_横浜市(ByRef dicNet As Dictionary(Of String, Object),
                                    str条件_発注者 As String,
                                    str条件タイトル As String,
                                    str歩掛年月 As String,
                                    str条件項目リスト As String,
                                    str労務一括割増 As String,
                                    str明細数量による確定 As String,
                                    strM900_表題 As String,
                                    str一覧のリスト As String,
                                    str一覧の基準 As String,
                                    str一覧の指定コード As String,
                                    str単価表コード As String,
                                    str夜間割増引継 As String,
                                    ByRef strpdf条件 As String,
                                    ByRef str数値入力値 As String,
                                    str発注者条件 As String,
                                    str条件タイトル_全 As String,
                                    ByRef strGakusyuvalue As String,
                                    intGyo_Jyoken As Integer,
                                    intLstCnt As Integer,
                                    DicPdf明細一覧 As Dictionary(Of String, Object),
                                    dicパラメータセンタ設定 As Dictionary(Of String, Object),
                                    ByRef lst As List(Of ListClass)) As String

        Dim strRet As String
        Dim strTITLE() As String = Nothing
        Dim strCode As String = Nothing
        Dim skyosyuTTL As List(Of String) = Nothing

        ' Set only when the current title is found on a condition line other than the first, which
        ' is when the lines get reordered.
        Dim bln指定条件発見 As Boolean = False

        Try
            ' For this one sheet code, when the condition text has exactly 12 lines, the i-th line
            ' is prefixed with the i-th label from strJyoken. The label list also has 12 entries,
            ' so every index is in range.
            If str単価表コード = "B0K00241-821210-00" Then
                'strpdf条件が12行
                If Split(strpdf条件, "[改行]").Count = 12 Then
                    Dim strJyoken As String = "J01 夜間作業の有無[改行]J02 施工方法区分[改行]J03 豪雪補正の有無[改行]J04 規格・仕様区分[改行]J05 時間的制約の有無[改行]J06 塗布厚[改行]J07 排水性舗装に施工する場合の補正[改行]J08 未供用区間の場合の補正[改行]J09 溶融式塗料規格[改行]J11 塗料区分[改行]J12 ﾌﾟﾗｲﾏｰ規格[改行]J13 費用の内訳"
                    Dim strWk As String = ""
                    For i As Integer = 0 To Split(strpdf条件, "[改行]").Count - 1
                        If Not String.IsNullOrWhiteSpace(strWk) Then
                            strWk &= "[改行]"
                        End If
                        strWk &= Split(strJyoken, "[改行]")(i) & " " & Split(strpdf条件, "[改行]")(i)
                    Next
                    ' Only the shared work copy gets the labelled text; strpdf条件 itself stays
                    ' unlabelled for the checks below.
                    gstrPDF条件_Work = strWk
                End If
            End If

            If Not String.IsNullOrWhiteSpace(strpdf条件) Then
                ' The marker is removed through skData.skReplace, and the work copy is kept in
                ' step with the stripped text.
                If strpdf条件.StartsWith("[入力条件]･･･") Then
                    strpdf条件 = skData.skReplace(strpdf条件, "[入力条件]･･･", "")
                    gstrPDF条件_Work = strpdf条件
                End If
            End If 'strpdf条件に[入力条件]･･･が入っていたら削除する

            If Not String.IsNullOrWhiteSpace(strpdf条件) Then
                If strpdf条件.Contains("ﾗﾌﾃﾚｰﾝｸﾚｰﾝ賃料補正(夜間作業の補正等)") Then
                    strpdf条件 = skData.skReplace(strpdf条件, "ﾗﾌﾃﾚｰﾝｸﾚｰﾝ賃料補正(夜間作業の補正等)", "ﾗﾌﾃﾚｰﾝｸﾚｰﾝ賃料補正")
                    gstrPDF条件_Work = strpdf条件
                End If
            End If '「ﾗﾌﾃﾚｰﾝｸﾚｰﾝ賃料補正(夜間作業の補正等)」を「ﾗﾌﾃﾚｰﾝｸﾚｰﾝ賃料補正」にする

            Dim _vm_kensaku As New ViewModel_Kensaku
            ' The Like pattern needs a half- or full-width J, two digits and a literal "[タブ" at
            ' the start, e.g. "J03[タブ]施工方法…". Brackets are escaped as "[[]".
            If strpdf条件.Contains("[タブ]") AndAlso strpdf条件.Trim Like "[JＪ]##[[]タブ*" Then
                strTITLE = Split(strpdf条件, "[改行]")
                If strTITLE.Length > 1 Then
                    strCode = str条件タイトル.Trim
                    ' "[JＪ]##?*" needs at least one character after the number; Substring(3) then
                    ' drops the three-character prefix, e.g. "J05 時間的制約の有無" → "時間的制約の有無".
                    If strCode Like "[JＪ]##?*" Then
                        strCode = strCode.Substring(3).Trim
                    End If
                    ' The title and each line's second column go through the same two
                    ' normalisations, and full-width underscores are dropped, so they are compared
                    ' in the same form.
                    strCode = _vm_kensaku.MojiSeiri_Itigenka_単位削除(strCode)
                    strCode = _vm_kensaku.MojiSeiri_Itigenka(strCode).Replace("＿", "").Trim
                    skyosyuTTL = New List(Of String)
                    skyosyuTTL.Clear()
                    ' Each line is expected to contain "[タブ]"; a line without one raises an
                    ' exception, which the Catch turns into an empty result. The matching line is
                    ' moved to the front and the others keep their order, e.g. A, B(match), C → B,
                    ' A, C. A match on the first line exits at once and leaves the text unchanged.
                    For k As Integer = 0 To strTITLE.Length - 1
                        Dim strPDFTTL As String = Split(strTITLE(k), "[タブ]")(1)
                        strPDFTTL = _vm_kensaku.MojiSeiri_Itigenka_単位削除(strPDFTTL)
                        strPDFTTL = _vm_kensaku.MojiSeiri_Itigenka(strPDFTTL).Replace("＿", "").Trim
                        If strPDFTTL = strCode Then
                            If k = 0 Then
                                Exit For
                            End If
                            bln指定条件発見 = True
                            skyosyuTTL.Insert(0, strTITLE(k))
                        Else
                            skyosyuTTL.Add(strTITLE(k))
                        End If
                    Next
                    If bln指定条件発見 Then
                        strpdf条件 = String.Join("[改行]", skyosyuTTL)
                        gstrPDF条件_Work = strpdf条件
                    End If
                End If
            End If 'タイトルにJ##サブタイトルがあるパターン(#239413対応：道路工事施工規正図)

            ' When the Kanagawa default check accepts, the first list entry is taken. Its "リスト名"
            ' parameter from Biko, converted by KeywordHenkanToKey, is preferred over its Name.
            If 自動積上_積上単価表判定_自動確定初期値_神奈川(str条件項目リスト, str条件_発注者, str労務一括割増, lst) Then
                dicNet.Clear()
                If Not String.IsNullOrWhiteSpace(skData.PrmGet(lst(0).Biko, "リスト名")) Then
                    dicNet.Add("strJyokenti", skData.KeywordHenkanToKey(skData.PrmGet(lst(0).Biko, "リスト名")))              'strJyokenti=機種+「有り」 (dicNET)
                Else
                    dicNet.Add("strJyokenti", lst(0).Name)              'strJyokenti=機種+「有り」 (dicNET)
                End If
                gstr自動確定ログ &= vbTab & "①自動積上_積上単価表判定_自動確定初期値_神奈川" & "[,]" & "成功"
                strRet = "完了"
                Exit Try                                            '次条件へ
            End If   '神奈川機種が１件の場合

            ' For this sheet-code prefix, a "計上条件の選択" title with exactly two entries and no
            ' remaining condition text selects the entry whose Name contains "別途計上". If neither
            ' entry contains it, control falls through to the later rules.
            If str単価表コード.StartsWith("B0K31000-R05022-") = True AndAlso str条件タイトル.Contains("計上条件の選択") AndAlso lst.Count = 2 Then
                If strpdf条件 = "完了" OrElse String.IsNullOrWhiteSpace(strpdf条件) Then
                    For i As Integer = 0 To lst.Count - 1
                        If lst(i).Name.Contains("別途計上") Then
                            dicNet.Clear()
                            If Not String.IsNullOrWhiteSpace(skData.PrmGet(lst(i).Biko, "リスト名")) Then
                                dicNet.Add("strJyokenti", skData.KeywordHenkanToKey(skData.PrmGet(lst(i).Biko, "リスト名")))              'strJyokenti=機種+「有り」 (dicNET)
                            Else
                                dicNet.Add("strJyokenti", lst(i).Name)              'strJyokenti=機種+「有り」 (dicNET)
                            End If
                            gstr自動確定ログ &= vbTab & "⑤自動積上_積上単価表判定_別途計上確定" & "[,]" & "成功"
                            Return "完了"
                        End If
                    Next
                End If
            End If

            ' The quantity-based rule is decided entirely by the called method, and its return
            ' value is stored as the condition value without further checks.
            If Not String.IsNullOrWhiteSpace(str明細数量による確定) Then
                'strM900_表題=下水道会計_下水道事業
                'str明細数量による確定=equal(明細数量,1)
                Dim sttrJyokenti As String
                sttrJyokenti = 自動積上_積上単価表判定_明細数量による確定(str条件_発注者, str明細数量による確定, strM900_表題)
                dicNet.Clear()
                dicNet.Add("strJyokenti", sttrJyokenti)              'strJyokenti=下水道会計_下水道事業 (dicNET)
                gstr自動確定ログ &= vbTab & "②自動積上_積上単価表判定_明細数量による確定" & "[,]" & "成功"
                strRet = "完了"
                Exit Try
            End If   '明細数量による確定

            ' Both the list and the specified code must be present; the lookup result is stored as
            ' returned.
            If Not String.IsNullOrWhiteSpace(str一覧のリスト) AndAlso Not String.IsNullOrWhiteSpace(str一覧の指定コード) Then
                Dim sttrJyokenti As String = ""

                sttrJyokenti = 自動積上_条件一覧を開かず指定コードと照合し計上する(str一覧のリスト, str一覧の指定コード)
                dicNet.Clear()
                dicNet.Add("strJyokenti", sttrJyokenti)              'strJyokenti=コード (dicNET)
                gstr自動確定ログ &= vbTab & "③_１自動積上_条件一覧を開かずに指定コードと照合し計上する" & "[,]" & "成功"
                strRet = "完了"
                Exit Try
            End If   '条件一覧を開かず指定コードと照合し計上する

            ' Runs only when the parameter-centre settings contain "単価表機能設定". An empty result
            ' falls through. A hit also records the work text and the condition line number, which
            ' the earlier rules do not.
            If str条件タイトル.Contains("諸雑費の選択") AndAlso dicパラメータセンタ設定.ContainsKey("単価表機能設定") Then
                Dim strResult = 自動積上_諸雑費の選択(str条件タイトル, lst, dicパラメータセンタ設定, str単価表コード, str歩掛年月)
                If Not String.IsNullOrWhiteSpace(strResult) Then
                    dicNet.Clear()
                    dicNet.Add("PDF条件_work", gstrPDF条件_Work)
                    dicNet.Add("条件番号", intGyo_Jyoken)
                    dicNet.Add("strJyokenti", strResult)              'strJyokenti=電力ケーブル (dicNET)
                    gstr自動確定ログ &= vbTab & "④自動積上_諸雑費の選択" & "[,]" & "成功"
                    strRet = "完了"
                    Exit Try                                            '次条件へ
                End If
            End If   '①－① 

            If str条件タイトル.Contains("ｸﾚｰﾝの選択") OrElse str条件タイトル.Contains("機種の選択") Then
                If strpdf条件.Contains("[タブ]") AndAlso strpdf条件.Contains("賃料補正") Then
                    strTITLE = Split(strpdf条件, "[改行]")
                    Dim strKairyou As String = ""
                    Dim strKihonKaryou As String = Nothing
                    ' The first condition line must itself mention 賃料補正. The loop then looks for a
                    ' line with at least three columns whose second column contains 賃料補正.
                    If strTITLE.Length > 0 AndAlso strTITLE(0).Contains("賃料補正") Then
                        For Each strRec In strTITLE
                            Dim strColumn() As String = Split(strRec, "[タブ]")
                            If strColumn.Length > 2 AndAlso strColumn(1).Contains("賃料補正") Then
                                ' Keeps the text before "賃料補正", e.g. "ﾗﾌﾃﾚｰﾝｸﾚｰﾝ賃料補正" →
                                ' "ﾗﾌﾃﾚｰﾝｸﾚｰﾝ". The loop stops only if that prefix contains "ｸﾚ";
                                ' otherwise it is reset so a non-crane prefix is not kept after
                                ' the loop.
                                strKihonKaryou = strColumn(1).Substring(0, strColumn(1).IndexOf("賃料補正")).Trim
                                If Not String.IsNullOrWhiteSpace(strKihonKaryou) AndAlso strKihonKaryou.Contains("ｸﾚ") Then
                                    Exit For
                                End If
                                strKihonKaryou = Nothing
                            End If
                        Next
                        If Not String.IsNullOrWhiteSpace(strKihonKaryou) Then
                            ' The crane name and every entry's Disp go through the same
                            ' normalisation, and the first entry whose result contains the crane
                            ' name is chosen. If no entry matches, strGakusyuvalue keeps the value
                            ' the caller passed in.
                            strKairyou = _vm_kensaku.GetHacyuJyokenValue_MojiSeiri(strKihonKaryou)
                            If Not String.IsNullOrWhiteSpace(strKairyou) Then
                                For Each value In lst
                                    If _vm_kensaku.GetHacyuJyokenValue_MojiSeiri(value.Disp).Contains(strKairyou) Then
                                        strGakusyuvalue = getLstオリジナル名称(value)
                                        Exit For
                                    End If
                                Next
                            Else
                                strGakusyuvalue = ""
                            End If
                            If Not String.IsNullOrWhiteSpace(strGakusyuvalue) Then
                                gstrPDF条件_Work = strpdf条件
                                dicNet.Clear()
                                dicNet.Add("PDF条件_work", gstrPDF条件_Work)
                                dicNet.Add("条件番号", intGyo_Jyoken)
                                dicNet.Add("strJyokenti", strGakusyuvalue)              'strJyokenti=電力ケーブル (dicNET)
                                gstr自動確定ログ &= vbTab & "④自動積上_" & str条件タイトル & "[,]" & "成功"
                                strRet = "完了"
                                Exit Try                                            '次条件へ
                            End If
                        End If
                    End If
                End If
            End If '機種・ｸﾚｰﾝの選択-賃料補正は“完了”までスルーする

            ' A single backhoe-operation entry for this sheet-code prefix is accepted directly
            ' once the condition text is already "完了". This path writes no log marker.
            If strpdf条件 = "完了" AndAlso str条件タイトル.Contains("機種の選択") AndAlso lst.Count = 1 AndAlso
                str単価表コード.StartsWith("B0K31000-R03004-") AndAlso lst(0) IsNot Nothing AndAlso
                lst(0).Disp.Contains("ﾊﾞｯｸﾎｳ運転") Then
                strGakusyuvalue = getLstオリジナル名称(lst(0))
                dicNet.Clear()
                dicNet.Add("PDF条件_work", gstrPDF条件_Work)
                dicNet.Add("条件番号", intGyo_Jyoken)
                dicNet.Add("strJyokenti", strGakusyuvalue)
                strRet = "完了"
                Exit Try
            End If   '②－２ 機種の選択が１件の場合

            If str条件タイトル.Contains("賃料補正の選択") Then
                If strpdf条件.Contains("[タブ]") AndAlso strpdf条件.Contains("賃料補正") Then
                    Dim strKairyou As String
                    strTITLE = Split(strpdf条件, "[改行]")
                    ' Needs at least two condition lines, a labour surcharge flag other than "0",
                    ' and a first line about 賃料補正. The first line must also say non-standard, and
                    ' the second must be a real-number input line.
                    If strTITLE.Length > 1 AndAlso
                        str労務一括割増 <> "0" AndAlso strTITLE(0).Contains("賃料補正") Then

                        If strTITLE(0).Contains("標準以外") OrElse strTITLE(0).Contains("標準外") Then
                            If strTITLE(1).Contains("賃料補正") AndAlso strTITLE(1).Contains("実数入力") Then
                                Dim str歩掛条件 As String = Nothing
                                ' The value left in str歩掛条件 after this call is used as the
                                ' correction factor and must be numeric.
                                _vm_kensaku.get発注書_条件リスト(str条件_発注者, strTITLE(1), str条件タイトル & "(実数入力)", "", gdic設定, str歩掛条件)
                                strKairyou = ""
                                Dim decJyoken As Decimal = 0D
                                If Not String.IsNullOrWhiteSpace(str歩掛条件) AndAlso IsNumeric(str歩掛条件) Then
                                    decJyoken = CDec(str歩掛条件)
                                    For i As Integer = 0 To lst.Count - 1
                                        ' A factor of 1.3 picks the "夜間補正" entry showing 30%. Any
                                        ' other factor above 1 picks the first "#" real-number
                                        ' entry and stores the percentage, e.g. 1.2 → (1.2 − 1) ×
                                        ' 100 = "20.0". A factor of 1 or less selects nothing.
                                        If decJyoken = 1.3 Then
                                            If lst(i).Disp.Contains("夜間補正") AndAlso lst(i).Disp.Contains("30%") Then
                                                strGakusyuvalue = getLstオリジナル名称(lst(i))
                                                Exit For
                                            End If
                                        Else
                                            If lst(i).Disp.StartsWith("#") AndAlso lst(i).Disp.Contains("実数入力") AndAlso decJyoken > 1 Then
                                                str数値入力値 = ((decJyoken - 1) * 100).ToString
                                                strGakusyuvalue = getLstオリジナル名称(lst(i))
                                                Exit For
                                            End If

                                        End If
                                    Next
                                    If Not String.IsNullOrWhiteSpace(strGakusyuvalue) Then
                                        dicNet.Clear()
                                        If strTITLE.Length > 2 Then
                                            strKairyou = String.Join("[改行]", strTITLE, 2, strTITLE.Length - 2)
                                        Else
                                            strKairyou = "完了"
                                        End If
                                        gstrPDF条件_Work = strKairyou
                                        dicNet.Clear()
                                        dicNet.Add("PDF条件_work", gstrPDF条件_Work)
                                        dicNet.Add("条件番号", intGyo_Jyoken)
                                        dicNet.Add("strJyokenti", strGakusyuvalue)              'strJyokenti=電力ケーブル (dicNET)
                                        If Not String.IsNullOrWhiteSpace(str数値入力値) Then
                                            dicNet.Add("実数入力値", str数値入力値)              '実数入力値=20% (dicNET)
                                        End If
                                        gstr自動確定ログ &= vbTab & "④自動積上_" & str条件タイトル & "[,]" & "成功"
                                        strRet = "完了"
                                        Exit Try                                            '次条件へ
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' A single entry starting with "#" or "*#" is a numeric-input entry. When the title
            ' lacks "実数入力" but the entry has it, the title is extended with the unit. The unit
            ' comes from Biko's "単位" parameter, or else is extracted from Disp.
            If lst.Count = 1 AndAlso
                Not String.IsNullOrWhiteSpace(lst(0).Disp) AndAlso
                (lst(0).Disp.StartsWith("#") OrElse lst(0).Disp.StartsWith("*#")) Then
                If Not str条件タイトル.Contains("実数入力") AndAlso
                    lst(0).Disp.Contains("実数入力") Then
                    If skData Is Nothing Then skData = New SkStringData
                    Dim strtani = skData.PrmGet(lst(0).Biko, "単位")
                    If String.IsNullOrWhiteSpace(strtani) Then
                        strtani = _vm_kensaku.MojiSeiri_Itigenka_単位抽出(lst(0).Disp)
                    End If
                    ' Only a half-width J is stripped here, and the space after the number stays.
                    ' For example, "J02 塗布厚" with unit "mm" becomes " 塗布厚(実数入力)(mm)", unless the
                    ' title already contains the unit followed by 当.
                    If str条件タイトル Like "J##*" Then
                        str条件タイトル = str条件タイトル.Substring(3)
                    End If
                    If Not String.IsNullOrWhiteSpace(strtani) AndAlso Not str条件タイトル.Contains($"{strtani}当") Then
                        str条件タイトル &= $"(実数入力)({strtani})"
                    End If
                End If

                自動積上_積上単価表判定_発注図書とマスター電卓入力キーワードの一致判定_横浜市(strpdf条件, str条件タイトル, str数値入力値, lst, strGakusyuvalue, str発注者条件, str条件_発注者)

                ' The marker is logged whatever the matching call decided, and control continues
                ' to the following rules instead of finishing.
                gstr自動確定ログ &= vbTab & "⑤自動積上_積上単価表判定_発注図書とマスター電卓入力キーワードの一致判定_神奈川" & "[,]" & "成功"
            End If


            If gstr自動計上時の条件照合レベル指定フラグ.Trim <> "レベル１" Then
                ' Applies only when the match level is not レベル１, and to a single entry whose
                ' narrowed Disp is "-". Such an entry normally means the item is skipped.
                If lst.Count = 1 AndAlso StrConv(lst(0).Disp, VbStrConv.Narrow) = "-" Then
                    If str条件タイトル.Contains("補正") OrElse str条件タイトル.Contains("有無") Then
                        Dim strPDFJoken() As String = Split("時間的,夜間,小型車,除去", ",")
                        For Each key As String In strPDFJoken
                            ' Only the first condition line is checked. A keyword counts only if
                            ' both that line and the title contain it, and the first such keyword
                            ' ends the loop.
                            If Not String.IsNullOrWhiteSpace(Split(strpdf条件, "[改行]")(0)) _
                            AndAlso Split(strpdf条件, "[改行]")(0).Contains(key) _
                            AndAlso str条件タイトル.Contains(key) Then
                                Dim jokenText = Split(strpdf条件, "[改行]")(0)
                                Dim sJoken As String
                                sJoken = _vm_kensaku.get発注書_条件リスト(str条件_発注者, jokenText, str条件タイトル, "", gdic設定)
                                sJoken = _vm_kensaku.MojiSeiri_Itigenka(sJoken)
                                ' If the order document reports the condition as present ("有"), an
                                ' empty value is recorded instead of "-" and the work text is left
                                ' as it was.
                                If getLstオリジナル名称(lst(0)).Trim = "-" AndAlso sJoken.Contains("有") Then
                                    dicNet.Clear()
                                    dicNet.Add("strJyokenti", "")
                                    strRet = "完了"
                                    Exit Try
                                End If
                                ' Otherwise the first condition line is treated as consumed and
                                ' dropped, e.g. "夜間作業あり[改行]X" → "X", before "-" is recorded below.
                                Dim strWk = ""
                                For j As Integer = 1 To Split(strpdf条件, "[改行]").Count - 1
                                    If Not String.IsNullOrWhiteSpace(strWk) Then
                                        strWk &= "[改行]"
                                    End If
                                    strWk &= Split(strpdf条件, "[改行]")(j)
                                Next
                                strpdf条件 = strWk
                                gstrPDF条件_Work = strpdf条件
                                Exit For
                            End If
                        Next
                    End If
                    dicNet.Clear()
                    dicNet.Add("PDF条件_work", gstrPDF条件_Work)
                    dicNet.Add("条件番号", intGyo_Jyoken)
                    dicNet.Add("strJyokenti", getLstオリジナル名称(lst(0)))              'strJyokenti=- (dicNET)
                    gstr自動確定ログ &= vbTab & "⑥スキップの判定 -" & "[,]" & "成功"
                    strRet = "完了"
                    Exit Try
                End If
            End If


            ' A False result from the sub-check empties lst so nothing is chosen. When the list
            ' shrank from intLstCnt entries to exactly one, e.g. 3 → 1, that entry's original name
            ' becomes the learned value.
            If 自動積上_積上単価表_判定_横浜_sub(str条件_発注者, lst, str条件タイトル, str夜間割増引継, str労務一括割増, strpdf条件, strM900_表題, dicパラメータセンタ設定, DicPdf明細一覧) = False Then
                lst.Clear()
            ElseIf intLstCnt > lst.Count AndAlso lst.Count = 1 Then
                gstr自動確定ログ &= vbTab & "⑦自動積上_積上単価表_判定_神奈川_sub　夜間割増無し" & "[,]" & "成功"
                strGakusyuvalue = getLstオリジナル名称(lst(0))
            End If

            ' The single-entry match is also skipped at level レベル１, like the "-" rule above.
            If gstr自動計上時の条件照合レベル指定フラグ.Trim <> "レベル１" Then
                自動積上_積上単価表_判定_マスタリスト1件(strpdf条件, lst, str条件_発注者, str条件タイトル, strGakusyuvalue)
            End If

            ' For a spec title whose first entry mentions "排", the first entry starting with "*"
            ' is recorded and the item is finished.
            If str条件タイトル.IndexOf("規格") > -1 AndAlso lst.Count > 0 Then
                If lst(0).Disp.IndexOf("排") > -1 Then
                    For Each listItem In lst
                        If listItem.Disp.StartsWith("*") Then
                            dicNet.Clear()
                            dicNet.Add("PDF条件_work", gstrPDF条件_Work)
                            dicNet.Add("条件番号", intGyo_Jyoken)
                            ' The value recorded is the entry that carries the "*".
                            dicNet.Add("strJyokenti", getLstオリジナル名称(listItem))              'strJyokenti=ﾄﾗｯｸ搭載 (dicNET)
                            gstr自動確定ログ &= vbTab & "⑧機械の排ガス基準選択の時の*に関する判定 -" & "[,]" & "成功"
                            strRet = "完了"
                            Exit Try                                            '完了（次の歩掛項目へ）
                        End If
                    Next
                End If
            End If        '規格に「排」がある場合

            ' Reached only when no rule settled the item.
            strRet = "継続"
        Catch ex As Exception
            ' The message goes to both the event log and the file log as a warning, and the empty
            ' return value marks the failure.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            strRet = ""
        End Try
        Return strRet
    End Function
    ''' <summary>
    ''' Returns True only when the registered-price matcher produced a non-empty result. That result
    ''' is stored under "result"; otherwise an error text from _strErrorToroku may be stored under
    ''' "faile".
    ''' </summary>
    Private Function 自動積上_積上単価表_登録単価_判定(ByRef dicNet As Dictionary(Of String, Object)) As Boolean
        Dim strReturn As String
        Dim bolRet As Boolean = False
        Dim strM9 As String = Nothing
        Dim strHacyusyo As String = Nothing
        Dim strTanka_code As String = ""
        Dim strM900_hyoudai As String = ""
        Dim strTanka_name As String = ""
        Dim strJyoken_hacyu As String = ""

        Try
            For Each p As KeyValuePair(Of String, Object) In dicNet
                ' Keys are trimmed before matching, so padded keys still map to the right field.
                Select Case p.Key.Trim
                    Case "単価表明細"
                        strM9 = p.Value
                    Case "登録単価"
                        strHacyusyo = p.Value

                        ' Converts bracket tags into key=value pairs, with "|" separating rows.
                        ' For example, "[名称]A[規格]B|[名称]C" becomes "行=;名称=A;規格=B;[改行]行=;名称=C". Text
                        ' without "[名称]" is passed on unchanged.
                        If Not String.IsNullOrWhiteSpace(strHacyusyo) AndAlso strHacyusyo.Contains("[名称]") Then
                            strHacyusyo = strHacyusyo.Trim
                            strHacyusyo = strHacyusyo.Replace("[名称]", ";名称=")
                            strHacyusyo = strHacyusyo.Replace("[規格]", ";規格=")
                            strHacyusyo = strHacyusyo.Replace("[コード]", ";コード=")
                            strHacyusyo = strHacyusyo.Replace("[単位]", ";単位=")
                            strHacyusyo = strHacyusyo.Replace("[単価]", ";単価=")
                            strHacyusyo = strHacyusyo.Replace("[備考]", ";備考=")
                            strHacyusyo = strHacyusyo.Replace("|", ";[改行]行=")
                            strHacyusyo = "行=" & strHacyusyo
                        End If
                    Case "条件_発注者"
                        strJyoken_hacyu = p.Value
                    Case "単価表コード"
                        strTanka_code = p.Value
                    Case "単価表名"
                        strTanka_name = p.Value
                    Case "歩掛年月"
                        Dim strHokake_nen As String = p.Value
                    Case "パラメータセンタ設定_優先順"
                        Dim _優先順 As String = p.Value
                    Case "M900_表題"
                        strM900_hyoudai = p.Value
                End Select
            Next

            ' Both the sheet detail and the registered-price text are required; without them
            ' nothing is stored in the globals.
            If String.IsNullOrWhiteSpace(strM9) Then Return False
            If String.IsNullOrWhiteSpace(strHacyusyo) Then Return False

            '登録した条件を保持
            gstr条件_発注者 = strJyoken_hacyu
            ' These globals are set before matching, so they hold the new values even when
            ' matching fails.
            gstr単価表名 = strTanka_name
            gstrM900_表題 = strM900_hyoudai
            gstr単価表コード = strTanka_code

            strReturn = 自動積上_積上単価表_判定_登録単価(strM9.Trim, strHacyusyo.Trim)
            If String.IsNullOrEmpty(strReturn) Then
                bolRet = False
                ' A failure adds "faile" only when an error message exists, and an existing key is
                ' overwritten rather than added again.
                If Not String.IsNullOrWhiteSpace(_strErrorToroku) Then
                    If dicNet.ContainsKey("faile") Then
                        dicNet("faile") = "登録単価引当失敗：" & _strErrorToroku
                    Else
                        dicNet.Add("faile", "登録単価引当失敗：" & _strErrorToroku)
                    End If
                End If
            Else
                ' An existing "result" key is overwritten so repeated calls on the same dictionary
                ' do not throw on duplicate keys.
                If dicNet.ContainsKey("result") Then
                    dicNet("result") = strReturn
                Else
                    dicNet.Add("result", strReturn)
                End If
                bolRet = True
            End If

        Catch ex As Exception
            ' Exceptions are written only to the file log, when one exists, and the method then
            ' returns False.
            If myFilelog IsNot Nothing Then myFilelog.Append(ex.Message, EventLogEntryType.Warning)
        End Try

        Return bolRet
    End Function

End Class
