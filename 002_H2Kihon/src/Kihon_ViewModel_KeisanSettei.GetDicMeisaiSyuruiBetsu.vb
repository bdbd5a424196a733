' Builds the detail rows for per-detail-type rounding settings from a settings dictionary. Its
' "Data" entry holds saved rows, and its other keys hold flat values that are converted from older
' rounding codes. The public method parses the saved rows, then walks each combination of seven
' heading levels and four calculation kinds. For each one it finds the expected row by its ID or
' appends a new one, fills values through the private conversion helpers, and publishes the list
' as an observable collection. The helpers turn a digit count and a rounding code or expression
' into a rounding name plus an optional expression. The remaining members pass parameter-centre
' settings through to the construction-package view model and serialize the header's detail rows
' to XML.
Imports SkClasses.Common.SkStringMath.ModuleSkStringMath
Imports H2Classes.ViewModel
Imports H2Classes.Model
Imports SkClasses.Common
Partial Public Class Kihon_ViewModel_KeisanSettei
    Implements System.ComponentModel.INotifyPropertyChanged
    Implements IDisposable

#Region "行クラス"


#End Region

#Region "設計書_積算オプションのTrim"

#Region "データベースより計算設定を読み取る"
#Region "見積設定を見積書、内訳に分けない場合"

    ''' <summary>
    ''' Returns False when Global_Variable is unset or any step throws; on success it replaces
    ''' _KeisanSettei_MeisaiCollection. Saved rows are reused when their 名称_ID matches an expected
    ''' ID, and missing rows are appended with their category fields set. Because rows are found by
    ''' ID first, the same expected ID is never added twice.
    ''' </summary>
    Public Function GetKeisanSettei_Dic_ForEH_MeisaiSyuruiBetsu(ByVal dic設定Prm As Dictionary(Of String, Object)) As Boolean
        Dim str端数 As String = String.Empty
        Dim str新端数処理 As String = String.Empty
        Dim str計算式 As String = String.Empty
        Dim int丸め桁_strOut As String
        ' Seven heading levels crossed with the four calculation kinds below give 28 combinations;
        ' each case of the Select skips the levels it does not apply to.
        Dim strKihonName_OutArray() As String = {"工事", "種目", "科目", "中科目", "細目", "別紙明細", "代価表"}
        Dim strKihonstrKeisanOutArray() As String = {"明細_金額",
                                                     "表題_単位当たり",
                                                     "基礎単価・損料単価",
                                                     "明細_単価"}

        Dim rowkeisanSettei_Meisai As Row_KeisanSettei_Meisai

        Dim kihon_row As Row_KeisanSettei_Header
        Dim strName_ID As String
        Dim str新名前ID As String
        Dim aliasName As String
        ' Shared keyword converter; KeywordHenkanToKey is applied to expressions before they are
        ' matched to an alias or stored in 条件式.
        Dim _strKeisan As SkClasses.Common.SkStringMath.SkStringData = New SkClasses.Common.SkStringMath.SkStringData

        Try
            If IsNothing(Global_Variable) Then
                Return False
            End If
            計算設定名称 = " "

            ' Created once and kept in fields so later calls reuse them; the digit items supply
            ' the rounding-digit text, and the two view models map expressions to alias function
            ' names in the steps below.
            If IsNothing(_明細金額端数処理桁Items) Then
                _明細金額端数処理桁Items = New 明細金額端数処理桁数Items
            End If
            Dim ri明細金額端数処理桁Items = _明細金額端数処理桁Items
            If IsNothing(_vm明細種類別端数処理) Then
                _vm明細種類別端数処理 = New Kihon_ViewModel_明細種類別端数処理
            End If
            If IsNothing(_vm明細種類別小数端数処理) Then
                _vm明細種類別小数端数処理 = New Kihon_ViewModel_明細種類別小数端数処理
            End If

            Dim keisanSetteiLoadAndSave As New KeisanSettei_LoadAndSave
            Dim sub_dic As New Dictionary
            ' A missing "Data" key yields the default "", which leads to an empty list, so every
            ' expected row below is created new.
            Dim strKeisanSetteiDicData As String = sub_dic.ValueGet(dic設定Prm, "Data", "")
            Dim ls_Row_KeisanSettei_Meisai As List(Of Row_KeisanSettei_Meisai)
            If String.IsNullOrEmpty(strKeisanSetteiDicData) Then
                ls_Row_KeisanSettei_Meisai = New List(Of Row_KeisanSettei_Meisai)
                ls_Row_KeisanSettei_Meisai.Clear()
            ElseIf keisanSetteiLoadAndSave.Keisansetei_Read_Main(strKeisanSetteiDicData, kihon_row) Then
                ls_Row_KeisanSettei_Meisai = kihon_row.Row_KeisanSettei_Meisai1
            Else
                ls_Row_KeisanSettei_Meisai = New List(Of Row_KeisanSettei_Meisai)
                ls_Row_KeisanSettei_Meisai.Clear()
            End If

            ' Fetched once before the loops and passed to every old-data conversion and alias
            ' lookup for the 表題_単位当たり rows.
            Dim r端数処理 = Get_端数処理選択リストFromT400()
            For Each strKihonName In strKihonName_OutArray
                For Each strkeisan In strKihonstrKeisanOutArray
                    ' Reset for each combination so a value produced in the previous case cannot
                    ' reach a row whose helper leaves it unassigned.
                    str新端数処理 = String.Empty
                    rowkeisanSettei_Meisai = Nothing
                    Select Case strkeisan
                        Case "明細_単価"
                            ' Only 細目 and 別紙明細 get unit-price rows; other levels go straight to
                            ' the next calculation kind.
                            If strKihonName <> "細目" AndAlso strKihonName <> "別紙明細" Then Continue For
                            Dim arr明細種類 = {"代価表", "未設定"}
                            For Each r明細種類 In arr明細種類
                                ' Here the detail type sits between level and kind, e.g. 細目 with
                                ' 代価表 gives "細目_代価表_明細_単価_端数処理", unlike the parenthesised suffix
                                ' used by the other kinds. No dictionary value is read for these
                                ' four rows; the code only makes sure they exist.
                                strName_ID = String.Format("{0}_{2}_{1}_端数処理", strKihonName, strkeisan, r明細種類)
                                str新名前ID = String.Format("{0}_{2}_{1}_端数処理", strKihonName, strkeisan, r明細種類)
                                ' When no replacement display name exists, the raw detail type
                                ' name is shown instead.
                                If Get明細種類置換え名称(r明細種類, aliasName) = False Then
                                    aliasName = r明細種類
                                End If
                                rowkeisanSettei_Meisai = Get計算設定明細(strName_ID, ls_Row_KeisanSettei_Meisai)
                                If IsNothing(rowkeisanSettei_Meisai) Then
                                    rowkeisanSettei_Meisai = New Row_KeisanSettei_Meisai With {.名称 = str新名前ID, .名称_ID = strName_ID, .分類１ = strKihonName, .分類２ = strkeisan, .分類３ = "端数処理",
                                       .名称_表示用 = aliasName,
                                        .区分 = "",
                                    .設定区分 = "明細種類別端数処理",
                                    .集計区分 = r明細種類}
                                    ls_Row_KeisanSettei_Meisai.Add(rowkeisanSettei_Meisai)
                                End If
                            Next
                            Continue For
                        Case "明細_金額"
                            ' The amount row exists for all seven levels, e.g. "工事_明細_金額_端数処理".
                            strName_ID = String.Format("{0}_{1}_端数処理", strKihonName, strkeisan)
                            str新名前ID = String.Format("{0}_{1}_端数処理", strKihonName, strkeisan)

                            rowkeisanSettei_Meisai = Get計算設定明細(strName_ID, ls_Row_KeisanSettei_Meisai)
                            If IsNothing(rowkeisanSettei_Meisai) Then
                                rowkeisanSettei_Meisai = New Row_KeisanSettei_Meisai With {.名称 = str新名前ID, .名称_ID = strName_ID, .分類１ = strKihonName, .分類２ = strkeisan, .分類３ = "端数処理",
                                            .名称_表示用 = "端数処理",
                                                .区分 = "",
                                            .設定区分 = "明細種類別端数処理",
                                            .集計区分 = ""}
                                ls_Row_KeisanSettei_Meisai.Add(rowkeisanSettei_Meisai)
                            End If

                            ' The value comes from "<level>明細丸め桁" and "<level>明細端数処理", e.g.
                            ' "細目明細丸め桁", and is written onto reused rows too, so the dictionary
                            ' overrides a saved value.
                            int丸め桁_strOut = sub_dic.ValueGet(dic設定Prm, strKihonName & "明細丸め桁", "")
                            ' The helper returns False only when it catches an exception, so an
                            ' empty result still overwrites 設定値 and 条件式 with empty strings.
                            If Get明細金額端数処理From丸め桁And端数処理(
                                int丸め桁_strOut,
                                sub_dic.ValueGet(dic設定Prm, strKihonName & "明細端数処理", ""),
                                str新端数処理, ri明細金額端数処理桁Items, True, str計算式) Then 'Ture は　計算式を返す

                                rowkeisanSettei_Meisai.設定値 = str新端数処理
                                rowkeisanSettei_Meisai.条件式 = str計算式
                            End If
                            ' Per-detail-type amount rows: 細目 gets 別紙明細 and 代価表, 別紙明細 and 代価表 get
                            ' 代価表 only, and the four upper levels get none.
                            Dim arr明細種類 As String()
                            If strKihonName = "細目" Then
                                arr明細種類 = {"別紙明細", "代価表"}
                            ElseIf strKihonName = "別紙明細" OrElse strKihonName = "代価表" Then
                                arr明細種類 = {"代価表"}
                            Else
                                arr明細種類 = Nothing
                            End If
                            If arr明細種類 Is Nothing Then Continue For
                            For Each r明細種類 In arr明細種類
                                ' For example, 細目 with 代価表 gives ID "細目_明細_金額_端数処理(代価表)" and reads
                                ' the keys "細目明細代価表丸め桁" and "細目明細代価表端数処理".
                                strName_ID = String.Format("{0}_{1}_端数処理({2})", strKihonName, strkeisan, r明細種類)
                                str新名前ID = String.Format("{0}_{1}_端数処理({2})", strKihonName, strkeisan, r明細種類)
                                Dim rowkeisanSettei_Meisai2 = Get計算設定明細(strName_ID, ls_Row_KeisanSettei_Meisai)
                                If IsNothing(rowkeisanSettei_Meisai2) Then
                                    rowkeisanSettei_Meisai2 = New Row_KeisanSettei_Meisai
                                    If Get明細種類置換え名称(r明細種類, aliasName) = False Then
                                        aliasName = r明細種類
                                    End If
                                    rowkeisanSettei_Meisai2.名称 = str新名前ID
                                    rowkeisanSettei_Meisai2.名称_ID = strName_ID
                                    rowkeisanSettei_Meisai2.分類１ = strKihonName
                                    rowkeisanSettei_Meisai2.分類２ = strkeisan
                                    rowkeisanSettei_Meisai2.分類３ = "端数処理"
                                    rowkeisanSettei_Meisai2.名称_表示用 = "端数処理 - " & aliasName
                                    rowkeisanSettei_Meisai2.区分 = ""
                                    rowkeisanSettei_Meisai2.設定区分 = "明細種類別端数処理"
                                    rowkeisanSettei_Meisai2.集計区分 = r明細種類
                                    ls_Row_KeisanSettei_Meisai.Add(rowkeisanSettei_Meisai2)
                                End If

                                ' Applied to new and reused rows alike; the Else branch clears
                                ' both fields, which only happens when the helper caught an
                                ' exception.
                                int丸め桁_strOut = sub_dic.ValueGet(dic設定Prm, strKihonName & "明細" & r明細種類 & "丸め桁", "")
                                If Get明細金額端数処理From丸め桁And端数処理(int丸め桁_strOut,
                                    sub_dic.ValueGet(dic設定Prm, strKihonName & "明細" & r明細種類 & "端数処理", ""),
                                    str新端数処理, ri明細金額端数処理桁Items, True, str計算式) Then

                                    rowkeisanSettei_Meisai2.設定値 = str新端数処理
                                    rowkeisanSettei_Meisai2.条件式 = str計算式
                                Else
                                    rowkeisanSettei_Meisai2.設定値 = ""
                                    rowkeisanSettei_Meisai2.条件式 = ""
                                End If
                            Next
                            Continue For

                        Case "表題_単位当たり"
                            str計算式 = ""
                            strName_ID = String.Format("{0}_{1}_小数端数処理", strKihonName, strkeisan)
                            rowkeisanSettei_Meisai = Get計算設定明細(strName_ID, ls_Row_KeisanSettei_Meisai)
                            ' Unlike the amount rows, this level-wide row is only filled when it
                            ' is created; a saved row keeps its stored 設定値 and 条件式.
                            If IsNothing(rowkeisanSettei_Meisai) Then
                                rowkeisanSettei_Meisai = New Row_KeisanSettei_Meisai With {.設定値 = "", .名称 = strName_ID, .名称_ID = strName_ID, .分類１ = strKihonName, .分類２ = strkeisan, .分類３ = "小数端数処理",
                                       .区分 = "",
                                    .設定区分 = "明細種類別端数処理",
                                    .集計区分 = ""}

                                '行DB移行の旧円単位、四捨五入区分＞つり　端数処理コンバート

                                str端数 = sub_dic.ValueGet(dic設定Prm, strKihonName & "表題端数処理", "")
                                ' First tries converting the old stored value straight into 設定値.
                                ' When that fails, the text is treated as an expression: its
                                ' keywords are converted and it is matched to an alias function
                                ' name. If no alias matches but the text contains "数値", the name
                                ' becomes "計算式". Whenever a name results, the converted text is
                                ' kept as 条件式.
                                If HasusyoriConvertFromOldDataToString("明細種類別小数端数処理", str端数, rowkeisanSettei_Meisai.設定値, r端数処理) = False Then

                                    rowkeisanSettei_Meisai.設定値 = ""
                                    str端数 = _strKeisan.KeywordHenkanToKey(str端数)
                                    str新端数処理 = _vm明細種類別小数端数処理.Getエイリアス関数From計算式For明細種類別単位当たり端数処理(str端数, r端数処理)
                                    If str新端数処理 = "" AndAlso str端数.Contains("数値") Then
                                        str新端数処理 = "計算式"
                                    End If
                                    If Not String.IsNullOrEmpty(str新端数処理) Then
                                        rowkeisanSettei_Meisai.設定値 = str新端数処理
                                        rowkeisanSettei_Meisai.条件式 = str端数
                                    Else
                                        rowkeisanSettei_Meisai.設定値 = ""
                                        rowkeisanSettei_Meisai.条件式 = ""
                                    End If
                                End If
                                ls_Row_KeisanSettei_Meisai.Add(rowkeisanSettei_Meisai)
                            End If

                            '有効桁数
                            strName_ID = String.Format("{0}_{1}_諸雑費有効桁", strKihonName, strkeisan)
                            rowkeisanSettei_Meisai = Nothing
                            rowkeisanSettei_Meisai = Get計算設定明細(strName_ID, ls_Row_KeisanSettei_Meisai)
                            ' The significant-digits row for the level is filled from
                            ' "<level>表題有効桁数", and only when the row is new.
                            If IsNothing(rowkeisanSettei_Meisai) Then
                                rowkeisanSettei_Meisai = New Row_KeisanSettei_Meisai With {.設定値 = "", .名称 = strName_ID, .名称_ID = strName_ID, .分類１ = strKihonName, .分類２ = strkeisan, .分類３ = "諸雑費有効桁",
                                    .区分 = "",
                                    .設定区分 = "明細種類別端数処理",
                                    .集計区分 = ""}
                                rowkeisanSettei_Meisai.設定値 = sub_dic.ValueGet(dic設定Prm, strKihonName & "表題有効桁数", "")
                                ls_Row_KeisanSettei_Meisai.Add(rowkeisanSettei_Meisai)
                            End If

                            ' Per-detail-type heading rows: 細目 and 代価表 get 代価表 and 未設定, 別紙明細 gets
                            ' 未設定 only, and the upper levels get none.
                            Dim arr明細種類 As String()
                            If strKihonName = "細目" Then
                                arr明細種類 = {"代価表", "未設定"} '代価表のタブがある時は"代価表",が必要だが計算設定にない場合は別紙明細タブを使わない
                            ElseIf strKihonName = "代価表" Then
                                arr明細種類 = {"代価表", "未設定"} '代価表のタブがある時は"代価表",が必要だが計算設定にない場合は別紙明細タブを使わない
                            ElseIf strKihonName = "別紙明細" Then
                                arr明細種類 = {"未設定"}
                            Else
                                arr明細種類 = Nothing
                            End If
                            If arr明細種類 Is Nothing Then Continue For
                            For Each r明細種類 In arr明細種類
                                strName_ID = String.Format("{0}_{1}_小数端数処理({2})", strKihonName, strkeisan, r明細種類)
                                str新名前ID = String.Format("{0}_{1}_小数端数処理({2})", strKihonName, strkeisan, r明細種類)
                                Dim rowkeisanSettei_Meisai2 = Get計算設定明細(strName_ID, ls_Row_KeisanSettei_Meisai)
                                If IsNothing(rowkeisanSettei_Meisai2) Then
                                    rowkeisanSettei_Meisai2 = New Row_KeisanSettei_Meisai
                                    If Get明細種類置換え名称(r明細種類, aliasName) = False Then
                                        aliasName = r明細種類
                                    End If
                                    rowkeisanSettei_Meisai2.名称 = str新名前ID
                                    rowkeisanSettei_Meisai2.名称_ID = strName_ID
                                    rowkeisanSettei_Meisai2.分類１ = strKihonName
                                    rowkeisanSettei_Meisai2.分類２ = strkeisan
                                    rowkeisanSettei_Meisai2.分類３ = "小数端数処理"
                                    rowkeisanSettei_Meisai2.名称_表示用 = "小数端数処理 - " & aliasName
                                    rowkeisanSettei_Meisai2.区分 = ""
                                    rowkeisanSettei_Meisai2.設定区分 = "明細種類別端数処理"
                                    rowkeisanSettei_Meisai2.集計区分 = r明細種類
                                    ls_Row_KeisanSettei_Meisai.Add(rowkeisanSettei_Meisai2)
                                End If

                                '行DB移行の旧円単位、四捨五入区分＞つり　端数処理コンバート
                                str端数 = sub_dic.ValueGet(dic設定Prm, strKihonName & "表題" & r明細種類 & "端数処理", "")
                                ' On success the converted value is written into 設定値 through the
                                ' ByRef argument, leaving 条件式 as it was; on failure the same
                                ' expression path as the level-wide row is used.
                                If HasusyoriConvertFromOldDataToString("明細種類別小数端数処理", str端数, rowkeisanSettei_Meisai2.設定値, r端数処理) = False Then
                                    rowkeisanSettei_Meisai2.設定値 = ""
                                    str端数 = _strKeisan.KeywordHenkanToKey(str端数)
                                    str新端数処理 = _vm明細種類別小数端数処理.Getエイリアス関数From計算式For明細種類別単位当たり端数処理(str端数, r端数処理)
                                    If str新端数処理 = "" AndAlso str端数.Contains("数値") Then
                                        str新端数処理 = "計算式"
                                    End If
                                    If Not String.IsNullOrEmpty(str新端数処理) Then
                                        rowkeisanSettei_Meisai2.設定値 = str新端数処理
                                        rowkeisanSettei_Meisai2.条件式 = str端数
                                    Else
                                        rowkeisanSettei_Meisai2.設定値 = ""
                                        rowkeisanSettei_Meisai2.条件式 = ""
                                    End If
                                End If

                                '有効桁数
                                strName_ID = String.Format("{0}_{1}_諸雑費有効桁({2})", strKihonName, strkeisan, r明細種類)
                                str新名前ID = String.Format("{0}_{1}_諸雑費有効桁({2})", strKihonName, strkeisan, r明細種類)
                                rowkeisanSettei_Meisai = Nothing
                                rowkeisanSettei_Meisai = Get計算設定明細(strName_ID, ls_Row_KeisanSettei_Meisai)
                                ' Filled only when new, from "<level>表題<type>有効桁数"; its 集計区分 stays
                                ' "", while the matching rounding row above carries the detail
                                ' type.
                                If IsNothing(rowkeisanSettei_Meisai) Then
                                    If Get明細種類置換え名称(r明細種類, aliasName) = False Then
                                        aliasName = r明細種類
                                    End If
                                    rowkeisanSettei_Meisai = New Row_KeisanSettei_Meisai With {.設定値 = "", .名称 = strName_ID, .名称_ID = strName_ID, .分類１ = strKihonName,
                                            .分類２ = strkeisan,
                                            .分類３ = "諸雑費有効桁",
                                            .名称_表示用 = "諸雑費有効桁 - " & aliasName,
                                            .区分 = "",
                                            .設定区分 = "明細種類別端数処理",
                                           .集計区分 = ""}
                                    rowkeisanSettei_Meisai.設定値 = sub_dic.ValueGet(dic設定Prm, strKihonName & "表題" & r明細種類 & "有効桁数", "")
                                    ls_Row_KeisanSettei_Meisai.Add(rowkeisanSettei_Meisai)
                                End If
                            Next

                        ' One row per level for 細目, 別紙明細 and 代価表 only. Its value is refreshed from
                        ' "<level>基礎単価損料単価端数処理" on every call, with keywords converted in the
                        ' expression before it is stored.
                        Case "基礎単価・損料単価" '各細目行と関係なく唯一の設定
                            If strKihonName <> "細目" AndAlso strKihonName <> "別紙明細" AndAlso strKihonName <> "代価表" Then Continue For
                            strName_ID = String.Format("{0}_{1}_明細単価端数処理", strKihonName, strkeisan)
                            str新名前ID = String.Format("{0}_{1}_明細単価端数処理", strKihonName, strkeisan)
                            rowkeisanSettei_Meisai = Get計算設定明細(strName_ID, ls_Row_KeisanSettei_Meisai)
                            If IsNothing(rowkeisanSettei_Meisai) Then
                                rowkeisanSettei_Meisai = New Row_KeisanSettei_Meisai With {.名称 = str新名前ID, .名称_ID = strName_ID, .分類１ = strKihonName, .分類２ = strkeisan, .分類３ = "明細単価端数処理",
                                    .区分 = "",
                                .設定区分 = "明細種類別端数処理",
                                .集計区分 = ""}
                                ls_Row_KeisanSettei_Meisai.Add(rowkeisanSettei_Meisai)
                            End If
                            str新端数処理 = ""
                            str計算式 = ""
                            If Get基礎単価損料単価端数処理From端数処理(sub_dic.ValueGet(dic設定Prm, strKihonName & "基礎単価損料単価端数処理", ""), str新端数処理, str計算式) Then

                                str計算式 = _strKeisan.KeywordHenkanToKey(str計算式)
                                rowkeisanSettei_Meisai.設定値 = str新端数処理
                                rowkeisanSettei_Meisai.条件式 = str計算式
                            Else
                                ' Reached when the input text is blank or the helper throws; both
                                ' fields are cleared, so a saved value does not survive a blank
                                ' dictionary entry.
                                rowkeisanSettei_Meisai.設定値 = ""
                                rowkeisanSettei_Meisai.条件式 = ""
                            End If

                    End Select
                Next
            Next

            ' Reached only after all 28 combinations are processed. The field is replaced rather
            ' than merged, so the new collection holds only the saved rows plus those created in
            ' this call.
            _KeisanSettei_MeisaiCollection = New SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of Row_KeisanSettei_Meisai)(ls_Row_KeisanSettei_Meisai)
            Return True
        Catch ex As Exception
