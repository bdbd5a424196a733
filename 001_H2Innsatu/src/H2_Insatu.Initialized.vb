' Sets up the H2_Insatu print window and runs its batch code-replacement ("一括") path. The
' Initialized handler loads ribbon button images from a ResourceManager and records image file
' names in some buttons' Tag strings. It then chooses colors: those from Global_Variable when
' Global_Protect.ProKihon is 1 and the per-program color flag is on, or fixed colors otherwise. It
' finishes by disabling RibbonTab_Hiroshima and binding
' command_Hiroshima_Meisaioutputcheck_Initialize. The kaishi overload copies the caller's data
' sets and constants into fields before running the one-argument kaishi. Kaishi_Ikatusyori runs
' kaishi, checks the loaded code-replacement patterns, calls SekeisyoYomikomi and Code_Tukekae
' with the window collapsed, and then closes through RibbonButtonSyuryo_Sub.
Imports System.Runtime.InteropServices
Imports System.Windows.Threading

Imports SkClasses.Common
Imports SkClasses.WPF
Imports FarPoint.Win.Spread.CellType
Imports H2Classes.Model
Imports H2Classes.WPF.Design
Imports H2Classes.ViewModel
Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports SkClasses.Common.SkStringMath
Imports H2Classes.Win.SKPDFViewer
Imports skClasses.WPF.Gakusyu
Imports GrapeCity.Windows.RibbonControls
Imports GrapeCity.Windows.Ribbon
Imports SkClasses

