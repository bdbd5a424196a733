' Builds the 名称 and 規格 print strings for a list of rows in one frame (strWaku), using either the
' 積算 tables (U041, U042, U031) or the 設計書 tables (T041, T042, T031). Both branches follow the same
' order. They index the rows by hierarchy count number, then clear this frame's earlier entries
' from the two shared dictionaries in Innsatu_Global_Data. Next they load or reuse the detail
' tables and walk each row up its parent chain to collect five correction values. Finally they
' rewrite the row's 名称 and 規格 and register any labour-correction text under the key strWaku + Cr +
' count number.
Imports H2Classes.Model
Imports SkClasses.Common.SkLog

Partial Public Class Innsatu_ViewModel

    ''' <summary>
    ''' Returns True when the list is empty or processing finishes, and False after any exception.
    ''' The rows in lstU000_U040 are changed in place. The datasets passed ByRef act as caches:
    ''' tables that already hold rows are reused and are not filled again.
    ''' </summary>
    Public Function Get_名称規格(strWaku As String, dic定数 As Dictionary(Of String, Object), ByRef lstU000_U040 As List(Of Row_U000_U040), strCn_Sekkeisyo As String, strCn_Sagyo As String, bln_Global_Variable_Sekkeisyo_Data As Boolean, ByRef dsSekkeisyo As DataSet_Sekkeisyo, ByRef dsSagyo As DataSet_Sagyo) As Boolean
        ' Never set to False; the failure result comes only from the Catch block.
        Dim blnReturn As Boolean = True
        ' Counter reused as a row position: first for positions in lstU000_U040, then for row
        ' positions in the 041 table, then in the 042 table.
        Dim cnt As Integer

        Try
            ' Maps a hierarchy count number (as text) to its position in lstU000_U040, so a parent
            ' number can be turned back into a row during the upward walk.
            Dim dicIndex As New Dictionary(Of String, Integer)
            ' Maps 階層ID + Cr + 区分 + Cr + 区分行 to the row position in U041/T041. It lets the walk
            ' find the per-level correction rows, such as key "12\r6\r1" for level 12.
            Dim dicIndex_2 As New Dictionary(Of String, Integer)
            ' Maps 積算No + Cr + 階層ID + Cr + 区分 + Cr + A001 key to the position in U042/T042. Only
            ' the presence of a key is tested later, in the 夜間等補正 check.
            Dim dicU042 As New Dictionary(Of String, Integer)
            ' Scratch collection of keys to remove. Keys cannot be removed from a Dictionary while
            ' it is being enumerated, so they are gathered here first. The stored values are not
            ' read.
            Dim dic集計変更 As New Dictionary(Of String, Integer)
            Dim strKey As String = ""
            Dim strKey_2 As String = ""
            ' Five collected values: (0) 労務費一括割増, (1) 明細ユーザー集計区分, (2) 豪雪補正 data, (3) 冬期補正 data,
            ' (4) 機械賃貸長期割引 data. They are passed to the Get_Kikaku* and Get_RoumuHosei helpers.
            Dim strData(5 - 1) As String

            ' Per-row inputs for the 規格 helpers. They are declared outside the loop, but every
            ' iteration assigns all five, so no value carries over from the previous row.
            Dim I000 As String = ""
            Dim I020 As Short
            Dim D000 As Date
            Dim A001 As String = ""
            Dim I023 As Short

            Dim strKiKaku As String = ""
            Dim strKiKaku_Back As String = ""

            ' With an empty list nothing is read, nothing is cleared from the shared dictionaries,
            ' and True is returned.
            If lstU000_U040.Count > 0 Then
                ' The 設計書No and 積算No are taken from the first row only, and are used for every
                ' table load and U042 key below.
                Dim intSekkeiNo As Integer = lstU000_U040(0).U000_L000_設計書No.Value
                Dim int基礎データNo As Integer = lstU000_U040(0).U000_L001_設計書階層積算No.Value

                For Each r In lstU000_U040
                    ' Rows whose parent number is 30 to 50 are left out of dicIndex. The cnt
                    ' increment still runs, so the stored positions stay equal to list indexes.
                    ' For example, rows (count 3, parent 0), (count 7, parent 40), (count 8,
                    ' parent 3) give {"3":0, "8":2}.
                    If r.U000_L004_設計書階層親No >= 30 AndAlso r.U000_L004_設計書階層親No <= 50 Then
                        '作業展開の処理なので。完了して、作業間明細ユーザー集計CSV作成時に設定する。
                        cnt += 1
                        Continue For
                    End If

                    ' A duplicate count number makes Add throw, so the whole call ends in the
                    ' Catch block and returns False.
                    dicIndex.Add(r.U000_L002_設計書階層カウントNo.ToString, cnt)
                    cnt += 1
                Next

                '以前の在来工作物内訳行の規格情報を削除してゆく
                For Each skey_waku_kikaku As String In Innsatu_Global_Data._dic規格_労務補正.Keys
                    ' IndexOf = 0 means the key begins with this frame's ID followed by Cr. The Cr
                    ' separator keeps frame "1" from matching keys of frame "10".
                    If skey_waku_kikaku.IndexOf(strWaku & ControlChars.Cr) = 0 Then '枠IDが含まれるKey
                        dic集計変更.Add(skey_waku_kikaku, int基礎データNo)
                    End If
                Next
                ' Removing this frame's old entries first lets the Add calls further down succeed
                ' when the same frame is processed again.
                For Each skey_removeCollecction As String In dic集計変更.Keys
                    Innsatu_Global_Data._dic規格_労務補正.Remove(skey_removeCollecction)
                Next

                ' Cleared so the second sweep, over _dic労務一括割増, collects only its own keys.
                dic集計変更.Clear()

                For Each skey_waku_RoumuIkkatsu As String In Innsatu_Global_Data._dic労務一括割増.Keys
                    If skey_waku_RoumuIkkatsu.IndexOf(strWaku & ControlChars.Cr) = 0 Then '枠IDが含まれるKey
                        dic集計変更.Add(skey_waku_RoumuIkkatsu, int基礎データNo)
                    End If
                Next
                For Each skey_removeCollecction As String In dic集計変更.Keys
                    Innsatu_Global_Data._dic労務一括割増.Remove(skey_removeCollecction)
                Next

                ' Reset so that dicIndex_2 positions count from the first row of U041/T041.
                cnt = 0
                ' False selects the 積算 tables (DataManager_Sagyo); True selects the 設計書 tables
                ' (DataManager_Sekkeisyo). The two branches are otherwise parallel.
                If bln_Global_Variable_Sekkeisyo_Data = False Then
                    '積算データ
                    Dim db_Sagyo_DataMgr As New DataManager_Sagyo(strCn_Sagyo)

                    ' dicIndex_2 is filled from U041, which is loaded first when the table is
                    ' empty or holds another 積算No.
                    If (dsSagyo.U041.Count > 0 AndAlso dsSagyo.U041(0).L001_積算No = int基礎データNo) OrElse
                        db_Sagyo_DataMgr.U041_FillBy_L000_L001(dsSagyo, intSekkeiNo, int基礎データNo) Then
                        For Each r In dsSagyo.U041
                            ' Only U041 rows whose 階層ID is also a count number in dicIndex are
                            ' indexed, because the walk looks up only those levels.
                            If dicIndex.ContainsKey(r.L002_階層ID.ToString) Then
                                dicIndex_2.Add(r.L002_階層ID.ToString & ControlChars.Cr & r.I000_区分_1_明細_5_共通基礎単価_6_共通損料単価.ToString & ControlChars.Cr & r.L004_区分行.ToString, cnt)
                            End If
                            ' Incremented for skipped rows too, so the stored value stays the
                            ' row's index in dsSagyo.U041.
                            cnt += 1
                        Next
                    End If

                    ' An already filled U042 is reused whenever it has any rows. Unlike U041, its
                    ' 積算No is not compared here. The 積算No is part of the key instead.
                    If dsSagyo.U042.Count > 0 OrElse db_Sagyo_DataMgr.U042_FillBy_L000(dsSagyo, intSekkeiNo) Then
                        cnt = 0
                        For Each r In dsSagyo.U042
                            dicU042.Add(r.L001_積算No.ToString & ControlChars.Cr &
                                        r.L002_階層ID.ToString & ControlChars.Cr &
                                        r.I000_区分_0_定数変数_1_一覧_2_規格_3_条件_10_引継変数_13_引継条件_20_単価表_30_集計区分_40_ユーザー集計_50_特殊_60_経費_70_歩掛集計分類_80_市場単価労務歩掛_90_外注_100_水替え_110_明細ユーザー集計区分_120_主たる工種_130_ユニットプライス経費.ToString & ControlChars.Cr &
                                        r.A001_Key_変数名_一覧名_規格順序_選択順, cnt)
                            cnt += 1
                        Next
                    End If

                    ' 課題No.35 原価管理表作成機能追加に関わる Ｒ３年度改良 AddStart 2021.03.22
                    Dim drU031 As DataSet_Sagyo.U031Row = Nothing
                    ' Processing continues only when the U031 row for this 設計書No and 積算No is
                    ' found. Otherwise no row is changed, this frame's shared entries stay
                    ' cleared, and True is still returned.
                    If db_Sagyo_DataMgr.GetRow_U031_L000_L001(dsSagyo, drU031, intSekkeiNo, int基礎データNo) Then

                        For Each row_U040 In lstU000_U040
                            Dim intHirerchyNo As Integer

                            ' Reset for each row so values never carry over from the previous row.
                            strData(0) = ""
                            strData(1) = ""
                            strData(2) = ""
                            strData(3) = ""
                            strData(4) = ""

                            intHirerchyNo = row_U040.U000_L002_設計書階層カウントNo.Value
                            strKey = intHirerchyNo.ToString
                            ' Walks from the row itself up through its parents and stops at the
                            ' first parent number that is not in dicIndex. A row excluded from
                            ' dicIndex (parent 30 to 50) gets no values from this walk.
                            While dicIndex.ContainsKey(strKey)
                                ' Slots 0, 1, 3 and 4 keep the first value found, so the nearest
                                ' level wins. For example, row 12 with an empty M033 and parent 5
                                ' with M033 "1.2" gives strData(0) = "1.2".
                                If String.IsNullOrEmpty(strData(0)) AndAlso String.IsNullOrEmpty(lstU000_U040(dicIndex(strKey)).U040_M033_労務費一括割増) = False Then
                                    strData(0) = lstU000_U040(dicIndex(strKey)).U040_M033_労務費一括割増
                                End If
                                If String.IsNullOrEmpty(strData(1)) AndAlso String.IsNullOrEmpty(lstU000_U040(dicIndex(strKey)).U040_A040_明細ユーザー集計区分) = False Then
                                    strData(1) = lstU000_U040(dicIndex(strKey)).U040_A040_明細ユーザー集計区分
                                End If

                                ' Slot 2 has no empty check and is overwritten at each level that
                                ' has a non-null value, so the topmost level with data wins. If
                                ' levels 12 and 5 both have a "6/1" row, level 5's value is kept.
                                strKey_2 = intHirerchyNo.ToString & ControlChars.Cr & "6" & ControlChars.Cr & "1" '追20210803
                                If dicIndex_2.ContainsKey(strKey_2) Then
                                    If dsSagyo.U041.Item(dicIndex_2(strKey_2)).IsM010_データ4Null = False Then
                                        strData(2) = dsSagyo.U041.Item(dicIndex_2(strKey_2)).M010_データ4
                                    End If
                                End If
                                If String.IsNullOrEmpty(strData(3)) Then
                                    strKey_2 = intHirerchyNo.ToString & ControlChars.Cr & "5" & ControlChars.Cr & "5" '追20210803
                                    If dicIndex_2.ContainsKey(strKey_2) Then
                                        If dsSagyo.U041.Item(dicIndex_2(strKey_2)).IsM010_データ4Null = False Then
                                            strData(3) = dsSagyo.U041.Item(dicIndex_2(strKey_2)).M010_データ4
                                        End If
                                    End If
                                End If
                                If String.IsNullOrEmpty(strData(4)) Then
                                    strKey_2 = intHirerchyNo.ToString & ControlChars.Cr & "5" & ControlChars.Cr & "8" '追20210803
                                    If dicIndex_2.ContainsKey(strKey_2) Then
                                        If dsSagyo.U041.Item(dicIndex_2(strKey_2)).IsM010_データ4Null = False Then
                                            strData(4) = dsSagyo.U041.Item(dicIndex_2(strKey_2)).M010_データ4
                                        End If
                                    End If
                                End If

                                ' Moves to the parent. Its count number becomes the next lookup
                                ' key in dicIndex.
                                intHirerchyNo = lstU000_U040(dicIndex(strKey)).U000_L004_設計書階層親No.Value
                                strKey = intHirerchyNo.ToString
                            End While

                            '積算データ登録
                            If String.IsNullOrEmpty(strData(0)) AndAlso drU031.IsM033_労務費一括割増Null = False Then
                                ' The U031 value is a fallback only when no level supplied
                                ' 労務費一括割増. Only Null is tested here, not an empty string.
                                strData(0) = drU031.M033_労務費一括割増
                            End If

                            '夜間等補正
                            If dic定数.ContainsKey("プロパティ規格動作：労務（夜間等）補正") AndAlso dic定数("プロパティ規格動作：労務（夜間等）補正") = "1" Then
                                ' With the constant set to "1", the collected 労務費一括割増 is dropped
                                ' unless U042 has a 区分 30 entry for this row with key "労務費" or
                                ' "市場単価".
                                Dim yakantou_hosei As Short = 30
                                If dicU042.ContainsKey(int基礎データNo.ToString & ControlChars.Cr & row_U040.U000_L002_設計書階層カウントNo.ToString & ControlChars.Cr & yakantou_hosei.ToString & ControlChars.Cr & "労務費") = False Then
                                    If dicU042.ContainsKey(int基礎データNo.ToString & ControlChars.Cr & row_U040.U000_L002_設計書階層カウントNo.ToString & ControlChars.Cr & yakantou_hosei.ToString & ControlChars.Cr & "市場単価") = False Then
                                        '労務費に夜間補正を含めず（含めて移動なら、積み残し）、夜間補正のみ移動の場合は、元外還データのクリアオンリー。
                                        strData(0) = ""
                                    End If
                                End If
                            End If

                            '明細単位　機械賃貸料　豪雪補正
                            If drU031.IsM021_損料単価_豪雪補正Null = False AndAlso String.IsNullOrEmpty(drU031.M021_損料単価_豪雪補正) = False Then
                                ' Unlike slots 3 and 4, the U031 豪雪補正 replaces any value found in
                                ' the hierarchy whenever it is non-null and non-empty.
                                strData(2) = drU031.M021_損料単価_豪雪補正 '若い行の豪雪補正が優先
                            End If
                            ' For 冬期補正 and 機械賃貸長期割引 the hierarchy value wins, and U031 only fills
                            ' an empty slot.
                            If String.IsNullOrEmpty(strData(3)) AndAlso drU031.IsM012_基礎単価_冬期補正Null = False AndAlso String.IsNullOrEmpty(drU031.M012_基礎単価_冬期補正) = False Then
                                strData(3) = drU031.M012_基礎単価_冬期補正
                            End If
                            If String.IsNullOrEmpty(strData(4)) AndAlso drU031.IsM014_基礎単価_機械賃貸長期割引Null = False AndAlso String.IsNullOrEmpty(drU031.M014_基礎単価_機械賃貸長期割引) = False Then
                                strData(4) = drU031.M014_基礎単価_機械賃貸長期割引
                            End If

                            ' Empty strings become the defaults "", 0, Today, "" and 0. Non-empty
                            ' text is converted implicitly, so text that cannot be converted
                            ' throws and the call returns False.
                            If String.IsNullOrEmpty(row_U040.U040_A006_区分) = False Then
                                I000 = row_U040.U040_A006_区分
                            Else
                                I000 = ""
                            End If
                            If String.IsNullOrEmpty(row_U040.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価) = False Then
                                I020 = row_U040.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価
                            Else
                                I020 = 0
                            End If
                            If String.IsNullOrEmpty(row_U040.U040_D000_対象年月日) = False Then
                                D000 = row_U040.U040_D000_対象年月日
                            Else
                                D000 = Today
                            End If
                            If String.IsNullOrEmpty(row_U040.U040_A001_明細ID) = False Then
                                A001 = row_U040.U040_A001_明細ID
                            Else
                                A001 = ""
                            End If
                            If String.IsNullOrEmpty(row_U040.U040_I023_単価区分_基礎価格区分) = False Then
                                I023 = row_U040.U040_I023_単価区分_基礎価格区分
                            Else
                                I023 = 0
                            End If


                            ' The 名称 suffix is appended to the current 名称, so running again over
                            ' the same row objects appends it a second time.
                            row_U040.U040_A011_名称 = row_U040.U040_A011_名称 & Get_名称Back(row_U040)

                            strKiKaku = Get_KikakuFront(dic定数, strData, I000, I020)
                            strKiKaku_Back = Get_KikakuBack(dic定数, strData, I000, D000, A001, I023)

                            ' The front and back parts wrap the existing 規格 text; the current
                            ' value stays in the middle.
                            row_U040.U040_A012_規格 = strKiKaku & row_U040.U040_A012_規格 & strKiKaku_Back

                            ' In this branch only, rows whose parent is 30 to 50 get their 名称 and
                            ' 規格 rewritten but are not registered in the shared dictionaries.
                            If row_U040.U000_L004_設計書階層親No >= 30 AndAlso row_U040.U000_L004_設計書階層親No <= 50 Then
                                '作業間は似たロジック必要っぽい。
                                Continue For
                            End If

                            If String.IsNullOrEmpty(Get_KikakuRoumuHosei(dic定数, strData, I000, I020)) = False Then
                                ' Get_KikakuRoumuHosei is called once for the test and again for
                                ' the value. Add throws if the key already exists, which ends the
                                ' call with False; changes already made to rows and shared
                                ' dictionaries remain.
                                Innsatu_Global_Data._dic規格_労務補正.Add(strWaku & ControlChars.Cr & row_U040.U000_L002_設計書階層カウントNo.ToString, Get_KikakuRoumuHosei(dic定数, strData, I000, I020))
                            End If

                            If String.IsNullOrEmpty(Get_RoumuHosei(strData, I000, I020)) = False Then
                                ' Same key scheme as above: frame ID + Cr + count number, which
                                ' the clearing loops at the start match by prefix.
                                Innsatu_Global_Data._dic労務一括割増.Add(strWaku & ControlChars.Cr & row_U040.U000_L002_設計書階層カウントNo.ToString, Get_RoumuHosei(strData, I000, I020))
                            End If

                        Next
                    End If

                Else
                    '設計書データ
                    Dim db_SekkeisyoDataMgr As New DataManager_Sekkeisyo(strCn_Sekkeisyo)
                    ' As with U041, T041 is reused only when its first row has the same 積算No;
                    ' otherwise it is loaded again.
                    If (dsSekkeisyo.T041.Count > 0 AndAlso dsSekkeisyo.T041(0).L001_積算No = int基礎データNo) OrElse
                        db_SekkeisyoDataMgr.T041_FillBy_L000_L001(dsSekkeisyo, intSekkeiNo, int基礎データNo) Then
                        For Each r In dsSekkeisyo.T041
                            ' Unlike the 積算 branch, every T041 row is indexed without checking
                            ' dicIndex. A repeated 階層ID/区分/区分行 combination would therefore throw
                            ' on Add.
                            dicIndex_2.Add(r.L002_階層ID.ToString & ControlChars.Cr & r.I000_区分_Minus1_明細_5_共通基礎単価_6_共通損料単価.ToString & ControlChars.Cr & r.L004_区分行.ToString, cnt)
                            cnt += 1
                        Next
                    End If

                    ' T042 is reused whenever it has rows, matching the U042 rule above.
                    If dsSekkeisyo.T042.Count > 0 OrElse db_SekkeisyoDataMgr.T042_FillBy_L000(dsSekkeisyo, intSekkeiNo) Then
                        cnt = 0
                        For Each r In dsSekkeisyo.T042
                            dicU042.Add(r.L001_積算No.ToString & ControlChars.Cr &
                                        r.L002_階層ID.ToString & ControlChars.Cr &
                                        r.I000_区分_0_定数変数_1_一覧_2_規格_3_条件_10_引継変数_13_引継条件_20_単価表_30_集計区分_40_ユーザー集計_50_特殊_60_経費_70_歩掛集計分類_80_市場単価労務歩掛_90_外注_100_水替え_110_明細ユーザー集計区分_120_主たる工種_130_ユニットプライス経費.ToString & ControlChars.Cr &
                                        r.A001_Key_変数名_一覧名_規格順序_選択順, cnt)
                            cnt += 1
                        Next
                    End If

                    ' 課題No.35 原価管理表作成機能追加に関わる Ｒ３年度改良 AddStart 2021.03.22
                    Dim drT031 As DataSet_Sekkeisyo.T031Row = Nothing
                    ' Without a T031 row, no row is processed and True is returned, as in the 積算
                    ' branch.
                    If db_SekkeisyoDataMgr.GetRow_T031_L000_L001(dsSekkeisyo, drT031, intSekkeiNo, int基礎データNo) Then

                        For Each row_U040 In lstU000_U040
                            Dim intHirerchyNo As Integer

                            strData(0) = ""
                            strData(1) = ""
                            strData(2) = ""
                            strData(3) = ""
                            strData(4) = ""

                            intHirerchyNo = row_U040.U000_L002_設計書階層カウントNo.Value
                            strKey = intHirerchyNo.ToString
                            ' Same upward walk as the 積算 branch, reading T041 instead of U041.
                            ' Slot 2 again takes the topmost level's value, and the other slots
                            ' take the nearest.
                            While dicIndex.ContainsKey(strKey)
                                If String.IsNullOrEmpty(strData(0)) AndAlso String.IsNullOrEmpty(lstU000_U040(dicIndex(strKey)).U040_M033_労務費一括割増) = False Then
                                    strData(0) = lstU000_U040(dicIndex(strKey)).U040_M033_労務費一括割増
                                End If
                                If String.IsNullOrEmpty(strData(1)) AndAlso String.IsNullOrEmpty(lstU000_U040(dicIndex(strKey)).U040_A040_明細ユーザー集計区分) = False Then
                                    strData(1) = lstU000_U040(dicIndex(strKey)).U040_A040_明細ユーザー集計区分
                                End If

                                strKey_2 = intHirerchyNo.ToString & ControlChars.Cr & "6" & ControlChars.Cr & "1" '追20210803
                                If dicIndex_2.ContainsKey(strKey_2) Then
                                    If dsSekkeisyo.T041.Item(dicIndex_2(strKey_2)).IsM010_データ4Null = False Then
                                        strData(2) = dsSekkeisyo.T041.Item(dicIndex_2(strKey_2)).M010_データ4
                                    End If
                                End If
                                If String.IsNullOrEmpty(strData(3)) Then
                                    strKey_2 = intHirerchyNo.ToString & ControlChars.Cr & "5" & ControlChars.Cr & "5" '追20210803
                                    If dicIndex_2.ContainsKey(strKey_2) Then
                                        If dsSekkeisyo.T041.Item(dicIndex_2(strKey_2)).IsM010_データ4Null = False Then
                                            strData(3) = dsSekkeisyo.T041.Item(dicIndex_2(strKey_2)).M010_データ4
                                        End If
                                    End If
                                End If
                                If String.IsNullOrEmpty(strData(4)) Then
                                    strKey_2 = intHirerchyNo.ToString & ControlChars.Cr & "5" & ControlChars.Cr & "8" '追20210803
                                    If dicIndex_2.ContainsKey(strKey_2) Then
                                        If dsSekkeisyo.T041.Item(dicIndex_2(strKey_2)).IsM010_データ4Null = False Then
                                            strData(4) = dsSekkeisyo.T041.Item(dicIndex_2(strKey_2)).M010_データ4
                                        End If
                                    End If
                                End If

                                intHirerchyNo = lstU000_U040(dicIndex(strKey)).U000_L004_設計書階層親No.Value
                                strKey = intHirerchyNo.ToString
                            End While

                            '積算データ登録
                            If String.IsNullOrEmpty(strData(0)) AndAlso drT031.IsM033_労務費一括割増Null = False Then
                                ' Fallback from T031, applied only when the walk found no 労務費一括割増.
                                strData(0) = drT031.M033_労務費一括割増
                            End If

                            '夜間等補正
                            If dic定数.ContainsKey("プロパティ規格動作：労務（夜間等）補正") AndAlso dic定数("プロパティ規格動作：労務（夜間等）補正") = "1" Then
                                ' Same rule as the 積算 branch: without a 区分 30 "労務費" or "市場単価"
                                ' entry in T042 for this row, the 労務費一括割増 is cleared.
                                Dim yakantou_hosei As Short = 30
                                If dicU042.ContainsKey(int基礎データNo.ToString & ControlChars.Cr & row_U040.U000_L002_設計書階層カウントNo.ToString & ControlChars.Cr & yakantou_hosei.ToString & ControlChars.Cr & "労務費") = False Then
                                    If dicU042.ContainsKey(int基礎データNo.ToString & ControlChars.Cr & row_U040.U000_L002_設計書階層カウントNo.ToString & ControlChars.Cr & yakantou_hosei.ToString & ControlChars.Cr & "市場単価") = False Then
                                        '労務費に夜間補正を含めず（含めて移動なら、積み残し）、夜間補正のみ移動の場合は、元外還データのクリアオンリー。
                                        strData(0) = ""
                                    End If
                                End If
                            End If

                            '明細単位　機械賃貸料　豪雪補正
                            If drT031.IsM021_損料単価_豪雪補正Null = False AndAlso String.IsNullOrEmpty(drT031.M021_損料単価_豪雪補正) = False Then
                                ' T031's 豪雪補正 overrides any hierarchy value, while 冬期補正 and 長期割引
                                ' below only fill empty slots.
                                strData(2) = drT031.M021_損料単価_豪雪補正 '若い行の豪雪補正が優先
                            End If
                            If String.IsNullOrEmpty(strData(3)) AndAlso drT031.IsM012_基礎単価_冬期補正Null = False AndAlso String.IsNullOrEmpty(drT031.M012_基礎単価_冬期補正) = False Then
                                strData(3) = drT031.M012_基礎単価_冬期補正
                            End If
                            If String.IsNullOrEmpty(strData(4)) AndAlso drT031.IsM014_基礎単価_機械賃貸長期割引Null = False AndAlso String.IsNullOrEmpty(drT031.M014_基礎単価_機械賃貸長期割引) = False Then
                                strData(4) = drT031.M014_基礎単価_機械賃貸長期割引
                            End If

                            If String.IsNullOrEmpty(row_U040.U040_A006_区分) = False Then
                                I000 = row_U040.U040_A006_区分
                            Else
                                I000 = ""
                            End If
                            If String.IsNullOrEmpty(row_U040.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価) = False Then
                                I020 = row_U040.U040_I020_集計区分_材料費_労務費_経費_損料_市場単価
                            Else
                                I020 = 0
                            End If
                            If String.IsNullOrEmpty(row_U040.U040_D000_対象年月日) = False Then
                                D000 = row_U040.U040_D000_対象年月日
                            Else
                                D000 = Today
                            End If
                            If String.IsNullOrEmpty(row_U040.U040_A001_明細ID) = False Then
                                A001 = row_U040.U040_A001_明細ID
                            Else
                                A001 = ""
                            End If
                            If String.IsNullOrEmpty(row_U040.U040_I023_単価区分_基礎価格区分) = False Then
                                I023 = row_U040.U040_I023_単価区分_基礎価格区分
                            Else
                                I023 = 0
                            End If


                            row_U040.U040_A011_名称 = row_U040.U040_A011_名称 & Get_名称Back(row_U040)

                            strKiKaku = Get_KikakuFront(dic定数, strData, I000, I020)
                            strKiKaku_Back = Get_KikakuBack(dic定数, strData, I000, D000, A001, I023)

                            row_U040.U040_A012_規格 = strKiKaku & row_U040.U040_A012_規格 & strKiKaku_Back

                            ' This branch has no parent 30 to 50 skip, so every row of the list is
                            ' registered when its correction text is non-empty.
                            If String.IsNullOrEmpty(Get_KikakuRoumuHosei(dic定数, strData, I000, I020)) = False Then
                                Innsatu_Global_Data._dic規格_労務補正.Add(strWaku & ControlChars.Cr & row_U040.U000_L002_設計書階層カウントNo.ToString, Get_KikakuRoumuHosei(dic定数, strData, I000, I020))
                            End If

                            If String.IsNullOrEmpty(Get_RoumuHosei(strData, I000, I020)) = False Then
                                Innsatu_Global_Data._dic労務一括割増.Add(strWaku & ControlChars.Cr & row_U040.U000_L002_設計書階層カウントNo.ToString, Get_RoumuHosei(strData, I000, I020))
                            End If
                        Next
                    End If

                End If

            End If

            ' Reached for an empty list, a missing 031 row, or a completed loop; all of these
            ' return True.
            Return blnReturn
        Catch ex As Exception
            ' The full exception text goes to the event log, while the file log below records only
            ' the message.
            myEventlog.WriteEntry(ex.ToString, System.Diagnostics.EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
            ' Rows and shared dictionary entries changed before the exception are not rolled back.
            Return False
        End Try

    End Function

End Class
