' Holds the print window's teardown and a few of its UI handlers. Dispose(disposing) first unhooks
' the progress, view-model and context-menu handlers, then empties the window's dictionaries,
' lists and typed datasets, disposes the PDF viewers, pattern combo and view model, and forces a
' full garbage collection. The Excel output routine copies display and printer settings from the
' current pattern's 定義情報 into _dic定数. It then hands that dictionary and other window state to a
' new h2_innsatu_ExecelOutPut object, runs its Kaishi, and reads the resulting output path back.
' The checkbox handlers record preferences in _dic定数 or in the fast-output flag.
Option Strict Off
Imports Microsoft.Office.Interop
Imports System.Windows
Imports System.Windows.Controls

Imports H2Classes.H2AttachmentHeader.SkAttachmentManagementPanel.Progress
Imports H2Classes.H2AttachmentHeader
Imports H2Classes.Converter.H2_HiroshimaUtiwake
Imports H2Classes.ViewModel

Imports SkClasses.Common
Imports SkClasses.Win.Design
Imports SkClasses.Win.SkGcSpread
Imports FarPoint.Win

Imports H2Classes
Imports H2Classes.PrintSettingsPage

Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows

Partial Public Class H2_Insatu
    Inherits Window
    Implements IDisposable

    ''' <summary>
    ''' Switches preview page movement between plain mouse scroll and Shift+scroll, updating the
    ''' hint text and the "プレビュー画面ページ移動方法" setting in _dic定数. If the hint text block is Nothing,
    ''' neither the label nor the setting changes.
    ''' </summary>
    Private Sub CheckBox_改ページ_Click(sender As Object, e As RoutedEventArgs)
        If IsNothing(TextBlock_マウススクロール説明) = False Then
            Dim dic As New SkClasses.Common.Dictionary
            ' IsChecked is a nullable Boolean, so an indeterminate state compares as not True and
            ' takes the Else branch. This stores the "do not page by mouse scroll" value.
            If TryCast(sender, CheckBox).IsChecked = True Then
                TextBlock_マウススクロール説明.Text = "マウススクロール "
                dic.ValueSet(_dic定数, "プレビュー画面ページ移動方法", "")
            Else
                TextBlock_マウススクロール説明.Text = "Shift+マウススクロール "
                dic.ValueSet(_dic定数, "プレビュー画面ページ移動方法", "マウススクロールによるページ移動をしない")
            End If
        End If
    End Sub


    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' disposedValue makes repeated calls do nothing once the first call has finished.
        If Not Me.disposedValue Then
            If disposing Then
                ' The handlers are detached before anything is cleared, so progress events raised
                ' by the view model no longer reach this window while its collections are being
                ' emptied.
                RemoveHandler ProgressBaer_changed, AddressOf Progress_Change
                RemoveHandler _H2_Insatu_ViewModel1.Update_ProgressChanged, AddressOf Update_ProgressChanged
                RemoveHandler _H2_Insatu_ViewModel1.ProgressBaer_changed, AddressOf Progress_Change
                RemoveHandler GcSSCodeTukekaePatern.MouseRightButtonDown, AddressOf GcSSCodeTukekaePatern_PreviewMouseRightButtonDown

                'コードパターン付替えパネルのコンテキストメニュー
                If IsNothing(GcSSCodeTukekaePatern) = False Then
                    If IsNothing(GcSSCodeTukekaePatern.ContextMenu_RowsHeader_RightButtonDown) = False Then
                        ' Items whose type name contains "separator" in any letter case are
                        ' skipped. Every other item is treated as a MenuItem and matched by its
                        ' header caption to remove the click handler for that caption.
                        For Each objMenu As Object In GcSSCodeTukekaePatern.ContextMenu_RowsHeader_RightButtonDown.Items
                            If LCase(objMenu.GetType.ToString).Contains(LCase("Separator")) = False Then
                                Dim mnu1 As MenuItem = objMenu
                                objMenu.IsEnabled = True
                                Select Case objMenu.Header
                                    Case "コピー"
                                        RemoveHandler mnu1.Click, AddressOf GcSSCodeTukekaePatern_copyRowMenuItem_Click
                                    Case "切り取り"
                                        RemoveHandler mnu1.Click, AddressOf GcSSCodeTukekaePatern_CutRowMenuItem_Click
                                    Case "貼り付け"
                                        RemoveHandler mnu1.Click, AddressOf GcSSCodeTukekaePatern_pasteRowMenuItem_Click
                                    Case "削除"
                                        RemoveHandler mnu1.Click, AddressOf GcSSCodeTukekaePatern_removeRowMenuItem_Click
                                    Case "挿入"
                                        RemoveHandler mnu1.Click, AddressOf GcSSCodeTukekaePatern_insertRowMenuItem_Click
                                    ' This caption has no handler to remove. Any caption not
                                    ' listed here shows a message box during disposal.
                                    Case "切り取ったセルの挿入"
                                    Case Else
                                        MessageBox.Show("予期しないメニュー項目です")
                                End Select
                            End If
                        Next
                    End If
                End If

                _dicPageKomokuAll.Clear()
                _dicItiranAll.Clear()

                _dicTreeExpand.Clear()
                _dicTreeCheck.Clear()

                _strM015 = ""

                gImagePath = ""
                gPreviewPath = ""
                gWorkPath = ""

                _lstZenhyoListAll.Clear()
                _lstZenhyoList.Clear()

                gintEsc = 0

                gstr明細種類機能 = ""

                ' Each typed dataset has its tables emptied before the dataset itself is disposed.
                _dsSekkeisyo.T030.Clear()
                _dsSekkeisyo.T031.Clear()
                _dsSekkeisyo.T040.Clear()
                _dsSekkeisyo.T041.Clear()
                _dsSekkeisyo.T042.Clear()
                _dsSekkeisyo.Dispose()


                _dsSagyo.U030.Clear()
                _dsSagyo.U031.Clear()
                _dsSagyo.U040.Clear()
                _dsSagyo.U041.Clear()
                _dsSagyo.U042.Clear()
                _dsSagyo.Dispose()


                _dsSonota.T400.Clear()
                _dsSonota.T430.Clear()
                _dsSonota.Dispose()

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
                _dic定数.Clear()

                _lstT400.Clear()
                _lstTemplateProperty.Clear()
                _lstTreeView_Model.Clear()

                _lstU000_U040_Kijyun.Clear()
                _lstU000_U040_Taisyo.Clear()

                _lstZenhyoList.Clear()
                _lstZenhyoListAll.Clear()


                ' The viewer fields are set to Nothing after disposal, so later Nothing checks
                ' skip them. The combo box is disposed but its field is kept.
                If h2ahPDFViewer IsNot Nothing Then
                    h2ahPDFViewer.Dispose()
                    h2ahPDFViewer = Nothing
                End If
                If h2ahPDFViewer_print IsNot Nothing Then
                    h2ahPDFViewer_print.Dispose()
                    h2ahPDFViewer_print = Nothing
                End If

                If ComboBox_ChyohyoPatern_1 IsNot Nothing Then
                    ComboBox_ChyohyoPatern_1.Dispose()
                End If

                ' The view model is disposed last, after its events were detached at the top of
                ' this block. GC.Collect(2) then requests a collection of generations 0 through 2.
                _H2_Insatu_ViewModel1.Dispose()
                GC.Collect(2)
            End If

        End If
        ' The flag is set outside the disposing branch, so a call with disposing = False also
        ' marks the object as disposed without releasing anything.
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します。
        Dispose(True)
        ' SuppressFinalize is called after the managed cleanup, so the runtime does not run a
        ' finalizer for this instance.
        GC.SuppressFinalize(Me)
    End Sub

    Private Sub RibbonCheckBox_HiroshimaUtiwake_HeaderLock_Click(sender As Object, e As RoutedEventArgs)
        Dim ito As H2_HiroshimaUtiwake = _HirosimaUtiwakeData
        ' Passes the ribbon checkbox state to the Hiroshima breakdown data object, which applies
        ' the header lock to GcSS_Hiroshima00.
        ito.Set内訳書_HeaderLock(GcSS_Hiroshima00, Me.RibbonCheckBox_HiroshimaUtiwake_HeaderLock.IsChecked)
    End Sub

    ''' <summary>
    ''' Returns True once Kaishi finishes and cleanup succeeds. Any exception is swallowed, the
    ''' output object is disposed if it was created, and False is returned.
    ''' </summary>
    Private Function H2_innsatu_ExecellOutPut_実行(strMode As String, oXls As Microsoft.Office.Interop.Excel.Application, strFilePathAll_表紙 As String, strFilePathAll_表紙以外 As String) As Boolean
        Dim A40 As h2_innsatu_ExecelOutPut = Nothing
        Try

            Dim smath As New SkStringMath.SkStringMath
            Dim dic As New SkClasses.Common.Dictionary
            A40 = New h2_innsatu_ExecelOutPut
            ''' 定義情報を直接引数に渡さないと読めない為に全て再設定する

            Dim sc As Integer = TabControl1.SelectedIndex
            A40._strMode = strMode

            A40._intPageNo_old = Me._intPageNo_old  'デバ用シート指定に使う
            A40._intTabindex_old = Me._intTabindex_old 'デバ用シート指定に使う

            A40._dic帳票 = Me._dic帳票 'デバ用シート指定に使う
            A40._パターンID = Me._パターンID 'デバ用シート指定に使う

            ''出力用定義位置設定
            Dim prm As New SkClasses.Common.SkStringMath.SkStringData
            ' Runs only when the current pattern's entry has a "定義情報" key. Otherwise _dic定数 keeps
            ' the values it already held. Each PrmGet pulls one named parameter out of that
            ' definition, and ValueSet stores it.
            If Me._dic帳票(_パターンID).containskey("定義情報") = True Then

                dic.ValueSet(_dic定数, "数量欄小数桁", prm.PrmGet(_dic帳票(_パターンID)("定義情報"), "数量欄小数桁"))

                dic.ValueSet(_dic定数, "単価欄小数桁", prm.PrmGet(_dic帳票(_パターンID)("定義情報"), "単価欄小数桁"))

                dic.ValueSet(_dic定数, "金額欄小数桁", prm.PrmGet(_dic帳票(_パターンID)("定義情報"), "金額欄小数桁"))

                dic.ValueSet(_dic定数, "表題数量_桁指定欄小数桁", prm.PrmGet(_dic帳票(_パターンID)("定義情報"), "表題数量_桁指定欄小数桁"))
                dic.ValueSet(_dic定数, "表題単位当_桁指定欄小数桁", prm.PrmGet(_dic帳票(_パターンID)("定義情報"), "表題単位当_桁指定欄小数桁"))
                dic.ValueSet(_dic定数, "表題合計_桁指定欄小数桁", prm.PrmGet(_dic帳票(_パターンID)("定義情報"), "表題合計_桁指定欄小数桁"))
                dic.ValueSet(_dic定数, "明細プロパティ設定の規格表示", prm.PrmGet(_dic帳票(_パターンID)("定義情報"), "明細プロパティ設定の規格表示"))
                dic.ValueSet(_dic定数, "ページ番号出力指定", prm.PrmGet(_dic帳票(_パターンID)("定義情報"), "ページ番号出力指定"))
                ' The value is read under "会社名出力指定" but stored under "出力会社名出力指定".
                dic.ValueSet(_dic定数, "出力会社名出力指定", prm.PrmGet(_dic帳票(_パターンID)("定義情報"), "会社名出力指定"))
                dic.ValueSet(_dic定数, "金抜き出力指定", prm.PrmGet(_dic帳票(_パターンID)("定義情報"), "金抜き出力指定"))
                dic.ValueSet(_dic定数, "文字数値型の無効指定", prm.PrmGet(_dic帳票(_パターンID)("定義情報"), "文字数値型の無効指定"))
                dic.ValueSet(_dic定数, "プリンター_余白上", prm.PrmGet(_dic帳票(_パターンID)("定義情報"), "プリンター_余白上"))
                dic.ValueSet(_dic定数, "プリンター_余白下", prm.PrmGet(_dic帳票(_パターンID)("定義情報"), "プリンター_余白下"))
                dic.ValueSet(_dic定数, "プリンター_余白左", prm.PrmGet(_dic帳票(_パターンID)("定義情報"), "プリンター_余白左"))
                dic.ValueSet(_dic定数, "プリンター_余白右", prm.PrmGet(_dic帳票(_パターンID)("定義情報"), "プリンター_余白右"))
                dic.ValueSet(_dic定数, "プリンター_縮小率", prm.PrmGet(_dic帳票(_パターンID)("定義情報"), "プリンター_縮小率"))

                dic.ValueSet(_dic定数, "偶数ページ挿入", prm.PrmGet(_dic帳票(_パターンID)("定義情報"), "偶数ページ挿入"))
                dic.ValueSet(_dic定数, "工事の点在", prm.PrmGet(_dic帳票(_パターンID)("定義情報"), "工事の点在"))
                dic.ValueSet(_dic定数, "レベル指定セルのマージ", prm.PrmGet(_dic帳票(_パターンID)("定義情報"), "レベル指定セルのマージ"))
                dic.ValueSet(_dic定数, "変更設計で変更時のみ出力する", prm.PrmGet(_dic帳票(_パターンID)("定義情報"), "変更設計で変更時のみ出力する"))

            End If

            ''この時点でDICは定義値に更新されている。
            A40._dic定数 = Me._dic定数
            A40._dic基本項目 = _dic基本項目
            A40._intSakuseiF = Me._intSakuseiF
            ' The grid and its template grid are looked up by name from the selected tab index
            ' formatted with "D2". FindName returns Nothing when no element has that name.
            A40._gcSS_wpf = Me.TabControl1.FindName("GcSS_" & smath.StrSuti("D2", sc))
            A40._gcSS_Template_wpf = Me.TabControl1.FindName("GcSS_Template_" & smath.StrSuti("D2", sc))

            ' Output always starts from page 1, whatever page the preview shows.
            A40._intPageNo = 1

            Dim CrtPrcs As Process = Process.GetCurrentProcess()
            ' The current process ID is handed to the output object.
            A40._intProcessID_h2_innsatu = CrtPrcs.Id()


            A40._strFilePathAll_表紙 = strFilePathAll_表紙
            A40._strFilePathAll_表紙以外 = strFilePathAll_表紙以外
            A40._strOutputPath = Me._strOutputPath ''申請書や見積書は複数ブックのため
            A40._strTemplateExcelFileWorkPath = Me._strTemplateExcelFileWorkPath '単価方式明細書は複数ブックのため

            A40._oXls = oXls 'デバ用シート指定に使う

            A40._dicPageKomokuAll = Me._dicPageKomokuAll 'デバ用シート指定に使う
            A40._dicPageKomokuAll_点在高速化用 = Me._dicPageKomokuAll_点在高速化用 'デバ用シート指定に使う
            A40._lstTemplateProperty = Me._lstTemplateProperty

            ' When _dic定数 holds exactly the string "True" under "デバッグ", the output object is shown
            ' modally first, and Kaishi runs only after that dialog closes.
            If dic.ValueGet(_dic定数, "デバッグ", "") = "True" Then
                A40.ShowDialog()
                A40.Kaishi()
            Else
                A40.Kaishi()
            End If
            ' The output path may be changed by Kaishi. It is copied back into the window, shown
            ' in the ribbon text box and saved under "出力先パス".
            Me._strOutputPath = A40._strOutputPath
            Me.RibbonTextBox_SyuturyokuSaki_Path.Text = Me._strOutputPath

            dic.ValueSet(_dic定数, "出力先パス", Me._strOutputPath)
            ' The spread is reset before the output object is disposed and a collection is
            ' requested.
            A40.FpSpread1.Reset()

            A40.Dispose()
            GC.Collect()

            Return True
        Catch ex As Exception
            ' A40 is still Nothing if the failure happened before or during its construction.
            If A40 IsNot Nothing Then
                A40.Dispose()
            End If
            Return False
        End Try

    End Function
    Private Sub CheckBox_Fast_Click(sender As Object, e As RoutedEventArgs)
        If TryCast(sender, CheckBox).IsChecked = True Then
            ' The flag mirrors the checkbox, so an indeterminate state counts as not checked.
            _bln高速出力F = True
        Else
            _bln高速出力F = False
        End If
    End Sub

    Private Sub 帳票パターンコンボ_Timer(sender As Object, e As EventArgs)
        ' Opens the pattern combo's drop-down on the timer tick, then stops the timer so it fires
        ' once per Start.
        Me.ComboBox_ChyohyoPatern_1.IsDropDownOpen = True
        tm_帳票パターンコンボ.Stop()
    End Sub

End Class