Partial Public Class H2_Insatu
    Inherits System.Windows.Window

    '初期表示設定
    Private Sub H2_Insatu_Initialized(sender As Object, e As EventArgs)

        ' The whole handler shares one Try. An exception at any step, such as a color string
        ' BrushConverter cannot parse, shows the message and skips every later step, including
        ' disabling RibbonTab_Hiroshima and adding the command binding.
        Try

            Dim mh As New H2Classes.WPF.Design.ResourceManager

            Dim rc As New H2Classes.WPF.Design.ResourceManager

            ' Images are looked up by resource name without a file extension. The window icon uses
            ' the same Printer_32px_1 resource that RibbonButton_Printer gets further down.
            Me.Icon = rc.CreateBitmapSource("Printer_32px_1")

            Me.RibbonToggleButton_RibbonMini.SmallImageSource = rc.CreateBitmapSource("Ribbon_Saisyoka_16px_1")

            Me.Group01_00.LargeImageSource = rc.CreateBitmapSource("Close_32px")
            Me.Group01_00.SmallImageSource = rc.CreateBitmapSource("Close_16px")

            Me.Group01_01.LargeImageSource = rc.CreateBitmapSource("Preview_32px")
            Me.Group01_01.SmallImageSource = rc.CreateBitmapSource("Preview_16px")
            ' Buttons with a rich tooltip get a footer image (Help_32px) and a tooltip image, set
            ' next to their large and small icons.
            Me.Group01_01.ToolTipFooterImageSource = rc.CreateBitmapSource("Help_32px")
            Me.Group01_01.ToolTipImageSource = rc.CreateBitmapSource("Preview_16px")

            Me.Group01_15.LargeImageSource = rc.CreateBitmapSource("Hensyu_32px")
            Me.Group01_15.SmallImageSource = rc.CreateBitmapSource("Hensyu_16px")
            Me.Group01_15.ToolTipFooterImageSource = rc.CreateBitmapSource("Help_32px")
            Me.Group01_15.ToolTipImageSource = rc.CreateBitmapSource("Hensyu_16px")

            Me.Group01_17.LargeImageSource = rc.CreateBitmapSource("Chohyo_32px_2")
            Me.Group01_17.SmallImageSource = rc.CreateBitmapSource("Chohyo_16px_2")

            Me.Group02_00.LargeImageSource = rc.CreateBitmapSource("Close_32px")
            Me.Group02_00.SmallImageSource = rc.CreateBitmapSource("Close_16px")

            Me.Group03_00.LargeImageSource = rc.CreateBitmapSource("Close_32px")
            Me.Group03_00.SmallImageSource = rc.CreateBitmapSource("Close_16px")

            Me.Group05_03.LargeImageSource = rc.CreateBitmapSource("Hensyu_32px")
            Me.Group05_03.SmallImageSource = rc.CreateBitmapSource("Hensyu_16px")

            Me.RibbonButton_Syuryo_Keihimeisai.LargeImageSource = rc.CreateBitmapSource("Close_32px")
            Me.RibbonButton_Syuryo_Keihimeisai.SmallImageSource = rc.CreateBitmapSource("Close_16px")

            Me.RibbonButton01_05_04.LargeImageSource = rc.CreateBitmapSource("UchiwakeHyo_32px_1")
            Me.RibbonButton01_05_04.SmallImageSource = rc.CreateBitmapSource("UchiwakeHyo_16px_1")

            Me.RibbonButton01_06_04.LargeImageSource = rc.CreateBitmapSource("UchiwakeHyo_32px_1")
            Me.RibbonButton01_06_04.SmallImageSource = rc.CreateBitmapSource("UchiwakeHyo_16px_1")

            Me.RibbonButton01_07_04.LargeImageSource = rc.CreateBitmapSource("UchiwakeHyo_32px_1")
            Me.RibbonButton01_07_04.SmallImageSource = rc.CreateBitmapSource("UchiwakeHyo_16px_1")

            Me.RibbonButton01_08_04.LargeImageSource = rc.CreateBitmapSource("UchiwakeHyo_32px_1")
            Me.RibbonButton01_08_04.SmallImageSource = rc.CreateBitmapSource("UchiwakeHyo_16px_1")

            Me.RibbonButton01_09_04.LargeImageSource = rc.CreateBitmapSource("UchiwakeHyo_32px_1")
            Me.RibbonButton01_09_04.SmallImageSource = rc.CreateBitmapSource("UchiwakeHyo_16px_1")

            Me.RibbonButton01_10_04.LargeImageSource = rc.CreateBitmapSource("UchiwakeHyo_32px_1")
            Me.RibbonButton01_10_04.SmallImageSource = rc.CreateBitmapSource("UchiwakeHyo_16px_1")

            Me.RibbonButton01_11_04.LargeImageSource = rc.CreateBitmapSource("UchiwakeHyo_32px_1")
            Me.RibbonButton01_11_04.SmallImageSource = rc.CreateBitmapSource("UchiwakeHyo_16px_1")

            Me.RibbonButton01_12_04.LargeImageSource = rc.CreateBitmapSource("UchiwakeHyo_32px_1")
            Me.RibbonButton01_12_04.SmallImageSource = rc.CreateBitmapSource("UchiwakeHyo_16px_1")

            Me.RibbonButton01_13_04.LargeImageSource = rc.CreateBitmapSource("UchiwakeHyo_32px_1")
            Me.RibbonButton01_13_04.SmallImageSource = rc.CreateBitmapSource("UchiwakeHyo_16px_1")

            Me.RibbonButton01_14_04.LargeImageSource = rc.CreateBitmapSource("UchiwakeHyo_32px_1")
            Me.RibbonButton01_14_04.SmallImageSource = rc.CreateBitmapSource("UchiwakeHyo_16px_1")

            ' RibbonButton_Chikan, and several close buttons below, are given only a large image.
            ' No small image is assigned to them in this handler.
            Me.RibbonButton_Chikan.LargeImageSource = rc.CreateBitmapSource("Tukekae_32px")

            ' The same 32px resource is assigned to both the large and small slots of these
            ' buttons.
            Me.RibbonButton_PaternHosyu.LargeImageSource = rc.CreateBitmapSource("Settei_Haguruma_32px")
            Me.RibbonButton_PaternHosyu.SmallImageSource = rc.CreateBitmapSource("Settei_Haguruma_32px")
            Me.RibbonButton_PaternHosyu.ToolTipFooterImageSource = rc.CreateBitmapSource("Help_32px")
            Me.RibbonButton_PaternHosyu.ToolTipImageSource = rc.CreateBitmapSource("Settei_Haguruma_32px")

            Me.RibbonButton_PaternPropertyHosyu.LargeImageSource = rc.CreateBitmapSource("Settei_Haguruma_32px")
            Me.RibbonButton_PaternPropertyHosyu.SmallImageSource = rc.CreateBitmapSource("Settei_Haguruma_32px")
            Me.RibbonButton_PaternPropertyHosyu.ToolTipFooterImageSource = rc.CreateBitmapSource("Help_32px")
            Me.RibbonButton_PaternPropertyHosyu.ToolTipImageSource = rc.CreateBitmapSource("Settei_Haguruma_32px")

            Me.RibbonButton_Syuryo.LargeImageSource = rc.CreateBitmapSource("Close_32px")

            Me.RibbonButton_Syuryo_CodeTukekae.LargeImageSource = rc.CreateBitmapSource("Close_32px")
            Me.RibbonButton_Syuryo_CodeTikan.LargeImageSource = rc.CreateBitmapSource("Close_32px")

            Me.RibbonButton_SyuturyokuSaki_Settei.LargeImageSource = rc.CreateBitmapSource("folder_32px")
            '2021/05/31　削除　エラー修正用　⇒再作成
            Me.RibbonButton_Tukekaejiko.LargeImageSource = rc.CreateBitmapSource("Jikkou_32px")
            Me.RibbonButton_Tukekaejiko.SmallImageSource = rc.CreateBitmapSource("Jikkou_32px")

            Me.RibbonButton_TukekaeModosu.LargeImageSource = rc.CreateBitmapSource("Modosu_32px")
            Me.RibbonButton_TukekaeModosu.SmallImageSource = rc.CreateBitmapSource("Modosu_32px")
            '2021/05/31end

            Me.RibbonButton_Waku.LargeImageSource = rc.CreateBitmapSource("Settei_Haguruma_32px")
            Me.RibbonButton_Waku.SmallImageSource = rc.CreateBitmapSource("Settei_Haguruma_32px")


            Me.RibbonToggleButton_PaternHenko.LargeImageSource = rc.CreateBitmapSource("Hensyu_32px")
            Me.RibbonToggleButton_PaternHenko.SmallImageSource = rc.CreateBitmapSource("Hensyu_32px")
            Me.RibbonToggleButton_PaternHenko.ToolTipFooterImageSource = rc.CreateBitmapSource("Help_32px")
            Me.RibbonToggleButton_PaternHenko.ToolTipImageSource = rc.CreateBitmapSource("Hensyu_32px")

            Me.RibbonToggleButton_TukekaeTeigiHenko.LargeImageSource = rc.CreateBitmapSource("Hensyu_32px")
            Me.RibbonToggleButton_TukekaeTeigiHenko.SmallImageSource = rc.CreateBitmapSource("Hensyu_32px")

            Me.RibbonButton_GakusyuClear.LargeImageSource = rc.CreateBitmapSource("Gakusyu_Clear_32px")

            ' SkStringData supplies PrmSet, which is used below to add image entries to the Tag
            ' strings of the preview, printer, Excel, PDF and summary buttons.
            Dim sd As New SkStringData


            'プレビュー
            Dim text As String
            ' The current Tag is read as a string and ';' is appended before PrmSet adds the
            ' LargeImageSource and SmallImageSource entries. In VB a Tag of Nothing concatenates
            ' as an empty string, so an untagged button starts from ";". The result is written
            ' back to Tag, so the new entries sit next to whatever the Tag already held.
            text = Me.RibbonButton_Preview.Tag & ";"
            text = sd.PrmSet(text, "LargeImageSource=Preview_32px_1.png")
            ' The Tag records a .png file name, while the bitmap is created from the resource name
            ' without an extension. The two are set on separate lines, so changing an icon means
            ' editing both.
            Me.RibbonButton_Preview.LargeImageSource = rc.CreateBitmapSource("preview_32px_1")
            text = sd.PrmSet(text, "SmallImageSource=Preview_16px_1.png")
            Me.RibbonButton_Preview.SmallImageSource = rc.CreateBitmapSource("Preview_16px_1")
            Me.RibbonButton_Preview.Tag = text

            'プリンター
            text = Me.RibbonButton_Printer.Tag & ";"
            text = sd.PrmSet(text, "LargeImageSource=Printer_32px_1.png")
            Me.RibbonButton_Printer.LargeImageSource = rc.CreateBitmapSource("Printer_32px_1")
            text = sd.PrmSet(text, "SmallImageSource=Printer_16px_1.png")
            Me.RibbonButton_Printer.SmallImageSource = rc.CreateBitmapSource("Printer_16px_1")
            Me.RibbonButton_Printer.Tag = text

            'エクセル保存
            text = Me.RibbonButton_Excel.Tag & ";"
            text = sd.PrmSet(text, "LargeImageSource=Excel_32px_1.png")
            Me.RibbonButton_Excel.LargeImageSource = rc.CreateBitmapSource("Excel_32px_1")
            text = sd.PrmSet(text, "SmallImageSource=Excel_16px_1.png")
            Me.RibbonButton_Excel.SmallImageSource = rc.CreateBitmapSource("Excel_16px_1")
            Me.RibbonButton_Excel.Tag = text

            'PDF保存
            text = Me.RibbonButton_PDF.Tag & ";"
            text = sd.PrmSet(text, "LargeImageSource=Pdf_32px_1.png")
            Me.RibbonButton_PDF.LargeImageSource = rc.CreateBitmapSource("Pdf_32px_1")
            text = sd.PrmSet(text, "SmallImageSource=Pdf_16px_1.png")
            Me.RibbonButton_PDF.SmallImageSource = rc.CreateBitmapSource("Pdf_16px_1")
            Me.RibbonButton_PDF.Tag = text

            'まとめ
            text = Me.RibbonButtonAll.Tag & ";"
            ' For RibbonButtonAll the Tag names Chohyo_32px_2.png for both sizes, while the
            ' tooltip image uses Chohyo_32px_1.
            text = sd.PrmSet(text, "LargeImageSource=Chohyo_32px_2.png")
            Me.RibbonButtonAll.LargeImageSource = rc.CreateBitmapSource("Chohyo_32px_2")
            text = sd.PrmSet(text, "SmallImageSource=Chohyo_32px_2.png")
            Me.RibbonButtonAll.SmallImageSource = rc.CreateBitmapSource("Chohyo_32px_2")
            Me.RibbonButtonAll.ToolTipFooterImageSource = rc.CreateBitmapSource("Help_32px")
            Me.RibbonButtonAll.ToolTipImageSource = rc.CreateBitmapSource("Chohyo_32px_1")
            Me.RibbonButtonAll.Tag = text

            ' The Hiroshima buttons and check boxes get images only. Their Tag strings are not
            ' touched here.
            Me.RibbonButton_HiroshimaUtiwake.LargeImageSource = rc.CreateBitmapSource("preview_32px")
            Me.RibbonButton_HiroshimaUtiwake.SmallImageSource = rc.CreateBitmapSource("Preview_16px")

            Me.RibbonButton_HiroshimaUtiwake_Excel.LargeImageSource = rc.CreateBitmapSource("Excel_32px")
            Me.RibbonButton_HiroshimaUtiwake_Excel.SmallImageSource = rc.CreateBitmapSource("Excel_16px")

            Me.RibbonButton_HiroshimaUtiwake_Save.LargeImageSource = rc.CreateBitmapSource("Hozon_32px")
            Me.RibbonButton_HiroshimaUtiwake_Save.SmallImageSource = rc.CreateBitmapSource("Hozon_32px")

            Me.RibbonButton_HiroshimaUtiwake_Settei.LargeImageSource = rc.CreateBitmapSource("Settei_Haguruma_32px")
            Me.RibbonButton_HiroshimaUtiwake_Settei.SmallImageSource = rc.CreateBitmapSource("Settei_Haguruma_32px")

            Me.RibbonButton_HirosimaUtiwake_Setumei.LargeImageSource = rc.CreateBitmapSource("Help_32px")
            Me.RibbonButton_HirosimaUtiwake_Setumei.SmallImageSource = rc.CreateBitmapSource("Help_16px")

            Me.RibbonButton_HirosimaUtiwake_Syuryo.LargeImageSource = rc.CreateBitmapSource("Close_32px")
            Me.RibbonButton_HirosimaUtiwake_Syuryo.SmallImageSource = rc.CreateBitmapSource("Close_16px")

            Me.RibbonButton_HiroshimaUtiwake_Shitauke.LargeImageSource = rc.CreateBitmapSource("Settei_Haguruma_32px")
            Me.RibbonButton_HiroshimaUtiwake_Shitauke.SmallImageSource = rc.CreateBitmapSource("Settei_Haguruma_32px")

            Me.RibbonButton_HiroshimaUtiwake_SyameiClear.LargeImageSource = rc.CreateBitmapSource("Settei_Haguruma_32px")
            Me.RibbonButton_HiroshimaUtiwake_SyameiClear.SmallImageSource = rc.CreateBitmapSource("Settei_Haguruma_32px")

            Me.RibbonButton_HiroshimaUtiwake_GassanOutput.LargeImageSource = rc.CreateBitmapSource("Settei_Haguruma_32px")
            Me.RibbonButton_HiroshimaUtiwake_GassanOutput.SmallImageSource = rc.CreateBitmapSource("Settei_Haguruma_32px")

            Me.RibbonButton_HiroshimaUtiwake_MeisaiOutputInitialize.LargeImageSource = rc.CreateBitmapSource("Settei_Haguruma_32px")
            Me.RibbonButton_HiroshimaUtiwake_MeisaiOutputInitialize.SmallImageSource = rc.CreateBitmapSource("Settei_Haguruma_32px")

            Me.RibbonCheckBox_HiroshimaUtiwake_HeaderLock.LargeImageSource = rc.CreateBitmapSource("Settei_Haguruma_32px")
            Me.RibbonCheckBox_HiroshimaUtiwake_HeaderLock.SmallImageSource = rc.CreateBitmapSource("Settei_Haguruma_32px")

            Me.RibbonCheckBox_HiroshimaUtiwake_RoumuIni.LargeImageSource = rc.CreateBitmapSource("Settei_Haguruma_32px")
            Me.RibbonCheckBox_HiroshimaUtiwake_RoumuIni.SmallImageSource = rc.CreateBitmapSource("Settei_Haguruma_32px")



            ' There are three outcomes. ProKihon = 1 with Isプログラム区分別色設定有り True applies the
            ' Global_Variable colors. ProKihon = 1 with Global_Variable Nothing, or with the flag
            ' False, sets no colors here. A Nothing Global_Protect or any other ProKihon value
            ' takes the fixed-color Else branch.
            If Global_Protect IsNot Nothing AndAlso Global_Protect.ProKihon = 1 Then
                'IsがH2なら
                If Not Global_Variable Is Nothing Then
                    If Global_Variable.Isプログラム区分別色設定有り Then
                        ' Each brush is converted once, and the same instance is assigned to every
                        ' control below. The foreground brush goes to text blocks and check boxes;
                        ' the background brush goes to the label, border, grid and TabControl1.
                        Dim brushesConverter As New BrushConverter()
                        ' ForegroundColor_WindowBase and BackgroundColor_WindowBase must be
                        ' strings that BrushConverter accepts, such as the #AARRGGBB form used in
                        ' the Else branch.
                        Dim brushesf As Brush = brushesConverter.ConvertFromString(Global_Variable.ForegroundColor_WindowBase)
                        Dim brushesb As Brush = brushesConverter.ConvertFromString(Global_Variable.BackgroundColor_WindowBase)

                        Label_ChyohyoPatern.Background = brushesb

                        TextBlock帳票の選択.Foreground = brushesf
                        TextBlock_ChyohyoPaternMei.Foreground = brushesf
                        TextBlock_ChyohyoPaternBiko.Foreground = brushesf
                        CheckBox_CyohyoPSentaku.Foreground = brushesf

                        CheckBox_Fast.Foreground = brushesf

                        Border帳票定義を変更する.Background = brushesb
                        CheckBox_TeigiHenko.Foreground = brushesf


                        Grid_KisotankaHyoji.Background = brushesb
                        CheckBox_KisotankaHyoji.Foreground = brushesf
                        CheckBox_Kosyubetu.Foreground = brushesf


                        TabControl1.Background = brushesb
                        TextBlock_コード付替を選択.Foreground = brushesf
                        CheckBox_TukekaeTeigiHenko.Foreground = brushesf
                        CheckBox_コードの付替え_標準の並び.Foreground = brushesf
                        CheckBox_CodeTukekae_Syanai.Foreground = brushesf
                        CheckBox_CodeTukekae_Hyoji.Foreground = brushesf
                        CheckBox_CodeTukekae_ItiranHyoji.Foreground = brushesf

                        ' The TabItemSelectedBackground brush is changed in place rather than
                        ' replaced, so elements already using that resource instance show
                        ' BackgroundColor_SelectedTabItem. If that brush is frozen, setting Color
                        ' throws and the Catch ends the handler.
                        Dim obj As SolidColorBrush = Me.TryFindResource("TabItemSelectedBackground")
                        If obj IsNot Nothing Then
                            If TypeOf obj Is SolidColorBrush Then
                                Dim scb As SolidColorBrush = obj
                                scb.Color = ColorConverter.ConvertFromString(Global_Variable.BackgroundColor_SelectedTabItem)
                            End If
                        End If

                        ' TabStyleCustom is applied only to items that are TabItem instances, in
                        ' both TabControl1 and TabControl_Hiroshima. If the style resource is not
                        ' found, neither control's tabs are restyled.
                        Dim tabStyle As Style = Me.TryFindResource("TabStyleCustom")
                        If tabStyle IsNot Nothing Then
                            If Me.TabControl1.Items IsNot Nothing Then
                                For Each item In Me.TabControl1.Items
                                    If TypeOf item Is TabItem Then
                                        CType(item, TabItem).Style = tabStyle
                                    End If
                                Next
                            End If
                            If Me.TabControl_Hiroshima.Items IsNot Nothing Then
                                For Each item In Me.TabControl_Hiroshima.Items
                                    If TypeOf item Is TabItem Then
                                        CType(item, TabItem).Style = tabStyle
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            Else
                ' The fixed scheme also colors the Ribbon background, which the Global_Variable
                ' branch leaves as it is. Every background surface in this branch uses the same
                ' hex string.
                Me.Ribbon.Background = New BrushConverter().ConvertFromString("#FFDFE9F5")

                Me.Label_ChyohyoPatern.Background = New BrushConverter().ConvertFromString("#FFDFE9F5")
                Me.TextBlock帳票の選択.Foreground = New SolidColorBrush(Colors.Blue)
                Me.TextBlock_ChyohyoPaternMei.Foreground = New SolidColorBrush(Colors.LightBlue)
                Me.TextBlock_ChyohyoPaternBiko.Foreground = New SolidColorBrush(Colors.LightBlue)
                Me.CheckBox_CyohyoPSentaku.Foreground = New SolidColorBrush(Colors.Black)
                Me.CheckBox_Fast.Foreground = New SolidColorBrush(Colors.Black)


                Me.Border帳票定義を変更する.Background = New BrushConverter().ConvertFromString("#FFDFE9F5")
                Me.CheckBox_TeigiHenko.Foreground = New SolidColorBrush(Colors.Black)


                Me.Grid_KisotankaHyoji.Background = New BrushConverter().ConvertFromString("#FFDFE9F5")
                Me.CheckBox_KisotankaHyoji.Foreground = New SolidColorBrush(Colors.Black)
                Me.CheckBox_Kosyubetu.Foreground = New SolidColorBrush(Colors.Black)

                Me.TabControl1.Background = New BrushConverter().ConvertFromString("#FFDFE9F5")
                Me.TextBlock_コード付替を選択.Foreground = New SolidColorBrush(Colors.Blue)
                Me.CheckBox_TukekaeTeigiHenko.Foreground = New SolidColorBrush(Colors.Black)
                Me.CheckBox_コードの付替え_標準の並び.Foreground = New SolidColorBrush(Colors.Black)
                Me.CheckBox_CodeTukekae_Syanai.Foreground = New SolidColorBrush(Colors.Black)
                Me.CheckBox_CodeTukekae_Hyoji.Foreground = New SolidColorBrush(Colors.Black)
                Me.CheckBox_CodeTukekae_ItiranHyoji.Foreground = New SolidColorBrush(Colors.Black)

            End If

            ' RibbonTab_Hiroshima starts disabled, and nothing in this handler enables it.
            RibbonTab_Hiroshima.IsEnabled = False

            ' The binding attaches the Execute and CanExecute handlers for
            ' command_Hiroshima_Meisaioutputcheck_Initialize to the window. Giving the button the
            ' same command routes its clicks through this binding, and WPF enables or disables the
            ' button from the CanExecute result.
            Me.CommandBindings.Add(New System.Windows.Input.CommandBinding(Me.command_Hiroshima_Meisaioutputcheck_Initialize, AddressOf Hiroshima_Meisaioutputcheck_InitializeExecute, AddressOf CanHiroshima_Meisaioutputcheck_InitializeExecute))
            Me.RibbonButton_HiroshimaUtiwake_MeisaiOutputInitialize.Command = Me.command_Hiroshima_Meisaioutputcheck_Initialize

        Catch ex As System.Exception
            System.Windows.MessageBox.Show(ex.Message)
            ' Both loggers are checked for Nothing here, so a failure before myEventlog or
            ' myFilelog exists does not raise a second exception inside the Catch.
            If myEventlog IsNot Nothing Then myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            If myFilelog IsNot Nothing Then myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

    End Sub

    ''' <summary>
    ''' Resets per-run state. It empties the four page, list and tree dictionaries, blanks the
    ''' image, preview and work paths, clears gdic定数 and passes it with _dic定数 to dicCopy. It
    ''' returns True when every step finishes, or False after an exception has been shown and
    ''' logged.
    ''' </summary>
    Private Function パブリック変数初期化() As Boolean

        Try

            Me._dicPageKomokuAll.Clear()
            Me._dicItiranAll.Clear()
            Me._dicTreeExpand.Clear()
            Me._dicTreeCheck.Clear()

            Me.gImagePath = ""
            Me.gPreviewPath = ""
            Me.gWorkPath = ""

            Dim skdic As New SkClasses.Common.Dictionary
            ' gdic定数 is cleared only when it exists; when it is Nothing, it is passed to dicCopy
            ' as Nothing.
            If gdic定数 IsNot Nothing Then
                gdic定数.Clear()
            End If
            skdic.dicCopy(gdic定数, Me._dic定数)

            パブリック変数初期化 = True

        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message)
            ' These logger calls are not checked for Nothing, so myEventlog and myFilelog must be
            ' set before this function runs; otherwise the Catch itself throws.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

