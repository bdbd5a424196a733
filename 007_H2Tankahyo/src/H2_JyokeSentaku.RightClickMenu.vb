' Supplies right-click support for the window's grids and for the PDF-condition text box. A lookup
' turns one cell of the detail grid dgrMeisai into display text, plus an optional number format
' and alignment. Handlers run on release of the right mouse button. Each handler uses
' GetFontMenuItemFromContextMenu to find the context menu's top-level "フォントサイズ" entry. It then
' ticks the submenu entry whose header matches the size stored in the shared settings dictionary
' _dic設定, under a key specific to that control. The detail grid's handler also attaches the shared
' _ContextMenu1, makes its sections visible and tags it.
Imports System.Windows

Imports System.Windows.Ink
Imports System.Windows.Controls


Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common
Imports SkClasses.Protection
Imports SkClasses.WPF.Calculator
Imports System.Windows.Input

Partial Public Class H2_JyokeSentaku
    Inherits System.Windows.Window


    ''' <summary>
    ''' Picks the value by the column's header text, not by column position. A header with no
    ''' matching Case falls through: strText keeps the caller's value and True is still returned.
    ''' The ByRef format and alignment are assigned only for the columns that set them, so callers
    ''' must initialise them first. Items(intRow) is late-bound, so a missing property throws and
    ''' ends in the Catch.
    ''' </summary>
    Private Function dgrMeisai_get値(ByRef strText As String, ByRef str数値Format As String, ByRef str位置 As String, ByVal intCol As Integer, ByVal intRow As Integer) As Boolean

        Try

            Dim cls As New H2Classes.Model.Global_Const

            Select Case dgrMeisai.Columns(intCol).Header
                Case "区分"
                    str位置 = "Center"
                    ' Only the text before the first "_" in 区分Image goes to the name conversion; a
                    ' value with no underscore is passed whole.
                    strText = cls.明細区分_アルファベットTo名称(Split(dgrMeisai.Items(intRow).区分Image, "_")(0))
                Case "コード"
                    strText = dgrMeisai.Items(intRow).コード
                Case "タイプ"
                    str位置 = "Center"
                    strText = cls.タイプ_アルファベットTo名称(dgrMeisai.Items(intRow).タイプ)
                Case "ユーザー"
                    strText = dgrMeisai.Items(intRow).ユーザー
                Case "基準構成比"
                    str数値Format = "0.000"
                    strText = dgrMeisai.Items(intRow).基準構成比
                Case "基準単価"
                    str数値Format = "0.000"
                    strText = dgrMeisai.Items(intRow).基準単価
                Case "機労材区分"
                    strText = dgrMeisai.Items(intRow).機労材区分
                Case "規格"
                    strText = dgrMeisai.Items(intRow).規格
                Case "名称"
                    strText = dgrMeisai.Items(intRow).名称
                Case "名称_規格"
                    ' Line breaks in the combined name/spec text are normalised from CRLF to LF.
                    strText = skData.skReplace(dgrMeisai.Items(intRow).名称_規格, vbCrLf, vbLf)
                Case "構成比"
                    str数値Format = "0.000"
                    strText = dgrMeisai.Items(intRow).構成比
                Case "参考数量"
                    str数値Format = "#,##0.0000"
                    ' The "参考数量" column shows the row's 数量 property.
                    strText = dgrMeisai.Items(intRow).数量
                Case "単位"
                    str位置 = "Center"
                    strText = dgrMeisai.Items(intRow).単位
                Case "単価"
                    str数値Format = "#,##0.####"
                    strText = dgrMeisai.Items(intRow).単価
                Case "金額"
                    str数値Format = "#,##0.####"
                    strText = dgrMeisai.Items(intRow).金額
                Case "基準地区単価"
                    str数値Format = "#,##0.####"
                    ' 基準地区単価 reads the same 基準単価 property as the 基準単価 column and differs only in
                    ' its number format.
                    strText = dgrMeisai.Items(intRow).基準単価
                Case "積算地区単価"
                    str数値Format = "#,##0.####"
                    strText = dgrMeisai.Items(intRow).比較単価
                Case "付替コード"
                    strText = dgrMeisai.Items(intRow).付替コード
                Case "明細ユーザー集計区分"
                    strText = dgrMeisai.Items(intRow).明細ユーザー集計区分
                Case "備考"
                    strText = dgrMeisai.Items(intRow).備考
                Case "端数処理"
                    strText = dgrMeisai.Items(intRow).端数処理
                Case "単価補正値"
                    str数値Format = "#,##0.0000"
                    strText = dgrMeisai.Items(intRow).単価補正値
                Case "採用単価名"
                    strText = dgrMeisai.Items(intRow).採用単価名
                Case "行"
                    str位置 = "Center"
                    ' The row marker is the "spKubun" parameter read from M900; any value
                    ' containing "Xr" is shown blank.
                    strText = skData.PrmGet(dgrMeisai.Items(intRow).M900, "spKubun")
                    If strText.Contains("Xr") = True Then
                        strText = ""
                    End If
                Case "資料"
                    strText = dgrMeisai.Items(intRow).資料
                Case "資料名"
                    strText = dgrMeisai.Items(intRow).資料名

            End Select

            Return True

        Catch ex As Exception
            ' The failure is written to both the event log and the file log and shown to the user,
            ' and False reports it to the caller.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show(ex.Message)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Returns the first top-level item whose header equals SearchMenuItemName. It returns Nothing
    ''' when the menu is Nothing, empty or has no match, and submenus are not searched. The loop
    ''' variable is typed MenuItem, so a top-level entry of another type throws a cast exception.
    ''' That exception is logged at Error level, and Nothing is returned, because a match exits the
    ''' loop before any later entry is reached.
    ''' </summary>
    Private Function GetFontMenuItemFromContextMenu(ByVal TaisyoContextMenu As System.Windows.Controls.ContextMenu,
                                                    ByVal SearchMenuItemName As String) As System.Windows.Controls.MenuItem

        Dim findMenuItem As System.Windows.Controls.MenuItem = Nothing
        Try


            If TaisyoContextMenu Is Nothing OrElse TaisyoContextMenu.Items Is Nothing OrElse TaisyoContextMenu.Items.Count = 0 Then Return findMenuItem
            For Each menuitem As System.Windows.Controls.MenuItem In TaisyoContextMenu.Items
                If menuitem.Header IsNot Nothing AndAlso menuitem.Header = SearchMenuItemName Then
                    findMenuItem = menuitem
                    Exit For
                End If
            Next
        Catch ex As Exception
            If myFilelog IsNot Nothing Then myFilelog.Append(ex.Message, EventLogEntryType.Error, 0)

        End Try
        Return findMenuItem
    End Function

    ''' <summary>
    ''' Runs on the preview of the right-button release, so the check marks are set before the title
    ''' grid's menu is displayed. It only proceeds when that menu has more than one item.
    ''' </summary>
    Private Sub dgrHyodai_PreviewMouseRightButtonUp(sender As Object, e As MouseButtonEventArgs)

        If Not IsNothing(dgrHyodai.ContextMenu) Then

            Dim cls As New H2_ViewModelClass

            Dim cDic As New SkClasses.Common.Dictionary

