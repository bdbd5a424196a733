' The code sets up the print window. kaishi first settles the display scale factor and creates the
' Work and Preview folders. It then picks the preview page-movement setting from the
' parameter-center values in _dic定数, loads design-document data and form definitions through the
' view models, and sets up the ribbon, pattern combo boxes and tabs for the chosen pattern.
' _intKaishiF is 1 only while the main Try block runs, because the Finally block always sets it
' back to 0. Getディスプレイ拡大率 returns 0 whenever it cannot read the scale, and kaishi turns that into
' 1. KilaKeshikomi empties the dataset tables and shared dictionaries that kaishi and the view
' models fill.
Option Explicit On

Imports System.Windows
Imports H2Classes.Model
Imports SkClasses.Common
Imports SkClasses.Common.DataTableChange
Imports SkClasses.Common.SkFile
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF.Windows.SpreadGrid
Imports H2Classes.Win.SKPDFViewer
Imports System.Windows.Media.TextFormatting
Imports GrapeCity.Windows.SpreadGrid
Imports Windows = System.Windows
Imports H2Classes.Win.Paging
Imports System.IO
Imports H2Classes.ViewModel
Imports SkClasses.WPF.Common
Imports Microsoft.Windows.Controls.Ribbon
Partial Public Class H2_Insatu
    Inherits System.Windows.Window

    Function kaishi(strMode As String) As Boolean

        'ディスプレイ拡大率取得
        If Me.Visibility = Windows.Visibility.Visible Then
            ' A stored value of -1 skips the measurement and stays -1. Otherwise the window's
            ' current scale replaces it, and a failed read (0) falls back to 1.0 with a warning.
            If gdbl拡大率 <> -1 Then
                gdbl拡大率 = Getディスプレイ拡大率()
                If gdbl拡大率 = 0 Then
                    gdbl拡大率 = 1
                    myFilelog.Append("ディスプレイ拡大率を取得できませんでした。拡大率を1.0にします。", EventLogEntryType.Warning, 0)
                End If
            End If
        Else
            ' A hidden window is not measured. Only a zero value is forced to 1, so any other
            ' stored value, including -1, is kept.
            If gdbl拡大率 = 0 Then
                gdbl拡大率 = 1
            End If
        End If

        If myFilelog IsNot Nothing Then
            myFilelog.AppendWithMemoryWorkingSet64("[印刷開始]", EventLogEntryType.Information, 110)
        End If

        If _intDebug = 1 Then
            MessageBox.Show("①" & GC.GetTotalMemory(False).ToString())
        End If

        ' TryCast gives Nothing if the application property is missing or of another type. Any
        ' later use of Global_Variable inside the Try would then throw, and the Catch would return
        ' False.
        Global_Variable = TryCast(System.Windows.Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)

        Dim mySkFile As New SkClasses.Common.SkFile.SkFile

        ' With no constants loaded, the method returns before it resizes the window or sets
        ' _intKaishiF.
        If _dic定数.Count = 0 Then
            Return False
        End If

        ' Sizing is done only while _blnIntializedForm is false. For example, a 1920x1040 working
        ' area gives a 1728x936 window.
        If Not _blnIntializedForm Then

            'ウィンドウサイズを変更して表示する
            Me.Width = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width * 0.9
            Me.Height = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height * 0.9

            'ウィンドウを画面中央へで表示する
            Me.WindowStartupLocation = WindowStartupLocation.CenterScreen

        End If

        System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":初期化開始")

        Try


            Dim sd As New Dictionary
            ' This flag is raised inside the Try, so the Finally resets it on success, on failure
            ' and on an early return alike.
            _intKaishiF = 1

            sd.ValueSet(_dic定数, "最大工事番号", "30")

            Dim myImageFoldername() As String = {"Image"}
            Dim mySkFile_s As New SkClasses.Common.SkFile.SkFile

            Dim myWorkFoldername() As String = {"Work"}

            Dim ac As New H2Classes.ViewModel.ViewModel_Path
            ' The Work folder sits under the folder resolved for the product code. CreateDirectory
            ' does not fail when the folder already exists, and the same path is stored in all
            ' three work-path fields.
            gWorkPath = System.IO.Path.Combine(ac.getOEM_Registry_Name_Folder(Global_Protect.ProKubu), "Work")
            My.Computer.FileSystem.CreateDirectory(gWorkPath & "\")

            _strTemplateExcelFileWorkPath = gWorkPath
            gstrWorkExcelFileFullPath = gWorkPath
            _H2_Insatu_ViewModel1._strWorkExcelFileFullPath = gstrWorkExcelFileFullPath

            Dim myPreviewFoldername() As String = {"Preview"}

            ' The Preview path keeps a trailing backslash, so later code can append file names
            ' directly.
            Dim myPreviewPathA = System.IO.Path.Combine(ac.getOEM_Registry_Name_Folder(Global_Protect.ProKubu), "Preview") & "\"
            gPreviewPath = myPreviewPathA
            My.Computer.FileSystem.CreateDirectory(gPreviewPath)

            ''コード付替関連をコンボボックスから印刷ボタンへ移動 
            _H2_Insatu_ViewModel1.KengenCheck(Global_Variable.Program_Mode, CheckBox_CodeTukekae_Syanai)

            '基礎単価表示ボタンをオンに
            Me.CheckBox_KisotankaHyoji.IsChecked = True

            Me.RibbonTextBox_SyuturyokuSaki_Path.Text = _strOutputPath

            '''-------------------------------------------------------------------


            Dim ss As New SkClasses.Common.SkStringMath.SkStringData

            Dim _paramcSetteigi As String = "CT"


            '--- ADD 20240416 適用製品区分の引数を追加.START ---

            If Global_Protect.ProKubu = 0003 OrElse Global_Protect.ProKubu = 0009 _
                     OrElse Global_Protect.ProKubu = 0015 OrElse Global_Protect.ProKubu = 0018 Then

                ' For these product codes, 公土研 becomes "true", the output-function setting is
                ' forced to "PDF" in both constant dictionaries (only where the key already
                ' exists), and the product-class value to match becomes "EH" instead of "CT".
                sd.ValueSet(_dic定数, "公土研", "true")

                If _dic定数.ContainsKey("パラメータセンタ設定_優先順") AndAlso
                    _dic定数("パラメータセンタ設定_優先順").containskey("印刷等出力機能設定") = True Then
                    _dic定数("パラメータセンタ設定_優先順")("印刷等出力機能設定") = "PDF"
                End If

                If gdic定数.ContainsKey("パラメータセンタ設定_優先順") AndAlso
                    gdic定数("パラメータセンタ設定_優先順").containskey("印刷等出力機能設定") = True Then
                    gdic定数("パラメータセンタ設定_優先順")("印刷等出力機能設定") = "PDF"
                End If

                _paramcSetteigi = "EH"
            Else
                sd.ValueSet(_dic定数, "公土研", "false")
            End If

            ' The first value is a "|"-separated list of parameter entries, searched below. The
            ' second is compared with each entry's 適用基準単価 attribute.
            Dim prmSxsetteiGi As String = sd.valueGet2(_dic定数, "パラメータセンタ設定_優先順,印刷等出力機能設定,印刷機能設定")
            Dim prmKyuSxsekeisyo As String = sd.valueGet2(_dic定数, "パラメータセンタ設定_優先順,施工パッケージ設定,適用基準単価")

            Dim _歩掛年月prmName() As String = ss.ParameterCenter属性名配列(prmSxsetteiGi)
            Dim _プレビュー画面ページ移動方法 As String = ""

            ' The first entry starting with the page-movement name is kept whole. If none matches,
            ' the name stays "" and the lookups below receive an empty entry.
            For Each _prm As String In Split(prmSxsetteiGi, "|")
                If _prm.StartsWith("プレビュー画面ページ移動方法") = True Then
                    _プレビュー画面ページ移動方法 = _prm
                    Exit For
                End If
            Next

            ' All three attributes are read from the same entry, evaluated against the 歩掛年月
            ' constant. That key must exist, or the indexer throws into the Catch.
            Dim _プレビュー画面ページ移動方法値 As String = ss.ParameterCenter値取出(_dic定数("歩掛年月"), _プレビュー画面ページ移動方法, _歩掛年月prmName, "指定機能")
            Dim _適用基準単価 As String = ss.ParameterCenter値取出(_dic定数("歩掛年月"), _プレビュー画面ページ移動方法, _歩掛年月prmName, "適用基準単価")
            Dim _適用製品区分 As String = ss.ParameterCenter値取出(_dic定数("歩掛年月"), _プレビュー画面ページ移動方法, _歩掛年月prmName, "適用製品区分")

            '--- ADD 2020/03/13 ------------------------------------------
            If Not String.IsNullOrWhiteSpace(_適用基準単価) Then
                ' A non-blank base-price attribute that differs from the current setting cancels
                ' the page-movement value.
                If _適用基準単価 <> prmKyuSxsekeisyo Then
                    _プレビュー画面ページ移動方法値 = ""
                End If
            End If

            If Not String.IsNullOrWhiteSpace(_適用製品区分) Then
                ' Both sides are compared as narrow upper case, so a full-width "ｃｔ" matches the
                ' default "CT". A non-blank mismatch cancels the page-movement value.
                If StrConv(_適用製品区分, VbStrConv.Narrow).ToUpper <> _paramcSetteigi.ToUpper Then
                    _プレビュー画面ページ移動方法値 = ""
                End If
            End If
            '--- ADD 2020/03/13 ------------------------------------------


            sd.ValueSet(_dic定数, "プレビュー画面ページ移動方法", _プレビュー画面ページ移動方法値)
            ' Only this exact value turns off page-break scrolling and changes the hint to
            ' Shift+scroll. Any other value, including "", leaves both controls unchanged.
            If _プレビュー画面ページ移動方法値 = "マウススクロールによるページ移動をしない" Then
                CheckBox_改ページ.IsChecked = False
                TextBlock_マウススクロール説明.Text = "Shift+マウススクロール "
            End If

            '''-------------------------------------------------------------------

            Dim lstTaisyouKensaku As New List(Of AtaiProperty)

            ' The numeric IDs 1 to 4 pair with the tree-header display formats offered in the
            ' ribbon combo box.
            lstTaisyouKensaku.Add(New AtaiProperty(1, "コード:名称"))
            lstTaisyouKensaku.Add(New AtaiProperty(2, "名称/規格"))
            lstTaisyouKensaku.Add(New AtaiProperty(3, "コード:名称/規格"))
            lstTaisyouKensaku.Add(New AtaiProperty(4, "名称：[単位]単価"))

            RibbonComboBox_TreeHeder.ItemsSource = lstTaisyouKensaku

            _H2_Insatu_ViewModel1.Disp_Panel(0, Nothing, ScrollBar_Cyohyo, StackPanel_PageShitei,
                                             StackPanel_Syukusyaku, StackPanel_PreviewGaido,
                                             StackPanel_progress, TabControl0, TabControl1, _dicPageKomokuAll,
                                             StackPanel_ChyohyoPatern, CheckBox_Kosyubetu, ToggleButton_Hyojikirikae,
                                             GcSS_00, StackPanel_Statusbar, _dicItiranPageNo)

            RibbonToggleButton_PaternHenko.IsChecked = False

            ''-------------------------------------------------------------------------------

            System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":4初期画面表示")

            '帳票データ読込

            Dim _intSekeisyoNo1 As Integer = _intSekeisyoNo
            Dim SKdm設計 As New H2Classes.Model.DataManager_Sekkeisyo(Global_Variable.CS_Sekkeisyo)
            Dim SKdm作業 As New H2Classes.Model.DataManager_Sagyo(Global_Variable.CS_Sagyo)
            Dim SKdm表準 As New H2Classes.Model.DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)
            Dim SKdmユーザ情報 As New H2Classes.Model.DataManager_User(Global_Variable.CS_User)

            Dim dicStatic As New Dictionary(Of String, Object)

            System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":1設計書データ読み込み(Fill)開始")

            If _intDebug = 1 Then
                MessageBox.Show("①0:" & GC.GetTotalMemory(False).ToString())
            End If

            ' A failed read only shows a message. Initialization continues with whatever the
            ' datasets now hold.
            If _H2_Insatu_ViewModel1.Read_Sekeisyo("印刷_起動", _intSekeisyoNo1, SKdm設計, SKdm作業, Global_Variable.Sekkeisyo_Data,
                                                  _dsSekkeisyo, _dsSagyo) = False Then
                MessageBox.Show("設計書データの読み込み(Fill)に失敗しました。")
            End If

            SekeisyoYomikomi(_intSekeisyoNo, _intSekisanNo, _recU030_Kijyun, _lstU000_U040_Kijyun, _lstU000_U040_Taisyo, _dsSekkeisyo, _dsSagyo, _dic定数, _dic帳票, _パターンID, _dicL002_L003)


            If _intDebug = 1 Then
                MessageBox.Show("①1:" & GC.GetTotalMemory(False).ToString())
            End If

            System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":2帳票データ読み込み")

            ' An empty mode reads the "印刷" parameter set, and a mode such as X reads "印刷_X".
            If strMode <> "" Then
                strMode = "_" & strMode
            End If

            If _ViewModel_Innsatu1.DicPrmRead("印刷" & strMode, _dic帳票, _dicコード付替, _dicコード付替org,
                                          _dic設定値, _dic定数, dicStatic, _intSekeisyoNo, _dsSekkeisyo, _dsSagyo, _dsHyoujyun, _dsUser, Global_Variable.Sekkeisyo_Data, _strM015) = False Then
                MessageBox.Show("dic帳票 dicコード付替 dic設定値の読込に失敗しました")
            End If

            If _intDebug = 1 Then
                MessageBox.Show("①2:" & GC.GetTotalMemory(False).ToString())
            End If

            ' The Hiroshima breakdown object is created once and then refilled from dicStatic,
            ' which DicPrmRead has just populated.
            If _HirosimaUtiwakeData Is Nothing Then
                _HirosimaUtiwakeData = New H2_HiroshimaUtiwake
            End If

            _HirosimaUtiwakeData.Set広島内訳書Dic(dicStatic)


            '設計書情報再設定①

            If _H2_Insatu_ViewModel1.SekkeisyoKihonkoumoku_Read(_dic設定値, _dsSekkeisyo, _dsSagyo, _dic定数,
                                                                _dic基本項目, _dic追加項目, Global_Variable.Sekkeisyo_Data) = False Then
                MessageBox.Show("dic設定値(設計書基本情報)の読込に失敗しました")
            End If

            If _intDebug = 1 Then
                MessageBox.Show("②" & GC.GetTotalMemory(False).ToString())
            End If


            If _dic基本項目.ContainsKey("工事名1") Then
                ' Line breaks in the project name are replaced with spaces so the title stays on
                ' one line.
                Title = "印刷　工事名：" & Replace(ss.KeywordHenkanToKey(ss.PrmGet(_dic基本項目("工事名1"), "項目値")), vbCrLf, " ")
            End If

            '現在選択しているパターンの個別定義を取得
            If _dic定数.ContainsKey("パターンID") Then
                _パターンID = _dic定数("パターンID")
            End If

            If _dic定数.ContainsKey("パターン名") Then
                _パターン名 = _dic定数("パターン名")
            End If


            '帳票定義 ここから

            If _dic帳票.Count = 0 Then
                MessageBox.Show("帳票定義情報がありません")
            End If

            System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":3帳票データ表示")

            ' When no pattern ID came from the constants, the first form-definition key is used
            ' and recorded in _dic定数, so later reads find it.
            If _パターンID Is Nothing Then
                _パターンID = _dic帳票.Keys(0)
                _dic定数.Add("パターンID", _パターンID)
            End If

            '----------------------------------------------------------

            '帳票Keyリストクリア
            _dicPageKomokuAll.Clear()

            ' Pattern setup and code-reassignment setup (further down) are both skipped in
            ' design-document comparison mode.
            If Not _dic定数.ContainsKey("モード") OrElse _dic定数("モード") <> "設計書比較" Then

                If _H2_Insatu_ViewModel1.setPrintPatern(_パターンID, _dic帳票, _dic定数, _lstTemplateProperty,
                                                        _strTemplateID, TabControl1, Ribbon, gPreviewPath, GcSSTeigi,
                                                        _dicPageKomokuAll) = False Then
                    MessageBox.Show("直工から送られてきた帳票情報をセットに失敗しました。")
                End If
            End If

            System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":4初期画面表示")

            ' This flag is 1 while the pattern lists are filled and their SelectedItem is set, and
            ' it returns to 0 once the guide texts are in place.
            _intConboBoxChangeF = 1


            If _H2_Insatu_ViewModel1.Select_View_ComboBox_listSet(ComboBox_ChyohyoPatern_1, _dic帳票) = False Then
                MessageBox.Show("リボン帳票パターンリストの作成に失敗しました")
            End If
            If _H2_Insatu_ViewModel1.Select_View_ComboBox_listSet(ComboBox_ChyohyoPatern, _dic帳票) = False Then
                MessageBox.Show("リボン帳票パターンリストの作成に失敗しました")
            End If

            If Not _dic定数.ContainsKey("モード") OrElse _dic定数("モード") <> "設計書比較" Then
                '------コード付け替パターンの設定

                If _H2_Insatu_ViewModel1.CodeTuekekaePatern_Set(_パターンID, _コード付替パターンID,
                                                                _dic帳票, _dicコード付替) = False Then
                    MessageBox.Show("コード付け替パターンIDの取得に失敗しました")
                End If
            End If
            '帳票定義　ここまで

            Dim SelectRowBase As New Row_Select_Base
            ' The selection object carries the pattern ID as both ID and Kaisou_ID, with
            ' Kaisou_HyoujyunUser 0.
            SelectRowBase.ID = _パターンID
            SelectRowBase.Kaisou_ID = SelectRowBase.ID
            SelectRowBase.Kaisou_HyoujyunUser = 0

            Me.ComboBox_ChyohyoPatern.SelectedItem = SelectRowBase
            Me.ComboBox_ChyohyoPatern_1.SelectedItem = SelectRowBase

            RibbonButtonAll.Label = "単独出力"
            ' モードチェック
            _H2_Insatu_ViewModel1.RibbonButtonAll_Checked(RibbonGroup_StuturyokuSaki, RibbonButtonAll, RibbonButton_Preview,
                                                          RibbonButton_Printer, RibbonButton_Excel, RibbonButton_PDF,
                                                          _lstTemplateProperty, Ribbon, _dicPageKomokuAll, Group01_01)

            ' プレビューの説明文表示
            Me.TextBlock_PreviewGaido.Text = "画面上部の「プレビュー」や「印刷」ボタンをクリックすると、ここに帳票イメージが表示されます。" & vbCrLf & vbCrLf &
             "「一括出力」で表示される帳票は、「帳票変更(開く)」ボタンをクリックして「出力」のチェックで選択することができます。" & vbCrLf &
             "「一括出力」を「単独出力」に切り替えると、帳票単位で「プレビュー」や「印刷」ができます。" & vbCrLf & vbCrLf &
             "「プレビュー」や「印刷」を実行する前に明細を選択する時は、下の「出力明細の指定」ボタンをクリックしてください。"

            Me.TextBlock_PreviewGaido1.Text = "「出力対象の選択」ボタンをクリックして、出力対象をキーワードで簡単に絞り込めます。"

            _intConboBoxChangeF = 0

            TabItemCodeTukekae.Visibility = Windows.Visibility.Collapsed

            '内訳書表象をオフに
            Dim sc As New SkClasses.Common.SkStringMath.SkStringMath

            ' The ten tabs are looked up by "TabItem_" plus the StrSuti result for 1 to 10. A
            ' missing name gives Nothing from TryCast, so setting Visibility throws into the
            ' Catch.
            For i As Integer = 1 To 10 Step 1
                Dim strNo As String = sc.StrSuti("D2", i)

                Dim panel As Global.System.Windows.Controls.TabItem = TryCast(Me.TabControl1.FindName("TabItem_" & strNo), Global.System.Windows.Controls.TabItem)
                panel.Visibility = Windows.Visibility.Collapsed
            Next

            Dim dic用済コード付替 As New Dictionary(Of String, Object)

            ' An empty or unknown code-reassignment pattern ID passes Nothing to the pattern-name
            ' display.
            If _コード付替パターンID <> "" AndAlso _dicコード付替.ContainsKey(_コード付替パターンID) Then
                dic用済コード付替 = _dicコード付替(_コード付替パターンID)
            Else
                dic用済コード付替 = Nothing
            End If

            _H2_Insatu_ViewModel1.chyohyoPaternmei(TextBlock_CodeTukekaePatern, TextBlock_ChyohyoPatern, TextBlock_ChyohyoPaternMei, TextBlock_ChyohyoPaternBiko, _dic帳票(_パターンID), dic用済コード付替)

            _H2_Insatu_ViewModel1.RibbonCheckBox_PaternHenkoCheck(GridSplitter11, RowDefinition_TeigiItiran, RibbonToggleButton_PaternHenko, CheckBox_TeigiHenko,
                                                                  StackPanel_ChyohyoPatern, Grid_ChyohyoPaternHenko, GcSSTeigi, Group01_16, RibbonButton_PaternHosyu, Grid_CyohyoPatan, Label_ChyohyoPatern,
                                                                  _lstTemplateProperty, _dic帳票, _パターンID)

            Me.GcSS_00.CanUserDragFill = False

            _intSakuseiF = 0

            ' Saved control settings load only after the default states above are set, so they can
            ' override those defaults.
            ControlConfigLoad()


            System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":初期化終了")

            '広島県タブ
            If Global_Variable.Program_Mode = 1 OrElse
                (_dic定数.ContainsKey("広島県新様式内訳書") AndAlso
                Not (String.IsNullOrWhiteSpace(_dic定数("広島県新様式内訳書").ToString))) Then
                ' The tab is disabled in program mode 1 or when a new-style Hiroshima breakdown
                ' value is present. The pattern check below can still re-enable it.
                RibbonTab_Hiroshima.IsEnabled = False
            End If


            ' For a Hiroshima pattern, the tab is shown and enabled even if it was disabled just
            ' above, and Excel, PDF and printer output are turned off. Otherwise a visible tab
            ' becomes Hidden, which keeps its layout space.
            If Check_Hiroshimaken帳票パターン(_パターンID, _dic帳票) = True Then

                RibbonTab_Hiroshima.Visibility = Windows.Visibility.Visible

                ''使用可能化
                RibbonTab_Hiroshima.IsEnabled = True

                'Excel、PDF、印刷ボタン不可
                RibbonButton_Excel.IsEnabled = False
                RibbonButton_PDF.IsEnabled = False
                RibbonButton_Printer.IsEnabled = False

            Else
                If RibbonTab_Hiroshima.Visibility = Windows.Visibility.Visible Then
                    RibbonTab_Hiroshima.Visibility = Windows.Visibility.Hidden
                End If
            End If

            Dim strMsg As String = ""

            ' valueGet2 reports problems through strMsg, and only a non-blank message is shown.
            gstr明細種類機能 = sd.valueGet2(_dic定数, "パラメータセンタ設定_優先順,直工機能設定,明細種類機能", strMsg)
            If Not String.IsNullOrWhiteSpace(strMsg) Then
                MessageBox.Show(strMsg)
            End If

            If _intDebug = 1 Then
                MessageBox.Show("④" & GC.GetTotalMemory(False).ToString())
            End If

            ' A full generation-2 collection runs once the large datasets and dictionaries are
            ' loaded.
            GC.Collect(2)

            Return True

        Catch ex As Exception
            ' Any exception is shown, written to both the event log and the file log, and turned
            ' into a False result.
            MessageBox.Show(ex.Message)

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        Finally
            _intKaishiF = 0
        End Try

    End Function
    ''' <summary>
    ''' M11 is the horizontal device scale, so a window on a 120 DPI display returns 1.25. The
    ''' method returns 0 when the window has no PresentationSource or CompositionTarget, as with a
    ''' window not yet shown, or when an exception occurs.
    ''' </summary>
    Public Function Getディスプレイ拡大率() As Double
        Try
            Dim source = PresentationSource.FromVisual(Me)
            If Not IsNothing(source) Then
                Dim matrix As Media.CompositionTarget = source.CompositionTarget
                If Not IsNothing(matrix) Then
                    Return matrix.TransformToDevice.M11
                Else
                    myFilelog.Append("拡大率設定。H2Insatu画面のCompositionTargetがnullでした。", EventLogEntryType.Warning, 0)
                End If
            Else
                myFilelog.Append("拡大率設定。H2Insatu画面のPresentationSourceがnullでした。", EventLogEntryType.Warning, 0)
            End If
        Catch ex As Exception
            myFilelog.Append("Getディスプレイ拡大率()で例外が発生しました。", EventLogEntryType.Error, 0)
            myFilelog.AppendWithException(ex, True, EventLogEntryType.Error, Nothing)
        End Try
        Return 0.0#
    End Function
    ''' <summary>
    ''' The method clears the work tables of both datasets, then the page, tree, code-reassignment,
    ''' setting and form dictionaries. The dictionaries themselves stay allocated for reuse.
    ''' </summary>
    Private Sub KilaKeshikomi()
        _dsSekkeisyo.T031.Clear()
        _dsSekkeisyo.T040.Clear()
        _dsSekkeisyo.T041.Clear()
        _dsSekkeisyo.T042.Clear()

        _dsSagyo.U031.Clear()
        _dsSagyo.U040.Clear()
        _dsSagyo.U041.Clear()
        _dsSagyo.U042.Clear()

        _dicItiranAll.Clear()
        _dicItiranPageNo.Clear()

        _dicL002_L003.Clear()
        _dicL005.Clear()
        _DicMouseHitRow_PatternID.Clear()

        _dicPageKomokuAll.Clear()
        _dicTreeCheck.Clear()
        _dicTreeExpand.Clear()

        _dicコード付替.Clear()
        _dicコード付替org.Clear()

        _dic基本項目.Clear()

        _dic親.Clear()
        _dic設定値.Clear()

        _dic帳票.Clear()
        _dic追加項目.Clear()
        ' With _dic定数 empty, kaishi returns False at its constant check until the constants are
        ' loaded again.
        _dic定数.Clear()
    End Sub
End Class