#If DEBUG Then
            ' Breaks into the debugger in debug builds; in release builds execution falls through
            ' to Return False.
            Stop
#End If
        End Try
        Return False

    End Function

    ''' <summary>
    ''' Combines a nullable digit count and a nullable old rounding code, or an already textual
    ''' setting, into a rounding name. It returns False when the resulting name is blank or an
    ''' exception is caught. When the textual setting is blank, New計算式 is not assigned.
    ''' </summary>
    Private Function Get明細金額端数処理From丸め桁And端数処理And明細端数処理(ByVal int丸め桁 As Short?, ByVal int端数 As Short?, ByVal str明細端数 As String, ByRef New端数処理 As String, 明細金額端数処理桁Items As 明細金額端数処理桁数Items, bln特殊端数処理 As Boolean, ByRef New計算式 As String) As Boolean
        Dim str新端数処理分割文字 As String = str明細端数
        Dim str新端数処理文字 As String
        Dim str新元端数処理 As String = ""
        Dim str新元計算式 As String = ""
        Try
            Dim int丸め桁Out As Integer
            ' The digit count is negated before the lookup, e.g. 2 becomes -2; with no value it
            ' stays 0.
            If int丸め桁.HasValue Then int丸め桁Out = -int丸め桁.Value
            ' A non-blank textual setting takes precedence; otherwise the old numeric code is
            ' converted.
            If String.IsNullOrWhiteSpace(str新端数処理分割文字) Then
                str新端数処理文字 = ""
                If int端数.HasValue Then
                    If HasusyoriConvertFromOldDataToString("端数処理方法", int端数.Value.ToString, str新端数処理分割文字) = False Then
                        str新端数処理分割文字 = ""
                    ElseIf str新端数処理分割文字.StartsWith("※") Then
                        str新端数処理文字 = "※"
                        str新端数処理分割文字 = str新端数処理分割文字.TrimStart("※"c)
                    Else
                        str新端数処理文字 = ""
                    End If
                Else
                    str新端数処理分割文字 = ""
                End If

                If str新端数処理分割文字 = "" Then
                    New端数処理 = ""
                Else
                    New端数処理 = str新端数処理文字 & 明細金額端数処理桁Items.Get丸め桁String(int丸め桁Out) & str新端数処理分割文字
                End If
            Else
                ' Delegates with an empty digit string, which sends the text down the other
                ' helper's non-numeric path: "数値" or "処理しない" gives "処理しない", and any other text is
                ' matched to an alias as an expression.
                If Get明細金額端数処理From丸め桁And端数処理("", str新端数処理分割文字, str新元端数処理, 明細金額端数処理桁Items, True, str新元計算式) = False Then
                    str新端数処理分割文字 = ""
                End If
                New端数処理 = str新元端数処理
                New計算式 = str新元計算式

            End If
            If String.IsNullOrWhiteSpace(New端数処理) Then Return False
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Classifies a base-unit-price and rental-price rounding text. Blank input returns False.
    ''' "数値", or any text containing "(" or "iif", becomes the name "計算式" with the text kept as the
    ''' expression. Anything else is taken as the name itself with an empty expression.
    ''' </summary>
    Private Function Get基礎単価損料単価端数処理From端数処理(ByVal str端数 As String, ByRef New端数処理 As String, ByRef New計算式 As String) As Boolean
        Try
            If String.IsNullOrWhiteSpace(str端数) Then Return False
            If str端数 = "数値" Then
                New端数処理 = "計算式"
                New計算式 = str端数
            ElseIf str端数.Contains("(") OrElse str端数.Contains("iif") Then
                New端数処理 = "計算式"
                New計算式 = str端数
            Else
                New端数処理 = str端数
                New計算式 = ""
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Turns a digit string and a rounding text into a rounding name plus an optional expression.
    ''' It returns True unless an exception is caught and logged, even when the name comes out
    ''' empty. Callers therefore need to test New端数処理 itself to know whether anything was produced.
    ''' </summary>
    Private Function Get明細金額端数処理From丸め桁And端数処理(ByVal str丸め As String, ByVal str端数 As String, ByRef New端数処理 As String, ByVal 明細金額端数処理桁Items As 明細金額端数処理桁数Items, bln特殊端数処理 As Boolean, ByRef New計算式 As String) As Boolean
        Dim New端数処理行分割文字 As SkClasses.Common.SkStringMath.SkStringData = New SkClasses.Common.SkStringMath.SkStringData
        Try
            Dim str端数処理 As String
            Dim str新端数処理文字 As String
            Dim int丸め桁 As Integer
            New計算式 = ""
            ' Empty rounding text gives an empty name and still returns True.
            If String.IsNullOrEmpty(str端数) Then
                New端数処理 = ""
            Else
                ' An integer digit string selects the old-code path: e.g. "2" places
                ' Get丸め桁String(-2) between an optional ※ and the converted method name, and a
                ' failed conversion gives "".
                If Integer.TryParse(str丸め, int丸め桁) Then
                    If HasusyoriConvertFromOldDataToString("端数処理方法", str端数, str端数処理) = False Then
                        str端数処理 = ""
                        New端数処理 = ""
                    Else
                        If str端数処理.StartsWith("※") Then
                            str端数処理 = str端数処理.TrimStart("※"c)
                            str新端数処理文字 = "※"
                        Else
                            str新端数処理文字 = ""
                        End If
                        New端数処理 = str新端数処理文字 & 明細金額端数処理桁Items.Get丸め桁String(-int丸め桁) & str端数処理
                    End If

                ElseIf str端数 = "数値" OrElse str端数 = "処理しない" Then
                    New端数処理 = "処理しない"
                Else
                    ' The expression path needs bln特殊端数処理 True and an empty digit string; a
                    ' non-empty, non-numeric digit string gives "".
                    If bln特殊端数処理 = True AndAlso str丸め = "" Then
                        str端数 = New端数処理行分割文字.KeywordHenkanToKey(str端数)
                        ' Created on demand so this helper also works when the main method has not
                        ' set the view model up.
                        If IsNothing(_vm明細種類別端数処理) Then
                            _vm明細種類別端数処理 = New Kihon_ViewModel_明細種類別端数処理
                        End If
                        Dim str特殊端数処理名 = _vm明細種類別端数処理.Getエイリアス関数From計算式(str端数)
                        ' With no alias match, the converted text is kept as the expression. The
                        ' name becomes "計算式" if the text contains "数値"; otherwise the name stays
                        ' "" while New計算式 still holds the text.
                        If str特殊端数処理名 = "" Then
                            If str端数.Contains("数値") Then
                                str特殊端数処理名 = "計算式"
                            End If
                            New端数処理 = str特殊端数処理名
                            New計算式 = str端数
                        Else
                            New端数処理 = str特殊端数処理名
                            New計算式 = ""
                        End If
                    Else
                        New端数処理 = ""
                    End If
                End If
            End If
        Catch ex As Exception
            myFilelog.Append(ex.Message, EventLogEntryType.Error, 0)
            Return False
        End Try
        Return True
    End Function

#End Region
#End Region

#End Region


#Region "ViewModel_施工P設定　計算設定明細のためのパラメータ"
    ''' <summary>
    ''' Reads a parameter-centre sub setting through the construction-package view model. When that
    ''' field is unset, a fresh ViewModel_施工パッケージ設定 is created for this single call and not stored.
    ''' Exceptions are logged and give "".
    ''' </summary>
    Private Function Getパラメータセンタ設定Sub設定(ByVal strPrm As String, ByVal strKey As String) As String
        Try

            If IsNothing(ViewModel_施工P設定) Then
                Return New ViewModel_施工パッケージ設定().Getパラメータセンタ設定Sub設定(strPrm, strKey)
            Else
                Return ViewModel_施工P設定.Getパラメータセンタ設定Sub設定(strPrm, strKey)
            End If
        Catch ex As Exception
            myFilelog.Append(ex.Message, EventLogEntryType.Error, 0)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Writes through the same view model but creates no fallback instance; any exception,
    ''' including one raised because the field is unset, is logged and "" is returned.
    ''' </summary>
    Private Function Setパラメータセンタ設定Sub設定(ByVal strPrm As String, ByVal strKey As String, ByVal strData As String) As String
        Try

            Return ViewModel_施工P設定.Setパラメータセンタ設定Sub設定(strPrm, strKey, strData)
        Catch ex As Exception
            myFilelog.Append(ex.Message, EventLogEntryType.Error, 0)
            Return ""
        End Try

    End Function