#Disable Warning BC42016 ' 暗黙的な型変換 'Object' から 'String' には No 許可されていません。 Strict Option が true です。
            If Not IsNothing(dgrHyodai.ContextMenu) AndAlso
           dgrHyodai.ContextMenu.Items.Count > 1 Then

                Dim menuitem文字列Format As System.Windows.Controls.MenuItem = GetFontMenuItemFromContextMenu(dgrHyodai.ContextMenu, "フォントサイズ")

                If Not menuitem文字列Format Is Nothing Then
                    For Each item As Object In menuitem文字列Format.Items   'スタイル---

                        ' Example: if the stored setting is 12 and the submenu headers are "10",
                        ' "12" and "14", only "12" is checked. Both sides go through ToString, so
                        ' the match is exact text. When the key is missing, every entry is
                        ' unchecked.
                        If _dic設定.ContainsKey("単価表_表題_フォントサイズ") AndAlso
                           _dic設定("単価表_表題_フォントサイズ").ToString = item.Header.ToString Then
                            item.IsChecked = True
                        Else
                            item.IsChecked = False
                        End If
                    Next
                End If

#Enable Warning BC42016 ' 暗黙的な型変換 'Object' から 'String' には No 許可されていません。 Strict Option が true です。
            End If

        End If

    End Sub

    ''' <summary>
    ''' Handles the detail grid; unlike the other handlers, it requires _ContextMenu1 rather than an
    ''' existing grid menu.
    ''' </summary>
    Private Sub dgrMeisai_PreviewMouseRightButtonUp(sender As Object, e As MouseButtonEventArgs)

        If Not IsNothing(_ContextMenu1) Then

            Dim cCell = dgrMeisai.CurrentCell
            ' The shared _ContextMenu1 is attached on every right-click. Its width, font-size,
            ' copy and detail sections are set Visible here each time instead of relying on the
            ' menu's earlier state.
            dgrMeisai.ContextMenu = _ContextMenu1

            ContextMenu_HyojihabaSetteiVisibiltyChange(_ContextMenu1, Visibility.Visible)
            ContextMenu_FontSizeSetteiVisibiltyChange(_ContextMenu1, Visibility.Visible)
            ContextMenu_CopySetteiVisibiltyChange(_ContextMenu1, Visibility.Visible)
            ContextMenu_SyosaiVisibiltyChange(_ContextMenu1, Visibility.Visible)


            ' This must follow the assignment above so the tag lands on _ContextMenu1; the string
            ' marks the menu as opened from dgrMeisai.
            CType(sender, System.Windows.Controls.DataGrid).ContextMenu.Tag = "dgrMeisai"

            Dim cls As New H2_ViewModelClass

            Dim cDic As New SkClasses.Common.Dictionary

