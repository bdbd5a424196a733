' Builds the tree of setting items for the calculation-settings view, looks up single setting rows
' in a list, and writes edited settings back into design-document rows. The item list depends on
' _Mode: the 明細 modes and the 明細種類別 modes get a two-row list, and any other mode gets the full
' list. GetTreeViewModelKeisanSetteiKoumoku links those rows into a tree through 親ID.
' Save_KeisanSettei dispatches on the same _Mode strings, and the document path ends in
' Save_KeisanSettei_Row設計書. That method refreshes the header's 明細 list, serializes it, and
' compares the result with _OriginalKeisanSetteiString to decide what to write into the T031 row.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Markup
Imports System.Xml.Serialization
Imports H2Classes
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports SkClasses.Model
Imports SkClasses.Protection
Imports SkClasses.WPF
Imports SkClasses.WPF.Collections
Imports SkClasses.WPF.Command
Imports SkClasses.WPF.Interface
Imports SkClasses.WPF.Model


Partial Public Class Kihon_ViewModel_KeisanSettei
    Implements INotifyPropertyChanged, IDisposable


    ''' <summary>
    ''' Header object that is serialized on save; its Row_KeisanSettei_Meisai1 list is replaced with
    ''' a snapshot of _KeisanSettei_MeisaiCollection on every Save_KeisanSettei_Row設計書 call.
    ''' </summary>
    Protected _Row_KeisanSettei_Header As Row_KeisanSettei_Header
    Protected _vm明細種類別小数端数処理 As Kihon_ViewModel_明細種類別小数端数処理
    ''' <summary>
    ''' Serialized settings string that a fresh serialization is compared with; equality is treated
    ''' as "nothing changed" and skips the master-ID marking in Save_KeisanSettei_Row設計書.
    ''' </summary>
    Protected _OriginalKeisanSetteiString As String
    ''' <summary>
    ''' Read only when _blnタイヤ損耗費引継ぎ is True; in that case the master ID gets its "-" prefix only if
    ''' this flag is also True.
    ''' </summary>
    Protected _ChangedKeisanSetteiMeisai As Boolean

    ''' <summary>
    ''' Set to True whenever Save_KeisanSettei_Row設計書 writes settings into a T031 row; nothing in
    ''' this class resets it.
    ''' </summary>
    Private _計算設定DataUpdate As Boolean

    ''' <summary>
    ''' Returns just the root row (ID 1, 親ID -1) and one child, 端数処理設定 (ID 10, 親ID 1), so the tree
    ''' for the 明細 modes has a single branch. The keywords are appended into one string with no
    ''' separators between them.
    ''' </summary>
    Protected Overridable Function GetKeisanSetteiKoumokuList_明細() As List(Of Row_KeisanSettei_Koumoku)
        Dim lstReturn As New List(Of Row_KeisanSettei_Koumoku)
        Dim row計算設定 As New Row_KeisanSettei_Koumoku With
                {.タブIndex = -1, .項目名 = "計算設定", .ID = 1, .親ID = -1}
        Dim Collection計算設定 As New ObservableCollection(Of Row_KeisanSettei_Koumoku)
        lstReturn.Add(row計算設定)
        With lstReturn
            .Add(New Row_KeisanSettei_Koumoku With
                                    {.タブIndex = 0, .項目名 = "端数処理設定", .ID = 10, .親ID = 1, .キーワード = New System.Text.StringBuilder() _
                    .Append("内訳表").Append("代価表").Append("特別単価表") _
                    .Append("標準単価表").Append("基礎単価").Append("施工ﾊﾟｯｹｰｼﾞ") _
                    .Append("施工パッケージ").Append("機械運転") _
                    .Append("明細単価端数処理").Append("被集計率計算端数処理").Append("マイナス金額端数処理").Append("諸雑費端数処理計上") _
                    .Append("損料単価") _
                    .Append("合計金額").Append("明細数量") _
                    .Append("単位当金額").Append("単位当たり金額").Append("単位当り金額").Append("明細単価").Append("金額") _
                    .Append("材料費").Append("労務費") _
                    .Append("経費").Append("市場単価") _
                    .Append("実行単価").Append("損料") _
                    .Append("燃料").Append("損耗費") _
                    .Append("賃料").Append("共通仮設費").Append("直接工事費").Append("直工").Append("間接費") _
                    .Append("１円未満１円").Append("１円にする").ToString})
        End With
        Return lstReturn
    End Function

    ''' <summary>
    ''' Same two rows as the 明細 list; because it is a separate Overridable method, a derived class
    ''' can change the list for the 明細種類別 modes alone.
    ''' </summary>
    Protected Overridable Function GetKeisanSetteiKoumokuList_明細種類別() As List(Of Row_KeisanSettei_Koumoku)
        Dim lstReturn As New List(Of Row_KeisanSettei_Koumoku)
        Dim row計算設定 As New Row_KeisanSettei_Koumoku With
                {.タブIndex = -1, .項目名 = "計算設定", .ID = 1, .親ID = -1}
        Dim Collection計算設定 As New ObservableCollection(Of Row_KeisanSettei_Koumoku)
        lstReturn.Add(row計算設定)
        With lstReturn
            .Add(New Row_KeisanSettei_Koumoku With
                                    {.タブIndex = 0, .項目名 = "端数処理設定", .ID = 10, .親ID = 1, .キーワード = New System.Text.StringBuilder() _
                    .Append("内訳表").Append("代価表").Append("特別単価表") _
                    .Append("標準単価表").Append("基礎単価").Append("施工ﾊﾟｯｹｰｼﾞ") _
                    .Append("施工パッケージ").Append("機械運転") _
                    .Append("明細単価端数処理").Append("被集計率計算端数処理").Append("マイナス金額端数処理").Append("諸雑費端数処理計上") _
                    .Append("損料単価") _
                    .Append("合計金額").Append("明細数量") _
                    .Append("単位当金額").Append("単位当たり金額").Append("単位当り金額").Append("明細単価").Append("金額") _
                    .Append("材料費").Append("労務費") _
                    .Append("経費").Append("市場単価") _
                    .Append("実行単価").Append("損料") _
                    .Append("燃料").Append("損耗費") _
                    .Append("賃料").Append("共通仮設費").Append("直接工事費").Append("直工").Append("間接費") _
                    .Append("１円未満１円").Append("１円にする").ToString})
        End With
        Return lstReturn
    End Function
    ''' <summary>
    ''' Full item list for document modes: the root row plus children that all have 親ID 1, so the
    ''' built tree is two levels deep. Only the 親ID links shape the tree, so repeated ID or タブIndex
    ''' values among these children (17 appears more than once for each) do not alter its structure.
    ''' </summary>
    Protected Overridable Function GetKeisanSetteiKoumokuList() As List(Of Row_KeisanSettei_Koumoku)
        Dim lstReturn As New List(Of Row_KeisanSettei_Koumoku)
        Dim row計算設定 As New Row_KeisanSettei_Koumoku With
            {.タブIndex = -1, .項目名 = "計算設定", .ID = 1, .親ID = -1}
        Dim Collection計算設定 As New ObservableCollection(Of Row_KeisanSettei_Koumoku)
        lstReturn.Add(row計算設定)
        With lstReturn
            ' Unlike the two shorter lists, this 端数処理設定 row also carries "週休２日,週休2日" in its
            ' keywords.
            .Add(New Row_KeisanSettei_Koumoku With
                    {.タブIndex = 0, .項目名 = "端数処理設定", .ID = 10, .親ID = 1, .キーワード = New System.Text.StringBuilder() _
                    .Append("内訳表").Append("代価表").Append("特別単価表") _
                    .Append("標準単価表").Append("基礎単価").Append("施工ﾊﾟｯｹｰｼﾞ") _
                    .Append("施工パッケージ").Append("機械運転") _
                    .Append("明細単価端数処理").Append("被集計率計算端数処理").Append("マイナス金額端数処理").Append("諸雑費端数処理計上") _
                    .Append("損料単価") _
                    .Append("合計金額").Append("明細数量") _
                    .Append("単位当金額").Append("単位当たり金額").Append("単位当り金額").Append("明細単価").Append("金額") _
                    .Append("材料費").Append("労務費") _
                    .Append("経費").Append("市場単価") _
                    .Append("実行単価").Append("損料") _
                    .Append("燃料").Append("損耗費") _
                    .Append("賃料").Append("共通仮設費").Append("直接工事費").Append("直工").Append("間接費") _
                    .Append("１円未満１円").Append("１円にする").Append("週休２日,週休2日").ToString})
            .Add(New Row_KeisanSettei_Koumoku With
                   {.タブIndex = 2, .項目名 = "率掛け処理", .ID = 11, .親ID = 1, .キーワード = _
                    New System.Text.StringBuilder().Append("率掛け").Append("単価").ToString})
            Dim row単価補正 As New Row_KeisanSettei_Koumoku With
                {.タブIndex = 3, .項目名 = "労務補正", .区分 = "労務補正", .ID = 12, .親ID = 1, .キーワード = _
                    New System.Text.StringBuilder().Append("時間外割増係数").Append("深夜割増係数") _
                    .Append("休日割増係数").Append("労務費一括割増").Append("亜熱帯労務補正") _
                    .Append("配管工単価補正").Append("配管工労務補正").Append("配管工労務単価補正").ToString}
            .Add(row単価補正)

            Dim row基礎単価補正 As New Row_KeisanSettei_Koumoku With
                       {.タブIndex = 4, .項目名 = "基礎単価補正", .区分 = "基礎単価補正", .ID = 14, .親ID = 1, .キーワード = _
                        New System.Text.StringBuilder().Append("賃料地域補正").Append("冬期補正").Append("通勤補正") _
                        .Append("機械賃貸長期割引").Append("スクラップ費自動設定").Append("ｽｸﾗｯﾌﾟ費自動設定").Append("特殊製品費設定") _
                        .Append("支給品費設定").Append("管材費").Append("基礎単価補正").Append("官貸費設定").ToString}
            .Add(row基礎単価補正)

            ' Keywords here are written as one literal with spaces between the words, rather than
            ' being built with a StringBuilder.
            Dim row損料単価補正 As New Row_KeisanSettei_Koumoku With
                {.タブIndex = 7, .項目名 = "損料単価補正", .区分 = "損料単価補正", .ID = 17, .親ID = 1, .キーワード = "損料単価補正 風浪海域補正 豪雪地域補正 福島県被災地補正"}
            .Add(row損料単価補正)

            Dim row機械運転補正 As New Row_KeisanSettei_Koumoku With
                        {.タブIndex = 9, .項目名 = "機械運転（港湾・漁港）", .区分 = "機械運転補正", .ID = 19, .親ID = 1, _
                        .キーワード = "機械運転補正 供用係数ランク 供用係数ﾗﾝｸ 船舶港湾 船舶・船員供用係数 船舶係数α 船員係数β"}
            .Add(row機械運転補正)

            Dim row別表 As New Row_KeisanSettei_Koumoku With
                {.タブIndex = 17, .項目名 = "その他", .区分 = "その他補正設定", .ID = 18, .親ID = 1, _
                        .キーワード = New System.Text.StringBuilder().Append("県別仕様区分") _
                        .Append("単価表供用日数割増率 下水道供用日数割増率") _
                        .Append("単価表 歩掛指定").Append("歩掛年月").Append("施工パッケージ タイヤ損耗費引継").Append("積み上げ条件自動設定 ").Append("夜間労務割増 小型車割増") _
                        .Append("冬季割増 賃料補正").Append("夜間割増引継ぎ 賃料補正引継ぎ タイヤ損耗費引継ぎ ﾀｲﾔ損耗費引継ぎ 夜間労務割増引継ぎ") _
                        .Append("情報化施工 アスコン夜間割増 ｱｽﾌｧﾙﾄ夜間割増 ｱｽｺﾝ夜間割増") _
                        .Append("生コン夜間割増 アスコン小型車割増 ｱｽﾌｧﾙﾄ小型車割増 生ｺﾝ夜間割増 ｱｽｺﾝ小型車割増") _
                        .Append("生コン冬季割増 生ｺﾝ冬季割増 砕石小型車割増").Append("発注明細による明細自動チェック").Append("自動置換機能").Append("条件自動設定機能").Append("明細自動置換機能").Append("子単価表自動詳細機能") _
                        .Append("設計書比較機能 明細比較機能") _
                        .Append("直工機能 明細種類 小計 集計行 建築") _
                        .ToString}

            .Add(row別表)

            .Add(New Row_KeisanSettei_Koumoku With
            {.タブIndex = 1, .項目名 = "明細ユーザー集計端数処理設定", .区分 = "集計端数処理", .ID = 15, .親ID = 1, .キーワード = "明細ユーザー集計区分 明細ユーザー集計端数処理"})
            .Add(New Row_KeisanSettei_Koumoku With
            {.タブIndex = 14, .項目名 = "ユーザー集計端数処理設定", .区分 = "ユーザー集計端数処理", .ID = 17, .親ID = 1, .キーワード = "ユーザー集計区分 ユーザー集計端数処理"})
            .Add(New Row_KeisanSettei_Koumoku With
            {.タブIndex = 15, .項目名 = "部材集計端数処理設定", .区分 = "部材集計端数処理", .ID = 17, .親ID = 1, .キーワード = "部材集計区分 部材集計端数処理"})
            .Add(New Row_KeisanSettei_Koumoku With
            {.タブIndex = 12, .項目名 = "経費対象外集計", .区分 = "経費対象外集計", .ID = 16, .親ID = 1})

            .Add(New Row_KeisanSettei_Koumoku With
{.タブIndex = 11, .項目名 = "エイリアス関数設定", .区分 = "エイリアス関数", .ID = 20, .親ID = 1})

            .Add(New Row_KeisanSettei_Koumoku With
                    {.タブIndex = 17, .項目名 = "施工パッケージ設定", .区分 = "施工パッケージ設定", .ID = 30, .親ID = 1, .キーワード = New System.Text.StringBuilder() _
                      .Append("施工パッケージ ").Append("夜間労務割増 小型車割増") _
                        .Append("冬季割増 賃料補正").Append("夜間割増引継ぎ 賃料補正引継ぎ タイヤ損耗費引継ぎ ﾀｲﾔ損耗費引継ぎ 夜間労務割増引継ぎ") _
                        .Append("情報化施工 アスコン夜間割増 ｱｽﾌｧﾙﾄ夜間割増 ｱｽｺﾝ夜間割増") _
                        .Append("生コン夜間割増 アスコン小型車割増 ｱｽﾌｧﾙﾄ小型車割増 生ｺﾝ夜間割増 ｱｽｺﾝ小型車割増") _
                        .Append("生コン冬季割増 生ｺﾝ冬季割増 砕石小型車割増").Append("発注明細による明細自動チェック").Append("自動置換機能").Append("条件自動設定機能").Append("明細自動置換機能").Append("子単価表自動詳細機能").ToString})

            Dim sb積み上げ設定 As New System.Text.StringBuilder()
            sb積み上げ設定.Append("積み上げ条件自動設定 ").Append("夜間労務割増 小型車割増") _
                        .Append("冬季割増 賃料補正").Append("夜間割増引継ぎ 賃料補正引継ぎ タイヤ損耗費引継ぎ ﾀｲﾔ損耗費引継ぎ 夜間労務割増引継ぎ") _
                        .Append("情報化施工 アスコン夜間割増 ｱｽﾌｧﾙﾄ夜間割増 ｱｽｺﾝ夜間割増") _
                        .Append("生コン夜間割増 アスコン小型車割増 ｱｽﾌｧﾙﾄ小型車割増 生ｺﾝ夜間割増 ｱｽｺﾝ小型車割増") _
                        .Append("生コン冬季割増 生ｺﾝ冬季割増 砕石小型車割増").Append("発注明細による明細自動チェック").Append("自動置換機能").Append("条件自動設定機能").Append("明細自動置換機能").Append("子単価表自動詳細機能")


            If Not Global_Variable Is Nothing Then
                Select Case Global_Variable.Program_Mode

                    Case ProgramMode.県版_改良_1_14でカスタマイズ
                End Select
            End If
        End With
        Return lstReturn
    End Function

    ''' <summary>
    ''' Picks the list by _Mode, takes the first row with 親ID -1 as the root, and fills the tree
    ''' below it. Every list built in this class starts with such a row (ID 1).
    ''' </summary>
    Protected Function GetTreeViewModelKeisanSetteiKoumoku() As TreeViewModel_KeisanSettei_Komoku
        Dim lstKoumoku As List(Of Row_KeisanSettei_Koumoku)
        If _Mode = "明細" OrElse _Mode = "明細プロパティ項目別" Then
            lstKoumoku = GetKeisanSetteiKoumokuList_明細()
        ElseIf _Mode = "明細種類別端数処理" OrElse _Mode = "明細種類別端数処理編集" Then
            lstKoumoku = GetKeisanSetteiKoumokuList_明細種類別()
        Else
            lstKoumoku = GetKeisanSetteiKoumokuList()

        End If

        ' If a list had no row with 親ID -1, rowStart would be Nothing and reading rowStart.ID on
        ' the next steps would throw.
        Dim rowStart = lstKoumoku.Where(Function(a) a.親ID = -1).FirstOrDefault
        Dim Result = New TreeViewModel_KeisanSettei_Komoku(rowStart)
        GetTreeViewModelKeisanSetteiKoumokuSub(Result, rowStart.ID, lstKoumoku)
        Return Result
    End Function

    ''' <summary>
    ''' Depth-first recursion: for each row whose 親ID equals the given ID, a node is built and its
    ''' own subtree is filled, then the node is appended to the parent. Children keep the order of
    ''' lstSource. The 親ID links must form a tree, because a row that is its own ancestor would
    ''' recurse without end.
    ''' </summary>
    Protected Sub GetTreeViewModelKeisanSetteiKoumokuSub(ByVal treeviewModel As TreeViewModel_KeisanSettei_Komoku, ByVal 親ID As Integer, ByVal lstSource As List(Of Row_KeisanSettei_Koumoku))
        Dim rows As Row_KeisanSettei_Koumoku()
        rows = lstSource.Where(Function(a) a.親ID = 親ID).ToArray
        If rows.Count > 0 Then
            ' Children is created only when at least one child exists, so leaf nodes keep Children
            ' as Nothing.
            If treeviewModel.Children Is Nothing Then
                treeviewModel.InitilizeChildren()
            End If

            For Each row In rows
                Dim sub_treeviewModel = New TreeViewModel_KeisanSettei_Komoku(row)
                sub_treeviewModel.Parent = treeviewModel
                GetTreeViewModelKeisanSetteiKoumokuSub(sub_treeviewModel, row.ID, lstSource)
                ' The child is added after its subtree is complete, so a node never appears in the
                ' tree half-filled.
                treeviewModel.Children.Add(sub_treeviewModel)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the first setting whose item ID, the part before "@", matches. For example "12@x"
    ''' matches "12". A row's item is its 名称_ID where nothing else names it; only a row with neither
    ''' counts as a match for any ID. Returns Nothing for a Nothing or empty list.
    ''' </summary>
    Protected Function Get計算設定明細(ByVal str端数処理設定項目ID As String, ByVal lst計算設定明細 As List(Of Row_KeisanSettei_Meisai)) As Row_KeisanSettei_Meisai
        If lst計算設定明細 Is Nothing OrElse lst計算設定明細.Count = 0 Then
            Get計算設定明細 = Nothing
        Else
            ' Split on a value with no "@" yields the whole string, so "12" matches ID "12" as
            ' well as "12@x" does. Example: for rows "5@a", Nothing and "12@x" in that order with
            ' ID "12", the Nothing row passes the filter first and is the one returned.
            Dim r = lst計算設定明細.Where(Function(a) a.端数処理設定項目 Is Nothing OrElse a.端数処理設定項目.Split("@"c)(0) = str端数処理設定項目ID).ToArray
            If r.FirstOrDefault Is Nothing Then
                Get計算設定明細 = Nothing
            Else
                Get計算設定明細 = r.FirstOrDefault
            End If
        End If

    End Function

    ''' <summary>
    ''' The form GetKeisanSettei_Sagyo (.GetSagyo) calls: the first setting whose 名称_ID matches; when an
    ''' item ID is given, its 端数処理設定項目 (the part before "@") must match too. Nothing when none.
    ''' </summary>
    Protected Function Get計算設定明細(ByVal lst計算設定明細 As List(Of Row_KeisanSettei_Meisai), ByVal str端数処理設定項目ID As String, ByVal str名称_ID As String) As Row_KeisanSettei_Meisai
        If lst計算設定明細 Is Nothing Then Return Nothing
        ' An empty or Nothing item ID skips the item test, so only 名称_ID decides. Otherwise a row
        ' whose 端数処理設定項目 is Nothing never matches, unlike in the other overload. Example: with ID
        ' "12", a row with item "12@x" and the same 名称_ID matches, but a row with item "13@x" does
        ' not.
        Return lst計算設定明細.FirstOrDefault(Function(a) a.名称_ID = str名称_ID AndAlso
            (String.IsNullOrEmpty(str端数処理設定項目ID) OrElse (a.端数処理設定項目 IsNot Nothing AndAlso a.端数処理設定項目.Split("@"c)(0) = str端数処理設定項目ID)))
    End Function

    ''' <summary>
    ''' The マスタ branch needs _計算設定マスタ to be a Row_KeisanSetteiMaster, because the TryCast result is
    ''' used without a Nothing check. The 明細 modes update _dicPrm明細 instead of any T031 row.
    ''' </summary>
    Public Function Save_KeisanSettei() As Boolean
        If _Mode = "マスタ" Then
            Dim r計算設定マスタ As Row_KeisanSetteiMaster = TryCast(_計算設定マスタ, Row_KeisanSetteiMaster)
            Return Save_KeisanSettei_Row設計書(r計算設定マスタ.Row_T030_設計書, r計算設定マスタ.Row_T031_設計書_積算)
        ElseIf _Mode = "明細" Then
            Return Update_Dic_明細(_dicPrm明細)
        ElseIf _Mode = "明細プロパティ項目別" Then
            Return Update_Dic_明細_項目別(_dicPrm明細)
        ElseIf _Mode = "明細種類別端数処理" OrElse _Mode = "明細種類別端数処理編集" Then
            Return Update_Dic_ForEH_MeisaiSyuruiBetsu(_dicPrm明細)
        Else
            Return Save_KeisanSettei_ViewModel設計書()
        End If
    End Function

    Public Overridable Function Save_KeisanSettei_ViewModel設計書() As Boolean
        ' Uses the view model's current T030/T031 pair; the overload below also handles the
        ' multi-document list.
        Return Save_KeisanSettei_ViewModel設計書(_vm_T030_設計書, _vm_T031_設計書_積算)
    End Function

    ''' <summary>
    ''' Returns False when serialization reports failure or any step throws. It returns True both
    ''' when the T031 row was updated and when the settings were found unchanged.
    ''' </summary>
    Public Overridable Function Save_KeisanSettei_Row設計書(Row設計書T030 As Row_T030_設計書, Row_設計書_積算T031 As Row_T031_設計書_積算) As Boolean
        Dim strSetteiString As String = ""
        Dim sqlObj As New KeisanSettei_LoadAndSave
        Try
            '集計端数処理設定チェック
            Me.集計端数処理設定Changed(Nothing, Nothing)
            Me.経費対象外集計端数処理設定Changed(Nothing, Nothing)
            Me.ユーザー集計端数処理設定Changed(Nothing, Nothing)
            Me.部材集計端数処理設定Changed(Nothing, Nothing)
            ' These calls run before the snapshot on the next step, so any change they make to the
            ' 明細 collection becomes part of the serialized string.
            Me.Update施工P設定()
            Me.Update施工P_タイヤ損耗費()
            Me.Update積み上げ設定()
            Me.Updateパラメータセンタ設定()

            ' ToList copies the collection into a new list, so later edits to
            ' _KeisanSettei_MeisaiCollection reach the header only on the next save.
            _Row_KeisanSettei_Header.Row_KeisanSettei_Meisai1 = _KeisanSettei_MeisaiCollection.ToList

            ' strSetteiString, compared next, comes from this call. A False result returns False
            ' before any T031 field is written.
            If sqlObj.Keisansetei_Hozon_Main(strSetteiString, _Row_KeisanSettei_Header) Then
                ' With unchanged settings, the T031 row is written only when GItoGYConvert is
                ' True. Even then, Update_ViewModel設計書_Row_T031 and the master-ID marking are
                ' skipped.
                If strSetteiString.Equals(_OriginalKeisanSetteiString) Then
                    If GItoGYConvert = True Then
                        ' T031_M035_M_予備7 receives the filtered re-serialization from
                        ' GetM035Only特殊端数設定のみ, while Row_計算設定詳細 keeps the full header object.
                        Row_設計書_積算T031.T031_M035_M_予備7 = GetM035Only特殊端数設定のみ(strSetteiString)
                        Row_設計書_積算T031.Row_計算設定詳細 = _Row_KeisanSettei_Header
                        _計算設定DataUpdate = True
                    End If
                Else
                    Update_ViewModel設計書_Row_T031(Row_設計書_積算T031)
                    Row_設計書_積算T031.T031_M035_M_予備7 = GetM035Only特殊端数設定のみ(strSetteiString)
                    Row_設計書_積算T031.Row_計算設定詳細 = _Row_KeisanSettei_Header
                    ' Marks the master ID with a leading "-" for non-master modes. Nothing becomes
                    ' "-0". "-25" is kept, and "25" is copied to T031_A042_計算設定マスター_ID_元. "25"
                    ' becomes "-25", except when タイヤ損耗費引継ぎ is on and _ChangedKeisanSetteiMeisai is
                    ' False, in which case it stays "25".
                    If _Mode <> "マスタ" Then
                        If Row_設計書_積算T031.T031_A042_計算設定マスター_ID Is Nothing Then
                            Row_設計書_積算T031.T031_A042_計算設定マスター_ID = "-0"
                        ElseIf Row_設計書_積算T031.T031_A042_計算設定マスター_ID.StartsWith("-") Then
                            Row_設計書_積算T031.T031_A042_計算設定マスター_ID_元 = Row_設計書_積算T031.T031_A042_計算設定マスター_ID.TrimStart("-"c)
                        Else
                            If _blnタイヤ損耗費引継ぎ = True Then
                                If _ChangedKeisanSetteiMeisai = True Then
                                    Row_設計書_積算T031.T031_A042_計算設定マスター_ID = "-" & Row_設計書_積算T031.T031_A042_計算設定マスター_ID
                                End If
                            Else
                                Row_設計書_積算T031.T031_A042_計算設定マスター_ID = "-" & Row_設計書_積算T031.T031_A042_計算設定マスター_ID
                            End If

                        End If
                    End If
                    _計算設定DataUpdate = True
                End If
            Else
                Return False
            End If

            Return True
        Catch ex As Exception
            ' Only the message is logged. Any T031 fields already assigned before the exception
            ' keep their new values.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Error, 1, Nothing, Nothing, Nothing)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Round-trips the string: it is parsed into a header, its 明細 list is passed through
    ''' LstFilter_Row_KeisanSettei_Meisai, and the result is serialized again. If the read or the
    ''' save fails, or an exception occurs, the input string is returned unchanged.
    ''' </summary>
    Private Function GetM035Only特殊端数設定のみ(strM035 As String) As String
        Dim rKeisan_設定 As Row_KeisanSettei_Header = Nothing
        Dim sqlobj As New KeisanSettei_LoadAndSave
        Try
            Dim strM035_NEW As String = Nothing
            If sqlobj.Keisansetei_Read_Main(strM035, rKeisan_設定) Then
                Dim lstObject = New H2Classes.ViewModel.ViewModel_PropertyData_設計書().LstFilter_Row_KeisanSettei_Meisai(rKeisan_設定.Row_KeisanSettei_Meisai1)
                rKeisan_設定.Row_KeisanSettei_Meisai1 = lstObject
                If sqlobj.Keisansetei_Hozon_Main(strM035_NEW, rKeisan_設定) Then
                    Return strM035_NEW
                End If
            End If
        Catch ex As Exception
            Return strM035
        End Try

        Return strM035
    End Function

    ''' <summary>
    ''' When several documents are listed, each is saved only if all share one master ID once
    ''' leading "-" characters are removed, so "-3" and "3" count as the same. The results of those
    ''' per-row saves are ignored; only the save of the active T031 row decides the return value,
    ''' and that save runs in every case.
    ''' </summary>
    Public Overridable Function Save_KeisanSettei_ViewModel設計書(ByVal vm設計書T030 As H2Classes.ViewModel.ViewModel_T030_設計書, ByVal vm設計書T031 As H2Classes.ViewModel.ViewModel_T031_設計書_積算) As Boolean
        If vm設計書T031.lstT031_複数設計書_明細.Count > 0 Then
            Dim strM035 As String = ""
            Dim blnM035One As Boolean = True
            For Each row設計書T031 In vm設計書T031.lstT031_複数設計書_明細
                If String.IsNullOrWhiteSpace(strM035) Then
                    ' If a trimmed ID is empty, strM035 stays empty and the next row's ID becomes
                    ' the reference instead.
                    strM035 = row設計書T031.get計算設定マスター.ID.TrimStart("-"c)
                Else
                    If Not strM035 = row設計書T031.get計算設定マスター.ID.TrimStart("-"c) Then
                        blnM035One = False
                        Exit For
                    End If
                End If
            Next
            If blnM035One Then
                For Each row設計書T031 In vm設計書T031.lstT031_複数設計書_明細
                    Save_KeisanSettei_Row設計書(vm設計書T030._T030_設計書, row設計書T031)
                Next
            End If
        End If
        Return Save_KeisanSettei_Row設計書(vm設計書T030._T030_設計書, vm設計書T031.activeT031_設計書_積算)
    End Function

    ''' <summary>
    ''' Maps a setting's 設定値 to a rounding string: blank gives "", "計算式" gives its 条件式, a key of
    ''' _dic特殊端数処理 gives itself, and a value of that dictionary gives the first key holding it in
    ''' enumeration order. Anything else is passed to the alias-function lookup. The method returns
    ''' False only when an exception occurs, in which case strHasusyori may keep its earlier
    ''' content.
    ''' </summary>
    Private Function Get端数明細種類別小数端数処理(ByRef strHasusyori As String, ByVal rKeisansettei As Row_KeisanSettei_Meisai) As Boolean
        Try
            If String.IsNullOrWhiteSpace(rKeisansettei.設定値) Then
                strHasusyori = ""
            ElseIf rKeisansettei.設定値 = "計算式" Then
                strHasusyori = rKeisansettei.条件式
            ElseIf _dic特殊端数処理 IsNot Nothing AndAlso _dic特殊端数処理.ContainsKey(rKeisansettei.設定値) Then
                strHasusyori = rKeisansettei.設定値
            ElseIf _dic特殊端数処理 IsNot Nothing AndAlso _dic特殊端数処理.ContainsValue(rKeisansettei.設定値) Then
                ' ContainsValue has already confirmed a match, so this loop always assigns
                ' strHasusyori before it exits.
                For Each kvp In _dic特殊端数処理
                    If kvp.Value = rKeisansettei.設定値 Then
                        strHasusyori = kvp.Key
                        Exit For
                    End If
                Next
            Else
                Dim エイリアス関数計算式 = _vm明細種類別小数端数処理.Getエイリアス関数計算式(rKeisansettei.設定値)
                strHasusyori = エイリアス関数計算式
            End If
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function
End Class
