' Decides, for the condition row at intGyo_Jyoken, whether the unit-price selection list should be
' shown. It returns "使用する" to show it, "使用しない" (or "しない" in one branch) to skip it, the caller's
' str一覧確認 in the 公土研 case, or "" when an exception is caught and logged. Checks run in a fixed
' order and the first one that decides returns: variant codes in gdict424, single 継 items, bitumen
' rows, Tokyo fixed-value mappings read from gstrPDF条件_表示, then the auto-display setting in dic設定.
' Several branches rewrite shared state before returning: lst's contents, 選択条件 and 備考 on the
' current row, gstr失敗理由, and gstrPDF条件_Work. intGyo is assigned only near the end, so early
' returns leave the caller's value unchanged.
Option Strict Off
Imports System.Text
Imports SkClasses
Imports SkClasses.Common

Partial Public Class H2_ViewModelClass

#Region "PDF明細一覧"
    ''' <summary>
    ''' lst is the candidate list for the current row and may be cleared and refilled in place, so
    ''' the caller sees the narrowed list. dic設定 must contain 単価一覧自動表示機能使用フラグ, because it is indexed
    ''' directly; a missing key throws and ends in the Catch, returning "".
    ''' </summary>
    Public Function DispItiran_Hantei(str一覧確認 As String, lst As List(Of ListClass), lstJyokenMeisai As List(Of Jyoken_Meisai), lstTankahyoMeisai As List(Of Tankahyou_Meisai), intGyo_Jyoken As Integer, ByRef intGyo As Integer, ByRef strSPkijyun_DCode As String, dic設定 As Dictionary(Of String, Object)) As String
        Dim sb As New StringBuilder
        sb.Clear()
        Try
            ' sc supplies the parameter parsing (PrmGet), replacement and character-class helpers
            ' used throughout.
            Dim sc As New SkStringMath.SkStringData

            ' Every unit-price row is compared with every gdict424 entry, so the cost grows with
            ' the product of the two sizes. The first match skips the list.
            For Each rw In lstTankahyoMeisai
                '亜種の場合、「使用しない」フラグを立てる
                For Each rw2 In gdict424
                    ' The Length > 4 guard protects the two-character Substring. A match needs the
                    ' row's spKubun to equal the title's first two characters, and A001 to equal
                    ' the entry's A011 code after コード_先頭3バイト削除.
                    If lstJyokenMeisai(intGyo_Jyoken).タイトル.Length > 4 AndAlso sc.PrmGet(rw.M900, "spKubun") = lstJyokenMeisai(intGyo_Jyoken).タイトル.Substring(0, 2) AndAlso rw.A001 = コード_先頭3バイト削除(sc.PrmGet(rw2.Value, "A011", vbTab)) Then
                        Return "使用しない"
                    End If
                Next
            Next

            '「継」で始まる項目に選択肢がない場合、「使用しない」フラグを立てる
            If lst.Count = 1 AndAlso lst(0).Disp.Length > 1 AndAlso lst(0).Disp.Substring(0, 1) = "継" Then
                ' This mutates the caller's item: the leading 継 is swapped for a full-width space
                ' before the skip is reported.
                lst(0).Disp = "　" & lst(0).Disp.Substring(1)
                Return "使用しない"
            End If

            '神奈川県独自処理
            For Each rw In lstJyokenMeisai
                '瀝青材料種類の場合

                '瀝青材料種類では、タイトル(SP項目名)が瀝青材料単価のときは一覧は表示せず、アスファルト乳剤に固定する
                If rw.タイトル.Contains("瀝青材料種類") Then
                    'もし、SKの選択条件が瀝青材料の時
                    If Split(rw.選択条件, "[,]")(0).Contains("各種") OrElse Split(rw.選択条件, "[,]")(0).Contains("階層表示") OrElse
                       Split(rw.選択条件, "[,]")(0).Contains("全登録単価表示") OrElse Split(rw.選択条件, "[,]")(0).Contains("全見積単価表示") OrElse
                       Split(rw.選択条件, "[,]")(0).Contains("コード") Then
                        '「瀝青材料単価」の場合（瀝青材料単価[乳剤],✔[コード196]アスファルト乳剤　ＰＫ－２R［廻収材　併用不可］）
                        '(もしくは、瀝青材料単価[中間流動層混合物],✔[コード213]第３種加熱アスファルト安定処理混合物)
                        If StrConv(lstJyokenMeisai(intGyo_Jyoken).タイトル, VbStrConv.Wide).Contains(StrConv("ｱｽﾌｧﾙﾄ乳剤", VbStrConv.Wide)) Then
                            '選択条件項目一覧を表示しない
                            Return "使用しない"
                        End If
                    End If
                End If
            Next

            ' dic is only the receiver for ValueGet lookups. These are used for keys that may be
            ' absent, with "" passed as the third argument.
            Dim dic As New Dictionary

            '東京都立地物だったとき
            Dim blnDoboku_Hantei As Boolean
            Dim decDoboku_Val As Decimal
            Dim strDoboku_Tani As String
            Dim strDoboku_HanteiFlg As String

            ' The Tokyo handling runs only when 東京都_条件対応表 holds a non-empty Dictionary(Of String,
            ' Object).
            If TypeOf dic.ValueGet(dic設定, "東京都_条件対応表", "") Is Dictionary(Of String, Object) AndAlso 0 < dic設定("東京都_条件対応表").count Then
                blnDoboku_Hantei = False
                decDoboku_Val = -1
                strDoboku_Tani = ""
                strDoboku_HanteiFlg = ""
                ' Each pair is "screen item name:unit-price item name". A leading @ on the item
                ' name means the screen item must equal the rest exactly; without it, containment
                ' is enough. For example, "As材料" matches any item containing ＡＳ材料, while "@材料"
                ' matches only an item that is exactly 材料.
                For Each s条件_下段_項目対応 In Split("平ブロック規格:平ブロック単価,プレキャスト擁壁高さ:プレキャスト擁壁単価,砕石材料単価:材料単価を直接入力,ブロック規格:材料単価を直接入力,路盤材料単価:材料単価を直接入力,As材料:アスファルト混合物の材料単価,@材料:As材料単価,@材料:アスファルト混合物の材料単価,瀝青材料種類:瀝青材料単価", ",")
                    Dim str立地物名 = StrConv(StrConv(Split(s条件_下段_項目対応, ":")(0), VbStrConv.Wide), VbStrConv.Uppercase)
                    ' Wide conversion turns @ into ＠, so it is turned back here; the @ tests below
                    ' compare against the half-width character.
                    str立地物名 = sc.skReplace(str立地物名, "＠", "@")  'change 2024/02/26
                    Dim str単価表名 = StrConv(StrConv(Split(s条件_下段_項目対応, ":")(1), VbStrConv.Wide), VbStrConv.Uppercase)

                    ' Both the found flag and the value are reset for each pair, so a number found
                    ' for one pair cannot leak into the next.
                    blnDoboku_Hantei = False
                    decDoboku_Val = -1
                    Dim flg = False
                    ' Each display line is split on the full-width ＝ into item and value. An item
                    ' with a full-width colon keeps only the part after it, and is then widened
                    ' and uppercased to compare with the normalized name.
                    For Each s条件_画面入力 In Split(gstrPDF条件_表示, vbCrLf)
                        If Not String.IsNullOrWhiteSpace(s条件_画面入力) Then
                            Dim s発注者項目 = Split(s条件_画面入力, "＝")(0)
                            Dim s値_Work = ""
                            If 2 = Linq.Enumerable.Count(Split(s条件_画面入力, "＝")) Then
                                s値_Work = Split(s条件_画面入力, "＝")(1)
                            End If
                            If 2 = Linq.Enumerable.Count(Split(s発注者項目, "：")) Then
                                s発注者項目 = Split(s発注者項目, "：")(1).Trim
                            End If
                            s発注者項目 = StrConv(StrConv(s発注者項目, VbStrConv.Wide), VbStrConv.Uppercase)
                            If (str立地物名.Substring(0, 1) <> "@" AndAlso s発注者項目.Contains(str立地物名)) OrElse (str立地物名.Substring(0, 1) = "@" AndAlso s発注者項目 = str立地物名.Substring(1)) Then
                                blnDoboku_Hantei = True
                                ' flg records that the matching item's value says 各種, 無 or なし.
                                ' Later this lets a zero value still select a row instead of
                                ' marking it 対象外.
                                If s値_Work.Contains("各種") OrElse s値_Work.Contains("無") OrElse s値_Work.Contains("なし") Then
                                    flg = True
                                End If
                            End If
                            ' blnDoboku_Hantei stays True for the rest of this scan, so the
                            ' numeric line may be the matched line itself or any later line. For
                            ' example, a narrowed line "B:…単価=1200:…" gives 1200 as the value and
                            ' "B" as the flag character.
                            If blnDoboku_Hantei Then
                                If s条件_画面入力.Contains(str単価表名) AndAlso 2 = Linq.Enumerable.Count(Split(StrConv(s条件_画面入力, VbStrConv.Narrow), "=")) AndAlso
                                   IsNumeric(Split(Split(StrConv(s条件_画面入力, VbStrConv.Narrow), "=")(1), ":")(0)) Then
                                    decDoboku_Val = Split(Split(StrConv(s条件_画面入力, VbStrConv.Narrow), "=")(1), ":")(0)
                                    strDoboku_HanteiFlg = StrConv(s条件_画面入力, VbStrConv.Narrow).Substring(0, 1)
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                    ' -1 means no numeric value was found for this pair, and the pair is skipped.
                    If decDoboku_Val <> -1 Then
                        '東京都の「発注工種による再検索をしない」用の背水の対応
                        Dim 選択条件Doboku As New Jyoken_Meisai
                        '立地物条件がある場合のみ
                        For Each rw In lstJyokenMeisai
                            ' Rows are checked in list order. A matching title whose 選択条件 says
                            ' 無/なし stops the search with 対象外 and no picked row.
                            If Not String.IsNullOrWhiteSpace(rw.タイトル) Then
                                '発注者条件の項目から値を取得
                                If (str立地物名.Substring(0, 1) <> "@" AndAlso rw.タイトル.Contains(str立地物名)) OrElse (str立地物名.Substring(0, 1) = "@" AndAlso rw.タイトル = str立地物名.Substring(1)) Then
                                    '原則、対象外としておく
                                    If rw.選択条件.Contains("無") OrElse rw.選択条件.Contains("なし") Then
                                        選択条件Doboku.選択条件 = "対象外"
                                        Exit For
                                    End If
                                End If

                                ' The mapped title is used when it starts with a letter and is
                                ' longer than two characters. In that case its first two
                                ' characters are dropped and the rest is normalized the same way
                                ' as the item name.
                                Dim str条件対応表_タイトル As String = get_東京都条件対応_タイトル(rw.タイトル, rw.行, lstJyokenMeisai)
                                If str条件対応表_タイトル.Length > 2 AndAlso sc.Isアルファベット(str条件対応表_タイトル.Substring(0, 1)) Then
                                    str条件対応表_タイトル = StrConv(StrConv(str条件対応表_タイトル.Substring(2), VbStrConv.Wide), VbStrConv.Uppercase)
                                End If

                                If (str立地物名.Substring(0, 1) <> "@" AndAlso str条件対応表_タイトル.Contains(str立地物名)) OrElse (str立地物名.Substring(0, 1) = "@" AndAlso str条件対応表_タイトル = str立地物名.Substring(1)) Then
                                    ' A value of 0 with no 各種/無/なし marker only records 対象外 and
                                    ' keeps searching. Any other value takes this row as the
                                    ' source of the code.
                                    If decDoboku_Val = 0 AndAlso Not flg Then
                                        選択条件Doboku.選択条件 = "対象外"
                                    Else
                                        選択条件Doboku = rw
                                        Exit For
                                    End If
                                End If
                            End If
                        Next

                        ' No row was picked because 選択条件Doboku still has no タイトル.
                        If IsNothing(選択条件Doboku.タイトル) Then
                            ' Only the zero-value 対象外 case consumes the input; other unmatched
                            ' cases just move on to the next pair.
                            If decDoboku_Val = 0 AndAlso 選択条件Doboku.選択条件 = "対象外" Then
                                Dim pdf_Work_Jyouken As String = ""
                                ' The removal keeps every "[改行]" segment that does not start with
                                ' the flag character, and rejoins them. For example, with flag
                                ' "B", "A…[改行]B…[改行]C…" becomes "A…[改行]C…". If nothing is left,
                                ' the text becomes "完了".
                                For Each str条件_Work In Split(gstrPDF条件_Work, "[改行]")
                                    If (str条件_Work.Length <= 0 OrElse str条件_Work.Substring(0, 1) <> strDoboku_HanteiFlg) Then
                                        If Not String.IsNullOrWhiteSpace(pdf_Work_Jyouken) Then
                                            pdf_Work_Jyouken &= "[改行]"
                                        End If
                                        pdf_Work_Jyouken &= str条件_Work
                                    End If
                                Next
                                If String.IsNullOrWhiteSpace(pdf_Work_Jyouken) Then
                                    gstrPDF条件_Work = "完了"
                                Else
                                    gstrPDF条件_Work = pdf_Work_Jyouken
                                End If
                                decDoboku_Val = -1
                            End If
                        Else
                            For Each rw2 In lstTankahyoMeisai
                                ' The second "[,]" field of the picked row's 選択条件 is taken as the
                                ' code to match against A001.
                                If Split(選択条件Doboku.選択条件, "[,]")(1) = rw2.A001 Then
                                    strDoboku_Tani = sc.PrmGet(rw2.M900, "spKubun")
                                    ' The value is applied only when that unit-price row's spKubun
                                    ' equals the first two characters of the current title.
                                    If 2 < lstJyokenMeisai(intGyo_Jyoken).タイトル.Length AndAlso strDoboku_Tani = lstJyokenMeisai(intGyo_Jyoken).タイトル.Substring(0, 2) Then
                                        '材料単価の単位と材料単価結果XXXの単位が等しい ⇒ 材料単価結果XXXに値を格納して終了

                                        Dim lst選択Doboku As New ListClass
                                        ' The first entry containing 直接単価入力 is kept. If none
                                        ' exists, lst ends up holding a single new, empty
                                        ' ListClass.
                                        For Each rw3 In lst
                                            If rw3.Disp.Contains("直接単価入力") Then
                                                lst選択Doboku = rw3
                                                Exit For
                                            End If
                                        Next
                                        lst.Clear()
                                        lst.Add(lst選択Doboku)
                                        '備考に選択条件用の項目を入れる
                                        lstJyokenMeisai(intGyo_Jyoken).備考 = "直接単価入力=" & decDoboku_Val.ToString
                                        lstJyokenMeisai(intGyo_Jyoken).選択条件 = lst選択Doboku.Disp
                                        Dim pdf_Work_Jyouken As String = ""
                                        For Each str条件_Work In Split(gstrPDF条件_Work, "[改行]")
                                            If (str条件_Work.Length <= 0 OrElse str条件_Work.Substring(0, 1) <> strDoboku_HanteiFlg) Then
                                                If Not String.IsNullOrWhiteSpace(pdf_Work_Jyouken) Then
                                                    pdf_Work_Jyouken &= "[改行]"
                                                End If
                                                pdf_Work_Jyouken &= str条件_Work
                                            End If
                                        Next
                                        gstrPDF条件_Work = pdf_Work_Jyouken
                                        If String.IsNullOrWhiteSpace(gstrPDF条件_Work) Then
                                            gstrPDF条件_Work = "完了"
                                        End If
                                        '選択条件項目一覧を表示せずに単価検索行へ移動する
                                        Return "使用しない"
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next

                ' A second, fixed table maps list titles to unit-price item names. It only applies
                ' when the current title contains the list name.
                decDoboku_Val = -1
                For Each s立地物名_単価表名 In Split("固化剤の一覧:固化材単価,ﾌﾞﾛｯｸの一覧:材料単価を直接入力,側溝の一覧:側溝単価を直接入力", ",")
                    Dim bln各種_無_なし_検出 As Boolean = False
                    Dim str立地物名 = Split(s立地物名_単価表名, ":")(0)
                    Dim str単価表名 = Split(s立地物名_単価表名, ":")(1)
                    '単価一覧画面のタイトル名に、東京都条件対応対象単価表名があれば、
                    If lstJyokenMeisai(intGyo_Jyoken).タイトル.Contains(str立地物名) Then
                        ' This loop finds the numeric value on a line naming the unit-price item,
                        ' using the same "=" and ":" parsing as the first table.
                        For Each s条件_画面入力 In Split(gstrPDF条件_表示, vbCrLf)
                            If Not String.IsNullOrWhiteSpace(s条件_画面入力) AndAlso s条件_画面入力.Contains(str単価表名) AndAlso
                            2 = Linq.Enumerable.Count(Split(StrConv(s条件_画面入力, VbStrConv.Narrow), "=")) AndAlso
                            IsNumeric(Split(Split(StrConv(s条件_画面入力, VbStrConv.Narrow), "=")(1), ":")(0)) Then
                                '条件に入力されてる値を取得
                                decDoboku_Val = Split(Split(StrConv(s条件_画面入力, VbStrConv.Narrow), "=")(1), ":")(0)
                                strDoboku_HanteiFlg = StrConv(s条件_画面入力, VbStrConv.Narrow).Substring(0, 1)
                                Exit For
                            End If
                        Next
                    End If

                    ' This scan only sets the 各種/無/なし marker. None of the three names starts with
                    ' @, so matching is always by containment after wide and uppercase conversion.
                    For Each s条件_画面入力 In Split(gstrPDF条件_表示, vbCrLf)
                        Dim s発注者項目 = Split(s条件_画面入力, "＝")(0)
                        Dim s値_Work = ""
                        If 2 = Linq.Enumerable.Count(Split(s条件_画面入力, "＝")) Then
                            s値_Work = Split(s条件_画面入力, "＝")(1)
                        End If
                        If 2 = Linq.Enumerable.Count(Split(s発注者項目, "：")) Then
                            s発注者項目 = Split(s発注者項目, "：")(1).Trim
                        End If
                        s発注者項目 = StrConv(StrConv(s発注者項目, VbStrConv.Wide), VbStrConv.Uppercase)
                        If (str立地物名.Substring(0, 1) <> "@" AndAlso s発注者項目.Contains(StrConv(StrConv(str立地物名, VbStrConv.Wide), VbStrConv.Uppercase))) OrElse (str立地物名.Substring(0, 1) = "@" AndAlso s発注者項目 = str立地物名.Substring(1)) Then
                            blnDoboku_Hantei = True
                            If s値_Work.Contains("各種") OrElse s値_Work.Contains("無") OrElse s値_Work.Contains("なし") Then
                                bln各種_無_なし_検出 = True
                            End If
                        End If

                    Next

                    If decDoboku_Val <> -1 Then
                        ' A zero value with no marker leaves this table loop and falls through to
                        ' the general rules below.
                        If bln各種_無_なし_検出 = False AndAlso decDoboku_Val = 0 Then
                            Exit For
                        Else
                            Dim lst選択Doboku As New ListClass
                            For Each rw3 In lst
                                If rw3.Disp.Contains("直接単価入力") Then
                                    lst選択Doboku = rw3
                                    Exit For
                                End If
                            Next
                            lst.Clear()
                            lst.Add(lst選択Doboku)
                            '備考に選択条件用の項目を入れる
                            lstJyokenMeisai(intGyo_Jyoken).備考 = "直接単価入力=" & decDoboku_Val.ToString
                            lstJyokenMeisai(intGyo_Jyoken).選択条件 = lst選択Doboku.Disp
                            Dim pdf_Work_Jyouken As String = ""
                            For Each str条件_Work In Split(gstrPDF条件_Work, "[改行]")
                                If (str条件_Work.Length <= 0 OrElse str条件_Work.Substring(0, 1) <> strDoboku_HanteiFlg) Then
                                    If Not String.IsNullOrWhiteSpace(pdf_Work_Jyouken) Then
                                        pdf_Work_Jyouken &= "[改行]"
                                    End If
                                    pdf_Work_Jyouken &= str条件_Work
                                End If
                            Next
                            gstrPDF条件_Work = pdf_Work_Jyouken
                            If String.IsNullOrWhiteSpace(gstrPDF条件_Work) Then
                                gstrPDF条件_Work = "完了"
                            End If
                            '選択条件項目一覧を表示せずに単価検索行へ移動する
                            Return "しない"
                        End If
                    End If
                Next
            End If
            'ブロック規格・側溝種類・その他規格・各種単価
            If lstJyokenMeisai(intGyo_Jyoken).タイトル.Contains("の一覧") AndAlso Not lstJyokenMeisai(intGyo_Jyoken).タイトル.StartsWith("K") Then
                ' For "の一覧" titles that do not start with K, any occurrence of その他規格 or 各種 in
                ' gstrPDF条件 forces the list open.
                For Each s In Split("その他規格,各種", ",")
                    If Not String.IsNullOrWhiteSpace(s) AndAlso gstrPDF条件.Contains(s) Then
                        Return "使用する"
                    End If
                Next
            End If

            '自動表示設定が一覧を自動で開く場合
            If dic設定("単価一覧自動表示機能使用フラグ") = "無条件で開く" Then
                ' When this setting applies, the list always opens, before any of the narrowing
                ' rules below.
                Return "使用する"
            End If

            '1.登録単価は開かない
            If lst IsNot Nothing AndAlso 0 < lst.Count AndAlso
               ((Not lst(0).Disp.Contains("★") AndAlso Not lst(0).Disp.Contains("●")) OrElse
                (lst(0).Disp.Contains("見積単価") AndAlso Not lst(0).Disp.Contains("全見積単価表示"))) Then

                ' This is reached when the first entry carries neither ★ nor ●, or is a 見積単価 entry
                ' other than 全見積単価表示. gstr失敗理由 collects "title:単価登録の必要あり" entries joined by "[:]".
                If Not String.IsNullOrWhiteSpace(CStr(gstr失敗理由)) Then
                    gstr失敗理由 &= "[:]"
                End If
                gstr失敗理由 &= lstJyokenMeisai(intGyo_Jyoken).タイトル & ":" & "単価登録の必要あり"
                Return "使用する"
            End If

            '2.見積単価は値別単価を開く

            '3.1県単価及び損料は開かない
            '  1県単価の条件と等しい登録単価のみ開く
            '  ★の項目を開く前に登録で検索する
            If dic設定("単価一覧自動表示機能使用フラグ") = "１県単価及び損料は開かない" OrElse dic設定("単価一覧自動表示機能使用フラグ") = "使用する" Then
                '1県単価が出ていたら（次が登録だったら）
                If lst.Count > 1 AndAlso lst(0).Disp.Contains("★") AndAlso Not lst(1).Disp.Contains("★") Then
                    ' A ★ first entry followed by a non-★ entry is taken as the single 1県単価 choice
                    ' and recorded as the row's 選択条件.
                    lstJyokenMeisai(intGyo_Jyoken).選択条件 = lst(0).Disp
                    Return "使用しない"
                ElseIf lst.Count = 1 AndAlso lst(0).Disp.Contains("★") Then
                    lstJyokenMeisai(intGyo_Jyoken).選択条件 = lst(0).Disp
                    Return "使用しない"
                Else

                    ' Otherwise, each ★ entry's text before "[" has ★ and / removed and is
                    ' normalized. It is then compared with the normalized value that get発注書_条件リスト
                    ' derives from each gstrPDF条件_Work segment.
                    Dim lst2 As New List(Of ListClass)
                    For Each rw In lst
                        If Not String.IsNullOrWhiteSpace(rw.Disp) AndAlso rw.Disp.Trim.StartsWith("★") Then

                            Dim vm3 = New H2Classes.ViewModel.ViewModel_Kensaku

                            'PDFに書き込む値
                            Dim str条件_発注者 As String
                            str条件_発注者 = sc.skReplace(sc.skReplace(Split(rw.Disp, "[")(0), "★", ""), "/", "")
                            str条件_発注者 = vm3.GetHacyuJyokenValue_MojiSeiri(sc.skReplace(str条件_発注者, "/", ""))

                            Dim arrPDF_Value = Split(gstrPDF条件_Work, "[改行]")
                            For Each str検索用_PDF入力値 In arrPDF_Value
                                'PDFに入力される条件と同じ値があれば
                                Dim str検索用 = vm3.get発注書_条件リスト(H2_SP_Yobidashi.gstr条件_発注者, str検索用_PDF入力値, lstJyokenMeisai(intGyo_Jyoken).タイトル, "", H2_SP_Yobidashi.gdic設定, "")
                                str検索用 = vm3.GetHacyuJyokenValue_MojiSeiri(str検索用)
                                If str条件_発注者 = str検索用 Then
                                    lst2.Add(rw)
                                End If
                            Next
                        End If
                    Next

                    ' Exactly one match replaces lst. Unlike the branches above, this one does not
                    ' set 選択条件.
                    If lst2.Count = 1 Then
                        lst.Clear()
                        lst.AddRange(lst2)
                        Return "使用しない"
                    End If
                End If
            End If

            '4.登録単価及び損料は開かない
            If dic設定("単価一覧自動表示機能使用フラグ") = "１登録単価及び損料は開かない" OrElse dic設定("単価一覧自動表示機能使用フラグ") = "使用する" Then
                ' With the setting "使用する", every path of this block returns, so the rules below
                ' run only for other setting values.
                If lst.Count > 1 AndAlso lst(0).Disp.Contains("●") AndAlso Not lst(1).Disp.Contains("●") Then
                    lstJyokenMeisai(intGyo_Jyoken).選択条件 = lst(0).Disp
                    Return "使用しない"
                ElseIf lst.Count > 1 AndAlso lst(0).Disp.Contains("★") AndAlso Not lst(1).Disp.Contains("★") AndAlso lst(0).Disp.Contains("損料") Then
                    'spKubun毎に損料項目があっても、１●が無いときは、'SP項目と同じspKubun項目の１★のような
                    lstJyokenMeisai(intGyo_Jyoken).選択条件 = lst(0).Disp
                    ' A leading ★ entry counts as a choice here only when it is a 損料 entry
                    ' followed by a non-★ entry.
                    Return "使用しない"
                ElseIf lst.Count = 1 AndAlso lst(0).Disp.Contains("●") Then
                    lstJyokenMeisai(intGyo_Jyoken).選択条件 = lst(0).Disp
                    Return "使用しない"
                Else
                    Return "使用する"
                End If
            End If

            '自動積み上げ設定
            If dic.ValueGet(dic設定, "自動積み上げ", "") = "する" Then
                Dim lst_Work As New List(Of ListClass)
                lst_Work = lst.ToList()
                ' The copy keeps lst unchanged unless PDF明細一覧_神奈川県 narrows it to exactly one
                ' entry.
                lst_Work = PDF明細一覧_神奈川県(lst_Work, dic設定)
                If lst_Work.Count = 1 Then
                    lst.Clear()
                    lst.AddRange(lst_Work)
                    Return "使用しない"
                End If
            End If

            '5.損料は開かない
            If dic設定("単価一覧自動表示機能使用フラグ") = "損料は開かない" Then
                ' The ★ shortcut applies only to titles like "Kx_…", whose first "_" segment has
                ' two characters and starts with K. Other titles open the list.
                If Linq.Enumerable.Count(Split(lstJyokenMeisai(intGyo_Jyoken).タイトル, "_")) > 1 AndAlso
                                        Split(lstJyokenMeisai(intGyo_Jyoken).タイトル, "_")(0).Length = 2 AndAlso
                                        lstJyokenMeisai(intGyo_Jyoken).タイトル.StartsWith("K") Then
                    ' A qualifying title whose candidates do not start with a lone ★ falls through
                    ' to the spKubun lookup below.
                    If lstJyokenMeisai(intGyo_Jyoken).タイトル.StartsWith("K") AndAlso 1 < lst.Count AndAlso
                           (lst(0).Disp.Contains("★") And Not lst(1).Disp.Contains("★")) Then

                        lstJyokenMeisai(intGyo_Jyoken).選択条件 = lst(0).Disp
                        Return "使用しない"
                    End If
                Else
                    Return "使用する"
                End If
            End If

            ' The text before the first "_" of the title is the spKubun key for the unit-price
            ' lookup.
            Dim str単価共通仮設_L = Split(lstJyokenMeisai(intGyo_Jyoken).タイトル, "_")(0)
            Dim str選択条件 As String = ""

            ' The lookup's row index goes to the caller through intGyo. str選択条件 and
            ' strSPkijyun_DCode are passed along so the check below can use str選択条件 as it stands
            ' after the call.
            intGyo = getTankahyoMeisai_SPKubun(lstTankahyoMeisai, str単価共通仮設_L, str選択条件, strSPkijyun_DCode, "")
            If intGyo = -1 Then
                ' A -1 result shows a message box, but processing continues to the final decision.
                System.Windows.MessageBox.Show("spKubunによるlstTankameisa行の検索に失敗しました⇒" & intGyo)
            End If

            ' The list opens when the setting is 置換対象が単価表の時表示する and str選択条件 begins with B.
            ' Otherwise the 公土研 flag decides.
            If Not lst Is Nothing AndAlso 0 < lst.Count AndAlso
                        dic設定("単価一覧自動表示機能使用フラグ") = "置換対象が単価表の時表示する" AndAlso
                        0 < str選択条件.Length AndAlso str選択条件.Substring(0, 1) = "B" Then
                Return "使用する"

            ElseIf gblnEH公土研 Then

                '公土研の場合、引数で単価一覧の参照を可否をチェックし返す
                Return str一覧確認

            Else
                ' Every other combination opens the list.
                Return "使用する"
            End If
        Catch ex As Exception
            ' Any exception is written to both the event log and the file log as a warning.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' Callers get "" on failure, which matches none of the normal results.
            Return ""
        Finally
            sb.Clear()
        End Try
    End Function

#End Region

End Class
