' Prepares the condition-selection and unit-price-table window each time it opens, then steers it
' by mode. It resets the form state and takes the condition detail list from H2_SP_Yobidashi. It
' builds base prices, narrowed conditions and table rows through one H2_ViewModelClass instance.
' It then branches on gstrMode ("新規", "変更", "詳細", "置換", "再計算") to rebuild conditions, tables and
' correction columns. Form fields (_dic設定, _lstJyokenMeisai, _lstTankahyoMeisai, _lstKisoTanka)
' and module globals (gdicT040, gdicT010, gintautotan, gstrPDF条件) carry data between these calls,
' so their order matters. The shared tail sets the one-day-correction checkbox, redraws the grids
' and either closes the window for automatic runs or schedules follow-up work on the dispatcher.
Option Strict Off
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports SkClasses
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Xml.Serialization
Imports GrapeCity.Windows.SpreadGrid

Partial Public Class H2_JyokeSentaku
    Inherits Window

    ''' <summary>
    ''' Several paths leave early after closing the window or cancelling, so callers read
    ''' _resultMode and _intClose to learn the outcome. strHacyusya is passed on only to JyokenNext
    ''' in the 新規 path, and the other calls use the field _strHacyusya.
    ''' </summary>
    Public Sub Kaishi(strHacyusya As Object)
        ' Starts as "_" and is replaced by the view model's display string. The 変更, 詳細 and 置換
        ' branches put it in front of gstrＩＣＴ活用文字列 to build gstrＩＣＴ活用規格.
        Dim strJidouKeizou As String = "_"
        Try
            Trace.WriteLine(Date.Now.ToString("2-1 新規準備開始yyyy/MM/dd/ HH:mm:ss:fff"))
            ' Progress message boxes appear only when _intdebug is 1. Their labels are not in call
            ' order.
            If _intdebug = 1 Then MessageBox.Show("4-0")
            変数初期化()

            ' The same vm instance is used for every view-model call below, through to the shared
            ' tail.
            Dim vm = New H2_ViewModelClass
            strJidouKeizou = vm.Get規格間表示文字列(_dic設定)

            ' Every branch below reads and fills this condition detail list, including the indexed
            ' access to _lstJyokenMeisai(0) and to the start row.
            _lstJyokenMeisai = H2_SP_Yobidashi.glstJyokenMeisai
            ' ObjDic is used here only through ValueSet, to write string values into _dic設定.
            Dim ObjDic As New SkClasses.Common.Dictionary

            ' When "工種未契約" is "-1" the table becomes view-only. The grids, the replace buttons and
            ' the checkboxes are disabled, OK is hidden and Cancel is relabelled "OK".
            If _dic設定.ContainsKey("工種未契約") AndAlso _dic設定("工種未契約").ToString.Trim = "-1" Then
                dgrJyoken.IsEnabled = False             '→開くだけで
                dgrMeisai.IsEnabled = False
                dgrKeisanMeisai.IsEnabled = False       '単価表明細
                Button_置換_単価表.IsEnabled = False
                Button_置換.IsEnabled = False
                btnOK.Visibility = Visibility.Hidden    'ボタンを使用不可　情報のみのため「OK」ボタンは非表示にするとおかしい感じ→「閉じる」ボタンに変更、条件設定とは関係ない
                btnCancel.Content = "OK"                'フラグがおりていない。
                stpJyoken.Visibility = Visibility.Collapsed
                CheckBox_pdf条件自動設定.IsEnabled = False
                ObjDic.ValueSet(_dic設定, "pdf条件自動設定", "False")
                CheckBox_pdf条件.IsEnabled = False
                CheckBox_基準単価変更.IsEnabled = False
                CheckBox_名称規格単位変更.IsEnabled = False
                TextBlock_説明1.Text = "※この単価表は未契約の単価表です。編集できません。閉じるには「OK」ボタンをクリックしてください。"
                ' The guidance text is built from btnTokutan.Content, so it follows whatever that
                ' button is labelled.
                TextBlock_説明2.Text = "※編集するときは、「" & btnTokutan.Content & "」ボタンをクリックして" & btnTokutan.Content & _
                        "に変換後、編集してください。"
                ' The condition tab shows both lines joined with a line break.
                TextBlock_説明_条件.Text = TextBlock_説明1.Text & vbCrLf & TextBlock_説明2.Text

                TextBlock_説明_条件.Foreground = New SolidColorBrush(Colors.Red)
                TextBlock_説明_条件.Background = New SolidColorBrush(Colors.Yellow)
                TextBlock_説明1.Foreground = New SolidColorBrush(Colors.Red)
                TextBlock_説明2.Foreground = New SolidColorBrush(Colors.Red)
                TextBlock_説明1.Background = New SolidColorBrush(Colors.Yellow)
                TextBlock_説明2.Background = New SolidColorBrush(Colors.Yellow)
            End If

            If _intdebug = 1 Then MessageBox.Show("4")
            Dim os = System.Environment.OSVersion
            'Windows バージョン
            If os.Version.Major.ToString >= "6" And os.Version.Minor.ToString >= "2" Then
                _sld_Combobox_selectted_ForColor_Mouse = New SolidColorBrush(Colors.White)
                _sld_Combobox_selectted_ForColor_KeyBord = New SolidColorBrush(Colors.White)
            Else
                _sld_Combobox_selectted_ForColor_Mouse = New SolidColorBrush(Colors.White)
                _sld_Combobox_selectted_ForColor_KeyBord = New SolidColorBrush(Colors.White)
            End If
            ' Selected-item highlights always use the system highlight brush. Only when gblnEH公土研
            ' is False are the extra per-source colours set: green on white for 県単価 and brown on
            ' white for 登録単価. Those lines change the Color of existing brush fields, so the
            ' brushes must already exist.
            If gblnEH公土研 = True Then
                _sld_Combobox_selectted_BackColor_Mouse = System.Windows.SystemColors.HighlightBrush
                _sld_Combobox_selectted_BackColor_KeyBord = System.Windows.SystemColors.HighlightBrush
            Else
                _sld_Combobox_selectted_BackColor_Mouse = System.Windows.SystemColors.HighlightBrush
                _sld_Combobox_selectted_BackColor_KeyBord = System.Windows.SystemColors.HighlightBrush
                _sld_Combobox_Unselectted_BackColor_県単価.Color = Colors.White
                _sld_Combobox_Unselectted_ForColor_県単価.Color = Colors.Green
                _sld_Combobox_Unselectted_BackColor_登録単価.Color = Colors.White
                _sld_Combobox_Unselectted_ForColor_登録単価.Color = Colors.Brown
                _sld_Combobox_selectted_BackColor_Mouse_県単価 = System.Windows.SystemColors.HighlightBrush
                _sld_Combobox_selectted_BackColor_KeyBord_県単価 = System.Windows.SystemColors.HighlightBrush
                _sld_Combobox_selectted_BackColor_Mouse_登録単価 = System.Windows.SystemColors.HighlightBrush
                _sld_Combobox_selectted_BackColor_KeyBord_登録単価 = System.Windows.SystemColors.HighlightBrush
            End If

            ' Set when automatic mode or new mode coincides with any entry in gdict424 or
            ' gdict427. Nothing here resets it. The 置換 branch reads it to decide whether inherited
            ' conditions drive an automatic replacement.
            If (gintautotan = -1 Or gstrMode = "新規") And (gdict424.Count > 0 Or gdict427.Count > 0) Then
                gintautotan_新規 = -1
            End If

            If _intdebug = 1 Then MessageBox.Show("5")
            ' The calculation-settings grid is shown only when gstrKaihatuMoe is "開発モード".
            If gstrKaihatuMoe <> "開発モード" Then dgrKeisanSetei.Visibility = Visibility.Collapsed

            _dicSelectedJoken = gdicSelectedJoken
            _dicHikitugiJoken = gdicHikitugiJyoken

            ' Any sub mode containing "子" hides the btnTokutan conversion button.
            If gstrMode_sub.Contains("子") Then
                btnTokutan.Visibility = Visibility.Collapsed
            End If

            gstrSaiKeisanMitumoriTanka = ""
            ' When gblnH2Mode is False, base prices are loaded before narrowing and table setup.
            ' When it is True they are loaded later, after the registered-price grid is filled, so
            ' these two calls see _lstKisoTanka as it stood before that load.
            If gblnH2Mode = False Then
                vm.Set_lstKisoTanka(_lstKisoTanka, gdicT010, gdicT040, _dicHosei, _dic設定)
            End If
            ' Narrowing starts from row 0 here. The 変更 branch repeats it from _intMaxRow_Jyoken
            ' after recalculation.
            _lstJyoken = vm.Jyoken_Shiborikomi(0, _strJyoken, glstsp_Keisu, _lstJyokenMeisai, _dic設定)
            vm.Set_Tankahyo(_strJyoken, _lstJyoken, _lstKisoTanka, _dicHosei, _lstJyokenMeisai _
                    , _lstTankahyoMeisai, _lstTankahyoHyodai)

            If _intdebug = 1 Then MessageBox.Show("2")
            ' The detail grid is bound and the PDF condition display is set only when gdicT040 has
            ' entries.
            If gdicT040.Count > 0 Then
                dgrKeisanMeisai.ItemsSource = _lstTankahyoMeisai
                PDF条件表示設定()
            End If
            ' With Option Strict Off the stored values are converted for these comparisons. The
            ' key ends up "True" only when both feature flags are 1 and the priority flag is 0, or
            ' is 1 with gintProJidoSekisan at 1. For example, flags 1 and 1, priority 1 and
            ' gintProJidoSekisan 0 give "False". This block runs for every mode and sets the key
            ' whatever was written earlier.
            If _dic設定("条件自動設定機能使用フラグ") = 1 AndAlso _dic設定("条件自動設定") = 1 Then
                If _dic設定("自動積算権限優先フラグ") = 0 OrElse (_dic設定("自動積算権限優先フラグ") = 1 AndAlso gintProJidoSekisan = 1) Then
                    ObjDic.ValueSet(_dic設定, "pdf条件自動設定", "True")
                Else
                    ObjDic.ValueSet(_dic設定, "pdf条件自動設定", "False")
                End If
            Else
                ObjDic.ValueSet(_dic設定, "pdf条件自動設定", "False")
            End If
            ' 最終計算 is set to "True" on every opening.
            ObjDic.ValueSet(_dic設定, "最終計算", "True")

            Dim lstKisoTanka As New List(Of KisoTanka)
            ' Fills lstKisoTanka as a side effect. Under gblnEH公土研, an empty result hides the
            ' registered-price replace button.
            dgr登録単価ItemsSource("変更", CheckBox_登録単価.IsChecked, lstKisoTanka)
            If gblnEH公土研 Then
                If lstKisoTanka.Count = 0 Then
                    Button_置換_登録単価.Visibility = Visibility.Collapsed
                End If
            End If

            If gblnH2Mode = True Then
                vm.Set_lstKisoTanka(_lstKisoTanka, gdicT010, gdicT040, _dicHosei, _dic設定)
            End If

            myFilelog.Append(gstrMode & "," & Date.Now & "," & Date.Now.Millisecond, EventLogEntryType.Warning, 1) 'Get TimeStamp 'add20181001014100

            ' Direct input and correction are enabled only when the applied base price is "広島市".
            If _dic設定("適用基準単価") = "広島市" Then
                _blnEnableTyokusetuNyuryokuAndHosei = True
            Else
                _blnEnableTyokusetuNyuryokuAndHosei = False
            End If

            Select Case gstrMode
                Case "新規"
                    ' Set at the start of new mode, before the checks below that read it.
                    gintautotan_自動計上 = -1

                    Trace.WriteLine(Date.Now.ToString("2-0 yyyy/MM/dd/ HH:mm:ss:fff"))
                    Me._int条件再設定F = 1
                    _blnDoubleClickF = True 'Add20170925
                    ' Any inherited conditions switch new mode into automatic mode (gintautotan =
                    ' -1).
                    If _dicHikitugiJoken.Count > 0 Then gintautotan = -1
                    ' Learning data and the T421 dictionary start empty for a new table.
                    gdicGakusyu.Clear()
                    gdict421.Clear()

                    ' In automatic accumulation, a PDF condition containing "各種" needs its file.
                    ' fileF starts True and only the listed exceptions clear it.
                    If _dic設定("自動積み上げ") = "する" Then
                        Dim Rusyo_sisen_sagasiF As Boolean = False
                        ' The exception flag is set only for codes starting "B3K" that contain
                        ' 422510 or 422520 when the PDF condition mentions "再利用". It skips the
                        ' whole "各種" check below.
                        If gstr単価表コード.StartsWith("B3K") Then
                            If gstr単価表コード.Contains("422510") OrElse gstr単価表コード.Contains("422520") Then
                                If gstrPDF条件.Contains("再利用") Then
                                    Rusyo_sisen_sagasiF = True
                                End If
                            End If
                        End If
                        If gstrPDF条件.Contains("各種") AndAlso Rusyo_sisen_sagasiF = False Then
                            '-----------20180802**← 各種補正（Ｒ2版)　　条件が無の時は除く、　該当ファイルがない時はエラーとする。　条件が「広島県」.「（各種）」「【Ｆ】　施工パッケージにて算出する」再質問の場合　該当ファイルがない時はNot　Errorとする。
                            Dim fileF As Boolean = False
                            fileF = True
                            If _dic設定("条件_発注者") = "広島県" Then
                                ' A Hiroshima-prefecture condition with 【F】 passes when it splits
                                ' into exactly two parts on "各種単価】" and the tail, with "(円)"
                                ' removed and converted, is numeric. For example,
                                ' "…【F】…各種単価】1200(円)" gives the tail "1200", which is numeric, so
                                ' fileF becomes False.
                                If gstrPDF条件.Contains("【F】") Then
                                    If Split(gstrPDF条件, "各種単価】").Count = 2 Then
                                        If IsNumeric(skData.KeywordHenkanToKey(skData.skReplace(Split(gstrPDF条件, "各種単価】")(1), "(円)", "")).Trim) Then
                                            fileF = False
                                        End If
                                    End If
                                End If
                            End If
                            ' Any registered price whose value is "参照単価" also clears fileF. The
                            ' loop stops at the first one.
                            If gdic登録単価.Count > 0 Then
                                For Each kvp In gdic登録単価
                                    If kvp.Value = "参照単価" Then
                                        fileF = False
                                        Exit For
                                    End If
                                Next
                            End If
                            ' Orders from 枚方市 or 大阪府 never need the file.
                            If _dic設定("条件_発注者") = "枚方市" OrElse _dic設定("条件_発注者") = "大阪府" Then
                                fileF = False
                            End If
                            ' Marks the accumulation as failed, sets cancel, closes and leaves.
                            ' Nothing after this point runs.
                            If fileF = True Then
                                _dic設定("自動積み上げ") = "失敗"
                                _resultMode = "cancel"
                                _intClose = 1
                                Close()
                                Exit Sub
                            End If
                        End If

                    Else
                        '条件設定で単価一覧を開いた時にする処理
                        If gintautotan_自動計上 = -1 _
                            AndAlso _dic設定("条件_発注者") = "広島県" Then
                            ' When not accumulating automatically, a Hiroshima-prefecture 【F】
                            ' condition that does not split into exactly two parts on "各種単価】"
                            ' stops the rental-cost list from opening automatically.
                            If gstrPDF条件.Contains("【F】") Then
                                If Split(gstrPDF条件, "各種単価】").Count <> 2 Then
                                    ObjDic.ValueSet(_dic設定, "単価一覧自動表示機能使用フラグ", "損料は開かない")
                                End If
                            End If
                        End If
                    End If

                    ' Runs the ICT checkbox handler first, because Henko_Tnkahyo below reads
                    ' CheckBox_ＩＣＴ活用.IsChecked.
                    CheckBox_ＩＣＴ活用Click()

                    ' The table is rebuilt only when gdicT040 exists and holds the "T040_0" entry.
                    If Not (gdicT040 Is Nothing) Then
                        If gdicT040.ContainsKey("T040_0") Then
                            vm.Henko_Tnkahyo(_lstTankahyoHyodai, _lstTankahyoMeisai, CheckBox_ＩＣＴ活用.IsChecked, _lstKisoTanka _
                                , _lstJyokenMeisai, _dic設定)
                        End If
                    End If

                    ' Setting ItemsSource to another value first makes the grid rebind, even when
                    ' the same list instance is assigned again.
                    dgrHyodai.ItemsSource = ""  'add20181105152700
                    dgrHyodai.ItemsSource = _lstTankahyoHyodai  'add20181105152700

                    ' The conditions are built first. The PDF condition is then copied into the
                    ' working string that the reordering below may rewrite.
                    Shinki_Jyoken(_lstJyokenMeisai)
                    gstrPDF条件_Work = gstrPDF条件
                    If gintautotan_自動計上 = -1 _
                        AndAlso gstr単価表コード.StartsWith("B3K") Then
                        ' Both words may sit on different lines, so the per-line loop decides.
                        ' Lines holding both words move to the end in their original order, and
                        ' blank lines are dropped. For example, "A[改行]鉄筋工 労務補正[改行]B" becomes
                        ' "A[改行]B[改行]鉄筋工 労務補正". When no single line matches, the string is left
                        ' unchanged, blank lines included.
                        If gstrPDF条件_Work.Contains("鉄筋工") AndAlso gstrPDF条件_Work.Contains("労務補正") Then
                            Dim lstW_ As New List(Of String)
                            Dim lstW2_ As New List(Of String)
                            Dim strArry() As String
                            lstW_.Clear()
                            lstW2_.Clear()

                            '************************************************************************************************************************
                            '労務補正の、鉄筋工については、その他補正の一兵法で表示するのが作法の為、労務補正よりその他補正へ移動させる 20180528
                            '************************************************************************************************************************
                            strArry = Split(gstrPDF条件_Work, "[改行]")
                            For i As Integer = 0 To strArry.Length() - 1
                                If String.IsNullOrWhiteSpace(strArry(i)) = False Then
                                    If strArry(i).Contains("鉄筋工") AndAlso strArry(i).Contains("労務補正") Then
                                        lstW2_.Add(strArry(i))
                                    Else
                                        lstW_.Add(strArry(i))
                                    End If
                                End If
                            Next
                            If lstW2_.Count > 0 Then
                                For Each s_ As String In lstW2_
                                    lstW_.Add(s_)
                                Next
                            End If
                            If lstW2_.Count > 0 Then
                                gstrPDF条件_Work = String.Join("[改行]", lstW_)
                            End If
                        End If
                    End If

                    ' Tab index 1 is the condition tab. It is accessed late-bound as Object, and
                    ' the string "True" is converted when IsEnabled is set.
                    Dim objc As Object = Me.TabControl1.Items(1)
                    objc.Header = "条件"
                    objc.IsEnabled = "True"
                    objc.focus()

                    ' Automatic runs move straight on to the next condition step. Otherwise the
                    ' condition display is deferred to SystemIdle so it runs after the window has
                    ' finished its pending layout and input work.
                    If _dic設定("自動積み上げ") = "する" Or gintautotan = -1 Then
                        JyokenNext(strHacyusya, 0, 0)
                    Else
                        Me.Dispatcher.BeginInvoke(New Action(AddressOf jyokenKoushin表示), System.Windows.Threading.DispatcherPriority.SystemIdle)
                    End If

                    Trace.WriteLine(Date.Now.ToString("2-1 新規準備完了yyyy/MM/dd/ HH:mm:ss:fff"))


                Case "変更"

                    ' The ICT flag is read from the M900 parameters of gdicT040("T040_0"), using
                    ' the key held in gstrＩＣＴ活用文字列.
                    If skData.PrmGet(skData.PrmGet(gdicT040("T040_0"), "M900"), gstrＩＣＴ活用文字列) = "する" Then
                        gstrＩＣＴ活用規格 = strJidouKeizou & gstrＩＣＴ活用文字列
                    End If

                    Dim T421file = gdict421 'add20181216

                    ' Learning data is written back before the conditions and tables are rebuilt,
                    ' so those steps see the learned selections.
                    vm.学習情報書戻_T421_Gaku(_lstJyokenMeisai, _dic設定, _lstKisoTanka)   'add20181217
                    Henko_Jyoken()
                    vm.Henko_Tnkahyo(_lstTankahyoHyodai, _lstTankahyoMeisai, CheckBox_ＩＣＴ活用.IsChecked, _lstKisoTanka _
                            , _lstJyokenMeisai, _dic設定)   'Add20170925　条件選択の戻った場合に単価表も再表示するハズ？(詳細は除く。）
                    vm.Henko_Hensu(_lstTankahyoHensu, _lstJyoken)

                    ' When narrowing yields nothing, the user is told and the method returns
                    ' without closing. The rest of this branch and the shared tail are skipped.
                    If _lstJyoken.Count = 0 Then
                        MessageBox.Show("条件の絞り込みができませんでした。お手数ですが再度条件を選択してください。")
                        Exit Sub '　戻ったとき->　thisCloseできない
                    End If

                    ' A blank first condition title together with a blank 一覧 setting disables the
                    ' condition tab.
                    If _lstJyokenMeisai(0).タイトル = "" And Trim(_dic設定("一覧")) = "" Then
                        Dim objc As Object = Me.TabControl1.Items(1)
                        objc.IsEnabled = "False"
                    End If

                    Dim z_担当東 As New Dictionary(Of String, Decimal)
                    Dim cl_Keisan As New H2_SP_Keisan
                    Dim obj As New Dictionary(Of String, String)

                    vm.KijyunCode(_dic設定, obj, _lstJyoken, _lstJyokenMeisai, _lstKisoTanka)
                    _dicShiki_Hosei_Moji.Clear()

                    Dim dicA_H27 As New Dictionary(Of String, Decimal)
                    Dim dicA_R2 As New Dictionary(Of String, Decimal)
                    _dicAtaiKijyun.Clear()

                    ' Collects numeric A012 values from gdict420 for A011 codes K, R, Z and S with
                    ' numbers 1 to 20. "R3r" goes to dicA_R2 as "R3r", "R3T_2" goes to dicA_H27 as
                    ' "R3", and "R3T" goes to _dicAtaiKijyun as "R3". Matching is exact, so "K1"
                    ' never matches "K10". Non-numeric values are skipped. A repeated key makes
                    ' Add raise, which the outer Catch logs and rethrows.
                    Dim strAT As String() = Split("K,R,Z,S", ",")
                    Dim s As String
                    For Each s In strAT

                        For Each kvP In gdict420
                            Dim strA011 As String = skData.PrmGet(kvP.Value, "A011")    'R2基準のＡ，Ｒ，Ｚ，Ｓの入力されている単価で判断するのはもともと違う？而知れないし？
                            Dim strA012 As String = skData.PrmGet(kvP.Value, "A012")
                            If strA011.Trim.Length > 0 Then
                                ' The first-letter test skips the 20-number loop for codes with a
                                ' different prefix.
                                If strA011.Trim.Substring(0, 1) = s Then
                                    For ii As Integer = 1 To 20
                                        If strA011 = s & ii.ToString & "r" Then
                                            If IsNumeric(strA012) Then
                                                dicA_R2.Add(s & ii.ToString & "r", CDec(strA012))
                                            End If
                                        End If
                                        If strA011 = s & ii.ToString & "T_2" Then
                                            If IsNumeric(strA012) Then
                                                dicA_H27.Add(s & ii.ToString, CDec(strA012))
                                            End If
                                        End If
                                        If strA011 = s & ii.ToString & "T" Then
                                            If IsNumeric(strA012) Then
                                                _dicAtaiKijyun.Add(s & ii.ToString, CDec(strA012))
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    Next

                    ' For "情報化施工" the 各種 calculation runs without the R2 values. Any other ICT
                    ' string uses the ICT活用 calculation, which also receives dicA_R2.
                    If gstrＩＣＴ活用文字列 = "情報化施工" Then
                        cl_Keisan.HensuKeisan_Cal_各種(obj, z_担当東, _dicShiki_Hosei_Moji, _lstJyokenMeisai, _lstKisoTanka, _dicAtaiKijyun, dicA_H27, _dic設定)
                    Else

                        cl_Keisan.HensuKeisan_Cal_ICT活用(obj, z_担当東, _dicShiki_Hosei_Moji, _lstJyokenMeisai, _lstKisoTanka, _dicAtaiKijyun, dicA_H27, dicA_R2, _dic設定)
                    End If

                    Disp_dgr()
                    ' Enables OK and the conversion button and gives both the same LemonChiffon
                    ' and gray styling as the other branches.
                    btnOK.IsEnabled = True
                    btnTokutan.IsEnabled = True
                    btnOK.Background = New SolidColorBrush(Colors.LemonChiffon)
                    btnOK.BorderBrush = New SolidColorBrush(Colors.Gray)
                    btnTokutan.Background = New SolidColorBrush(Colors.LemonChiffon)
                    btnTokutan.BorderBrush = New SolidColorBrush(Colors.Gray)

                    If gintjyoukentab = 1 Then
                        Dim objc_ As Object = Me.TabControl1.Items(1)
                        objc_.focus()
                    Else
                        Dim objc As Object = Me.TabControl1.Items(0)
                        objc.focus()
                    End If

                    ' Copies indices 0 to 100, so both _strJyoken and _strJyoken_Old need at least
                    ' 101 elements.
                    For index As Integer = 0 To 100
                        _strJyoken_Old(index) = _strJyoken(index)
                    Next

                    ' The comma-separated result of the correction check drives the
                    ' correction-column adjustment.
                    Dim RetStr As String = vm.hosei_Hantei(_lstJyokenMeisai, _lstTankahyoMeisai, _dic設定, _strHacyusya)
                    hoseiretu_Cyousei(RetStr, _dic設定)


                    Dim arrdo_ As String() = Split(RetStr, ",")

                    ' Narrowing is repeated from _intMaxRow_Jyoken after the recalculation. An
                    ' empty result again stops here without closing.
                    _lstJyoken = vm.Jyoken_Shiborikomi(_intMaxRow_Jyoken, _strJyoken, glstsp_Keisu, _lstJyokenMeisai, _dic設定)

                    If _lstJyoken.Count = 0 Then
                        MessageBox.Show("条件の再作成が必要です。（変更）")
                        Exit Sub '　戻ったとき->　thisCloseできない
                    End If
                    ' With no first condition name, no gdicT055 entries and a blank first title,
                    ' the condition tab is renamed "条件無", disabled, and focus goes to the first
                    ' tab.
                    If _lstJyoken(0).J1_name = "" And gdicT055.Count = 0 And String.IsNullOrWhiteSpace(_lstJyokenMeisai(0).タイトル.Trim) Then   '20180809参照単価引き継ぎの際
                        Dim objc_ As Object = Me.TabControl1.Items(1)
                        objc_.Header = "条件無"
                        objc_.IsEnabled = False
                        Dim objc__ As Object = Me.TabControl1.Items(0)
                        objc__.focus()
                    End If

                    ' The current selection is cleared only after it has been copied into
                    ' _strJyoken_Old.
                    For i As Integer = 0 To _strJyoken.Count - 1
                        _strJyoken(i) = ""
                    Next


                    ' The opening total, per-unit price and M900 are recorded only when exactly
                    ' one header row exists.
                    If Not _lstTankahyoHyodai Is Nothing Then
                        If _lstTankahyoHyodai.Count = 1 Then
                            _decHyodaiGokeiIni = _lstTankahyoHyodai(0).合計
                            _decHyodaiTankaIni = _lstTankahyoHyodai(0).単位当たり
                            _strHyodaiM900Ini = _lstTankahyoHyodai(0).M900
                        End If

                    End If

                    If HanteiSaisakusei() Then
                        SetJyokenTabUnenable(True)
                    End If

                    ' Double-click handling is switched on at SystemIdle, after the queued UI work
                    ' has run.
                    Me.Dispatcher.BeginInvoke(New Action(Sub() _blnDoubleClickF = True), System.Windows.Threading.DispatcherPriority.SystemIdle) 'Add20170925　条件選択の戻った場合に単価表も再表示するハズ？(詳細は除く。

                Case "詳細"
                    Me.Topmost = False

                    ' The ICT flag is read under the fixed key "ＩＣＴ活用", not gstrＩＣＴ活用文字列 as in 変更.
                    If skData.PrmGet(skData.PrmGet(gdicT040("T040_0"), "M900"), "ＩＣＴ活用") = "する" Then
                        gstrＩＣＴ活用規格 = strJidouKeizou & gstrＩＣＴ活用文字列
                    End If
                    vm.学習情報書戻_T421_Gaku(_lstJyokenMeisai, _dic設定, _lstKisoTanka)   'add20181217
                    Henko_Jyoken()
                    vm.Henko_Tnkahyo(_lstTankahyoHyodai, _lstTankahyoMeisai, CheckBox_ＩＣＴ活用.IsChecked, _lstKisoTanka _
                            , _lstJyokenMeisai, _dic設定)   'Add20170925　条件選択の戻った場合に単価表も再表示するハズ？(詳細は除く。）
                    割増_損耗費引継ぎ_準備("")

                    ' A gintautotan of -2 after the surcharge and rental-cost preparation means
                    ' cancel. It is reset to 0 first, so the next opening starts clear.
                    If gintautotan = -2 Then
                        gintautotan = 0
                        btnCancel_sub("cancel")
                        Exit Sub
                    End If
                    vm.Henko_Hensu(_lstTankahyoHensu, _lstJyoken)

                    Henko_Jyoken()

                    ' Tab visibility is settled before the grids are redrawn.
                    TabContorol_Disp()
                    Disp_dgr()
                    btnOK.IsEnabled = True
                    btnTokutan.IsEnabled = True
                    btnOK.Background = New SolidColorBrush(Colors.LemonChiffon)
                    btnOK.BorderBrush = New SolidColorBrush(Colors.Gray)
                    btnTokutan.Background = New SolidColorBrush(Colors.LemonChiffon)
                    btnTokutan.BorderBrush = New SolidColorBrush(Colors.Gray)
                    Dim objc_ As Object = Me.TabControl1.Items(0)
                    objc_.focus()
                    For index As Integer = 0 To 100
                        _strJyoken_Old(index) = _strJyoken(index)
                    Next
                    ' VB6jyoken runs after the previous selection has been copied.
                    VB6jyoken()


                    Dim RetStr As String = ""

                    RetStr = vm.hosei_Hantei(_lstJyokenMeisai, _lstTankahyoMeisai, _dic設定, _strHacyusya)
                    hoseiretu_Cyousei(RetStr, _dic設定)

                    Me.Dispatcher.BeginInvoke(New Action(Sub() _blnDoubleClickF = True), System.Windows.Threading.DispatcherPriority.SystemIdle) 'Add20170925　条件選択の戻った場合に単価表も再表示するハズ？(詳細).

                Case "置換"  '　置換
                    Me.Topmost = False
                    If _intdebug = 1 Then MessageBox.Show("1")

                    If skData.PrmGet(skData.PrmGet(gdicT040("T040_0"), "M900"), "ＩＣＴ活用") = "する" Then
                        gstrＩＣＴ活用規格 = strJidouKeizou & gstrＩＣＴ活用文字列
                    End If
                    ' Marked "未完了" until the specified-condition replacement below has run, when
                    ' it becomes "完了".
                    ObjDic.ValueSet(_dic設定, "指定条件による自動置換", "未完了")
                    Henko_Jyoken()

                    vm.Henko_Tnkahyo(_lstTankahyoHyodai, _lstTankahyoMeisai, CheckBox_ＩＣＴ活用.IsChecked, _lstKisoTanka _
                                 , _lstJyokenMeisai, _dic設定)

                    Dim strKijyunT421 As String = ""
                    Dim strM823 As String = ""

                    ' A failed T421 lookup cancels only in automatic mode. In interactive use
                    ' processing continues.
                    If vm.getT421_置換対象が見積もりの時(strKijyunT421, strM823, _lstTankahyoMeisai, _lstKisoTanka, _lstJyokenMeisai, _dic設定) = False Then
                        If gintautotan = -1 Then
                            btnCancel_sub("cancel")
                            Exit Sub
                        End If
                    End If
                    If _intdebug = 1 Then MessageBox.Show("2")

                    vm.学習情報書戻_T421_Gaku(_lstJyokenMeisai, _dic設定, _lstKisoTanka)   'add20181217

                    vm.Henko_Tnkahyo(_lstTankahyoHyodai, _lstTankahyoMeisai, CheckBox_ＩＣＴ活用.IsChecked, _lstKisoTanka _
                                 , _lstJyokenMeisai, _dic設定)
                    割増_損耗費引継ぎ_準備("")
                    If gintautotan = -2 Then
                        gintautotan = 0
                        btnCancel_sub("cancel")
                        Exit Sub
                    End If
                    vm.Henko_Hensu(_lstTankahyoHensu, _lstJyoken)
                    Henko_Jyoken()
                    Disp_dgr()

                    Dim _dicT809 As New Dictionary(Of String, String)
                    Dim clJencode As New H2_SP_JyokenJIdo

                    'SekoP_MeisaiYomikomi　(施工パッケージ明細を読み込みを行っているだけなので　_dicT809FがFalseになる処理はない　→条件選択から何も読み込まないとFalseになるはず。　これは置換対象のデータがないという意味？
                    If Not clJencode.Yomikomi_SekoP_Meisai(_dicT809, _lstTankahyoMeisai, _dic設定) Then
                        MessageBox.Show("施工パッケージ明細データ読込(SekoP_MeisaiYomikomi)に失敗しました")
                    End If

                    'Mainであれば、以下の二つの処理は不要 ※自動計上でない場合の処理 条件設定で行う処理のはず
                    If gintautotan_新規 = -1 Then
                        If Not clJencode.条件引継ぎによる自動置換(_dicT809, _lstTankahyoMeisai, _lstJyoken, TabControl1, dgrMeisai, _lstKisoTanka, gdict424, _resultMode, _dic設定, _lstJyokenMeisai) Then
                            MessageBox.Show("条件引継ぎによる自動置換に失敗しました")
                        End If
                        If _resultMode = "chikan" Then
                            _intClose = 1
                            Me.Close()
                            Exit Sub
                        End If
                    End If
                    ' A "再計算" result repeats the surcharge preparation and its cancel check, then
                    ' clears the mode.
                    If _resultMode = "再計算" Then
                        割増_損耗費引継ぎ_準備("")
                        If gintautotan = -2 Then
                            gintautotan = 0
                            btnCancel_sub("cancel")
                            Exit Sub
                        End If
                        _resultMode = ""
                    End If

                    If _intdebug = 1 Then MessageBox.Show("3")

                    ' Cleared here so the check after the call sees only the specified-condition
                    ' replacement's own result.
                    _resultMode = ""
                    If Not clJencode.指定条件による自動置換(_dicT809, _lstTankahyoMeisai, _lstJyoken, TabControl1, dgrTikanMeisai, _lstKisoTanka, _lstJyokenMeisai, _resultMode, _dic設定, 0) Then
                        MessageBox.Show("基準明細との比較(SekoP_MeisaiYomikomi)に失敗しました")
                    End If
                    ObjDic.ValueSet(_dic設定, "指定条件による自動置換", "完了")
                    ' "chikan" here means replacement was stopped: the window closes and nothing
                    ' further runs.
                    If _resultMode = "chikan" Then '　置換中止
                        _intClose = 1
                        Me.Close()
                        Exit Sub
                    End If
                    割増_損耗費引継ぎ_準備("")    '割り増し　損耗費があるもの
                    If gintautotan = -2 Then
                        gintautotan = 0
                        btnCancel_sub("cancel")
                        Exit Sub
                    End If
                    _resultMode = ""

                    btnOK.IsEnabled = True
                    btnTokutan.IsEnabled = True
                    btnOK.Background = New SolidColorBrush(Colors.LemonChiffon)
                    btnOK.BorderBrush = New SolidColorBrush(Colors.Gray)
                    btnTokutan.Background = New SolidColorBrush(Colors.LemonChiffon)
                    btnTokutan.BorderBrush = New SolidColorBrush(Colors.Gray)

                    For index As Integer = 0 To 100
                        _strJyoken_Old(index) = _strJyoken(index)
                    Next
                    VB6jyoken()
                    If _intdebug = 1 Then MessageBox.Show("4")
                    ' A non-negative gintGamenNo picks which tab receives focus.
                    If gintGamenNo >= 0 Then
                        Dim objc_ As Object = Me.TabControl1.Items(gintGamenNo)
                        objc_.focus()
                    End If

                    Dim RetStr As String = vm.hosei_Hantei(_lstJyokenMeisai, _lstTankahyoMeisai, _dic設定, _strHacyusya)
                    hoseiretu_Cyousei(RetStr, _dic設定)

                    ' Formula, variable and header lists are emptied so HensuCal rebuilds them
                    ' from scratch.
                    _lstTankahyoShiki.Clear()
                    _lstTankahyoHensu.Clear()
                    _lstTankahyoHyodai.Clear()

                    vm.HensuCal("", _strHacyusya, _lstJyoken, _lstTankahyoHyodai, _lstTankahyoMeisai, _lstTankahyoShiki _
                         , _lstTankahyoHensu, _lstKisoTanka, _lstJyokenMeisai, _IsEnableItiranSentakuGakysyu, _strJyoken, _intMaxRow_Jyoken _
                         , _dicSelectedJoken, _dicHosei, _dicShiki_Hosei_Moji, _dicAtaiKijyun, _dicAtaiTiku, _dic設定 _
                         , gdic発注者別_基準単価)

                    ' Commit followed by cancel ends any edit still open on the detail grid.
                    dgrMeisai.CommitEdit()    'Edit change行但し取消（ボタン内容で変更）
                    dgrMeisai.CancelEdit()

                    VB6jyoken()
                    '   条件の絵をＡＣ０１条件選択以外の場合条件タブは表示しない　Add20181211_条件設定表示切り替えフラグ使用　Add20190409_無料26　
                    If gintjyoukentab = 1 AndAlso btnOK.IsEnabled = True Then
                        Dim objc__ As Object = Me.TabControl1.Items(1)
                        objc__.focus()
                    Else
                        Dim objc_2 As Object = Me.TabControl1.Items(0)
                        objc_2.focus()
                    End If

                    ' Titles are recomputed before the grids are redrawn and the units are
                    ' checked.
                    vm.jyokenItiranTitle(_lstJyoken, _lstJyokenMeisai, _lstKisoTanka, _lstTankahyoMeisai, _dic設定)
                    Disp_dgr()

                    Call 単価表明細_単位チェック(_lstTankahyoMeisai)   '単価表明細_単位チェック

                    Grid_条件check.Visibility = Visibility.Collapsed

                    If _dic設定("条件設定チェックフラグ").contains("使用する") = True Then
                    End If
                    ' Each key from Set_lstKisoTanka_各種 that matches exactly one base price has
                    ' its C014 and 比較単価 zeroed. C011=0 and C014=0 are also written into that
                    ' entry's tab-separated parameter string in gdicT010. Keys with no match or
                    ' several matches are left untouched.
                    Dim dicKisoT040 As New Dictionary(Of String, String)
                    vm.Set_lstKisoTanka_各種(dicKisoT040)
                    For Each kvp_ In dicKisoT040
                        Dim _List = vm.KisoKensaku(kvp_.Key, _lstKisoTanka, "", _dic設定)
                        If _List.Count = 1 Then
                            Dim dec_ As Decimal = 0
                            _List.First.C014 = dec_
                            _List.First.比較単価 = dec_
                            gdicT010(_List.First.dicNo) = skData.PrmSet(gdicT010(_List.First.dicNo), "C011=" & dec_.ToString, vbTab)
                            gdicT010(_List.First.dicNo) = skData.PrmSet(gdicT010(_List.First.dicNo), "C014=" & dec_.ToString, vbTab)
                        End If
                    Next

                    Me.Dispatcher.BeginInvoke(New Action(Sub() _blnDoubleClickF = True), System.Windows.Threading.DispatcherPriority.SystemIdle) 'Add20170925　条件選択の戻った場合に単価表も再表示するハズ？(詳細).

                ' 再計算 does no branch work and goes straight to the shared tail.
                Case "再計算"   '再計算

            End Select

            ' Nothing is checked first because Contains cannot be called on Nothing. "chikan", or
            ' any mode containing "syousai", ends processing here.
            If Not _resultMode Is Nothing Then
                If _resultMode = "chikan" Or _resultMode.Contains("syousai") Then
                    'chikanにより置換しますが呼び出されます。
                    Exit Sub
                End If
            End If

            ' Reset on every opening, and set again only outside new mode with exactly one header
            ' row. The first condition whose title contains "１日未満補正" decides. Its selection is
            ' widened before comparing, so a half-width "機械費、労務費のみ" still matches.
            CheckBox_１日未満補正.IsChecked = False
            If gstrMode <> "新規" AndAlso _lstTankahyoHyodai.Count = 1 Then
                Dim strCheckBox_ As String = ""
                For Each _jyokenMe As Jyoken_Meisai In _lstJyokenMeisai
                    If _jyokenMe.タイトル.Contains("１日未満補正") Then
                        strCheckBox_ = _jyokenMe.選択条件.Trim
                        Exit For
                    End If
                Next
                If strCheckBox_.Contains("全ての費用") OrElse StrConv(strCheckBox_, VbStrConv.Wide).Contains(StrConv("機械費、労務費のみ", VbStrConv.Wide)) OrElse strCheckBox_.Contains("材料費のみ") Then
                    CheckBox_１日未満補正.IsChecked = True
                    _dic設定("１日未満補正自動設定機能使用フラグ") = "する"
                End If
            End If

            ' Names, specifications and units are redisplayed before the header name text is built
            ' from them, and the grid redraw then shows both.
            Dim cl_ = vm.名称_規格_単位_再表示(gdicGakusyu, _lstTankahyoMeisai, gdicT040, _lstKisoTanka, _lstJyokenMeisai, _dic設定)
            vm.Make_MeisyoKikaku(_lstTankahyoHyodai, _lstJyokenMeisai, _lstTankahyoMeisai, _dic設定)
            Disp_dgr()

            Dim IntStartData As Integer = -1
            ' A numeric "条件開始行" whose row has a non-blank title is used once. It is removed from
            ' _dic設定 and the condition tab is selected. For example, "3" with a titled row 3 gives
            ' IntStartData 3. The value must be a valid index into _lstJyokenMeisai. Negative or
            ' non-numeric values leave IntStartData at -1.
            If _dic設定.ContainsKey("条件開始行") AndAlso IsNumeric(_dic設定("条件開始行")) Then
                IntStartData = CInt(_dic設定("条件開始行"))
                If IntStartData > -1 AndAlso Not String.IsNullOrWhiteSpace(_lstJyokenMeisai(IntStartData).タイトル) Then
                    _dic設定.Remove("条件開始行")
                    TabControl1.SelectedIndex = 1
                Else
                    IntStartData = -1
                End If
            Else
                IntStartData = -1
            End If

            ' Automatic accumulation always ends here. An enabled OK means "成功" and "ok", anything
            ' else "失敗" and "cancel", and the window then closes.
            If _dic設定("自動積み上げ") = "する" Then
                If btnOK.IsEnabled = True Then
                    _dic設定("自動積み上げ") = "成功"
                    _resultMode = "ok"
                Else
                    _dic設定("自動積み上げ") = "失敗"
                    _resultMode = "cancel"
                End If
                _intClose = 1
                Me.Close()
                Exit Sub
            End If

            If gintautotan = -1 Or IntStartData > -1 Then
                ' In automatic mode with OK enabled the run counts as a success. When
                ' gintgakusyujoken is -1 the window stays open with _intClose 0, otherwise it
                ' closes.
                If gintautotan = -1 AndAlso btnOK.IsEnabled = True Then
                    '再計算 → gintautotan = 0 →　単価表得意基準すべてを再計算するとき、単価は変わらないが、補正はすべて変わった場合、OKになるが、そこから条件設定（中）
                    '再計算ボタンを押してから、単価表の再表示、OKとなってしまう???
                    _dic設定("自動積み上げ") = "成功"
                    _resultMode = "ok"
                    If gintgakusyujoken = -1 Then
                        _intClose = 0
                    Else
                        _intClose = 1
                        Me.Close()
                    End If
                    Exit Sub
                Else
                    ' Automatic mode is switched off unless gintgakusyujoken is -1. The condition
                    ' update is then deferred to SystemIdle, which also covers a start row with
                    ' gintautotan not at -1.
                    If gintgakusyujoken <> -1 Then
                        gintautotan = 0
                    End If
                    Me.Dispatcher.BeginInvoke(New Action(AddressOf jyokenKoushin), System.Windows.Threading.DispatcherPriority.SystemIdle)
                End If
            End If
            ' Menu items are added only when no earlier exit was taken.
            menuItem追加()

        Catch ex As Exception
            ' The message is written to both the event log and the file log. Throw rethrows the
            ' original exception with its stack trace.
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1) 'Add20181001015300
            Throw
        End Try
    End Sub

End Class
