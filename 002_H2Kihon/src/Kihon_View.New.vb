Imports GrapeCity.Windows.SpreadGrid
Imports System.Windows.Threading
Imports H2Classes.ViewModel
Imports SkClasses.Common.SkLog

' 基本設定 window (class Kihon_View): the constructor, IDisposable and the members the pieces call that no
' file of the first commit holds. Written from their callers: the pieces read the fields set here
' and never assign them, and Views/Kihon_View.xaml wires the handlers below.
Partial Public Class Kihon_View

    ''' <summary>
    ''' Opens the window on a design document. 表示モード_新規or変更 is True for a new document
    ''' (mode 新規) and False when an existing one is changed (mode 変更).
    ''' </summary>
    Public Sub New(ByVal 設計書ViewModel As ViewModel_T030_設計書, ByVal 表示モード_新規or変更 As Boolean)
        InitializeComponent()

        myEventlog = TryCast(Application.Current.Properties("eventlog"), SKEventLog)
        myFilelog = TryCast(Application.Current.Properties("filelog"), SKFileLog)
        Global_Variable = TryCast(Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)
        Gloval_Protect = TryCast(Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)

        _表示モード_新規or変更 = 表示モード_新規or変更
        _Kihon_ViewModel = New Kihon_ViewModel(設計書ViewModel)
        _Kihon_ViewModel.get環境設定()
        _Kihon_ViewModel.Read自動読込歩掛年度()
        _Kihon_ViewModel_歩掛年月日 = New ViewModel_歩掛年月日

        ' Started where no 発注者 is selected; its tick opens the 発注者 list once.
        tm_Haccyusya = New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler tm_Haccyusya.Tick, AddressOf tm_Haccyusya_Tick

        ' 歩掛詳細 opens through this command (Button_BukaSyosai).
        If BukakariSyosaiOpenCommand Is Nothing Then BukakariSyosaiOpenCommand = New RoutedCommand()
        BukakariSyosaiInitialize()

        ' パラメータデータ書出し (Ctrl+F12 in 保守者モード, Kihon_View_PreviewKeyUp).
        If _cmndParaOutputCommand Is Nothing Then _cmndParaOutputCommand = New RoutedCommand()
        Me.CommandBindings.Add(New CommandBinding(_cmndParaOutputCommand, AddressOf ParaOutputCommandExecute, AddressOf CanParaOutputCommandExecute))
        AddHandler Me.PreviewKeyUp, AddressOf Kihon_View_PreviewKeyUp
    End Sub

    Private Sub tm_Haccyusya_Tick(sender As Object, e As EventArgs)
        Try
            tm_Haccyusya.Stop()
            If Select_View_ComboBox_Haccyuusya.IsLoaded AndAlso Select_View_ComboBox_Haccyuusya.SelectedItem Is Nothing Then
                Select_View_ComboBox_Haccyuusya.IsDropDownOpen = True
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

#Region "IDisposable Support"
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                If tm_Haccyusya IsNot Nothing Then tm_Haccyusya.Dispose()
            End If
        End If
        disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub
