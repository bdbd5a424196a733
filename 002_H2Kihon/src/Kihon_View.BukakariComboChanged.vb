' Handlers and helpers for a WPF window: they fit a spreadsheet viewer's zoom to its scroll
' viewport, check grid cell bounds and tune keyboard-started grid edits, and drive combo boxes for
' calculation settings, expense categories and work-rate year and date. The selection handlers act
' only when their combo has keyboard focus, so changes made in code skip them. Each reads and
' writes the shared `Selected_*` state on `_Kihon_ViewModel` and on `_Kihon_ViewModel_歩掛年月日`. It
' then calls `changeCombo_広島佐賀` to pass the new choice on to the other settings. `歩掛年月日の読み込み`
' fills the year combos that the year handler reads. Most exceptions are caught and written to
' both the event log and the file log, and the screen is left as it was.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports GrapeCity.Windows.SpreadGrid
Imports H2.Select
Imports SkClasses.WPF.Windows.SpreadGrid

Partial Public Class Kihon_View
    Inherits System.Windows.Window

#Region "Kihon_ViewModel"
#End Region

#Region " Tray Log "

#End Region 'Tray Log　End

#Region " Controls "
#End Region

#Region "React F12 Event Handler"
    ''' <summary>
    ''' Sets `ScaleSlider1` to the viewport size divided by the grid size plus a 50-unit margin. For
    ''' example, a viewport width of 1000 and a grid `ActualWidth` of 950 give 1000 / 1000 = 1.0 in
    ''' "FitToWidth". Any mode string other than the three cases leaves the slider unchanged.
    ''' </summary>
    Private Sub xlViewFitToViewer(ByVal strFittingMode As String)
        Try
            'Initialize the desired ViewPort.Size, and the Current Scale
            Dim ViewPortWidth As Integer = Me.ScrollViewer1.ViewportWidth
            Dim ViewPortHeight As Integer = Me.ScrollViewer1.ViewportHeight

            ' Before the first layout pass the viewport reports 0. Scaling then would set the
            ' slider to 0 or to a negative value, so the method leaves it alone.
            If ViewPortHeight <= 0 Or ViewPortWidth <= 0 Then Exit Sub

            ' An unmeasured grid would still give a finite ratio, viewport / 50, because of the
            ' margin, so this guard is what stops a meaningless zoom.
            If Me.GcSpreadGrid_xlViewer.ActualHeight <= 0 Or Me.GcSpreadGrid_xlViewer.ActualWidth <= 0 Then Exit Sub

            'Two modes Fit Sheet Width or Height
            Select Case strFittingMode
                Case "FitToWidth"
                    ' With a viewport width of 800 and a grid width of 1550, the ratio is 800 /
                    ' 1600 = 0.5, so the grid fits at half size including the margin.
                    Me.ScaleSlider1.Value = (ViewPortWidth / (Me.GcSpreadGrid_xlViewer.ActualWidth + 50))

                Case "FitToHeight"
                    Me.ScaleSlider1.Value = (ViewPortHeight / (Me.GcSpreadGrid_xlViewer.ActualHeight + 50))

                ' Fits by the longer side of the grid, height when the grid is taller than wide,
                ' so that the whole sheet is visible. `BeginInvoke` runs the assignment after the
                ' current dispatcher work. The grid size is read again at that time, while the
                ' viewport size was captured now.
                Case "ShowEntire"
                    If Me.GcSpreadGrid_xlViewer.ActualWidth < Me.GcSpreadGrid_xlViewer.ActualHeight Then
                        Me.Dispatcher.BeginInvoke(Sub()
                                                      Me.ScaleSlider1.Value = (ViewPortHeight / (Me.GcSpreadGrid_xlViewer.ActualHeight + 50))
                                                  End Sub)
                    Else
                        Me.Dispatcher.BeginInvoke(Sub()
                                                      Me.ScaleSlider1.Value = (ViewPortWidth / (Me.GcSpreadGrid_xlViewer.ActualWidth + 50))
                                                  End Sub)
                    End If
            End Select

        Catch ex As Exception
            ' A failure is only logged; the slider keeps its previous value.
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

#End Region

#Region "Grid Cell確認"
    ''' <summary>
    ''' Returns True only when 0 &lt;= row &lt; RowCount and 0 &lt;= col &lt; ColumnCount. With
    ''' RowCount 10, row 9 passes while rows 10 and -1 fail. On an empty grid every cell is out of
    ''' range.
    ''' </summary>
    Private Function CellIsInRangeOf(ByVal GcSpreadGrid1 As GcSpreadGrid, ByVal intRow As Integer, ByVal intCol As Integer) _
           As Boolean
        If GcSpreadGrid1.RowCount - 1 < intRow OrElse GcSpreadGrid1.ColumnCount - 1 < intCol _
            OrElse intRow < 0 OrElse intCol < 0 Then
            Return False
        End If

        Return True
    End Function

