' Applies the client name, unit-price application date and unit-price region read from an imported
' order to the window's cascading setting combos. The client row comes first, because the
' calculation setting, the expense-category keyword and the cascade calls all read
' Selected_発注者マスター. The chain then calls changeCombo_広島佐賀 at the combo levels that need it. The
' region is resolved through GetTankatikuForYomikomi, which compares against Selected_単価適用日, so
' the date must be set before the region lookup. Last, manual-update flags are cleared and the
' display and parameter-center settings are copied from the client master. The chain shares state
' through _Kihon_ViewModel's Selected_* properties, the combo controls and _bln未確定発注者_自動読込.
Imports H2.Kihon
Imports DORVEVIA.Kihon.Kihon_Model
Imports DORVEVIA.Kihon.Kihon_Model.設計書_Main_Model
Imports DORVEVIA.Kihon.主幹クラス
Imports H2Classes.Model.Kihon_Model
Imports H2Classes.Model
Imports DORVEVIA.[Select]
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath

    Partial Public Class Kihon_View
        Inherits System.Windows.Window




        ''' <summary>
        ''' Set when the order's client name has no match in the client list. Neither loader clears
        ''' it.
        ''' </summary>
        ''' <summary>
        ''' Older overload without a combo index; it runs the whole chain the way index 1 does in
        ''' the overload below. Unlike that overload, an unmatched client leaves the combo and
        ''' master as they are, and the calculation-setting keyword wins over the client's
        ''' KeihiKubunRule. The parameter-center setting is always overwritten, and on success it
        ''' returns True without running 設定確定チェック.
        ''' </summary>
        Private Function changeCombo_自動読み込み(発注図書_発注者名 As String, ByVal int発注図書_単価適用日 As Integer, 発注図書_単価地区 As String) As Boolean
            '    使われていない。
            Try
                ' Everything below runs only in new-or-edit display mode. In any other mode
                ' nothing changes and the function falls through to True.
                If _表示モード_新規or変更 = True Then
                    ' The client row must match the given name on both ID and HyoujyunUser.
                    ' FirstOrDefault yields Nothing when no row matches, and a duplicate pair
                    ' resolves to the first list entry.
                    Dim Select_Pre_Selected_発注者 As Row_Select_Base = Me.Select_View_ComboBox_Haccyuusya.lstMeisai.Where(Function(x) x.ID = 発注図書_発注者名 AndAlso x.HyoujyunUser = 発注図書_発注者名).FirstOrDefault
                    ' The literal "手動設定" skips client selection entirely, so whichever client is
                    ' already in Selected_発注者マスター drives the rest of the chain.
                    If 発注図書_発注者名 <> "手動設定" Then
                        If Select_Pre_Selected_発注者 IsNot Nothing Then
                            Select_View_ComboBox_Haccyuusya.SelectedItem = Select_Pre_Selected_発注者
                            ' The combo selection and the view model's selected master are set
                            ' together, so every later Selected_発注者マスター read sees the imported
                            ' client.
                            _Kihon_ViewModel.Selected_発注者マスター = DirectCast(Select_Pre_Selected_発注者, row_HaccyuusyaMaster)

                            If _Kihon_ViewModel.T030_設計書インスタンス IsNot Nothing AndAlso _Kihon_ViewModel.T030_設計書インスタンス._T030_設計書 IsNot Nothing Then
                                ' The display setting is copied this early only when the
                                ' design-document record exists. It is copied again without that
                                ' check near the end.
                                _Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_表示設定 = _Kihon_ViewModel.Selected_発注者マスター.表示設定
                            End If
                        Else
                            '選択されていない場合へ
                            _bln未確定発注者_自動読込 = True
                            ' Returning here skips every later step, so neither the order's date
                            ' nor its region is applied for a client that has no match.
                            Return False
                        End If
                    End If

                    Dim Select_Pre_Selected_計算設定 As Row_KeisanSetteiMaster

                    ' A blank auto-load calculation-setting keyword means the client master's own
                    ' default row is used.
                    If String.IsNullOrWhiteSpace(_Kihon_ViewModel.自動読込_計算設定) Then
                        Select_Pre_Selected_計算設定 = _Kihon_ViewModel.Selected_発注者マスター.get計算設定()
                    Else
                        ' Otherwise a probe row is built with the keyword as ID plus the master's
                        ' HyoujyunUser and Rule. The filter-and-select call looks for it in the
                        ' combo, and on False the master default replaces the probe.
                        Select_Pre_Selected_計算設定 = New Row_KeisanSetteiMaster With {.HyoujyunUser = _Kihon_ViewModel.Selected_発注者マスター.KeisanSetteiHyoujyunUser, .ID = _Kihon_ViewModel.自動読込_計算設定, .Rule = _Kihon_ViewModel.Selected_発注者マスター.KeisanSetteiRule}

                        If Me.ComboBox_計算設定_filter_and_Select_自動読込み(_Kihon_ViewModel.Selected_発注者マスター.KeisanSetteiRule, Select_Pre_Selected_計算設定) = False Then
                            Select_Pre_Selected_計算設定 = _Kihon_ViewModel.Selected_発注者マスター.get計算設定()
                        End If
                    End If
                    ' Expense-category matching runs only when the order carried a 自動読込_経費区分 value
                    ' and a client master exists. The keyword found below is what
                    ' KihonYomikomi_KeihiKubunHantei compares that value against.
                    If String.IsNullOrEmpty(_Kihon_ViewModel.自動読込_経費区分) = False AndAlso _Kihon_ViewModel.Selected_発注者マスター IsNot Nothing Then
                        Dim strWK As String = ""

                        Dim strTempKeyWordOfKeihiKubun As String = ""
                        Dim strKeihiKubun As String = ""

                        ' With no calculation setting selected yet, the keyword is taken from the
                        ' probe row first, then from a detailed combo row, and finally from the
                        ' client's KeihiKubunRule.
                        If _Kihon_ViewModel.Selected_計算設定 Is Nothing Then
                            If Select_Pre_Selected_計算設定 IsNot Nothing Then
                                If String.IsNullOrWhiteSpace(Select_Pre_Selected_計算設定.経費区分_絞込キーワード) = False Then
                                    strTempKeyWordOfKeihiKubun = Select_Pre_Selected_計算設定.経費区分_絞込キーワード
                                Else
                                    '計算設定入力制限で選択されている計算設定の条件を取得する
                                    Dim select_ViewModel As H2.Select.Select_ViewModel_KeisanSettei = TryCast(Select_View_ComboBox_KeisanSettei.ViewModel, H2.Select.Select_ViewModel_KeisanSettei)

                                    If select_ViewModel IsNot Nothing Then

                                        Dim row_SelectedKeisanSettei As Row_KeisanSetteiMaster

                                        If Select_Pre_Selected_計算設定.Row_T030_設計書 Is Nothing Then
                                            ' The probe row has no design-document data, so a
                                            ' loaded row is sought. That is the combo's current
                                            ' selection if it has such data, otherwise the
                                            ' displayed row with the same ID and HyoujyunUser.
                                            Dim dispSelectedKeisanSettei As Row_KeisanSetteiMaster = DirectCast(Select_View_ComboBox_KeisanSettei.SelectedItem, Row_KeisanSetteiMaster)
                                            If dispSelectedKeisanSettei Is Nothing = False AndAlso dispSelectedKeisanSettei.Row_T030_設計書 Is Nothing = False Then
                                                row_SelectedKeisanSettei = dispSelectedKeisanSettei
                                            Else
                                                For Each item In Select_View_ComboBox_KeisanSettei.DispMeisais
                                                    If item.ID = Select_Pre_Selected_計算設定.ID AndAlso item.HyoujyunUser = Select_Pre_Selected_計算設定.HyoujyunUser Then
                                                        If DirectCast(item, Row_KeisanSetteiMaster).Row_T030_設計書 Is Nothing = False Then
                                                            row_SelectedKeisanSettei = DirectCast(item, Row_KeisanSetteiMaster)
                                                        End If
                                                        ' The loop stops at the first ID/HyoujyunUser match
                                                        ' even when that row lacks design-document data, in
                                                        ' which case row_SelectedKeisanSettei stays Nothing.
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                            If row_SelectedKeisanSettei IsNot Nothing Then
                                                If row_SelectedKeisanSettei.Row_T031_設計書_積算 Is Nothing Then
                                                    ' getKeisanSetteiSyosai is called when the
                                                    ' estimating record is missing, and the keyword is
                                                    ' read from the row after that call.
                                                    select_ViewModel.getKeisanSetteiSyosai(row_SelectedKeisanSettei)
                                                    strKeihiKubun = row_SelectedKeisanSettei.経費区分_絞込キーワード
                                                Else
                                                    If String.IsNullOrWhiteSpace(row_SelectedKeisanSettei.経費区分_絞込キーワード) = False Then
                                                        strKeihiKubun = row_SelectedKeisanSettei.経費区分_絞込キーワード
                                                    Else
                                                        If String.IsNullOrWhiteSpace(row_SelectedKeisanSettei.Row_T031_設計書_積算.T031_M900_施工パッケージ設定) = False Then
                                                            Dim sk = New SkStringData
                                                            ' When the row's keyword field is blank, the keyword
                                                            ' is read from the serialized construction-package
                                                            ' setting under section "基本入力設定", key
                                                            ' "経費区分_絞込キーワード", and then converted by
                                                            ' KeywordHenkanToKey.
                                                            strKeihiKubun = sk.Get_dicserializeValue(row_SelectedKeisanSettei.Row_T031_設計書_積算.T031_M900_施工パッケージ設定, "基本入力設定", "経費区分_絞込キーワード")
                                                            strKeihiKubun = sk.KeywordHenkanToKey(strKeihiKubun)
                                                        End If
                                                    End If
                                                    If String.IsNullOrWhiteSpace(strKeihiKubun) = False Then
                                                        strTempKeyWordOfKeihiKubun = strKeihiKubun
                                                    End If
                                                End If
                                            End If
                                        ElseIf Select_Pre_Selected_計算設定.Row_T031_設計書_積算 Is Nothing Then
                                            ' A probe row that already carries design-document
                                            ' data but no estimating record gets its details
                                            ' loaded directly.
                                            select_ViewModel.getKeisanSetteiSyosai(Select_Pre_Selected_計算設定)
                                            strKeihiKubun = Select_Pre_Selected_計算設定.経費区分_絞込キーワード
                                        End If

                                    End If

                                    ' A blank result at this point falls back to the client
                                    ' master's KeihiKubunRule.
                                    If String.IsNullOrWhiteSpace(strKeihiKubun) Then
                                        strTempKeyWordOfKeihiKubun = _Kihon_ViewModel.Selected_発注者マスター.KeihiKubunRule
                                    Else
                                        strTempKeyWordOfKeihiKubun = strKeihiKubun
                                    End If
                                End If
                            End If
                        Else
                            If String.IsNullOrWhiteSpace(_Kihon_ViewModel.Selected_計算設定.経費区分_絞込キーワード) Then
                                If _Kihon_ViewModel.Selected_計算設定.Row_T031_設計書_積算 Is Nothing Then
                                    ' A selected calculation setting whose keyword is blank is
                                    ' resolved the same way: details are loaded if the estimating
                                    ' record is missing, otherwise the serialized package setting
                                    ' is read.
                                    TryCast(Select_View_ComboBox_KeisanSettei.ViewModel, H2.Select.Select_ViewModel_KeisanSettei).getKeisanSetteiSyosai(_Kihon_ViewModel.Selected_計算設定)
                                    strKeihiKubun = _Kihon_ViewModel.Selected_計算設定.経費区分_絞込キーワード
                                ElseIf String.IsNullOrWhiteSpace(_Kihon_ViewModel.Selected_計算設定.Row_T031_設計書_積算.T031_M900_施工パッケージ設定) = False Then
                                    Dim sk = New SkStringData
                                    strKeihiKubun = sk.Get_dicserializeValue(_Kihon_ViewModel.Selected_計算設定.Row_T031_設計書_積算.T031_M900_施工パッケージ設定, "基本入力設定", "経費区分_絞込キーワード")
                                    strKeihiKubun = sk.KeywordHenkanToKey(strKeihiKubun)
                                End If

                                If String.IsNullOrWhiteSpace(strKeihiKubun) Then
                                    strTempKeyWordOfKeihiKubun = _Kihon_ViewModel.Selected_発注者マスター.KeihiKubunRule
                                Else
                                    strTempKeyWordOfKeihiKubun = strKeihiKubun
                                End If
                            Else
                                strTempKeyWordOfKeihiKubun = _Kihon_ViewModel.Selected_計算設定.経費区分_絞込キーワード
                            End If
                        End If
                        ' On a match, the value left in strWK becomes the confirmed keyword. On no
                        ' match, the confirmed keyword is cleared.
                        If KihonYomikomi_KeihiKubunHantei(strTempKeyWordOfKeihiKubun, _Kihon_ViewModel.自動読込_経費区分, strWK) = True Then
                            _Kihon_ViewModel.自動読込_経費区分_確定KeyWord = strWK
                        Else
                            _Kihon_ViewModel.自動読込_経費区分_確定KeyWord = ""
                        End If

                    End If

                    ' Level 1 of the cascade is applied with the derived calculation setting, the
                    ' order's date and the client's default expense category and form pattern. The
                    ' region and the 歩掛 date are passed empty.
                    changeCombo_広島佐賀(1, _Kihon_ViewModel.Selected_発注者マスター, Select_Pre_Selected_計算設定, int発注図書_単価適用日, Nothing, Date.MinValue, Nothing, _Kihon_ViewModel.Selected_発注者マスター.get経費区分(), _Kihon_ViewModel.Selected_発注者マスター.get帳票パターン, False)


                    ' The order's date is applied only if the date combo list, as it stands after
                    ' the level-1 call, contains it. Otherwise the date chosen by that call stays.
                    If _Kihon_ViewModel._lst単価適用日_ComboBox.Where(Function(x) x.int単価適用日 = int発注図書_単価適用日).FirstOrDefault IsNot Nothing Then
                        _Kihon_ViewModel.Selected_単価適用日 = int発注図書_単価適用日
                    End If

                    ' An order region that finds no combo row leaves the current region selected.
                    Dim pre_Selected_単価地区 As Row_Select_Base = GetTankatikuForYomikomi(発注図書_単価地区)
                    If pre_Selected_単価地区 IsNot Nothing Then
                        _Kihon_ViewModel.Selected_単価地区 = pre_Selected_単価地区
                    End If

                    ' Level 2 reapplies the cascade with the date and region now selected. The 歩掛
                    ' date and 週休補正区分 are passed only when a 歩掛 date is already selected.
                    If _Kihon_ViewModel.Selected_歩掛年月日 Is Nothing Then
                        changeCombo_広島佐賀(2, _Kihon_ViewModel.Selected_発注者マスター, _Kihon_ViewModel.Selected_計算設定, _Kihon_ViewModel.Selected_単価適用日, _Kihon_ViewModel.Selected_単価地区, Date.MinValue, Nothing, _Kihon_ViewModel.Selected_経費区分, _Kihon_ViewModel.Selected_帳票パターン, False)
                    Else
                        changeCombo_広島佐賀(2, _Kihon_ViewModel.Selected_発注者マスター, _Kihon_ViewModel.Selected_計算設定, _Kihon_ViewModel.Selected_単価適用日, _Kihon_ViewModel.Selected_単価地区, _Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日, _Kihon_ViewModel.Selected_週休補正区分, _Kihon_ViewModel.Selected_経費区分, _Kihon_ViewModel.Selected_帳票パターン, False)
                    End If


                    '単価詳細設定
                    _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_M900_単価詳細設定_手動更新 = False
                    ' Both manual-update flags are cleared, on the estimating record and on the
                    ' detail view model, so the unit-price detail settings count as not
                    ' hand-edited after the load.
                    _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._bln手動更新 = False


                    '表示設定
                    _Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_表示設定 = _Kihon_ViewModel.Selected_発注者マスター.表示設定
                    ' The client's display setting replaces the document's, and its manual flag is
                    ' cleared before update表示設定 refreshes from it.
                    _Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_表示設定_手動更新 = False

                    _Kihon_ViewModel.update表示設定()

                    _Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_パラメータセンタ設定 = _Kihon_ViewModel.Selected_発注者マスター.パラメータセンタ設定

                End If

            Catch ex As Exception
                ' Any exception is logged as a warning to both the event log and the file log and
                ' reported as False. Steps completed before the exception stay applied.
                Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
                Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                Return False
            End Try

            Return True
        End Function
        ''' <summary>
        ''' Imports the order's values starting from the combo level in 変更の起きたComboIndex: 1 or lower
        ''' runs the whole chain, while 2 and 3 rerun only parts of it. Returns False for an
        ''' unmatched client or an exception, otherwise the result of 設定確定チェック.
        ''' </summary>
        Private Function changeCombo_自動読み込み(変更の起きたComboIndex As Integer, 発注図書_発注者名 As String, ByVal int発注図書_単価適用日 As Integer, 発注図書_単価地区 As String) As Boolean
            ' The original index is kept because 変更の起きたComboIndex is raised to 4 further down, yet
            ' the parameter-center step at the end must still know whether the call began at level
            ' 1.
            Dim int変更前ComboIndex As Integer = 変更の起きたComboIndex
            Try
                If _表示モード_新規or変更 = True Then

                    ' The lookup by ID and HyoujyunUser and the "手動設定" bypass work as in the older
                    ' overload.
                    Dim Select_Pre_Selected_発注者 As Row_Select_Base = Me.Select_View_ComboBox_Haccyuusya.lstMeisai.Where(Function(x) x.ID = 発注図書_発注者名 AndAlso x.HyoujyunUser = 発注図書_発注者名).FirstOrDefault
                    If 発注図書_発注者名 <> "手動設定" Then
                        If Select_Pre_Selected_発注者 IsNot Nothing Then

                            Select_View_ComboBox_Haccyuusya.SelectedItem = Select_Pre_Selected_発注者
                            _Kihon_ViewModel.Selected_発注者マスター = DirectCast(Select_Pre_Selected_発注者, row_HaccyuusyaMaster)

                            If _Kihon_ViewModel.T030_設計書インスタンス IsNot Nothing AndAlso _Kihon_ViewModel.T030_設計書インスタンス._T030_設計書 IsNot Nothing Then
                                _Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_表示設定 = _Kihon_ViewModel.Selected_発注者マスター.表示設定
                            End If
                        Else
                            _bln未確定発注者_自動読込 = True
                            ' Unlike the older overload, the combo selection is cleared and the
                            ' master is replaced by an empty row, so no earlier client stays
                            ' selected.
                            Select_View_ComboBox_Haccyuusya.SelectedItem = Nothing
                            _Kihon_ViewModel.Selected_発注者マスター = New row_HaccyuusyaMaster
                            Return False
                        End If
                    End If

                    Dim Select_Pre_Selected_計算設定 As Row_KeisanSetteiMaster

                    ' The calculation setting is derived only for index 1 or lower. For higher
                    ' indexes the local stays Nothing, and the cascade call further down reads
                    ' Selected_計算設定 instead.
                    If 変更の起きたComboIndex <= 1 Then
                        If String.IsNullOrWhiteSpace(_Kihon_ViewModel.自動読込_計算設定) Then
                            Select_Pre_Selected_計算設定 = _Kihon_ViewModel.Selected_発注者マスター.get計算設定()
                        Else
                            Select_Pre_Selected_計算設定 = New Row_KeisanSetteiMaster With {.HyoujyunUser = _Kihon_ViewModel.Selected_発注者マスター.KeisanSetteiHyoujyunUser, .ID = _Kihon_ViewModel.自動読込_計算設定, .Rule = _Kihon_ViewModel.Selected_発注者マスター.KeisanSetteiRule}

                            If Me.ComboBox_計算設定_filter_and_Select_自動読込み(_Kihon_ViewModel.Selected_発注者マスター.KeisanSetteiRule, Select_Pre_Selected_計算設定) = False Then
                                Select_Pre_Selected_計算設定 = _Kihon_ViewModel.Selected_発注者マスター.get計算設定()
                            End If
                        End If
                    End If

                    If String.IsNullOrEmpty(_Kihon_ViewModel.自動読込_経費区分) = False AndAlso _Kihon_ViewModel.Selected_発注者マスター IsNot Nothing Then
                        Dim strWK As String = ""

                        Dim strTempKeyWordOfKeihiKubun As String = ""
                        Dim strKeihiKubun As String = ""

                        ' With no selected calculation setting and an index above 1, the probe is
                        ' Nothing, so an empty keyword goes to KihonYomikomi_KeihiKubunHantei.
                        If _Kihon_ViewModel.Selected_計算設定 Is Nothing Then
                            If Select_Pre_Selected_計算設定 IsNot Nothing Then

                                If String.IsNullOrWhiteSpace(Select_Pre_Selected_計算設定.経費区分_絞込キーワード) = False Then
                                    strTempKeyWordOfKeihiKubun = Select_Pre_Selected_計算設定.経費区分_絞込キーワード
                                Else
                                    '計算設定入力制限で選択されている計算設定の条件を取得する
                                    Dim select_ViewModel As H2.Select.Select_ViewModel_KeisanSettei = TryCast(Select_View_ComboBox_KeisanSettei.ViewModel, H2.Select.Select_ViewModel_KeisanSettei)

                                    If select_ViewModel IsNot Nothing Then


                                        Dim row_SelectedKeisanSettei As Row_KeisanSetteiMaster

                                        If Select_Pre_Selected_計算設定.Row_T030_設計書 Is Nothing Then
                                            Dim dispSelectedKeisanSettei As Row_KeisanSetteiMaster = DirectCast(Select_View_ComboBox_KeisanSettei.SelectedItem, Row_KeisanSetteiMaster)
                                            If dispSelectedKeisanSettei Is Nothing = False AndAlso dispSelectedKeisanSettei.Row_T030_設計書 Is Nothing = False Then
                                                row_SelectedKeisanSettei = dispSelectedKeisanSettei
                                            Else
                                                ' The loop stops at the first ID/HyoujyunUser match
                                                ' whether or not that row has design-document data.
                                                For Each item In Select_View_ComboBox_KeisanSettei.DispMeisais
                                                    If item.ID = Select_Pre_Selected_計算設定.ID AndAlso item.HyoujyunUser = Select_Pre_Selected_計算設定.HyoujyunUser Then
                                                        If DirectCast(item, Row_KeisanSetteiMaster).Row_T030_設計書 Is Nothing = False Then
                                                            row_SelectedKeisanSettei = DirectCast(item, Row_KeisanSetteiMaster)
                                                        End If
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                            If row_SelectedKeisanSettei IsNot Nothing Then
                                                If row_SelectedKeisanSettei.Row_T031_設計書_積算 Is Nothing Then
                                                    select_ViewModel.getKeisanSetteiSyosai(row_SelectedKeisanSettei)
                                                    strKeihiKubun = row_SelectedKeisanSettei.経費区分_絞込キーワード
                                                Else
                                                    If String.IsNullOrWhiteSpace(row_SelectedKeisanSettei.経費区分_絞込キーワード) = False Then
                                                        strKeihiKubun = row_SelectedKeisanSettei.経費区分_絞込キーワード
                                                    Else
                                                        If String.IsNullOrWhiteSpace(row_SelectedKeisanSettei.Row_T031_設計書_積算.T031_M900_施工パッケージ設定) = False Then
                                                            Dim sk = New SkStringData
                                                            ' A blank keyword field falls back to the serialized
                                                            ' package setting, read from the same section and
                                                            ' key and converted by KeywordHenkanToKey.
                                                            strKeihiKubun = sk.Get_dicserializeValue(row_SelectedKeisanSettei.Row_T031_設計書_積算.T031_M900_施工パッケージ設定, "基本入力設定", "経費区分_絞込キーワード")
                                                            strKeihiKubun = sk.KeywordHenkanToKey(strKeihiKubun)
                                                        End If
                                                    End If
                                                    If String.IsNullOrWhiteSpace(strKeihiKubun) = False Then
                                                        strTempKeyWordOfKeihiKubun = strKeihiKubun
                                                    End If
                                                End If
                                            End If
                                        ElseIf Select_Pre_Selected_計算設定.Row_T031_設計書_積算 Is Nothing Then
                                            select_ViewModel.getKeisanSetteiSyosai(Select_Pre_Selected_計算設定)
                                            strKeihiKubun = Select_Pre_Selected_計算設定.経費区分_絞込キーワード
                                        End If

                                    End If

                                    ' When nothing usable was found, the client's KeihiKubunRule
                                    ' becomes the keyword.
                                    If String.IsNullOrWhiteSpace(strKeihiKubun) Then
                                        strTempKeyWordOfKeihiKubun = _Kihon_ViewModel.Selected_発注者マスター.KeihiKubunRule
                                    Else
                                        strTempKeyWordOfKeihiKubun = strKeihiKubun
                                    End If

                                End If
                            End If

                        Else
                            ' Here a non-blank KeihiKubunRule on the client wins. Only when it is
                            ' blank is the calculation setting's own keyword, its loaded details
                            ' or its serialized package setting used.
                            If String.IsNullOrWhiteSpace(_Kihon_ViewModel.Selected_発注者マスター.KeihiKubunRule) Then
                                If String.IsNullOrWhiteSpace(_Kihon_ViewModel.Selected_計算設定.経費区分_絞込キーワード) Then
                                    If _Kihon_ViewModel.Selected_計算設定.Row_T031_設計書_積算 Is Nothing Then
                                        TryCast(Select_View_ComboBox_KeisanSettei.ViewModel, H2.Select.Select_ViewModel_KeisanSettei).getKeisanSetteiSyosai(_Kihon_ViewModel.Selected_計算設定)
                                        strKeihiKubun = _Kihon_ViewModel.Selected_計算設定.経費区分_絞込キーワード
                                    ElseIf String.IsNullOrWhiteSpace(_Kihon_ViewModel.Selected_計算設定.Row_T031_設計書_積算.T031_M900_施工パッケージ設定) = False Then
                                        Dim sk = New SkStringData
                                        strKeihiKubun = sk.Get_dicserializeValue(_Kihon_ViewModel.Selected_計算設定.Row_T031_設計書_積算.T031_M900_施工パッケージ設定, "基本入力設定", "経費区分_絞込キーワード")
                                        strKeihiKubun = sk.KeywordHenkanToKey(strKeihiKubun)
                                    End If

                                    If String.IsNullOrWhiteSpace(strKeihiKubun) = False Then
                                        strTempKeyWordOfKeihiKubun = strKeihiKubun
                                    End If
                                End If

                                ' If nothing was loaded or deserialized, the selected setting's
                                ' keyword field is used as it stands. This covers the case where
                                ' that field was already non-blank and the block above was
                                ' skipped.
                                If String.IsNullOrEmpty(strKeihiKubun) Then
                                    strTempKeyWordOfKeihiKubun = _Kihon_ViewModel.Selected_計算設定.経費区分_絞込キーワード
                                Else
                                    strTempKeyWordOfKeihiKubun = strKeihiKubun
                                End If

                            Else
                                strTempKeyWordOfKeihiKubun = _Kihon_ViewModel.Selected_発注者マスター.KeihiKubunRule
                            End If
                        End If

                        If KihonYomikomi_KeihiKubunHantei(strTempKeyWordOfKeihiKubun, _Kihon_ViewModel.自動読込_経費区分, strWK) Then
                            _Kihon_ViewModel.自動読込_経費区分_確定KeyWord = strWK
                        Else
                            _Kihon_ViewModel.自動読込_経費区分_確定KeyWord = ""
                        End If
                    Else
                        ' Clearing here keeps a confirmed keyword from an earlier load from
                        ' surviving a call that carries no expense-category value or has no client
                        ' master.
                        _Kihon_ViewModel.自動読込_経費区分_確定KeyWord = ""
                    End If

                    If 変更の起きたComboIndex <= 1 Then
                        ' The level-1 cascade runs only when the call starts at index 1 or lower,
                        ' since only then was Select_Pre_Selected_計算設定 derived.
                        changeCombo_広島佐賀(1, _Kihon_ViewModel.Selected_発注者マスター, Select_Pre_Selected_計算設定, int発注図書_単価適用日, Nothing, Date.MinValue, Nothing, _Kihon_ViewModel.Selected_発注者マスター.get経費区分(), _Kihon_ViewModel.Selected_発注者マスター.get帳票パターン, False)
                    End If


                    If 変更の起きたComboIndex <= 1 Then

                        If _Kihon_ViewModel._lst単価適用日_ComboBox.Where(Function(x) x.int単価適用日 = int発注図書_単価適用日).FirstOrDefault IsNot Nothing Then
                            ' Assignment is skipped when the date is already selected, so the
                            ' setter never receives an unchanged value.
                            If _Kihon_ViewModel.Selected_単価適用日 <> int発注図書_単価適用日 Then
                                _Kihon_ViewModel.Selected_単価適用日 = int発注図書_単価適用日
                            End If
                        End If
                    End If

                    ' Indexes 1 and 3 refilter the region combo around the current region, passing
                    ' this method's name as the caller tag, before the order's region is looked
                    ' up.
                    If 変更の起きたComboIndex = 3 OrElse 変更の起きたComboIndex = 1 Then
                        ComboBox_単価地区_filter_and_Select(_Kihon_ViewModel.Selected_単価地区, False, "changeCombo_自動読み込み")
                    End If

                    ' Indexes 0, 1 and 3 (not 2) apply the order's region, and an unmatched region
                    ' leaves the current one.
                    If 変更の起きたComboIndex <= 3 AndAlso 変更の起きたComboIndex <> 2 Then
                        Dim pre_Selected_単価地区 As Row_Select_Base = GetTankatikuForYomikomi(発注図書_単価地区)
                        If pre_Selected_単価地区 IsNot Nothing Then
                            _Kihon_ViewModel.Selected_単価地区 = pre_Selected_単価地区
                        End If
                    End If

                    If 変更の起きたComboIndex = 3 OrElse 変更の起きたComboIndex = 1 Then
                        ' For indexes 1 and 3 both 歩掛 selections are cleared, so the cascade call
                        ' below takes the Nothing branch and passes Date.MinValue with "前回選択".
                        _Kihon_ViewModel.Selected_歩掛年月日 = Nothing
                        _Kihon_ViewModel.Selected_工種別歩掛年度 = Nothing
                    End If


                    If 変更の起きたComboIndex <= 3 Then
                        変更の起きたComboIndex = 4  '自動で歩掛年月日が選択されるので、下位である最後のコンボにしています。そうしないと適用できないので。
                    End If

                    ' Example: index 3 refilters and applies the region, clears the 歩掛 selections
                    ' and becomes 4, then calls changeCombo_広島佐賀(4, …, Date.MinValue, "前回選択", …).
                    ' Index 2 skips the setting, date and region, keeps the 歩掛 selections and also
                    ' becomes 4. Index 5 stays 5.
                    If _Kihon_ViewModel.Selected_歩掛年月日 Is Nothing Then
                        changeCombo_広島佐賀(変更の起きたComboIndex, _Kihon_ViewModel.Selected_発注者マスター, _Kihon_ViewModel.Selected_計算設定, _Kihon_ViewModel.Selected_単価適用日, _Kihon_ViewModel.Selected_単価地区, Date.MinValue, "前回選択", _Kihon_ViewModel.Selected_経費区分, _Kihon_ViewModel.Selected_帳票パターン, False)
                    Else
                        ' With a 歩掛 date selected, that date and the current 週休補正区分 are passed
                        ' through unchanged.
                        changeCombo_広島佐賀(変更の起きたComboIndex, _Kihon_ViewModel.Selected_発注者マスター, _Kihon_ViewModel.Selected_計算設定, _Kihon_ViewModel.Selected_単価適用日, _Kihon_ViewModel.Selected_単価地区, _Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日, _Kihon_ViewModel.Selected_週休補正区分, _Kihon_ViewModel.Selected_経費区分, _Kihon_ViewModel.Selected_帳票パターン, False)
                    End If

                    '単価詳細設定
                    _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_M900_単価詳細設定_手動更新 = False
                    ' These two flags are cleared together, as in the older overload, so the
                    ' loaded unit-price detail settings are not treated as hand-edited.
                    _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._bln手動更新 = False

                    '表示設定
                    _Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_表示設定 = _Kihon_ViewModel.Selected_発注者マスター.表示設定
                    ' The display setting always follows the client master here, and clearing the
                    ' manual flag lets update表示設定 apply it.
                    _Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_表示設定_手動更新 = False

                    _Kihon_ViewModel.update表示設定()

                    ' The parameter-center setting is taken from the client only when the
                    ' document's value is blank or the call began at index 1, so an existing value
                    ' survives a lower-level rerun.
                    If String.IsNullOrWhiteSpace(_Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_パラメータセンタ設定) OrElse int変更前ComboIndex = 1 Then
                        _Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_パラメータセンタ設定 = _Kihon_ViewModel.Selected_発注者マスター.パラメータセンタ設定
                    End If
                End If
            Catch ex As Exception
                ' Exceptions are logged to both logs and end the call with False, skipping
                ' 設定確定チェック.
                Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
                Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                Return False
            End Try

            Dim strmsg As String = ""
            Dim strchekc As String = ""
            ' The message and check outputs of 設定確定チェック are discarded, and its Boolean becomes the
            ' result. This path is also reached when the display mode skips every step.
            Return 設定確定チェック(strmsg, strchekc)
        End Function
        ''' <summary>
        ''' Resolves the order's region text to a region-combo row whose ID and HyoujyunUser both
        ''' equal the chosen text. Returns Nothing when an input is missing, nothing matches or an
        ''' exception occurs.
        ''' </summary>
        Private Function GetTankatikuForYomikomi(発注図書_単価地区 As String) As Row_Select_Base
            Dim Select_Pre_Selected_単価地区 As Row_Select_Base = Nothing
            Try
                ' A missing combo list, a missing view model or blank text each return Nothing
                ' before any parsing.
                If Me.Select_View_ComboBox_単価地区.lstMeisai Is Nothing Then Return Nothing
                If Me._Kihon_ViewModel Is Nothing Then Return Nothing
                If String.IsNullOrWhiteSpace(発注図書_単価地区) Then Return Nothing

                Dim strTemp As String = Nothing

                ' Text containing "|" lists several candidates. When it also contains "≦", a
                ' segment may carry an integer threshold before "≦", and that threshold is
                ' compared with Selected_単価適用日.
                If 発注図書_単価地区.Contains("|") Then '単価地区が複数のとき
                    If 発注図書_単価地区.Contains("≦") Then
                        Dim tempArr01 = 発注図書_単価地区.Split({"|"c}, StringSplitOptions.RemoveEmptyEntries)
                        Dim int単価適用日temp As Integer
                        Dim int_Temp_単価適用日 As Integer = 0

                        For Each temp単価地区_value In tempArr01
                            If temp単価地区_value.Contains("≦") Then
                                ' A segment whose part before "≦" does not parse as an integer is
                                ' ignored.
                                If Integer.TryParse(temp単価地区_value.Substring(0, temp単価地区_value.IndexOf("≦")), int単価適用日temp) Then
                                    If int単価適用日temp <= _Kihon_ViewModel.Selected_単価適用日 Then
                                        ' The segment with the largest threshold not above the
                                        ' selected date wins. Because the starting best is 0 and
                                        ' the test is strict, thresholds of 0 or below never win.
                                        ' Example: "100≦A|200≦B|300≦C" with 250 selected takes A,
                                        ' replaces it with B, skips C, and B is looked up.
                                        If int_Temp_単価適用日 < int単価適用日temp Then

                                            int_Temp_単価適用日 = int単価適用日temp
                                            ' The part of the segment after "≦" becomes the
                                            ' lookup text.
                                            strTemp = temp単価地区_value.Substring(temp単価地区_value.IndexOf("≦") + 1)
                                        End If
                                    End If
                                End If

                            Else
                                ' A segment without "≦" sets the lookup text directly and
                                ' overrides any earlier pick. A later segment whose threshold
                                ' exceeds the best so far can still replace it.
                                strTemp = temp単価地区_value
                            End If
                        Next

                        ' If no segment qualified, strTemp stays Nothing and the function returns
                        ' Nothing.
                        If String.IsNullOrWhiteSpace(strTemp) = False Then
                            Select_Pre_Selected_単価地区 = Me.Select_View_ComboBox_単価地区.lstMeisai.Where(Function(x) x.ID = strTemp AndAlso x.HyoujyunUser = strTemp).FirstOrDefault
                        End If
                    Else
                        ' Without "≦", segments are tried left to right and the first one matching
                        ' a row is returned.
                        Dim Items = 発注図書_単価地区.Split({"|"c}, StringSplitOptions.RemoveEmptyEntries)
                        For Each item In Items
                            strTemp = item
                            Select_Pre_Selected_単価地区 = Me.Select_View_ComboBox_単価地区.lstMeisai.Where(Function(x) x.ID = strTemp AndAlso x.HyoujyunUser = strTemp).FirstOrDefault
                            If Select_Pre_Selected_単価地区 Is Nothing = False Then Exit For
                        Next
                    End If
                Else
                    ' Text without "|" is matched whole against ID and HyoujyunUser.
                    Select_Pre_Selected_単価地区 = Me.Select_View_ComboBox_単価地区.lstMeisai.Where(Function(x) x.ID = 発注図書_単価地区 AndAlso x.HyoujyunUser = 発注図書_単価地区).FirstOrDefault
                End If

            Catch ex As Exception
                ' Only the file log is written here, and only when it exists. The caller receives
                ' Nothing, the same as for no match.
                If Me.myFilelog IsNot Nothing Then
                    Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                End If

                Return Nothing
            End Try

            Return Select_Pre_Selected_単価地区
        End Function

    End Class