#End Region

    ''' <summary>
    ''' The IH layout (クラフト向けレイアウト) belongs to the editions that run as IH.Sekisan.exe,
    ''' ProKubu 6 and 19 (003 ct_Renkei).
    ''' </summary>
    Public Function IsLayout_IH() As Boolean
        If Gloval_Protect Is Nothing Then Return False
        Return Gloval_Protect.ProKubu = 6 OrElse Gloval_Protect.ProKubu = 19
    End Function

    ''' <summary>
    ''' The preview return buttons are shown only while a preview is displayed.
    ''' </summary>
    Private Sub ShowPreview(ByVal blnPreview As Boolean)
        Dim v As Visibility = If(blnPreview, Visibility.Visible, Visibility.Collapsed)
        Button_PreviewBack.Visibility = v
        Button_PreviewBack_Sokatu.Visibility = v
    End Sub

    Private Sub Kihon_View_Initialized(sender As Object, e As EventArgs)
        If bln速度チェックログ書出し Then
            myFilelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & "  Kihon_View_Initialized 開始 ", EventLogEntryType.Warning, 1)
        End If
    End Sub

#Region "自動読込結果の表示"
    Private Sub Button_YomikomiVisible_Click(sender As Object, e As RoutedEventArgs) Handles Button_YomikomiVisible.Click, Button_YomikomiVisible2.Click
        Try
            Dim bln表示 As Boolean = (TabControl_設定内容表示.Visibility <> Visibility.Visible)
            _bln自動読込結果表示 = bln表示
            自動読込み結果表示切替(bln表示)
            If bln表示 Then
                TabControl_設定内容表示.SelectedIndex = 1
                GCSpreadGrid_自動読込値表示.ItemsSource = _Kihon_ViewModel.Get自動読込発注図書値(_Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_自動読込基本情報)
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    Private Sub Checkbox_YomikomiVisible2_Click(sender As Object, e As RoutedEventArgs) Handles Checkbox_YomikomiVisible2.Click
        Try
            If _Kihon_ViewModel._ViewModel_環境設定 IsNot Nothing Then
                _Kihon_ViewModel._ViewModel_環境設定.IH_PDFYomikomiValueVisble = (Checkbox_YomikomiVisible2.IsChecked = True)
            End If
            ' In the IH layout this sets the row to 70 when the values are to be shown, else 0.
            自動読込み結果表示切替(True)
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub
#End Region

#Region "積算の切替"
    Private Sub Button_積算0_Click(sender As Object, e As RoutedEventArgs)
        change積算(0)
    End Sub

    Private Sub Button_積算2_Click(sender As Object, e As RoutedEventArgs)
        change積算(2)
    End Sub

    Private Sub Button_積算3_Click(sender As Object, e As RoutedEventArgs)
        change積算(3)
    End Sub
#End Region

#Region "ステップ移動"
    ''' <summary>
    ''' 次へ / 戻る: select the next or previous visible tab of TabControl_Kihon.
    ''' </summary>
    Private Sub Button_NextStep_Click(sender As Object, e As RoutedEventArgs)
        SelectStepTab(1)
    End Sub

    Private Sub Button_BackStep_Click(sender As Object, e As RoutedEventArgs)
        SelectStepTab(-1)
    End Sub

    Private Sub SelectStepTab(ByVal intStep As Integer)
        Dim i As Integer = TabControl_Kihon.SelectedIndex + intStep
        While i >= 0 AndAlso i < TabControl_Kihon.Items.Count
            Dim item As TabItem = TryCast(TabControl_Kihon.Items(i), TabItem)
            If item IsNot Nothing AndAlso item.Visibility = Visibility.Visible AndAlso item.IsEnabled Then
                item.IsSelected = True
                Exit Sub
            End If
            i += intStep
        End While
    End Sub
#End Region

#Region "帳票プレビューの表示倍率"
    ''' <summary>
    ''' The two zoom buttons carry Tag -1 (smaller) and 1 (larger) and move ScaleSlider1 by its
    ''' SmallChange.
    ''' </summary>
    Private Sub Button_Scale_Click(sender As Object, e As RoutedEventArgs)
        Dim intDirection As Integer = CInt(DirectCast(sender, FrameworkElement).Tag)
        ScaleSlider1.Value = ScaleSlider1.Value + intDirection * ScaleSlider1.SmallChange
    End Sub

    ''' <summary>
    ''' The three fit buttons carry the xlViewFitToViewer mode in Tag: FitToWidth, FitToHeight,
    ''' ShowEntire.
    ''' </summary>
    Private Sub Button_FitToViewer_Click(sender As Object, e As RoutedEventArgs)
        xlViewFitToViewer(CStr(DirectCast(sender, FrameworkElement).Tag))
    End Sub
#End Region