#End Region

    ''' <summary>
    ''' GcSpreadGrid_工事情報 CellBeginEdit time event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GcSpreadGrid_工事情報_CellBeginEdit(sender As Object, e As SpreadCellBeginEditEventArgs) _
        Handles GcSpreadGrid_工事情報.CellBeginEdit
        ' Only edits started by typing are adjusted: the caret goes to the end of the existing
        ' text and the grid handles navigation keys during the edit. Edits started by mouse or
        ' code keep the grid defaults.
        Select Case e.BeginEditAction
            Case SpreadBeginEditAction.Key
                e.EditCaretPosition = EditCaretPosition.TextEnd
                e.ProcessNavigationKeys = ProcessNavigationKeys.On
        End Select
    End Sub


    ''' <summary>
    ''' Gives both unit-price detail grids a combo cell type for "TankaSyuruiNo", built with
    ''' argument 0 for the Kiso grid and 2 for the Sonryou grid, and stores 20 and 10 in their first
    ''' columns' Tag.
    ''' </summary>
    Private Sub Kihon_View_Loaded_OLD(sender As Object, e As RoutedEventArgs)
        Try

            Me.ExGcSpreadGrid_TankaSyusaiSettei_Kiso.Columns("TankaSyuruiNo").CellType _
                = Me.TankaSyousaiSettei_Set_TankaSyuruiCombo(0)

            Me.ExGcSpreadGrid_TankaSyusaiSettei_Sonryou.Columns("TankaSyuruiNo").CellType _
                = Me.TankaSyousaiSettei_Set_TankaSyuruiCombo(2)

            '単界詳細設定
            'SortKey -  99
            Me.ExGcSpreadGrid_TankaSyusaiSettei_Kiso.Columns(0).Tag = 20
            Me.ExGcSpreadGrid_TankaSyusaiSettei_Sonryou.Columns(0).Tag = 10

        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' If setup fails the whole window is disabled, so the user cannot work on grids that
            ' were only half configured.
            Me.IsEnabled = False
        End Try

    End Sub
    ''' <summary>
    ''' Runs the calculation-setting change in a fixed order: store the new row, reload it from the
    ''' master, apply the orderer's settings, check for conflicts, then refresh the displayed
    ''' settings with `設定内容更新`.
    ''' </summary>
    Private Sub Select_View_ComboBox_KeisanSettei_SelectionChanged_OLD(ByVal sender As Object, e As EventArgs)
        Try
            Dim obj = TryCast(sender, Select_View_ComboBox)
            ' Only a change the user makes is processed; setting `SelectedItem` from code while
            ' focus is elsewhere does nothing here.
            If obj.IsKeyboardFocusWithin Then
                Dim strMsg As String = ""

                ' Starts from an empty row so that reading `ID` and `HyoujyunUser` below works
                ' when no orderer is selected.
                Dim HaccyuulRow As H2Classes.Model.row_HaccyuusyaMaster = New H2Classes.Model.row_HaccyuusyaMaster
                If Select_View_ComboBox_Haccyuusya.SelectedItem IsNot Nothing Then
                    '歴史行は、違うオブジェクトなので、「モデル」の「Select_Base」をキャストします。
                    HaccyuulRow = TryCast(Select_View_ComboBox_Haccyuusya.SelectedItem, H2Classes.Model.row_HaccyuusyaMaster)

                End If
                'String　型に変換できているか否かを返す
                'HaccyuusyaIDを　「mint_Base_Haccyuusya_ID」に代入
                Dim intHaccyuusyaID As Integer
                ' The parse result is ignored; a non-numeric ID leaves the orderer ID at 0.
                Integer.TryParse(HaccyuulRow.ID, intHaccyuusyaID)
                Dim mint_Base_Haccyuusya_ID = intHaccyuusyaID

                Dim mstr_Base_Haccyuusya_StandardUser As String = HaccyuulRow.HyoujyunUser

                Dim keisanRow = TryCast(obj.SelectedItem, H2Classes.Model.Row_KeisanSetteiMaster)

                ' A failed step throws an `ApplicationException` that the catch below logs. All
                ' later steps, including the display refresh, are then skipped.
                If _Kihon_ViewModel.Set_KeisanSettei(_Kihon_ViewModel.Selected_計算設定, keisanRow) = False Then
                    Throw New System.ApplicationException("計算設定を更新できませんでした。 処理を中断します。")
                End If

                '選択された計算設定
                '選択された計算設定のID
                Dim mint_Base_KeisanSettei_ID As Integer
                Integer.TryParse(CType(keisanRow.ID, String), mint_Base_KeisanSettei_ID)

                '選択された計算設定のＩＤ

                Dim mstr_Base_KeisanSettei_StandardUser As String = keisanRow.HyoujyunUser

                Dim strMsg_MasterFileType As String = ""

                Dim bln全成功 As Boolean

                Dim selFlg As String = ""


                If Not _Kihon_ViewModel.Get_KeisanSettei_From_KeisanSetteiMaster _
                    (_Kihon_ViewModel.Selected_計算設定, mint_Base_KeisanSettei_ID, mstr_Base_Haccyuusya_StandardUser) Then
                    Throw New System.ApplicationException("計算設定マスター（計算設定）が読み込みできませんでした。 処理を中断します。")
                End If

                ' The result of applying the orderer master is not acted on; both branches
                ' continue the same way.
                If Not _Kihon_ViewModel.Set_HaccyuusyaMaster_To_KeisanSettei _
                    (_Kihon_ViewModel.Selected_計算設定, mint_Base_Haccyuusya_ID, mstr_Base_Haccyuusya_StandardUser, selFlg) Then
                Else


                End If

                Dim msgType As Windows.Visibility = Visibility.Hidden

                Dim bln成功 As Boolean =
                    _Kihon_ViewModel.Check_発注者マスター_And_計算設定 _
                                    (_Kihon_ViewModel.Selected_計算設定,
                                     mint_Base_Haccyuusya_ID,
                                     mstr_Base_Haccyuusya_StandardUser,
                                     strMsg,
                                     msgType)
                ''発注者マスター　設定の矛盾を表示
                If _Kihon_ViewModel.Check_発注者マスター_And_All(strMsg) Then
                    ' The orderer-master conflict message is shown only when
                    ' `Check_発注者マスター_And_All` returns True for the message it filled.
                    Validation_Info_発注者マスター(strMsg)
                Else
                End If
                設定内容更新()
            End If

        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

    End Sub

    ''' <summary>
    ''' (初期表示)計算設定がない場合は、
    ''' 画面項目比比[初期値名称]　と計算設定マスターにある項目名称が　一致していれば
    ''' それを設定する。
    ''' 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Select_View_Combo_KeisanSettei初期表示設定()
        ' Chooses the initial calculation-setting item. With no stored ID it matches the
        ' document's initial-value name. With an ID that starts with "-" it clears the selection.
        ' Otherwise it needs both ID and standard user to match. When the options list is Nothing,
        ' nothing happens.
        Dim selItems As List(Of H2Classes.Model.Row_Select_Base) = Me.Select_View_ComboBox_KeisanSettei.DispMeisais

        If selItems Is Nothing Then
        Else
            Try
                Dim mobjT031_A042_計算設定マスター_ID _
                    = Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_A042_計算設定マスター_ID
                Dim mobjT031_A042_計算設定マスター_標準ユーザー _
                    = Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_A042_計算設定マスター_標準ユーザー

                ' With no stored ID, the first option whose Name equals `T030_A008_初期値名称` is
                ' selected. An empty name or no match leaves the selection as it is.
                If mobjT031_A042_計算設定マスター_ID Is Nothing Then
                    Dim mstr_T030_A008_初期値名称 As String = _
                        Me._Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_A008_初期値名称
                    If String.IsNullOrEmpty(mstr_T030_A008_初期値名称) Then
                    Else
                        '見つかったら取得
                        Dim mobjRow_Select_Base As H2Classes.Model.Row_Select_Base _
                            = selItems.Where(Function(p) p.Name = mstr_T030_A008_初期値名称).FirstOrDefault
                        If mobjRow_Select_Base Is Nothing Then
                        Else

                            Me.Select_View_ComboBox_KeisanSettei.SelectedItem = mobjRow_Select_Base
                        End If
                    End If
                Else
                    ' A leading "-" is stripped before lookup, so "-12" is searched as "12". When
                    ' that ID exists the combo is set to blank rather than to the found row; when
                    ' it does not exist the selection is left as it is.
                    If mobjT031_A042_計算設定マスター_ID.StartsWith("-") Then
                        '側溝だった場合の設定
                        mobjT031_A042_計算設定マスター_ID _
                            = mobjT031_A042_計算設定マスター_ID.TrimStart("-"c)
                        '見つかったら取得
                        Dim mobjRow_Select_Base As H2Classes.Model.Row_Select_Base _
                            = selItems.Where(Function(p) p.ID = mobjT031_A042_計算設定マスター_ID).FirstOrDefault
                        If mobjRow_Select_Base Is Nothing Then
                        Else
                            '計算設定がない場合の表示設定　今は空白を設定
                            Me.Select_View_ComboBox_KeisanSettei.SelectedItem = CType(Nothing, H2Classes.Model.Row_Select_Base)
                        End If
                    Else
                        '見つかったら取得
                        Dim mobjRow_Select_Base As H2Classes.Model.Row_Select_Base _
                            = selItems.Where(Function(p) p.ID = mobjT031_A042_計算設定マスター_ID _
                                             AndAlso p.HyoujyunUser = mobjT031_A042_計算設定マスター_標準ユーザー).FirstOrDefault
                        ' Both ID and standard user must match and the first match wins. With no
                        ' match the current selection is kept.
                        If mobjRow_Select_Base Is Nothing Then
                        Else

                            Me.Select_View_ComboBox_KeisanSettei.SelectedItem = mobjRow_Select_Base
                        End If
                    End If
                End If

            Catch ex As Exception
                Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Finally
            End Try
        End If

    End Sub


    ''' <summary>
    ''' For each of the two messages: an empty message removes the tooltip and warning icon and
    ''' restores the gray (112,112,112) grid border. Text shows it in a light-pink tooltip with a
    ''' red warning icon and a red border. Returns False only when an exception was logged.
    ''' </summary>
    Private Function 単価詳細設定_Validation_Info_OLD(ByVal strMessage_Kiso As String, ByVal strMessage_Sonryou As String) As Boolean
        Try
            '基礎　ツールチップ
            Dim tltKiso = New ToolTip()
            ' The orderer's `Comments_TankaSyousaiSettei` gets the mismatch notice when either
            ' message has text, and is cleared only when both are empty.
            If String.IsNullOrEmpty(strMessage_Kiso) And String.IsNullOrEmpty(strMessage_Sonryou) Then
                Me._Kihon_ViewModel.Selected_発注者マスター.Comments_TankaSyousaiSettei = ""
            Else
                Me._Kihon_ViewModel.Selected_発注者マスター.Comments_TankaSyousaiSettei = "単価詳細設定が違います。"
            End If
            If String.IsNullOrEmpty(strMessage_Kiso) Then
                ' The empty message is placed in a tooltip that is never attached; the image's
                ' tooltip is cleared instead.
                tltKiso.Content = strMessage_Kiso

                '背景色をリセット
                tltKiso.ClearValue(BackgroundProperty)

                '入力　ToolTip
                Image_単価詳細設定.ClearValue(ToolTipProperty)

                '画像をセット
                Me.Image_単価詳細設定.Source = Nothing

                Me.ExGcSpreadGrid_TankaSyusaiSettei_Kiso.BorderBrush _
                    = New SolidColorBrush( _
                        Color.FromArgb(255, 112, 112, 112))


            Else
                tltKiso.Content = strMessage_Kiso
                tltKiso.Background = New SolidColorBrush(Colors.LightPink)
                '入力　ToolTip
                Me.Image_単価詳細設定.ToolTip = tltKiso
                '画像をセット
                Me.Image_単価詳細設定.Source = ResourceManager.ToBitmapSource(My.Resources._109_AllAnnotations_RedWarning_256)

                Me.ExGcSpreadGrid_TankaSyusaiSettei_Kiso.BorderBrush _
                    = New SolidColorBrush(Colors.Red)
            End If
            '損料　ツールチップ
            Dim tltSonryou = New ToolTip()
            If String.IsNullOrEmpty(strMessage_Sonryou) Then
                tltSonryou.Content = strMessage_Sonryou

                '背景色をリセット
                tltSonryou.ClearValue(BackgroundProperty)

                '入力　ToolTip
                Me.Image_TankaSyousaiSettei_Sonryou.ClearValue(ToolTipProperty)

                '画像をセット
                Me.Image_TankaSyousaiSettei_Sonryou.Source = Nothing

                Me.ExGcSpreadGrid_TankaSyusaiSettei_Sonryou.BorderBrush _
                    = New SolidColorBrush(
                        Color.FromArgb(255, 112, 112, 112))


            Else
                tltSonryou.Content = strMessage_Sonryou
                tltSonryou.Background = New SolidColorBrush(Colors.LightPink)
                '入力　ToolTip
                Me.Image_TankaSyousaiSettei_Sonryou.ToolTip = tltSonryou
                '画像をセット
                Me.Image_TankaSyousaiSettei_Sonryou.Source = ResourceManager.ToBitmapSource(My.Resources._109_AllAnnotations_RedWarning_256)


                Me.ExGcSpreadGrid_TankaSyusaiSettei_Sonryou.BorderBrush _
                    = New SolidColorBrush(Colors.Red)
            End If


            Return True
        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' 経費区分　読込と設定
    ''' 選択肢の読込
    ''' ルールによる設定
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Select_View_ComboBox_KeihiKubun_Set() As Object

        '発注者マスターの経費区分を　読込選択する
        If Not _
            _Kihon_ViewModel.Get_Keihikubun_From_HaccyuusyaMaster _
                (_Kihon_ViewModel.Selected_経費区分,
                 _Kihon_ViewModel.Selected_発注者マスター.ID,
                 _Kihon_ViewModel.Selected_発注者マスター.HyoujyunUser) Then
            ' This method has no catch, so a failed load reaches the caller, and the combo and
            ' rule update below are not touched.
            Throw New System.ApplicationException(
                "発注者マスター（経費区分）が読み込みできませんでした。 処理を中断します。")
        Else

        End If

        ' The combo's view model is created only on first use; later calls reuse it with the new
        ' filter rule.
        If _
            Select_View_ComboBox_経費区分.ViewModel Is Nothing Then

            Select_View_ComboBox_経費区分.ViewModel =
                New H2.Select.Select_ViewModel_KeihiKubun()
        End If

        'filterRuleに「経費区分ルール」を追加
        Select_View_ComboBox_経費区分.filterRule =
            _Kihon_ViewModel.Selected_発注者マスター.KeihiKubunRule

        '選択されたコンボ値を　空にする
        Select_View_ComboBox_経費区分.SelectedItem = CType(Nothing, H2Classes.Model.Row_Select_Base)
        '「発注者マスター（経費区分）」　が選択肢に存在していたら　「View　コンボ　経費区分」に　選択した「経費区分」を設定する
        If Select_View_ComboBox_経費区分.Exists_Meisai(_Kihon_ViewModel.Selected_経費区分) Then

            ' Because the selection was cleared just above, a category that the new filter
            ' excludes leaves the combo empty instead of showing the old item.
            Select_View_ComboBox_経費区分.SelectedItem = _Kihon_ViewModel.Selected_経費区分
        End If


        ' The rule update runs whether or not the category was found among the options.
        _Kihon_ViewModel.RuleUpdate_KeihiKubun( _
            blnUpdate:=True, _
            rowKeihiKubun:=_Kihon_ViewModel.Selected_経費区分)

    End Function

