' Part of the Kihon_View window that handles the calculation-setting detail dialog and the ribbon
' buttons, and that runs a set of Validation_Info_* checks. Each check compares a current
' selection in _Kihon_ViewModel with what the selected orderer master (Selected_発注者マスター)
' prescribes. It then shows or hides an attention icon, tooltip text, a message line and a
' highlight border. Several checks also write their message back to a Comments_* property on the
' orderer master. Every check catches its own exceptions, logs them as warnings to both myEventlog
' and myFilelog, and returns False only in that case.
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media.Effects
Imports SkClasses.Common.SkColor
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2Classes.View
Imports SkClasses.Common.clsImage
Imports SkClasses.WPF.Design
Imports GrapeCity.Windows.SpreadGrid
Imports SkClasses.Common.SkLog
Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Media
Imports SkClasses.Model.Row_Base
Imports H2Classes.WPF.Design
Imports H2.[Select]
Imports H2Classes.Model.Row_Select_Base
Imports System.Transactions
Imports H2Classes.View.CommonData
Imports SkClasses.Common
Imports H2.Master


Partial Public Class Kihon_View
    Inherits System.Windows.Window

#Region "コンボボックスSelectionChangedイベント"
    ''' <summary>
    ''' Loads the detail for the chosen calculation-setting row, then opens Kihon_View_KeisanSettei
    ''' modally, owned by the window passed in the event args. A confirmed dialog that reports a
    ''' change stamps today's date on the row and its linked 設計書 row. It also sets e.計算設定更新 so the
    ''' raiser of the event can react.
    ''' </summary>
    Private Sub viewKeisanMaster_SyosaiViewIDSelected(sender As Object, e As KeisanSetteiMasterSelectedEventArgs)

        Dim viewmodel As ViewModel_KeisanSettei = e.ViewModel_KeisanSetteiMaster
        Dim row As Row_KeisanSetteiMaster = e.Selected_KeisanSetteiMaster
        ' Runs before the dialog is constructed on the same row object.
        viewmodel.getKeisanSetteiSyosai(row)
        Dim v As Kihon_View_KeisanSettei = Nothing

        Try
            v = New Kihon_View_KeisanSettei(row)
            v.Owner = e.OwnerWindow
            ' ShowDialog returns a nullable Boolean; if the dialog closes without a result, the
            ' value is Nothing, which the If below treats as False, so nothing is stamped.
            Dim v_result = v.ShowDialog

            If v_result AndAlso v.IsChanged計算設定 Then
                row.更新日 = Date.Today
                row.Row_T030_設計書.更新日 = Date.Today
                e.計算設定更新 = True
            End If
        Catch ex As Exception

        Finally
            ' Runs on success, cancel and exception alike: detaching the owner and disposing keeps
            ' the closed dialog from staying referenced by its owner window.
            If v IsNot Nothing Then
                v.Owner = Nothing
                v.Dispose()
                v = Nothing
            End If

            ' A full collection, a wait for pending finalizers, then a second collection reclaims
            ' objects that only became collectable once their finalizers had run.
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
        End Try

    End Sub

#End Region

