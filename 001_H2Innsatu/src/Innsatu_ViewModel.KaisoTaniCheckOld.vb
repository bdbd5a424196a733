' Checks whether the diesel fuel lines in a unit-price table hierarchy mix the patrol and stand
' varieties, using two sources: the ordering-document detail and the estimation result.
' kaishi_階層単位チェック_Old turns each source into a table list and then into a TreeView_Model tree
' through TreeView_Make. It walks the ordering tree with the recursive レベル単位の軽油チェック_Old, which
' fills a dictionary keyed by tree level. Only when no mix was found does it walk the estimation
' tree with レベル単位の軽油チェック_積算結果_Old, which reads that same dictionary. Both walks write into one
' ByRef result string, which is stored in dicPrm, and every method logs exceptions as warnings and
' returns False instead of throwing.
Option Strict Off
Imports System.Windows
Imports System.Windows.Controls
Imports H2.Kihon
Imports H2Classes.Model
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF

Partial Public Class Innsatu_ViewModel


    ''' <summary>
    ''' 設計単価表の階層図を単価表の一覧から作成（Ｇ１法切替用）
    ''' </summary>
    Public Function kaishi_階層単位チェック_Old(ByRef dicPrm As Dictionary(Of String, Object),
                                   ByRef dic定数 As Dictionary(Of String, Object)) As Object
        Try
            チェック項目準備(dicPrm)

            Dim myStr As New SkStringData
            Dim myDic As New SkClasses.Common.Dictionary
            Dim lstZenhyoList As New List(Of ZenhyoList)
            Dim lstZenhyoListSekisan As New List(Of ZenhyoList)
            Dim lstRow_U000_U40 As New List(Of Row_U000_U040)
            Dim lstRow_U000_U40_sekisan As New List(Of Row_U000_U040)
            Dim lstTree As New List(Of TreeView_Model)
            Dim lstTree_Sekisan As New List(Of TreeView_Model)
            Dim tvModel As IEnumerable(Of TreeView_Model) = Nothing
            Dim tvModel_Sekisan As IEnumerable(Of TreeView_Model) = Nothing

            ' "Pdf明細" is added as an empty string when absent, so the read and deserialization
            ' below never hit a missing key; "明細" further down gets no such default, so if it is
            ' missing an exception is raised and the method returns False.
            If Not dicPrm.ContainsKey("Pdf明細") Then
                dicPrm.Add("Pdf明細", "")
            End If
            Dim strMeisaiArray As String = CType(dicPrm("Pdf明細"), String)
            Dim dicMesai As New Dictionary(Of String, Object)
            myDic.dicserializeReverce(0, dicMesai, strMeisaiArray)

            Dim myInsatu_ViewModel As New H2_Insatu_ViewModel
            lstRow_U000_U40 = myInsatu_ViewModel.階層単位チェックデータ準備_発注図書(dicMesai, lstRow_U000_U40)
            Dim dic_発注図書 As New Dictionary(Of String, Object)
            Dim dic_積算結果 As New Dictionary(Of String, Object)
            ' A failed list build only shows a message box; processing continues with whatever the
            ' list holds.
            If myInsatu_ViewModel.G2_SS_MakeHyoList(True, Nothing, lstZenhyoList, lstRow_U000_U40, "コード:名称/規格", dic_発注図書, dic定数) = False Then
                MessageBox.Show("表の一覧作成に失敗しました。")
            End If
            ' The same expand and check dictionaries are passed to both tree builds, so they are
            ' shared between the ordering tree and the estimation tree.
            Dim dicExpand As New Dictionary(Of Integer, Boolean)
            Dim dicCheck As New Dictionary(Of Integer, Boolean)
            Dim treeV As New TreeView
            Dim treeV_Sekisan As New TreeView
            If TreeView_Make("コード:名称/規格", 0, lstZenhyoList, 1, tvModel, dicExpand, dicCheck, treeV) = False Then
                MessageBox.Show("表の一覧から階層ツリーの作成に失敗しました。")
            End If

            Dim strMesai_Sekisan As String
            strMesai_Sekisan = CType(dicPrm("明細"), String)
            lstRow_U000_U40_sekisan = myInsatu_ViewModel.階層単位チェックデータ準備_積算結果(strMesai_Sekisan, lstRow_U000_U40_sekisan)
            If myInsatu_ViewModel.G2_SS_MakeHyoList(True, Nothing, lstZenhyoListSekisan, lstRow_U000_U40_sekisan, "コード:名称/規格", dic_積算結果, dic定数) = False Then
                MessageBox.Show("表の一覧作成に失敗しました。")
            End If
            If TreeView_Make("コード:名称/規格", 0, lstZenhyoListSekisan, 1, tvModel_Sekisan, dicExpand, dicCheck, treeV_Sekisan) = False Then
                MessageBox.Show("表の一覧から階層ツリーの作成に失敗しました。")
            End If

            ' If a tree build failed without producing a model, calling ToList on Nothing throws,
            ' and the catch returns False.
            lstTree = tvModel.ToList
            lstTree_Sekisan = tvModel_Sekisan.ToList

            Dim dic軽油 As New Dictionary(Of String, String)
            Dim 階層 As Integer = 0
            Dim str結果 As String = ""
            ' Only top-level nodes are visited here; a node with children is handed to the
            ' recursive check. A top-level patrol text is recorded under "<Level>_パトロール" without
            ' the gasoline filter or the stand comparison, and a later node at the same level
            ' overwrites it.
            For Each item As TreeView_Model In lstTree
                If item.Children.Count > 0 Then
                    階層 += 1
                    レベル単位の軽油チェック_Old(str結果, item, 階層, dic軽油)
                End If
                If item.Text.Contains("パトロール") Then
                    If dic軽油.ContainsKey(item.Level.ToString & "_パトロール") Then
                        dic軽油(item.Level.ToString & "_パトロール") = item.Text
                    Else
                        dic軽油.Add(item.Level.ToString & "_パトロール", item.Text)
                    End If
                End If
            Next
            階層 = 0
            ' The estimation tree is examined only when the ordering tree gave no mix message, so
            ' the result holds either that message or replacement lines, never both.
            If String.IsNullOrWhiteSpace(str結果) Then
                For Each item As TreeView_Model In lstTree_Sekisan
                    If item.Children.Count > 0 Then
                        階層 += 1
                        レベル単位の軽油チェック_積算結果_Old(str結果, item, 階層, dic軽油)
                    End If
                    If item.Text.Contains("パトロール") Then
                        If dic軽油.ContainsKey(item.Level.ToString & "_パトロール") Then
                            If Not String.IsNullOrWhiteSpace(str結果) Then str結果 += vbCrLf
                            ' For example, a node with ID 15 and text "軽油 パトロール" at a level
                            ' recorded earlier adds "L002=15;名称規格=軽油 パトロール;置換先=パトロール", and lines
                            ' are joined with CRLF.
                            str結果 += "L002=" & myStr.PrmGet(item.Item, "ID") &
                                ";名称規格=" & item.Text & ";置換先=パトロール"
                        End If
                    End If
                Next
            End If

            ' The result is stored even when it is empty, so an empty value means no finding.
            myDic.ValueSet(dicPrm, "広島県軽油チェック", str結果)
            Return True
        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Recursively walks one node's children, tracking per-level patrol and stand diesel texts in
    ''' dic軽油 and setting str結果 to the message below when both varieties appear at the same level.
    ''' </summary>
    Private Function レベル単位の軽油チェック_Old(ByRef str結果 As String, ByVal lstTreeView_Model As TreeView_Model, ByVal intKaisoNo As Integer,
                                           ByRef dic軽油 As Dictionary(Of String, String)) As Boolean
        Try
            Dim msg As String =
                "対象の単価表の発注図書の明細の軽油にはパトロールとスタンドが混在して存在します。 " & vbCrLf &
                "システムでは、自動で軽油の種類を設定できないため、お手数をおかけしますが、" & vbCrLf &
                "お客様自身で確認の上、明細の軽油の選択を行ってください。" & vbCrLf &
                "軽油の指定は、「置換」タブで、軽油行を選択し、続けて「関連明細へ置換」ボタンをクリックして、" & vbCrLf &
                "目的の軽油を選択できます。" & vbCrLf &
                "※子単価表が機械運転単価表の時など、「置換」タブがないことがあります" & vbCrLf &
                "その場合は、お手数ですが特別単価表に変換して置き換えてください。"

            ' The walk is depth-first: each child's descendants are checked before the child's own
            ' text, so deeper levels fill dic軽油 first.
            For Each item As TreeView_Model In lstTreeView_Model.Children
                If item.Children.Count > 0 Then
                    intKaisoNo += 1
                    レベル単位の軽油チェック_Old(str結果, item, intKaisoNo, dic軽油)
                End If
                ' Only nodes that mention gasoline without also mentioning diesel are skipped;
                ' converting to full-width lets half-width katakana spellings match.
                If Not StrConv(item.Text, VbStrConv.Wide).Contains(StrConv("ガソリン", VbStrConv.Wide)) OrElse
                        item.Text.Contains("軽油") Then
                    If StrConv(item.Text, VbStrConv.Wide).Contains("パトロール") Then
                        ' Example: at level 3, "軽油 パトロール" records "3_パトロール", then "軽油 スタンド"
                        ' records "3_スタンド", finds "3_パトロール" and sets the message. If the stand
                        ' comes first, the patrol branch sets the message instead and the patrol
                        ' is not recorded.
                        If dic軽油.ContainsKey(item.Level.ToString & "_スタンド") Then
                            ' The message is assigned rather than appended, so it appears once no
                            ' matter how many levels mix.
                            str結果 = msg
                        ElseIf dic軽油.ContainsKey(item.Level.ToString & "_パトロール") Then
                            dic軽油(item.Level.ToString & "_パトロール") = item.Text
                        Else
                            dic軽油.Add(item.Level.ToString & "_パトロール", item.Text)
                        End If
                    End If
                    If StrConv(item.Text, VbStrConv.Wide).Contains("スタンド") Then
                        If dic軽油.ContainsKey(item.Level.ToString & "_スタンド") Then
                            dic軽油(item.Level.ToString & "_スタンド") = item.Text
                        Else
                            dic軽油.Add(item.Level.ToString & "_スタンド", item.Text)
                        End If
                        If dic軽油.ContainsKey(item.Level.ToString & "_パトロール") Then
                            str結果 = msg
                        End If
                    End If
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
    ''' Recursively walks the estimation tree and appends a replacement line for each patrol node
    ''' whose level already has a patrol entry from the ordering-tree walk; it only reads dic軽油.
    ''' </summary>
    Private Function レベル単位の軽油チェック_積算結果_Old(ByRef str結果 As String, ByVal lstTreeView_Model As TreeView_Model, ByVal intKaisoNo As Integer,
                                           ByRef dic軽油 As Dictionary(Of String, String)) As Boolean
        Try
            For Each item As TreeView_Model In lstTreeView_Model.Children
                If item.Children.Count > 0 Then
                    intKaisoNo += 1
                    レベル単位の軽油チェック_積算結果_Old(str結果, item, intKaisoNo, dic軽油)
                End If
                ' Uses the same gasoline and diesel filter and full-width matching as the
                ' ordering-tree check.
                If Not StrConv(item.Text, VbStrConv.Wide).Contains(StrConv("ガソリン", VbStrConv.Wide)) OrElse
                        item.Text.Contains("軽油") Then
                    If StrConv(item.Text, VbStrConv.Wide).Contains("パトロール") Then
                        If dic軽油.ContainsKey(item.Level.ToString & "_パトロール") Then
                            If Not String.IsNullOrWhiteSpace(str結果) Then str結果 += vbCrLf
                            ' The ID comes from item.ID here, while top-level nodes in the caller
                            ' take it from item.Item through PrmGet.
                            str結果 += "L002=" & CStr(item.ID) & ";名称規格=" & item.Text & ";置換先=パトロール"
                        End If
                    End If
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
    ''' 入力種別「階層単位」のTreeviewとTreeviewのModel(TreeView_Model)を作成
    ''' 通常の発注明細書は情報を階層単位でサマリーするためデータが複雑になる、それを解消するため独自の方法で実施　2020.07.1
    ''' </summary>
    Public Function TreeView_Make(strHederKubun As String, intPageF As Integer, lstZenhyoList_org As List(Of ZenhyoList), intPrintType As Integer,
                                  ByRef tv_Model As IEnumerable(Of TreeView_Model), dicTreeExpand As Dictionary(Of Integer, Boolean), dicTreeCheck As Dictionary(Of Integer, Boolean),
                                  ByRef TreeView01 As TreeView) As Boolean
        Try
            Dim myStr As New SkStringData

            Dim lstZenhyoList As New List(Of ZenhyoList)
            Dim lstZenhyoListSekisan As New List(Of ZenhyoList)
            lstZenhyoListSekisan = lstZenhyoList_org
            ' Keeps rows whose 明細種別 is a substring of "直工積上 経費積上" (for example "直工積上", but also
            ' "積上") or contains "ルート". Because Or does not short-circuit, a Nothing 明細種別 raises an
            ' exception and the method returns False.
            lstZenhyoList = (From a In lstZenhyoListSekisan Where "直工積上 経費積上".Contains(a.明細種別) Or a.明細種別.Contains("ルート")).ToList
            Dim mycodeTukuekae As New H2_Insatu_ViewModelCodeTukekae

            ' The tree and its model are built by MakeTreeviwQery, which fills tv_Model through
            ' ByRef and uses the expand and check dictionaries.
            mycodeTukuekae.MakeTreeviwQery(dicTreeExpand, dicTreeCheck, TreeView01, lstZenhyoList, tv_Model)

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
End Class
