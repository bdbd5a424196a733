Imports GrapeCity.Windows.SpreadGrid
Imports H2Classes.Model
Imports H2Classes.Model.DataSet_Sonota
Imports SkClasses.Common.SkStringMath

''' <summary>
''' Members of H2_Insatu_ViewModelCodeTukekae that the print window calls and no file held: the tree of the
''' table list, the code re-assignment definition grid (shown from and stored into the pattern's
''' コード付替定義 in the format Get_PropertySettei reads) and the pattern selection of the code tab.
''' </summary>
Partial Public Class H2_Insatu_ViewModelCodeTukekae

    ''' <summary>
    ''' The tree of the table list: one TreeView_Model a row (ID, ParentID, 行番号 as RecNo, 出力 as check, Text), the
    ''' rows whose parent is no row of the list as roots (built with their children by the TreeView_Model
    ''' constructor, which takes the saved expand and check states). tvModel gets the roots and the tree view shows
    ''' them.
    ''' </summary>
    Public Function MakeTreeviwQery(ByVal dicTreeExpand As Dictionary(Of Integer, Boolean), ByVal dicTreeCheck As Dictionary(Of Integer, Boolean),
                                    ByVal TreeView1 As System.Windows.Controls.TreeView, ByVal lstZenhyoList As List(Of ZenhyoList),
                                    ByRef tvModel As IEnumerable(Of TreeView_Model)) As Boolean
        Try
            If dicTreeExpand IsNot Nothing Then H2_Insatu._dicTreeExpand = dicTreeExpand
            If dicTreeCheck IsNot Nothing Then H2_Insatu._dicTreeCheck = dicTreeCheck
            Dim lstData As New List(Of TreeView_Model)
            For Each rec As ZenhyoList In lstZenhyoList
                lstData.Add(New TreeView_Model(rec.ID, rec.ParentID, rec.Line, rec.Level, rec.Expand, rec.Text, rec.行番号, rec.出力,
                                               "明細種別=" & rec.明細種別 & ";設計番号=" & rec.設計番号, rec.IsSelected))
            Next
            Dim hsID As New HashSet(Of Integer)(lstData.Select(Function(a) a.ID))
            Dim lstRoot As New List(Of TreeView_Model)
            For Each root In lstData.Where(Function(a) Not hsID.Contains(a.ParentID) OrElse a.ParentID = a.ID).OrderBy(Function(a) a.Line)
                lstRoot.Add(New TreeView_Model(root.ID, root.ParentID, root.Line, 0, root.Expand, root.Text, root.RecNo, root.Check, root.Item, root.IsSelected,
                                               lstData.Where(Function(a) a.ID <> root.ID OrElse a.ParentID <> root.ParentID)))
            Next
            tvModel = lstRoot
            If TreeView1 IsNot Nothing Then TreeView1.ItemsSource = lstRoot
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The ten item rows of one block of the definition grid (rows intRowOffset.., columns intColOffset+1..+9):
    ''' item name, ✔, format, start and step for 直工, then ✔, format, start and step for 経費. The left block
    ''' (offset 0) shows slots 11 to 20, the right block (offset 10) slots 0 to 9, as Set_Property_gcSS_Sub reads them.
    ''' </summary>
    Private Sub GcSSCodeTukekaeTeigi_Disp_Sub(ByVal intRowOffset As Integer, ByVal intColOffset As Integer,
                                              ByVal strCheck() As String, ByVal strCheck_Keihi() As String,
                                              ByVal strFormat() As String, ByVal strFormat_Keihi() As String,
                                              ByVal strKomokumei() As String,
                                              ByVal intKaishiP() As Integer, ByVal intKaishiP_Keihi() As Integer,
                                              ByVal intStep() As Integer, ByVal intStep_Keihi() As Integer,
                                              ByVal lstT400 As List(Of T400Row), ByRef gcSS As GcSpreadGrid)
        Dim intSlot As Integer = If(intColOffset = 10, 0, 11)
        For i As Integer = 0 To 9
            Dim k As Integer = intSlot + i
            Dim r As Integer = intRowOffset + i
            If k > strKomokumei.Length - 1 Then Exit For
            gcSS.Cells(r, intColOffset + 1).Value = strKomokumei(k)
            If String.IsNullOrEmpty(strKomokumei(k)) Then Continue For
            gcSS.Cells(r, intColOffset + 2).CellType = New CheckBoxCellType
            gcSS.Cells(r, intColOffset + 2).Value = (LCase(Trim(If(strCheck(k), ""))) = "true")
            gcSS.Cells(r, intColOffset + 3).Value = strFormat(k)
            gcSS.Cells(r, intColOffset + 4).Value = intKaishiP(k)
            gcSS.Cells(r, intColOffset + 5).Value = intStep(k)
            gcSS.Cells(r, intColOffset + 6).CellType = New CheckBoxCellType
            gcSS.Cells(r, intColOffset + 6).Value = (LCase(Trim(If(strCheck_Keihi(k), ""))) = "true")
            gcSS.Cells(r, intColOffset + 7).Value = strFormat_Keihi(k)
            gcSS.Cells(r, intColOffset + 8).Value = intKaishiP_Keihi(k)
            gcSS.Cells(r, intColOffset + 9).Value = intStep_Keihi(k)
        Next
    End Sub

    ''' <summary>
    ''' The definition grid as a コード付替定義 text: the settings of rows 3 to 9 (column 4) and one entry a named item
    ''' "✔[:]format[:]start[:]step[:]✔経費[:]format経費[:]start経費[:]step経費", as Get_PropertySettei reads it.
    ''' </summary>
    Private Function GcSSCodeTukekaeTeigi_Get(ByVal gcSS As GcSpreadGrid) As String
        Dim sd As New SkStringData
        Dim s As String = ""
        Dim strKeys() As String = {"レベル指定をする", "レベル優先の範囲(直工)", "レベル優先の範囲(経費)", "コード付方向", "コード同一チェック", "合算時に設計単位にコード付", "明細種類リスト"}
        For i As Integer = 0 To strKeys.Length - 1
            s = sd.PrmSet(s, strKeys(i) & "=" & CStr(If(gcSS.Cells(3 + i, 4).Value, "")))
        Next
        For Each intColOffset As Integer In {10, 0}
            For i As Integer = 0 To 9
                Dim r As Integer = 14 + i
                Dim strName As String = CStr(If(gcSS.Cells(r, intColOffset + 1).Value, ""))
                If strName.Trim = "" Then Continue For
                Dim v As New List(Of String)
                For c As Integer = 2 To 9
                    v.Add(CStr(If(gcSS.Cells(r, intColOffset + c).Value, "")))
                Next
                s = sd.PrmSet(s, strName & "=" & String.Join("[:]", v))
            Next
        Next
        Return s
    End Function

    ''' <summary>
    ''' Shows a code re-assignment pattern's definition (strコード付替定義) in the definition grid and makes the code
    ''' tab visible; standard patterns are locked unless the in-house check box is set.
    ''' </summary>
    Public Function CodeTukekaeHyoji(ByVal dicコード付替 As Dictionary(Of String, Object), ByVal strコード付替定義 As String, ByVal objSender As Object,
                                     ByRef GcSSCodeTukekaeTeigi As GcSpreadGrid, ByVal CheckBox_CodeTukekae_Hyoji As System.Windows.Controls.CheckBox,
                                     ByVal CheckBox_CodeTukekae_Syanai As System.Windows.Controls.CheckBox,
                                     ByVal TabControl1 As System.Windows.Controls.TabControl, ByVal TabItemCodeTukekae As System.Windows.Controls.TabItem,
                                     ByVal strコード付替パターンID As String, ByVal strMode As String, ByVal lstT400 As List(Of T400Row)) As Boolean
        Try
            If Not GcSSCodeTukekaeTeigi_Disp(lstT400, GcSSCodeTukekaeTeigi, If(strコード付替定義, "")) Then Return False
            If TabItemCodeTukekae IsNot Nothing Then TabItemCodeTukekae.Visibility = Visibility.Visible
            Dim strKubun As String = ""
            If dicコード付替 IsNot Nothing AndAlso strコード付替パターンID IsNot Nothing AndAlso dicコード付替.ContainsKey(strコード付替パターンID) Then
                Dim dicPattern = TryCast(dicコード付替(strコード付替パターンID), Dictionary(Of String, Object))
                If dicPattern IsNot Nothing AndAlso dicPattern.ContainsKey("分類1") Then strKubun = CStr(dicPattern("分類1"))
            End If
            set_GcSSCodeTukekaeTeigiFocusChange(GcSSCodeTukekaeTeigi, strKubun, CheckBox_CodeTukekae_Syanai)
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Stores the definition grid into the pattern strOldPatternID (its コード付替定義) and the pattern list's row of it
    ''' (columns named as the entries of the pattern, found by strKeyColumn). Standard patterns (分類1 標準) are kept
    ''' as they are while blnSyanaiF is set (no in-house editing).
    ''' </summary>
    Public Function CodeTukekaeUpdate(ByRef dicコード付替 As Dictionary(Of String, Object), ByVal GcSSCodeTukekaePatern As GcSpreadGrid,
                                      ByVal GcSSCodeTukekaeTeigi As GcSpreadGrid, ByVal strOldPatternID As String, ByVal strKeyColumn As String,
                                      ByVal blnSyanaiF As Boolean) As Boolean
        Try
            If dicコード付替 Is Nothing OrElse String.IsNullOrEmpty(strOldPatternID) OrElse Not dicコード付替.ContainsKey(strOldPatternID) Then Return True
            Dim dicPattern = TryCast(dicコード付替(strOldPatternID), Dictionary(Of String, Object))
            If dicPattern Is Nothing Then Return True
            If blnSyanaiF AndAlso dicPattern.ContainsKey("分類1") AndAlso CStr(dicPattern("分類1")) = "標準" Then Return True

            dicPattern("コード付替定義") = GcSSCodeTukekaeTeigi_Get(GcSSCodeTukekaeTeigi)

            If GcSSCodeTukekaePatern IsNot Nothing AndAlso HasColumn(GcSSCodeTukekaePatern, strKeyColumn) Then
                For r As Integer = 0 To GcSSCodeTukekaePatern.RowCount - 1
                    If CStr(If(GcSSCodeTukekaePatern.Cells(r, strKeyColumn).Value, "")) <> strOldPatternID Then Continue For
                    For Each strKey As String In dicPattern.Keys.ToList()
                        If strKey = strKeyColumn OrElse Not HasColumn(GcSSCodeTukekaePatern, strKey) Then Continue For
                        If TypeOf dicPattern(strKey) Is String OrElse dicPattern(strKey) Is Nothing Then
                            dicPattern(strKey) = CStr(If(GcSSCodeTukekaePatern.Cells(r, strKey).Value, ""))
                        End If
                    Next
                    Exit For
                Next
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    Private Shared Function HasColumn(ByVal gcSS As GcSpreadGrid, ByVal strName As String) As Boolean
        For Each c As Column In gcSS.Columns
            If c.Name = strName Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' The pattern chosen in the code tab's combo box becomes the report pattern's code re-assignment pattern: its
    ''' ID goes to strコード付替パターンID (and, when blnUpdate, to the report pattern's 定義情報 コード付替パターンID), the
    ''' captions and the definition grid show it, and it becomes the pattern the next CodeTukekaeUpdate stores into.
    ''' </summary>
    Public Function GcSSCodeTukekaePaternSelectionChanged(ByVal dic帳票パターン As Dictionary(Of String, Object),
                                                          ByVal TextBlock_ChyohyoPatern As System.Windows.Controls.TextBlock,
                                                          ByVal TextBlock_CodeTukekaePatern As System.Windows.Controls.TextBlock,
                                                          ByVal TextBlock_ChyohyoPaternMei As System.Windows.Controls.TextBlock,
                                                          ByVal TextBlock_ChyohyoPaternBiko As System.Windows.Controls.TextBlock,
                                                          ByRef dicコード付替 As Dictionary(Of String, Object), ByRef strコード付替パターンID As String,
                                                          ByVal GcSSCodeTukekaePatern As GcSpreadGrid, ByVal GcSSCodeTukekaeTeigi As GcSpreadGrid,
                                                          ByVal h2select_CodeTukekaePatern As H2.Select.Select_View_ComboBox, ByRef strOldPatternID As String,
                                                          ByVal CheckBox_CodeTukekae_Hyoji As System.Windows.Controls.CheckBox,
                                                          ByVal CheckBox_CodeTukekae_Syanai As System.Windows.Controls.CheckBox,
                                                          ByVal TabControl1 As System.Windows.Controls.TabControl, ByVal TabItemCodeTukekae As System.Windows.Controls.TabItem,
                                                          ByRef dic定数 As Dictionary(Of String, Object), ByVal blnUpdate As Boolean,
                                                          ByVal lstT400 As List(Of T400Row)) As Boolean
        Try
            If h2select_CodeTukekaePatern IsNot Nothing AndAlso h2select_CodeTukekaePatern.SelectedItem IsNot Nothing Then
                strコード付替パターンID = h2select_CodeTukekaePatern.SelectedItem.ID
            End If
            If dicコード付替 Is Nothing OrElse String.IsNullOrEmpty(strコード付替パターンID) OrElse Not dicコード付替.ContainsKey(strコード付替パターンID) Then Return False
            Dim dicPattern = TryCast(dicコード付替(strコード付替パターンID), Dictionary(Of String, Object))
            If blnUpdate AndAlso dic帳票パターン IsNot Nothing Then
                Dim sd As New SkStringData
                Dim str定義情報 As String = If(dic帳票パターン.ContainsKey("定義情報"), CStr(dic帳票パターン("定義情報")), "")
                dic帳票パターン("定義情報") = sd.PrmSet(str定義情報, "コード付替パターンID=" & strコード付替パターンID)
            End If
            Call New H2_Insatu_ViewModel().chyohyoPaternmei(TextBlock_CodeTukekaePatern, TextBlock_ChyohyoPatern, TextBlock_ChyohyoPaternMei,
                                                            TextBlock_ChyohyoPaternBiko, dic帳票パターン, dicPattern)
            Dim dic As New SkClasses.Common.Dictionary
            Dim strコード付替定義 As String = CStr(dic.ValueGet(dicPattern, "コード付替定義", ""))
            If Not CodeTukekaeHyoji(dicコード付替, strコード付替定義, Nothing, GcSSCodeTukekaeTeigi, CheckBox_CodeTukekae_Hyoji, CheckBox_CodeTukekae_Syanai,
                                    TabControl1, TabItemCodeTukekae, strコード付替パターンID, "", lstT400) Then Return False
            strOldPatternID = strコード付替パターンID
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Standard code re-assignment patterns (分類1 標準) cannot be edited outside the in-house mode: the definition
    ''' grid is locked (light yellow) unless the in-house check box is set; other patterns stay editable.
    ''' </summary>
    Public Sub set_GcSSCodeTukekaeTeigiFocusChange(ByVal GcSSCodeTukekaeTeigi As GcSpreadGrid, ByVal strPaternKubun As String,
                                                   ByVal CheckBox_CodeTukekae_Syanai As System.Windows.Controls.CheckBox)
        Dim blnLock As Boolean = (strPaternKubun = "標準") AndAlso Not (CheckBox_CodeTukekae_Syanai IsNot Nothing AndAlso CheckBox_CodeTukekae_Syanai.IsChecked = True)
        For r As Integer = 0 To GcSSCodeTukekaeTeigi.RowCount - 1
            GcSSCodeTukekaeTeigi.Rows(r).Locked = blnLock
        Next
        GcSSCodeTukekaeTeigi.Background = If(blnLock, New SolidColorBrush(Colors.LightYellow), New SolidColorBrush(Colors.White))
    End Sub

    ''' <summary>
    ''' The 一覧表示 check box of the code tab: shows (checked) or hides the pattern list row, and with it the list's
    ''' show, save, load and standard-order controls.
    ''' </summary>
    Public Sub CheckBox_CodeTukekae_ItiranClick(ByVal CheckBox_CodeTukekae_ItiranHyoji As System.Windows.Controls.CheckBox,
                                                ByVal RowDefinition_CodeTukekaeItiran As System.Windows.Controls.RowDefinition,
                                                ByVal CheckBox_CodeTukekae_Hyoji As System.Windows.Controls.CheckBox,
                                                ByVal Button_Tukekae_Hozon As System.Windows.Controls.Button,
                                                ByVal Button_Tukekae_Yomikomi As System.Windows.Controls.Button,
                                                ByVal CheckBox_標準の並び As System.Windows.Controls.CheckBox)
        Dim blnShow As Boolean = (CheckBox_CodeTukekae_ItiranHyoji.IsChecked = True)
        RowDefinition_CodeTukekaeItiran.Height = If(blnShow, New GridLength(1, GridUnitType.Star), New GridLength(0))
        Dim vis As Visibility = If(blnShow, Visibility.Visible, Visibility.Collapsed)
        If CheckBox_CodeTukekae_Hyoji IsNot Nothing Then CheckBox_CodeTukekae_Hyoji.Visibility = vis
        If Button_Tukekae_Hozon IsNot Nothing Then Button_Tukekae_Hozon.Visibility = vis
        If Button_Tukekae_Yomikomi IsNot Nothing Then Button_Tukekae_Yomikomi.Visibility = vis
        If CheckBox_標準の並び IsNot Nothing Then CheckBox_標準の並び.Visibility = vis
    End Sub

    ''' <summary>
    ''' Keeps the level settings of the definition grid consistent: the A-B-C directions need level priority, so it is
    ''' switched on for them (as H2_CodeTukekae_Main does when it reads the grid); without level priority the two level
    ''' ranges (rows 4 and 5) are locked.
    ''' </summary>
    Public Sub GcSSCodeTukekae_LevelYusen(ByVal gcSS As GcSpreadGrid, ByVal objLevel直工 As Object, ByVal objLevel経費 As Object,
                                          ByVal obj方向 As Object, ByVal objレベル優先 As Object)
        Dim blnYusen As Boolean = LCase(Trim(CStr(If(objレベル優先, "")))) = "true"
        If CStr(If(obj方向, "")).Trim.ToUpper.StartsWith("A-B-C") AndAlso Not blnYusen Then
            gcSS.Cells(3, 4).Value = True
            blnYusen = True
        End If
        gcSS.Cells(4, 4).Locked = Not blnYusen
        gcSS.Cells(5, 4).Locked = Not blnYusen
    End Sub

End Class
