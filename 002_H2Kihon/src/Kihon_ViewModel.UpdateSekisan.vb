' Copies the basic-input selections on the screen into the active estimate row (Row_T031_設計書_積算)
' and the shared design-document header (T030_設計書インスタンス._T030_設計書) before saving. While copying,
' it compares the new values with those already stored on the row and sets one recalculation flag
' if anything that affects the estimate changed. Project-information items (_clt工事情報) are then
' routed by item name to header fields, environment settings or the extra-item dictionary. The
' method returns True on success; any exception is reported and logged, and it returns False.
Imports System.Collections.ObjectModel
Imports System.Collections.Generic
Imports System.Linq
Imports System.Text
Imports G = GrapeCity.Windows.SpreadGrid
Imports SkClasses
Imports System.Windows
Imports H2Classes.Model


Partial Public Class Kihon_ViewModel : Implements IDisposable

#Region "DB更新処理を行う"
    ''' <summary>
    ''' 現在の入力内容を設計書アクティブ行にセット
    ''' </summary>
    ''' <param name="clt単価詳細設定_基礎">基礎単価設定ビューボックス</param>
    ''' <param name="clt単価詳細設定_損料">損料単価設定ビューボックス</param>
    Friend Function Update_active_設計書_積算(
                                    clt単価詳細設定_基礎 As ObservableCollection(Of row_単価詳細設定),
                                    clt単価詳細設定_損料 As ObservableCollection(Of row_単価詳細設定),
                                    lst歩掛年度_履歴 As List(Of Row_歩掛年月日),
                    ByVal _表示モード_新規or変更 As Boolean,
                    ByVal 入力支援モード As Integer) As Boolean

        ' Every step is inside this Try, so a missing active row or any failing assignment ends in
        ' the Catch below and returns False. Values written before the failure stay on the row and
        ' header.
        Try
            ' All row-level writes in this method go to this one active row; detail rows are
            ' touched only by the 週休補正 loop further down.
            Dim row As Row_T031_設計書_積算 = T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算 '対象行

            ' Collects every reason for recalculation: a changed calc-setting ID, a changed 週休補正
            ' class or coefficients, or a changed 基礎/損料 detail setting. It is only acted on when
            ' the mode flag is False.
            Dim r再計算対象 As Boolean = False
            ' The False argument ignores user overrides, and the Gregorian calendar is set
            ' explicitly, so the Date.Parse calls for the project-information dates always use
            ' this fixed format.
            Dim culture As New System.Globalization.CultureInfo("ja-JP", False)
            culture.DateTimeFormat.Calendar = New System.Globalization.GregorianCalendar()

            T030_設計書インスタンス._T030_設計書.更新日 = Now() '更新日を現在日付に更新：更新されない場合がある

            'T030_設計書クラスに代入（保存処理に使うが画面では不必要）
            T030_設計書インスタンス._T030_設計書.T030_I012_入力支援モード = 入力支援モード
            ' With no pattern selected, the previously stored pattern ID is left as it was.
            If Me.Selected_帳票パターン IsNot Nothing Then T030_設計書インスタンス._T030_設計書.T030_M015_帳票パターン_ID = Me.Selected_帳票パターン.ID '色々と不都合が多いが、とりあえず対応

            '発注者マスター
            If Me.Selected_発注者マスター Is Nothing Then
                ' With no orderer selected, the orderer keys, PDF definition and 事業区分 are cleared.
                ' The 単価パターン name and date and the M015 orderer names keep their old values.
                row.T031_A035_発注者マスター_階層標準ユーザー = ""
                row.T031_A035_発注者マスター_階層ID = ""
                row.T031_A036_発注者マスター_標準ユーザー = ""
                row.T031_A036_発注者マスター_ID = ""
                row.T031_M900_発注者_部局名 = ""
                row.T031_M900_絞込キーワード = ""
                T030_設計書インスタンス._T030_設計書.T030_M900_PDF読込定義_標準ユーザー = ""
                T030_設計書インスタンス._T030_設計書.T030_M900_PDF読込定義ID = ""
                T030_設計書インスタンス._T030_設計書.T030_M900_PDF読込定義名称 = ""
                T030_設計書インスタンス._T030_設計書.T030_M900_事業区分_L023 = ""
                T030_設計書インスタンス._T030_設計書.T030_M900_事業区分_L024 = ""
            Else
                row.T031_A035_発注者マスター_階層標準ユーザー = Me.Selected_発注者マスター.Kaisou_HyoujyunUser
                row.T031_A035_発注者マスター_階層ID = Me.Selected_発注者マスター.Kaisou_ID
                row.T031_A036_発注者マスター_標準ユーザー = Me.Selected_発注者マスター.HyoujyunUser
                row.T031_A036_発注者マスター_ID = Me.Selected_発注者マスター.ID
                row.T031_M900_発注者_部局名 = Me.Selected_発注者マスター.部局名
                row.T031_M900_絞込キーワード = Me.Selected_発注者マスター.KeyWord
                ' A blank save-name keeps the row's current pattern name; the next line assigns
                ' the value to itself.
                If String.IsNullOrWhiteSpace(Me.Selected_発注者マスター.単価パターン名称_設計書保存用) Then
                    row.T031_A015_単価パターン名称 = row.T031_A015_単価パターン名称
                Else
                    row.T031_A015_単価パターン名称 = Me.Selected_発注者マスター.単価パターン名称_設計書保存用
                End If
                ' New Date is the default 0001/01/01 and means "no date", so the stored update
                ' date is only replaced by a real one.
                If Me.Selected_発注者マスター.単価パターン更新日_設計書保存用 <> New Date Then
                    row.T031_M900_単価パターン_更新日 = Me.Selected_発注者マスター.単価パターン更新日_設計書保存用
                End If
                T030_設計書インスタンス._T030_設計書.T030_M015_発注者名_施工Ｐ様式 = Me.Selected_発注者マスター.発注者名_施工Ｐ様式
                T030_設計書インスタンス._T030_設計書.T030_M015_発注者名_施工Ｐ計算 = Me.Selected_発注者マスター.発注者名_施工Ｐ計算
                T030_設計書インスタンス._T030_設計書.T030_M015_発注者名_発注データ = Me.Selected_発注者マスター.発注者名_発注データ
                T030_設計書インスタンス._T030_設計書.T030_A025_発注者名 = Me.Selected_発注者マスター.工事情報_発注者名
                T030_設計書インスタンス._T030_設計書.T030_M900_絞込キーワード = Me.Selected_発注者マスター.KeyWord
                T030_設計書インスタンス._T030_設計書.T030_M900_PDF読込定義_標準ユーザー = Me.Selected_発注者マスター.PDF読込定義_標準ユーザー
                T030_設計書インスタンス._T030_設計書.T030_M900_PDF読込定義名称 = Me.Selected_発注者マスター.PDF読込定義_名称
                T030_設計書インスタンス._T030_設計書.T030_M900_PDF読込定義ID = Me.Selected_発注者マスター.PDF読込定義_ID

                ' The 事業区分 codes are taken from the orderer only when the mode flag is True. When
                ' it is False, the header keeps its earlier values.
                If _表示モード_新規or変更 Then
                    T030_設計書インスタンス._T030_設計書.T030_M900_事業区分_L023 = Me.Selected_発注者マスター.事業区分_L023
                    T030_設計書インスタンス._T030_設計書.T030_M900_事業区分_L024 = Me.Selected_発注者マスター.事業区分_L024
                End If

            End If

            '計算設定マスター
            If Me.Selected_計算設定 Is Nothing Then
                ' No calc setting selected: the setting keys are cleared and no recalculation is
                ' triggered from this block.
                row.T031_A042_計算設定マスター_標準ユーザー = ""
                row.T031_A042_計算設定マスター_ID = ""
            Else
                row.T031_A042_計算設定マスター_標準ユーザー = Me.Selected_計算設定.HyoujyunUser
                Dim カスタマイズ先頭の記号 As String = ""
                ' A customized setting is stored with a leading "-", e.g. ID "A01" is saved as
                ' "-A01", so it stays distinct from the unmodified master entry.
                If Me.Selected_計算設定.カスタマイズされている Then カスタマイズ先頭の記号 = "-"
                ' The initial-value name is set only while the row has no 積算ID yet (0). A
                ' customized setting is labelled "ユーザー設定" instead of the master name.
                If row.T031_L001_積算ID = 0 Then
                    If カスタマイズ先頭の記号 = "-" Then
                        T030_設計書インスタンス._T030_設計書.T030_A008_初期値名称 = "ユーザー設定"
                    Else
                        T030_設計書インスタンス._T030_設計書.T030_A008_初期値名称 = Me.Selected_計算設定.名称
                    End If
                End If

                ' The comparison uses the original ID including the prefix. Switching from "A01"
                ' to its customized form "-A01" therefore counts as a change and requests
                ' recalculation.
                If row.T031_A042_計算設定マスター_ID_元 <> カスタマイズ先頭の記号 & Me.Selected_計算設定.ID Then r再計算対象 = True

                row.T031_A042_計算設定マスター_ID = カスタマイズ先頭の記号 & Me.Selected_計算設定.ID
                If Me.Selected_計算設定.更新日 <> New Date Then
                    row.T031_M900_計算設定マスター_更新日 = Me.Selected_計算設定.更新日
                End If
            End If
            ' 単価適用日 and 単価地区 are copied without affecting the recalculation flag; a missing
            ' district is stored as an empty string.
            row.T031_A037_単価適用日 = Me.Selected_単価適用日
            If Me.Selected_単価地区 Is Nothing Then
                row.T031_A039_単価地区 = ""
            Else
                row.T031_A039_単価地区 = Me.Selected_単価地区.ID
            End If
            If Me.Selected_歩掛年月日 Is Nothing Then
                ' No selection stores the default Date, which elsewhere in this method stands for
                ' "not set".
                row.T031_D000_歩掛年月日 = New Date
            Else
                row.T031_D000_歩掛年月日 = Me.Selected_歩掛年月日.歩掛年月日
                If _表示モード_新規or変更 Then
                    ' The 経費区分 target date follows the 歩掛 date only when the mode flag is True.
                    row.T031_D001_経費区分マスター_対象年月日 = Me.Selected_歩掛年月日.歩掛年月日
                End If

                '歩掛年度_履歴作成
                If lst歩掛年度_履歴.Count < 1 Then
                    Me.Selected_歩掛年月日.設定変更日 = Now
                    lst歩掛年度_履歴.Add(Me.Selected_歩掛年月日)
                ElseIf lst歩掛年度_履歴.First.歩掛年月日 <> Me.Selected_歩掛年月日.歩掛年月日 Then
                    Me.Selected_歩掛年月日.設定変更日 = Now
                    lst歩掛年度_履歴.Add(Me.Selected_歩掛年月日)
                End If
                Dim xmlclass As New Common.Xml.SkXmlSerializer("", "", "")
                ' Only the five entries with the latest change time are serialized. If the XML
                ' write fails, the row keeps its previous history string.
                Dim asahan = lst歩掛年度_履歴.OrderByDescending(Function(c) c.設定変更日).Take(5)

                Dim str As String = ""
                If xmlclass.Write(Of Row_歩掛年月日)(str, asahan.ToList) Then
                    row.T031_M025_歩掛年月日_履歴 = str
                End If
            End If

            ' The field is cleared only when 工種別歩掛年度 is disabled and nothing is selected. In every
            ' other case, the selection is copied as is.
            If Me.Enable工種別歩掛年度 = False AndAlso System.String.IsNullOrWhiteSpace(Me.Selected_工種別歩掛年度) Then
                row.T031_M900_工種別歩掛年度 = ""
            Else
                row.T031_M900_工種別歩掛年度 = Me.Selected_工種別歩掛年度
            End If
            ' These two checks read the row's stored 週休補正 state and run before Update_週休補正_M900 is
            ' applied to the row.
            If row.T031_M900_週休補正区分 <> Me.Selected_週休補正区分 Then
                r再計算対象 = True
            End If
            ' The stored coefficients are rebuilt from M_予備8 and compared with the selected
            ' dictionary using DicCompareNoKeyIsSpace. Any mismatch requests recalculation.
            If Not Common.Dictionary.DicCompareNoKeyIsSpace(週休補正.Generate週休補正係数Dictionary(row.T031_M900_M_予備8), Me.Selected_週休補正係数Dictionary) Then
                r再計算対象 = True
            End If

            Update_週休補正_M900(row)
            ' Detail rows of multiple design documents are matched by string suffix of 積算ID. For
            ' active ID 12, rows with IDs 12, 112 or 1012 all end in "12" and all receive the
            ' update.
            For Each T031_複数設計書_明細 In T030_設計書インスタンス.childViewModel_T031_設計書_積算.lstT031_複数設計書_明細
                If T031_複数設計書_明細.T031_L001_積算ID.ToString.EndsWith(row.T031_L001_積算ID.ToString) Then
                    Update_週休補正_M900(T031_複数設計書_明細)
                End If
            Next

            ' 経費区分 master keys, update date and update number are copied only when the mode flag
            ' is True and a class is selected. When it is False, the row keeps its stored class.
            If _表示モード_新規or変更 Then
                If Me.Selected_経費区分 IsNot Nothing Then
                    row.T031_A044_経費区分マスター_階層標準ユーザー = Me.Selected_経費区分.Kaisou_HyoujyunUser
                    row.T031_A044_経費区分マスター_階層ID = Me.Selected_経費区分.Kaisou_ID

                    row.T031_A006_経費区分マスター_区分 = Me.Selected_経費区分.Kubun
                    row.T031_A007_経費区分マスター_標準ユーザー = Me.Selected_経費区分.HyoujyunUser
                    row.T031_A008_経費区分マスター_タイプ = Me.Selected_経費区分.Type
                    row.T031_A001_経費区分マスター_ID = Me.Selected_経費区分.ID
                    row.T031_D010_経費区分マスター_更新日 = Me.Selected_経費区分.更新日
                    row.T031_I050_経費区分マスター_更新番号 = Me.Selected_経費区分.更新番号
                End If
            End If


            ' This is read after the calc-setting ID above has been written to the row.
            row.T041_コードの置き換え = row.get計算設定_コード置き換え
            '基礎部分の更新
            Dim dic基礎設定 As Dictionary(Of Integer, String) = Me.clt単価詳細設定_To_Dic単価詳細設定(clt単価詳細設定_基礎)
            ' The check is skipped once recalculation is already requested. Each stored key is
            ' looked up in the new settings. A differing value, or a non-empty value whose key is
            ' missing, requests recalculation. For example, stored {1:"A", 2:""} against new
            ' {1:"A"} does not; stored {1:"A"} against new {1:"B"} does. Keys that exist only in
            ' the new settings are not examined.
            If r再計算対象 = False Then
                For Each item In row.T031_単価詳細設定_基礎01_20
                    If dic基礎設定.ContainsKey(item.Key) Then
                        If item.Value = dic基礎設定(item.Key) Then
                        Else
                            r再計算対象 = True
                            Exit For
                        End If
                    Else
                        If String.IsNullOrEmpty(item.Value) Then
                        Else
                            r再計算対象 = True
                            Exit For
                        End If
                    End If
                Next
            End If
            ' The comparison must finish before this point, because the stored dictionary is
            ' emptied and then replaced by the newly built one.
            row.T031_単価詳細設定_基礎01_20.Clear()
            row.T031_単価詳細設定_基礎01_20 = dic基礎設定

            Dim dic損料設定 As Dictionary(Of Integer, String) = Me.clt単価詳細設定_To_Dic単価詳細設定(clt単価詳細設定_損料)
            ' Same rule as for 基礎, applied to the 損料 settings 01–10.
            If r再計算対象 = False Then
                For Each item In row.T031_単価詳細設定_損料01_10
                    If dic損料設定.ContainsKey(item.Key) Then
                        If item.Value = dic損料設定(item.Key) Then
                        Else
                            r再計算対象 = True
                            Exit For
                        End If
                    Else
                        If String.IsNullOrEmpty(item.Value) Then
                        Else
                            r再計算対象 = True
                            Exit For
                        End If
                    End If
                Next
            End If
            row.T031_単価詳細設定_損料01_10.Clear()
            row.T031_単価詳細設定_損料01_10 = dic損料設定

            '今回の編集で再計算の必要が出た場合、フラグをON
            If _表示モード_新規or変更 = False And r再計算対象 = True Then
                ' The recalculation flag for this 積算ID is set only when the mode flag is False.
                ' When it is True, detected changes set no flag.
                T030_設計書インスタンス.childViewModel_T031_設計書_積算.Update_再計算フラグ(row.T031_L001_積算ID)
            End If



            ' Project-information items are written only when the collection has been loaded.
            If _clt工事情報 IsNot Nothing Then
                Dim canNotSave工事情報_項目名 As String = ""
                For Each row工事情報 As Row_工事情報 In _clt工事情報

                    ' The lookup takes the first row with the same item name, so if a name appears
                    ' twice, the first row's value is used both times.
                    Dim activeRow As Row_工事情報 = _clt工事情報.Where(Function(a) a.工事情報_項目名 = row工事情報.工事情報_項目名).FirstOrDefault
                    If activeRow IsNot Nothing Then
                        Dim readData As String = row工事情報.工事情報_項目名
                        ' Several labels share one field, e.g. "工事名1" and "業務名" both write 工事名1,
                        ' so the label used depends on the document type.
                        Select Case readData
                            Case "工事名1", "業務名"
                                T030_設計書インスタンス._T030_設計書.T030_A021_工事名1 = activeRow.工事情報_項目値
                            Case "工事名2"
                                T030_設計書インスタンス._T030_設計書.T030_A022_工事名2 = activeRow.工事情報_項目値
                            Case "工事場所", "業務場所"
                                T030_設計書インスタンス._T030_設計書.T030_A023_工事場所1 = activeRow.工事情報_項目値
                            Case "工事場所2"
                                T030_設計書インスタンス._T030_設計書.T030_A024_工事場所2 = activeRow.工事情報_項目値
                            Case "路線名"
                                If Not String.IsNullOrEmpty(activeRow.工事情報_項目値) Then
                                    ' A value longer than 50 characters is cut to its first 50 in
                                    ' the input row itself, and the user is told, before the value
                                    ' is stored on the header.
                                    If activeRow.工事情報_項目値.Length > 50 Then
                                        activeRow.工事情報_項目値 = activeRow.工事情報_項目値.Substring(0, 50)
                                        MessageBox.Show("工事情報" & vbCrLf & "発注図書の[路線名]が最大文字数を超える為、制限しました。")
                                    End If
                                End If
                                T030_設計書インスタンス._T030_設計書.T030_A032_路線名 = activeRow.工事情報_項目値
                            Case "表紙備考"
                                T030_設計書インスタンス._T030_設計書.T030_M010_備考_表紙 = activeRow.工事情報_項目値
                            Case "事業名"
                                T030_設計書インスタンス._T030_設計書.T030_A020_事業名 = activeRow.工事情報_項目値
                            Case "発注者名"
                                T030_設計書インスタンス._T030_設計書.T030_A025_発注者名 = activeRow.工事情報_項目値
                            Case "事業者名"
                                T030_設計書インスタンス._T030_設計書.T030_A026_事業者名 = activeRow.工事情報_項目値
                            Case "設計者名"
                                T030_設計書インスタンス._T030_設計書.T030_A029_設計者名 = activeRow.工事情報_項目値
                            Case "設計書番号"
                                T030_設計書インスタンス._T030_設計書.T030_A030_設計書番号 = activeRow.工事情報_項目値
                            Case "工事区分"
                                T030_設計書インスタンス._T030_設計書.T030_A031_工事区分 = activeRow.工事情報_項目値
                            Case "代理人"
                                T030_設計書インスタンス._T030_設計書.T030_A033_代理人 = activeRow.工事情報_項目値
                            Case "備考"
                                T030_設計書インスタンス._T030_設計書.T030_M011_備考 = activeRow.工事情報_項目値
                            Case "設計日"
                                ' Unparseable or empty date text clears the field to Nothing
                                ' rather than failing. Valid text is parsed with the Gregorian
                                ' ja-JP culture built above.
                                If IsDate(activeRow.工事情報_項目値) Then
                                    T030_設計書インスタンス._T030_設計書.T030_D014_設計日 = Date.Parse(activeRow.工事情報_項目値, culture)
                                Else
                                    T030_設計書インスタンス._T030_設計書.T030_D014_設計日 = Nothing
                                End If
                            Case "入札日"
                                If IsDate(activeRow.工事情報_項目値) Then
                                    T030_設計書インスタンス._T030_設計書.T030_D018_入札日 = Date.Parse(activeRow.工事情報_項目値, culture)
                                Else
                                    T030_設計書インスタンス._T030_設計書.T030_D018_入札日 = Nothing
                                End If
                            Case "工期開始"
                                If IsDate(activeRow.工事情報_項目値) Then
                                    T030_設計書インスタンス._T030_設計書.T030_D012_工期開始 = Date.Parse(activeRow.工事情報_項目値, culture)
                                Else
                                    T030_設計書インスタンス._T030_設計書.T030_D012_工期開始 = Nothing
                                End If
                            Case "工期終了"
                                If IsDate(activeRow.工事情報_項目値) Then
                                    T030_設計書インスタンス._T030_設計書.T030_D013_工期終了 = Date.Parse(activeRow.工事情報_項目値, culture)
                                Else
                                    T030_設計書インスタンス._T030_設計書.T030_D013_工期終了 = Nothing
                                End If
                            Case "起工年月日"
                                If IsDate(activeRow.工事情報_項目値) Then
                                    T030_設計書インスタンス._T030_設計書.T030_D011_起工年度 = Date.Parse(activeRow.工事情報_項目値, culture)
                                Else
                                    T030_設計書インスタンス._T030_設計書.T030_D011_起工年度 = Nothing
                                End If
                            Case "事業年度"
                                If IsDate(activeRow.工事情報_項目値) Then
                                    T030_設計書インスタンス._T030_設計書.T030_D010_事業年度 = Date.Parse(activeRow.工事情報_項目値, culture)
                                Else
                                    T030_設計書インスタンス._T030_設計書.T030_D010_事業年度 = Nothing
                                End If

                            ' The output-company items update the environment settings, not the
                            ' design document.
                            Case "出力会社名"
                                _ViewModel_環境設定._環境設定.出力会社名 = activeRow.工事情報_項目値
                            Case "出力住所"
                                _ViewModel_環境設定._環境設定.出力住所 = activeRow.工事情報_項目値
                            Case "出力氏名"
                                _ViewModel_環境設定._環境設定.出力氏名 = activeRow.工事情報_項目値
                            Case "出力電話"
                                _ViewModel_環境設定._環境設定.出力TEL = activeRow.工事情報_項目値
                            Case "出力ファックス"
                                _ViewModel_環境設定._環境設定.出力FAX = activeRow.工事情報_項目値
                            Case "出力回答者氏名"
                                _ViewModel_環境設定._環境設定.出力回答者氏名 = activeRow.工事情報_項目値
                            ' Rows without an item name are ignored.
                            Case ""
                            Case Else
                                ' Other named items are stored in the extra-item dictionary under
                                ' their field name, added or overwritten. Items of any other
                                ' category are only collected for the warning message below.
                                If row工事情報.工事情報_項目分類 = EnumKomokuCategory.項目名があるもの Then
                                    If T030_設計書インスタンス._T030_設計書.T030_M015_dic追加項目.ContainsKey(activeRow.工事情報_フィールド名) Then
                                        T030_設計書インスタンス._T030_設計書.T030_M015_dic追加項目.Item(activeRow.工事情報_フィールド名) = activeRow.工事情報_項目値
                                    Else
                                        T030_設計書インスタンス._T030_設計書.T030_M015_dic追加項目.Add(activeRow.工事情報_フィールド名, activeRow.工事情報_項目値)
                                    End If
                                Else
                                    canNotSave工事情報_項目名 &= " " & activeRow.工事情報_項目名
                                End If
                        End Select


                    End If
                Next
                ' The self-assignment runs only when the dictionary holds at least one entry.
                If T030_設計書インスタンス._T030_設計書.T030_M015_dic追加項目.Count > 0 Then
                    T030_設計書インスタンス._T030_設計書.T030_M015_dic追加項目 = T030_設計書インスタンス._T030_設計書.T030_M015_dic追加項目 '発生するプロパティー変更を通知！
                End If
                ' All items that could not be stored are reported together in a single message.
                If canNotSave工事情報_項目名 <> "" Then
                    MessageBox.Show("工事情報" & vbCrLf & "[" & canNotSave工事情報_項目名 & "]の保存はできません。")
                End If
            End If
            ' When Global_Variable.IsGr is set, the hidden basic-input values are written to the
            ' file log as one line. Line breaks are stripped from the 経費区分 name, and the 歩掛 date
            ' is written as yyyy/MM/dd.
            If Global_Variable.IsGr Then
                Dim sb As New StringBuilder
                sb.Append("[非表示の基本入力情報]")
                sb.Append(", 計算設定=").Append(If(Me.Selected_計算設定 Is Nothing, "", Me.Selected_計算設定.ID))

                sb.Append(", 歩掛年度=").Append(Me.Selected_歩掛年度)

                Dim temp As String = ""
                If Not IsNothing(Me.Selected_経費区分) AndAlso Not IsNothing(Me.Selected_経費区分.Name) Then
                    temp = Me.Selected_経費区分.Name
                    temp = temp.Replace(vbCrLf, "")
                End If
                sb.Append(", 経費区分=").Append(temp)

                temp = ""
                If Not IsNothing(Me.Selected_歩掛年月日) AndAlso Not IsNothing(Me.Selected_歩掛年月日.歩掛年月日) Then
                    temp = Me.Selected_歩掛年月日.歩掛年月日.ToString("yyyy/MM/dd")
                End If
                sb.Append(", 歩掛年月日=").Append(temp)

                sb.Append(", 週休2日の補正=").Append(Me.Selected_週休補正区分)

                myFilelog.Append(sb.ToString, EventLogEntryType.Information, 0)
            End If
            ' True means every assignment completed. The save itself is not performed here.
            Return True

        Catch ex As Exception
            ' The full exception text is shown to the user, while the event log and file log
            ' receive only the message.
            MessageBox.Show(ex.ToString)
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
#End Region

End Class
