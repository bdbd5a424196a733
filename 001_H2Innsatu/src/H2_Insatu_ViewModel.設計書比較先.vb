' Compares two estimate trees and marks their differences on the tree nodes. A recursive function
' searches the descendants of a node in the second tree (01) for the counterpart of a node in the
' first tree (00). In "積上" mode nodes are matched by comparison code and hierarchy row; in "発注図書"
' mode they are matched by the user IDs of the upper levels. The shared dicPrm dictionary holds
' the path of both trees per level ("<level>_コード00/01", "<level>_内訳コード00/01",
' "<level>_付替ｺｰﾄﾞ_pdf00/01") and the "チェック_比較項目" selection, and the 00-side keys must already be
' present. Results are written back as key=value entries such as "比較=×" into each node's Item
' string through SkStringData.PrmSet.
Option Explicit On

Imports System.Data.SqlClient

Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Imports SkClasses.Common
Imports SkClasses.WPF
Imports SkClasses.WPF.Printer

Imports H2Classes.Const
Imports H2Classes.Model
Imports H2Classes.ViewModel

Imports skClasses.WPF.Gakusyu
Imports H2Classes.WPF.Design
Imports SkClasses.Win

Partial Public Class H2_Insatu_ViewModel : Implements System.ComponentModel.INotifyPropertyChanged, System.IDisposable
    ''' <summary>
    ''' Returns True once a counterpart for recTreeview_00 has been handled among recTreeview_01's
    ''' descendants, or after an exception has been logged. Returns False when no child matched or,
    ''' in 積上 mode, when the stored path codes of the two trees already differ. bln照合F is set to
    ''' True whenever a same-level node passes the code or line test and is never reset here.
    ''' blnコード重複F switches the same-position test from code equality to equal Line values.
    ''' </summary>
    Private Function 設計書比較_先_sub(strMode As String,
                                     ByRef recParent_Treeview_00 As TreeView_Model,
                                     ByRef recTreeview_00 As TreeView_Model,
                                     ByRef recTreeview_01 As TreeView_Model,
                                     lstU000_U040_Kijyun_00 As List(Of Row_U000_U040),
                                     lstU000_U040_Kijyun_01 As List(Of Row_U000_U040),
                                     ByRef dicPrm As Generic.Dictionary(Of String, Object),
                                     ByRef bln照合F As Boolean, blnコード重複F As Boolean) As Boolean

        ' Any dicPrm lookup of a key that is absent, any null .Value and any out-of-range RecNo
        ' throws and ends in the catch at the bottom.
        Try
            Dim dicFor As New SkClasses.Common.Dictionary
            ' oP reads single values out of the parameter strings with PrmGet and writes key=value
            ' pairs back into them with PrmSet.
            Dim oP As New SkClasses.Common.SkStringMath.SkStringData
            Dim strハイフン00 As String = ""
            Dim strハイフン01 As String = ""
            ' In 発注図書 mode the path key for this node's level holds its A004 user ID at levels up
            ' to 4 and an empty string deeper. Below level 4 every node therefore looks alike, and
            ' only the upper levels decide the match.
            If strMode = "発注図書" Then
                strハイフン01 = "_内訳コード01"
                If recTreeview_01.Level <= 4 Then
                    ' Each add-or-overwrite pair tests ContainsKey first because Dictionary.Add
                    ' throws on a key that already exists.
                    If Not dicPrm.ContainsKey(recTreeview_01.Level & strハイフン01) Then
                        dicPrm.Add(recTreeview_01.Level & strハイフン01, lstU000_U040_Kijyun_01(recTreeview_01.RecNo).U040_A004_ユーザーID)
                    Else
                        dicPrm(recTreeview_01.Level & strハイフン01) = lstU000_U040_Kijyun_01(recTreeview_01.RecNo).U040_A004_ユーザーID
                    End If
                Else
                    If Not dicPrm.ContainsKey(recTreeview_01.Level & strハイフン01) Then
                        dicPrm.Add(recTreeview_01.Level & strハイフン01, "")
                    Else
                        dicPrm(recTreeview_01.Level & strハイフン01) = ""
                    End If
                End If
            ElseIf strMode = "積上" Then
                ' 積上 stores "code<Tab>row" for this level; for example, code A01 with hierarchy
                ' row 3 becomes "A01" & vbTab & "3". The path check right after the 付替 step
                ' compares the whole string, while the per-child check compares only the part
                ' before the tab.
                strハイフン01 = "_コード01"
                Dim ix As Integer = recTreeview_01.RecNo
                Dim strレベルコード_移動先 As String = 比較コード取得(ix, lstU000_U040_Kijyun_01, "")
                ' U000_L003_設計書階層行 is read through .Value, so a row without a value here throws
                ' into the catch.
                Dim myint01 As Integer = lstU000_U040_Kijyun_01(ix).U000_L003_設計書階層行.Value
                If Not dicPrm.ContainsKey(recTreeview_01.Level & strハイフン01) Then
                    dicPrm.Add(recTreeview_01.Level & strハイフン01, strレベルコード_移動先 & vbTab & myint01)
                Else
                    dicPrm(recTreeview_01.Level & strハイフン01) = strレベルコード_移動先 & vbTab & myint01
                End If
                ' The current level's key was just stored, so the ContainsKey test is true on
                ' every pass and the indexer assignment runs. That assignment adds or blanks the
                ' keys for levels Level+1 through 10, so codes left over from an earlier, deeper
                ' visit cannot enter a later comparison.
                For Lv = recTreeview_01.Level + 1 To 10
                    If Not dicPrm.ContainsKey(recTreeview_01.Level & strハイフン01) Then
                        dicPrm.Add(Lv & strハイフン01, "")
                    Else
                        dicPrm(Lv & strハイフン01) = ""
                    End If
                Next
            End If
            ' The 付替 code is taken from the row's 予備2 parameter string; a blank value is stored as
            ' "" so the level always has a key to compare.
            Dim s付替 As String = oP.PrmGet(lstU000_U040_Kijyun_01(recTreeview_01.RecNo).U040_M900_M_予備2, "付替ｺｰﾄﾞ_pdf")
            If Not String.IsNullOrWhiteSpace(s付替) Then
                If Not dicPrm.ContainsKey(recTreeview_01.Level & "_付替ｺｰﾄﾞ_pdf01") Then
                    dicPrm.Add(recTreeview_01.Level & "_付替ｺｰﾄﾞ_pdf01", s付替)
                Else
                    dicPrm(recTreeview_01.Level & "_付替ｺｰﾄﾞ_pdf01") = s付替
                End If
            Else
                If Not dicPrm.ContainsKey(recTreeview_01.Level & "_付替ｺｰﾄﾞ_pdf01") Then
                    dicPrm.Add(recTreeview_01.Level & "_付替ｺｰﾄﾞ_pdf01", "")
                Else
                    dicPrm(recTreeview_01.Level & "_付替ｺｰﾄﾞ_pdf01") = ""
                End If
            End If
            ' In 積上 mode every level from 0 to this node must hold the same code and row on both
            ' sides. One difference returns False, and the caller moves on to its next node.
            If strMode = "積上" Then
                strハイフン00 = "_コード00"
                strハイフン01 = "_コード01"
                For Lv = 0 To recTreeview_01.Level
                    If dicPrm(Lv & strハイフン00) <> dicPrm(Lv & strハイフン01) Then
                        Return False
                    End If
                Next
            End If
            ' Each child of recTreeview_01 is tested as the counterpart of recTreeview_00.
            ' bln照合FFF starts True and is cleared by the first failing path or 付替 check.
            For Each oChild_01 As TreeView_Model In recTreeview_01.Children
                Dim bln照合FFF As Boolean = True
                Dim ix00 As Integer
                Dim ix01 As Integer
                Dim strレベルコード_照合元 As String
                Dim strレベルコード_移動先 As String
                If strMode = "積上" Then
                    strハイフン00 = "_コード00"
                    strハイフン01 = "_コード01"
                    For Lv = 0 To recTreeview_01.Level
                        ' Only levels whose 01 key exists take part. Inside this branch the
                        ' ContainsKey comparison is true exactly when the 00 key is missing, and
                        ' that counts as a mismatch.
                        If dicPrm.ContainsKey(Lv & strハイフン01) Then
                            If dicPrm.ContainsKey(Lv & strハイフン00) = Not dicPrm.ContainsKey(Lv & strハイフン01) Then
                                bln照合FFF = False
                                Exit For
                            End If
                            If dicPrm.ContainsKey(Lv & strハイフン01) Then
                                ' Only the code in front of the tab is compared, so a child passes
                                ' even when the hierarchy rows of the two paths differ.
                                If Split(dicPrm(Lv & strハイフン00), vbTab)(0) <> Split(dicPrm(Lv & strハイフン01), vbTab)(0) Then
                                    bln照合FFF = False
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                Else
                    ' In 発注図書 mode the child's own level key is written before the check, so the
                    ' compared path runs down to the child's level rather than stopping at the
                    ' parent's.
                    strハイフン00 = "_内訳コード00"
                    strハイフン01 = "_内訳コード01"

                    If oChild_01.Level <= 4 Then
                        If Not dicPrm.ContainsKey(oChild_01.Level & strハイフン01) Then
                            dicPrm.Add(oChild_01.Level & strハイフン01, lstU000_U040_Kijyun_01(oChild_01.RecNo).U040_A004_ユーザーID)
                        Else
                            dicPrm(oChild_01.Level & strハイフン01) = lstU000_U040_Kijyun_01(oChild_01.RecNo).U040_A004_ユーザーID
                        End If
                    Else
                        If Not dicPrm.ContainsKey(oChild_01.Level & strハイフン01) Then
                            dicPrm.Add(oChild_01.Level & strハイフン01, "")
                        Else
                            dicPrm(oChild_01.Level & strハイフン01) = ""
                        End If
                    End If

                    ' Example: with 内訳コード00 keys for levels 0 to 2 holding U1, U2, U3, a child at
                    ' level 2 passes only if the 01 side holds the same three IDs.
                    For Lv = 0 To oChild_01.Level
                        If dicPrm.ContainsKey(Lv & strハイフン01) Then
                            If dicPrm.ContainsKey(Lv & strハイフン00) = Not dicPrm.ContainsKey(Lv & strハイフン01) Then
                                bln照合FFF = False
                                Exit For
                            End If
                            If dicPrm.ContainsKey(Lv & strハイフン01) Then
                                If dicPrm(Lv & strハイフン00) <> dicPrm(Lv & strハイフン01) Then
                                    bln照合FFF = False
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                End If
                ' The 付替 codes are checked the same way. 積上 uses the keys already stored up to
                ' recTreeview_01's level, while 発注図書 first stores the child's own code and checks
                ' down to the child's level.
                strハイフン00 = "_付替ｺｰﾄﾞ_pdf00"
                strハイフン01 = "_付替ｺｰﾄﾞ_pdf01"
                If strMode = "積上" Then
                    For Lv = 0 To recTreeview_01.Level
                        If dicPrm.ContainsKey(Lv & strハイフン01) Then
                            If dicPrm.ContainsKey(Lv & strハイフン00) = Not dicPrm.ContainsKey(Lv & strハイフン01) Then
                                bln照合FFF = False
                                Exit For
                            End If
                            If dicPrm.ContainsKey(Lv & strハイフン01) Then
                                If dicPrm(Lv & strハイフン00) <> dicPrm(Lv & strハイフン01) Then
                                    bln照合FFF = False
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                Else
                    s付替 = oP.PrmGet(lstU000_U040_Kijyun_01(oChild_01.RecNo).U040_M900_M_予備2, "付替ｺｰﾄﾞ_pdf")
                    If Not String.IsNullOrWhiteSpace(s付替) Then
                        If Not dicPrm.ContainsKey(oChild_01.Level & "_付替ｺｰﾄﾞ_pdf01") Then
                            dicPrm.Add(oChild_01.Level & "_付替ｺｰﾄﾞ_pdf01", s付替)
                        Else
                            dicPrm(oChild_01.Level & "_付替ｺｰﾄﾞ_pdf01") = s付替
                        End If
                    Else
                        If Not dicPrm.ContainsKey(oChild_01.Level & "_付替ｺｰﾄﾞ_pdf01") Then
                            dicPrm.Add(oChild_01.Level & "_付替ｺｰﾄﾞ_pdf01", "")
                        Else
                            dicPrm(oChild_01.Level & "_付替ｺｰﾄﾞ_pdf01") = ""
                        End If
                    End If
                    Dim bln付替 As Boolean = True
                    For Lv = 0 To oChild_01.Level
                        If dicPrm.ContainsKey(Lv & strハイフン01) Then
                            If dicPrm.ContainsKey(Lv & strハイフン00) = Not dicPrm.ContainsKey(Lv & strハイフン01) Then
                                bln照合FFF = False
                                Exit For
                            End If
                            If dicPrm.ContainsKey(Lv & strハイフン01) Then
                                If dicPrm(Lv & strハイフン00) <> dicPrm(Lv & strハイフン01) Then
                                    bln照合FFF = False
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                    If Not bln付替 Then
                        bln照合FFF = False
                    End If
                End If
                ' A child that passed the path checks is compared with recTreeview_00 using the
                ' comparison codes of both rows.
                If bln照合FFF Then
                    ix00 = recTreeview_00.RecNo
                    ix01 = oChild_01.RecNo
                    strレベルコード_照合元 = 比較コード取得(ix00, lstU000_U040_Kijyun_00, "")
                    strレベルコード_移動先 = 比較コード取得(ix01, lstU000_U040_Kijyun_01, "")

                    ' Same level as the 00 node: the detailed field checks run only when the child
                    ' sits in the same position.
                    If oChild_01.Level = recTreeview_00.Level Then

                        '同じ位置
                        Dim strChk As String = ""
                        If (Not blnコード重複F AndAlso strレベルコード_照合元 = strレベルコード_移動先) OrElse (blnコード重複F AndAlso recTreeview_00.Line = oChild_01.Line) Then
                            bln照合F = True
                            ' Each check runs only when the チェック_比較項目 value contains the check
                            ' name. The call is late-bound because dicPrm stores Object values.
                            If dicPrm("チェック_比較項目").contains("明細数") = True Then
                                Dim int00 As Integer = 0
                                Dim int01 As Integer = 0
                                Dim int02 As Integer = 0
                                Dim int03 As Integer = 0
                                ' Counts the detail children on the 00 side. int00 counts the rows
                                ' that are kept, and int02 counts the kept rows that have children
                                ' of their own.
                                For Each o As TreeView_Model In recTreeview_00.Children
                                    ' The unit is normalised before the test. For example, "(式)"
                                    ' is widened to "（式）", each bracket becomes a space that the
                                    ' next StrConv widens to a full-width space, and Trim removes
                                    ' those spaces, leaving "式".
                                    Dim strTest As String = StrConv(lstU000_U040_Kijyun_00(o.RecNo).U040_A014_単位, VbStrConv.Wide)
                                    strTest = Replace(StrConv(strTest, VbStrConv.Wide), "（", " ")
                                    strTest = Replace(StrConv(strTest, VbStrConv.Wide), "）", " ")
                                    strTest = strTest.Trim
                                    ' "式％".Contains is true for "式", "％", "式％" and also for an
                                    ' empty unit. Lines with such a unit whose text contains 諸雑費
                                    ' or その他 are left out of both counts.
                                    If "式％".Contains(strTest) AndAlso (o.Text.Contains("諸雑費") Or o.Text.Contains("その他")) Then
                                    Else
                                        ' Rows with 区分 "W" or a 明細ID starting with "D08J" are not
                                        ' counted either.
                                        If lstU000_U040_Kijyun_00(o.RecNo).U040_A006_区分 <> "W" AndAlso lstU000_U040_Kijyun_00(o.RecNo).U040_A001_明細ID.StartsWith("D08J") = False Then
                                            If o.Children.Count > 0 Then
                                                int02 += 1
                                            End If
                                            int00 += 1
                                        End If
                                    End If
                                Next
                                ' Counts the 01 side with the same rules into int01 and int03, so
                                ' the two totals can be compared like for like.
                                For Each o As TreeView_Model In oChild_01.Children
                                    Dim strTest As String = StrConv(lstU000_U040_Kijyun_01(o.RecNo).U040_A014_単位, VbStrConv.Wide)
                                    strTest = Replace(StrConv(strTest, VbStrConv.Wide), "（", " ")
                                    strTest = Replace(StrConv(strTest, VbStrConv.Wide), "）", " ")
                                    strTest = strTest.Trim
                                    If "式％".Contains(strTest) AndAlso (o.Text.Contains("諸雑費") Or o.Text.Contains("その他")) Then
                                    Else
                                        If lstU000_U040_Kijyun_01(o.RecNo).U040_A006_区分 <> "W" AndAlso lstU000_U040_Kijyun_01(o.RecNo).U040_A001_明細ID.StartsWith("D08J") = False Then
                                            If o.Children.Count > 0 Then
                                                int03 += 1
                                            End If
                                            int01 += 1
                                        End If
                                    End If
                                Next
                                ' Example: 00 has 5 children with 4 counted and 01 has 6 with 5
                                ' counted, which records "明細数=×:5(4)⇔6(5)" on recTreeview_00.
                                If int00 <> int01 Then
                                    recTreeview_00.Item = oP.PrmSet(recTreeview_00.Item, "明細数=×:" & recTreeview_00.Children.Count & "(" & int00 & ")" & "⇔" & oChild_01.Children.Count & "(" & int01 & ")")
                                    strChk = "×"
                                End If
                                ' The message carries only the number of counted children that
                                ' have children of their own on each side.
                                If int02 <> int03 Then
                                    recTreeview_00.Item = oP.PrmSet(recTreeview_00.Item, "明細の内訳数=×:明細の内訳行数計:" & int02 & "⇔" & int03)
                                    strChk = "×"
                                End If
                            End If
                            ' Names and specs are compared only when both rows are 区分 "A". Each
                            ' side is passed as name and spec joined by a space, and the result is
                            ' reported against recParent_Treeview_00.
                            If dicPrm("チェック_比較項目").contains("名規") = True Then
                                If lstU000_U040_Kijyun_01(ix01).U040_A006_区分 = "A" And lstU000_U040_Kijyun_00(ix00).U040_A006_区分 = "A" Then
                                    Dim s名称_A As String = lstU000_U040_Kijyun_00(ix00).U040_A011_名称
                                    Dim s名称_B As String = lstU000_U040_Kijyun_01(ix01).U040_A011_名称
                                    Dim s規格_A As String = lstU000_U040_Kijyun_00(ix00).U040_A012_規格
                                    Dim s規格_B As String = lstU000_U040_Kijyun_01(ix01).U040_A012_規格
                                    設計書比較_先_sub_相違箇所(strMode, recParent_Treeview_00, oChild_01, "名規", s名称_A & " " & s規格_A, s名称_B & " " & s規格_B, strChk)
                                End If
                            End If
                            ' In 積上 mode both quantities always go to 設計書比較_先_sub_相違箇所. In 発注図書
                            ' mode they go there only when C010 differs and the 01 row's C050 also
                            ' differs from the 00 C010; for example, 10 against 12 with a C050 of
                            ' 10 is accepted.
                            If dicPrm("チェック_比較項目").contains("数量") = True Then
                                If strMode = "積上" Then
                                    設計書比較_先_sub_相違箇所(strMode, recParent_Treeview_00, oChild_01, "数量", lstU000_U040_Kijyun_00(ix00).U040_C010_数量.ToString, lstU000_U040_Kijyun_01(ix01).U040_C010_数量.ToString, strChk)
                                Else
                                    If lstU000_U040_Kijyun_00(ix00).U040_C010_数量 = lstU000_U040_Kijyun_01(ix01).U040_C010_数量 Then
                                    Else
                                        If lstU000_U040_Kijyun_01(ix01).U040_C050_総括表用数量 = lstU000_U040_Kijyun_00(ix00).U040_C010_数量 Then
                                        Else
                                            設計書比較_先_sub_相違箇所(strMode, recParent_Treeview_00, oChild_01, "数量", lstU000_U040_Kijyun_00(ix00).U040_C010_数量.ToString, lstU000_U040_Kijyun_01(ix01).U040_C010_数量.ToString, strChk)
                                        End If
                                    End If
                                End If
                            End If
                            ' 単価, 金額 and the three 明細 flags are reported against recTreeview_00,
                            ' while the other checks use recParent_Treeview_00.
                            If dicPrm("チェック_比較項目").contains("単価") = True Then
                                設計書比較_先_sub_相違箇所(strMode, recTreeview_00, oChild_01, "単価", lstU000_U040_Kijyun_00(ix00).U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる.ToString, lstU000_U040_Kijyun_01(ix01).U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる.ToString, strChk)
                            End If
                            If dicPrm("チェック_比較項目").contains("金額") = True Then
                                設計書比較_先_sub_相違箇所(strMode, recTreeview_00, oChild_01, "金額", lstU000_U040_Kijyun_00(ix00).U040_C012_金額.ToString, lstU000_U040_Kijyun_01(ix01).U040_C012_金額.ToString, strChk)
                            End If
                            If dicPrm("チェック_比較項目").contains("共通仮設費_明細") = True Then
                                設計書比較_先_sub_相違箇所(strMode, recTreeview_00, oChild_01, "共通仮設費_明細", lstU000_U040_Kijyun_00(ix00).U040_I033_共通仮設費_明細の設定_対象にする_対象にしない.Value, lstU000_U040_Kijyun_01(ix01).U040_I033_共通仮設費_明細の設定_対象にする_対象にしない.Value, strChk)
                            End If
                            If dicPrm("チェック_比較項目").contains("現場管理費_明細") = True Then
                                設計書比較_先_sub_相違箇所(strMode, recTreeview_00, oChild_01, "現場管理費_明細", lstU000_U040_Kijyun_00(ix00).U040_I034_現場管理費_明細の設定_対象にする_対象にしない.Value, lstU000_U040_Kijyun_01(ix01).U040_I034_現場管理費_明細の設定_対象にする_対象にしない.Value, strChk)
                            End If
                            If dicPrm("チェック_比較項目").contains("一般管理費_明細") = True Then
                                設計書比較_先_sub_相違箇所(strMode, recTreeview_00, oChild_01, "一般管理費_明細", lstU000_U040_Kijyun_00(ix00).U040_I035_一般管理費_明細の設定_対象にする_対象にしない.Value, lstU000_U040_Kijyun_01(ix01).U040_I035_一般管理費_明細の設定_対象にする_対象にしない.Value, strChk)
                            End If
                            ' One selection, 明細ユーザー集計, covers the whole group of aggregation,
                            ' labour, machine and overhead settings below.
                            If dicPrm("チェック_比較項目").contains("明細ユーザー集計") = True Then
                                設計書比較_先_sub_相違箇所(strMode, recParent_Treeview_00, oChild_01, "明細ユーザー集計", lstU000_U040_Kijyun_00(ix00).U040_A040_明細ユーザー集計区分, lstU000_U040_Kijyun_01(ix01).U040_A040_明細ユーザー集計区分, strChk)
                                設計書比較_先_sub_相違箇所(strMode, recParent_Treeview_00, oChild_01, "労務費一括割り増し", lstU000_U040_Kijyun_00(ix00).U040_M033_労務費一括割増, lstU000_U040_Kijyun_01(ix01).U040_M033_労務費一括割増, strChk)
                                設計書比較_先_sub_相違箇所(strMode, recParent_Treeview_00, oChild_01, "労務補正_時間外", lstU000_U040_Kijyun_00(ix00).U040_C030_労務補正_時間外.Value, lstU000_U040_Kijyun_01(ix01).U040_C030_労務補正_時間外.Value, strChk)
                                設計書比較_先_sub_相違箇所(strMode, recParent_Treeview_00, oChild_01, "労務補正_深夜", lstU000_U040_Kijyun_00(ix00).U040_C031_労務補正_深夜.Value, lstU000_U040_Kijyun_01(ix01).U040_C031_労務補正_深夜.Value, strChk)
                                設計書比較_先_sub_相違箇所(strMode, recParent_Treeview_00, oChild_01, "労務補正_休日", lstU000_U040_Kijyun_00(ix00).U040_C032_労務補正_休日.Value, lstU000_U040_Kijyun_01(ix01).U040_C032_労務補正_休日.Value, strChk)
                                設計書比較_先_sub_相違箇所(strMode, recParent_Treeview_00, oChild_01, "機械損料一括補正", lstU000_U040_Kijyun_00(ix00).U040_M034_機械損料一括補正, lstU000_U040_Kijyun_01(ix01).U040_M034_機械損料一括補正, strChk)
                                設計書比較_先_sub_相違箇所(strMode, recParent_Treeview_00, oChild_01, "船舶供用係数", lstU000_U040_Kijyun_00(ix00).U040_M030_船舶供用係数, lstU000_U040_Kijyun_01(ix01).U040_M030_船舶供用係数, strChk)
                                設計書比較_先_sub_相違箇所(strMode, recParent_Treeview_00, oChild_01, "共通仮設費_設定", lstU000_U040_Kijyun_00(ix00).U040_I024_共通仮設費_設定する_しない.Value, lstU000_U040_Kijyun_01(ix01).U040_I024_共通仮設費_設定する_しない.Value, strChk)
                                設計書比較_先_sub_相違箇所(strMode, recParent_Treeview_00, oChild_01, "現場管理費_設定", lstU000_U040_Kijyun_00(ix00).U040_I025_現場管理費_設定する_しない.Value, lstU000_U040_Kijyun_01(ix01).U040_I025_現場管理費_設定する_しない.Value, strChk)
                                設計書比較_先_sub_相違箇所(strMode, recParent_Treeview_00, oChild_01, "一般管理費_設定", lstU000_U040_Kijyun_00(ix00).U040_I026_一般管理費_設定する_しない.Value, lstU000_U040_Kijyun_01(ix01).U040_I026_一般管理費_設定する_しない.Value, strChk)
                            End If
                            ' The 施工P条件 check reads only the 01 row's 条件チェック text. Any non-blank
                            ' text without "正しく" is recorded as the error message unchanged.
                            If dicPrm("チェック_比較項目").contains("施工P条件") = True Then
                                Dim strItem = oP.PrmGet(lstU000_U040_Kijyun_01(ix01).U040_M900_M_予備2, "条件チェック")
                                If Not String.IsNullOrWhiteSpace(strItem) AndAlso strItem.Contains("正しく") = False Then
                                    recTreeview_00.Item = oP.PrmSet(recTreeview_00.Item, "施工P条件=×:" & strItem)
                                    strChk = "×"
                                End If
                            End If
                            ' The 条件選択情報 strings of both rows are compared entry by entry whenever
                            ' either one is non-blank.
                            Dim s積算条件Aaa As String = oP.PrmGet(lstU000_U040_Kijyun_00(ix00).U040_M900_M_予備2, "条件選択情報")
                            Dim s積算条件Bbb As String = oP.PrmGet(lstU000_U040_Kijyun_01(ix01).U040_M900_M_予備2, "条件選択情報")
                            If Not String.IsNullOrWhiteSpace(s積算条件Aaa) OrElse Not String.IsNullOrWhiteSpace(s積算条件Bbb) Then
                                Dim dicA As New Dictionary(Of String, String)
                                Dim dicB As New Dictionary(Of String, String)
                                ' Split with a multi-character delimiter splits on the whole
                                ' string. For example, "A[_]1[:]B[_]2" gives A→1 and B→2, and an
                                ' entry without exactly one "[_]" is ignored. A repeated key makes
                                ' Add throw into the catch.
                                For Each s As String In Split(s積算条件Aaa, "[:]")
                                    If Split(s, "[_]").Count = 2 Then
                                        dicA.Add(Split(s, "[_]")(0).Trim, Split(s, "[_]")(1).Trim)
                                    End If
                                Next
                                For Each s As String In Split(s積算条件Bbb, "[:]")
                                    If Split(s, "[_]").Count = 2 Then
                                        dicB.Add(Split(s, "[_]")(0).Trim, Split(s, "[_]")(1).Trim)
                                    End If
                                Next
                                ' Messages pile up under 条件選択: the first becomes "×:条件名「A」1⇔2",
                                ' and later ones are appended after a space to the text already
                                ' stored on recTreeview_00.
                                For Each item As KeyValuePair(Of String, String) In dicA
                                    If dicB.ContainsKey(item.Key) Then
                                        If dicA(item.Key) <> dicB(item.Key) Then
                                            Dim s積算条件_エラー As String = oP.PrmGet(recTreeview_00.Item, "条件選択")
                                            If Not String.IsNullOrWhiteSpace(s積算条件_エラー) Then
                                                s積算条件_エラー &= " " & "条件名「" & item.Key & "」" & dicA(item.Key) & "⇔" & dicB(item.Key)
                                            Else
                                                s積算条件_エラー &= "×:条件名「" & item.Key & "」" & dicA(item.Key) & "⇔" & dicB(item.Key)
                                            End If
                                            recTreeview_00.Item = oP.PrmSet(recTreeview_00.Item, "条件選択=" & s積算条件_エラー)
                                            strChk = "×"
                                        End If
                                        ' Each key already checked is removed from dicB, which
                                        ' leaves only keys that dicA does not have for the loop
                                        ' that follows.
                                        dicB.Remove(item.Key)
                                    End If
                                Next
                                For Each item As KeyValuePair(Of String, String) In dicB
                                    If dicA.ContainsKey(item.Key) Then
                                        If dicA(item.Key) = dicB(item.Key) Then
                                        Else
                                            Dim s積算条件_エラー As String = oP.PrmGet(recTreeview_00.Item, "条件選択")
                                            If Not String.IsNullOrWhiteSpace(s積算条件_エラー) Then
                                                s積算条件_エラー &= " " & item.Key & "->" & dicA(item.Key) & "⇔" & dicB(item.Key)
                                            Else
                                                s積算条件_エラー &= "×:" & item.Key & "->" & dicA(item.Key) & "⇔" & dicB(item.Key)
                                            End If
                                            recTreeview_00.Item = oP.PrmSet(recTreeview_00.Item, "条件選択=" & s積算条件_エラー)
                                            strChk = "×"
                                        End If
                                    End If
                                Next
                            End If
                            ' Once any check has produced ×, the mark goes onto recTreeview_00 and
                            ' the parent. In 積上 mode it also goes onto the child and
                            ' recTreeview_01 so both trees show it.
                            If strChk = "×" Then
                                recTreeview_00.Item = oP.PrmSet(recTreeview_00.Item, "比較=" & strChk)
                                If strMode = "積上" Then
                                    oChild_01.Item = oP.PrmSet(oChild_01.Item, "比較=" & strChk)
                                    recTreeview_01.Item = oP.PrmSet(recTreeview_01.Item, "比較=" & strChk)
                                End If
                                recParent_Treeview_00.Item = oP.PrmSet(recParent_Treeview_00.Item, "比較=" & strChk)
                                ' A MessageBox is shown whenever the parent's Item carries 数量=×.
                                If oP.PrmGet(recParent_Treeview_00.Item, "数量") = "×" Then
                                    System.Windows.MessageBox.Show("数量")
                                End If
                            End If

                        End If
                    End If

                    ' In 発注図書 mode the descent below runs only when the child is at another level
                    ' or its code differs, and a same-level code match goes to 比較_発注図書_積算. In 積上
                    ' mode a same-level child with a different code is passed over, and the inner
                    ' test is always true.
                    If strMode <> "積上" OrElse oChild_01.Level <> recTreeview_00.Level OrElse strレベルコード_照合元 = strレベルコード_移動先 Then
                        If strMode = "積上" Or (Not oChild_01.Level = recTreeview_00.Level Or strレベルコード_照合元 <> strレベルコード_移動先) Then
                            ' A child with children is searched recursively as the new 01 node
                            ' against the same 00 node, so the counterpart can be found at any
                            ' depth.
                            If oChild_01.Children.Count > 0 Then
                                If 設計書比較_先_sub(strMode, recParent_Treeview_00, recTreeview_00, oChild_01, lstU000_U040_Kijyun_00, lstU000_U040_Kijyun_01, dicPrm, bln照合F, blnコード重複F) Then
                                    ' After the recursion, 積上 moves on to the next sibling in
                                    ' every case and lifts a × on the child up to recTreeview_01.
                                    ' 発注図書 returns True only when the recursion found the match.
                                    If strMode = "積上" Then
                                        If oP.PrmGet(oChild_01.Item, "比較") = "×" Then
                                            recTreeview_01.Item = oP.PrmSet(recTreeview_01.Item, "比較=×")
                                        End If
                                        Continue For
                                    ElseIf strMode = "発注図書" Then
                                        Return True
                                    End If
                                Else
                                    If strMode = "積上" Then
                                        If oP.PrmGet(oChild_01.Item, "比較") = "×" Then
                                            recTreeview_01.Item = oP.PrmSet(recTreeview_01.Item, "比較=×")
                                        End If
                                        Continue For
                                    ElseIf strMode = "発注図書" Then
                                        Continue For
                                    End If
                                End If
                            Else
                                ' A leaf is skipped in 発注図書 mode; in 積上 mode it falls through to
                                ' the leaf comparison below.
                                If strMode = "発注図書" Then
                                    Continue For
                                End If
                            End If
                        End If

                        ' The 積上 leaf comparison matches recParent_Treeview_00 against
                        ' recTreeview_01 by name, spec and unit, and recTreeview_00 against the
                        ' child by their ｺｰﾄﾞ_編集 codes.
                        If strMode = "積上" Then
                            Dim s名称_00 As String = lstU000_U040_Kijyun_00(recParent_Treeview_00.RecNo).U040_A011_名称
                            Dim s名称_01 As String = lstU000_U040_Kijyun_01(recTreeview_01.RecNo).U040_A011_名称
                            Dim s規格_00 As String = lstU000_U040_Kijyun_00(recParent_Treeview_00.RecNo).U040_A012_規格
                            Dim s規格_01 As String = lstU000_U040_Kijyun_01(recTreeview_01.RecNo).U040_A012_規格
                            Dim s単位_00 As String = lstU000_U040_Kijyun_00(recParent_Treeview_00.RecNo).U040_A014_単位
                            Dim s単位_01 As String = lstU000_U040_Kijyun_01(recTreeview_01.RecNo).U040_A014_単位
                            Dim sコード_00 As String = oP.PrmGet(lstU000_U040_Kijyun_00(recTreeview_00.RecNo).U040_M900_M_予備2, "ｺｰﾄﾞ_編集")
                            Dim sコード_01 As String = oP.PrmGet(lstU000_U040_Kijyun_01(oChild_01.RecNo).U040_M900_M_予備2, "ｺｰﾄﾞ_編集")
                            ' Each name, spec and unit is replaced by its 編集 value only when
                            ' get編集_名称規格単位_取得 returns non-blank text.
                            If Not String.IsNullOrWhiteSpace(get編集_名称規格単位_取得("名称_編集", lstU000_U040_Kijyun_00(recParent_Treeview_00.RecNo).U040_M900_M_予備2)) Then
                                s名称_00 = get編集_名称規格単位_取得("名称_編集", lstU000_U040_Kijyun_00(recParent_Treeview_00.RecNo).U040_M900_M_予備2)
                            End If
                            If Not String.IsNullOrWhiteSpace(get編集_名称規格単位_取得("名称_編集", lstU000_U040_Kijyun_01(recTreeview_01.RecNo).U040_M900_M_予備2)) Then
                                s名称_01 = get編集_名称規格単位_取得("名称_編集", lstU000_U040_Kijyun_01(recTreeview_01.RecNo).U040_M900_M_予備2)
                            End If
                            If Not String.IsNullOrWhiteSpace(get編集_名称規格単位_取得("規格_編集", lstU000_U040_Kijyun_00(recParent_Treeview_00.RecNo).U040_M900_M_予備2)) Then
                                s規格_00 = get編集_名称規格単位_取得("規格_編集", lstU000_U040_Kijyun_00(recParent_Treeview_00.RecNo).U040_M900_M_予備2)
                            End If
                            If Not String.IsNullOrWhiteSpace(get編集_名称規格単位_取得("規格_編集", lstU000_U040_Kijyun_01(recTreeview_01.RecNo).U040_M900_M_予備2)) Then
                                s規格_01 = get編集_名称規格単位_取得("規格_編集", lstU000_U040_Kijyun_01(recTreeview_01.RecNo).U040_M900_M_予備2)
                            End If
                            If Not String.IsNullOrWhiteSpace(get編集_名称規格単位_取得("単位_編集", lstU000_U040_Kijyun_00(recParent_Treeview_00.RecNo).U040_M900_M_予備2)) Then
                                s単位_00 = get編集_名称規格単位_取得("単位_編集", lstU000_U040_Kijyun_00(recParent_Treeview_00.RecNo).U040_M900_M_予備2)
                            End If
                            If Not String.IsNullOrWhiteSpace(get編集_名称規格単位_取得("単位_編集", lstU000_U040_Kijyun_01(recTreeview_01.RecNo).U040_M900_M_予備2)) Then
                                s単位_01 = get編集_名称規格単位_取得("単位_編集", lstU000_U040_Kijyun_01(recTreeview_01.RecNo).U040_M900_M_予備2)
                            End If
                            If (sコード_00 = sコード_01 And s名称_00 = s名称_01 And s規格_00 = s規格_01 And s単位_00 = s単位_01 Or oChild_01.ParentID = recTreeview_00.ParentID) And oChild_01.Level = recTreeview_00.Level And oChild_01.Line = recTreeview_00.Line Then
                                ' str判定 starts as ○ and is handed to every 設計書比較_先_sub_相違箇所 call
                                ' below; after those calls it is tested for ×.
                                Dim str判定 As String = "○"
                                Dim s名称_照合元 As String = lstU000_U040_Kijyun_00(recTreeview_00.RecNo).U040_A011_名称
                                Dim s名称_移動先 As String = lstU000_U040_Kijyun_01(oChild_01.RecNo).U040_A011_名称
                                Dim s規格_照合元 As String = lstU000_U040_Kijyun_00(recTreeview_00.RecNo).U040_A012_規格
                                Dim s規格_移動先 As String = lstU000_U040_Kijyun_01(oChild_01.RecNo).U040_A012_規格
                                Dim s区分_照合元 As String = lstU000_U040_Kijyun_00(recTreeview_00.RecNo).U040_A006_区分
                                Dim s区分_移動先 As String = lstU000_U040_Kijyun_01(oChild_01.RecNo).U040_A006_区分
                                If dicPrm("チェック_比較項目").contains("名規") = True Then
                                    ' 比較_名規 decides name and spec equality using dicPrm, and only
                                    ' a failure is reported, with name and spec joined by "/".
                                    If 比較_名規(s名称_照合元, s規格_照合元, s名称_移動先, s規格_移動先, dicPrm) = False Then
                                        設計書比較_先_sub_相違箇所(strMode, recTreeview_00, oChild_01, "名規", s名称_照合元 & "/" & s規格_照合元, s名称_移動先 & "/" & s規格_移動先, str判定)
                                    End If
                                End If
                                If dicPrm("チェック_比較項目").contains("数量") = True Then
                                    If lstU000_U040_Kijyun_00(recTreeview_00.RecNo).U040_C010_数量 <> lstU000_U040_Kijyun_01(oChild_01.RecNo).U040_C010_数量 Then
                                        Dim s数量_照合元 As String = lstU000_U040_Kijyun_00(recTreeview_00.RecNo).U040_C010_数量.ToString
                                        Dim s数量_移動先 As String = lstU000_U040_Kijyun_01(oChild_01.RecNo).U040_C010_数量.ToString
                                        設計書比較_先_sub_相違箇所(strMode, recTreeview_00, oChild_01, "数量", s数量_照合元, s数量_移動先, str判定)
                                    End If
                                End If
                                If dicPrm("チェック_比較項目").contains("単位") = True Then
                                    ' Units go through 比較_単位, and the reported values are trimmed.
                                    If 比較_単位(lstU000_U040_Kijyun_00(recTreeview_00.RecNo).U040_A014_単位, lstU000_U040_Kijyun_01(oChild_01.RecNo).U040_A014_単位) = False Then
                                        Dim s単位_照合元 As String = lstU000_U040_Kijyun_00(recTreeview_00.RecNo).U040_A014_単位.Trim
                                        Dim s単位_移動先 As String = lstU000_U040_Kijyun_01(oChild_01.RecNo).U040_A014_単位.Trim
                                        設計書比較_先_sub_相違箇所(strMode, recTreeview_00, oChild_01, "単位", s単位_照合元, s単位_移動先, str判定)
                                    End If
                                End If
                                If dicPrm("チェック_比較項目").contains("単価") = True Then
                                    If lstU000_U040_Kijyun_00(recTreeview_00.RecNo).U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる <> lstU000_U040_Kijyun_01(oChild_01.RecNo).U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる Then
                                        Dim s単価_照合元 As String = lstU000_U040_Kijyun_00(recTreeview_00.RecNo).U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる.ToString
                                        Dim s単価_移動先 As String = lstU000_U040_Kijyun_01(oChild_01.RecNo).U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる.ToString
                                        設計書比較_先_sub_相違箇所(strMode, recTreeview_00, oChild_01, "単価", s単価_照合元, s単価_移動先, str判定)
                                    End If
                                End If
                                If dicPrm("チェック_比較項目").contains("金額") = True Then
                                    If lstU000_U040_Kijyun_00(recTreeview_00.RecNo).U040_C012_金額 <> lstU000_U040_Kijyun_01(oChild_01.RecNo).U040_C012_金額 Then
                                        Dim s金額_照合元 As String = lstU000_U040_Kijyun_00(recTreeview_00.RecNo).U040_C012_金額.ToString
                                        Dim s金額_移動先 As String = lstU000_U040_Kijyun_01(oChild_01.RecNo).U040_C012_金額.ToString
                                        設計書比較_先_sub_相違箇所(strMode, recTreeview_00, oChild_01, "金額", s金額_照合元, s金額_移動先, str判定)
                                    End If
                                End If
                                ' The child always receives the verdict, and a × is also lifted to
                                ' recTreeview_01.
                                oChild_01.Item = oP.PrmSet(oChild_01.Item, "比較=" & str判定)
                                If str判定 = "×" Then
                                    recTreeview_01.Item = oP.PrmSet(recTreeview_01.Item, "比較=" & str判定)
                                End If
                                ' The parent is overwritten only while its 比較 holds 〇, so a ×
                                ' already on it stays.
                                If oP.PrmGet(recParent_Treeview_00.Item, "比較") = "〇" Then
                                    recParent_Treeview_00.Item = oP.PrmSet(recParent_Treeview_00.Item, "比較=" & str判定)
                                End If
                                ' Returning True ends the scan of the remaining siblings and tells
                                ' the recursive caller that the counterpart was found.
                                Return True
                            End If
                        ElseIf strMode = "発注図書" Then
                            ' In 発注図書 mode a same-level code match is traced and handed to
                            ' 比較_発注図書_積算, which does the field comparison for this mode.
                            Trace.WriteLine("00:" & recTreeview_00.Text & "  01:" & oChild_01.Text)
                            比較_発注図書_積算(recTreeview_00, oChild_01, lstU000_U040_Kijyun_00, lstU000_U040_Kijyun_01, dicPrm)
                            Return True
                        Else
                            ' Any mode other than the two known ones ends here and shows the
                            ' invalid-mode message.
                            System.Windows.MessageBox.Show("モードが不正です⇒" & strMode)
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' The exception message is written as a warning to both the event log and the file
            ' log. Returning True then makes callers treat this node as handled and stop
            ' searching.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return True
        End Try
        ' No child of recTreeview_01 led to a match.
        Return False

    End Function

End Class
