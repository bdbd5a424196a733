Imports GrapeCity.Windows.SpreadGrid
Imports H2Classes.Model
Imports SkClasses.Common.SkStringMath

''' <summary>
''' Members of H2_Insatu_ViewModel that the windows call and no file held: the table list (全表一覧) built from the
''' design-document lines, its stacked view, the expense-detail view, the tree colouring and the data of the
''' level-unit check.
''' </summary>
Partial Public Class H2_Insatu_ViewModel

    ''' <summary>
    ''' Builds the table list from the design-document lines: one ZenhyoList row a line (ID 設計書階層カウントNo,
    ''' ParentID 設計書階層親No, レコードID and 行番号 the line's index in lstU000_U040_Kijyun), plus one root row for
    ''' each top parent number the lines name and no line holds (1x 直工 of design number x+1, 2x 共通費 with its
    ''' expense details, 3x 経費). 明細種別 follows the root: 直工積上, 経費明細, 経費積上; roots are ルートダミー rows.
    ''' Unless blnMode (基礎単価の表示) is set, lines whose 区分 is not one of A/B/C/I are left out. Page numbers come
    ''' from the template's entry of dicItiranAll (keys are line indexes), when there is one.
    ''' </summary>
    Public Function G2_SS_MakeHyoList(ByVal blnMode As Boolean,
                                      ByVal recTemplateProperty As TemplateProperty,
                                      ByRef lstZenhyoList As List(Of ZenhyoList),
                                      ByVal lstU000_U040_Kijyun As List(Of Row_U000_U040),
                                      ByVal strHederKubun As String,
                                      ByRef dicItiranAll As Dictionary(Of String, Object),
                                      ByVal dic定数 As Dictionary(Of String, Object)) As Boolean
        Try
            If lstZenhyoList Is Nothing Then lstZenhyoList = New List(Of ZenhyoList) Else lstZenhyoList.Clear()
            If lstU000_U040_Kijyun Is Nothing Then Return True
            Dim sd As New SkStringData

            Dim dicPage As IDictionary = Nothing
            If recTemplateProperty IsNot Nothing AndAlso dicItiranAll IsNot Nothing AndAlso
               dicItiranAll.ContainsKey(If(recTemplateProperty.テンプレートID, "")) Then
                dicPage = TryCast(dicItiranAll(recTemplateProperty.テンプレートID), IDictionary)
            End If

            Dim dicIdx As Dictionary(Of Integer, Integer) = H2Classes.ViewModel.SeKeisyo.IndexByCount(lstU000_U040_Kijyun)

            Dim dicRoot As New SortedDictionary(Of Integer, Integer)   ' root number -> line count
            Dim lstRows As New List(Of ZenhyoList)
            For i As Integer = 0 To lstU000_U040_Kijyun.Count - 1
                Dim r As Row_U000_U040 = lstU000_U040_Kijyun(i)
                If Not r.U000_L002_設計書階層カウントNo.HasValue Then Continue For
                If Not blnMode AndAlso Not "ABCI".Contains(If(r.U040_A006_区分, "").Trim) Then Continue For

                Dim intRoot As Integer
                Dim intLevel As Integer = H2Classes.ViewModel.SeKeisyo.LineDepth(lstU000_U040_Kijyun, dicIdx, i, intRoot)
                If dicRoot.ContainsKey(intRoot) Then dicRoot(intRoot) += 1 Else dicRoot.Add(intRoot, 1)

                Dim str明細種別 As String = H2Classes.ViewModel.SeKeisyo.RootKind(intRoot)
                Dim strCode As String = sd.PrmGet(r.U040_M900_M_予備2, "ｺｰﾄﾞ_編集")
                If strCode = "" Then strCode = sd.PrmGet(r.U040_M900_M_予備2, "ｺｰﾄﾞ")
                If strCode = "" Then strCode = r.U040_A004_ユーザーID

                Dim intPage As Integer = 0, intDispPage As Integer = 0, intRuiseki As Integer = 0
                If dicPage IsNot Nothing Then
                    For Each k As Object In New Object() {CDec(i), i}
                        If dicPage.Contains(k) Then
                            Dim strP As String = CStr(dicPage(k))
                            Integer.TryParse(sd.PrmGet(strP, "ページ番号"), intPage)
                            Integer.TryParse(sd.PrmGet(strP, "表示ページ番号"), intDispPage)
                            Integer.TryParse(sd.PrmGet(strP, "累積ページ番号"), intRuiseki)
                            Exit For
                        End If
                    Next
                End If

                Dim rec As New ZenhyoList()
                rec.出力 = (r.U040_I012_出力フラグ_出力する_出力しない.GetValueOrDefault = 0)
                rec.ID = r.U000_L002_設計書階層カウントNo.Value
                rec.ParentID = r.U000_L004_設計書階層親No.GetValueOrDefault
                rec.Line = r.U000_L003_設計書階層行.GetValueOrDefault(i)
                rec.Level = intLevel
                rec.レベル = intLevel.ToString
                rec.Expand = intLevel < 2
                rec.Text = treeViewItem_Make_Heder(recTemplateProperty, strHederKubun, strCode, r.U040_A011_名称, r.U040_A012_規格, r.U040_A014_単位,
                                                   r.U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる.GetValueOrDefault, intPage)
                rec.レコードID = i.ToString
                rec.行番号 = i
                rec.明細種別 = str明細種別
                rec.ページ番号 = intPage
                rec.表示ページ番号 = intDispPage
                rec.累積ページ番号 = intRuiseki
                rec.設計番号 = H2Classes.ViewModel.SeKeisyo.RootSekkeiNo(intRoot)
                rec.積算番号 = r.U040_L001_積算No.GetValueOrDefault
                rec.階層ID = r.U040_L002_階層ID.GetValueOrDefault
                rec.歩掛年月 = If(r.U040_D000_対象年月日.HasValue, r.U040_D000_対象年月日.Value.ToString("yyyy/MM"), "")
                rec.区分 = r.U040_A006_区分
                rec.ユーザー = r.U040_A003_ユーザー_標準ユーザー
                rec.タイプ = r.U040_A008_Type
                rec.コード = strCode
                rec.付替コード = sd.PrmGet(r.U040_M900_M_予備2, "ｺｰﾄﾞ")
                rec.コード編集 = sd.PrmGet(r.U040_M900_M_予備2, "ｺｰﾄﾞ_編集")
                rec.名称 = r.U040_A011_名称
                rec.規格 = r.U040_A012_規格
                rec.備考 = r.U040_A013_備考
                rec.明細備考 = r.U040_A016_明細備考
                rec.数量 = r.U040_C010_数量.GetValueOrDefault
                rec.単位 = r.U040_A014_単位
                rec.単価 = r.U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる.GetValueOrDefault
                rec.金額 = r.U040_C012_金額.GetValueOrDefault
                rec.カナ名 = r.U040_A010_カナ名
                rec.キーワード = r.U040_A015_キーワード_経費明細_最低制限価格_調整変数
                rec.コード_編集 = rec.コード編集
                rec.更新日 = If(r.U040_D010_更新日.HasValue, r.U040_D010_更新日.Value.ToString("yyyy/MM/dd"), "")
                rec.key名称 = r.U040_A011_名称
                rec.strM900 = r.U040_M900_M_予備2
                rec.strA001 = r.U040_A001_明細ID
                lstRows.Add(rec)
            Next

            ' Root rows first, then the lines in tree order (階層順).
            For Each kv In dicRoot
                If dicIdx.ContainsKey(kv.Key) Then Continue For
                Dim rec As New ZenhyoList()
                rec.出力 = True
                rec.ID = kv.Key
                rec.ParentID = 0
                rec.Line = kv.Key
                rec.Level = 0
                rec.レベル = "0"
                rec.Expand = True
                rec.レコードID = "-1"
                rec.行番号 = -1
                rec.明細種別 = H2Classes.ViewModel.SeKeisyo.RootKind(kv.Key).Replace("積上", "").Replace("明細", "") & "ルートダミー"
                rec.設計番号 = H2Classes.ViewModel.SeKeisyo.RootSekkeiNo(kv.Key)
                Select Case kv.Key \ 10
                    Case 1 : rec.Text = "直接工事費" & If(kv.Key Mod 10 > 0, "(" & (kv.Key Mod 10 + 1) & ")", "")
                    Case 2 : rec.Text = "共通費"
                    Case 3 : rec.Text = "経費"
                    Case Else : rec.Text = kv.Key.ToString
                End Select
                rec.名称 = rec.Text
                rec.key名称 = rec.Text
                lstZenhyoList.Add(rec)
            Next
            Dim intOrder As Integer = 0
            Dim hsDone As New HashSet(Of ZenhyoList)
            Dim lookup = lstRows.ToLookup(Function(a) a.ParentID)
            Dim visit As Action(Of Integer) = Nothing
            visit = Sub(intParent As Integer)
                        For Each c In lookup(intParent).OrderBy(Function(a) a.Line).ThenBy(Function(a) a.行番号)
                            If Not hsDone.Add(c) Then Continue For
                            c.階層順 = intOrder
                            intOrder += 1
                            visit(c.ID)
                        Next
                    End Sub
            For Each rec In lstRows.Where(Function(a) Not dicIdx.ContainsKey(a.ParentID)).OrderBy(Function(a) a.ParentID).ThenBy(Function(a) a.Line).ToList()
                If hsDone.Add(rec) Then
                    rec.階層順 = intOrder
                    intOrder += 1
                    visit(rec.ID)
                End If
            Next
            For Each rec In lstRows
                If hsDone.Add(rec) Then rec.階層順 = intOrder : intOrder += 1
            Next
            lstZenhyoList.AddRange(lstRows.OrderBy(Function(a) a.階層順))
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>The table list in its stacked (tree) order: roots first, then the lines by 階層順.</summary>
    Public Function ZenhyoList_Tumiage_Select(ByVal lstZenhyoList As List(Of ZenhyoList)) As List(Of ZenhyoList)
        If lstZenhyoList Is Nothing Then Return New List(Of ZenhyoList)
        Return lstZenhyoList.OrderBy(Function(a) If(a.明細種別 IsNot Nothing AndAlso a.明細種別.Contains("ルート"), 0, 1)).
                             ThenBy(Function(a) a.階層順).ToList()
    End Function

    ''' <summary>Puts the table list in its stacked order and shows it in the grid.</summary>
    Public Function ZenhyoList_Tumiage_Select(ByRef lstZenhyoList As List(Of ZenhyoList), ByRef GcSS_00 As GcSpreadGrid) As Boolean
        Try
            lstZenhyoList = ZenhyoList_Tumiage_Select(lstZenhyoList)
            If GcSS_00 IsNot Nothing Then GcSS_00.ItemsSource = lstZenhyoList
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The expense-detail editing view: the grid shows only the 経費明細 rows, in their tree order (the 表示順 check box,
    ''' CheckBox_KeihiMeisaiJyun_Click, orders them by the 出力順 of the template's records).
    ''' </summary>
    Public Function ZenhyoList_KeihiMeisai_Select(ByVal lstU000_U040_Kijyun As List(Of Row_U000_U040),
                                                  ByRef lstZenhyoList As List(Of ZenhyoList),
                                                  ByRef GcSS_00 As GcSpreadGrid,
                                                  ByVal dic定数 As Dictionary(Of String, Object),
                                                  ByVal str定義情報 As String) As Boolean
        Try
            Dim lst = lstZenhyoList.Where(Function(a) a.明細種別 = "経費明細").OrderBy(Function(a) a.階層順).ToList()
            GcSS_00.ItemsSource = lst
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The 経費明細表示順機能 check box: stores the flag in the template's 経費明細情報 and orders the expense-detail
    ''' rows shown in the grid by the records' 出力順 (checked) or by their tree order (unchecked).
    ''' </summary>
    Public Function CheckBox_KeihiMeisaiJyun_Click(ByVal blnChecked As Boolean, ByRef GcSS_00 As GcSpreadGrid,
                                                   ByRef recTemplateProperty As TemplateProperty) As Boolean
        Try
            Dim sd As New SkStringData
            recTemplateProperty.経費明細情報 = sd.PrmSet(If(recTemplateProperty.経費明細情報, ""), "経費明細表示順機能=" & blnChecked.ToString)
            Dim lst = TryCast(GcSS_00.ItemsSource, IEnumerable(Of ZenhyoList))
            If lst Is Nothing Then Return True
            Dim dicJyun As New Dictionary(Of String, Integer)
            For Each strRec As String In Split(recTemplateProperty.経費明細情報, "[改行]")
                Dim str項目名 As String = Trim(sd.PrmGet(strRec, "項目名"))
                Dim intJyun As Integer
                If str項目名 <> "" AndAlso Integer.TryParse(sd.PrmGet(strRec, "出力順"), intJyun) AndAlso Not dicJyun.ContainsKey(str項目名) Then dicJyun.Add(str項目名, intJyun)
            Next
            If blnChecked Then
                GcSS_00.ItemsSource = lst.OrderBy(Function(a) If(dicJyun.ContainsKey(Trim(If(a.key名称, ""))), dicJyun(Trim(a.key名称)), Integer.MaxValue)).
                                          ThenBy(Function(a) a.階層順).ToList()
            Else
                GcSS_00.ItemsSource = lst.OrderBy(Function(a) a.階層順).ToList()
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The Hiroshima simplified civil-disaster statement (土木災害簡略版) lists the expenses as totals only: the
    ''' template's expense-detail settings are applied as for the other statements, then every 経費明細 row deeper than
    ''' the 経費積上レベル of the definition (default 1) is left out of the output.
    ''' </summary>
    Public Function ZenhyoList_KeihiMeisai_HiroshimaKanryaku_Set(ByRef GcSS_00 As GcSpreadGrid,
                                                                ByVal 経費明細情報 As String,
                                                                ByRef lstZenhyoList As List(Of ZenhyoList),
                                                                ByVal 定義情報 As String,
                                                                ByRef lstU000_U040_Kijyun As List(Of Row_U000_U040),
                                                                ByVal dic定数 As Dictionary(Of String, Object)) As Boolean
        If Not ZenhyoList_KeihiMeisai_Set(GcSS_00, 経費明細情報, lstZenhyoList, 定義情報, lstU000_U040_Kijyun, dic定数) Then Return False
        Try
            Dim sd As New SkStringData
            Dim intLevel As Integer = 1
            Integer.TryParse(sd.PrmGet(定義情報, "経費積上レベル"), intLevel)
            If intLevel < 1 Then intLevel = 1
            For Each rec In lstZenhyoList
                If rec.明細種別 = "経費明細" AndAlso rec.Level > intLevel Then rec.出力 = False
            Next
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Underlines the tree nodes at or above the roll-up level of a 工種別内訳 template: the 直工 trees (root 1x) by
    ''' strChokoku, the 経費 trees (root 3x) by strKeihi (TreeViewItem_ItemColor_sub).
    ''' </summary>
    Public Function TreeViewItem_ItemColor(ByRef lstTreeView_Model As List(Of TreeView_Model),
                                           ByVal lstU000_U040_Kijyun As List(Of Row_U000_U040),
                                           ByVal strChokoku As String, ByVal strKeihi As String) As Boolean
        If lstTreeView_Model Is Nothing Then Return True
        Dim blnRet As Boolean = True
        For Each root As TreeView_Model In lstTreeView_Model
            Select Case root.ID \ 10
                Case 1
                    blnRet = TreeViewItem_ItemColor_sub(root, lstU000_U040_Kijyun, If(strChokoku, "")) And blnRet
                Case 3
                    blnRet = TreeViewItem_ItemColor_sub(root, lstU000_U040_Kijyun, If(strKeihi, "")) And blnRet
            End Select
        Next
        Return blnRet
    End Function

    ''' <summary>
    ''' The design-document comparison list: every row of the grid whose 出力 is set is selected for output when
    ''' lngMode is 0 (all), else only the rows the comparison marked as different (Item holding "×").
    ''' </summary>
    Public Function SentakuSyuturyoku_設計書比較(ByRef GcSS_00 As GcSpreadGrid, ByVal lngMode As Long) As Boolean
        Try
            Dim lst = TryCast(GcSS_00.ItemsSource, IEnumerable(Of ZenhyoList))
            If lst Is Nothing Then Return True
            For Each rec In lst
                If lngMode = 0 Then
                    rec.IsSelected = rec.出力
                Else
                    rec.IsSelected = rec.出力 AndAlso If(rec.Item, "").Contains("×")
                End If
            Next
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

End Class
