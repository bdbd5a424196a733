''' <summary>
''' Builds a fixed in-memory set of Row_CyokoMeisai rows. Each row carries a pre-processing unit
''' price and quantity, a rounding category name and often a child collection, and the whole set is
''' filled in the constructors. Both constructors call Add明細 first and then one of the two Add明細種類別
''' overloads, so every instance holds the same cost-structure rows followed by seven hierarchy
''' rows. The second constructor also passes a name-replacement dictionary and a flag to
''' Get明細種類置換え名称, which sets the display label of each hierarchy row. Row_CyokoMeisai_KaisoLevel
''' extends the row type with the name split out by hierarchy level and a change-notifying setting
''' name.
''' </summary>
Public Class CyokoMeisais
    Inherits SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of Row_CyokoMeisai)

    ''' <summary>
    ''' Parameterless constructor: the hierarchy rows it adds get no 明細種類表示 value, because that
    ''' overload of Add明細種類別 never assigns it.
    ''' </summary>
    Public Sub New()

        ' The cost-structure rows are added before the hierarchy rows, so the hierarchy rows
        ' always follow them in collection order; swapping these calls changes the index of every
        ' row.
        Add明細()
        Add明細種類別()

    End Sub

    ''' <summary>
    ''' Same rows as the parameterless constructor, but the hierarchy rows get display labels
    ''' derived from dic明細種類名称置換え and bln明細種類なし.
    ''' </summary>
    Public Sub New(dic明細種類名称置換え As Dictionary(Of String, String), bln明細種類なし As Boolean)

        Add明細()
        Add明細種類別(dic明細種類名称置換え, bln明細種類なし)

    End Sub

