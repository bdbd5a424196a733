' Builds the right-click context menu shared by the two data grids in this window and copies
' selected grid cells to the clipboard as tab-separated text with a header line. Menuitem_Add
' fills a menu from a dictionary of parameter strings and wires each clickable item to
' MenuItem_Click. The grid handlers attach the shared _ContextMenu1 to the grid, store the grid
' name in the menu's Tag and show or collapse the menu's sections. MenuItem_Click reads that Tag
' to choose a per-grid copy routine, which fills a header dictionary and a body string through
' ByRef arguments before the text goes to the clipboard. Changing the selection in dgrMeisai also
' rebuilds the detail line in TextBlock_明細詳細 from the current row's M900 value.
Imports H2.Tankahyo.H2_JyokeSentaku_ViewModel
Imports H2Classes.Model.H2_JyokeSentaku_Model
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.CellTypes
Imports GrapeCity.Windows.SpreadGrid.Input
Imports H2.Kiniri.H2_Kiniri_ViewModel
Imports H2.Kiniri.KinsetsuMeisai
Imports H2.H2_Kiniri_ViewModel
Imports System.Windows.Input
Imports System.Text.RegularExpressions.Regex
Imports H2.Kihon
Imports H2.Sekisan

Partial Public Class H2_JyokeSentaku
    Inherits Window

