' Walks a TreeView_Model tree of design-document rows depth-first and writes comparison results
' into each node's Item string, checking nodes against a second list of tree nodes. The strMode
' string picks one of two behaviours, 発注図書 or 積上, and every comparison function branches on it.
' dicPrm is shared across the whole walk: each call writes the keys for its own tree level before
' recursing, so deeper calls and 設計書比較_先 see the keys of every ancestor level. In 積上 mode each
' child is compared one by one, while 発注図書 compares a node once, after all its children are done.
' 比較コード取得 supplies the code used as the 積上 key.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports FarPoint.Win
Imports FarPoint.Excel
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports H2.Kihon
Imports H2Classes.Win.SKPDFViewer
Imports H2Classes.ViewModel
Imports H2Classes.Model
Imports SkClasses.Win
Imports SkClasses.Win.SkGcSpread
Imports SkClasses.Common
Imports SkClasses.Common.SkStringMath
Imports SkClasses.Model
Imports SkClasses.WPF
Imports SkClasses.WPF.Design
Imports H2Classes.WPF.Design
Imports H2.Innsatu.H2_insatu_Hikaku


Partial Public Class H2_Insatu_ViewModel
    Implements INotifyPropertyChanged, IDisposable

    ''' <summary>
    ''' Handles one node in four steps: records its level keys in dicPrm, checks its direct children
    ''' for repeated user IDs, recurses into children that have children, then calls 設計書比較_先. On
    ''' success it returns True, so callers only see False after an exception has been logged.
    ''' </summary>
    Private Function 設計書比較_元_sub(strMode As String, ByRef recTreeview_00 As TreeView_Model, ByRef lstTreeview_01 As List(Of TreeView_Model), lstU000_U040_Kijyun_00 As List(Of Row_U000_U040), lstU000_U040_Kijyun_01 As List(Of Row_U000_U040), dicPrm As Dictionary(Of String, Object)) As Boolean      ' 設計書で比較があった場合リターン(True)
        Try
            Dim mySkString As New SkStringData
            Dim str編集Code_W As String = ""

            '条件
            Dim strJyouken As String = ""
            If strMode = "発注図書" Then
                strJyouken = "_内訳コード00"
                ' Only levels 1 to 4 carry a user ID. Deeper levels store an empty string, so a
                ' value left from an earlier branch is not reused.
                If recTreeview_00.Level <= 4 Then
                    If dicPrm.ContainsKey(recTreeview_00.Level.ToString & strJyouken) = False Then
                        dicPrm.Add(recTreeview_00.Level.ToString & strJyouken, lstU000_U040_Kijyun_00(recTreeview_00.RecNo).U040_A004_ユーザーID)
                    Else
                        dicPrm.Item(recTreeview_00.Level.ToString & strJyouken) = lstU000_U040_Kijyun_00(recTreeview_00.RecNo).U040_A004_ユーザーID
                    End If
                Else
                    If dicPrm.ContainsKey(recTreeview_00.Level.ToString & strJyouken) = False Then
                        dicPrm.Add(recTreeview_00.Level.ToString & strJyouken, "")
                    Else
                        dicPrm.Item(recTreeview_00.Level.ToString & strJyouken) = ""
                    End If
                End If
            ElseIf strMode = "積上" Then
                strJyouken = "_コード00"
                Dim intRecNo As Integer = recTreeview_00.RecNo
                Dim str比較コード As String = 比較コード取得(intRecNo, lstU000_U040_Kijyun_00, str編集Code_W)
                ' The stored value is the comparison code and the row's 設計書階層行 joined by a tab.
                ' For example, code "X1" with 階層行 3 gives "X1" & vbTab & "3".
                Dim intLevel As Integer = lstU000_U040_Kijyun_00(intRecNo).U000_L003_設計書階層行
                If dicPrm.ContainsKey(recTreeview_00.Level.ToString & strJyouken) = False Then
                    dicPrm.Add(recTreeview_00.Level.ToString & strJyouken, str比較コード & vbTab & intLevel)
                Else
                    dicPrm.Item(recTreeview_00.Level.ToString & strJyouken) = str比較コード & vbTab & intLevel
                End If
                ' Deeper levels, up to 10, are set to empty so they do not keep codes written
                ' while an earlier sibling subtree was walked. Assigning through Item adds a key
                ' that is missing.
                For ii As Integer = recTreeview_00.Level + 1 To 10
                    If dicPrm.ContainsKey(recTreeview_00.Level.ToString & strJyouken) = False Then
                        dicPrm.Add(ii.ToString & strJyouken, "")
                    Else
                        dicPrm.Item(ii.ToString & strJyouken) = ""
                    End If
                Next
            End If

            '付け替えコードがあったら出力
            Dim str付替コード_PDF As String = mySkString.PrmGet(lstU000_U040_Kijyun_00(recTreeview_00.RecNo).U040_M900_M_予備2, "付替ｺｰﾄﾞ_pdf")
            ' The re-assignment code from the row's option string goes into the level's
            ' _付替ｺｰﾄﾞ_pdf00 key, or an empty string when none is set, so the key always reflects
            ' the current node.
            If String.IsNullOrWhiteSpace(str付替コード_PDF) = False Then
                If dicPrm.ContainsKey(recTreeview_00.Level.ToString & "_付替ｺｰﾄﾞ_pdf" & "00") = False Then
                    dicPrm.Add(recTreeview_00.Level.ToString & "_付替ｺｰﾄﾞ_pdf" & "00", str付替コード_PDF)
                Else
                    dicPrm.Item(recTreeview_00.Level.ToString & "_付替ｺｰﾄﾞ_pdf" & "00") = str付替コード_PDF
                End If
            Else
                If dicPrm.ContainsKey(recTreeview_00.Level.ToString & "_付替ｺｰﾄﾞ_pdf" & "00") = False Then
                    dicPrm.Add(recTreeview_00.Level.ToString & "_付替ｺｰﾄﾞ_pdf" & "00", "")
                Else
                    dicPrm.Item(recTreeview_00.Level.ToString & "_付替ｺｰﾄﾞ_pdf" & "00") = ""
                End If
            End If

            Dim bln明細数 As Boolean = False
            Dim int番号 As Integer = 1
            Dim dicユーザーID As New Dictionary(Of String, String)
            ' Set when two direct children share a user ID. Scanning stops at the first repeat,
            ' and the flag is passed on to 設計書比較_先.
            Dim blnコード重複F As Boolean = False
            For Each recTreeview_01 In recTreeview_00.Children
                With recTreeview_01
                    If dicユーザーID.ContainsKey(lstU000_U040_Kijyun_00(recTreeview_01.RecNo).U040_A004_ユーザーID) = True Then
                        blnコード重複F = True
                        Exit For
                    Else
                        dicユーザーID.Add(lstU000_U040_Kijyun_00(recTreeview_01.RecNo).U040_A004_ユーザーID, "")
                    End If
                End With
            Next


            For Each recTreeview_01 In recTreeview_00.Children
                With recTreeview_01

                    If recTreeview_00.Level = 1 Then
                        ' At the top level, progress fills 80% to 100% across the children. With 5
                        ' children, the 2nd gives 80 + 2/5 × 0.2 × 100 = 88.
                        RaiseEvent ProgressBaer_changed(CInt(80 + (int番号 / recTreeview_00.Children.Count * 0.2 * 100)), CInt(80 + (int番号 / recTreeview_00.Children.Count * 0.2 * 100)).ToString & "% 照合 " & int番号.ToString & "/" & recTreeview_00.Children.Count.ToString)
                    End If


                    ' Leaf children skip the recursion and go straight to the per-mode comparison
                    ' below.
                    Dim int子Count As Integer = .Children.Count
                    If .Children.Count > 0 Then

                        ' A "×" in a child's 比較 is copied up to this node. In 発注図書 mode, a child
                        ' whose subtree returned True is counted but not compared here.
                        If 設計書比較_元_sub(strMode, recTreeview_01, lstTreeview_01, lstU000_U040_Kijyun_00, lstU000_U040_Kijyun_01, dicPrm) = True Then
                            If mySkString.PrmGet(recTreeview_01.Item, "比較") = "×" Then
                                recTreeview_00.Item = mySkString.PrmSet(recTreeview_00.Item, "比較=×")
                            End If
                            ' Only 発注図書 skips the child here. In 積上 mode the child is still
                            ' compared after its subtree has been walked.
                            If strMode <> "積上" Then
                                int番号 += 1
                                Continue For
                            End If
                        End If
                    End If

                    If strMode = "積上" Then
                        ' bln明細数 is cleared before each child, so after the loop it holds the
                        ' result for the last child compared only.
                        bln明細数 = False
                        設計書比較_先(strMode, recTreeview_00, recTreeview_01, lstTreeview_01, lstU000_U040_Kijyun_00, lstU000_U040_Kijyun_01, dicPrm, bln明細数, blnコード重複F)
                    Else

                    End If
                    int番号 += 1
                End With
            Next

            ' In 発注図書 mode the node itself is passed as both parent and current node, once, after
            ' its children are done.
            If strMode = "発注図書" And recTreeview_00.Children.Count > 0 Then
                bln明細数 = False
                設計書比較_先(strMode, recTreeview_00, recTreeview_00, lstTreeview_01, lstU000_U040_Kijyun_00, lstU000_U040_Kijyun_01, dicPrm, bln明細数, blnコード重複F)
            End If

            ' The flag only becomes True through 設計書比較_先's ByRef argument. A node with no children
            ' therefore always gets 明細数=×.
            If bln明細数 = False Then
                recTreeview_00.Item = mySkString.PrmSet(recTreeview_00.Item, "明細数=×")
            End If

            Trace.WriteLine("  " & recTreeview_00.Text)
            If strMode = "発注図書" Then

            End If

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' The message is written to both the event log and the file log before returning
            ' False.
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Searches the given nodes of the other tree for a match for recTreeview_00, handing each node
    ''' that has children to 設計書比較_先_sub. bln照合F is passed by reference and returns to the caller as
    ''' its 明細数 flag.
    ''' </summary>
    Private Function 設計書比較_先(strMode As String, ByRef recParent_Treeview_00 As TreeView_Model, ByRef recTreeview_00 As TreeView_Model, ByRef lstTreeview_01_Chiled As List(Of TreeView_Model), lstU000_U040_Kijyun_00 As List(Of Row_U000_U040), lstU000_U040_Kijyun_01 As List(Of Row_U000_U040), ByRef dicPrm As Dictionary(Of String, Object), ByRef bln照合F As Boolean, blnコード重複F As Boolean) As Boolean      ' 設計書で比較があった場合リターン(True)
        Try
            Dim mySkString As New SkStringData
            For Each recTreeview_01 In lstTreeview_01_Chiled
                If recTreeview_01.Children.Count > 0 Then

                    ' In 発注図書 mode the first hit ends the search, while 積上 keeps going through
                    ' every node.
                    If 設計書比較_先_sub(strMode, recParent_Treeview_00, recTreeview_00, recTreeview_01, lstU000_U040_Kijyun_00, lstU000_U040_Kijyun_01, dicPrm, bln照合F, blnコード重複F) = True Then
                        If strMode <> "積上" Then
                            Return True
                        End If
                    End If
                End If
            Next
            ' 積上 always returns False after the loop. 発注図書 returns True whether or not any node
            ' matched, and True is also returned after an exception.
            If strMode = "積上" Then
                Return False
            End If
            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return True
        End Try
    End Function
    ''' <summary>
    ''' Picks the code a row is compared by and also writes it to str編集Code_W. A non-blank ｺｰﾄﾞ_編集
    ''' option wins. Otherwise the カウントID is used when gbln突合ID使用 is on and 区分 is "A" or "C". In
    ''' every other case the 明細ID is used.
    ''' </summary>
    Public Function 比較コード取得(intRec As Integer, lstU000_U040_Kijyun As List(Of Row_U000_U040), ByRef str編集Code_W As String) As String
        Try
            Dim mySkString As New SkStringData
            Dim str付替コード_PDF As String = mySkString.PrmGet(lstU000_U040_Kijyun(intRec).U040_M900_M_予備2, "付替ｺｰﾄﾞ_pdf")


            '比較コード・比較レベル
            '②行編集参照
            Dim strコード編集 As String = mySkString.PrmGet(lstU000_U040_Kijyun(intRec).U040_M900_M_予備2, "ｺｰﾄﾞ_編集")

            '①比較コード
            Dim str比較コード As String = ""
            If gbln突合ID使用 = False Then
                str比較コード = lstU000_U040_Kijyun(intRec).U040_A001_明細ID       '①

            Else
                ' For example, 区分 "B" never uses the カウントID, and 区分 "A" with a blank カウントID falls
                ' back to the 明細ID below.
                If lstU000_U040_Kijyun(intRec).U040_A006_区分 = "A" OrElse lstU000_U040_Kijyun(intRec).U040_A006_区分 = "C" Then
                    str比較コード = lstU000_U040_Kijyun(intRec).U040_A000_カウントID
                End If

                If String.IsNullOrWhiteSpace(str比較コード) Then
                    str比較コード = lstU000_U040_Kijyun(intRec).U040_A001_明細ID
                End If

            End If

            '編集コード事前チェック
            If String.IsNullOrWhiteSpace(strコード編集) = False Then
                ' This step runs last, so an edited code replaces whichever ID was chosen above.
                str比較コード = strコード編集
            End If

            str編集Code_W = str比較コード

            Return str比較コード
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' After logging, an empty string is returned, and the 積上 key then uses it as its code.
            Return ""
        End Try
    End Function
End Class
