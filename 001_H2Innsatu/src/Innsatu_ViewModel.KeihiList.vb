' Rebuilds the 経費 rows of one design document's shared row list and prepares per-number settings
' in dic定数. Change_KeihiList_From_lstU000_U040 first reads the document kind and the range of
' accumulation numbers. For each number it takes the final calculation kind from
' Get_KeihiKeisanSyurui and derives the slot (I020_Hanei) that holds the result. It then deletes
' the rows of the other slots, re-parents the rows of the kept slot, and loads the matching U042
' or T042 settings. Delete_Teinyu_KeihiCyouseiList_From_lstU000_U040 removes a subtree of rows by
' following parent IDs depth first. Both methods catch every exception, log it and return False.
Option Strict Off
Option Explicit On

Imports System.Diagnostics
Imports H2.Commons
Imports H2.Kihon
Imports H2.Kihon.K40_Commons
Imports H2.Select.S30_Commons.s304_Kameiten
Imports H2Classes.Model
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports SkClasses.Win.SkGcSpread
Imports SkClasses.WPF
Imports SkClasses.WPF.Ribbonitem
Imports H2Classes.ViewModel

Partial Public Class Innsatu_ViewModel


    ''' <summary>
    ''' Returns True only when every accumulation number from 0 to intCollect was handled. A helper
    ''' returning False, an unknown kind, or a duplicate settings key all land in the Catch. The
    ''' list and dic定数 then stay as far as the loop had got.
    ''' </summary>
    Public Function Change_KeihiList_From_lstU000_U040(ByRef lstU000_U040_To As List(Of Row_U000_U040), lstU000_U040_From As List(Of Row_U000_U040), intL000 As Integer, ByRef dic定数 As Dictionary(Of String, Object), strCn_Sekkeisyo As String, strCn_Sagyo As String, bln_Global_Variable_Sekkeisyo_Data As Boolean, ByRef dsSekkeisyo As DataSet_Sekkeisyo, ByRef dsSagyo As DataSet_Sagyo) As Boolean
        Try
            Dim intKeisanSyubetu As Short
            Dim intCollect As Integer
            Dim strMei0 As String = ""
            Dim strMei1 As String = ""
            Dim strMei2 As String = ""
            Dim strMei3 As String = ""
            ' Get_KeihiSanteiHouhou supplies the document kind intKeisanSyubetu (0 一般, 1 集約, 2 内訳
            ' per the Select Cases below), the inclusive upper bound intCollect and up to four
            ' names. A False result raises the 設計書種類が取得できません exception.
            If Get_KeihiSanteiHouhou(intKeisanSyubetu, intCollect, intL000, strMei0, strMei1, strMei2, strMei3, strCn_Sekkeisyo, strCn_Sagyo, bln_Global_Variable_Sekkeisyo_Data, dsSekkeisyo, dsSagyo) = True Then

                ' 経費状態更新
                lstU000_U040_To = lstU000_U040_From


                ' Runs intCollect + 1 times, since the bound is inclusive. A negative intCollect
                ' skips the body, and the method still returns True.
                For I010 As Integer = 0 To intCollect
                    '積算名----------------------------------------------------------------------------------------------
                    If dic定数.ContainsKey("積算名_" & I010.ToString) Then dic定数.Remove("積算名_" & I010.ToString)
                    ' Remove then Add replaces the entry, because Dictionary.Add throws on an
                    ' existing key. Choose is 1-based, so I010 = 0 picks strMei0 and I010 = 3
                    ' picks strMei3; for I010 of 4 or more Choose yields Nothing, and that is what
                    ' gets stored.
                    dic定数.Add("積算名_" & I010.ToString, Choose(I010 + 1, strMei0, strMei1, strMei2, strMei3))
                    '経費計算変数 取得-----------------------------------------------------------------------------------
                    Dim intKeisanSyubetu2 As Short
                    Dim intHaneiKaisou As Short
                    Dim intHaneiChokinOya As Short
                    ' intHaneiKaisou is only read for final kind 5 and intHaneiChokinOya only for
                    ' kind 6. A False result raises 計算種類が取得できません.
                    If Get_KeihiKeisanSyurui(intKeisanSyubetu2, intHaneiKaisou, intHaneiChokinOya, intL000, I010, strCn_Sekkeisyo, strCn_Sagyo, bln_Global_Variable_Sekkeisyo_Data, dsSekkeisyo, dsSagyo) = True Then
                        '経費最終計算のある階層を取得----------------------------------------------------------------------------
                        Dim I020_Hanei As Integer
                        ' I020_Hanei encodes the slot holding this number's final result: the
                        ' ten-thousands part names the slot and the remainder is I010. Later steps
                        ' delete every other slot from 0 to 8 and re-parent rows only when the
                        ' slot is 1 or higher.
                        Select Case intKeisanSyubetu2
                            Case 0, 3, 4    ''０：比率　　３：丸め支払い　　４：特殊
                                I020_Hanei = I010
                            ' Kind 1 puts the result in slot 1 and kind 2 in slot 2, so for I010 =
                            ' 3 these give 10003 and 20003.
                            Case 1          ''１：直接計上　１０００台
                                I020_Hanei = I010 + 10000
                            Case 2          ''２：直接計上　２０００台
                                I020_Hanei = I010 + 20000
                            Case 5          ''５：直接計上 (U042)L691-Choose(一位,3,5)& I010 Or 直接計上（明細ユーザー集計区分4)
                                ' intHaneiKaisou = 0 selects slot 3 and 1 selects slot 5, so I010
                                ' = 2 gives 30002 or 50002.
                                I020_Hanei = I010 + Choose(intHaneiKaisou + 1, 3, 5) * 10000
                            Case 6          ''６：按分計上　L691 - Choose(一位, 6, 8)& I010
                                ' intHaneiChokinOya = 0 selects slot 6 and 1 selects slot 8, so
                                ' I010 = 1 with intHaneiChokinOya = 1 gives 80001. The loops below
                                ' then purge the cost-item-5 rows under parent IDs 20 to 49,
                                ' together with their descendants.
                                I020_Hanei = I010 + Choose(intHaneiChokinOya + 1, 6, 8) * 10000
                                For I030 As Integer = 0 To 2
                                    ' I040 + I030 * 10 walks parent IDs 20–29, then 30–39, then
                                    ' 40–49.
                                    For I040 As Integer = 20 To 29
                                        '経費に含まれる行を全て削除------------------------------------------------------------------------
                                        Dim lstU000_U040_Topic = lstU000_U040_To.Where(
                                                    Function(n)
                                                        ' ToList takes a snapshot, so the loop below can
                                                        ' remove rows from lstU000_U040_To without
                                                        ' disturbing the enumeration.
                                                        Return n.U000_L001_設計書階層積算No = I010 AndAlso
                                                               n.U040_L001_積算No = I010 AndAlso
                                                               n.U040_L004_費用項目.Value = 5 AndAlso
                                                               n.U040_L003_親ID.Value = (I040 + I030 * 10)
                                                    End Function).ToList
                                        If lstU000_U040_Topic.Count > 0 Then
                                            For Each n As Row_U000_U040 In lstU000_U040_Topic
                                                Dim k = n.U040_L002_階層ID.Value
                                                ' Removes every row whose parent ID is k before
                                                ' removing the row itself. This lookup matches
                                                ' U000_L001 against I010, as above.
                                                Delete_Teinyu_KeihiCyouseiList_From_lstU000_U040(lstU000_U040_To, I010, I010, k)
                                                lstU000_U040_To.Remove(n)
                                            Next
                                        End If
                                    Next
                                Next
                            Case Else
                                ' Any final kind outside 0–6 aborts the whole method through the
                                ' Catch, which returns False.
                                Throw New Exception("最終計算種類が不正です。" & intKeisanSyubetu2.ToString)
                        End Select
                        '経費行を削除する
                        For I060 As Integer = 0 To 8
                            ' I070_Hanei runs through the nine candidate slots I010, I010 + 10000
                            ' … I010 + 80000, and only the slot equal to I020_Hanei is skipped.
                            ' For I010 = 1 and I020_Hanei = 30001, the purged slots are 1, 10001,
                            ' 20001 and 40001 through 80001.
                            Dim I070_Hanei As Integer = I010 + I060 * 10000
                            If Not I070_Hanei = I020_Hanei Then
                                ' The filters below never test I070_Hanei directly. They use only
                                ' whether it is slot 0 or a higher slot, plus the int小計2 parent
                                ' IDs derived from it, so repeated passes over higher slots mostly
                                ' find rows already gone.
                                Select Case intKeisanSyubetu
                                    Case 0 '一般
                                        '経費料に含まれる行を全て削除------------------------------------------------------------------------
                                        Dim lstU000_U040_对象 = lstU000_U040_To.Where(
                                                Function(n)
                                                    ' At least eight of the nine slots always pass the
                                                    ' check above. So for kind 0 this removes every row
                                                    ' whose two accumulation numbers both equal I010,
                                                    ' whatever its cost item or I020_Hanei.
                                                    Return n.U000_L001_設計書階層積算No = I010 AndAlso
                                                           n.U040_L001_積算No = I010
                                                End Function).ToList
                                        If lstU000_U040_对象.Count > 0 Then
                                            For Each n As Row_U000_U040 In lstU000_U040_对象
                                                lstU000_U040_To.Remove(n)
                                            Next
                                        End If
                                    Case 1 '集約
                                        ' Slot 0 (I070_Hanei = I010) takes the 1枠 branch below,
                                        ' and slots 1–8 take this one.
                                        If I070_Hanei >= 10000 Then
                                            '' ２・Ｚ枠　計xx　（直接経費以外）
                                            '経費料に含まれる行を全て削除------------------------------------------------------------------------
                                            Dim lstU000_U040_除 = lstU000_U040_To.Where(
                                                        Function(n)
                                                            ' In a higher slot, only the cost item 1 rows of
                                                            ' this number survive this filter.
                                                            Return n.U000_L001_設計書階層積算No = I010 AndAlso
                                                                   n.U040_L001_積算No = I010 AndAlso
                                                                   n.U040_L004_費用項目.Value <> 1
                                                        End Function).ToList
                                            If lstU000_U040_除.Count > 0 Then
                                                For Each n As Row_U000_U040 In lstU000_U040_除
                                                    lstU000_U040_To.Remove(n)
                                                Next
                                            End If
                                            For I030 As Integer = 0 To 29
                                                ' int小計2 runs from I070_Hanei + 130000 to I070_Hanei
                                                ' + 130290 in steps of 10. For I070_Hanei = 20001
                                                ' that is 150001, 150011 … 150291.
                                                Dim int小計2 As Integer = I070_Hanei + 130000 + I030 * 10
                                                'Int小計2経費に含まれる行を全て削除------------------------------------------------------------------------
                                                Dim lstU000_U040_小計2 = lstU000_U040_To.Where(
                                                            Function(n)
                                                                Return n.U000_L001_設計書階層積算No = I010 AndAlso
                                                                       n.U040_L001_積算No = I010 AndAlso
                                                                       n.U040_L004_費用項目.Value = 5 AndAlso
                                                                       n.U040_L003_親ID.Value = int小計2
                                                            End Function).ToList
                                                If lstU000_U040_小計2.Count > 0 Then
                                                    For Each n As Row_U000_U040 In lstU000_U040_小計2
                                                        lstU000_U040_To.Remove(n)
                                                    Next
                                                End If
                                            Next
                                        Else
                                            '１枠　計xx　（内訳明細）
                                            '経費料に含まれる行を全て削除------------------------------------------------------------------------
                                            Dim lstU000_U040_除 = lstU000_U040_To.Where(
                                                        Function(n)
                                                            ' Slot 0 uses the opposite split: cost item 1 rows
                                                            ' go here, then the loops remove the cost item 5
                                                            ' rows under parent IDs 30–59.
                                                            Return n.U000_L001_設計書階層積算No = I010 AndAlso
                                                                   n.U040_L001_積算No = I010 AndAlso
                                                                   n.U040_L004_費用項目.Value = 1
                                                        End Function).ToList
                                            If lstU000_U040_除.Count > 0 Then
                                                For Each n As Row_U000_U040 In lstU000_U040_除
                                                    lstU000_U040_To.Remove(n)
                                                Next
                                            End If
                                            For I030 As Integer = 0 To 2
                                                ' I040 + I030 * 10 gives parent IDs 30–39, 40–49 and
                                                ' 50–59.
                                                For I040 As Integer = 30 To 39
                                                    '経費料に含まれる行を全て削除------------------------------------------------------------------------
                                                    Dim lstU000_U040_内訳 = lstU000_U040_To.Where(
                                                                Function(n)
                                                                    Return n.U000_L001_設計書階層積算No = I010 AndAlso
                                                                           n.U040_L001_積算No = I010 AndAlso
                                                                           n.U040_L004_費用項目.Value = 5 AndAlso
                                                                           n.U040_L003_親ID.Value = (I040 + I030 * 10)
                                                                End Function).ToList
                                                    If lstU000_U040_内訳.Count > 0 Then
                                                        For Each n As Row_U000_U040 In lstU000_U040_内訳
                                                            lstU000_U040_To.Remove(n)
                                                        Next
                                                    End If
                                                Next
                                            Next
                                        End If
                                    Case 2 '内訳
                                        If I070_Hanei >= 10000 Then
                                            '２・Ｚ枠計xx　（内訳明細）
                                            '経費料に含まれる行を全て削除------------------------------------------------------------------------
                                            Dim lstU000_U040_除 = lstU000_U040_To.Where(
                                                        Function(n)
                                                            ' For kind 2 in a higher slot, cost item 5 rows go
                                                            ' first. Then rows of any cost item whose parent ID
                                                            ' is one of the thirty int小計2 values are removed.
                                                            Return n.U000_L001_設計書階層積算No = I010 AndAlso
                                                                   n.U040_L001_積算No = I010 AndAlso
                                                                   n.U040_L004_費用項目.Value = 5
                                                        End Function).ToList
                                            If lstU000_U040_除.Count > 0 Then
                                                For Each n As Row_U000_U040 In lstU000_U040_除
                                                    lstU000_U040_To.Remove(n)
                                                Next
                                            End If
                                            For I030 As Integer = 0 To 29
                                                Dim int小計2 As Integer = I070_Hanei + 130000 + I030 * 10
                                                'Int小計2経費に含まれる行を全て削除------------------------------------------------------------------------
                                                Dim lstU000_U040_小計2 = lstU000_U040_To.Where(
                                                            Function(n)
                                                                ' Unlike the matching kind 1 loop, this filter has
                                                                ' no cost item test, so any row under int小計2 is
                                                                ' removed.
                                                                Return (n.U000_L001_設計書階層積算No = I010 AndAlso
                                                                        n.U040_L001_積算No = I010 AndAlso
                                                                        n.U040_L003_親ID.Value = int小計2)
                                                            End Function).ToList
                                                If lstU000_U040_小計2.Count > 0 Then
                                                    For Each n As Row_U000_U040 In lstU000_U040_小計2
                                                        lstU000_U040_To.Remove(n)
                                                    Next
                                                End If
                                            Next
                                        Else
                                            '１枠計xx　(直接明細)
                                            If intKeisanSyubetu2 <> 5 Then
                                                '経費料に含まれる行を全て削除------------------------------------------------------------------------
                                                Dim lstU000_U040_除 = lstU000_U040_To.Where(
                                                            Function(n)
                                                                Return n.U000_L001_設計書階層積算No = I010 AndAlso
                                                                       n.U040_L001_積算No = I010 AndAlso
                                                                       n.U040_L004_費用項目.Value = 1
                                                            End Function).ToList
                                                If lstU000_U040_除.Count > 0 Then
                                                    For Each n As Row_U000_U040 In lstU000_U040_除
                                                        lstU000_U040_To.Remove(n)
                                                    Next
                                                End If
                                            End If
                                            For I030 As Integer = 0 To 2
                                                For I040 As Integer = 30 To 39
                                                    '経費料に含まれる行を全て削除------------------------------------------------------------------------
                                                    Dim lstU000_U040_内訳 = lstU000_U040_To.Where(
                                                                Function(n)
                                                                    ' Removes rows of any cost item whose parent ID lies
                                                                    ' in 30–59.
                                                                    Return (n.U000_L001_設計書階層積算No = I010 AndAlso
                                                                            n.U040_L001_積算No = I010 AndAlso
                                                                            n.U040_L003_親ID.Value = (I040 + I030 * 10))
                                                                End Function).ToList
                                                    If lstU000_U040_内訳.Count > 0 Then
                                                        For Each n As Row_U000_U040 In lstU000_U040_内訳
                                                            lstU000_U040_To.Remove(n)
                                                        Next
                                                    End If
                                                Next
                                            Next
                                        End If
                                    Case Else
                                        Throw New System.Exception("設計書種類が不正です。" & intKeisanSyubetu.ToString)
                                End Select
                            End If
                        Next I060

                        ' Re-parenting runs only when the result lives in slot 1 or higher (final
                        ' kinds 1, 2, 5 and 6). For kinds 0, 3 and 4, I020_Hanei equals I010 and
                        ' this block is skipped.
                        If I020_Hanei >= 10000 Then
                            Select Case intKeisanSyubetu
                                '  ０：一般        比率  ←ここの設計書  ↑重複計上可能
                                '　１：集約　　　一位＝3,下位＝5       ※重複計上不可
                                '　２：内訳　　  一位＝丸め          ←ここの設計書     ※重複計上不可
                                Case 0
                                    '比率 重複計上可能
                                    Dim lstU000_U040_対象 = lstU000_U040_To.Where(
                                                Function(n)
                                                    Return n.U000_L001_設計書階層積算No = I010 AndAlso
                                                           n.U040_L004_費用項目.Value = 0
                                            End Function)
                                    ' The query is not materialised, so Count and For Each each
                                    ' re-run it. That is allowed because only properties change,
                                    ' not list membership. The filter already requires U000_L001 =
                                    ' I010, so only U040_L001 actually changes.
                                    If lstU000_U040_対象.Count > 0 Then
                                        For Each n As Row_U000_U040 In lstU000_U040_対象
                                            n.U000_L001_設計書階層積算No = I010
                                            n.U040_L001_積算No = I010
                                        Next
                                    End If
                                Case 1
                                    '一位ライン2行、下位ライン1行目、、2行目を空きとする
                                    Dim lstU000_U040_対象 = lstU000_U040_To.Where(
                                                Function(n)
                                                    Return n.U000_L001_設計書階層積算No = I010 AndAlso
                                                           n.U040_L001_積算No = I010
                                            End Function)
                                    If lstU000_U040_対象.Count > 0 Then
                                        For Each n As Row_U000_U040 In lstU000_U040_対象
                                            n.U000_L001_設計書階層積算No = I010
                                            n.U040_L001_積算No = I010
                                            ' Puts every row of this number under parent No 50.
                                            n.U000_L004_設計書階層親No = 50
                                        Next
                                    End If
                                    For I030 As Integer = 0 To 29
                                        ' I040 is the tens digit of I030: 0, 1 or 2.
                                        Dim I040 As Integer = I030 \ 10
                                        '子ID
                                        Dim int子ID As Integer = I020_Hanei + 130000 + I030 * 10
                                        '親ID
                                        Dim int親ID As Integer = I040 * 100 + 30 + I030 Mod 10
                                        Dim lstU000_U040_子 = lstU000_U040_To.Where(
                                                    Function(n)
                                                        Return n.U000_L001_設計書階層積算No = I010 AndAlso
                                                               n.U040_L001_積算No = I010 AndAlso
                                                               n.U040_L004_費用項目.Value = 5 AndAlso
                                                               n.U040_L003_親ID.Value = int子ID
                                                End Function)
                                        If lstU000_U040_子.Count > 0 Then
                                            For Each n As Row_U000_U040 In lstU000_U040_子
                                                n.U000_L001_設計書階層積算No = I010
                                                n.U040_L001_積算No = I010
                                                n.U000_L004_設計書階層親No = int親ID
                                            Next
                                        End If
                                    Next
                                Case 2
                                    ' Final kind 5 leaves the cost item 1 rows unassigned,
                                    ' matching the deletion step that kept them in slot 0.
                                    If intKeisanSyubetu2 <> 5 Then
                                        Dim lstU000_U040_対象 = lstU000_U040_To.Where(
                                                    Function(n)
                                                        Return n.U000_L001_設計書階層積算No = I010 AndAlso
                                                               n.U040_L001_積算No = I010 AndAlso
                                                               n.U040_L004_費用項目.Value = 1
                                                End Function)
                                        If lstU000_U040_対象.Count > 0 Then
                                            For Each n As Row_U000_U040 In lstU000_U040_対象
                                                n.U000_L001_設計書階層積算No = I010
                                                n.U040_L001_積算No = I010
                                                n.U000_L004_設計書階層親No = 50
                                            Next
                                        End If
                                    End If
                                    ' Uses the same child-to-parent mapping as kind 1. Children at
                                    ' I020_Hanei + 130000 + I030 * 10 move to parent Nos 30–39,
                                    ' 130–139 or 230–239.
                                    For I030 As Integer = 0 To 29
                                        Dim I040 As Integer = I030 \ 10
                                        '子ID
                                        Dim int子ID As Integer = I020_Hanei + 130000 + I030 * 10
                                        '親ID
                                        Dim int親ID As Integer = I040 * 100 + 30 + I030 Mod 10
                                        Dim lstU000_U040_対象 = lstU000_U040_To.Where(
                                                    Function(n)
                                                        Return n.U000_L001_設計書階層積算No = I010 AndAlso
                                                               n.U040_L001_積算No = I010 AndAlso
                                                               n.U040_L004_費用項目.Value = 5 AndAlso
                                                               n.U040_L003_親ID.Value = int子ID
                                                End Function)
                                        If lstU000_U040_対象.Count > 0 Then
                                            For Each n As Row_U000_U040 In lstU000_U040_対象
                                                n.U000_L001_設計書階層積算No = I010
                                                n.U040_L001_積算No = I010
                                                n.U000_L004_設計書階層親No = int親ID
                                            Next
                                        End If
                                    Next
                                Case Else
                                    Throw New System.Exception("設計書種類が不正です。" & intKeisanSyubetu.ToString)
                            End Select
                        End If

                        ' Used as the third filter when loading U042 or T042 below. It is 30 when
                        ' the result sits in a higher slot and 50 when it stays in slot 0, except
                        ' for kind 0, which is always 30.
                        Dim int親ID_最大値 As Integer

                        Select Case intKeisanSyubetu
                            Case 0
                                int親ID_最大値 = 30
                            Case 1
                                If I020_Hanei >= 10000 Then
                                    int親ID_最大値 = 30
                                Else
                                    int親ID_最大値 = 50
                                End If
                            Case 2
                                If intKeisanSyubetu2 = 5 Then
                                    ' Resetting I020_Hanei here affects only the settings load
                                    ' below, because deletion and re-parenting have already used
                                    ' the slot value.
                                    I020_Hanei = I010
                                    int親ID_最大値 = 50
                                Else
                                    If I020_Hanei >= 10000 Then
                                        int親ID_最大値 = 30
                                    Else
                                        int親ID_最大値 = 50
                                    End If
                                End If
                            Case Else
                                Throw New System.Exception("設計書種類が不正です。" & intKeisanSyubetu.ToString)
                        End Select
                        '経費計算変数 取得-----------------------------------------------------------------------------------
                        Dim dic_keihi_kinou As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
                        '設計単価取得（設計）or作業単価取得(作業)どうか?
                        If bln_Global_Variable_Sekkeisyo_Data = False Then
                            'データ読込（作業)
                            If (New DataManager_Sagyo(strCn_Sagyo)).U042_FillBy_L000_L001_L002(dsSagyo, intL000, I020_Hanei, int親ID_最大値) = True Then
                                For Each u042 As DataSet_Sagyo.U042Row In dsSagyo.U042
                                    ' Only rows whose 区分 column is 0 are copied. Add throws on a
                                    ' repeated key, which ends the method with False.
                                    If u042.I000_区分_0_定数変数_1_一覧_2_規格_3_条件_10_引継変数_13_引継条件_20_単価表_30_集計区分_40_ユーザー集計_50_特殊_60_経費_70_歩掛集計分類_80_市場単価労務歩掛_90_外注_100_水替え_110_明細ユーザー集計区分_120_主たる工種_130_ユニットプライス経費 = 0 Then
                                        dic_keihi_kinou.Add(u042.A001_Key_変数名_一覧名_規格順序_選択順, u042.A010_データ_変数値_ID_規格値_選択順)
                                        ' Echoes each loaded key and value to the trace listeners;
                                        ' only the 作業 branch does this.
                                        Trace.WriteLine(u042.A001_Key_変数名_一覧名_規格順序_選択順 & "  :  " & u042.A010_データ_変数値_ID_規格値_選択順)
                                    End If
                                Next
                            End If
                            ' The table is a ByRef dataset shared across iterations. Clearing it
                            ' after use means the next number's For Each sees only what its own
                            ' fill loaded.
                            dsSagyo.U042.Clear()
                        Else
                            'データ読込（設計）
                            If (New DataManager_Sekkeisyo(strCn_Sekkeisyo)).T042_FillBy_L000_L001_L002(dsSekkeisyo, intL000, I020_Hanei, int親ID_最大値) = True Then
                                ' Same 区分 0 filter as the 作業 branch, applied to the 設計 table.
                                For Each t042 As DataSet_Sekkeisyo.T042Row In dsSekkeisyo.T042
                                    If t042.I000_区分_0_定数変数_1_一覧_2_規格_3_条件_10_引継変数_13_引継条件_20_単価表_30_集計区分_40_ユーザー集計_50_特殊_60_経費_70_歩掛集計分類_80_市場単価労務歩掛_90_外注_100_水替え_110_明細ユーザー集計区分_120_主たる工種_130_ユニットプライス経費 = 0 Then
                                        dic_keihi_kinou.Add(t042.A001_Key_変数名_一覧名_規格順序_選択順, t042.A010_データ_変数値_ID_規格値_選択順)
                                    End If
                                Next
                            End If
                            dsSekkeisyo.T042.Clear()
                        End If
                        ' Stored under 経費計算変数_ plus I010, replacing any earlier entry for that
                        ' number.
                        If dic定数.ContainsKey("経費計算変数_" & I010.ToString) Then dic定数.Remove("経費計算変数_" & I010.ToString)
                            dic定数.Add("経費計算変数_" & I010.ToString, dic_keihi_kinou)    '経費での設定機能

                    Else
                        Throw New System.Exception("計算種類が取得できません。")
                    End If

                Next I010
            Else
                Throw New System.Exception("設計書種類が取得できません。")
            End If
            Change_KeihiList_From_lstU000_U040 = True
        Catch ex As Exception
            ' Failures are logged as warnings with event ID 1 to both the event log and the file
            ' log. Earlier removals from the shared list and entries already written to dic定数 are
            ' not rolled back.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Change_KeihiList_From_lstU000_U040 = False
        End Try
    End Function
    ''' <summary>
    ''' Deletes every row under parent ID intL004 within the given accumulation numbers, depth
    ''' first: each matched row's 階層ID becomes the parent ID of the recursive search. Example: rows
    ''' A (parent 25, ID 300) and B (parent 300, ID 301) with a call for 25 recurse for 300, remove
    ''' B, then remove A.
    ''' </summary>
    Public Function Delete_Teinyu_KeihiCyouseiList_From_lstU000_U040(ByRef lstU000_U040 As List(Of Row_U000_U040), intL000 As Integer, intL001 As Integer, intL004 As Integer) As Boolean
        Try
            ' ToList snapshots the matches, so the recursion and Remove can shrink the list while
            ' this loop runs.
            Dim lstU000_U040_Topic = lstU000_U040.Where(
                        Function(n)
                            Return n.U000_L001_設計書階層積算No = intL000 AndAlso
                                   n.U040_L001_積算No = intL001 AndAlso
                                   n.U040_L003_親ID.Value = intL004
                        End Function).ToList
            If lstU000_U040_Topic.Count > 0 Then
                For Each n As Row_U000_U040 In lstU000_U040_Topic
                    Dim int子ID = n.U040_L002_階層ID.Value
                    ' The recursive result is not checked. A failure deeper down is logged inside
                    ' that call, and this loop carries on with the next row.
                    Delete_Teinyu_KeihiCyouseiList_From_lstU000_U040(lstU000_U040, intL000, intL001, int子ID)
                    lstU000_U040.Remove(n)
                Next
            End If
            ' True whenever no exception was raised, including when no row matched.
            Delete_Teinyu_KeihiCyouseiList_From_lstU000_U040 = True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Delete_Teinyu_KeihiCyouseiList_From_lstU000_U040 = False
        End Try
    End Function

End Class