#Region "コンテクストメニュー関連"
    ''' <summary>
    ''' メニューアイテムの追加処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Menuitem_Add(ContextMenu1 As Object, dicMenuList As Dictionary(Of String, String))

        ' Each entry's Value is a parameter string read through skData.PrmGet; the entry with key
        ' "0" sets the menu's own Name and Header instead of adding an item.
        For Each kvp As KeyValuePair(Of String, String) In dicMenuList

            ' ContextMenu1 is typed Object, so Name, Header and Items are resolved at run time by
            ' late binding.
            If kvp.Key = "0" Then
                ContextMenu1.Name = skData.PrmGet(kvp.Value, "name")
                ContextMenu1.Header = skData.PrmGet(kvp.Value, "heder")
            Else
                Dim menuItem1 As New MenuItem
                ' A separator is created on every pass but added only when the entry requests one;
                ' a separator entry produces no clickable item.
                Dim menuSeparator As New Separator
                '区切り指定があればセパレーターを追加
                If skData.PrmGet(kvp.Value, "Separator") = "true" Then
                    ContextMenu1.Items.Add(menuSeparator)
                Else
                    menuItem1.Name = skData.PrmGet(kvp.Value, "name")
                    menuItem1.Header = skData.PrmGet(kvp.Value, "heder")
                    ' Removing before adding leaves exactly one Click subscription on the item;
                    ' RemoveHandler on a handler that is not attached does nothing.
                    RemoveHandler menuItem1.Click, AddressOf MenuItem_Click
                    AddHandler menuItem1.Click, AddressOf MenuItem_Click
                    ContextMenu1.Items.Add(menuItem1)
                End If
            End If
        Next kvp
    End Sub

    ''' <summary>
    ''' コンテクストメニュークリック時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)

        'メニュー名
        Dim strMenu As String = Nothing
        ' Dispatch uses the item's Name compared in lower case, so only an item named "copy" (in
        ' any letter case) does any work.
        Dim strMenu_name As String = CType(sender, MenuItem).Name
        Dim strMenu_header As String
        strMenu_header = CType(sender, MenuItem).Header
        strMenu = LCase(strMenu_name)
        '履歴入力用パラメータ名
        Dim strGridName As String = Nothing

        ' dic collects the copied column headers as keys in order of first appearance; the copy
        ' routines fill it and strGridName through ByRef.
        Dim dic As New Dictionary(Of String, String)

        If strMenu = "copy" Then
            ' sender.parent is the ContextMenu holding the item; its Tag was set by a grid
            ' handler, so an unrecognised Tag runs no copy routine and ends in the message below.
            Select Case LCase(sender.parent.tag)
                Case LCase("dgrKeisanHensu")
                    poupMenu_dgrKeisanHensu(strMenu, strGridName, dic)
                Case LCase("dgrMeisai")
                    poupMenu_dgrMeisai(strMenu, strGridName, dic)
            End Select

            '列名作成（dicのKeyは必ず順になっている。日本語のメニュー項目は正しい順序にならないため、dicのKeyを使用）
            Dim clip As String = ""
            ' Example: selecting cells under 変数 and 値 gives the header line "変数<Tab>値".
            For Each kvp As KeyValuePair(Of String, String) In dic
                If clip = "" Then
                    clip = kvp.Key
                Else
                    clip &= vbTab & kvp.Key
                End If
            Next kvp
            ' strGridName stays Nothing when nothing is selected or every selected cell is hidden
            ' or zero-width, so that case shows a message instead of writing to the clipboard.
            If strGridName IsNot Nothing Then
                '列名と内容を結合
                strGridName = clip & vbNewLine & strGridName
                Clipboard.SetText(strGridName)
                Clipboard.SetText(strGridName)
            Else
                MessageBox.Show("コピー対象のセルが選択されていません。")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds the copy text for dgrKeisanHensu, reading each value from _lstTankahyoHensu rather
    ''' than from the grid's display, and records each column header in dic once.
    ''' </summary>
    Private Sub poupMenu_dgrKeisanHensu(strMenu As String, ByRef strCpoyTxt As String, ByRef dic As Dictionary(Of String, String))
        If strMenu = "copy" Then

            Dim strVal As String = Nothing
            ' The clipboard is cleared before the selection check, so an empty selection still
            ' leaves it empty.
            Clipboard.Clear()

            If dgrKeisanHensu.SelectedCells.Count = 0 Then Exit Sub

            ' intY holds the row index of the previously copied cell; -1 means nothing has been
            ' written yet.
            Dim intY As Integer = -1
            For Each cell As DataGridCellInfo In dgrKeisanHensu.SelectedCells

                ' Hidden and zero-width columns are skipped before their header is recorded, so
                ' they appear in neither the header line nor the body.
                If cell.Column.Visibility <> Visibility.Visible Then Continue For

                Dim intX As Long = cell.Column.DisplayIndex
                Dim strFildName As String = cell.Column.Header
                ' 行 is 1-based, so subtracting 1 indexes the list; a row whose 行 is 3 reads
                ' _lstTankahyoHensu(2). This relies on 行 matching the list position.
                Dim intR As Long = cell.Item.行 - 1 '見出し行

                If cell.Column.Width.DisplayValue = 0 Then Continue For
                If dic.ContainsKey(strFildName) = False Then
                    dic.Add(strFildName, "")
                End If

                Select Case strFildName
                    Case "行"
                        strVal = _lstTankahyoHensu(intR).行

                    Case "変数"
                        strVal = _lstTankahyoHensu(intR).変数

                    Case "値"
                        strVal = _lstTankahyoHensu(intR).値

                    Case "備考"
                        strVal = _lstTankahyoHensu(intR).備考

                    ' For an unexpected header a message is shown and strVal stays Nothing, so an
                    ' empty field is still appended for that cell.
                    Case Else
                        MessageBox.Show("フィールド名が不正です　⇒" & strFildName)
                End Select

                ' Cells are joined in SelectedCells order: a cell on the same row as the previous
                ' one adds a tab, any other a new line. Example: (row 2 変数 "a"), (row 2 値 "b"),
                ' (row 3 変数 "c") give "a<Tab>b<NewLine>c".
                If intY = -1 Then
                    strCpoyTxt = strVal
                Else
                    If intR = intY Then
                        strCpoyTxt &= vbTab & strVal
                    Else
                        strCpoyTxt &= vbNewLine & strVal
                    End If
                End If
                intY = intR
                ' Reset so one cell's value cannot carry into the next.
                strVal = Nothing
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same procedure as poupMenu_dgrKeisanHensu but over dgrMeisai and _lstTankahyoMeisai, where
    ''' some headers map to differently named properties.
    ''' </summary>
    Private Sub poupMenu_dgrMeisai(strMenu As String, ByRef strCpoyTxt As String, ByRef dic As Dictionary(Of String, String))

        If strMenu = "copy" Then

            Dim strVal As String = Nothing
            Clipboard.Clear()

            If dgrMeisai.SelectedCells.Count = 0 Then Exit Sub

            Dim intY As Integer = -1
            For Each cell As DataGridCellInfo In dgrMeisai.SelectedCells

                If cell.Column.Visibility <> Visibility.Visible Then Continue For

                Dim intX As Long = cell.Column.DisplayIndex
                Dim strFildName As String = cell.Column.Header
                Dim intR As Long = cell.Item.行 - 1 '見出し行

                If cell.Column.Width.DisplayValue = 0 Then Continue For
                If dic.ContainsKey(strFildName) = False Then
                    dic.Add(strFildName, "")
                End If
                Select Case strFildName
                    Case "行"
                        strVal = _lstTankahyoMeisai(intR).行
                    Case "タイプ"
                        strVal = _lstTankahyoMeisai(intR).タイプ
                    Case "ユーザー"
                        strVal = _lstTankahyoMeisai(intR).ユーザー
                    Case "区分"
                        strVal = _lstTankahyoMeisai(intR).区分
                    Case "コード"
                        strVal = _lstTankahyoMeisai(intR).コード
                    Case "付替コード"
                        strVal = _lstTankahyoMeisai(intR).付替コード
                    Case "名称_規格"
                        ' Line breaks inside 名称_規格 become "  -  " via skData.skReplace so the
                        ' value does not split the copied row across lines.
                        strVal = skData.skReplace(_lstTankahyoMeisai(intR).名称_規格, vbNewLine, "  -  ")
                    Case "名称"
                        strVal = _lstTankahyoMeisai(intR).名称
                    Case "規格"
                        strVal = _lstTankahyoMeisai(intR).規格
                    Case "参考数量"
                        ' Header 参考数量 reads 数量; likewise 基準地区単価 reads 基準単価 and 積算地区単価 reads 比較単価.
                        strVal = _lstTankahyoMeisai(intR).数量
                    Case "単位"
                        strVal = _lstTankahyoMeisai(intR).単位
                    Case "単価"
                        strVal = _lstTankahyoMeisai(intR).単価
                    Case "金額"
                        strVal = _lstTankahyoMeisai(intR).金額
                    Case "基準地区単価"
                        strVal = _lstTankahyoMeisai(intR).基準単価
                    Case "積算地区単価"
                        strVal = _lstTankahyoMeisai(intR).比較単価
                    Case "基準構成比"
                        ' 基準構成比 is nullable; with no value the field is copied as an empty string.
                        If _lstTankahyoMeisai(intR).基準構成比.HasValue = True Then
                            strVal = _lstTankahyoMeisai(intR).基準構成比.Value
                        Else
                            strVal = ""
                        End If
                    Case "構成比"
                        strVal = _lstTankahyoMeisai(intR).構成比
                    Case "備考"
                        strVal = _lstTankahyoMeisai(intR).備考
                    Case "資料名"
                        strVal = _lstTankahyoMeisai(intR).資料名
                    Case "採用単価名"
                        strVal = _lstTankahyoMeisai(intR).採用単価名
                    ' These headers are accepted with no value, so their cells add an empty field
                    ' without the invalid-field message.
                    Case "小型", "夜間", "冬季", "山岳", "損耗", "処分費他", "賃料", "損率", "鉄筋工", "長期", "詳細な設定"
                    Case Else
                        MessageBox.Show("フィールド名が不正です　⇒" & strFildName)
                End Select

                If intY = -1 Then
                    strCpoyTxt = strVal
                Else
                    If intR = intY Then
                        strCpoyTxt &= vbTab & strVal
                    Else
                        strCpoyTxt &= vbNewLine & strVal
                    End If
                End If
                intY = intR
                strVal = Nothing
            Next
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Attaches the shared menu with the display-width section visible and the others collapsed;
    ''' the Tag "dgrKeisanHensu" routes a copy from here to poupMenu_dgrKeisanHensu.
    ''' </summary>
    Private Sub dgrKeisanMeisai_PreviewMouseRightButtonUp(sender As Object, e As MouseButtonEventArgs)
        CType(sender, DataGrid).ContextMenu = _ContextMenu1
        CType(sender, DataGrid).ContextMenu.Tag = "dgrKeisanHensu"
        ContextMenu_HyojihabaSetteiVisibiltyChange(_ContextMenu1, Visibility.Visible)
        ContextMenu_FontSizeSetteiVisibiltyChange(_ContextMenu1, Visibility.Collapsed)
        ContextMenu_CopySetteiVisibiltyChange(_ContextMenu1, Visibility.Collapsed)
        ContextMenu_SyosaiVisibiltyChange(_ContextMenu1, Visibility.Collapsed)
    End Sub

    ''' <summary>
    ''' For the variable grid only the copy section is shown.
    ''' </summary>
    Private Sub dgrKeisanHensu_PreviewMouseRightButtonUp(sender As Object, e As MouseButtonEventArgs)
        CType(sender, DataGrid).ContextMenu = _ContextMenu1
        CType(sender, DataGrid).ContextMenu.Tag = "dgrKeisanHensu"
        ContextMenu_HyojihabaSetteiVisibiltyChange(_ContextMenu1, Visibility.Collapsed)
        ContextMenu_FontSizeSetteiVisibiltyChange(_ContextMenu1, Visibility.Collapsed)
        ContextMenu_CopySetteiVisibiltyChange(_ContextMenu1, Visibility.Visible)
        ContextMenu_SyosaiVisibiltyChange(_ContextMenu1, Visibility.Collapsed)
    End Sub

    ''' <summary>
    ''' dgrMeisai gets its menu on selection change rather than on right-click, with all four
    ''' sections visible, and then refreshes the detail text.
    ''' </summary>
    Private Sub dgrMeisai_SelectedCellsChanged(sender As Object, e As SelectedCellsChangedEventArgs)
        CType(sender, DataGrid).ContextMenu = _ContextMenu1
        CType(sender, DataGrid).ContextMenu.Tag = "dgrMeisai"
        ContextMenu_HyojihabaSetteiVisibiltyChange(_ContextMenu1, Visibility.Visible)
        ContextMenu_FontSizeSetteiVisibiltyChange(_ContextMenu1, Visibility.Visible)
        ContextMenu_CopySetteiVisibiltyChange(_ContextMenu1, Visibility.Visible)
        ContextMenu_SyosaiVisibiltyChange(_ContextMenu1, Visibility.Visible)
        ' Guards against an empty grid or no current item before reading 行 and M900.
        If CType(sender, DataGrid).Items.Count > 0 AndAlso CType(sender, DataGrid).CurrentCell.Item IsNot Nothing Then
            ' _intMeisaiGyo is the 0-based index derived from the current row's 行 value.
            _intMeisaiGyo = CType(sender, DataGrid).CurrentCell.Item.行 - 1
            Dim intR As Integer = -1
            ' intR is the current item's position within the grid's Items, found by matching 行; if
            ' no item matches, the detail text is left unchanged.
            For i = 0 To dgrMeisai.Items.Count - 1
                If dgrMeisai.Items(i).行 = dgrMeisai.CurrentItem.行 Then
                    intR = i
                    Exit For
                End If
            Next
            If intR <> -1 Then
                TextBlock_明細詳細.Text = 明細プロパティー表示(intR, CType(sender, DataGrid).CurrentCell.Item.M900)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns a one-line summary of the row's detailed settings from the M900 parameter string, or
    ''' an empty string when no setting is present.
    ''' </summary>
    Private Function 明細プロパティー表示(intMeisaiGyo As Integer, strM900 As String) As String
        Try
            Dim strTemp As String = ""
            ' Each present setting is appended, separated from earlier text by a full-width space.
            If String.IsNullOrWhiteSpace(skData.PrmGet(strM900, "管理費区分")) = False Then
                strTemp &= "管理費区分=" & skData.PrmGet(strM900, "管理費区分")
            End If
            If String.IsNullOrWhiteSpace(skData.PrmGet(strM900, "明細ユーザー集計区分")) = False Then
                If String.IsNullOrWhiteSpace(strTemp) = False Then
                    strTemp &= "　"
                End If
                strTemp &= skData.PrmGet(strM900, "明細ユーザー集計区分")
            End If

            Dim shokan As String = skData.PrmGet(strM900, "共通仮設費率対象")
            Dim genba As String = skData.PrmGet(strM900, "現場管理費率対象")
            Dim ippan As String = skData.PrmGet(strM900, "一般管理費率対象")

            If shokan = "対象にしない" OrElse genba = "対象にしない" OrElse ippan = "対象にしない" Then
                If String.IsNullOrWhiteSpace(strTemp) = False Then
                    strTemp &= "　"
                End If
                If String.IsNullOrWhiteSpace(skData.PrmGet(strM900, "共通仮設費率対象")) = False AndAlso skData.PrmGet(strM900, "共通仮設費率対象") = "対象にしない" Then
                    strTemp &= "共通仮設費率対象=対象にしない"
                Else
                    strTemp &= "共通仮設費率対象=対象にする"
                End If
                If String.IsNullOrWhiteSpace(skData.PrmGet(strM900, "現場管理費率対象")) = False AndAlso skData.PrmGet(strM900, "現場管理費率対象") = "対象にしない" Then
                    strTemp &= "　現場管理費率対象=対象にしない"
                Else
                    strTemp &= "　現場管理費率対象=対象にする"
                End If
                If String.IsNullOrWhiteSpace(skData.PrmGet(strM900, "一般管理費率対象")) = False AndAlso skData.PrmGet(strM900, "一般管理費率対象") = "対象にしない" Then
                    strTemp &= "　一般管理費率対象=対象にしない"
                Else
                    strTemp &= "　一般管理費率対象=対象にする"
                End If
            End If

            If String.IsNullOrWhiteSpace(strTemp) = False Then
                ' The index is shown 1-based; intMeisaiGyo 4 produces the prefix "5行目詳細な設定⇒".
                strTemp = (intMeisaiGyo + 1).ToString & "行目詳細な設定⇒" & strTemp
            End If
            Return strTemp
        Catch ex As Exception
            ' Any exception is written to the event log and the file log as a warning, and an
            ' empty string is returned so the detail text is blank.
            App_Properties.myEventlog.WriteEntry(ex.ToString, EventLogEntryType.Warning, EventLogNo.SySal, Nothing, Nothing, Nothing)
            App_Properties.myFileLog.Append(ex.ToString, EventLogEntryType.Warning, EventLogNo.SySal)
            Return ""
        End Try
    End Function
End Class
