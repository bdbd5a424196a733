' Runs the condition-selection step for one unit-price table, and prunes the global T055 condition
' list. Outside 再計算 mode, Renkei_実行 works out the under-one-day correction flags in gdic設定 from
' the pdf条件 text stored in gdicT040, the 歩掛年月 date and the table code. It then tailors and opens
' H2_JyokeSentaku and passes the dialog's result mode back through strResultMode. In 再計算 mode it
' calls vm.再計算 without any dialog and, in H2 mode, logs the orderer-name mapping. Both functions
' read and write shared module state such as gdic設定, gdicT040 and gdicT055.
Option Strict Off
Option Explicit On

Imports System.Globalization
Imports System.Runtime.InteropServices
Imports H2.Kihon.H2_ViewModelClass
Imports H2.Kiniri
Imports H2.Sekisan
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports Microsoft.Win32
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkConvert
Imports System.Windows
Imports System.Windows.Controls
Imports SkClasses.WPF.Windows.Controls
Imports SkClasses.Common.SkStringMath

Imports SkClasses.Common.SkPcMode
Imports SkClasses.Common.SkFile
Imports SekisanFiles

Partial Public Class H2_SP_Yobidashi
    Implements IDisposable

    ' 共通変数

#Region "引継データ"
#End Region

    ''' <summary>
    ''' 個別条件入力
    ''' </summary>
    ''' <remarks></remarks>
    Private Function Renkei_実行(ByRef strResultMode As String, strHacyusya As String) As Boolean
        ' Nothing converts to False for a Boolean, so the function reports failure unless the
        ' normal end at the bottom of the Try sets True.
        Renkei_実行 = Nothing
        Dim dlg As H2_JyokeSentaku = Nothing
        Try
            ''' 2024/03/21
            Const 直近年月 As Date = #4/1/2017#
            ' A ja-JP culture pinned to the Gregorian calendar; it is used below to parse 歩掛年月 for
            ' comparison with 直近年月 and 直近年月_04, and a value that cannot be parsed throws into the
            ' Catch.
            Dim jpCulture As New CultureInfo("ja-JP", False)
            jpCulture.DateTimeFormat.Calendar = New GregorianCalendar()

            Dim vm As New H2_ViewModelClass
            Dim dic As New Dictionary
            If _intdebug = 1 Then
                System.Windows.Forms.MessageBox.Show("5-1")
            End If
            Trace.WriteLine(Date.Now.ToString("2-0 yyyy/MM/dd/ HH:mm:ss:fff"))
            ' Every mode other than 再計算 takes the interactive path; 再計算 goes straight to the
            ' calculation in the Else branch.
            If gstrMode <> "再計算" Then
                dlg = New H2_JyokeSentaku
                If dlg Is Nothing Then dlg = New H2_JyokeSentaku
                Trace.WriteLine(Date.Now.ToString("2-1 yyyy/MM/dd/ HH:mm:ss:fff"))

                dic.ValueSet(gdic設定, "１日未満補正_条件", "")

                ' pdf条件 sits two levels deep: M900 is a tab-separated entry of gdicT040("T040_0"),
                ' and pdf条件 is a parameter inside that M900 value.
                Dim strT040_T900_pdf条件 As String = skData.PrmGet(skData.PrmGet(gdicT040("T040_0"), "M900", vbTab), "pdf条件")
                ''' 2024/09/01
                Dim strT040_T900_pdf条件_変更 As String
                ' For 広島市, the wording 全て計上 is rewritten to 全ての費用, which is one of the words the
                ' flag check below looks for. The changed text is written into M900 and then back
                ' into T040_0, so later readers see the same pdf条件.
                If gdic設定("適用基準単価") = "広島市" AndAlso strT040_T900_pdf条件.Contains("全て計上") Then
                    strT040_T900_pdf条件_変更 = skData.PrmGet(gdicT040("T040_0"), "M900", vbTab)
                    strT040_T900_pdf条件 = skData.KeywordHenkanToWord(skData.skReplace(strT040_T900_pdf条件, "全て計上", "全ての費用"))
                    strT040_T900_pdf条件_変更 = skData.PrmSet(strT040_T900_pdf条件_変更, "pdf条件=" & strT040_T900_pdf条件)
                    gdicT040("T040_0") = skData.PrmSet(gdicT040("T040_0"), "M900=" & strT040_T900_pdf条件_変更, vbTab)
                End If

                ''' 2024/03/11
                Dim str１日未満補正解除指定機能使用フラグ As String = gdic設定("１日未満補正解除指定機能使用フラグ").ToString.Trim
                ' Correction is kept only if pdf条件 contains one of the configured flags or one of
                ' the three fixed words appended to them. For example, a setting "X" gives the
                ' candidates X, 全ての費用, 労務費のみ and 材料費のみ. A match clears the initial value; no match
                ' switches automatic setting to しない. If either string is blank, nothing changes.
                If Not String.IsNullOrWhiteSpace(str１日未満補正解除指定機能使用フラグ) AndAlso Not String.IsNullOrWhiteSpace(strT040_T900_pdf条件) Then
                    Dim blnExist As Boolean = False
                    For Each strFlag As String In Split(str１日未満補正解除指定機能使用フラグ & ",全ての費用,労務費のみ,材料費のみ", ",")
                        If Not String.IsNullOrWhiteSpace(strFlag) AndAlso Not String.IsNullOrWhiteSpace(strT040_T900_pdf条件) AndAlso strT040_T900_pdf条件.Contains(strFlag) Then
                            blnExist = True
                            gdic設定("１日未満補正初期値") = ""
                            Exit For
                        End If
                    Next
                    If Not blnExist Then
                        gdic設定("１日未満補正自動設定機能使用フラグ") = "しない"
                    End If
                End If
                ''' 2024/03/21
                If Date.Parse(CStr(gdic設定("歩掛年月")), jpCulture) < 直近年月 Then
                    gdic設定("１日未満補正自動設定機能使用フラグ") = "しない"
                End If
                ''' 2024/09/01
                Const 直近年月_04 As Date = #4/1/2018#
                If gdic設定("適用基準単価") = "広島市" AndAlso Date.Parse(CStr(gdic設定("歩掛年月")), jpCulture) < 直近年月_04 Then
                    gdic設定("１日未満補正自動設定機能使用フラグ") = "しない"
                End If
                ' Contains("する") matches する and the 有効にする_ values but not しない, so a flag cleared
                ' above skips this block and the panel is collapsed.
                If gdic設定("１日未満補正自動設定機能使用フラグ").contains("する") Then
                    Dim _clsPlogicSekoP As New H2_SP_Data
                    ' Per-table correction conditions for the current settings, looked up by
                    ' gstr単価表コード.
                    Dim _dic施工P１日未満補正コードリスト_2017 As Dictionary(Of String, String) = _clsPlogicSekoP.施工P１日未満補正コードリスト_2017(gdic設定)
                    ' Automatic setting survives only if pdf条件 and the release-flag setting are
                    ' both non-blank, or the current table code is in the list; otherwise the
                    ' panel is hidden and the flag forced to しない.
                    If (Not String.IsNullOrWhiteSpace(strT040_T900_pdf条件) AndAlso Not String.IsNullOrWhiteSpace(str１日未満補正解除指定機能使用フラグ)) _
                        OrElse (Not IsNothing(_dic施工P１日未満補正コードリスト_2017) AndAlso _dic施工P１日未満補正コードリスト_2017.ContainsKey(gstr単価表コード)) Then
                        ' With gintautotan at -1, the flag becomes 有効にする_条件確定 with 全ての費用 as the
                        ' initial value. The exception is when some gdict427 entry already has
                        ' A011 equal to １日未満補正 or 費用の内訳; the flag then keeps its earlier value.
                        If gintautotan = -1 Then
                            Dim blnExist As Boolean = False
                            For Each item In gdict427
                                If skData.PrmGet(item.Value, "A011", vbTab).Trim = "１日未満補正" OrElse skData.PrmGet(item.Value, "A011", vbTab).Trim = "費用の内訳" Then

                                    blnExist = True
                                    Exit For
                                End If
                            Next
                            If blnExist = False Then

                                gdic設定("１日未満補正自動設定機能使用フラグ") = "有効にする_条件確定"
                                gdic設定("１日未満補正初期値") = "全ての費用"
                            End If
                        End If

                        ''' 2024/03/11
                        If _dic施工P１日未満補正コードリスト_2017.ContainsKey(gstr単価表コード) AndAlso Not String.IsNullOrWhiteSpace(_dic施工P１日未満補正コードリスト_2017(gstr単価表コード)) Then
                            dic.ValueSet(gdic設定, "１日未満補正_条件", _dic施工P１日未満補正コードリスト_2017(gstr単価表コード))
                        End If

                        ' Only the two 有効にする_ values hide the manual panel; any other value
                        ' containing する shows the panel and stores しない.
                        If gdic設定("１日未満補正自動設定機能使用フラグ") = "有効にする_条件確定" OrElse gdic設定("１日未満補正自動設定機能使用フラグ") = "有効にする_条件未確定" Then
                            dlg.StackPanel_１日未満補正.Visibility = Visibility.Collapsed
                        Else
                            dlg.StackPanel_１日未満補正.Visibility = Visibility.Visible
                            gdic設定("１日未満補正自動設定機能使用フラグ") = "しない"
                        End If
                    Else
                        dlg.StackPanel_１日未満補正.Visibility = Visibility.Collapsed
                        gdic設定("１日未満補正自動設定機能使用フラグ") = "しない"
                    End If
                Else
                    dlg.StackPanel_１日未満補正.Visibility = Visibility.Collapsed
                    gdic設定("１日未満補正自動設定機能使用フラグ") = "しない"
                End If
                If gintautotan = -1 Then
                    dlg.btnTokutan.Visibility = Visibility.Hidden
                End If
                If gstrMode = "変更" Then

                    gintautotan = 0
                End If
                If gintSyanaiMode = 1 Then
                    '社内運用モード
                    dlg.CheckBox1.Visibility = Visibility.Visible
                    dlg.Button_設定.Visibility = Visibility.Visible
                Else
                    dlg.CheckBox1.Visibility = Visibility.Collapsed
                    dlg.Button_設定.Visibility = Visibility.Collapsed
                End If
                ' EH公土研 mode hides the explanation, print, output and registered-price controls,
                ' fixes gintjyoukensentaku at 2 and sets the condition-based detail-replacement
                ' flag to 1. The other branch shows those controls but leaves the replacement flag
                ' and gintjyoukensentaku untouched.
                If gblnEH公土研 Then
                    dlg.Grid_Setumei.Visibility = Visibility.Collapsed
                    dlg.Button_置換.Content = "明細の置換"
                    dlg.stpJyoken.Visibility = Visibility.Collapsed
                    gintjyoukensentaku = 2
                    gdic設定("条件指定による明細自動置換機能使用フラグ") = 1 '' 2024/10/25
                    dlg.TextBlock_説明_条件.Visibility = Visibility.Collapsed
                    dlg.Border_印刷タブ表示幅.Visibility = Visibility.Collapsed
                    dlg.Border_条件出力.Visibility = Visibility.Collapsed
                    dlg.Border_計算式出力.Visibility = Visibility.Collapsed
                    dlg.TabItem出力.Visibility = Visibility.Collapsed
                    dlg.Button_出力.Visibility = Visibility.Collapsed
                    dlg.TextBlock_全登録単価説明.Visibility = Visibility.Collapsed
                    dlg.CheckBox_登録単価.Visibility = Visibility.Collapsed
                Else

                    dlg.Grid_Setumei.Visibility = Visibility.Visible
                    dlg.TabItem出力.Visibility = Visibility.Visible
                    dlg.Border_印刷タブ表示幅.Visibility = Visibility.Visible
                    dlg.Border_条件出力.Visibility = Visibility.Visible
                    dlg.Border_計算式出力.Visibility = Visibility.Visible
                    dlg.CheckBox_登録単価.Visibility = Visibility.Visible
                End If

                ' In both modes the PDF detail buttons and list panels are collapsed while their
                ' grid, text and note counterparts are shown.
                dlg.Button_発注図書明細.Visibility = Visibility.Collapsed
                dlg.Button_発注図書明細_明細.Visibility = Visibility.Collapsed
                dlg.StackPanel_Pdf明細一覧.Visibility = Visibility.Collapsed
                dlg.StackPanel_Pdf明細一覧_明細.Visibility = Visibility.Collapsed

                dlg.GcSpreadGrid_Pdf明細一覧.Visibility = Visibility.Visible
                dlg.GcSpreadGrid_Pdf明細一覧_明細.Visibility = Visibility.Visible
                dlg.TextBlock_Pdf明細一覧_明細.Visibility = Visibility.Visible
                dlg.TextBlock_Pdf明細一覧.Visibility = Visibility.Visible
                dlg.Grid_Pdf明細.Visibility = Visibility.Visible
                dlg.Grid_Pdf明細_明細.Visibility = Visibility.Visible
                dlg.TextBlock_Pdf明細一覧_注意.Visibility = Visibility.Visible
                dlg.TextBlock_Pdf明細一覧_明細_注意.Visibility = Visibility.Visible

                ' The setting is a comma list of 区分:種類 pairs, and only the pair whose first part
                ' is 特別単価表 is used. Its second part becomes the special-table button caption; for
                ' example, "特別単価表:特単" captions the button 特単. Entries without a colon are skipped.
                If gdic設定("明細種類機能") = "有効にする" Then
                    '明細区分毎_明細種類_初期値に従って設定する。
                    Dim listMs1_OR As List(Of String) = Split(gdic設定("明細区分毎_明細種類_初期値"), ",").ToList
                    For Each strOR As String In listMs1_OR
                        If Not String.IsNullOrWhiteSpace(strOR) AndAlso Split(strOR, ":").Count > 1 Then
                            If Split(strOR, ":")(0).Trim = "特別単価表" Then
                                dlg.btnTokutan.Content = Split(strOR, ":")(1)
                            End If
                        End If
                    Next
                End If

                If _intdebug = 1 Then
                    System.Windows.Forms.MessageBox.Show("6-1")
                End If
                If gdic設定("条件リスト改行") = "使用する" Then
                    dlg.CheckBox_２段表示.IsChecked = True
                End If

                Dim str文字調整 As String = gdic設定("フォントサイズ変更機能使用フラグ")
                skData.ParameterCenter属性名配列(str文字調整)

                ' Font sizes and row heights for the condition combo list and grid; each working
                ' value is read back from its _初期値 key through ValueGet, with a literal fallback.
                dic.ValueSet(gdic設定, "条件コンボリスト_フォントサイズ_初期値", "12")
                dic.ValueSet(gdic設定, "条件コンボリスト_行の高さ_初期値", "21")
                dic.ValueSet(gdic設定, "条件グリッド_フォントサイズ_初期値", "12")
                dic.ValueSet(gdic設定, "条件グリッド_行の高さ_初期値", "26")
                dic.ValueSet(gdic設定, "条件コンボリスト_フォントサイズ", dic.ValueGet(gdic設定, "条件コンボリスト_フォントサイズ_初期値", "12"))
                dic.ValueSet(gdic設定, "条件コンボリスト_行の高さ", dic.ValueGet(gdic設定, "条件コンボリスト_行の高さ_初期値", "21"))
                dic.ValueSet(gdic設定, "条件グリッド_フォントサイズ", dic.ValueGet(gdic設定, "条件グリッド_フォントサイズ_初期値", "12"))
                dic.ValueSet(gdic設定, "条件グリッド_行の高さ", dic.ValueGet(gdic設定, "条件グリッド_行の高さ_初期値", "28"))

                ' The orderer-condition font size starts at 12 in EH公土研 mode and at 10 otherwise.
                If gblnEH公土研 Then
                    dic.ValueSet(gdic設定, "発注者条件_フォントサイズ_初期値", "12")
                    dic.ValueSet(gdic設定, "発注者条件_フォントサイズ", dic.ValueGet(gdic設定, "発注者条件_フォントサイズ_初期値", "12"))
                Else
                    dic.ValueSet(gdic設定, "発注者条件_フォントサイズ_初期値", "10")
                    dic.ValueSet(gdic設定, "発注者条件_フォントサイズ", dic.ValueGet(gdic設定, "発注者条件_フォントサイズ_初期値", "10"))
                End If
                dic.ValueSet(gdic設定, "単価表_表題_フォントサイズ_初期値", "11")
                dic.ValueSet(gdic設定, "単価表_明細_フォントサイズ_初期値", "11")
                dic.ValueSet(gdic設定, "単価表_表題_フォントサイズ", dic.ValueGet(gdic設定, "単価表_表題_フォントサイズ_初期値", "11"))
                dic.ValueSet(gdic設定, "単価表_明細_フォントサイズ", dic.ValueGet(gdic設定, "単価表_明細_フォントサイズ_初期値", "11"))

                If gblnEH公土研 Then
                    dic.ValueSet(gdic設定, "単価表_登録単価_フォントサイズ_初期値", "12")
                    dic.ValueSet(gdic設定, "単価表_登録単価_フォントサイズ", dic.ValueGet(gdic設定, "単価表_登録単価_フォントサイズ_初期値", "10"))
                Else

                    dic.ValueSet(gdic設定, "単価表_登録単価_フォントサイズ_初期値", "10")
                    dic.ValueSet(gdic設定, "単価表_登録単価_フォントサイズ", dic.ValueGet(gdic設定, "単価表_登録単価_フォントサイズ_初期値", "10"))
                End If
                If _intdebug = 1 Then
                    System.Windows.Forms.MessageBox.Show("6-2")
                End If
                ''''2022/04/20
                vm.setフォントサイズ(gdic設定, dlg.dgrJyoken)

                Dim ft As New FontSizeConverter
                ' FontSizeConverter turns the point string into WPF device-independent pixels, so
                ' a setting of 12 becomes "12pt" and then 16. Zero or a negative setting leaves
                ' the size defined in the dialog.
                If gint発注者条件_フォントサイズ > 0 Then
                    dlg.TextBox_pdf条件.FontSize = ft.ConvertFromString(gint発注者条件_フォントサイズ & "pt")
                End If
                If _intdebug = 1 Then
                    System.Windows.Forms.MessageBox.Show("6-3")
                End If

                Trace.WriteLine(Date.Now.ToString("1-1 yyyy/MM/dd/ HH:mm:ss:fff"))

                ' The dialog reads its settings from _dic設定, so changes to gdic設定 that the dialog
                ' must see belong above this line.
                dlg._dic設定 = gdic設定
                ' When 自動積み上げ is する, Kaishi runs on the collapsed window and ShowDialog is never
                ' called; the _resultMode it leaves is read below in the same way.
                If gdic設定("自動積み上げ") = "する" Then
                    dlg.Visibility = Visibility.Collapsed
                    dlg.Kaishi(strHacyusya)
                Else
                    If _intdebug = 1 Then
                        System.Windows.Forms.MessageBox.Show("6-4")
                    End If
                    Dim skfile1 As New SkFile

                    dlg._strHacyusya = strHacyusya
                    ' Kaishi is called here only while the window is still Hidden; otherwise the
                    ' dialog is shown without calling it here.
                    If dlg.Visibility = Visibility.Hidden Then dlg.Kaishi(strHacyusya)
                    dlg.Visibility = Visibility.Visible

                    dlg.ShowDialog()
                    ' Learned-condition values are taken only when gintgakusyujoken is non-zero
                    ' and the dialog closed with ok.
                    If gintgakusyujoken <> 0 Then
                        If dlg._resultMode = "ok" Then
                            _strgakusyujyoken = dlg.GetGakusyuJyokenValue()
                        End If
                    End If
                End If
                ' Detaches the condition grid from its items before the result is read and the
                ' dialog disposed.
                dlg.dgrJyoken.ItemsSource = Nothing

                If _intdebug = 1 Then
                    System.Windows.Forms.MessageBox.Show("6-5")
                End If
                strResultMode = dlg._resultMode
                ' On ok with gbln変更更新 set, the extra CSV text (after KeywordHenkanToWord) is
                ' stored in M900 as csvPlus, and today's date as yyyy/MM/dd is stored as 更新日. The
                ' nested write is the same one used for pdf条件.
                If strResultMode = "ok" And gbln変更更新 Then
                    Dim strT040_T900 As String = skData.PrmGet(gdicT040("T040_0"), "M900", vbTab)
                    strT040_T900 = skData.PrmSet(strT040_T900, "csvPlus=" & skData.KeywordHenkanToWord(_strCSV追加))
                    strT040_T900 = skData.PrmSet(strT040_T900, "更新日=" & Format(Date.Now, "yyyy/MM/dd"))
                    gdicT040("T040_0") = skData.PrmSet(gdicT040("T040_0"), "M900=" & strT040_T900, vbTab)
                End If

                dlg.Dispose()
                ' Clearing the reference keeps the Catch from disposing the dialog a second time
                ' if a later step throws.
                dlg = Nothing
            Else
                Dim _kamoku() As String
                ' Work arrays of 101 slots (indices 0 to 100) and empty lists; they are handed to
                ' vm.再計算 together with the fixed values 15 and 20 and the shared settings.
                ReDim _kamoku(100)

                Dim strHyoka(100) As String

                Dim lstJyoken As New List(Of H2Classes.Model.JyokenClass) '条件項目データリスト
                '2018/02/13
                Dim lsMs2_要素 As New List(Of Jyoken_Meisai)    '明細要素データリスト
                Dim lstTankahyou_Meisai As New List(Of Tankahyou_Meisai)        '単価表明細データリスト
                Dim lstTanka_Shiki As New List(Of Tankahyou_Shiki)           '単価表式データリスト
                Dim lstTanka_Hensu As New List(Of Tankahyou_Hensu)          '単価表変数データリスト
                Dim lstTanka_HyoDai As New List(Of Tankahyou_Hyodai)         '単価表表題データリスト

                Dim intShouryaku As Integer = 20             '省略フラグ
                Dim intTaniClick As Integer = 15

                Dim lstKisoTanka As New List(Of KisoTanka)

                Dim dicAtaiKijyun As New Dictionary(Of String, Decimal)
                Dim dicAtaiTiku As New Dictionary(Of String, String)
                Dim blnShoruyaku As Boolean = Nothing                           '省略されたらTrueになります

                vm.再計算(lstTanka_HyoDai, lstTankahyou_Meisai, intTaniClick, intShouryaku, _kamoku, lstJyoken, lstTanka_Shiki, lstTanka_Hensu, lsMs2_要素, lstKisoTanka, strHacyusya, blnShoruyaku, dicAtaiKijyun, gdicSelectedJoken, dicAtaiTiku, _dicAtaiKijyun, _dicAtaiTiku, gdic設定, gstr条件_発注者, gdic発注者別_基準単価, _strCSV追加)

                ''' 2024/02/02
                Dim clsJyokenJIdo As New H2_SP_JyokenJIdo

                Dim dic発注者名称対応 As New Dictionary(Of String, String)
                ' The orderer-name mapping is written to 発注者名称対応.Log only in H2 mode, and only
                ' when Yomikomi_SekoP_Meisai returns True after filling it.
                If gblnH2Mode AndAlso clsJyokenJIdo.Yomikomi_SekoP_Meisai(dic発注者名称対応, lstTankahyou_Meisai, gdic設定) Then
                    Dim skFile1 As New SkFile
                    For Each item In dic発注者名称対応
                        ' Only mapping keys of at most two characters are logged. Each becomes one
                        ' tab-separated row whose seven columns line up with strHed; for example,
                        ' CT_A001 goes under 標準コード and 発注_名称 under 発注者名称.
                        If item.Key.Length <= 2 Then
                            Dim strCT_A001 As String = skData.PrmGet(item.Value, "CT_A001")
                            Dim strCT_A011 As String = skData.PrmGet(item.Value, "CT_A011")
                            Dim strCT_A012 As String = skData.PrmGet(item.Value, "CT_A012")
                            Dim strCT_A014 As String = skData.PrmGet(item.Value, "CT_A014")
                            Dim str発注_名称 As String = skData.PrmGet(item.Value, "発注_名称")
                            Dim str発注_規格 As String = skData.PrmGet(item.Value, "発注_規格")
                            Dim strA6_A7_A8 As String = skData.PrmGet(item.Value, "A6_A7_A8")
                            Dim strHed As String = "標準コード" & vbTab & "発注者名称" & vbTab & "発注者規格" & vbTab & "標準名称" & vbTab & "標準規格" _
                                                    & vbTab & "標準単位" & vbTab & "A6_A7_A8"

                            Dim Csv As String = strCT_A001 & vbTab & str発注_名称 & vbTab & str発注_規格 & vbTab & strCT_A011 & vbTab & strCT_A012 _
                                                & vbTab & strCT_A014 & vbTab & strA6_A7_A8

                            vm.条件照合ログ出力("施工P", gstr単価表コード, gstr単価表名, Csv, "", strHed,
                                      "発注者名称対応.Log")

                        End If
                    Next

                End If

            End If
            If _intdebug = 1 Then
                System.Windows.Forms.MessageBox.Show("7-1")
            End If
            Renkei_実行 = True

        Catch ex As Exception
            ' Disposes a dialog that was still open when the failure happened; on the normal path
            ' it has already been disposed and set to Nothing.
            If dlg IsNot Nothing Then dlg.Dispose()
            ' In 再計算 mode the exception goes unchanged to the caller. Only the interactive path
            ' logs it to the event and file logs, shows a message box and returns False.
            If gstrMode = "再計算" Then Throw
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            System.Windows.Forms.MessageBox.Show(ex.Message, "Renkei_実行　に失敗しました")
            Renkei_実行 = False
        End Try
    End Function

    ''' <summary>
    ''' All edits go to the global gdicT055, and the argument is returned as passed. Keys are read
    ''' as a prefix plus a five-character tail whose last four characters are digits. Entries ending
    ''' in 000 may carry a leading × in their value.
    ''' </summary>
    Private Function dicT055_一覧削除(dicT055 As Dictionary(Of String, String)) As Dictionary(Of String, String)
        Try
            Dim dic As New Dictionary
            Dim vm As New H2_ViewModelClass
            Dim dic有効キー As New Dictionary(Of String, String)
            Dim dicT055_Copy As Dictionary(Of String, String)
            Dim dicKisoTanka As Dictionary(Of String, String)
            Dim blnタイヤ損耗費 As Boolean
            Dim strタイヤ損耗費 As String
            Dim str属性名() As String

            ' The first pass collects valid prefixes. A key such as "K12_1000" is longer than 5,
            ' its last four characters are numeric and its last three are zero, so it gives prefix
            ' "K12". That prefix is valid if the entry's value does not start with ×.
            If gdicT055.Count > 0 Then
                For Each item In gdicT055
                    If item.Key.Length > 5 AndAlso IsNumeric(item.Key.Substring(item.Key.Length - 4)) AndAlso CInt(item.Key.Substring(item.Key.Length - 3)) = 0 Then
                        Dim strKey As String = item.Key.Substring(0, item.Key.Length - 5)
                        If Not item.Value.Trim.StartsWith("×") AndAlso Not dic有効キー.ContainsKey(strKey) Then
                            dic有効キー.Add(strKey, "")
                        End If
                    End If
                Next
            End If

            ' The loop walks a copy because it removes entries from gdicT055, and removing from
            ' the dictionary being enumerated would throw.
            dicT055_Copy = New Dictionary(Of String, String)
            dic.dicCopy(dicT055_Copy, gdicT055)
            dicKisoTanka = New Dictionary(Of String, String)
            ' An entry whose code part (text after the first five characters, up to the first
            ' underscore) appears in dicKisoTanka is never removed by the next loop.
            vm.Set_lstKisoTanka_各種(dicKisoTanka)

            For Each item In dicT055_Copy
                Dim strKey As String = item.Key.Substring(0, item.Key.Length - 5)
                ' EH公土研 mode touches only entries with invalid prefixes. Those not found in
                ' dicKisoTanka are removed; when the material-combo flag is 全て使用する, only their
                ' ×-marked 000 entries are removed. Surviving 000 entries have the × stripped.
                If gblnEH公土研 Then
                    If Not dic有効キー.ContainsKey(strKey) Then
                        If item.Key.Length > 5 AndAlso Not dicKisoTanka.ContainsKey(Split(item.Key.Substring(5), "_")(0)) Then
                            If gdic設定("材料の条件コンボリスト追加機能使用フラグ") = "全て使用する" Then
                                If item.Key.EndsWith("000") AndAlso Not String.IsNullOrWhiteSpace(item.Value) AndAlso item.Value.Trim.StartsWith("×") Then
                                    gdicT055.Remove(item.Key)
                                    Continue For
                                End If
                            Else
                                gdicT055.Remove(item.Key)
                                Continue For
                            End If
                        End If
                        If item.Key.Length > 5 AndAlso IsNumeric(item.Key.Substring(item.Key.Length - 4)) AndAlso item.Key.EndsWith("000") AndAlso item.Value.Trim.StartsWith("×") Then
                            gdicT055(item.Key) = skData.skReplace(item.Value, "×", "")
                        End If
                    End If
                ElseIf item.Key.Length > 5 AndAlso IsNumeric(item.Key.Substring(item.Key.Length - 4)) AndAlso CInt(item.Key.Substring(item.Key.Length - 3)) = 0 AndAlso item.Value.Trim.StartsWith("×") Then
                    gdicT055(item.Key) = skData.skReplace(item.Value, "×", "")
                End If
            Next

            ' Copies gdicT055 again before the tyre loop, which also removes from gdicT055 while
            ' enumerating the copy.
            dic.dicCopy(dicT055_Copy, gdicT055)

            blnタイヤ損耗費 = False
            strタイヤ損耗費 = CStr(gdic設定("タイヤ損耗費選択機能使用フラグ"))
            str属性名 = skData.ParameterCenter属性名配列(strタイヤ損耗費)
            ' The tyre-wear setting is a |-separated list of parameter entries; the コード each gives
            ' for the current 歩掛年月 is compared with the current table code.
            For Each strParam As String In Split(strタイヤ損耗費, "|")
                If gstr単価表コード.Trim = skData.ParameterCenter値取出(CStr(gdic設定("歩掛年月")), strParam, str属性名, "コード").Trim Then
                    blnタイヤ損耗費 = True
                End If
            Next
            ' When no entry matches this table, every gdicT055 entry whose key contains one of the
            ' four fixed codes below is removed.
            If Not blnタイヤ損耗費 Then
                For Each item In dicT055_Copy
                    For Each strCode As String In Split("D060900010751000000000,D060900010754000000000,D060900010757000000000,D060900010758000000000", ",")
                        If item.Key.Contains(strCode) Then
                            gdicT055.Remove(item.Key)
                        End If
                    Next
                Next
            End If

            dicT055_一覧削除 = dicT055
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            System.Windows.Forms.MessageBox.Show(ex.Message, "dicT055_一覧削除")
            ' On failure the error is logged and shown, and the argument is still returned;
            ' gdicT055 keeps whatever changes were made before the exception.
            dicT055_一覧削除 = dicT055
        End Try
    End Function

End Class