#End Region


#Region "xml変換"
    ''' <summary>
    ''' Passes the T030 design-document row and the active T031 estimate row to
    ''' GetKeisanSettei_Row_設計書 and returns its result untyped.
    ''' </summary>
    Public Function GetKeisanSettei_ViewModel設計書(ByVal vm設計書T030 As ViewModel_T030_設計書, ByVal vm設計書T031 As ViewModel_T031_設計書_積算) As Object
        Dim row_設計書 = GetKeisanSettei_Row_設計書(vm設計書T030._T030_設計書, vm設計書T031.activeT031_設計書_積算)
        Return row_設計書
    End Function
    ''' <summary>
    ''' Collectionはそのままxml変換できないので
    ''' Rowクラスを使ってxml文字変換
    ''' </summary>
    Public Function Get計算設定String() As String
        ' The serializer is built for List(Of Row_KeisanSettei_Meisai) and must match the object
        ' passed below; the returned string is the XML text collected in the StringWriter.
        Dim ser = New System.Xml.Serialization.XmlSerializer(GetType(List(Of Row_KeisanSettei_Meisai)))
        Dim buff = New IO.StringWriter()
        ser.Serialize(buff, Me._Row_KeisanSettei_Header.Row_KeisanSettei_Meisai1)
        Return buff.ToString
    End Function
#End Region

End Class
