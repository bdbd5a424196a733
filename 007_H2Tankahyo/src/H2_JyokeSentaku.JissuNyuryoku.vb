' Handles the condition rows of the H2_JyokeSentaku window that take a real number. When such a
' combo box is chosen, 実数入力 parses the row title for the item name, standard quantity and unit,
' and looks up the base unit price through H2_ViewModelClass. It then builds a settings string for
' CalculatorWindow and writes the confirmed number back into the row's 選択条件 and 備考. The value is
' stored in the text form "prefix:value(実数入力_…)", so reopening a row starts from the number
' entered last time. ComboBoxList rebuilds a row's option list after narrowing _lstJyoken, and
' Jyoken_Saisyugyo counts the leading filled rows. Every method works on the window's shared
' fields (_lstJyokenMeisai, _lstJyoken, _dic設定), so a row index must be valid for
' _lstJyokenMeisai.
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF.Calculator
Imports SkClasses.WPF.Design
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class H2_JyokeSentaku
    Inherits System.Windows.Window

    'コード,名称
    ''' <summary>
    ''' 呼び出し元から渡される発注者
    ''' </summary>
    ''' <remarks></remarks>


#Region "コンボボックスの選択メソッド"
    ''' <summary>
    ''' 実数入力するコンボボックスが選択されたら呼ばれます
    ''' </summary>
    ''' <param name="intgyo"></param>
    ''' <param name="intGyo_Jyoken_Hosei"></param>
    ''' <param name="rec"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 実数入力(intgyo As Integer, intGyo_Jyoken_Hosei As Integer, rec As ListClass) As Boolean
        ' Any failure below lands in the Catch and makes the method return False with no further
        ' change to the row. This includes an item name missing from strKijyunCode, a Split with
        ' too few parts, or a non-numeric CDec.
        Try
            Dim tmode As H2_ViewModelClass = New H2_ViewModelClass()

            ' Close the list first, because this row may go on to open a modal calculator dialog.
            _combobox_Current.IsDropDownOpen = False


            Dim strKijyunCode = New Dictionary(Of String, String)
            ' KijyunCode fills strKijyunCode, mapping each item name to its base unit code, which
            ' is looked up by str積算項目名 further down.
            tmode.KijyunCode(_dic設定, strKijyunCode, _lstJyoken, _lstJyokenMeisai, _lstKisoTanka)

            ' Heading for the calculator: the title up to "(実数", e.g. "製品長補正(実数入力_X_10_m)" gives
            ' "製品長補正". A title without "(実数" gives Mid a negative length, which throws.
            Dim str補正 = Mid(_lstJyokenMeisai(intgyo).タイトル, 1, InStr(_lstJyokenMeisai(intgyo).タイトル, "(実数") - 1)              ' 20200423 変更 見出し用(~(実数 まで)
            ' The title is parsed by default. A saved selection (選択番号 > 0) whose first "[,]"
            ' segment has a "[_]" second part is parsed instead.
            Dim str実数 = _lstJyokenMeisai(intgyo).タイトル
            '20220927
            If IsNumeric(_lstJyokenMeisai(intgyo).選択番号) Then
                '保存された条件を_だけで分けた後ろが表示実数
                If CInt(_lstJyokenMeisai(intgyo).選択番号) > 0 Then
                    ' 選択番号 that is not numeric is reset to "0" so later numeric checks on it hold.
                    If Split(Split(_lstJyokenMeisai(intgyo).選択条件, "[,]")(0), "[_]").Count > 1 Then
                        '前半
                        str実数 = Split(Split(_lstJyokenMeisai(intgyo).選択条件, "[,]")(0), "[_]")(1)
                    End If
                End If
            Else
                _lstJyokenMeisai(intgyo).選択番号 = "0"
            End If
            ' Fields after "実数入力_" split on "_": 0 is the item name, 1 the standard quantity, 2
            ' the unit. E.g. "X_10_m)" gives "X", 10 and "m)".
            Dim str積算項目名 As String = Split(Split(str実数, "実数入力_")(1), "_")(0)
            Dim dec標準数量 As Decimal = CDec(Split(Split(str実数, "実数入力_")(1), "_")(1))        ' 20200423 変更 追加
            Dim str単位 As String = Split(Split(str実数, "実数入力_")(1), "_")(2)
            ' Strip the closing bracket left on the last field, so "m)" becomes "m".
            If str単位.IndexOf(")") > -1 Then                                                    ' 20200423 変更 追加
                str単位 = str単位.Substring(0, str単位.IndexOf(")"))
            End If
            Dim dec基準単価 As Decimal

            '20181128
            '指定ユニットの検索
            Dim strKijyunUniteCode = strKijyunCode(str積算項目名)
            Dim strUniteName As String = ""
            '20210516
            Dim lst基準単価 = tmode.KisoKensaku(strKijyunUniteCode, _lstKisoTanka, strUniteName, _dic設定)
            ' No base price row for the code: tell the user and stop without touching the row.
            If lst基準単価.Count = 0 Then
                MessageBox.Show("コード" & strKijyunUniteCode & "が見つかりません。(Atai_cbx_GotFocus)件数⇒" & lst基準単価.Count)

                Return False

            End If

            '補正名から(実数入力_金額_単位) (未使用・・・2022/04/05歩車道切り落とし、縁石等級別)から銀下(切り落とし率)_金額_単位)
            Dim str説明_条件 As String = Mid(str実数, InStr(str実数, "(実数入力") + 1)
            ' str説明_条件 runs from "実数入力" to the first ")", e.g. "実数入力_X_10_m". It is kept for the
            ' write-back, and its field 1 is the item name passed to TankaKeisan.
            str説明_条件 = Mid(str説明_条件, 1, InStr(str説明_条件, ")") - 1)
            Dim str説明_条件After() As String = Split(str説明_条件, "_")

            dec基準単価 = tmode.TankaKeisan(_strHacyusya, _lstJyoken(0), str説明_条件After(1), gdic発注者別_基準単価, _dic設定, _lstJyokenMeisai)

            ' 四捨五入
            Dim dec単価 As Decimal = New SkStringMath().HasuSyori("四捨五入", 0, dec基準単価 * dec標準数量)

            '20200109
            Dim Sub_SyukeiRepair As Boolean = True                                                  '20220624

            '20220519
            '歩車道境界ブロック　
            If intgyo = 2 AndAlso tmode.歩車道境界ブロック_判定(gstr単価表コード, _lstJyokenMeisai) Then
                'm当たり使用量用
                dec単価 = dec基準単価
                ' For the road/sidewalk boundary block on row 2, the extra condition code comes
                ' from row 1's 選択条件: its "[,]" field 4 is used when filled, otherwise field 1.
                If String.IsNullOrWhiteSpace(Split(_lstJyokenMeisai(1).選択条件, "[,]")(4)) Then
                    '追加条件の基準コードを検索
                    lst基準単価 = tmode.KisoKensaku(Split(_lstJyokenMeisai(1).選択条件, "[,]")(1), _lstKisoTanka, "", _dic設定)
                    If IsNothing(lst基準単価) OrElse lst基準単価.Count = 0 Then
                        System.Windows.MessageBox.Show("追加条件データの「基準明細コード」の項目が未登録か登録したコードが不正です。追加情報諸種画面で確認してください。⇒" & vbCrLf & _lstJyokenMeisai(1).選択条件)
                    End If
                Else
                    '追加条件の基準コードを検索
                    lst基準単価 = tmode.KisoKensaku(Split(_lstJyokenMeisai(1).選択条件, "[,]")(4), _lstKisoTanka, "", _dic設定)
                End If
                ' When exactly one real code is found that does not start with "Z", the standard
                ' quantity is cleared, so the stored unit price is 0 later on.
                If lst基準単価.Count = 1 AndAlso lst基準単価.First.コード.Length > 0 AndAlso Not lst基準単価.First.コード.StartsWith("Z") Then
                    'm当たり使用量用
                    dec標準数量 = 0
                End If
            End If
            '鉄筋コンクリート台付管　20220703方針上実数入力いらない
            If intgyo = 2 AndAlso tmode.鉄筋コンクリート台付管_判定(gstr単価表コード, "") Then
                'm当たり使用量用
                dec単価 = dec基準単価
                'm当たり使用量用
                dec標準数量 = 0
            End If

            Dim str名称 As String = ""
            Dim str規格 As String = ""
            ' Name and spec are shown only when the last lookup returned exactly one row. For row
            ' 2 blocks, that lookup is the extra-condition one above.
            If Not IsNothing(lst基準単価) AndAlso lst基準単価.Count = 1 Then
                str名称 = lst基準単価.First.名称
                str規格 = lst基準単価.First.規格
            End If
            If Not String.IsNullOrWhiteSpace(str名称) Then
                ' Items whose name contains "各種" show no spec.
                If str名称.Contains("各種") Then
                    str規格 = ""
                End If
            End If

            '20220926選択条件に実数入力があるかどうか
            Dim dec実数入力 As Decimal
            ' The calculator's starting value is the standard quantity unless a number was already
            ' stored after ":".
            If _lstJyokenMeisai(intgyo).選択条件.Contains("実数入力") = False Then
                dec実数入力 = dec標準数量                                                            ' 20200423 変更 追加
            Else
                'すでに実数入力が入っているかどうか
                If Split(_lstJyokenMeisai(intgyo).選択条件, ":").Count > 1 Then
                    ' E.g. "A:12.5(実数入力_X_10_m)" splits on "(実数入力" to "A:12.5" and then on ":" to
                    ' 12.5.
                    dec実数入力 = CDec(Split(Split(_lstJyokenMeisai(intgyo).選択条件, "(実数入力")(0), ":")(1))
                Else
                    dec実数入力 = dec標準数量                                                            ' 20200423 変更 追加
                End If

            End If
            '説明=基準単価:10aX1=10a　/　数量=1.00 ⇒ 専用のシートに飛ばし次の数量が範囲内
            'あれば使う・・・実数入力の入力形式は⇒最小値=-9999999，最大値＝9999999
            Dim strSetumei As String = ""
            ' Only the first matching branch applies, so the order matters: 枚方市 rows never reach
            ' the generic block-usage branch. The Hiroshima branch builds no settings, fixes the
            ' value at 1.65 and skips the dialog.
            If str補正.Contains("補正") Or str補正.Contains("割増") Then                                    ' 20200423 変更 追加(補正追加)
                ' Settings are "key=value" pairs joined by ";". 補正/割増 rows get no price
                ' explanation, only the wide range.
                strSetumei = "説明="
                strSetumei &= ";最小値=-9999999999;最大値=9999999999;最小値条件=>;最大値条件=≦" &
                              ";最小値条件メッセージ=最小値[-9,999,999,999]より小さい値です。" &
                              ";最大値条件メッセージ=最大値[9,999,999,999]より大きい値です。" &
                              ";フォームタイトル=" & str補正 &                                       ' 20200423 変更(実数入力までの見出しを表示)
                              ";単位=" & str単位
            ElseIf _dic設定("条件_発注者") = "広島市" AndAlso
                gstr単価表コード = "B3K00011-422510-00" AndAlso
                _lstJyokenMeisai(0).選択条件 = "設置" AndAlso
                _lstJyokenMeisai(1).選択条件.Contains("(両面R)") Then
                '20211115
                '広島市の境界ブロック施工実績単価の一部は数量固定
                Sub_SyukeiRepair = False
                '20210228
                dec実数入力 = 1.65
            ElseIf str補正.Contains("1個当たり") AndAlso str補正.Contains("製品長") AndAlso
                tmode.歩車道境界ブロック_判定(gstr単価表コード, _lstJyokenMeisai) Then
                ' Str(1) renders with a leading space, so the text reads "X 1". The start value is
                ' forced to 0, and the minimum is exclusive (">"), so 0 itself is rejected.
                strSetumei = "説明=基準単価:" & Format(dec基準単価, "#,###") & "X" & Str(1) & "=" & Format(dec単価, "#,###") &
                        vbCrLf & "名称:" & str名称 &
                        vbCrLf & "規格:" & str規格
                strSetumei &= ";最小値=0;最大値=9999999999;最小値条件=>;最大値条件=≦" &
                              ";最小値条件メッセージ=最小値[0]以下の値です。" &
                              ";最大値条件メッセージ=最大値[9,999,999,999]より大きい値です。" &
                              ";フォームタイトル=" & str補正 &                                       ' 20200423 変更(実数入力までの見出しを表示)
                              ";単位=" & str単位
                '数量が1fixなので
                dec実数入力 = 0
            ElseIf str補正.Contains("100m当り") AndAlso str補正.Contains("使用量") AndAlso
                tmode.歩車道境界ブロック_判定(gstr単価表コード, _lstJyokenMeisai) Then
                ' Shows the base price on both sides of the product and allows negative values.
                ' The start value is forced to 0.
                strSetumei = "説明=基準単価:" & Format(dec基準単価, "#,###") & "X" & Str(1) & "=" & Format(dec基準単価, "#,###") &
                        vbCrLf & "名称:" & str名称 &
                        vbCrLf & "規格:" & str規格
                strSetumei &= ";最小値=-9999999999;最大値=9999999999;最小値条件=>;最大値条件=≦" &
                              ";最小値条件メッセージ=最小値[-9,999,999,999]より小さい値です。" &
                              ";最大値条件メッセージ=最大値[9,999,999,999]より大きい値です。" &
                              ";フォームタイトル=" & str補正 &                                       ' 20200423 変更(実数入力までの見出しを表示)
                              ";単位=" & str単位
                '数量が1fixなので
                dec実数入力 = 0
            ElseIf str補正.Contains("1個当り長さ") AndAlso
              gstr条件_発注者 = "東京都" AndAlso
              tmode.歩車道境界ブロック_判定(gstr単価表コード, _lstJyokenMeisai) Then
                ' Same 0-exclusive range as the per-piece branch, but only for 東京都.
                strSetumei = "説明=基準単価:" & Format(dec基準単価, "#,###") & "X" & Str(1) & "=" & Format(dec基準単価, "#,###") &
                        vbCrLf & "名称:" & str名称 &
                        vbCrLf & "規格:" & str規格
                strSetumei &= ";最小値=0;最大値=9999999999;最小値条件=>;最大値条件=≦" &
                              ";最小値条件メッセージ=最小値[0]以下の値です。" &
                              ";最大値条件メッセージ=最大値[9,999,999,999]より大きい値です。" &
                              ";フォームタイトル=" & str補正 &                                       ' 20200423 変更(実数入力までの見出しを表示)
                              ";単位=" & str単位
                '数量が1fixなので
                dec実数入力 = 0
            ElseIf gstr条件_発注者 = "枚方市" AndAlso
                str補正.Contains("m当たり") AndAlso
                str補正.Contains("ブロック使用量") Then
                ' 枚方市 rows with no value and a row 1 of "各種(600mm以下" take a fixed 1.65 and skip
                ' the dialog.
                If dec実数入力 = 0 AndAlso
                    _lstJyokenMeisai.Count > 1 AndAlso
                    _lstJyokenMeisai(1).選択条件.Contains("各種(600mm以下") Then
                    dec実数入力 = 1.65
                    Sub_SyukeiRepair = False                                                 '20220624
                End If
                strSetumei = "説明=基準単価:" & Format(dec基準単価, "#,###") & "X" & Str(1) & "=" & Format(dec基準単価, "#,###") &
                 vbCrLf & "名称:" & str名称 &
                 vbCrLf & "規格:" & str規格
                strSetumei &= ";最小値=0;最大値=9999999999;最小値条件=>;最大値条件=≦" &
                              ";最小値条件メッセージ=最小値[0]以下の値です。" &
                              ";最大値条件メッセージ=最大値[9,999,999,999]より大きい値です。" &
                              ";フォームタイトル=" & str補正 &                                       ' 20200423 変更(実数入力までの見出しを表示)
                              ";単位=" & str単位

            ElseIf str補正.Contains("m当たり") AndAlso
                str補正.Contains("ブロック使用量") Then
                strSetumei = "説明=基準単価:" & Format(dec基準単価, "#,###") & "X" & Str(1) & "=" & Format(dec基準単価, "#,###") &
                        vbCrLf & "名称:" & str名称 &
                        vbCrLf & "規格:" & str規格
                ' Only this branch uses "≧", so 0 is accepted here.
                strSetumei &= ";最小値=0;最大値=9999999999;最小値条件=≧;最大値条件=≦" &
                              ";最小値条件メッセージ=最小値[0]より小さい値です。" &
                              ";最大値条件メッセージ=最大値[9,999,999,999]より大きい値です。" &
                              ";フォームタイトル=" & str補正 &                                       ' 20200423 変更(実数入力までの見出しを表示)
                              ";単位=" & str単位
                ' With no value yet, a "[使用量N]" tag in row 1's saved selection supplies the start
                ' value. This happens only when the file log exists.
                If dec実数入力 = 0 AndAlso tmode.歩車道境界ブロック_判定(gstr単価表コード, _lstJyokenMeisai) AndAlso
                    Not myFilelog Is Nothing Then
                    Dim lst補正選択 = Split(Split(_lstJyokenMeisai(1).選択条件, "[,]")(0), "[_]")
                    If lst補正選択.Length > 1 AndAlso lst補正選択(1).Contains("[使用量") Then
                        Dim str使用量 As String = lst補正選択(1)
                        ' E.g. "[使用量2.5]" is cut to "2.5]" and then to "2.5". A non-numeric result
                        ' leaves the value unchanged.
                        str使用量 = str使用量.Substring(str使用量.IndexOf("[使用量") + "[使用量".Length)
                        If str使用量.IndexOf("]") > -1 Then
                            str使用量 = str使用量.Substring(0, str使用量.IndexOf("]")).Trim
                            If IsNumeric(str使用量) Then
                                dec実数入力 = CDec(str使用量)
                            End If
                        End If

                    End If
                End If
            ElseIf intgyo = 2 AndAlso
                tmode.鉄筋コンクリート台付管_判定(gstr単価表コード, "") Then
                ' Concrete pipe rows show only the name, without price arithmetic.
                strSetumei = "説明=名称:" & str名称
                strSetumei &= ";最小値=-9999999999;最大値=9999999999;最小値条件=>;最大値条件=≦" &
                              ";最小値条件メッセージ=最小値[-9,999,999,999]より小さい値です。" &
                              ";最大値条件メッセージ=最大値[9,999,999,999]より大きい値です。" &
                              ";フォームタイトル=" & str補正 &                                       ' 20200423 変更(実数入力までの見出しを表示)
                              ";単位=" & str単位
            ElseIf tmode.下層路盤_判定(gstr単価表コード) Then
                '20220810
                '下層路盤単価
                If str補正 = "全仕上り厚" Then
                    ' 全仕上り厚 shows the bare base price with no standard-quantity product.
                    strSetumei = "説明=基準単価:" & Format(dec基準単価, "#,###")
                    strSetumei &= vbCrLf & "名称:" & str名称 &
                        vbCrLf & "規格:" & str規格
                    strSetumei &= ";最小値=-9999999999;最大値=9999999999;最小値条件=>;最大値条件=≦" &
                                  ";最小値条件メッセージ=最小値[-9,999,999,999]より小さい値です。" &
                                  ";最大値条件メッセージ=最大値[9,999,999,999]より大きい値です。" &
                                  ";フォームタイトル=" & str補正 &                                       ' 20200423 変更(実数入力までの見出しを表示)
                                  ";単位=" & str単位
                    ' Renaming rec leaves its first "[_]" segment with one part, so the limit
                    ' overrides below are skipped and the stored prefix becomes "実数入力".
                    rec.Name = "実数入力"
                Else
                    strSetumei = "説明=基準単価:" & Format(dec基準単価, "#,###") & "X" & Str(dec標準数量) & "=" & Format(dec単価, "#,###")
                    strSetumei &= vbCrLf & "標準数量:" & dec標準数量 & str単位 & vbCrLf & "名称:" & str名称 & vbCrLf & "規格:" & str規格
                    strSetumei &= ";最小値=-9999999999;最大値=9999999999;最小値条件=>;最大値条件=≦" &     ' 発注者設定1に最小値、最大値、条件、メッセージの設定必要
                                  ";最小値条件メッセージ=最小値[-9,999,999,999]より小さい値です。" &
                                  ";最大値条件メッセージ=最大値[9,999,999,999]より大きい値です。" &
                                  ";フォームタイトル=" & str補正 & " 標準:" & dec標準数量 & str単位 &                                   ' 20200423 変更(実数入力までの見出しを表示)
                                  ";単位=" & str単位
                End If
                'xamlの実数入力表示業務分だけ空欄に
                If String.IsNullOrWhiteSpace(_lstJyokenMeisai(intgyo).選択条件) Then
                    ' A blank selection starts the calculator at 0 instead of the standard
                    ' quantity.
                    dec実数入力 = 0
                End If
            Else
                ' Default case: explain base price × standard quantity = rounded unit price, and
                ' put the standard quantity in the title.
                strSetumei = "説明=基準単価:" & Format(dec基準単価, "#,###") & "X" & Str(dec標準数量) & "=" & Format(dec単価, "#,###")
                strSetumei &= vbCrLf & "標準数量:" & dec標準数量 & str単位 & vbCrLf & "名称:" & str名称 & vbCrLf & "規格:" & str規格
                strSetumei &= ";最小値=-9999999999;最大値=9999999999;最小値条件=>;最大値条件=≦" &     ' 発注者設定1に最小値、最大値、条件、メッセージの設定必要
                              ";最小値条件メッセージ=最小値[-9,999,999,999]より小さい値です。" &
                              ";最大値条件メッセージ=最大値[9,999,999,999]より大きい値です。" &
                              ";フォームタイトル=" & str補正 & " 標準:" & dec標準数量 & str単位 &                                   ' 20200423 変更(実数入力までの見出しを表示)
                              ";単位=" & str単位
            End If
            '20210602
            '規格は上限ないので飛ばす
            If 2 > Split(Split(rec.Name, "[,]")(0), "[_]").Count Then
            ElseIf Split(Split(rec.Name, "[,]")(0), "[_]")(1).Contains("[上限") Then
                ' A "[上限…]" tag in rec.Name's second "[_]" part overrides the max. "<=" keeps ≦;
                ' anything else becomes "<". E.g. "[上限<=500]" gives condition ≦ and max 500.
                Dim str最大値 = Split(Split(rec.Name, "[,]")(0), "[_]")(1)
                ' +3 skips the three characters of "[上限".
                str最大値 = str最大値.Substring(str最大値.IndexOf("[上限") + 3)
                If str最大値.IndexOf("]") > -1 Then
                    str最大値 = str最大値.Substring(0, str最大値.IndexOf("]"))
                    If str最大値.Contains("<=") Then
                        strSetumei = skData.PrmSet(strSetumei, "最大値条件=≦")
                        '数字のみここを変更すると他に影響が出てくる場合
                        str最大値 = skData.skReplace(str最大値, "<=", "")
                        strSetumei = skData.PrmSet(strSetumei, "最大値条件メッセージ=最大値[" & str最大値 & "]を超える数字です。")
                    Else
                        strSetumei = skData.PrmSet(strSetumei, "最大値条件=<")
                        '数字のみここを変更すると他に影響が出てくる場合
                        str最大値 = skData.skReplace(str最大値, "<", "")
                        strSetumei = skData.PrmSet(strSetumei, "最大値条件メッセージ=最大値[" & str最大値 & "]以上の数字です。")
                    End If
                    ' A limit that is not a number after removing the operator is treated as
                    ' unbounded.
                    If Not IsNumeric(str最大値) Then
                        '無限の場合
                        str最大値 = "9999999999"
                    End If
                    strSetumei = skData.PrmSet(strSetumei, "最大値=" & str最大値)
                End If
            End If
            ' The same parsing for "[下限…]": ">=" gives ≧, otherwise ">". E.g. "[下限>=0]" gives
            ' condition ≧ and min 0.
            If 2 > Split(Split(rec.Name, "[,]")(0), "[_]").Count Then
            ElseIf Split(Split(rec.Name, "[,]")(0), "[_]")(1).Contains("[下限") Then
                '20210602
                Dim str最小値 = Split(Split(rec.Name, "[,]")(0), "[_]")(1)
                '"[下限0]"　"]"ないのやめ"
                str最小値 = str最小値.Substring(str最小値.IndexOf("[下限") + 3)
                If str最小値.IndexOf("]") > -1 Then
                    str最小値 = str最小値.Substring(0, str最小値.IndexOf("]"))
                    If str最小値.Contains(">=") Then
                        strSetumei = skData.PrmSet(strSetumei, "最小値条件=≧")
                        '数字のみここを変更すると他に影響が出てくる場合
                        str最小値 = skData.skReplace(str最小値, ">=", "")
                        strSetumei = skData.PrmSet(strSetumei, "最小値条件メッセージ=最小値[" & str最小値 & "]未満の数字です。")
                    Else
                        strSetumei = skData.PrmSet(strSetumei, "最小値条件=>")
                        '数字のみここを変更すると他に影響が出てくる場合
                        str最小値 = skData.skReplace(str最小値, ">", "")
                        strSetumei = skData.PrmSet(strSetumei, "最小値条件メッセージ=最小値[" & str最小値 & "]以下の数字です。")
                    End If
                    If Not IsNumeric(str最小値) Then
                        '無限の場合
                        str最小値 = "-9999999999"
                    End If
                    strSetumei = skData.PrmSet(strSetumei, "最小値=" & str最小値)
                End If
            End If
            '説明にあった最小値、最大値、フォームタイトル、単位、最大値、.最小値を実数入力へ渡す

            Dim str実数確定値 As String = ""
            ' Only rows not fixed above open the calculator. It gets the start value and the
            ' settings string.
            If Sub_SyukeiRepair Then
                'CalculatorForm(Calculatorに渡す数字、説明の設定値を追記（戻り値は、枚板表示した時の入力）)
                Dim diag As CalculatorWindow = New CalculatorWindow(CStr(dec実数入力), strSetumei)    ' 20200423 変更 説明追加 ' 20201014 電卓拡張
                CType(diag, Window).ShowDialog()
                ' Cancelling keeps the start value as the confirmed one.
                If CType(diag, Window).DialogResult = True Then
                    'CalculatorForm(Calculatorに渡す数字、説明の設定値を追記（戻り値は、枚板表示した時の入力）)
                    str実数確定値 = diag.LastValue                 ' 20201014 変更
                Else
                    str実数確定値 = CStr(dec実数入力)
                End If
                diag.Dispose()
                diag = Nothing
            Else
                ' Fixed-value rows store their preset number without asking.
                str実数確定値 = CStr(dec実数入力)
            End If


            ' 20200423 変更 マルチコンボ時実数入力がなかった場合追加
            _lstJyokenMeisai(intgyo).選択条件 = Split(Split(rec.Name, "[,]")(0), "[_]")(0) & ":" & str実数確定値 & "(" & str説明_条件 & ")"        ' 20200423 変更 追加("標準数量"から")まで追加)
            ' The row's 選択条件 now reads prefix, ":", the confirmed value, then "(" 説明_条件 ")", which
            ' the next call parses back. The base price stored is base price × standard quantity,
            ' unrounded, for any numeric entry, and 0 otherwise.
            If IsNumeric(str実数確定値) Then
                dec単価 = dec基準単価 * dec標準数量
            Else
                dec単価 = CDec(0)                                                                   ' 20200423 変更 追加('0)追加)
            End If
            ' 20200214 追加
            _lstJyokenMeisai(intgyo).備考 = skData.PrmSet(_lstJyokenMeisai(intgyo).備考, "基準価格=" & CStr(dec単価))
            '------------------上記追記------------------------------
            tmode.SentakuJyokenGakusyu(intgyo, _lstJyokenMeisai(intgyo).タイトル, _lstJyokenMeisai(intgyo).選択条件,
                                       _strJyoken,                                                      '20200427  変更 追加
                                        _intMaxRow_Jyoken,                                              '20200427  変更 追加
                                       _lstJyoken,                                                      '20200423  変更 追加
                                       _lstJyokenMeisai,                                                '20200423  変更 追加
                                        _dicSelectedJoken)                                                   '20200427  変更 追加


            Dim dicTemp As SkClasses.Common.Dictionary = New SkClasses.Common.Dictionary()


            ' True tells the caller the row was updated and the selection was recorded through
            ' SentakuJyokenGakusyu.
            Return True                                                                                 '20220510
        Catch ex As Exception

            ' The message goes to both the event log and the file log before the method reports
            ' failure.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False                                                                                '20220510

        End Try
    End Function

    ''' <summary>
    ''' 実数入力を未来へつなげます
    ''' </summary>
    ''' <param name="intGyo"></param>
    ''' <param name="lst"></param>
    ''' <remarks></remarks>
    Private Sub ComboBoxList(intGyo As Integer, ByRef lst As List(Of ListClass))

        ' ComboBoxList replaces the caller's list through ByRef with the options built for row
        ' intGyo.
        Dim tmode As H2_ViewModelClass = New H2_ViewModelClass()

        '20181003　追加
        '補正の選択の対象無し時、条件Listは○○エラーとなってる

        'すでに確定されているもの以外の条件コンボボックス（not 表形式換算設定 and not 区分名）nn
        If _lstJyokenMeisai(intGyo).タイトル.Contains("の一覧") = False Then
            ' Rows whose title contains "の一覧" keep _lstJyoken as it is. Other rows first narrow it
            ' with the coefficient list from H2_SP_Yobidashi.
            _lstJyoken = tmode.Jyoken_Shiborikomi(intGyo, _strJyoken, H2_SP_Yobidashi.glstsp_Keisu, _lstJyokenMeisai, _dic設定)

        End If

        Dim intSenntaku As Integer = 0
        ' JyokenList builds the options from the unit-price tables, the base prices and the
        ' current selections. intSenntaku starts at 0.
        lst = tmode.JyokenList(intGyo, _lstJyokenMeisai, _strHacyusya, _lstJyoken, _lstTankahyoShiki, _lstTankahyoHyodai, _lstTankahyoMeisai, _lstTankahyoHensu, _lstKisoTanka, _lstJyokenMeisai, _IsEnableItiranSentakuGakysyu, _strJyoken, _intMaxRow_Jyoken, _dicSelectedJoken, intSenntaku, _dic設定)

    End Sub

#End Region

#Region "(○○ = 数式) 及び (○○ - 広島市) + 将来的には変数へ変更"
    ''' <summary>
    ''' Leaving the combo box clears the explanation text shown for the condition.
    ''' </summary>
    Private Sub 詳細な指定_cbx_LostFocus(sender As Object, e As RoutedEventArgs)

        TextBlock_説明_条件.Text = ""               ' 20200423 変更 追加

    End Sub


    ''' <summary>
    ''' Counts rows from the top until the first empty title. Titles "A", "B", "", "C" give 2, and
    ''' an empty list gives 0.
    ''' </summary>
    Private Function Jyoken_Saisyugyo() As Integer

        Dim tmp As Integer = 0

        For intloop = 0 To _lstJyokenMeisai.Count - 1
            If _lstJyokenMeisai(intloop).タイトル = "" Then
                Exit For
            End If
            tmp += 1
        Next

        Return tmp
    End Function

#End Region


#Region "コンストラクタとプロパティメソッド"

#Region "の呼び出し"


#End Region

#End Region

End Class
