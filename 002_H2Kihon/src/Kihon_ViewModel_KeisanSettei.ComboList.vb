' Supplies the option lists for the calculation-settings combo boxes and builds alias-function
' records from the T430 and T400 tables. Get_選択リスト picks a list by the setting's item name. Some
' lists are looked up from T430 or T400 under a category string, often the item name with a
' prefix, and others are fixed lists built inline. Many lists get a leading "no setting" entry so
' the user can leave the value unset. Get_エイリアス関数 pairs T430 alias rows with T400 remarks through
' a key made of row number and name.
Option Explicit On
Option Strict On

Imports H2Classes.Model
Imports System.ComponentModel
Imports H2.Kihon.Kihon_Model
Imports H2.Common
Imports H2.Common.ModelCommon

Partial Public Class Kihon_ViewModel_KeisanSettei
    Implements INotifyPropertyChanged, IDisposable

#Region "フィールド"

#End Region

#Region "プロパティ"




#End Region

#Region "コンボボックス用"

    ''' <summary>
    ''' An unknown item name falls through to an empty list. "機械運転計算式ｔの端数処理" returns Nothing, so
    ''' callers must handle both an empty result and Nothing.
    ''' </summary>
    Friend Function Get_選択リスト(KomokuName As String) As List(Of combo)
        Select Case KomokuName
            Case "賃料地域補正", "冬期補正", "通勤補正", "機械賃貸長期割引",
                 "長期貸与補正", "稼動状態補正", "亜熱帯補正", "賃料休日割増率", "賃料夜間割増率"
                ' The T430 category is the item name with "基礎単価_" in front, so "冬期補正" is looked up
                ' as "基礎単価_冬期補正". The "設定しない" entry is inserted at index 0 afterwards, which puts
                ' it at the top with an ID equal to its text.
                Dim llist = Get_選択リストFromT430("基礎単価_" & KomokuName, 0, -1, "A010", "A010", "", リスト表示区分.設定なし)
                llist.Insert(0, New combo With {.ID = "設定しない", .Name = "設定しない"})
                Return llist

            Case "風浪海域補正", "豪雪地域補正", "現場条件補正", "交替制作業補正",
                "公害補正", "組合せ機械補正", "排ガス・低騒音補正", "被災地補正"
                ' This is the same pattern as the group above, but the category prefix is "損料単価_".
                Dim llist = Get_選択リストFromT430("損料単価_" & KomokuName, 0, -1, "A010", "A010", "", リスト表示区分.設定なし)
                llist.Insert(0, New combo With {.ID = "設定しない", .Name = "設定しない"})
                Return llist

            Case "単価表　歩掛指定"
                Return Get_選択リストFromT400("歩掛", "L003", "A010")

            Case "県別仕様区分"
                Return Get_選択リストFromT400(KomokuName, "A010", "A010")

            Case "労務費一括割増", "船舶供用係数"
                ' The nested select splits the two names that share the outer case. 船舶供用係数 is
                ' built from the stored _歩掛年月日, while 労務費一括割増 is filtered by the current 県別仕様区分
                ' value.
                Select Case KomokuName
                    Case "船舶供用係数"
                        Return Get_港湾供用ランクリスト(_歩掛年月日)
                    Case Else
                        Dim llist = Get_選択リストFromT430(KomokuName, 0, -1, "A010", "A010", 県別仕様区分, リスト表示区分.県別仕様区分)
                        llist.Insert(0, New combo With {.ID = "設定しない", .Name = "設定しない"})
                        Return llist
                End Select

            Case "岩補正"
                ' Here the category prefix is "機械運転_", and no display-division filter is passed.
                Dim llist = Get_選択リストFromT430("機械運転_" & KomokuName, 0, -1, "A010", "A010")
                llist.Insert(0, New combo With {.ID = "設定しない", .Name = "設定しない"})
                Return llist

            Case "労務補正端数処理"
                Dim rList = New List(Of combo)
                ' This alias-function lookup passes 21 and 80, where the other alias-function
                ' lists below pass 21 and 73.
                Dim llist = Get_選択リストFromT430("ｴｲﾘｱｽ関数", 0, -1, 21, 80, "A010", "A010")
                llist.Insert(0, New combo With {.ID = "設定しない", .Name = "設定しない"})
                Return llist

            Case "明細ﾕｰｻﾞｰ集計区分"
                ' The three 集計 cases make the same call, each filtered by the running program's
                ' division from Global_Variable.Program_Kubu.
                Return Get_選択リストFromT400(KomokuName, "A010", "A010", Global_Variable.Program_Kubu.ToString(), リスト表示区分.プログラム区分)

            Case "ﾕｰｻﾞｰ集計区分"
                Return Get_選択リストFromT400(KomokuName, "A010", "A010", Global_Variable.Program_Kubu.ToString(), リスト表示区分.プログラム区分)

            Case "集計区分"
                Return Get_選択リストFromT400(KomokuName, "A010", "A010", Global_Variable.Program_Kubu.ToString(), リスト表示区分.プログラム区分)

            Case "集計端数処理丸め桁"
                Dim llist = Get_選択リストFromT400("丸め桁", "L003", "A010")
                Dim list2 = Get_選択リストFromT400("有効桁数", "L003", "A010")
                ' Rounding-digit entries come first and significant-digit entries follow. Unlike
                ' most lists here, the unset entry uses ID "-99" instead of its own text.
                llist.AddRange(list2)
                llist.Insert(0, New combo With {.ID = "-99", .Name = "設定しない"})
                Return llist

            Case "集計端数処理方法"
                Dim llist = Get_選択リストFromT400("端数処理", "L003", "A010")
                ' This list also uses "-99" as the unset ID, matching the 丸め桁 list above.
                llist.Insert(0, New combo With {.ID = "-99", .Name = "設定しない"})
                Return llist

            Case "機械運転計算式ｔの端数処理"
                Return Nothing

            Case "基礎単価・損料単価 明細単価端数処理", "ユニット経費端数処理"
                Dim llist = Get_選択リストFromT430("ｴｲﾘｱｽ関数", 0, -1, 21, 73, "A010", "A010")
                llist.Insert(0, New combo With {.ID = "設定しない", .Name = "設定しない"})
                Return llist

            Case "土木工事標準単価端数処理", "単価表明細、補正有り端数処理"
                Dim llist = Get_選択リストFromT430("ｴｲﾘｱｽ関数", 0, -1, 21, 73, "A010", "A010")
                ' Both entries are inserted at index 0 in this order, so "設定しない" ends up first and
                ' "処理しない" second, ahead of the alias functions.
                llist.Insert(0, New combo With {.ID = "処理しない", .Name = "処理しない"})
                llist.Insert(0, New combo With {.ID = "設定しない", .Name = "設定しない"})
                Return llist

            Case "基礎単価・損料単価 明細種類別"
                Dim llist = Get_選択リストFromT430("ｴｲﾘｱｽ関数", 0, -1, 21, 73, "A010", "A010")
                llist.Insert(0, New combo With {.ID = "設定しない", .Name = "設定しない"})
                ' "計算式" is appended after all alias functions, so it is always the last choice.
                llist.Add(New combo With {.ID = "計算式", .Name = "計算式"})
                Return llist

            Case "施工ﾊﾟｯｹｰｼﾞ単価表区分"
                Dim llist = New List(Of combo)
                With llist
                    .Add(New combo With {.ID = "設定しない", .Name = "設定しない"})
                    .Add(New combo With {.ID = "63種", .Name = "63種"})
                    .Add(New combo With {.ID = "209種", .Name = "209種"})

                End With
                Return llist

            Case "経費対象外集計"
                ' This list has a single entry and no unset option.
                Dim llist = New List(Of combo) From {
                        New combo With {.ID = "経費対象", .Name = "経費対象"}
                    }
                Return llist

            Case "タイヤ損耗費引継", "施工パッケージ タイヤ損耗費引継"
                Dim llist = New List(Of combo)
                With llist
                    .Add(New combo With {.ID = "なし", .Name = "なし"})
                    .Add(New combo With {.ID = "あり", .Name = "あり"})
                End With
                Return llist

            Case "諸雑費端数処理計算対象", "諸雑費端数処理対象"
                Dim llist = New List(Of combo)
                With llist
                    ' The IDs are numeric strings, so the stored value is "0" or "1" rather than
                    ' the displayed sentence.
                    .Add(New combo With {.ID = "0", .Name = "合計金額で端数処理をする"})
                    .Add(New combo With {.ID = "1", .Name = "単位当りで端数処理をする"})
                End With
                Return llist

            Case "マイナス金額端数処理"
                Dim llist = New List(Of combo)
                With llist
                    .Add(New combo With {.ID = "0", .Name = "金額がマイナスになる場合の端数処理をプラス計算する"})
                    .Add(New combo With {.ID = "1", .Name = "金額がマイナスになる場合の端数処理をマイナス計算する"})
                    .Add(New combo With {.ID = "2", .Name = "金額がマイナスになる場合の端数処理をマイナス逆計算する"})
                End With
                Return llist

            Case "基礎単価端数処理一括指定"
                Dim llist = New List(Of combo)
                With llist
                    .Add(New combo With {.ID = "0", .Name = "一括指定"})
                    .Add(New combo With {.ID = "1", .Name = "区分別指定"})
                End With
                Return llist

            Case "明細_単価"

                Dim llist = New List(Of combo)
                ' The list comes from the detail-type rounding view model's function list. Each
                ' dictionary value serves as both ID and Name, the keys are ignored, and "処理しない"
                ' is dropped.
                For Each kvpair In _vm明細種類別端数処理.Get端数処理関数一覧()
                    If kvpair.Value <> "処理しない" Then
                        llist.Add(New combo With {.ID = kvpair.Value, .Name = kvpair.Value})
                    End If
                Next
                Return llist

            Case "配管工の単価補正"
                Dim llist = New List(Of combo)
                With llist
                    .Add(New combo With {.ID = "設定しない", .Name = "設定しない"})
                    ' The stored ID is the rate as a string, "0.04", while the display text is
                    ' "4%".
                    .Add(New combo With {.ID = "0.04", .Name = "4%"})
                End With
                Return llist


            Case "配管工補正の端数処理", "配管工単価補正端数処理"
                Dim llist = Get_選択リストFromT430("ｴｲﾘｱｽ関数", 0, -1, 21, 73, "A010", "A010")
                llist.Insert(0, New combo With {.ID = "設定しない", .Name = "設定しない"})
                Return llist

            Case "キーワード"
                Dim llist = New List(Of combo)
                With llist
                    .Add(New combo With {.ID = "設定しない", .Name = "設定しない"})
                    .Add(New combo With {.ID = "内訳明細", .Name = "内訳明細"})

                End With
                Return llist
        End Select
        Return New List(Of combo)
    End Function

    ''' <summary>
    ''' Returns one AliasFunction per T430 alias row that has both a function name and an
    ''' expression. Each record carries its row index, the formula, and a matching T400 remark as
    ''' the user formula, or an empty string if there is none.
    ''' </summary>
    Private Function Get_エイリアス関数() As List(Of AliasFunction)
        ' Both queries are ordered by row number. They are deferred LINQ queries, so they are
        ' evaluated only when the loops below enumerate them.
        Dim jDataA = From i In _dataset_Sonota.T430 Where i.A000_区分 = "ｴｲﾘｱｽ関数" Order By i.L003_行
        Dim jDataB = From i In _dataset_Sonota.T400 Where i.A000_名称_区分 = "ｴｲﾘｱｽ関数" Order By i.L003_行
        Dim CommentList = New Dictionary(Of String, String)
        For Each jibun In jDataB
            ' Rows missing a remark or list data are skipped. The key joins row and name, so row 5
            ' with name "f1" gives "5_f1". Dictionary.Add throws if two T400 rows produce the same
            ' key, and this happens outside the Try.
            If Not jibun.IsM010_備考Null AndAlso Not jibun.IsA010_リストデータNull Then
                CommentList.Add($"{jibun.L003_行}_{jibun.A010_リストデータ}", jibun.M010_備考)
            End If
        Next

        Try
            Dim rList = New List(Of AliasFunction)
            For Each jRowA In jDataA
                ' Rows missing either the function name or the expression produce no record.
                If Not jRowA.IsA010_関数Null AndAlso Not jRowA.IsM010_定数_関数式_エイリアス関数_ユーザー関数Null() Then
                    Dim vm = New AliasFunction
                    With vm
                        .L003_Index = jRowA.L003_行
                        .関数変数名 = jRowA.A010_関数
                        .計算式 = jRowA.M010_定数_関数式_エイリアス関数_ユーザー関数

                        ' The lookup key is built the same way from the T430 row, so a remark
                        ' attaches only when both row number and name match.
                        If CommentList.ContainsKey($"{jRowA.L003_行}_{jRowA.A010_関数}") Then
                            .ユーザー計算式 = CommentList($"{jRowA.L003_行}_{jRowA.A010_関数}")
                        Else
                            .ユーザー計算式 = ""
                        End If

                        ' Display settings are applied only when the spare M900 column holds a
                        ' value; otherwise the AliasFunction keeps its defaults.
                        If Not jRowA.IsM900_M_予備1Null Then
                            vm.Set表示設定(jRowA.M900_M_予備1)
                        End If
                    End With
                    rList.Add(vm)
                End If
            Next

            Return rList

        Catch ex As Exception
            ' Throw rethrows the original exception unchanged, keeping its stack trace for the
            ' caller.
            Throw
        End Try
    End Function

#End Region

End Class