#Region " コード付け替え "

    ''' <summary>
    ''' Runs the batch mode. After kaishi("一括"), it checks in order that some patterns are loaded,
    ''' that a pattern ID is set, and that the ID is a key of _dicコード付替. The first check that fails
    ''' shows its message and returns False. For example, with keys P1 and P2 loaded and
    ''' _コード付替パターンID = "P3", the third check fails and the message ends with ⇒P3.
    ''' </summary>
    Public Function Kaishi_Ikatusyori() As Boolean

        Try

            kaishi("一括")

            ' The checks read these fields as they stand once kaishi returns, so they reflect
            ' whatever that call and earlier setup left in them.
            If Me._dicコード付替.Count = 0 Then
                System.Windows.MessageBox.Show("コード付け替えパターンが登録されていません。メニュー「実行」-「コードの付替え」を選択して、対象のコード付替パターンを読み込んでから実行してください。")
                Return False
            End If

            If Me._コード付替パターンID = "" Then
                System.Windows.MessageBox.Show("帳票パターンが指定されていないか、指定の帳票パターンにコード付替パターンが登録されていません。メニュー「印刷」を選択して、帳票の指定と、対象のコード付替パターンを確認してください。")
                Return False
            End If

            If Not Me._dicコード付替.ContainsKey(Me._コード付替パターンID) Then
                System.Windows.MessageBox.Show("指定の帳票パターンに登録されたコード付替パターンが有りません。メニュー「実行」-「コードの付替え」を選択して、対象のコード付替パターンを読み込んでから実行してください。⇒" & Me._コード付替パターンID)
                Return False
            End If

            ' SekeisyoYomikomi takes the fields prepared earlier, such as the numbers, constants
            ' and data sets set by the kaishi overload. It is reached only when all three checks
            ' pass.
            SekeisyoYomikomi(Me._intSekeisyoNo, Me._intSekisanNo, Me._recU030_Kijyun, Me._lstU000_U040_Kijyun, Me._lstU000_U040_Taisyo, Me._dsSekkeisyo, Me._dsSagyo, Me._dic定数, Me._dic帳票, Me._パターンID, Me._dicL002_L003)

            ' Ribbon and TabControl0 are moved to their second page, and the window is collapsed
            ' before Code_Tukekae runs, so the replacement proceeds with the window hidden.
            ' RibbonButtonSyuryo_Sub then gets the same "一括" mode, and only after that is
            ' _intClose set to 1.
            Ribbon.SelectedIndex = 1
            TabControl0.SelectedIndex = 1
            Me.Visibility = Visibility.Collapsed
            Code_Tukekae(0, Me._dicL005)
            RibbonButtonSyuryo_Sub("一括")
            _intClose = 1
            Kaishi_Ikatusyori = True

        Catch ex As Exception
            ' Failures here are logged with no message box, and the function returns False. The
            ' logger calls are unchecked, as in パブリック変数初期化.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Stores the caller's data sets, constants and reference records in fields, reads the numbers
    ''' from dic定数, clears _dic基本項目 and _dic追加項目, and then runs the one-argument kaishi. It returns
    ''' True on completion, or False on any exception, which is neither shown nor logged.
    ''' </summary>
    Public Function kaishi(strMode As String, ByRef dicコード付替 As Dictionary(Of String, Object), ByRef コード付替パターンID As String, dic定数 As Dictionary(Of String, Object), recU030_Kijyun As Object, lstU000_U040_Kijyun As List(Of Row_U000_U040), dsSagyo As DataSet_Sagyo, dsSekkeisyo As DataSet_Sekkeisyo) As Boolean

        Try

            Dim skdic As New SkClasses.Common.Dictionary

            ' The data set and dictionary fields hold the same object references the caller
            ' passed, so changes made through this class are visible in the caller's objects.
            _dsSagyo = dsSagyo
            _dsSekkeisyo = dsSekkeisyo
            _dic定数 = dic定数
            _recU030_Kijyun = recU030_Kijyun
            _lstU000_U040_Kijyun = lstU000_U040_Kijyun

            ' 設計書No and 積算No are read from _dic定数 through ValueGet, with 0 as the last argument.
            ' Only element 0 of _intSekisanNo is set.
            _intSekeisyoNo = skdic.ValueGet(_dic定数, "設計書No", 0)
            _intSekisanNo(0) = skdic.ValueGet(_dic定数, "積算No", 0)

            _dic基本項目.Clear()
            _dic追加項目.Clear()

            Dim intSekeisyo通し番号 As Integer = _intSekeisyoNo

            ' The one-argument kaishi runs after all the fields are assigned, so anything it reads
            ' from them is the caller's data.
            kaishi(strMode)

            ' The caller's dicコード付替 receives the same dictionary instance as _dicコード付替, not a
            ' copy.
            dicコード付替 = _dicコード付替
            ' Although コード付替パターンID is ByRef, it is only read here. The field takes the caller's
            ' value, and the caller's variable is left as it was.
            Me._コード付替パターンID = コード付替パターンID

            kaishi = True

        Catch ex As Exception
            Return False
        End Try

    End Function


#End Region

End Class