#Disable Warning BC42016 ' 暗黙的な型変換 'Object' から 'String' には No 許可されていません。 Strict Option が true です。
            ' The font-size lookup is attempted only when the menu has more than two items; its
            ' check marks follow 単価表_明細_フォントサイズ.
            If Not IsNothing(dgrMeisai.ContextMenu) AndAlso
           dgrMeisai.ContextMenu.Items.Count > 2 Then

                Dim menuitem文字列Format As System.Windows.Controls.MenuItem = GetFontMenuItemFromContextMenu(dgrMeisai.ContextMenu, "フォントサイズ")

                If Not menuitem文字列Format Is Nothing Then
                    For Each item As Object In menuitem文字列Format.Items   'スタイル---

                        If _dic設定.ContainsKey("単価表_明細_フォントサイズ") AndAlso
                           _dic設定("単価表_明細_フォントサイズ").ToString = item.Header.ToString Then
                            item.IsChecked = True
                        Else
                            item.IsChecked = False
                        End If
                    Next
                End If

#Enable Warning BC42016 ' 暗黙的な型変換 'Object' から 'String' には No 許可されていません。 Strict Option が true です。
            End If

        End If


    End Sub
    ''' <summary>
    ''' Same font-size sync for dgr登録単価 using 単価表_登録単価_フォントサイズ; any non-empty menu qualifies.
    ''' </summary>
    Private Sub dgr登録単価_PreviewMouseRightButtonUp(sender As Object, e As MouseButtonEventArgs)

        If Not IsNothing(dgr登録単価.ContextMenu) Then

            Dim cls As New H2_ViewModelClass

            Dim cDic As New SkClasses.Common.Dictionary

#Disable Warning BC42016 ' 暗黙的な型変換 'Object' から 'String' には No 許可されていません。 Strict Option が true です。
            If Not IsNothing(dgr登録単価.ContextMenu) AndAlso
           dgr登録単価.ContextMenu.Items.Count > 0 Then

                Dim menuitem文字列Format As System.Windows.Controls.MenuItem = GetFontMenuItemFromContextMenu(dgr登録単価.ContextMenu, "フォントサイズ")

                If Not menuitem文字列Format Is Nothing Then
                    For Each item As Object In menuitem文字列Format.Items   'スタイル---

                        If _dic設定.ContainsKey("単価表_登録単価_フォントサイズ") AndAlso
                           _dic設定("単価表_登録単価_フォントサイズ").ToString = item.Header.ToString Then
                            item.IsChecked = True
                        Else
                            item.IsChecked = False
                        End If
                    Next
                End If

#Enable Warning BC42016 ' 暗黙的な型変換 'Object' から 'String' には No 許可されていません。 Strict Option が true です。
            End If

        End If

    End Sub

    ''' <summary>
    ''' Same sync for TextBox_pdf条件 with key 発注者条件_フォントサイズ, without an item-count check. An empty
    ''' menu still yields Nothing from GetFontMenuItemFromContextMenu.
    ''' </summary>
    Private Sub TextBox_pdf条件_PreviewMouseRightButtonUp(sender As Object, e As MouseButtonEventArgs)


        If Not IsNothing(TextBox_pdf条件.ContextMenu) Then

            Dim cls As New H2_ViewModelClass

            Dim cDic As New SkClasses.Common.Dictionary


            Dim menuitem文字列Format As System.Windows.Controls.MenuItem = GetFontMenuItemFromContextMenu(TextBox_pdf条件.ContextMenu, "フォントサイズ")

            If Not menuitem文字列Format Is Nothing Then
                For Each item As Object In menuitem文字列Format.Items   'スタイル---

                    If _dic設定.ContainsKey("発注者条件_フォントサイズ") AndAlso
                       _dic設定("発注者条件_フォントサイズ").ToString = item.Header.ToString Then
                        item.IsChecked = True
                    Else
                        item.IsChecked = False
                    End If
                Next
            End If

        End If


    End Sub

End Class