#Region "変更・出来高設計"
    ''' <summary>
    ''' 積算の追加: the dialog picks the free 積算ID (1 to 3), its title and input mode; the new
    ''' 積算 (with the settings of the 元設計 when its content is copied) is then made active.
    ''' </summary>
    Private Sub RibbonButton_積算追加_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim wnd As New Kihon_View_積算_変更出来高設計書_編集(_Kihon_ViewModel.T030_設計書インスタンス)
            wnd.Owner = Me
            If wnd.ShowDialog() = True Then
                Dim vm As ViewModel_T031_設計書_積算 = _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算
                vm.add積算(wnd._create積算ID, If(wnd.bln元設計の内容を複写する, vm.lstT031_設計書_積算.FirstOrDefault(Function(c) c.T031_L001_積算ID = wnd._source積算ID), Nothing))
                change積算(wnd._create積算ID)
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' 積算追加 is possible while a 積算ID from 1 to 3 is free; 積算削除 applies to an added 積算,
    ''' not to 積算 0.
    ''' </summary>
    Private Sub update積算追加削除ボタン()
        Dim lst = _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.lstT031_設計書_積算
        Dim active = _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算
        RibbonButton_積算追加.IsEnabled = lst.Where(Function(c) c.T031_L001_積算ID >= 1 AndAlso c.T031_L001_積算ID <= 3).Count < 3
        RibbonButton_積算削除.IsEnabled = active IsNot Nothing AndAlso active.T031_L001_積算ID <> 0
    End Sub

    ''' <summary>
    ''' Shows the document's 入力支援モード (T030_I012: 1 変更, 2 出来高, 0 新規・その他) in the ribbon.
    ''' </summary>
    Private Sub 設計書入力モード切り替え(ByVal 積算ID As Integer, ByVal 入力支援モード As Integer)
        ComboBox_設計書入力モード.SelectedValue = 入力支援モード
    End Sub

    Private Sub ComboBox_設計書入力モード_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If ComboBox_設計書入力モード.SelectedValue Is Nothing OrElse _Kihon_ViewModel Is Nothing Then Exit Sub
        _Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_I012_入力支援モード = CInt(ComboBox_設計書入力モード.SelectedValue)
    End Sub
#End Region

#Region "単価詳細設定・積算ボタン・帳票パターン"
    ''' <summary>
    ''' Binds the two 単価詳細設定 grids to the view model's 基礎 and 損料 collections.
    ''' </summary>
    Private Sub ExGcSpreadGrid_TankaSyusaiSettei_SetItemsSource()
        ExGcSpreadGrid_TankaSyusaiSettei_Kiso.ItemsSource = _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_基礎
        ExGcSpreadGrid_TankaSyusaiSettei_Sonryou.ItemsSource = _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_損料
    End Sub

    ''' <summary>
    ''' Shows a 積算 button (0 to 3) for each 積算 the document holds, captioned with its title.
    ''' </summary>
    Private Sub change積算1_4ButtonUpdate()
        Dim lst = _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.lstT031_設計書_積算
        Dim buttons As Button() = {Button_積算0, Button_積算1, Button_積算2, Button_積算3}
        Dim texts As TextBlock() = {TextBlock_積算0, TextBlock_積算1, TextBlock_積算2, TextBlock_積算3}
        Dim tips As TextBlock() = {TextBlock_積算0_ToolTip, TextBlock_積算1_ToolTip, TextBlock_積算2_ToolTip, TextBlock_積算3_ToolTip}
        For 積算ID As Integer = 0 To 3
            Dim id As Integer = 積算ID
            If lst.Any(Function(c) c.T031_L001_積算ID = id) Then
                Dim title As String = _Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.get積算タイトル(id)
                texts(id).Text = title
                tips(id).Text = title
                buttons(id).Visibility = Visibility.Visible
            Else
                buttons(id).Visibility = Visibility.Collapsed
            End If
        Next
    End Sub

    ''' <summary>
    ''' A pattern picked by the user is applied as ComboBox_帳票パターン_filter_and_Select applies one:
    ''' stored in Selected_帳票パターン and shown through Update帳票画面.
    ''' </summary>
    Private Sub Select_View_ComboBox_CyouhyouPattern_SelectionChanged(sender As Object, e As EventArgs)
        Dim row As Row_CyouhyouPatternMaster = TryCast(Select_View_ComboBox_CyouhyouPattern.SelectedItem, Row_CyouhyouPatternMaster)
        If row Is Nothing Then Exit Sub
        ComboBox_帳票パターン_filter_and_Select("", row, False)
    End Sub
#End Region

#Region "工事情報の入力シート"
    ''' <summary>
    ''' The automatic fit queued after a template is opened (Kihon_View.CyohyoTeigi, through the parameterless
    ''' Delegete1) shows the whole sheet.
    ''' </summary>
    Private Sub xlViewFitToViewer()
        xlViewFitToViewer("ShowEntire")
    End Sub

    ''' <summary>
    ''' Rows whose 表示 check box is off are hidden (rows without the column stay visible).
    ''' </summary>
    Private Sub InputSheet_RowsVisibilityChange()
        If GcSpreadGrid_工事情報.Columns("表示") Is Nothing Then Exit Sub
        Dim col As Integer = GcSpreadGrid_工事情報.Columns("表示").Index
        For i As Integer = 0 To GcSpreadGrid_工事情報.RowCount - 1
            Dim value As Object = GcSpreadGrid_工事情報.Cells(i, col).Value
            GcSpreadGrid_工事情報.Rows(i).IsVisible = (value Is Nothing OrElse CBool(value))
        Next
    End Sub

    ''' <summary>
    ''' 表示編集: while the caption reads 表示編集 the hidden rows are shown so their 表示 box can be
    ''' ticked again (GcSpreadGrid_工事情報_CellEditEnded hides a row at once only under that caption);
    ''' the second click hides the unticked rows again.
    ''' </summary>
    Private Sub Button_ShowAllRows_Click(sender As Object, e As RoutedEventArgs)
        If CStr(Button_表示編集.Content) = "表示編集" Then
            For i As Integer = 0 To GcSpreadGrid_工事情報.RowCount - 1
                GcSpreadGrid_工事情報.Rows(i).IsVisible = True
            Next
            Button_表示編集.Content = "表示編集終了"
        Else
            Button_表示編集.Content = "表示編集"
            InputSheet_RowsVisibilityChange()
        End If
    End Sub
#End Region

#Region "単価詳細設定の検証表示"
    ''' <summary>
    ''' Handler of 単価詳細設定の変更_セル単位: marks one cell of the 基礎 or 損料 grid with the
    ''' validation message (pink background and the cell's tool tip), or clears the mark when the
    ''' message is empty; the warning image shows while a message stands.
    ''' </summary>
    Private Sub 単価詳細設定_Validation_Info_Row(ByVal 変更されたSS As String, ByVal 変更された行 As Integer, ByVal 変更されたカラム名 As String, ByVal Message As String)
        Try
            Dim grid As SkClasses.WPF.Windows.SpreadGrid.ExGcSpreadGrid
            Select Case 変更されたSS
                Case "基礎"
                    grid = ExGcSpreadGrid_TankaSyusaiSettei_Kiso
                Case "損料"
                    grid = ExGcSpreadGrid_TankaSyusaiSettei_Sonryou
                Case Else
                    Exit Sub
            End Select
            If 変更された行 < 0 OrElse 変更された行 >= grid.RowCount OrElse grid.Columns(変更されたカラム名) Is Nothing Then Exit Sub

            Dim col As Integer = grid.Columns(変更されたカラム名).Index
            If String.IsNullOrEmpty(Message) Then
                grid.Cells(変更された行, col).Background = New SolidColorBrush(Colors.White)
            Else
                grid.Cells(変更された行, col).Background = New SolidColorBrush(Colors.LightPink)
                Image_単価詳細設定.Visibility = Visibility.Visible
            End If
            grid.ToolTip_Update対応表(変更された行, 変更されたカラム名, Message)
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Clears every mark and validates all rows again; the view model reports each cell through
    ''' 単価詳細設定の変更_セル単位. (The callers pass False.)
    ''' </summary>
    Private Sub 単価詳細設定_Validation_Info_ALL(ByVal blnMessage As Boolean)
        単価詳細設定_Validation_Clear()
        _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_Validation_ALL()
    End Sub

    ''' <summary>
    ''' Handler of 単価詳細設定の変更_行の追加: a row added to or removed from a grid shifts the rows
    ''' below, so all marks are made again.
    ''' </summary>
    Private Sub 単価詳細設定の変更_行の追加(ByVal 変更されたSS As String, ByVal Message As String, ByVal 追加or削除 As Boolean)
        単価詳細設定_Validation_Info_ALL(False)
    End Sub
#End Region

#Region "連鎖更新の開始位置・歩掛年度の抽出"
    ''' <summary>
    ''' The step changeCombo_広島佐賀 starts its chain from (its 変更の起きたComboIndex): 2 the calculation
    ''' setting, 5 the labour-rate year.
    ''' </summary>
    Private Enum change_kind As Integer
        計算設定 = 2
        歩掛年度 = 5
    End Enum

    ''' <summary>
    ''' The labour-rate year rows (歩掛年度) whose period holds the month of the selected orderer's reference
    ''' unit-price table (基準_単価名, newest month of that name). Used by Create歩掛年度表示リストAnd歩掛年月日 to
    ''' preselect a 歩掛年月日 for an orderer that names a reference price.
    ''' </summary>
    Private Function 基準_単価名で抽出(ByVal row As Row_歩掛年月日) As Boolean
        Dim name As String = _Kihon_ViewModel.Selected_発注者マスター.基準_単価名
        Dim n As Row_TankaName = New ViewModel_Tanka()._lstTankaName.Where(Function(x) x.TankaName = name AndAlso x.TableName_年月 > 0).
                                     OrderByDescending(Function(x) x.TableName_年月).FirstOrDefault()
        If n Is Nothing Then Return False
        Dim d As New Date(n.TableName_年月 \ 100, Math.Max(1, Math.Min(12, n.TableName_年月 Mod 100)), 1)
        Return row.開始年月日 <= d AndAlso d <= row.終了年月日
    End Function

    ''' <summary>
    ''' The labour-rate year filters of the Hiroshima orderers whose year depends on the contract period:
    ''' master_歩掛年度_Hj for 広島市委託, master_歩掛年度_HK for 広島県農林.
    ''' </summary>
    Private ReadOnly Instance_歩掛年度_抽出 As New 歩掛年度_抽出

    Private Class 歩掛年度_抽出
        Public ReadOnly master_歩掛年度_Hj As New 歩掛年度_期間
        Public ReadOnly master_歩掛年度_HK As New 歩掛年度_期間
    End Class

    ''' <summary>
    ''' A period (from date大小期限 to date開始期限) and the orderer kind: a labour-rate year row passes when its
    ''' 歩掛年月日 lies in the period and the row is shown for every orderer (表示区分 with 全て) or for that kind.
    ''' </summary>
    Private Class 歩掛年度_期間
        Private _開始 As Date
        Private _終了 As Date
        Private _発注者区分 As String = ""

        Public Sub Set条件(ByVal date開始 As Date, ByVal date終了 As Date, ByVal str発注者区分 As String)
            _開始 = date開始
            _終了 = date終了
            _発注者区分 = str発注者区分
        End Sub

        Public Function 歩掛年月チェック(ByVal row As Row_歩掛年月日) As Boolean
            If row.歩掛年月日 < _開始 OrElse row.歩掛年月日 > _終了 Then Return False
            Return row.表示区分 IsNot Nothing AndAlso (row.表示区分.Contains("全て") OrElse row.表示区分 = _発注者区分)
        End Function
    End Class
#End Region

#Region "共通部品"
    ''' <summary>
    ''' The window's common parts (共通部品) its rules hand on: dic_DocumentTypeID_to_H2年度版, the H2 year edition of
    ''' each document type, given to the unit-price pattern rule (Kihon_View.ValidationInfo Validation_Info_歩掛年月日). Nothing in
    ''' this repository names an entry, so it stays empty.
    ''' </summary>
    Private ReadOnly ViewModel共通部品作成 As New 共通部品作成

    Private Class 共通部品作成
        Public ReadOnly dic_DocumentTypeID_to_H2年度版 As New Dictionary(Of String, String)
    End Class
#End Region

#Region "自動読込"
    ''' <summary>
    ''' 基本情報読込み: reads the basic information of the document's ordering documents (T030_M900_自動読込ファイル_自動)
    ''' through the ordering-document converter (H2.PDFConv.KihonDataConverter.ReadKihonData, with the orderer's read
    ''' definition). What it reads becomes the document's auto-read result (T030_M900_自動読込定義ID_自動 /
    ''' 自動読込基本情報 / 自動読込歩掛年月, the packed files) and the view model's 自動読込_* values; the read values fill
    ''' the 工事情報 items of the same name, and the orderer, unit-price date and region are selected as the auto-read
    ''' steps select them (changeCombo_自動読み込み); when they settle, the document is saved (KihonYomikomiCompleteCheck).
    ''' When nothing is read the document keeps the result it holds. The 設計書読込 tab and the result panel are set up
    ''' (KihonJohoYomikomi環境構築) and the window, which the callers disable before the read, is enabled again. Every
    ''' caller passes False for bln; the callers do not show its meaning.
    ''' </summary>
    Private Sub KihonJohoYomikomi(ByVal bln As Boolean)
        Try
            Dim t030 As H2Classes.Model.Row_T030_設計書 = _Kihon_ViewModel.T030_設計書インスタンス._T030_設計書
            If _pdfconvkihon Is Nothing Then _pdfconvkihon = New PDFConv.KihonDataConverter
            If _bln進捗アニメ表示 Then KihonJohoYomikomiProgressShow("定義判別開始", "", "")

            Dim str定義ID As String = "", str定義名 As String = "", str基本Files As String = "", str明細Files As String = ""
            Dim dic As Dictionary(Of String, Object) = Nothing
            If _pdfconvkihon.ReadKihonData(t030.T030_M900_自動読込ファイル_自動, t030.T030_M900_PDF読込定義ID,
                                           str定義ID, str定義名, dic, str基本Files, str明細Files) AndAlso dic IsNot Nothing Then
                _bln自動読込成功 = True
                If _bln進捗アニメ表示 Then KihonJohoYomikomiProgressShow("基本読込開始", str定義名, str基本Files & "[,]" & str明細Files)

                Dim sk As New SkClasses.Common.Dictionary
                Dim str基本情報 As String = ""
                sk.dicserialize(0, dic, str基本情報)
                t030.T030_M900_自動読込定義ID_自動 = str定義ID
                t030.T030_M900_自動読込基本情報 = New SkClasses.Common.SkStringMath.SkStringData().KeywordHenkanToKey(str基本情報)
                t030.T030_M900_自動読込歩掛年月 = CStr(sk.ValueGet(dic, "歩掛年月", ""))
                KihonJohoYomikomi_FileHozen(str基本Files, str明細Files)

                With _Kihon_ViewModel
                    .自動読込_発注者 = CStr(sk.ValueGet(dic, "発注者", ""))
                    .自動読込_発注者名 = CStr(sk.ValueGet(dic, "発注者名", ""))
                    .自動読込_単価適用日 = CInt(Val(sk.ValueGet(dic, "単価適用日", "0")))
                    .自動読込_単価地区 = CStr(sk.ValueGet(dic, "単価地区", ""))
                    .自動読込_経費区分 = CStr(sk.ValueGet(dic, "経費区分", ""))
                    .自動読込_計算設定 = CStr(sk.ValueGet(dic, "計算設定", ""))
                    .自動読込_週休2日補正 = CStr(sk.ValueGet(dic, "週休2日補正", ""))
                    .自動読込_週休2日補正_確定済み = False
                    .Read自動読込歩掛年度()
                    If ._clt工事情報 IsNot Nothing Then
                        For Each r As H2Classes.Model.Row_工事情報 In ._clt工事情報
                            If r.工事情報_項目名 IsNot Nothing AndAlso dic.ContainsKey(r.工事情報_項目名) Then r.工事情報_項目値 = CStr(dic(r.工事情報_項目名))
                        Next
                    End If
                End With
                Update画面上の発注者名表示(False)
                If _bln進捗アニメ表示 Then KihonJohoYomikomiProgressShow("結果", str基本情報, "")

                ' A read that names no orderer keeps the one already chosen ("手動設定"); with none chosen it stays unresolved.
                Dim str発注者 As String = _Kihon_ViewModel.自動読込_発注者
                If String.IsNullOrEmpty(str発注者) AndAlso Select_View_ComboBox_Haccyuusya.SelectedItem IsNot Nothing Then str発注者 = "手動設定"
                If changeCombo_自動読み込み(1, str発注者, _Kihon_ViewModel.自動読込_単価適用日, _Kihon_ViewModel.自動読込_単価地区) Then
                    KihonYomikomiCompleteCheck()
                End If
            End If
            KihonJohoYomikomi環境構築()
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        Finally
            Me.IsEnabled = True
        End Try
    End Sub
#End Region

#Region "ユーザー設定として保存"
    ''' <summary>
    ''' The orderer profile being saved (a new user profile, or the selected one when it is overwritten) takes
    ''' the settings shown in the window: a new profile first copies the selected orderer's settings; then the
    ''' ranked unit-price tables of 単価詳細設定, the labour-rate year, the display setting, the chosen calculation
    ''' setting and overhead class (not their rules, the keywords that narrow the pickers). The master list is
    ''' marked changed; the caller saves it.
    ''' </summary>
    Private Sub UpdateNew発注者(ByVal row As row_HaccyuusyaMaster, ByVal vm_haccyuusya As H2.Master.Master_View_Haccyuusya)
        If row Is Nothing Then Exit Sub
        Dim selected As row_HaccyuusyaMaster = _Kihon_ViewModel.Selected_発注者マスター
        If selected IsNot Nothing AndAlso selected IsNot row Then
            Dim keep As String() = {"ID", "ID2", "Name", "HyoujyunUser", "Kaisou_ID", "Kaisou_ParentID", "Kaisou_HyoujyunUser", "Kaisou_Order"}
            For Each pi In GetType(row_HaccyuusyaMaster).GetProperties()
                If pi.CanRead AndAlso pi.CanWrite AndAlso pi.GetIndexParameters().Length = 0 AndAlso Not keep.Contains(pi.Name) Then
                    pi.SetValue(row, pi.GetValue(selected, Nothing), Nothing)
                End If
            Next
        End If
        For i As Integer = 1 To 20
            Dim r As row_単価詳細設定 = _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_基礎.FirstOrDefault(Function(x) x.Order = i)
            CallByName(row, "Kiso" & i.ToString("00") & "TankaKijyunTable", CallType.Set, If(r Is Nothing, "", r.TankaKijyunTable))
            CallByName(row, "Kiso" & i.ToString("00") & "TankaName", CallType.Set, If(r Is Nothing, "", r.TankaName))
        Next
        For i As Integer = 1 To 10
            Dim r As row_単価詳細設定 = _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_損料.FirstOrDefault(Function(x) x.Order = i)
            CallByName(row, "Sonryou" & i.ToString("00") & "TankaKijyunTable", CallType.Set, If(r Is Nothing, "", r.TankaKijyunTable))
            CallByName(row, "Sonryou" & i.ToString("00") & "TankaName", CallType.Set, If(r Is Nothing, "", r.TankaName))
        Next
        If _Kihon_ViewModel.Selected_歩掛年月日 IsNot Nothing Then row.歩掛年度 = _Kihon_ViewModel.Selected_歩掛年月日.歩掛年度
        row.表示設定 = _Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_表示設定
        ' The chosen masters go where 004's window keeps them (Master_View_Haccyuusya_Sub); the rules stay keywords.
        If _Kihon_ViewModel.Selected_計算設定 IsNot Nothing Then
            row.KeisanSetteiHyoujyunUser = _Kihon_ViewModel.Selected_計算設定.HyoujyunUser
            row.KeisanSetteiID = _Kihon_ViewModel.Selected_計算設定.ID
            row.KeisanSetteiName = _Kihon_ViewModel.Selected_計算設定.Name
        End If
        Dim k As Row_KeihikubunMaster = _Kihon_ViewModel.Selected_経費区分
        If k IsNot Nothing Then
            row.KeihiKubunKaisouHyoujyunUser = k.Kaisou_HyoujyunUser : row.KeihiKubunKaisouID = k.Kaisou_ID
            row.KeihiKubunKubun = k.Kubun : row.KeihiKubunHyoujyunUser = k.HyoujyunUser : row.KeihiKubunType = k.Type
            row.KeihiKubunName = k.Name : row.KeihiKubunID = k.ID
        End If
        vm_haccyuusya._ViewModel_Haccyuusya.変更機能(True)
    End Sub
