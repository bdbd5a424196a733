' Supports a window that compares two design documents side by side, each with its own grid, tree,
' record lists and error dictionary under the suffixes 00 and 01. 相違明細検索 uses CheckBox_発注図書_2 to
' choose which side is current. It then finds where the current grid's record sits in that side's
' error dictionary and steps forward or back to the next entry whose Jump value is "2". After that
' it selects the matching tree node, passes both sides to Treeview_SelectedItemChanged_Sub, and
' reports each grid's hierarchy count number. In save mode it instead writes that side's differing
' expense rows and flagged entries to a timestamped text file. The remaining handlers toggle
' ribbon options and keep the two 発注図書 checkboxes from being checked together.
Imports System.Windows
Imports System.IO

Imports System.Windows.Threading


Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.DrawingSpace

Imports Microsoft.Windows.Controls.Ribbon
Imports Microsoft.Win32


Imports GrapeCity.Windows.SpreadGrid

Imports H2Classes.Model

Imports SkClasses
Imports SkClasses.Common.SkStringMath
Imports SkClasses.Common.SkDataGrid
Imports SkClasses.WPF.Windows
Imports SkClasses.WPF
Imports SkClasses.WPF.Windows.SpreadGrid

Imports System.Windows.Shell

Imports skClasses.WPF.Gakusyu
Imports SkClasses.Common.SkFile

Imports SkClasses.Common.SkLog

Imports System.Windows.Markup