#Region " 単価詳細設定 March 12, 2016 "
#Region " Kihon_ViewModel Field "
#End Region

#Region " Kihon_ViewModel Initialization「読込と設定」"

#Region " 歩掛年度・歩掛年月日 "

    ''' <summary>
    ''' Loads the year and date lists, binds the year combo, and preselects the first history entry.
    ''' Returns True on success; after a logged exception it falls through and returns False.
    ''' </summary>
    Private Function 歩掛年月日の読み込み() As Boolean
        Try
            _Kihon_ViewModel_歩掛年月日.getItemsSource()

            ComboBox_歩掛年度.ItemsSource = _Kihon_ViewModel_歩掛年月日.lst歩掛年度のみ
            ComboBox_歩掛年度.DisplayMemberPath = "DispLabel"

            If _Kihon_ViewModel_歩掛年月日.lst歩掛年度_履歴.Count > 0 Then

                Me.ComboBox_歩掛年度_履歴.ItemsSource = _Kihon_ViewModel_歩掛年月日.lst歩掛年度_履歴
                '歩掛年度　初期選択のデータコンテキストの時にはイベントを抑止する
                RemoveHandler Me.ComboBox_歩掛年度_履歴.SelectionChanged, AddressOf ComboBox_歩掛年月日_履歴_SelectionChanged
                ' The history handler is detached around this assignment, so the initial selection
                ' does not run `ComboBox_歩掛年月日_履歴_SelectionChanged`. It is attached again straight
                ' after.
                Me.ComboBox_歩掛年度_履歴.SelectedItem = _Kihon_ViewModel_歩掛年月日.lst歩掛年度_履歴.First
                AddHandler Me.ComboBox_歩掛年度_履歴.SelectionChanged, AddressOf ComboBox_歩掛年月日_履歴_SelectionChanged
            End If

            Return True

        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

    End Function