#End Region

#Region "帳票画面"
    ''' <summary>
    ''' Fills the report definition list (ComboBox_CyohyoTeigi) with the templates of the selected report pattern
    ''' (_dic帳票 of the pattern ID, its entries that are templates after Load_CyouhyouPattern): each item carries
    ''' the pattern ID (ID), the template ID (ID2) and the pattern's owner (HyoujyunUser). The first one is
    ''' selected, which loads its input sheet and preview (ComboBox_CyohyoTeigi_SelectionChanged).
    ''' </summary>
    Private Sub Update帳票画面()
        Try
            Dim pattern As Row_CyouhyouPatternMaster = _Kihon_ViewModel.Selected_帳票パターン
            Dim lst As New List(Of Row_Select_Base)
            If pattern IsNot Nothing AndAlso Not String.IsNullOrEmpty(pattern.ID) AndAlso _Kihon_ViewModel._dic帳票.ContainsKey(pattern.ID) Then
                Dim dic As New Dictionary(Of String, Object)
                If (New ViewModel_Innsatu).Load_CyouhyouPattern(TryCast(_Kihon_ViewModel._dic帳票(pattern.ID), Dictionary(Of String, Object)), dic) Then
                    _Kihon_ViewModel._dic帳票(pattern.ID) = dic
                    For Each kv In dic
                        If TypeOf kv.Value Is Dictionary(Of String, Object) Then
                            lst.Add(New Row_Select_Base With {.ID = pattern.ID, .ID2 = kv.Key, .Name = kv.Key, .HyoujyunUser = pattern.HyoujyunUser})
                        End If
                    Next
                End If
            End If
            ComboBox_CyohyoTeigi.ItemsSource = lst
            ComboBox_CyohyoTeigi.DisplayMemberPath = "Name"
            If lst.Count > 0 Then ComboBox_CyohyoTeigi.SelectedIndex = 0
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' The input sheet of the report's construction information: one row per item, the columns 表示 (shown in
    ''' the report), 項目名, 項目値 (entered) and 座標 (the cell of the preview the value goes to, hidden), bound
    ''' to the item rows.
    ''' </summary>
    Private Sub InputSheetSettings(ByVal clt As ItemPropertyChangedObservableCollection(Of Row_工事情報))
        With GcSpreadGrid_工事情報
            .AutoGenerateColumns = False
            .Columns.Clear()
            .Columns.Add(New Column With {.Name = "表示", .Header = "表示", .CellType = New CheckBoxCellType, .Binding = New Binding("工事情報_表示")})
            .Columns.Add(New Column With {.Name = "項目名", .Header = "項目名", .IsReadOnly = True, .Binding = New Binding("工事情報_項目名")})
            .Columns.Add(New Column With {.Name = "項目値", .Header = "項目値", .Binding = New Binding("工事情報_項目値")})
            .Columns.Add(New Column With {.Name = "座標", .Header = "座標", .IsVisible = False, .Binding = New Binding("工事情報_座標")})
            .ItemsSource = Nothing
            .ItemsSource = clt
        End With
    End Sub

    ''' <summary>出力用シートの作成: the opened template takes the entered values of the input sheet.</summary>
    Private Sub xlViewSheetSettings()
        set_KojiJyohoToXlViewer()
    End Sub

    ''' <summary>
    ''' Writes each entered value of the input sheet into the preview cell its 座標 (A1 form) names; the
    ''' reverse of GcSpreadGrid_xlViewer_CellEditEnded.
    ''' </summary>
    Private Sub set_KojiJyohoToXlViewer()
        For n As Integer = 0 To GcSpreadGrid_工事情報.RowCount - 1
            Dim pos As String = CStr(GcSpreadGrid_工事情報(n, "座標").Value)
            If String.IsNullOrEmpty(pos) Then Continue For
            Dim cpi As New CellPositionInfo(pos)
            cpi.PositionDecrement()
            If cpi.RowPosition < 0 OrElse cpi.RowPosition >= GcSpreadGrid_xlViewer.RowCount OrElse
               cpi.ColumnPosition < 0 OrElse cpi.ColumnPosition >= GcSpreadGrid_xlViewer.ColumnCount Then Continue For
            GcSpreadGrid_xlViewer(cpi.RowPosition, cpi.ColumnPosition).Value = GcSpreadGrid_工事情報(n, "項目値").Value
        Next
    End Sub

    ''' <summary>The input sheet edits as the preview does: Enter inserts a line break in the cell.</summary>
    Private Sub GcSpreadGrid_工事情報_EditElementShowing(sender As Object, e As EditElementShowingEventArgs)
        GcSpreadGrid_xlViewer_EditElementShowing(sender, e)
    End Sub
#End Region

#Region "積算の削除"
    ''' <summary>
    ''' 積算削除: after a confirmation, the active added 積算 (not 積算 0) is removed from the document and 積算 0
    ''' becomes active.
    ''' </summary>
    Private Sub RibbonButton_積算削除_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim vm As ViewModel_T031_設計書_積算 = _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算
            Dim active As Row_T031_設計書_積算 = vm.activeT031_設計書_積算
            If active Is Nothing OrElse active.T031_L001_積算ID = 0 Then Exit Sub
            If MessageBox.Show(Me, "「" & _Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.get積算タイトル(active.T031_L001_積算ID) & "」を削除します。" & vbCrLf & "よろしいですか？",
                               "確認", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) <> MessageBoxResult.Yes Then Exit Sub
            vm.lstT031_設計書_積算.Remove(active)
            change積算(0)
            update積算追加削除ボタン()
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub
#End Region


End Class
