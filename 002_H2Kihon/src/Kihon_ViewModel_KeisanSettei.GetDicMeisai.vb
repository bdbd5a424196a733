' Builds the rows of a detail-level rounding settings screen from a settings dictionary, and the
' tree that frames one item. GetKeisanSettei_Dic_明細_項目別 asks GetRow_KeisanSettei_Meisai for the
' row of one chosen item. GetKeisanSettei_Dic_明細 walks every key of the dictionary, adds rows for
' the keys it knows, then appends two 諸雑費 rows for detail classes A, B, C and J. Both loaders
' replace _KeisanSettei_MeisaiCollection only at the end and mark it unchanged. They share the
' lazily created _明細金額端数処理桁Items and turn digit-and-mode pairs into a value and a condition
' through Get明細金額端数処理From丸め桁And端数処理. CreatTreeViewModel計算設定端数処理_明細項目別 separately rebuilds a
' two-level tree for one item.
Imports System.ComponentModel
Imports H2Classes.Model
Imports SkClasses
Imports SkClasses.WPF
Imports SkClasses.WPF.Collections
Imports SkClasses.Common
Imports SkClasses.Common.SkLog

Partial Public Class Kihon_ViewModel_KeisanSettei : Implements INotifyPropertyChanged, IDisposable

    ''' <summary>
    ''' Digit choices handed to Get明細金額端数処理From丸め桁And端数処理. Either loader creates it on first use and
    ''' later calls reuse it, so both see the same instance.
    ''' </summary>
    Protected _明細金額端数処理桁Items As 明細金額端数処理桁数Items

    ''' <summary>
    ''' Parent detail class taken from the 親明細区分 key in GetKeisanSettei_Dic_明細 and exposed read-only
    ''' through 明細プロパティ設定親明細区分.
    ''' </summary>
    Protected _明細プロパティ設定親明細区分 As String



    ''' <summary>
    ''' 項目の行データを取得
    ''' </summary>
    Protected Function GetRow_KeisanSettei_Meisai(strKomoku As String, dic設定Prm As Dictionary(Of String, Object)) As Row_KeisanSettei_Meisai
        ' Helper whose ValueGet reads a key from dic設定Prm; every call below passes an empty string
        ' as the default.
        Dim dic As New SkClasses.Common.Dictionary
        Dim sds As New SkClasses.Common.SkStringMath.SkStringData
        ' Any exception here is passed on to the caller.
        Try
            ' The 明細金額 case passes this cache on, so it must exist before the Select runs.
            If _明細金額端数処理桁Items Is Nothing Then
                _明細金額端数処理桁Items = New 明細金額端数処理桁数Items
            End If

            Dim dr96 As New Row_KeisanSettei_Meisai
            ' Each known item key yields one row with fixed name, category and 設定区分 texts, plus a
            ' value read from dic設定Prm. Any other key ends in Case Else, and the method returns
            ' Nothing.
            Select Case strKomoku
                Case "明細数量"
                    dr96.名称 = "明細_数量_端数処理"
                    dr96.名称_ID = "明細_数量_端数処理"
                    dr96.分類１ = "明細プロパティ"
                    dr96.分類２ = "明細_数量"
                    dr96.分類３ = ""
                    dr96.名称_表示用 = "端数処理"
                    dr96.区分 = ""
                    dr96.設定区分 = "明細種類別端数処理"
                    dr96.集計区分 = ""
                    dr96.設定値 = CStr(dic.ValueGet(dic設定Prm, "数量端数処理", ""))
                Case "明細単価"
                    dr96.名称 = "明細_単価_端数処理"
                    dr96.名称_ID = "明細_単価_端数処理"
                    dr96.分類１ = "明細プロパティ"
                    dr96.分類２ = "明細_単価"
                    dr96.分類３ = ""
                    dr96.名称_表示用 = "端数処理"
                    dr96.区分 = ""
                    dr96.設定区分 = "明細種類別端数処理"
                    dr96.集計区分 = ""
                    ' Relies on _vm明細種類別端数処理 already existing; GetKeisanSettei_Dic_明細_項目別 creates
                    ' it before calling here. The returned dictionary maps stored rounding names
                    ' to the value shown in the row.
                    Dim dic端数処理用関数 = _vm明細種類別端数処理.Get端数処理関数一覧()

                    ' 設定値を取得
                    Dim str単価端数処理 = CStr(dic.ValueGet(dic設定Prm, "単価端数処理", ""))

                    ' "数値単価" が含まれている場合、古い名前を現在の名称に置き換える
                    If str単価端数処理 IsNot Nothing AndAlso str単価端数処理.Contains("数値単価") Then
                        ' A stored name containing 数値単価 is looked up with 数値 in its place, so
                        ' older names still match the function list.
                        str単価端数処理 = str単価端数処理.Replace("数値単価", "数値")
                    End If

                    ' A name that is not a key of the function list, even after the rename, leaves
                    ' the row value blank instead of failing the lookup.
                    If dic端数処理用関数.ContainsKey(str単価端数処理) Then
                        dr96.設定値 = dic端数処理用関数(str単価端数処理)
                    Else
                        dr96.設定値 = ""
                    End If

                    ' --テスト用
                    If myFilelog Is Nothing Then Exit Select
                    ' Trace of the stored name and the resolved value. It runs only when myFilelog
                    ' is set, because the Exit Select above skips it otherwise.
                    myFilelog.Append("単価端数処理=" & str単価端数処理 & " : " & dr96.設定値, EventLogEntryType.Error, 0)
                Case "明細金額"
                    dr96.名称 = "明細_金額_端数処理"
                    dr96.名称_ID = "明細_金額_端数処理"
                    dr96.分類１ = "明細プロパティ"
                    dr96.分類２ = "明細_金額"
                    dr96.分類３ = ""
                    dr96.名称_表示用 = "端数処理"
                    dr96.区分 = ""
                    dr96.設定区分 = "明細種類別端数処理"
                    dr96.集計区分 = ""
                    Dim str明細端数処理 = CStr(dic.ValueGet(dic設定Prm, "明細端数処理", ""))

                    Dim str端数処理 = ""
                    Dim str条件式 = ""
                    ' Combines the digit text from 明細丸め桁 with the mode from 明細端数処理. When the
                    ' helper returns True, str端数処理 and str条件式 become the row's value and
                    ' condition; otherwise both stay blank.
                    If Get明細金額端数処理From丸め桁And端数処理(CStr(dic.ValueGet(dic設定Prm, "明細丸め桁", "")), str明細端数処理, str端数処理, _明細金額端数処理桁Items, True, str条件式) Then
                        dr96.設定値 = str端数処理
                        dr96.条件式 = str条件式
                    Else
                        dr96.設定値 = ""
                        dr96.条件式 = ""
                    End If
                Case "表題単位当たり"
                    dr96.名称 = "表題_単位当たり_小数端数処理"
                    dr96.名称_ID = "表題_単位当たり_小数端数処理"
                    dr96.名称_表示用 = "端数処理"
                    dr96.分類１ = "明細プロパティ"
                    dr96.分類２ = "表題_単位当たり"
                    dr96.分類３ = "小数端数処理"
                    dr96.区分 = ""
                    dr96.設定区分 = "明細種類別端数処理"
                    dr96.集計区分 = ""

                    Dim strTemp = CStr(dic.ValueGet(dic設定Prm, "表題端数処理", ""))
                    Dim dr_T400 = Get_端数処理選択リストFromT400()
                    ' First tries to read the stored text as an entry of the T400 selection list.
                    ' On success the row keeps whatever this call left in 設定値, and the
                    ' special-rounding path below is skipped.
                    If Me.HasusyoriConvertFromOldDataToString("明細種類別小数端数処理", strTemp, dr96.設定値, dr_T400) Then
                        Exit Select
                    End If
                    dr96.設定値 = ""
                    Dim str特殊端数処理 As String = strTemp
                    Dim str端数処理 = ""
                    ' The text is converted to a key and resolved. An empty key gives a blank row.
                    ' A key found in _dic特殊端数処理 gives its mapped name with an empty condition. Any
                    ' other key gives 設定値 "計算式" and keeps the converted text as the condition, so
                    ' an unknown key K ends as 計算式 with condition K.
                    str特殊端数処理 = sds.KeywordHenkanToKey(str特殊端数処理)
                    If String.IsNullOrEmpty(str特殊端数処理) Then
                        str端数処理 = ""
                    Else
                        ' Called each time before _dic特殊端数処理 is read; the Nothing check below
                        ' still guards the lookup.
                        Me.Creat特殊端数処理()
                        If Me._dic特殊端数処理 IsNot Nothing AndAlso Me._dic特殊端数処理.ContainsKey(str特殊端数処理) Then
                            str端数処理 = Me._dic特殊端数処理.Item(str特殊端数処理)
                            str特殊端数処理 = ""
                        Else
                            str端数処理 = "計算式"
                        End If
                    End If
                    If String.IsNullOrEmpty(str端数処理) = False Then
                        dr96.設定値 = str端数処理
                        dr96.条件式 = str特殊端数処理
                    Else
                        dr96.設定値 = ""
                        dr96.条件式 = ""
                    End If
                Case "表題有効桁数"
                    dr96.名称 = "表題_単位当たり_諸雑費有効桁"
                    dr96.名称_ID = "表題_単位当たり_諸雑費有効桁"
                    dr96.分類１ = ""
                    dr96.分類２ = "表題_単位当たり"
                    dr96.分類３ = "諸雑費有効桁"
                    dr96.区分 = ""
                    dr96.設定区分 = "明細種類別端数処理"
                    dr96.集計区分 = ""

                    ' A stored Nothing stays Nothing after CStr, so it is mapped to an empty
                    ' string below.
                    Dim ss = CStr(dic.ValueGet(dic設定Prm, "表題有効桁数", ""))
                    If ss Is Nothing Then
                        dr96.設定値 = ""
                    Else
                        dr96.設定値 = ss
                    End If
                Case Else
                    dr96 = Nothing
            End Select

            Return dr96
        Catch ex As Exception
            ' Rethrows with the original stack; GetKeisanSettei_Dic_明細_項目別 catches it and returns
            ' False.
            Throw
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Loads the rows for the single item named by the 設定項目 key. On any exception it returns False,
    ''' and the collection, current row and change flag keep their previous values.
    ''' </summary>
    Public Function GetKeisanSettei_Dic_明細_項目別(dic設定Prm As Dictionary(Of String, Object)) As Boolean
        Me._計算設定DataUpdate = False

        Dim dic As New SkClasses.Common.Dictionary

        Dim dr_T400 = Get_端数処理選択リストFromT400()
        Try
            ' Both sub-view-models are created on demand; GetRow_KeisanSettei_Meisai reads the
            ' price rounding list from the first one.
            If _vm明細種類別端数処理 Is Nothing Then
                _vm明細種類別端数処理 = New Kihon_ViewModel_明細種類別端数処理
            End If
            If _vm明細種類別小数端数処理 Is Nothing Then
                _vm明細種類別小数端数処理 = New Kihon_ViewModel_明細種類別小数端数処理
            End If
            Dim icol As New ItemPropertyChangedObservableCollection(Of Row_KeisanSettei_Meisai)
            ' An item name that GetRow_KeisanSettei_Meisai does not match yields Nothing, which is
            ' not added, so the collection stays empty.
            Dim strKomoku = CStr(dic.ValueGet(dic設定Prm, "設定項目", ""))
            Me.計算設定名称 = ""
            Dim dr96 = Me.GetRow_KeisanSettei_Meisai(strKomoku, dic設定Prm)
            If dr96 IsNot Nothing Then icol.Add(dr96)
            ' The per-unit heading item shows two rows: its own rounding row, then the
            ' significant-digit row built from the same dictionary.
            If strKomoku = "表題単位当たり" Then
                Dim drt97 = Me.GetRow_KeisanSettei_Meisai("表題有効桁数", dic設定Prm)
                icol.Add(drt97)
            End If

            ' The current row is the item's own row, the first in the collection. It is Nothing
            ' for an unrecognised item.
            Me._Current端数処理個別詳細設定明細 = dr96
            Me._KeisanSettei_MeisaiCollection = icol
            Me._ChangedKeisanSetteiMeisai = False

        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Rebuilds the rounding tree for one item: a root node and one child labelled with the item's
    ''' node type name. Both are handed to CreatTreeViewModel計算設定端数処理Kaiso, and the root is kept.
    ''' </summary>
    Private Sub CreatTreeViewModel計算設定端数処理_明細項目別(strKomoku As String)
        Dim vm As New TreeViewModel_計算設定_端数処理
        Dim nodeType As Integer = 0
        ' Node type names indexed by nodeType. 明細金額 picks index 1 (明細_金額), 明細数量 index 6 (明細_数量)
        ' and 表題単位当たり index 2. 明細単価, or any item not listed, stays at 0 (明細_単価).
        Dim sNodeTypes() As String = {"明細_単価", "明細_金額", "表題_単位当たり", "表題_金額", "数量率", "単価率", "明細_数量"}
        Select Case strKomoku
            Case "明細金額"
                nodeType = 1
            Case "明細数量"
                nodeType = 6
            Case "明細単価"
                nodeType = 0
            Case "表題単位当たり"
                nodeType = 2
        End Select

        Dim vmRoot = New TreeViewModel_計算設定_端数処理("",
"0",
"-1",
1,
-1,
False,
               "端数処理設定", Nothing, "明細プロパティ", False, "", "", "", "", "")

        ' The child uses the node type name as its label and as its last two arguments, and is
        ' tagged with 内訳種類 明細プロパティ. Its third argument "0" matches the root's second argument.
        vm = New TreeViewModel_計算設定_端数処理("",
                                                  "800",
                                                  "0",
                                                  1,
                                                  1,
                                                  False, sNodeTypes(nodeType), Nothing, "明細種類別", False, "", "", "", sNodeTypes(nodeType), sNodeTypes(nodeType)
                                                 ) With {.内訳種類 = "明細プロパティ"}

        ' An existing list is cleared and refilled rather than replaced, so every holder of it
        ' sees only the single new child.
        If _TreeViewModel計算設定端数処理 Is Nothing Then
            _TreeViewModel計算設定端数処理 = New List(Of TreeViewModel_計算設定_端数処理)
        Else
            _TreeViewModel計算設定端数処理.Clear()
        End If
        _TreeViewModel計算設定端数処理.Add(vm)

        CreatTreeViewModel計算設定端数処理Kaiso(vmRoot, _TreeViewModel計算設定端数処理)

        _TreeViewModel計算設定端数処理Root = vmRoot
    End Sub
    ''' <summary>
    ''' Set only by GetKeisanSettei_Dic_明細, from the 親明細区分 key.
    ''' </summary>
    Public ReadOnly Property 明細プロパティ設定親明細区分 As String
        Get
            Return Me._明細プロパティ設定親明細区分
        End Get
    End Property
    ''' <summary>
    ''' Set by GetKeisanSettei_Dic_明細 from the 明細区分 key; its value decides whether the two 諸雑費 rows
    ''' are appended.
    ''' </summary>
    Public ReadOnly Property 明細プロパティ設定明細区分 As String
        Get
            Return Me._明細プロパティ設定明細区分
        End Get
    End Property

    ''' <remarks>「明細種類別端数処理」</remarks>
    Public Function GetKeisanSettei_Dic_明細(dic設定Prm As Dictionary(Of String, Object)) As Boolean
        ' Builds rows from every key of dic設定Prm. On any exception it returns False and the
        ' previous collection stays in place, although the two 明細区分 fields may already hold the
        ' new values.
        Me._計算設定DataUpdate = False
        Dim dic As New SkClasses.Common.Dictionary
        If _明細金額端数処理桁Items Is Nothing Then
            _明細金額端数処理桁Items = New 明細金額端数処理桁数Items
        End If
        Dim 桁Items As 明細金額端数処理桁数Items = _明細金額端数処理桁Items
        Dim dr_T400 = Get_端数処理選択リストFromT400()
        Dim sds As New SkClasses.Common.SkStringMath.SkStringData
        Try
            If _vm明細種類別端数処理 Is Nothing Then
                _vm明細種類別端数処理 = New Kihon_ViewModel_明細種類別端数処理
            End If
            If _vm明細種類別小数端数処理 Is Nothing Then
                _vm明細種類別小数端数処理 = New Kihon_ViewModel_明細種類別小数端数処理
            End If
            Dim icol As New ItemPropertyChangedObservableCollection(Of Row_KeisanSettei_Meisai)
            Me.計算設定名称 = ""
            Dim str明細種類 = CStr(dic.ValueGet(dic設定Prm, "明細種類", ""))
            ' Stored before the loop, so these fields are updated even when a later step throws.
            Me._明細プロパティ設定親明細区分 = CStr(dic.ValueGet(dic設定Prm, "親明細区分", ""))
            Me._明細プロパティ設定明細区分 = CStr(dic.ValueGet(dic設定Prm, "明細区分", ""))
            ' Rows follow the dictionary's enumeration order. A row appears only when its trigger
            ' key is present: the amount row needs 明細丸め桁, even though its mode comes from 明細端数処理.
            For Each kvp In dic設定Prm
                Dim str項目名 = kvp.Key
                Select Case str項目名
                    ' 明細種類 and 明細_数量_端数処理 match empty cases and add no row; unknown keys fall to
                    ' the empty Case Else.
                    Case "明細種類"
                    Case "明細丸め桁"
                        Dim dr96 As New Row_KeisanSettei_Meisai
                        dr96.名称 = "明細_金額_端数処理"
                        dr96.名称_ID = "明細_金額_端数処理"
                        dr96.分類１ = "明細プロパティ"
                        dr96.分類２ = "明細_金額"
                        dr96.分類３ = ""
                        dr96.名称_表示用 = "端数処理"
                        dr96.区分 = ""
                        dr96.設定区分 = "明細種類別端数処理"
                        dr96.集計区分 = ""
                        Dim str明細端数処理 = CStr(dic.ValueGet(dic設定Prm, "明細端数処理", ""))

                        Dim str端数処理 = ""
                        Dim str条件式 = ""
                        ' Same digit-and-mode resolution as the single-item path, with the digit
                        ' taken from this entry's value and the mode looked up by key.
                        If Get明細金額端数処理From丸め桁And端数処理(CStr(kvp.Value), str明細端数処理, str端数処理, 桁Items, True, str条件式) Then
                            dr96.設定値 = str端数処理
                            dr96.条件式 = str条件式
                        Else
                            dr96.設定値 = ""
                            dr96.条件式 = ""
                        End If
                        icol.Add(dr96)
                    Case "明細_数量_端数処理"
                    Case "表題端数処理"
                        Dim dr96 As New Row_KeisanSettei_Meisai
                        dr96.名称 = "表題_単位当たり_小数端数処理"
                        dr96.名称_ID = "表題_単位当たり_小数端数処理"
                        dr96.分類１ = ""
                        dr96.分類２ = "表題_単位当たり"
                        dr96.分類３ = "小数端数処理"
                        dr96.区分 = ""
                        dr96.設定区分 = "明細種類別端数処理"
                        dr96.集計区分 = ""
                        ' A Nothing value gives a blank row. Otherwise the T400 conversion is
                        ' tried first, and the special-rounding lookup runs only when it fails.
                        ' This matches GetRow_KeisanSettei_Meisai, except that here 分類１ stays
                        ' blank and no display name is set.
                        If IsNothing(kvp.Value) Then
                            dr96.設定値 = ""
                        Else
                            If Me.HasusyoriConvertFromOldDataToString("明細種類別小数端数処理", CStr(kvp.Value), dr96.設定値, dr_T400) = False Then
                                dr96.設定値 = ""
                                Dim str特殊端数処理 As String
                                Dim str端数処理 = ""
                                str特殊端数処理 = sds.KeywordHenkanToKey(kvp.Value)
                                If String.IsNullOrEmpty(str特殊端数処理) Then
                                    str端数処理 = ""
                                Else
                                    Me.Creat特殊端数処理()
                                    If Me._dic特殊端数処理 IsNot Nothing AndAlso Me._dic特殊端数処理.ContainsKey(str特殊端数処理) Then
                                        str端数処理 = Me._dic特殊端数処理.Item(str特殊端数処理)
                                        str特殊端数処理 = ""
                                    Else
                                        str端数処理 = "計算式"
                                    End If
                                End If
                                If String.IsNullOrEmpty(str端数処理) = False Then
                                    dr96.設定値 = str端数処理
                                    dr96.条件式 = str特殊端数処理
                                Else
                                    dr96.設定値 = ""
                                    dr96.条件式 = ""
                                End If
                            End If
                        End If
                        icol.Add(dr96)
                    Case "表題有効桁数"
                        Dim dr96 As New Row_KeisanSettei_Meisai
                        dr96.名称 = "表題_単位当たり_諸雑費有効桁"
                        dr96.名称_ID = "表題_単位当たり_諸雑費有効桁"
                        dr96.分類１ = ""
                        dr96.分類２ = "表題_単位当たり"
                        dr96.分類３ = "諸雑費有効桁"
                        dr96.区分 = ""
                        dr96.設定区分 = "明細種類別端数処理"
                        dr96.集計区分 = ""

                        If IsNothing(kvp.Value) Then
                            dr96.設定値 = ""
                        Else
                            dr96.設定値 = CStr(kvp.Value)
                        End If
                        icol.Add(dr96)
                    ' Pairs this entry's digit value with the mode stored under 数量率端数処理, resolved
                    ' by the same helper as the amount row.
                    Case "数量率丸め桁"
                        ' 計算結果テスト　20251107すっきり詳細追加
                        Dim dr96 As New Row_KeisanSettei_Meisai
                        dr96.名称 = "数量率_端数処理"
                        dr96.名称_ID = "数量率_端数処理"
                        dr96.名称_表示用 = "端数処理"
                        dr96.分類１ = "数量率"
                        dr96.分類２ = "数量率"
                        dr96.区分 = ""
                        dr96.設定区分 = "数量率端数処理"
                        dr96.集計区分 = ""
                        Dim str数量率端数処理 = CStr(dic.ValueGet(dic設定Prm, "数量率端数処理", ""))

                        Dim str端数処理 = ""
                        Dim str条件式 = ""
                        If Get明細金額端数処理From丸め桁And端数処理(CStr(kvp.Value), str数量率端数処理, str端数処理, 桁Items, True, str条件式) Then
                            dr96.設定値 = str端数処理
                            dr96.条件式 = str条件式
                        Else
                            dr96.設定値 = ""
                            dr96.条件式 = ""
                        End If
                        icol.Add(dr96)

                    ' Mirrors the quantity-rate row, taking its mode from 単価率端数処理; it also uses
                    ' 設定区分 数量率端数処理.
                    Case "単価率丸め桁"
                        ' 計算結果テスト　20251107すっきり詳細追加
                        Dim dr96 As New Row_KeisanSettei_Meisai
                        dr96.名称 = "単価率_端数処理"
                        dr96.名称_ID = "単価率_端数処理"
                        dr96.名称_表示用 = "端数処理"
                        dr96.分類１ = "単価率"
                        dr96.分類２ = "単価率"
                        dr96.区分 = ""
                        dr96.設定区分 = "数量率端数処理"
                        dr96.集計区分 = ""
                        Dim str単価率端数処理 = CStr(dic.ValueGet(dic設定Prm, "単価率端数処理", ""))

                        Dim str端数処理 = ""
                        Dim str条件式 = ""
                        If Get明細金額端数処理From丸め桁And端数処理(CStr(kvp.Value), str単価率端数処理, str端数処理, 桁Items, True, str条件式) Then
                            dr96.設定値 = str端数処理
                            dr96.条件式 = str条件式
                        Else
                            dr96.設定値 = ""
                            dr96.条件式 = ""
                        End If
                        icol.Add(dr96)

                    ' The stored value is passed through as text and is blank when Nothing.
                    Case "表題_合計金額_端数処理"
                        Dim dr96 As New Row_KeisanSettei_Meisai
                        dr96.名称 = "表題_合計金額_端数処理"
                        dr96.名称_ID = "表題_合計金額_端数処理"
                        dr96.分類１ = ""
                        dr96.分類２ = "表題_合計金額"
                        dr96.分類３ = ""
                        dr96.区分 = ""
                        dr96.設定区分 = "明細種類別端数処理"
                        dr96.集計区分 = ""
                        If IsNothing(kvp.Value) Then
                            dr96.設定値 = ""
                        Else
                            dr96.設定値 = CStr(kvp.Value)
                        End If
                        icol.Add(dr96)
                    Case Else
                End Select
            Next

            ' #3525 2025/11/05 追加の新機能に合わせて表示内容を変更するため、諸雑費の新項目を追加
            If Me._明細プロパティ設定明細区分 = "A" OrElse Me._明細プロパティ設定明細区分 = "B" OrElse Me._明細プロパティ設定明細区分 = "C" OrElse Me._明細プロパティ設定明細区分 = "J" Then
                ' Appended after the loop, so these rows always come last. 設定値 is Nothing when the
                ' key is absent or blank; otherwise it is the text of a Boolean, so "1" gives
                ' "True" and "0" gives "False".
                Dim dr1 As New Row_KeisanSettei_Meisai
                With dr1
                    .名称 = "諸雑費合計額"
                    .名称_ID = "諸雑費行までの合計額"
                    .分類１ = "単価表"
                    .分類２ = "諸雑費"
                    .区分 = ""
                    .設定区分 = "端数処理共通"
                    .集計区分 = ""
                    If dic設定Prm.ContainsKey("諸雑費行までの合計額") Then
                        If dic設定Prm("諸雑費行までの合計額") Is Nothing OrElse String.IsNullOrWhiteSpace(CStr(dic設定Prm("諸雑費行までの合計額"))) Then
                            .設定値 = Nothing
                        Else
                            .設定値 = CStr(dic設定Prm("諸雑費行までの合計額").ToString() = "1")
                        End If
                    Else
                        .設定値 = Nothing
                    End If
                End With
                icol.Add(dr1)

                ' Built with the same rules as the previous row, keyed by the 率または端数処理 total.
                Dim dr2 As New Row_KeisanSettei_Meisai
                With dr2
                    .名称 = "諸雑費行「率または端数処理」までの合計額"
                    .名称_ID = "諸雑費行「率または端数処理」までの合計額"
                    .分類１ = "単価表"
                    .分類２ = "諸雑費"
                    .区分 = ""
                    .設定区分 = "端数処理共通"
                    .集計区分 = ""
                    If dic設定Prm.ContainsKey("諸雑費行「率または端数処理」までの合計額") Then
                        If dic設定Prm("諸雑費行「率または端数処理」までの合計額") Is Nothing OrElse String.IsNullOrWhiteSpace(CStr(dic設定Prm("諸雑費行「率または端数処理」までの合計額"))) Then
                            .設定値 = Nothing
                        Else
                            .設定値 = CStr(dic設定Prm("諸雑費行「率または端数処理」までの合計額").ToString() = "1")
                        End If
                    Else
                        .設定値 = Nothing
                    End If
                End With
                icol.Add(dr2)

            End If

            ' The collection is replaced only after every row has been built, then marked
            ' unchanged.
            Me._KeisanSettei_MeisaiCollection = icol
            Me._ChangedKeisanSetteiMeisai = False

        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

End Class