#Region "リボン"

    ''' <summary>
    ''' Both manual buttons open page 4 through ViewModel_MyPage and differ only in the second
    ''' argument.
    ''' </summary>
    Private Sub RibbonButton_基本入力マニュアル_Click(sender As Object, e As RoutedEventArgs)
        Dim viewmodel As New ViewModel_MyPage
        viewmodel.ShowMypage(4, "gy")
    End Sub

    Private Sub RibbonButton_マニュアル_Click(sender As Object, e As RoutedEventArgs)
        Dim viewmodel As New ViewModel_MyPage
        viewmodel.ShowMypage(4, "")
    End Sub


    Private Sub RibbonButton10_2_Click(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub RibbonButton10_3_Click(sender As Object, e As RoutedEventArgs)

    End Sub

    ''' <summary>
    ''' Opens a non-modal Kihon_View_Test that shares this window's view model; a failure is logged
    ''' as a warning and nothing is shown to the user.
    ''' </summary>
    Private Sub RibbonButton_単価の種類_単価名の一覧確認_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim v As New Kihon_View_Test(Me._Kihon_ViewModel)
            v.Show()
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

    End Sub

#End Region


#Region "署名入りメッセージの表示"

    ''' <summary>
    ''' Shows the caller's message as a light-pink tooltip on Image_Haccyuusya with the attention
    ''' icon. A null or empty message removes the tooltip and the image source, so the icon
    ''' disappears.
    ''' </summary>
    Private Function Validation_Info_発注者マスター(strMessage As String) As Boolean
        Try

            Dim tt As New ToolTip
            If String.IsNullOrEmpty(strMessage) Then
                tt.Content = strMessage
                tt.ClearValue(ToolTip.BackgroundProperty)

                Me.Image_Haccyuusya.ClearValue(ToolTipProperty)
                Me.Image_Haccyuusya.Source = Nothing
            Else
                tt.Content = strMessage
                tt.Background = New SolidColorBrush(Colors.LightPink)
                Me.Image_Haccyuusya.ToolTip = tt

                Dim rManager As New ResourceManager
                ' The icon is loaded by resource key through ResourceManager on each call.
                Me.Image_Haccyuusya.Source = rManager.CreateBitmapSource("attention_32px")
            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Two sources can set the message. An orderer mismatch is checked first, then a customised
    ''' setting, which overwrites the mismatch text. The tooltip text is cleared at the start of
    ''' each run.
    ''' </summary>
    Private Function Validation_Info_計算設定() As Boolean

        Try

            Dim strMessage As String = ""
            ' The tooltip text is reset here, so a hint from an earlier run only survives if a
            ' branch below sets it again.
            Me.ToolTip_TextBlock_計算設定.Text = ""

            ' Or evaluates both operands. With no combo selection or no selected setting, the
            ' orderer comparison is skipped and only the customisation check below can raise a
            ' message.
            If Me.Select_View_ComboBox_Haccyuusya.SelectedItem Is Nothing Or Me._Kihon_ViewModel.Selected_計算設定 Is Nothing Then
            Else
                ' The calculation setting the orderer master prescribes.
                Dim v_計算設定 As Row_Select_Base = Me._Kihon_ViewModel.Selected_発注者マスター.get計算設定()
                ' If the orderer's setting lacks an ID or HyoujyunUser, the comparison falls back
                ' to the combo's current filter rule. A mismatch is reported only when the
                ' selected setting fails that filter, and no click-to-restore tooltip is set in
                ' this branch.
                If v_計算設定.ID = "" Or v_計算設定.HyoujyunUser = "" Then
                    If Not Me.Select_View_ComboBox_KeisanSettei.Exists_filterRule_Now(Me._Kihon_ViewModel.Selected_計算設定) Then
                        strMessage = "発注者の設定と異なります"
                        Me.TextBlock_計算設定_Message.Text = strMessage
                    End If
                Else
                    ' Looks up the orderer's setting among the combo's items to get its display
                    ' name; this yields Nothing when the combo does not list it.
                    Dim v_発注者計算設定 As Row_Select_Base = (From row In Me.Select_View_ComboBox_KeisanSettei.lstMeisai
                                                        Where row.HyoujyunUser = v_計算設定.HyoujyunUser And row.ID = v_計算設定.ID
                                                        ).FirstOrDefault
                    ' The setting matches only when both ID and HyoujyunUser agree; a match leaves
                    ' strMessage empty.
                    If v_計算設定.ID = Me._Kihon_ViewModel.Selected_計算設定.ID And v_計算設定.HyoujyunUser = Me._Kihon_ViewModel.Selected_計算設定.HyoujyunUser Then
                    Else
                        Me.TextBlock_計算設定_Message.Text = "発注者の設定と異なります"
                        ' The restore hint names the orderer's setting when it was found in the
                        ' combo list, and uses a generic wording otherwise.
                        If Not v_発注者計算設定 Is Nothing Then
                            strMessage = "ここをクリックすると、発注者に設定されている" & vbCrLf _
                                    & "　「" & v_発注者計算設定.Name & "」" & vbCrLf _
                                    & "に設定し直します"
                        Else
                            strMessage = "ここをクリックすると、発注者の設定に戻します"
                        End If
                        Me.ToolTip_TextBlock_計算設定.Text = strMessage
                    End If
                End If
            End If

            ' This check runs regardless of the outcome above, so a customised setting replaces
            ' any mismatch message and tooltip.
            If Me._Kihon_ViewModel.Selected_計算設定 Is Nothing Then
            Else
                If Me._Kihon_ViewModel.Selected_計算設定.カスタマイズされている Then
                    '計算設定を上書し表示している場合
                    strMessage = "計算設定は変更されています"
                    Me.TextBlock_計算設定_Message.Text = strMessage
                    Me.ToolTip_TextBlock_計算設定.Text = "ここをクリックすると、" & vbCrLf & "　「" & Me._Kihon_ViewModel.Selected_計算設定.Name & "」" & vbCrLf & "の初期値に設定し直します"

                    ' The filter keyword for the expense category comes from the selected setting
                    ' when it is non-blank. Otherwise it comes from the orderer master's
                    ' KeihiKubunRule.
                    Dim str経費区分_絞込キーワード = ""
                    If Me._Kihon_ViewModel.Selected_計算設定 Is Nothing OrElse
                        String.IsNullOrWhiteSpace(Me._Kihon_ViewModel.Selected_計算設定.経費区分_絞込キーワード) Then
                        str経費区分_絞込キーワード = Me._Kihon_ViewModel.Selected_発注者マスター.KeihiKubunRule
                    Else
                        str経費区分_絞込キーワード = Me._Kihon_ViewModel.Selected_計算設定.経費区分_絞込キーワード
                    End If
                    Dim r_経費区分 As Row_KeihikubunMaster = Me._Kihon_ViewModel.Selected_経費区分
                    ' The expense-category combo is re-filtered only when an expense category is
                    ' currently selected, and that selection is passed along.
                    If IsNothing(r_経費区分) Then
                    Else
                        Me.ComboBox_経費区分_filter_and_Select(str経費区分_絞込キーワード, r_経費区分, False)
                    End If
                End If
            End If

            ' The tooltip shows only when some branch set its text; for example, the filter-rule
            ' mismatch branch shows the icon with no tooltip.
            If Me.ToolTip_TextBlock_計算設定.Text = "" Then
                Me.ToolTip_計算設定.Visibility = Visibility.Collapsed
            Else
                Me.ToolTip_計算設定.Visibility = Visibility.Visible
            End If

            ' strMessage alone decides the icon, the combo border and the comment stored on the
            ' orderer master; when it is empty, all three are cleared.
            If strMessage = "" Then
                Me._Kihon_ViewModel.Selected_発注者マスター.Comments_KeisanSettei = ""

                Me.TextBlock_計算設定_Message.Text = ""
                Me.Image_計算設定.Visibility = Visibility.Collapsed
                Me.Select_View_ComboBox_KeisanSettei.BorderThickness = New Thickness With {.Bottom = 0, .Left = 0, .Right = 0, .Top = 0}
            Else
                Me._Kihon_ViewModel.Selected_発注者マスター.Comments_KeisanSettei = strMessage
                Dim rManager As New ResourceManager
                Me.Image_計算設定.Source = rManager.CreateBitmapSource("attention_32px")
                Me.Image_計算設定.Visibility = Visibility.Visible
                Me.Select_View_ComboBox_KeisanSettei.BorderThickness = New Thickness With {.Bottom = 1, .Left = 1, .Right = 1, .Top = 1}

            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reports a mismatch only when the combo and the view model both have a unit-price area and
    ''' the selected area fails the combo's current filter rule.
    ''' </summary>
    Private Function Validation_Info_単価地区() As Boolean
        Try
            Dim strMessage As String = ""

            If Not Me.Select_View_ComboBox_単価地区.SelectedItem Is Nothing And Not Me._Kihon_ViewModel.Selected_単価地区 Is Nothing Then
                If Not Me.Select_View_ComboBox_単価地区.Exists_filterRule_Now(Me._Kihon_ViewModel.Selected_単価地区) Then
                    strMessage = "発注者に設定されている単価地区と異なります。"
                End If
            End If

            If strMessage = "" Then
                ' 発注者の選択チェック is called only when there is no mismatch, and only this branch resets
                ' the border thickness.
                Me.発注者の選択チェック()

                Me.Image_単価地区.Visibility = Visibility.Collapsed
                Me.Select_View_ComboBox_単価地区.BorderThickness = New Thickness With {.Bottom = 0, .Left = 0, .Right = 0, .Top = 0}
            Else
                Me.TextBlock_単価地区_Message.Text = "発注者の設定と異なります"
                Dim rManager As New ResourceManager
                Me.Image_単価地区.Source = rManager.CreateBitmapSource("attention_32px")
                Me.Image_単価地区.Visibility = Visibility.Visible

            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Works out which 歩掛 date the orderer's rules expect, either from a unit-price pattern or from
    ''' the orderer's year and month rules. It reconciles the per-work-type year list with the value
    ''' read at entry. It then builds a restore message when the selected 歩掛 year differs, and shows
    ''' it in one of two display modes, depending on whether a loaded design document supplied a 歩掛
    ''' year.
    ''' </summary>
    Private Function Validation_Info_歩掛年月日() As Boolean
        Try
            Dim str自動読込工種別歩掛年度 As String
            Dim strメッセージ As String = ""

            Dim str工種別歩掛年度_自動選択によるメッセージ As String = Nothing
            Dim bln工種別年度に書き換えない As Boolean = False

            If String.IsNullOrWhiteSpace(Me._Kihon_ViewModel.Selected_工種別歩掛年度) Then
                str自動読込工種別歩掛年度 = Nothing
            Else
                ' The per-work-type year read at entry is kept in its own variable for the
                ' comparisons that follow the view-model calls below.
                str自動読込工種別歩掛年度 = String.Copy(Me._Kihon_ViewModel.Selected_工種別歩掛年度)
                Me._Kihon_ViewModel_歩掛年月日.IsBukakariComboEnable()
            End If

            ' For orderers whose display rule starts with this fixed prefix, the method returns at
            ' once. It skips the unit-price date check, the MouseUp flag reset and every UI
            ' update.
            If Me._Kihon_ViewModel.Selected_発注者マスター IsNot Nothing AndAlso
                Me._Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール IsNot Nothing AndAlso
                Me._Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール.StartsWith("福山市") Then
                Return True
            End If

            ' Without an orderer or when 歩掛によるルール適用する() is False, no expected date is derived; the
            ' display code further down still runs with an empty message.
            If Me._Kihon_ViewModel.Selected_発注者マスター IsNot Nothing AndAlso
                歩掛によるルール適用する() Then

                Dim r歩掛年月日 As New Row_歩掛年月日
                Dim v単価詳細設定 As New H2Classes.ViewModel.Kihon_ViewModel_単価詳細設定

                Dim lst単価適用月From_H2 As Collections.ObjectModel.ObservableCollection(Of H2Classes.Model.row_単価詳細設定) = New SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of H2Classes.Model.row_単価詳細設定)
                Dim lst単価適用月From小台帳 As Collections.ObjectModel.ObservableCollection(Of H2Classes.Model.row_単価詳細設定) = New SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of H2Classes.Model.row_単価詳細設定)
                Dim strKeyWord_発注者 As String = Me._Kihon_ViewModel.Selected_発注者マスター.KeyWord()
                Dim design_単価適用日 As Integer = Me._Kihon_ViewModel.Selected_単価適用日
                Dim str単価区分ID As String = Me._Kihon_ViewModel.Selected_単価地区.ID
                Dim str適用開始年月 As String = ""
                Dim date歩掛適用開始日 As Date = Nothing

                ' The unit-price pattern path is tried first. When it succeeds, the row whose
                ' 歩掛年月日 equals date歩掛適用開始日 exactly becomes the expected row. If no row has that
                ' date, r歩掛年月日 stays a new empty row.
                If v単価詳細設定.単価パターンによる単価詳細設定の更新(lst単価適用月From_H2, lst単価適用月From小台帳, strKeyWord_発注者,
                                                design_単価適用日, str単価区分ID, str適用開始年月, date歩掛適用開始日,
                                                Me.ViewModel共通部品作成.dic_DocumentTypeID_to_H2年度版) Then

                    Dim _r単価のある日 = (From row In Me._Kihon_ViewModel_歩掛年月日.lst歩掛年月日全て
                                         Where row.歩掛年月日 = date歩掛適用開始日
                                         ).FirstOrDefault
                    If _r単価のある日 IsNot Nothing Then
                        r歩掛年月日 = _r単価のある日
                    End If
                Else
                    ' Otherwise the expected row is derived from the orderer's 歩掛年度, its year and
                    ' month rules, and the unit-price application date. The same call also fills
                    ' str工種別歩掛年度_自動選択によるメッセージ.
                    Me._Kihon_ViewModel_歩掛年月日.ルールによる歩掛年月日の取得(r歩掛年月日, Me._Kihon_ViewModel.Selected_発注者マスター.歩掛年度, Me._Kihon_ViewModel.Selected_発注者マスター.歩掛年度ルール, Me._Kihon_ViewModel.Selected_発注者マスター.歩掛年月ルール, Me._Kihon_ViewModel.Selected_単価適用日, Me._Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール, False, Me._Kihon_ViewModel.Selected_発注者マスター.ID, str工種別歩掛年度_自動選択によるメッセージ, Me._Kihon_ViewModel.Selected_発注者マスター.KeyWord())

                    ' A non-empty auto-selection result means the per-work-type year is rebuilt
                    ' from the value read at entry, provided a 歩掛 date is selected.
                    If Not String.IsNullOrWhiteSpace(str工種別歩掛年度_自動選択によるメッセージ) Then
                        If Me._Kihon_ViewModel.Selected_歩掛年月日 IsNot Nothing Then
                            Me._Kihon_ViewModel_歩掛年月日.KosyubetuBukakariNendo = str自動読込工種別歩掛年度
                            Me._Kihon_ViewModel_歩掛年月日.SetBukakariNenGetuList(str自動読込工種別歩掛年度, Me._Kihon_ViewModel_歩掛年月日.ListKosyubetuBukakari, Me._Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日, Me._Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール, Me._Kihon_ViewModel.Selected_単価適用日)
                        End If
                    Else
                        If Me._Kihon_ViewModel.Selected_歩掛年月日 Is Nothing Then

                        ElseIf Me._Kihon_ViewModel_歩掛年月日.ListKosyubetuBukakari Is Nothing OrElse
                            Me._Kihon_ViewModel_歩掛年月日.ListKosyubetuBukakari.Count = 0 Then
                            ' With no per-work-type entries, the per-work-type year is cleared.
                            Me._Kihon_ViewModel_歩掛年月日.KosyubetuBukakariNendo = ""
                        ElseIf String.IsNullOrWhiteSpace(str自動読込工種別歩掛年度) Then
                            ' With no value read at entry, the list is rebuilt only when its first
                            ' entry's date differs from the selected date.
                            Me._Kihon_ViewModel_歩掛年月日.KosyubetuBukakariNendo = str自動読込工種別歩掛年度
                            If Me._Kihon_ViewModel_歩掛年月日.ListKosyubetuBukakari(0).歩掛年月日 = Me._Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日 Then
                            Else
                                Me._Kihon_ViewModel_歩掛年月日.SetBukakariNenGetuList(str自動読込工種別歩掛年度, Me._Kihon_ViewModel_歩掛年月日.ListKosyubetuBukakari, Me._Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日, Me._Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール, Me._Kihon_ViewModel.Selected_単価適用日)
                            End If
                        Else
                            '自動選択も自動読込もあった場合
                            Me._Kihon_ViewModel_歩掛年月日.KosyubetuBukakariNendo = str自動読込工種別歩掛年度
                            Me._Kihon_ViewModel_歩掛年月日.SetBukakariNenGetuList(str自動読込工種別歩掛年度, Me._Kihon_ViewModel_歩掛年月日.ListKosyubetuBukakari, Me._Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日, Me._Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール, Me._Kihon_ViewModel.Selected_単価適用日)
                        End If
                    End If

                    If Me._Kihon_ViewModel.Selected_歩掛年月日 Is Nothing Then

                    Else
                        ' And binds tighter than OrElse. The condition holds when the value read
                        ' at entry is non-blank and differs from the auto-selection result, or
                        ' when it is blank and an auto-selection result exists. Example: an entry
                        ' value of "" with a result "X" takes the second clause.
                        If Not String.IsNullOrWhiteSpace(str自動読込工種別歩掛年度) AndAlso
                           str工種別歩掛年度_自動選択によるメッセージ <> str自動読込工種別歩掛年度 OrElse
                            String.IsNullOrWhiteSpace(str自動読込工種別歩掛年度) AndAlso
                            Not String.IsNullOrWhiteSpace(str工種別歩掛年度_自動選択によるメッセージ) Then
                            ' bln工種別年度に書き換えない stays False in this method, so year equality alone
                            ' chooses between the generic per-work-type hint and the hint that
                            ' names the year.
                            If Me._Kihon_ViewModel.Selected_歩掛年月日.歩掛年度 = r歩掛年月日.歩掛年度 AndAlso Not bln工種別年度に書き換えない Then
                                strメッセージ = "ここをクリックすると、発注者に設定されている" & vbCrLf & "　工種別歩掛" & vbCrLf & "に設定し直します。"
                            Else
                                strメッセージ = "ここをクリックすると、発注者に設定されている" & vbCrLf & "「" & r歩掛年月日.歩掛年度 & "」" & vbCrLf & "に設定し直します。"
                            End If
                        ElseIf Me._Kihon_ViewModel.Selected_歩掛年月日.歩掛年度 <> r歩掛年月日.歩掛年度 Then
                            strメッセージ = "ここをクリックすると、発注者に設定されている" & vbCrLf & "「" & r歩掛年月日.歩掛年度 & "」" & vbCrLf & "に設定し直します。"
                        ElseIf Me._Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日 <> r歩掛年月日.歩掛年月日 Then
                            '同じ年度で月違い
                        End If
                    End If
                End If

                ' A second comparison by year text can overwrite the message. " 10月版" is removed,
                ' and text from "(" onward is cut when "(" sits past index 1. For example, "R5
                ' (A)" has "(" at index 3 and becomes "R5". The selected year must start with that
                ' text.
                If r歩掛年月日.歩掛年度 IsNot Nothing Then
                    Dim 年月 As String = r歩掛年月日.歩掛年度.Replace(" 10月版", "")
                    Dim int括弧開始 As Integer = 年月.IndexOf("(")
                    If int括弧開始 > 1 Then
                        年月 = 年月.Substring(0, int括弧開始).Trim
                    End If

                    If Me._Kihon_ViewModel.Selected_歩掛年月日 IsNot Nothing Then
                        If Me._Kihon_ViewModel.Selected_歩掛年月日.歩掛年度.StartsWith(年月) Then
                        Else
                            strメッセージ = "ここをクリックすると、発注者に設定されている" & vbCrLf _
                                        & "　「" & r歩掛年月日.歩掛年度 & "」" & vbCrLf _
                                        & "に設定し直します。"
                        End If
                    End If
                End If
            End If
            単価適用日の選択チェック()
            ' Reset on each run. It becomes True only when the selected year disagrees with the
            ' loaded design document's version.
            Me._bln歩掛年度_MouseUp_無効 = False
            ' Auto-load mode counts the selection as adopted when Check自動読込歩掛年度 accepts the
            ' selected date against the loaded date.
            If Me._Kihon_ViewModel.自動読込_歩掛年度チェック Then
                Dim bln自動採用 As Boolean = Me._Kihon_ViewModel.Selected_歩掛年月日 IsNot Nothing AndAlso
                    Me._Kihon_ViewModel.Check自動読込歩掛年度(Me._Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日, Me._Kihon_ViewModel.自動読込_歩掛年月日)
                Dim rManager As New ResourceManager
                If strメッセージ = "" Then
                    Me._Kihon_ViewModel.Selected_発注者マスター.Comments_BugakariNengetu = ""

                    ' With no message, the indicators clear when the selection was adopted or
                    ' nothing was loaded. Otherwise a warning names the loaded document's standard
                    ' version and uses the "warnig" icon.
                    If bln自動採用 OrElse String.IsNullOrWhiteSpace(Me._Kihon_ViewModel.自動読込_歩掛年月日) Then
                        Me.ToolTip_歩掛年度.Text = strメッセージ
                        Me.TextBlock_歩掛年度_Message.Text = ""
                        Me.Image_歩掛年度.Source = Nothing
                        Me.Image_歩掛年度.Visibility = Visibility.Collapsed
                    Else
                        Me.ToolTip_歩掛年度.Text = "読み込んだ設計書の土木工事積算基準適用年版は" & vbCrLf & Me._Kihon_ViewModel.自動読込_積算基準書適用年版 & "です。" & vbCrLf & "システムで自動設定した歩掛年度と異なっています。"
                        Me._bln歩掛年度_MouseUp_無効 = True
                        Me.TextBlock_歩掛年度_Message.Text = "読み込んだ設計書と異なります"
                        Me.Image_歩掛年度.Source = rManager.CreateBitmapSource("warnig")
                        Me.Image_歩掛年度.Visibility = Visibility.Visible
                    End If

                Else
                    Me._Kihon_ViewModel.Selected_発注者マスター.Comments_BugakariNengetu = strメッセージ
                    If bln自動採用 Then
                        ' When the loaded value was adopted, the restore hint is reworded to say
                        ' the system, not the orderer, sets the value.
                        Me.ToolTip_歩掛年度.Text = "読み込んだ設計書の値が反映されています。" & vbCrLf & strメッセージ.Replace("発注者に設定されている", "システムが自動で設定する")
                        Me.TextBlock_歩掛年度_Message.Text = "読み込んだ設計書を反映しています"
                        Me.Image_歩掛年度.Source = rManager.CreateBitmapSource("attention_32px")
                        Me.Image_歩掛年度.Visibility = Visibility.Visible
                    Else
                        Me.ToolTip_歩掛年度.Text = strメッセージ
                        Me.TextBlock_歩掛年度_Message.Text = "発注者の設定と異なります"
                        Me.Image_歩掛年度.Source = rManager.CreateBitmapSource("attention_32px")
                        Me.Image_歩掛年度.Visibility = Visibility.Visible
                    End If
                End If
            Else
                If strメッセージ = "" Then
                    Me._Kihon_ViewModel.Selected_発注者マスター.Comments_BugakariNengetu = ""
                    Me.ToolTip_歩掛年度.Text = ""
                    Me.Image_歩掛年度.Visibility = Visibility.Collapsed
                    ' In normal mode, a match restores a 1-pixel gray border on the year combo.
                    Me.ComboBox_歩掛年度.BorderThickness = New Thickness(1)
                    Me.ComboBox_歩掛年度.BorderBrush = New SolidColorBrush(Colors.Gray)
                Else
                    Me._Kihon_ViewModel.Selected_発注者マスター.Comments_KeisanSettei = strメッセージ
                    Me._Kihon_ViewModel.Selected_発注者マスター.Comments_BugakariNengetu = strメッセージ
                    ' The reminder box appears only while the year combo has keyboard focus, so a
                    ' run triggered by other selections does not show it.
                    If Me.ComboBox_歩掛年度.IsKeyboardFocusWithin Then
                        MessageBox.Show(Me, "「単価詳細」に設定されている基礎単価、損料単価の年月を確認してください。", "", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    End If

                    Me.ToolTip_歩掛年度.Text = strメッセージ
                    Me.TextBlock_歩掛年度_Message.Text = "発注者の設定と異なります"
                    Dim rManager As New ResourceManager
                    Me.Image_歩掛年度.Source = rManager.CreateBitmapSource("attention_32px")
                    Me.Image_歩掛年度.Visibility = Visibility.Visible
                End If
            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Like Validation_Info_発注者マスター, but for Image_Keihikubun. On a mismatch it stores a fixed
    ''' comment on the orderer master instead of the caller's text, and it resets the combo border
    ''' colour only when clearing.
    ''' </summary>
    Private Function Validation_Info_経費区分(strMessage As String) As Boolean
        Try

            Dim tt As New ToolTip
            If String.IsNullOrEmpty(strMessage) Then
                Me._Kihon_ViewModel.Selected_発注者マスター.Comments_KeihiKubun = strMessage
                tt.Content = strMessage
                tt.ClearValue(ToolTip.BackgroundProperty)
                Me.Image_Keihikubun.ClearValue(ToolTipProperty)
                Me.Image_Keihikubun.Source = Nothing

                Me.Select_View_ComboBox_経費区分.BorderBrush = New SolidColorBrush(Color.FromArgb(255, 112, 112, 112))
            Else

                Me._Kihon_ViewModel.Selected_発注者マスター.Comments_KeihiKubun = "経費区分が違います。"
                tt.Content = strMessage
                tt.Background = New SolidColorBrush(Colors.LightPink)
                Me.Image_Keihikubun.ToolTip = tt

                Dim rManager As New ResourceManager
                Me.Image_Keihikubun.Source = rManager.CreateBitmapSource("attention_32px")

            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Compares the selected report pattern with the orderer's. A missing combo selection, pattern
    ''' or orderer yields no message.
    ''' </summary>
    Private Function Validation_Info_帳票パターン() As Boolean
        Try
            Dim strMessage As String = ""

            If Me.Select_View_ComboBox_CyouhyouPattern.SelectedItem Is Nothing Or
               Me._Kihon_ViewModel.Selected_帳票パターン Is Nothing Or
               Me._Kihon_ViewModel.Selected_発注者マスター Is Nothing Then

            Else
                ' Without a filter rule, the IDs are compared directly. An orderer with no pattern
                ' ID counts as a match, and Or evaluates both comparisons.
                If String.IsNullOrEmpty(Me.Select_View_ComboBox_CyouhyouPattern.filterRule_Now) Then
                    If Me._Kihon_ViewModel.Selected_発注者マスター.get帳票パターン().ID Is Nothing Or
                       Me._Kihon_ViewModel.Selected_発注者マスター.get帳票パターン().ID = Me._Kihon_ViewModel.Selected_帳票パターン.ID Then

                    Else
                        Dim str発注者の帳票パターン As String = ""
                        ' The hint names the orderer's pattern by its "パターン名" entry in _dic帳票, and
                        ' falls back to the raw ID when the dictionary lacks it.
                        If Me._Kihon_ViewModel._dic帳票.ContainsKey(Me._Kihon_ViewModel.Selected_発注者マスター.get帳票パターン().ID) Then
                            str発注者の帳票パターン = Me._Kihon_ViewModel._dic帳票(Me._Kihon_ViewModel.Selected_発注者マスター.get帳票パターン().ID)("パターン名")
                        Else
                            str発注者の帳票パターン = Me._Kihon_ViewModel.Selected_発注者マスター.get帳票パターン().ID
                        End If
                        strMessage = "発注者の設定と異なります" & vbCrLf _
                                   & "ここをクリックすると、発注者に設定されている" & vbCrLf _
                                   & "　「" & str発注者の帳票パターン & "」" & vbCrLf _
                                   & "に設定し直します"
                    End If
                Else
                    ' With a filter rule, the selection matches when it passes that rule.
                    If Me.Select_View_ComboBox_CyouhyouPattern.Exists_filterRule_Now(Me._Kihon_ViewModel.Selected_帳票パターン) Then

                    Else
                        strMessage = "発注者の設定と異なります"
                    End If
                End If
            End If

            ' The tooltip text is assigned on every run, so an empty message clears the previous
            ' hint.
            Me.ToolTip_TextBlock_帳票パターン.Text = strMessage

            If strMessage = "" Then
                Me.Image_CyouhyouPattern.Visibility = Visibility.Collapsed
                Me.Select_View_ComboBox_CyouhyouPattern.BorderThickness = New Thickness With {.Bottom = 0, .Left = 0, .Right = 0, .Top = 0}
            Else
                Dim rManager As New ResourceManager
                Me.Image_CyouhyouPattern.Source = rManager.CreateBitmapSource("attention_32px")
                Me.Image_CyouhyouPattern.Visibility = Visibility.Visible
            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

#End Region

#Region "変数"

#End Region


End Class