#Region "明細"

    ''' <summary>
    ''' Adds eight top-level rows: 内訳表, 標準単価表, 特別単価表, 施工ﾊﾟｯｹｰｼﾞ単価表, 機械運転, and three
    ''' common-temporary-cost rows. Each child list is fully built before the parent row that holds
    ''' it is added to Me.
    ''' </summary>
    Private Sub Add明細()

        ' Any exception is rethrown unchanged, so it propagates out of the constructor and no
        ' partly filled instance reaches the caller.
        Try

            '単価表
            Dim lst単価表_内訳表 As New SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of Row_CyokoMeisai)
            ' Seven child rows, one per table kind, all with rounding category "直工_内訳表" and parent
            ' class "A". In this list only the 標準単価表 and 機械運転 rows set CanEditable端数処理_明細数量 to
            ' True.
            lst単価表_内訳表.Add(New Row_CyokoMeisai() With {.名称 = "内訳表",
                                                            .端数処理区分名称 = "直工_内訳表",
                                                            .処理前単価 = 1, .処理前数量 = 1, .算定数量 = 1, .単位 = "式", .明細区分 = "A", .親明細区分 = "A", .CanEditable端数処理_明細数量 = False})
            lst単価表_内訳表.Add(New Row_CyokoMeisai() With {.名称 = "標準単価表",
                                                            .端数処理区分名称 = "直工_内訳表",
                                                            .処理前単価 = 1, .処理前数量 = 1, .算定数量 = 1, .明細区分 = "B", .親明細区分 = "A", .CanEditable端数処理_明細数量 = True})
            ' This row shares 明細区分 "B" with the 標準単価表 row above. Only its 標準コード "B3K" tells the
            ' two apart, so code that filters on 明細区分 alone cannot separate them.
            lst単価表_内訳表.Add(New Row_CyokoMeisai() With {.名称 = "施工ﾊﾟｯｹｰｼﾞ単価表",
                                                            .端数処理区分名称 = "直工_内訳表",
                                                            .処理前単価 = 1, .処理前数量 = 1, .算定数量 = 1, .明細区分 = "B", .標準コード = "B3K", .親明細区分 = "A", .CanEditable端数処理_明細数量 = False})
            lst単価表_内訳表.Add(New Row_CyokoMeisai() With {.名称 = "特別単価表",
                                                            .端数処理区分名称 = "直工_内訳表",
                                                            .処理前単価 = 1, .処理前数量 = 1, .算定数量 = 1, .明細区分 = "C", .親明細区分 = "A", .CanEditable端数処理_明細数量 = False})
            lst単価表_内訳表.Add(New Row_CyokoMeisai() With {.名称 = "機械運転",
                                                            .端数処理区分名称 = "直工_内訳表",
                                                            .処理前単価 = 1, .処理前数量 = 1, .算定数量 = 1, .明細区分 = "J", .親明細区分 = "A", .CanEditable端数処理_明細数量 = True})
            lst単価表_内訳表.Add(New Row_CyokoMeisai() With {.名称 = "基礎単価",
                                                            .端数処理区分名称 = "直工_内訳表",
                                                            .処理前単価 = 1, .処理前数量 = 1, .算定数量 = 1, .明細区分 = "D", .親明細区分 = "A", .CanEditable端数処理_明細数量 = False})
            lst単価表_内訳表.Add(New Row_CyokoMeisai() With {.名称 = "損料単価",
                                                            .端数処理区分名称 = "直工_内訳表",
                                                            .処理前単価 = 1, .処理前数量 = 1, .算定数量 = 1, .明細区分 = "H", .親明細区分 = "A", .CanEditable端数処理_明細数量 = False})
            ' Top-level 内訳表 row at 階層レベル 1 with unit price 0. It owns the seven-row list built
            ' above as its children.
            Me.Add(New Row_CyokoMeisai() With {.名称 = "内訳表",
                                                .端数処理区分名称 = "直工_内訳表",
                                                .処理前単価 = 0, .処理前数量 = 1, .単位 = "式", .算定数量 = 1, .階層レベル = 1,
                                                .明細区分 = "A", .親明細区分 = "A", .ChildrenMeisai = lst単価表_内訳表, .CanEditable端数処理_明細数量 = False})

            '標準単価表
            Dim lst標準単価表_標準単価表 As New SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of Row_CyokoMeisai)
            ' Children of the standard unit price table. The first row sets no 明細区分, and the 機械運転
            ' row uses 算定数量 10 where the others use 1.
            lst標準単価表_標準単価表.Add(New Row_CyokoMeisai() With {.名称 = "単価表",
                                                                    .端数処理区分名称 = "単価表",
                                                                    .処理前単価 = 1, .処理前数量 = 1,
                                                                    .親明細区分 = "B", .算定数量 = 1})
            lst標準単価表_標準単価表.Add(New Row_CyokoMeisai() With {.名称 = "機械運転",
                                                                    .端数処理区分名称 = "機械運転",
                                                                    .処理前単価 = 1, .処理前数量 = 1,
                                                                    .明細区分 = "J", .親明細区分 = "B", .算定数量 = 10})
            ' 集計区分ID rises by one per row through this list: 材料費 0, 労務費 1, 経費 2, 損料単価 3, 市場単価 4,
            ' 実行単価 5, and the "H" 損料単価 row 6.
            lst標準単価表_標準単価表.Add(New Row_CyokoMeisai() With {.名称 = "基礎単価 - 材料費",
                                                                .端数処理区分名称 = "基礎単価_材料費",
                                                                .処理前単価 = 1, .処理前数量 = 1, .算定数量 = 1,
                                                                .明細区分 = "D", .親明細区分 = "B", .集計区分ID = 0})
            lst標準単価表_標準単価表.Add(New Row_CyokoMeisai() With {.名称 = "基礎単価 - 労務費",
                                                                .端数処理区分名称 = "基礎単価_労務費",
                                                                .処理前単価 = 1, .処理前数量 = 1, .算定数量 = 1,
                                                                .明細区分 = "D", .親明細区分 = "B", .集計区分ID = 1})
            lst標準単価表_標準単価表.Add(New Row_CyokoMeisai() With {.名称 = "基礎単価 - 経費",
                                                                .端数処理区分名称 = "基礎単価_経費",
                                                                .処理前単価 = 1, .処理前数量 = 1, .算定数量 = 1,
                                                                .明細区分 = "D", .親明細区分 = "B", .集計区分ID = 2})
            ' From here the rows use price 123.456D and quantity 100 instead of 1. The D suffix
            ' makes the literal a Decimal, so the three fractional digits are held exactly.
            lst標準単価表_標準単価表.Add(New Row_CyokoMeisai() With {.名称 = "基礎単価 - 損料単価",
                                                                .端数処理区分名称 = "基礎単価_損料単価",
                                                                .処理前単価 = 123.456D, .処理前数量 = 100, .算定数量 = 1,
                                                                .明細区分 = "D", .親明細区分 = "B", .集計区分ID = 3})
            lst標準単価表_標準単価表.Add(New Row_CyokoMeisai() With {.名称 = "基礎単価 - 市場単価",
                                                                .端数処理区分名称 = "基礎単価_市場単価",
                                                                .処理前単価 = 123.456D, .処理前数量 = 100, .算定数量 = 1,
                                                                .明細区分 = "D", .親明細区分 = "B", .集計区分ID = 4})
            lst標準単価表_標準単価表.Add(New Row_CyokoMeisai() With {.名称 = "基礎単価 - 実行単価",
                                                                .端数処理区分名称 = "基礎単価_実行単価",
                                                                .処理前単価 = 123.456D, .処理前数量 = 100, .算定数量 = 1,
                                                                .明細区分 = "D", .親明細区分 = "B", .集計区分ID = 5})
            lst標準単価表_標準単価表.Add(New Row_CyokoMeisai() With {.名称 = "損料単価",
                                                                .端数処理区分名称 = "損料単価",
                                                                .処理前単価 = 123.456D, .処理前数量 = 100, .算定数量 = 1,
                                                                .明細区分 = "H", .親明細区分 = "B", .集計区分ID = 6})
            ' Top-level 標準単価表 row at 階層レベル 4 with 算定数量 10. Its children are the nine-row list
            ' above.
            Me.Add(New Row_CyokoMeisai() With {.名称 = "標準単価表",
                                                .処理前単価 = 123.456D, .処理前数量 = 100, .算定数量 = 10, .階層レベル = 4,
                                                .端数処理区分名称 = "標準単価表",
                                                .明細区分 = "B", .親明細区分 = "B", .ChildrenMeisai = lst標準単価表_標準単価表})

            '特別単価表
            Dim lst特別単価表_施工パッケージ単価表 As New SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of Row_CyokoMeisai)
            ' The same nine child rows as the standard table, rebuilt as new objects with 親明細区分
            ' "C". Editing these rows does not affect the standard table's children.
            lst特別単価表_施工パッケージ単価表.Add(New Row_CyokoMeisai() With {.名称 = "単価表",
                                                                    .端数処理区分名称 = "単価表",
                                                                    .処理前単価 = 1, .処理前数量 = 1,
                                                                    .親明細区分 = "C", .算定数量 = 1})
            lst特別単価表_施工パッケージ単価表.Add(New Row_CyokoMeisai() With {.名称 = "機械運転",
                                                                                .端数処理区分名称 = "機械運転",
                                                                                .処理前単価 = 1, .処理前数量 = 1,
                                                                                .明細区分 = "J", .親明細区分 = "C", .算定数量 = 10})
            lst特別単価表_施工パッケージ単価表.Add(New Row_CyokoMeisai() With {.名称 = "基礎単価 - 材料費",
                                                                                .端数処理区分名称 = "基礎単価_材料費",
                                                                                .処理前単価 = 1, .処理前数量 = 1, .算定数量 = 1,
                                                                                .明細区分 = "D", .親明細区分 = "C", .集計区分ID = 0})
            lst特別単価表_施工パッケージ単価表.Add(New Row_CyokoMeisai() With {.名称 = "基礎単価 - 労務費",
                                                                                .端数処理区分名称 = "基礎単価_労務費",
                                                                                .処理前単価 = 1, .処理前数量 = 1, .算定数量 = 1,
                                                                                .明細区分 = "D", .親明細区分 = "C", .集計区分ID = 1})
            lst特別単価表_施工パッケージ単価表.Add(New Row_CyokoMeisai() With {.名称 = "基礎単価 - 経費",
                                                                                .端数処理区分名称 = "基礎単価_経費",
                                                                                .処理前単価 = 1, .処理前数量 = 1, .算定数量 = 1,
                                                                                .明細区分 = "D", .親明細区分 = "C", .集計区分ID = 2})
            lst特別単価表_施工パッケージ単価表.Add(New Row_CyokoMeisai() With {.名称 = "基礎単価 - 損料単価",
                                                                                .端数処理区分名称 = "基礎単価_損料単価",
                                                                                .処理前単価 = 123.456D, .処理前数量 = 100, .算定数量 = 1,
                                                                                .明細区分 = "D", .親明細区分 = "C", .集計区分ID = 3})
            lst特別単価表_施工パッケージ単価表.Add(New Row_CyokoMeisai() With {.名称 = "基礎単価 - 市場単価",
                                                                                .端数処理区分名称 = "基礎単価_市場単価",
                                                                                .処理前単価 = 123.456D, .処理前数量 = 100, .算定数量 = 1,
                                                                                .明細区分 = "D", .親明細区分 = "C", .集計区分ID = 4})
            lst特別単価表_施工パッケージ単価表.Add(New Row_CyokoMeisai() With {.名称 = "基礎単価 - 実行単価",
                                                                                .端数処理区分名称 = "基礎単価_実行単価",
                                                                                .処理前単価 = 123.456D, .処理前数量 = 100, .算定数量 = 1,
                                                                                .明細区分 = "D", .親明細区分 = "C", .集計区分ID = 5})
            lst特別単価表_施工パッケージ単価表.Add(New Row_CyokoMeisai() With {.名称 = "損料単価",
                                                                                .端数処理区分名称 = "損料単価",
                                                                                .処理前単価 = 123.456D, .処理前数量 = 100, .算定数量 = 1,
                                                                                .明細区分 = "H", .親明細区分 = "C", .集計区分ID = 6})

            ' Top-level 特別単価表 row at 階層レベル 4. It holds the "C" child list built above.
            Me.Add(New Row_CyokoMeisai() With {.名称 = "特別単価表",
            .端数処理区分名称 = "特別単価表",
                .処理前単価 = 123.456D, .処理前数量 = 100, .算定数量 = 10, .明細区分 = "C", .親明細区分 = "C", .階層レベル = 4, .ChildrenMeisai = lst特別単価表_施工パッケージ単価表})

            '施工パッケージ単価表
            Me.Add(New Row_CyokoMeisai() With {.名称 = "施工ﾊﾟｯｹｰｼﾞ単価表",
                .端数処理区分名称 = "施工Ｐ",
                                .処理前単価 = 123.456D, .処理前数量 = 100, .算定数量 = 10, .明細区分 = "B", .標準コード = "B3K", .親明細区分 = "B", .階層レベル = 4, .ChildrenMeisai = lst標準単価表_標準単価表})

            ' The 施工ﾊﾟｯｹｰｼﾞ単価表 row just added uses rounding category "施工Ｐ". Its ChildrenMeisai is
            ' the same collection instance as the 標準単価表 row's, so both parents share one set of
            ' child objects, and a change to a child through one parent is visible through the
            ' other.
            Dim lst機械運転_機械運転 As New SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of Row_CyokoMeisai)
            ' Machine-operation breakdown. The 損料 row is class "H" with no 集計区分ID set. 燃料, 損耗費 and
            ' 賃料 are class "D" with 集計区分ID 2, and 労務費 is "D" with 1. 名称 contains a full-width
            ' space, while 端数処理区分名称 and 区分 do not.
            lst機械運転_機械運転.Add(New Row_CyokoMeisai() With {.名称 = "損　料",
                .端数処理区分名称 = "損料",
                                         .処理前単価 = 123.456D, .処理前数量 = 100, .明細区分 = "H",
                                         .親明細区分 = "J",
                                         .区分 = "損料", .算定数量 = 1})
            lst機械運転_機械運転.Add(New Row_CyokoMeisai() With {.名称 = "燃　料",
                .端数処理区分名称 = "燃料",
                .区分 = "燃料",
                .処理前単価 = 123.456D, .処理前数量 = 100, .算定数量 = 1,
                                         .明細区分 = "D",
                                         .親明細区分 = "J", .集計区分ID = 2})
            lst機械運転_機械運転.Add(New Row_CyokoMeisai() With {.名称 = "損耗費",
                .端数処理区分名称 = "損耗費",
                                .処理前単価 = 123.456D, .処理前数量 = 100, .算定数量 = 1,
                                .明細区分 = "D",
                                .親明細区分 = "J",
                .区分 = "損耗費", .集計区分ID = 2})
            lst機械運転_機械運転.Add(New Row_CyokoMeisai() With {.名称 = "賃　料",
                .端数処理区分名称 = "賃料",
                .処理前単価 = 123.456D, .処理前数量 = 100, .算定数量 = 1,
                                         .明細区分 = "D",
                                         .親明細区分 = "J",
                .区分 = "賃料", .集計区分ID = 2})
            lst機械運転_機械運転.Add(New Row_CyokoMeisai() With {.名称 = "労務費",
                .端数処理区分名称 = "労務費",
                                .処理前単価 = 123.456D, .処理前数量 = 100, .算定数量 = 1,
                                .明細区分 = "D",
                                .親明細区分 = "J",
                .区分 = "労務費", .集計区分ID = 1})
            ' Unlike the other top-level rows, this row sets no 親明細区分. It keeps whatever default
            ' Row_CyokoMeisai gives that property.
            Me.Add(New Row_CyokoMeisai() With {.名称 = "機械運転",
                .端数処理区分名称 = "機械運転",
                .処理前単価 = 123.456D, .処理前数量 = 100, .算定数量 = 1, .階層レベル = 4,
                               .明細区分 = "J",
                               .ChildrenMeisai = lst機械運転_機械運転})

            '共通仮設費 - 内訳表
            Dim lst単価表_共通仮設費_内訳表 As New SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of Row_CyokoMeisai)
            ' Children for the common temporary cost rows. Each sets Is共通仮設費 True and rounding
            ' category "共通仮設費_内訳表". Only the package row sets 明細区分 ("B") and 標準コード "B3K", and none
            ' sets 親明細区分.
            lst単価表_共通仮設費_内訳表.Add(New Row_CyokoMeisai() With {.名称 = "内訳表",
                                                                        .端数処理区分名称 = "共通仮設費_内訳表",
                                                                        .処理前単価 = 123.456D, .処理前数量 = 1, .算定数量 = 1, .Is共通仮設費 = True, .単位 = "式"})
            lst単価表_共通仮設費_内訳表.Add(New Row_CyokoMeisai() With {.名称 = "標準単価表",
                                                                        .端数処理区分名称 = "共通仮設費_内訳表",
                                                                        .処理前単価 = 123.456D, .処理前数量 = 100, .算定数量 = 10, .Is共通仮設費 = True})
            lst単価表_共通仮設費_内訳表.Add(New Row_CyokoMeisai() With {.名称 = "特別単価表",
                                                                        .端数処理区分名称 = "共通仮設費_内訳表",
                                                                        .処理前単価 = 123.456D, .処理前数量 = 100, .算定数量 = 10, .Is共通仮設費 = True})
            lst単価表_共通仮設費_内訳表.Add(New Row_CyokoMeisai() With {.名称 = "施工ﾊﾟｯｹｰｼﾞ単価表",
                                                                        .端数処理区分名称 = "共通仮設費_内訳表",
                                                                        .処理前単価 = 123.456D, .処理前数量 = 100, .算定数量 = 10, .明細区分 = "B", .標準コード = "B3K", .Is共通仮設費 = True, .CanEditable端数処理_明細数量 = False})
            lst単価表_共通仮設費_内訳表.Add(New Row_CyokoMeisai() With {.名称 = "機械運転",
                                                                        .端数処理区分名称 = "共通仮設費_内訳表",
                                                                        .処理前単価 = 123.456D, .処理前数量 = 100, .算定数量 = 10, .Is共通仮設費 = True})
            lst単価表_共通仮設費_内訳表.Add(New Row_CyokoMeisai() With {.名称 = "基礎単価",
                                                                        .端数処理区分名称 = "共通仮設費_内訳表",
                                                                        .処理前単価 = 123.456D, .処理前数量 = 100, .算定数量 = 10, .Is共通仮設費 = True})
            lst単価表_共通仮設費_内訳表.Add(New Row_CyokoMeisai() With {.名称 = "損料単価",
                                                                        .端数処理区分名称 = "共通仮設費_内訳表",
                                                                        .処理前単価 = 123.456D, .処理前数量 = 100, .算定数量 = 10, .Is共通仮設費 = True})
            ' Three parent rows at 階層レベル 0, 1 and 2 all point at the same child collection
            ' instance. The level-0 row has an empty rounding category name and unit price 0,
            ' while the other two use 123.456D.
            Me.Add(New Row_CyokoMeisai() With {.名称 = "経費",
                                                .端数処理区分名称 = "",
                                                .処理前単価 = 0, .処理前数量 = 1, .単位 = "式", .算定数量 = 1, .階層レベル = 0,
                                                .明細区分 = "A", .Is共通仮設費 = True, .ChildrenMeisai = lst単価表_共通仮設費_内訳表})
            Me.Add(New Row_CyokoMeisai() With {.名称 = "内訳表",
                                                .端数処理区分名称 = "共通仮設費_内訳表",
                                                .処理前単価 = 123.456D, .処理前数量 = 1, .単位 = "式", .算定数量 = 1, .階層レベル = 1,
                                                .明細区分 = "A", .Is共通仮設費 = True, .ChildrenMeisai = lst単価表_共通仮設費_内訳表})
            Me.Add(New Row_CyokoMeisai() With {.名称 = "内訳表",
                                                .端数処理区分名称 = "共通仮設費_内訳表",
                                                .処理前単価 = 123.456D, .処理前数量 = 1, .単位 = "式", .算定数量 = 1, .階層レベル = 2,
                                                .明細区分 = "A", .Is共通仮設費 = True, .ChildrenMeisai = lst単価表_共通仮設費_内訳表})

        Catch ex As Exception
            ' A bare Throw rethrows the caught exception with its original stack trace.
            Throw
        End Try

    End Sub

#End Region

#Region "明細種類別"

    ''' <summary>
    ''' Resolves the display label for a detail-kind name. A replacement found in the dictionary
    ''' wins. Otherwise, when bln明細種類なし is False, the name itself is used. Otherwise the result is
    ''' "". Example: with an empty dictionary, "科目" gives "科目" when the flag is False and "" when it
    ''' is True.
    ''' </summary>
    Public Function Get明細種類置換え名称(str明細種類名 As String, dic明細種類名称置換え As Dictionary(Of String, String), bln明細種類なし As Boolean) As String

        Dim RetString = ""
        ' A Nothing dictionary counts as having no replacements. The name must not be Nothing,
        ' because Dictionary.ContainsKey throws on a null key; the callers shown pass only literal
        ' strings.
        If dic明細種類名称置換え IsNot Nothing AndAlso dic明細種類名称置換え.ContainsKey(str明細種類名) Then
            RetString = dic明細種類名称置換え(str明細種類名)
        End If
        ' A replacement that is empty or whitespace counts as missing when the flag is False, so
        ' the original name is used. When the flag is True, that blank replacement is returned as
        ' it is.
        If bln明細種類なし = False AndAlso String.IsNullOrWhiteSpace(RetString) Then
            RetString = str明細種類名
        End If
        Return RetString

    End Function

    ''' <summary>
    ''' Adds one level-1 row per name in lstLv1234, each with child rows for the kinds allowed
    ''' beneath it. The parent label is always resolved with the flag False, so it is never blank
    ''' unless the dictionary maps the name to a non-blank value. Child labels use the caller's flag
    ''' and can be "".
    ''' </summary>
    Private Sub Add明細種類別(dic明細種類名称置換え As Dictionary(Of String, String), bln明細種類なし As Boolean)

        '第1階層は工事固定とする
        '第2階層以下=明細種類の設定値
        Dim lstLv1234 = New String() {"工事", "種目", "科目", "中科目", "細目", "別紙明細", "代価表"}

        Try
            '第2階層以下の選択可能な明細種類の定義
            Dim lstLv234 As New Collections.Generic.List(Of String())
            Dim strT As String
            ' Entry k of this list gives the children for lstLv1234(k). For example, k = 4 pairs
            ' parent "細目" with children 別紙明細, 代価表 and 基礎単価. Both lists must stay at seven entries
            ' for the loop below to index them.
            With lstLv234
                .Add(New String() {"種目"})                     '第2階層用
                .Add(New String() {"科目"})                     '第3階層用
                .Add(New String() {"中科目"})                   '第4階層用
                .Add(New String() {"細目"})                     '第5階層用
                .Add(New String() {"別紙明細", "代価表", "基礎単価"})  '第6階層用
                .Add(New String() {"別紙明細", "代価表", "基礎単価"})  '第7階層用
                .Add(New String() {"代価表", "基礎単価"})            '第8階層用
            End With
            ' Ndx runs 0 to 6 and indexes both lstLv1234 and lstLv234, so a shorter list throws an
            ' out-of-range exception.
            For Ndx = 0 To 6
                Dim strLv1 = lstLv1234(Ndx)
                '第2階層以下の選択可能な明細種類を設定する
                Dim itms_level234 As New SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of Row_CyokoMeisai)
                ' Each parent gets a new child collection, so unlike in Add明細, no two hierarchy
                ' rows share children.
                For Each strT In lstLv234(Ndx)
                    ' Each child uses its kind name as 名称, as rounding category and as 明細種類, with
                    ' fixed price, quantity and 算定数量 of 1.
                    itms_level234.Add(New Row_CyokoMeisai() With {.名称 = strT,
                                                                    .端数処理区分名称 = strT,
                                                                    .処理前単価 = 1, .処理前数量 = 1, .算定数量 = 1, .単位 = "式",
                                                                    .明細区分 = "A", .親明細区分 = "A", .明細種類 = strT,
                                                                    .明細種類表示 = Get明細種類置換え名称(strT, dic明細種類名称置換え, bln明細種類なし),
                                                                    .CanEditable端数処理_明細数量 = False})
                Next
                '第2階層以下を設定する
                Me.Add(New Row_CyokoMeisai() With {.名称 = strLv1,
                                                    .端数処理区分名称 = strLv1,
                                                    .処理前単価 = 0, .処理前数量 = 1, .単位 = "式", .算定数量 = 1, .階層レベル = 1,
                                                    .明細区分 = "A", .親明細区分 = "A", .明細種類 = strLv1,
                                                    .明細種類表示 = Get明細種類置換え名称(strLv1, dic明細種類名称置換え, False),
                                                    .ChildrenMeisai = itms_level234,
                                                    .CanEditable端数処理_明細数量 = False})
            Next


        Catch ex As Exception
            ' Rethrows with the original stack trace, so construction fails rather than leaving a
            ' partial hierarchy.
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Builds the same seven parents and children as the overload above but never sets 明細種類表示. A
    ''' change to the kind lists must be made in both overloads to keep them identical.
    ''' </summary>
    Private Sub Add明細種類別()

        '第1階層は工事固定とする
        '第2階層以下=明細種類の設定値
        Dim lstLv1234 = New String() {"工事", "種目", "科目", "中科目", "細目", "別紙明細", "代価表"}

        Try
            '第2階層以下の選択可能な明細種類の定義
            Dim lstLv234 As New Collections.Generic.List(Of String())
            Dim strT As String
            With lstLv234
                .Add(New String() {"種目"})                     '第2階層用
                .Add(New String() {"科目"})                     '第3階層用
                .Add(New String() {"中科目"})                   '第4階層用
                .Add(New String() {"細目"})                     '第5階層用
                .Add(New String() {"別紙明細", "代価表", "基礎単価"})  '第6階層用
                .Add(New String() {"別紙明細", "代価表", "基礎単価"})  '第7階層用
                .Add(New String() {"代価表", "基礎単価"})            '第8階層用
            End With
            ' Same pairing of lstLv1234(Ndx) with lstLv234(Ndx) as in the other overload.
            For Ndx = 0 To 6
                Dim strLv1 = lstLv1234(Ndx)
                '第2階層以下の選択可能な明細種類を設定する
                Dim itms_level234 As New SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of Row_CyokoMeisai)
                ' Child rows here are identical to the other overload's except that they have no
                ' display label.
                For Each strT In lstLv234(Ndx)
                    itms_level234.Add(New Row_CyokoMeisai() With {.名称 = strT,
                                                                    .端数処理区分名称 = strT,
                                                                    .処理前単価 = 1, .処理前数量 = 1, .算定数量 = 1, .単位 = "式",
                                                                    .明細区分 = "A", .親明細区分 = "A", .明細種類 = strT,
                                                                    .CanEditable端数処理_明細数量 = False})
                Next
                '第2階層以下を設定する
                Me.Add(New Row_CyokoMeisai() With {.名称 = strLv1,
                                                    .端数処理区分名称 = strLv1,
                                                    .処理前単価 = 0, .処理前数量 = 1, .単位 = "式", .算定数量 = 1, .階層レベル = 1,
                                                    .明細区分 = "A", .親明細区分 = "A", .明細種類 = strLv1,
                                                    .ChildrenMeisai = itms_level234,
                                                    .CanEditable端数処理_明細数量 = False})
            Next


        Catch ex As Exception
            ' Rethrows the caught exception unchanged.
            Throw
        End Try

    End Sub

#End Region

End Class

''' <summary>
''' Row type that exposes its 名称 under one of six level-specific properties, chosen by 階層レベル, plus a
''' settable calculation-setting name that raises change notification.
''' </summary>
Public Class Row_CyokoMeisai_KaisoLevel
    Inherits Row_CyokoMeisai

    ''' <summary>
    ''' Protected backing field, so subclasses can assign it directly, which bypasses the change
    ''' notification raised by the property setter.
    ''' </summary>
    Protected _計算設定名称 As String

    ''' <summary>
    ''' Returns 名称 when 階層レベル equals Level and "" otherwise. It has no As clause, so it returns
    ''' Object, which each property converts to String. Example: with 階層レベル 4, only 名称_レベル4 shows
    ''' the name; with a level outside 0 to 5, all six return "".
    ''' </summary>
    Private Function Get名称(Level As Integer)
        If 階層レベル = Level Then
            Return 名称
        End If
        Return ""
    End Function
    ''' <summary>
    ''' These getters raise no change notification themselves, even though their values depend on 名称
    ''' and 階層レベル.
    ''' </summary>
    Public ReadOnly Property 名称_レベル0 As String
        Get
            Return Get名称(0)
        End Get
    End Property
    Public ReadOnly Property 名称_レベル1 As String
        Get
            Return Get名称(1)
        End Get
    End Property
    Public ReadOnly Property 名称_レベル2 As String
        Get
            Return Get名称(2)
        End Get
    End Property
    Public ReadOnly Property 名称_レベル3 As String
        Get
            Return Get名称(3)
        End Get
    End Property
    Public ReadOnly Property 名称_レベル4 As String
        Get
            Return Get名称(4)
        End Get
    End Property
    Public ReadOnly Property 名称_レベル5 As String
        Get
            Return Get名称(5)
        End Get
    End Property

    ''' <summary>
    ''' Stores the value and then raises PropertyChanged for "計算設定名称". The notification fires on
    ''' every set, including when the value does not change.
    ''' </summary>
    Public Property 計算設定名称 As String
        Get
            Return _計算設定名称
        End Get
        Set(value As String)
            _計算設定名称 = value
            OnPropertyChanged("計算設定名称")
        End Set
    End Property
End Class