Partial Public Class H2_insatu_Hikaku
    Inherits System.Windows.Window

    ''' <summary>
    ''' The text "結果保存" in strMode saves the result file; any other mode navigates, forward when it
    ''' contains "次" and backward otherwise. intID00 and intID01 receive each grid's 設計書階層カウントNo, or
    ''' -1 when its first row has no numeric record ID. Running off either end still returns True
    ''' after a message; only an exception returns False.
    ''' </summary>
    Public Function 相違明細検索(ByVal strMode As String,
                            ByRef intID00 As Integer, ByRef intID01 As Integer) As Boolean
        Try
            If gTreeView_Name.Contains("_対象") = True Then
                gTreeView_Name = Replace(gTreeView_Name, "_対象", "")
            End If

            Dim vmTreeView_Model_カレント As TreeView_Model
            Dim myString As New SkStringData
            Dim Recno_カレント As Integer = 0

            Dim myGcSpreadGrid_カレント As New GrapeCity.Windows.SpreadGrid.GcSpreadGrid
            Dim myGcSpreadGrid_対象 As New GrapeCity.Windows.SpreadGrid.GcSpreadGrid
            Dim lstZenhyoList_カレント As New List(Of ZenhyoList)
            Dim Recno_対象 As Integer = 0
            Dim lstZenhyoList_対象 As New List(Of ZenhyoList)
            Dim myTreeView_カレント As New System.Windows.Controls.TreeView
            Dim myTreeView_対象 As New System.Windows.Controls.TreeView
            Dim lstU000_U040_Kijyun_カレント As New List(Of H2Classes.Model.Row_U000_U040)
            Dim lstU000_U040_Kijyun_対象 As New List(Of H2Classes.Model.Row_U000_U040)
            Dim dicID_RecNo_カレント As New Dictionary(Of Integer, Integer)
            Dim dicID_RecNo_対象 As New Dictionary(Of Integer, Integer)
            Dim lstTreeView_Model_カレント As New List(Of TreeView_Model)
            Dim lstTreeView_Model_対象 As New List(Of TreeView_Model)
            Dim dicTreeview_Err_カレント As New Dictionary(Of Integer, String)
            Dim dicTreeview_Err_対象 As New Dictionary(Of Integer, String)
            Dim i As Integer
            Dim NextDataRecNo As Integer

            Dim NextTreeNode As String
            Dim NextDataListNo As Integer
            Dim ListNo As Integer

            ' Every local is bound to the 01 set when CheckBox_発注図書_2 is checked and to the 00 set
            ' otherwise, including when neither checkbox is checked. Lists and dictionaries are
            ' reference types, so work done through these locals acts on the form's own
            ' collections.
            If CheckBox_発注図書_2.IsChecked = True Then
                'カレントTreeView === TreeView===> 表示中
                myGcSpreadGrid_カレント = GcSS_01
                myGcSpreadGrid_対象 = GcSS_00

                lstZenhyoList_カレント = glstZenhyoList_01
                lstZenhyoList_対象 = glstZenhyoList_00

                myTreeView_カレント = TreeView01
                myTreeView_対象 = TreeView00

                lstU000_U040_Kijyun_カレント = glstU000_U040_Kijyun_01
                lstU000_U040_Kijyun_対象 = glstU000_U040_Kijyun_00

                dicID_RecNo_カレント = gdicID_RecNo_01
                dicID_RecNo_対象 = gdicID_RecNo_00

                gTreeView_Name = "Treeview01"
                vmTreeView_Model_カレント = TreeView01.Items.CurrentItem

                lstTreeView_Model_カレント = glstTreeView_Model_01
                lstTreeView_Model_対象 = glstTreeView_Model_00

                dicTreeview_Err_カレント = _dicTreeview_Err_01
                dicTreeview_Err_対象 = _dicTreeview_Err_00
                ' The record ID cell holds comma-separated text, and only its first token is used.
                ' For example, "15,3" gives 15. A non-numeric token leaves Recno_カレント at 0, and
                ' the position search below then looks for RecNo 0.
                If IsNumeric(Split(myGcSpreadGrid_カレント(0, "レコードID").Value, ",")(0)) = True Then
                    Recno_カレント = Split(myGcSpreadGrid_カレント(0, "レコードID").Value, ",")(0)
                End If
            Else
                myGcSpreadGrid_カレント = GcSS_00
                myGcSpreadGrid_対象 = GcSS_01

                lstZenhyoList_カレント = glstZenhyoList_00
                lstZenhyoList_対象 = glstZenhyoList_01

                myTreeView_カレント = TreeView00
                myTreeView_対象 = TreeView01

                lstU000_U040_Kijyun_カレント = glstU000_U040_Kijyun_00
                lstU000_U040_Kijyun_対象 = glstU000_U040_Kijyun_01

                dicID_RecNo_カレント = gdicID_RecNo_00
                dicID_RecNo_対象 = gdicID_RecNo_01

                gTreeView_Name = "Treeview00"
                vmTreeView_Model_カレント = TreeView00.Items.CurrentItem

                lstTreeView_Model_カレント = glstTreeView_Model_00
                lstTreeView_Model_対象 = glstTreeView_Model_01

                dicTreeview_Err_カレント = _dicTreeview_Err_00
                dicTreeview_Err_対象 = _dicTreeview_Err_01
                If IsNumeric(Split(myGcSpreadGrid_カレント(0, "レコードID").Value, ",")(0)) = True Then
                    Recno_カレント = Split(myGcSpreadGrid_カレント(0, "レコードID").Value, ",")(0)
                End If
            End If
            ' Save mode returns the file writer's result before any navigation, so no tree
            ' selection or grid content changes.
            If strMode = "結果保存" Then
                strMode = "保存完了"
                Return 相違明細テキスト出力(dicTreeview_Err_カレント, lstTreeView_Model_カレント)
            End If

            Dim intNextRecNo As Integer = -1
            Dim intNextListNo As Integer = 0
            Dim strNextTreeNode As String = ""
            Dim intRecNo As Integer = -1
            Dim intListNo As Integer = 0

            Dim nowtime As String
            ' Works out the position of the current record within the error dictionary. The
            ' search treats the dictionary's enumeration order as the order of the items. If
            ' no entry matches, the position stays -1.
            For i = 0 To dicTreeview_Err_カレント.Count - 1
                If IsNumeric(myString.PrmGet(dicTreeview_Err_カレント.Values(i), "RecNo")) = True Then
                    If Recno_カレント = CInt(myString.PrmGet(dicTreeview_Err_カレント.Values(i), "RecNo")) Then
                        intRecNo = i
                        Exit For
                    End If
                End If
            Next


            ' The forward scan starts just after the current position. For example, with five
            ' entries and the current record at position 2, only positions 3 and 4 are checked. If
            ' the current record was not found (position -1), the scan starts from position 0.
            If strMode.Contains("次") = True Then
                For i = intRecNo + 1 To dicTreeview_Err_カレント.Count - 1
                    If myString.PrmGet(dicTreeview_Err_カレント.Values(i), "Jump").Trim = "2" Then
                        intNextRecNo = i
                        strNextTreeNode = myString.PrmGet(dicTreeview_Err_カレント.Values(intNextRecNo), "TreeNode")
                        Exit For
                    End If
                Next

                '検索中
                If intNextRecNo < 0 Then
                    ' With no flagged entry after the current one, the user is told the end was
                    ' reached and nothing is reselected.
                    MessageBox.Show("最後まで検索しました。")
                    Return True
                End If
                ' PrmGet returns text, so these assignments convert it to Integer implicitly. A
                ' non-numeric RecNo or ListNo raises an exception and ends in the Catch block,
                ' which returns False.
                intNextListNo = myString.PrmGet(dicTreeview_Err_カレント.Values(intNextRecNo), "RecNo")
                ListNo = myString.PrmGet(dicTreeview_Err_カレント.Values(intNextRecNo), "ListNo")

            Else
                '検索中
                For i = intRecNo - 1 To 0 Step -1
                    If myString.PrmGet(dicTreeview_Err_カレント.Values(i), "Jump").Trim = "2" Then
                        intNextRecNo = i
                        strNextTreeNode = myString.PrmGet(dicTreeview_Err_カレント.Values(intNextRecNo), "TreeNode")
                        Exit For
                    End If
                Next
                If intNextRecNo < 0 Then
                    MessageBox.Show("先頭まで検索しました。")
                    Return True
                End If
                intNextListNo = myString.PrmGet(dicTreeview_Err_カレント.Values(intNextRecNo), "RecNo")
                ListNo = myString.PrmGet(dicTreeview_Err_カレント.Values(intNextRecNo), "ListNo")
            End If


            Trace.WriteLine(Date.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & vbTab & ":① ")
            vmTreeView_Model_カレント = _H2_Insatu_ViewModel1.TreeViewItem_Serch_Hikaku(lstTreeView_Model_カレント, intNextListNo, strNextTreeNode)
            Trace.WriteLine(Date.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & vbTab & ":② ")

            strNextTreeNode = ""
            Dim 新規ID As Integer = -1
            ' Each side is handled from its own grid and error dictionary, whichever side is
            ' current. The node passed on is an empty string when grid 00 shows no numeric ID or
            ' no entry's RecNO equals it.
            If GcSS_00 IsNot Nothing AndAlso IsNumeric(Split(GcSS_00(0, "レコードID").Value, ",")(0)) = True Then
                新規ID = Split(GcSS_00(0, "レコードID").Value, ",")(0)
                ' The first matching entry decides which node stays open in tree 00.
                For Each kvp As KeyValuePair(Of Integer, String) In _dicTreeview_Err_00
                    If 新規ID = myString.PrmGet(kvp.Value, "RecNO") Then
                        strNextTreeNode = myString.PrmGet(kvp.Value, "TreeNode")
                        Exit For
                    End If
                Next
            End If
            Trace.WriteLine(Date.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & vbTab & ":②-1")
            _H2_Insatu_ViewModel1.Treeview_Expand_FalseAll(glstTreeView_Model_00, strNextTreeNode)

            strNextTreeNode = ""
            新規ID = -1
            Trace.WriteLine(Date.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & vbTab & ":②-2")
            If GcSS_01 IsNot Nothing AndAlso IsNumeric(Split(GcSS_01(0, "レコードID").Value, ",")(0)) = True Then
                新規ID = Split(GcSS_01(0, "レコードID").Value, ",")(0)
                ' This mirrors the tree 00 step, using grid 01's first-row record ID and
                ' _dicTreeview_Err_01.
                For Each kvp As KeyValuePair(Of Integer, String) In _dicTreeview_Err_01
                    If 新規ID = myString.PrmGet(kvp.Value, "RecNO") Then
                        strNextTreeNode = myString.PrmGet(kvp.Value, "TreeNode")
                        Exit For
                    End If
                Next
            End If
            Trace.WriteLine(Date.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & vbTab & ":②-3")
            _H2_Insatu_ViewModel1.Treeview_Expand_FalseAll(glstTreeView_Model_01, strNextTreeNode)

            Trace.WriteLine(Date.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & vbTab & ":③ ")

            ' Rows of GcSS_00 and GcSS_01 are read again only after this call, so the ID and
            ' selection steps below see whatever it leaves in the grids.
            Treeview_SelectedItemChanged_Sub(vmTreeView_Model_カレント, myGcSpreadGrid_カレント, myGcSpreadGrid_対象,
                                           lstZenhyoList_カレント, lstZenhyoList_対象, myTreeView_カレント, myTreeView_対象,
                                           lstU000_U040_Kijyun_カレント, lstU000_U040_Kijyun_対象, dicID_RecNo_カレント, dicID_RecNo_対象,
                                           dicTreeview_Err_カレント, dicTreeview_Err_対象)

            Trace.WriteLine(Date.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & vbTab & ":④ ")

            vmTreeView_Model_カレント.IsSelected = True

            ' The selected record number is stored in the field belonging to the current side,
            ' matching the side choice made at the top.
            If CheckBox_発注図書_2.IsChecked = True Then
                _intSelectedRecNo_01 = vmTreeView_Model_カレント.RecNo
            Else
                _intSelectedRecNo_00 = vmTreeView_Model_カレント.RecNo
            End If

            ' strNextTreeNode is cleared and passed to Treeview_Expand_UP. The same variable then
            ' feeds both opposite-side searches below, so any value the call leaves in it is used
            ' there.
            strNextTreeNode = ""
            _H2_Insatu_ViewModel1.Treeview_Expand_UP(lstTreeView_Model_カレント, vmTreeView_Model_カレント, strNextTreeNode)
            Trace.WriteLine(Date.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & vbTab & ":⑤ ")

            If GcSS_00(0, "レコードID").Value IsNot Nothing AndAlso IsNumeric(Split(GcSS_00(0, "レコードID").Value, ",")(0)) = True Then
                ' Only the non-current side is reselected here, because the current side's node
                ' was already selected above.
                If CheckBox_発注図書_2.IsChecked = True Then
                    Dim vmTreeView_Model_対象 As TreeView_Model
                    vmTreeView_Model_対象 = _H2_Insatu_ViewModel1.TreeViewItem_Serch_Hikaku(glstTreeView_Model_00, Split(GcSS_00(0, "レコードID").Value, ",")(0), strNextTreeNode)
                    If vmTreeView_Model_対象 IsNot Nothing Then
                        vmTreeView_Model_対象.IsSelected = True
                        _intSelectedRecNo_00 = vmTreeView_Model_対象.RecNo
                    End If
                End If
                ' The record ID is used directly as an index into glstU000_U040_Kijyun_00. For
                ' example, "7,2" reads element 7, and an ID outside the list raises an exception
                ' and returns False.
                intID00 = glstU000_U040_Kijyun_00(Split(GcSS_00(0, "レコードID").Value, ",")(0)).U000_L002_設計書階層カウントNo.Value
            Else
                intID00 = -1
            End If

            If GcSS_01(0, "レコードID").Value IsNot Nothing AndAlso IsNumeric(Split(GcSS_01(0, "レコードID").Value, ",")(0)) = True Then
                ' This mirrors the 00 block: tree 01 is reselected only when side 00 is current.
                If CheckBox_発注図書_2.IsChecked = False Then
                    Dim vmTreeView_Model_対象 As TreeView_Model
                    vmTreeView_Model_対象 = _H2_Insatu_ViewModel1.TreeViewItem_Serch_Hikaku(glstTreeView_Model_01, Split(GcSS_01(0, "レコードID").Value, ",")(0), strNextTreeNode)
                    If vmTreeView_Model_対象 IsNot Nothing Then
                        vmTreeView_Model_対象.IsSelected = True
                        _intSelectedRecNo_01 = vmTreeView_Model_対象.RecNo
                    End If
                End If
                intID01 = glstU000_U040_Kijyun_01(Split(GcSS_01(0, "レコードID").Value, ",")(0)).U000_L002_設計書階層カウントNo.Value
            Else
                intID01 = -1
            End If
            Trace.WriteLine(Date.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & vbTab & ":⑥ ")

            Return True
        Catch ex As Exception
            ' The message is written to both the event log and the file log before the method
            ' reports failure.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' The output is one header block, one line per differing expense row, and one tab-separated
    ''' line per error entry whose Jump value is "2". It returns True when everything is written and
    ''' False on any exception.
    ''' </summary>
    Private Function 相違明細テキスト出力(ByVal dicTreeview_Err_カレント As Dictionary(Of Integer, String),
                                 ByVal lstTreeView_Model_カレント As List(Of TreeView_Model))
        Try
            ' The output folder sits under the folder named by the OEM registry setting and is
            ' created on first use.
            Dim myFolder As String = System.IO.Path.Combine(New H2Classes.ViewModel.ViewModel_Path().getOEM_Registry_Name_Folder(Global_Variable.Program_Kubu), "設計書比較")
            If System.IO.Directory.Exists(myFolder) = False Then
                System.IO.Directory.CreateDirectory(myFolder)
            End If

            ' The timestamp has minute precision, so two saves in the same minute produce the same
            ' file name. The name is passed through ファイル名禁則文字処理 before use.
            Dim strFilename As String = TextBlock_工事名1.Text & "_" & Format(DateTime.Now, "yyyy_MM_dd_HH_mm") & ".Txt"

            Dim myString As New SkStringData
            Dim myFile As New SkFile

            Dim intRecNo As Integer = -1
            Dim strTreeNode As String = ""
            Dim intNowTime As Integer = -1

            strFilename = myString.ファイル名禁則文字処理(strFilename)
            Dim 今期数 As String = _lst基本_経費情報比較(1).str4
            ' Textfile_Output writes the start line, and every later line goes through
            ' Textfile_Append to the same path.
            myFile.Textfile_Output(myFolder & "\" & strFilename, "開始年月日" & ":" & DateTime.Now & vbNewLine)
            myFile.Textfile_Append(myFolder & "\" & strFilename, "比較設計書1" & ":" & TextBlock_工事名1.Text & vbNewLine)
            myFile.Textfile_Append(myFolder & "\" & strFilename, "比較設計書2" & ":" & TextBlock_工事名2.Text & vbNewLine)
            For Each obj_経費情報 In _lst基本_経費情報比較
                Dim Prm_str経費 As String = ""
                Dim strCheck As String = ""
                ' Only rows whose two values differ after trimming are written. For example, "100
                ' " and "100" count as equal and are skipped.
                If obj_経費情報.str2.Trim <> obj_経費情報.str3.Trim Then
                    strCheck = "×"
                    Prm_str経費 = strCheck & vbTab & "経費" & ":" &
                                    obj_経費情報.str1 & vbTab &
                                    obj_経費情報.str2 & vbTab &
                                    obj_経費情報.str3 & vbNewLine
                    myFile.Textfile_Append(myFolder & "\" & strFilename, Prm_str経費)

                End If
            Next

            ' Entries are visited in the dictionary's enumeration order, the same order the
            ' navigation search uses.
            For i = 0 To dicTreeview_Err_カレント.Count - 1
                '検索中
                If myString.PrmGet(dicTreeview_Err_カレント.Values(i), "Jump").Trim = "2" Then
                    intRecNo = i
                    strTreeNode = myString.PrmGet(dicTreeview_Err_カレント.Values(intRecNo), "TreeNode")
                    Dim vmTreeView_Model_Kari As TreeView_Model
                    ' intNowTime is never changed from -1, so every lookup passes -1 together with
                    ' the entry's TreeNode. If the lookup returns Nothing, the next line raises an
                    ' exception and the method returns False.
                    vmTreeView_Model_Kari = _H2_Insatu_ViewModel1.TreeViewItem_Serch_Hikaku(lstTreeView_Model_カレント, intNowTime, strTreeNode)
                    Dim Prm_Text As String = ""
                    Prm_Text = myString.PrmGet(vmTreeView_Model_Kari.Item, "比較")


                    ' The tree text is split at its first colon. For example, "A12:ボルト:M10" gives
                    ' the code "A12", and removing "A12:" leaves the name "ボルト:M10". Text with no
                    ' colon adds an empty column so the columns still line up.
                    Prm_Text = Prm_Text & vbTab & "比較コード" & ":" & Split(vmTreeView_Model_Kari.Text, ":")(0)

                    If Split(vmTreeView_Model_Kari.Text, ":").Count > 1 Then
                        Prm_Text = Prm_Text & vbTab & "名称規格" & ":" & myString.skReplace(vmTreeView_Model_Kari.Text, Split(vmTreeView_Model_Kari.Text, ":")(0) & ":", "")
                    Else
                        Prm_Text = Prm_Text & vbTab
                    End If


                    Dim Prm_A004 As String = ""
                    ' The user ID comes from the current side's record list, chosen by the same
                    ' checkbox, and stays empty when the item's RecNo is missing or negative.
                    If IsNumeric(myString.PrmGet(vmTreeView_Model_Kari.Item, "RecNo")) = True AndAlso
                        CInt(myString.PrmGet(vmTreeView_Model_Kari.Item, "RecNo")) > -1 Then
                        Dim lstKijyun_カレント As List(Of H2Classes.Model.Row_U000_U040) = If(CheckBox_発注図書_2.IsChecked = True, glstU000_U040_Kijyun_01, glstU000_U040_Kijyun_00)
                        Prm_A004 = lstKijyun_カレント(myString.PrmGet(vmTreeView_Model_Kari.Item, "RecNo")).U040_A004_ユーザーID
                    End If
                    ' A001 is read from the error entry itself, while the fields that follow come
                    ' from the tree item's parameter string.
                    Prm_Text = Prm_Text & vbTab & "A001" & ":" & myString.PrmGet(dicTreeview_Err_カレント.Values(intRecNo), "A001")
                    Prm_Text = Prm_Text & vbTab & "A004" & ":" & Prm_A004

                    Prm_Text = Prm_Text & vbTab & "名称" & ":" & myString.PrmGet(vmTreeView_Model_Kari.Item, "名称")
                    Prm_Text = Prm_Text & vbTab & "規格" & ":" & myString.PrmGet(vmTreeView_Model_Kari.Item, "規格")

                    Prm_Text = Prm_Text & vbTab & "単価" & ":" & myString.PrmGet(vmTreeView_Model_Kari.Item, "単価")
                    Prm_Text = Prm_Text & vbTab & "数量" & ":" & myString.PrmGet(vmTreeView_Model_Kari.Item, "数量")
                    Prm_Text = Prm_Text & vbTab & "金額" & ":" & myString.PrmGet(vmTreeView_Model_Kari.Item, "金額")

                    ' The condition field is added only when its value starts with "×", so lines
                    ' can differ in column count.
                    If myString.PrmGet(vmTreeView_Model_Kari.Item, "条件選択").StartsWith("×") Then
                        Prm_Text = Prm_Text & vbTab & "条件選択" & ":" & myString.PrmGet(vmTreeView_Model_Kari.Item, "条件選択")
                    End If
                    ' The full parameter string is appended last so every field of the item is
                    ' kept, including those not listed above.
                    Prm_Text = Prm_Text & vbTab & "詳細情報" & ":" & vmTreeView_Model_Kari.Item

                    Prm_Text = Prm_Text & vbNewLine

                    myFile.Textfile_Append(myFolder & "\" & strFilename, Prm_Text)
                End If
            Next

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The comparison checkbox is flipped in code before 基本情報_経費の比較_表示 runs, so this button acts as
    ''' a toggle.
    ''' </summary>
    Private Sub RibbonButton_経費情報閉じる_Click(sender As Object, e As RoutedEventArgs)
        If CheckBox_基本情報_経費の比較.IsChecked = True Then
            CheckBox_基本情報_経費の比較.IsChecked = False
        Else
            CheckBox_基本情報_経費の比較.IsChecked = True
        End If
        基本情報_経費の比較_表示()
    End Sub

    ''' <summary>
    ''' Each state shows one pair of controls and collapses the other: the selectable checkboxes
    ''' when document choice is on, the plain labels when it is off.
    ''' </summary>
    Private Sub RibbonCheckBox_発注図書指定_Click(sender As Object, e As RoutedEventArgs)
        If RibbonCheckBox_発注図書指定.IsChecked = True Then
            CheckBox_発注図書_1.Visibility = Visibility.Visible
            CheckBox_発注図書_2.Visibility = Visibility.Visible
            TextBlock_発注図書1.Visibility = Visibility.Collapsed
            TextBlock_発注図書2.Visibility = Visibility.Collapsed
        Else
            CheckBox_発注図書_1.Visibility = Visibility.Collapsed
            CheckBox_発注図書_2.Visibility = Visibility.Collapsed
            TextBlock_発注図書1.Visibility = Visibility.Visible
            TextBlock_発注図書2.Visibility = Visibility.Visible
        End If

    End Sub

    ''' <summary>
    ''' Checking either checkbox unchecks the other. Unchecking does nothing, so both can end up
    ''' unchecked, and 相違明細検索 then treats side 00 as current.
    ''' </summary>
    Private Sub CheckBox_発注図書_Checked(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim cb As System.Windows.Controls.CheckBox = TryCast(sender, System.Windows.Controls.CheckBox)
        If cb.Name = "CheckBox_発注図書_2" Then
            If cb.IsChecked = True Then
                CheckBox_発注図書_1.IsChecked = Not cb.IsChecked
                Exit Sub
            End If
        End If
        If cb.Name = "CheckBox_発注図書_1" Then
            If cb.IsChecked = True Then
                CheckBox_発注図書_2.IsChecked = Not cb.IsChecked
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saving runs through 相違明細検索 in save mode, and the button label changes only when the file was
    ''' written without an exception.
    ''' </summary>
    Private Sub RibbonButton_結果一覧_Click(sender As Object, e As RoutedEventArgs)
        Dim strMode As String = "結果保存"
        Dim intID00 As Integer = 0
        Dim intID01 As Integer = 0
        If 相違明細検索(strMode, intID00, intID01) = True Then
            RibbonButton_結果一覧.Label = "保存完了"
        End If
    End Sub

    ''' <summary>
    ''' The quantity and unit options follow the name/spec option's new state on every click.
    ''' </summary>
    Private Sub RibbonCheckBox_発注_名規_Click(sender As Object, e As RoutedEventArgs)
        RibbonCheckBox_発注_数量.IsChecked = RibbonCheckBox_発注_名規.IsChecked
        RibbonCheckBox_発注_単位.IsChecked = RibbonCheckBox_発注_名規.IsChecked
    End Sub
End Class