#End Region
#End Region

#Region "Kihon_View　- Kihon_ViewModel Event Handlers"

#Region " 歩掛年月日 "

    ''' <summary>
    ''' After a year is picked, this works out the date that the orderer's year and month rules
    ''' give. It then updates the expense name and the dependent settings, and either finishes
    ''' automatic loading or refreshes the per-work-type year list.
    ''' </summary>
    Private Sub ComboBox_歩掛年度_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Try
            If Me.ComboBox_歩掛年度.IsKeyboardFocusWithin Then

                ' 歩掛年月日　処理前の年月のみの日付　取得
                Dim mdtm歩掛年月日_Before_ItemChange As DateTime
                ' 1900-01-01 stands for "nothing selected", so any real date chosen later counts
                ' as a change in the check at the end.
                If _Kihon_ViewModel.Selected_歩掛年月日 IsNot Nothing Then
                    mdtm歩掛年月日_Before_ItemChange = _Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日
                Else
                    mdtm歩掛年月日_Before_ItemChange = DateSerial(1900, 1, 1)
                End If

                '新規歩掛年月日の予定行
                Dim mobjRow_歩掛年月日New As H2Classes.Model.Row_歩掛年月日 = TryCast(Me.ComboBox_歩掛年度.SelectedItem, H2Classes.Model.Row_歩掛年月日)
                If mobjRow_歩掛年月日New IsNot Nothing Then

                    '新規行を適用して良ければ　歩掛年月日　ローカル選択行の更新と、その他更新
                    Dim mdtm歩掛年月日_New As Date
                    Dim strNewNengetuContidion_歩掛年度 As String

                    Dim 更新済歩掛年月リスト As IEnumerable(Of H2Classes.Model.Row_歩掛年月日) = Me._Kihon_ViewModel_歩掛年月日.lst歩掛年月日全て.Select(Function(p) p)

                    Dim resultRowAppy As Boolean


                    Dim mobjRow_歩掛年月日 As New H2Classes.Model.Row_歩掛年月日

                    ' Fills `mobjRow_歩掛年月日` from the selected year, the orderer's year, month and
                    ' display rules, the unit-price date and the current per-work-type year.
                    _Kihon_ViewModel_歩掛年月日.ルールによる歩掛年月日の取得(
                    mobjRow_歩掛年月日,
                    mobjRow_歩掛年月日New.歩掛年度,
                    _Kihon_ViewModel.Selected_発注者マスター.歩掛年度ルール,
                    _Kihon_ViewModel.Selected_発注者マスター.歩掛年月ルール,
                    _Kihon_ViewModel.Selected_単価適用日,
                    _Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール,
                    True,
                    _Kihon_ViewModel.Selected_発注者マスター.ID,
                    _Kihon_ViewModel.Selected_工種別歩掛年度,
                    _Kihon_ViewModel.Selected_発注者マスター.KeyWord
                )

                    If mobjRow_歩掛年月日 Is Nothing Then

                    Else

                        Dim s = mobjRow_歩掛年月日.歩掛年月日
                        Dim selRowKeihikubun = _Kihon_ViewModel.Selected_発注者マスター.get経費区分()
                        ' The expense category's name is replaced by the name `getItemRow` returns
                        ' for the same ID on the new date, so the label matches that date.
                        Dim rowHit = Me.Select_View_ComboBox_経費区分.ViewModel.getItemRow(selRowKeihikubun.ID, mobjRow_歩掛年月日.歩掛年月日)
                        selRowKeihikubun.Name = rowHit.Name

                        ' Called with 5 and the text "前回選択", where the date handler below passes 6
                        ' and the selected weekly-holiday correction.
                        Call changeCombo_広島佐賀(5,
                                           _Kihon_ViewModel.Selected_発注者マスター,
                                           _Kihon_ViewModel.Selected_計算設定,
                                           _Kihon_ViewModel.Selected_単価適用日,
                                           _Kihon_ViewModel.Selected_単価地区,
                                           mobjRow_歩掛年月日.歩掛年月日,
                                           "前回選択",
                                           selRowKeihikubun,
                                           _Kihon_ViewModel.Selected_帳票パターン,
                                           積算切り替え中:=False)


                        ' During automatic loading the settings are checked. On success, loading
                        ' is completed and the pending flag cleared. On failure the message is
                        ' shown, the combo named in `strResultSenderName` is opened, and in the IH
                        ' layout the summary tab is selected first. Either way the method returns
                        ' before the per-work-type refresh.
                        If Me._bln未確定発注者_自動読込 OrElse Me._bln自動読込成功 Then
                            Dim strErrMsg As String = ""
                            Dim strResultSenderName As String = ""
                            If Me.設定確定チェック(strErrMsg, strResultSenderName) Then
                                'エラー無しの時
                                Me.KihonYomikomiCompleteCheck()
                                Me._bln未確定発注者_自動読込 = False
                            Else
                                'エラーありの時
                                If Me.IsLayout_IH Then
                                    Me.TabItem_SoukatuJyouhou.IsSelected = True
                                Else
                                End If

                                MessageBox.Show(Me, strErrMsg)
                                ComboBoxDropDownOpen(strResultSenderName)
                            End If
                            Exit Sub
                        Else

                        End If



                        '工種別歩掛年度は、歩掛年月日とは関係なく、表示設定-ルールによって、歩掛年月日へのデータコンテキストを設定していく


                        _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_M900_単価詳細設定_手動更新 = False
                        ' The manual-update flag is cleared on both the stored document row and
                        ' the unit-price view model, which keeps the two in step after the date
                        ' change.
                        Me._Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._bln手動更新 = False


                        If Me._Kihon_ViewModel_歩掛年月日 Is Nothing Then

                        Else

                            '工種別歩掛年月日リストの一覧再設定（工事選択時に　選択された年月日以降の最後の年月に絞り込ま
                            Me._Kihon_ViewModel_歩掛年月日.SetBukakariNenGetuList _
                                (_Kihon_ViewModel.Selected_工種別歩掛年度, _Kihon_ViewModel_歩掛年月日.ListKosyubetuBukakari, _Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日, _
                                 _Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール, _Kihon_ViewModel.Selected_単価適用日)
                            '工種別歩掛年度を　新しい年度の最後に設定
                            _Kihon_ViewModel.Selected_工種別歩掛年度 = _Kihon_ViewModel_歩掛年月日.GetKosyubetuBukakariData _
                                   (_Kihon_ViewModel_歩掛年月日.ListKosyubetuBukakari,
                                   _Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日)

                            ' The per-work-type year is only switched on here, never off: for
                            ' example, a change from 2015-04-01 to 2016-04-01 enables it, while
                            ' reselecting the same date leaves it disabled.
                            If _Kihon_ViewModel.Enable工種別歩掛年度 = False _
                               AndAlso _Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日 <> mdtm歩掛年月日_Before_ItemChange Then
                                _Kihon_ViewModel.Enable工種別歩掛年度 = True
                            End If

                        End If

                    End If

                End If
            End If
        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub


    ''' <summary>
    ''' Stores the date the user picked, clears its comment, and decides between history selection
    ''' and new entry before passing the date on. When the per-work-type combo is enabled, it also
    ''' refreshes the per-work-type year.
    ''' </summary>
    Private Sub ComboBox_歩掛年月日_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Try
            If Me.ComboBox_歩掛年月日.IsKeyboardFocusWithin Then

                ' 歩掛年月日　処理前の年月のみの日付　取得
                Dim mdtm歩掛年月日_Before_ItemChange As DateTime
                If _Kihon_ViewModel.Selected_歩掛年月日 IsNot Nothing Then
                    mdtm歩掛年月日_Before_ItemChange = _Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日
                Else
                    mdtm歩掛年月日_Before_ItemChange = DateSerial(1900, 1, 1)
                End If

                _Kihon_ViewModel.Selected_歩掛年月日 = TryCast(Me.ComboBox_歩掛年月日.SelectedItem, H2Classes.Model.Row_歩掛年月日)
                'ユーザーが選択した時にコメントをクリア - H29.1.21
                _Kihon_ViewModel.Selected_歩掛年月日.Comments = ""

                '歩掛年度・歩掛年月日　現在の選択と　履歴の日付選択　において新規追加か選択かの判断
                '新規追加時はユーザー入力待ち。「履歴」への追加と　選択はユーザー入力後の事
                '選択時は、選択された内容を　更新処理の後　「選択された日付は履歴選択．新規ではない」　として　ユーザー入力待機しない
                履歴SelectとNew判定()

                ' Called with 6; unlike the year handler, it passes the date just selected and the
                ' current weekly-holiday correction.
                Call changeCombo_広島佐賀(6,
                                               _Kihon_ViewModel.Selected_発注者マスター,
                                               _Kihon_ViewModel.Selected_計算設定,
                                               _Kihon_ViewModel.Selected_単価適用日,
                                               _Kihon_ViewModel.Selected_単価地区,
                                               _Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日,
                                               _Kihon_ViewModel.Selected_週休補正区分,
                                               _Kihon_ViewModel.Selected_発注者マスター.get経費区分(),
                                               _Kihon_ViewModel.Selected_帳票パターン,
                                               積算切り替え中:=False)

                If _Kihon_ViewModel_歩掛年月日 Is Nothing Then

                Else

                    ' The per-work-type list is refreshed only while `IsBukakariComboEnable` is
                    ' True; the year handler refreshes it without this condition.
                    If _Kihon_ViewModel_歩掛年月日.IsBukakariComboEnable = True Then

                        '工種別歩掛年月日リストの一覧再設定（工事選択時に　選択された年月日以降の最後の年月に絞り込ま
                        Me._Kihon_ViewModel_歩掛年月日.SetBukakariNenGetuList _
                            (_Kihon_ViewModel.Selected_工種別歩掛年度, _Kihon_ViewModel_歩掛年月日.ListKosyubetuBukakari, _Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日, _
                             _Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール, _Kihon_ViewModel.Selected_単価適用日)
                        '工種別歩掛年度を　新しい年度の最後に設定
                        _Kihon_ViewModel.Selected_工種別歩掛年度 = _Kihon_ViewModel_歩掛年月日.GetKosyubetuBukakariData _
                               (_Kihon_ViewModel_歩掛年月日.ListKosyubetuBukakari,
                               _Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日)

                        ' As in the year handler, the per-work-type year is only enabled, and only
                        ' when the date differs from the value held before this change.
                        If _Kihon_ViewModel.Enable工種別歩掛年度 = False AndAlso _
                            _Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日 <> mdtm歩掛年月日_Before_ItemChange Then
                            _Kihon_ViewModel.Enable工種別歩掛年度 = True
                        End If
                    End If

                End If
            End If

        Catch ex As Exception
            ' Any failure in the chain is logged, and the selections already stored stay as they
            ' were when the exception occurred.
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

#End Region


#End Region
#End Region 'March 12, 2016

End Class
