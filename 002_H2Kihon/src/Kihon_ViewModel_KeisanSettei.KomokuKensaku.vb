' Holds the search over the calculation-setting item tree and the screens for rounding (端数処理)
' detail settings. The search flattens the tree once into _keisanKomokuKensakuSource and resumes
' from _検索完了Index on each call, so 計算設定項目検索リセット must run before a new search starts over.
' Set計算設定端数処理項目 and 計算設定単独詳細設定画面Show each filter _KeisanSettei_MeisaiCollection into a fresh
' _Current端数処理個別詳細設定Collection and then raise property and collection events. Bound views refresh
' from those events.
Option Strict Off
Imports H2Classes.Model

Partial Public Class Kihon_ViewModel_KeisanSettei
    Implements System.ComponentModel.INotifyPropertyChanged, IDisposable

    ''' <summary>
    ''' Flattens the tree depth-first in pre-order: each node is added before its children, so list
    ''' order matches the top-to-bottom order of the tree. A node the list's Contains check already
    ''' finds is not added twice, but its children are still walked.
    ''' </summary>
    Protected Sub CreatKeisanKomokuKensakuSource(lstkeisanKomokuKensakuSource As List(Of TreeViewModel_KeisanSettei_Komoku), tvm_Komoku As TreeViewModel_KeisanSettei_Komoku)

        If lstkeisanKomokuKensakuSource Is Nothing Then lstkeisanKomokuKensakuSource = New List(Of TreeViewModel_KeisanSettei_Komoku)

        If (lstkeisanKomokuKensakuSource.Contains(tvm_Komoku) = False) Then
            lstkeisanKomokuKensakuSource.Add(tvm_Komoku)
        End If

        If tvm_Komoku.HasChildren Then
            For Each vm In tvm_Komoku.Children
                CreatKeisanKomokuKensakuSource(lstkeisanKomokuKensakuSource, vm)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Setting both indices to -1 makes the next search start at index 0 of the flattened list,
    ''' because each search begins at _検索完了Index + 1. The rounding-search indices are reset the same
    ''' way.
    ''' </summary>
    Public Sub 計算設定項目検索リセット()
        _検索Index = -1
        _検索完了Index = -1
        OnPropertyChanged(NameOf(計算設定項目検索タイトル))
        _検索Index_端数処理 = -1
        _検索完了Index_端数処理 = -1
    End Sub

    ''' <summary>
    ''' Finds the next item whose name or keyword matches, continuing after the last finished hit.
    ''' Repeated calls therefore step through the matches and return Nothing once the list is used
    ''' up, until a reset.
    ''' </summary>
    Private Function Get計算設定項目分類検索結果(KensakuKey As String, Kensakusource As IEnumerable(Of TreeViewModel_KeisanSettei_Komoku)) As TreeViewModel_KeisanSettei_Komoku
        If String.IsNullOrWhiteSpace(KensakuKey) Then Return Nothing
        If Kensakusource Is Nothing OrElse Kensakusource.Count = 0 Then Return Nothing

        ' The flattened list is built only once, from whatever source is passed first. Later calls
        ' reuse the cached list even if they pass a different source.
        If _keisanKomokuKensakuSource Is Nothing Then
            _keisanKomokuKensakuSource = New List(Of TreeViewModel_KeisanSettei_Komoku)
            For Each vm In Kensakusource
                CreatKeisanKomokuKensakuSource(_keisanKomokuKensakuSource, vm)
            Next
        End If

        ' Wrapping the key in * turns the Like test into a "contains" match. For example, the key
        ' 単価 becomes *単価*, which matches 基礎単価端数処理.
        KensakuKey = "*" & KensakuKey & "*"
        ' With 5 items and _検索完了Index = 4, this gives 5 > 4, so nothing is left to scan.
        If _検索完了Index + 1 > _keisanKomokuKensakuSource.Count - 1 Then Return Nothing

        Dim vmResult As TreeViewModel_KeisanSettei_Komoku
        Dim bffound As Boolean = False
        For ix = _検索完了Index + 1 To _keisanKomokuKensakuSource.Count - 1
            vmResult = _keisanKomokuKensakuSource(ix)
            Try
                ' Like throws ArgumentException for a malformed pattern, such as a key with an
                ' unclosed [. The Catch below then ends the search with Nothing.
                If (vmResult.項目名 Like KensakuKey) = True Then
                    bffound = True
                ElseIf Not String.IsNullOrWhiteSpace(vmResult.キーワード) AndAlso (vmResult.キーワード Like KensakuKey) = True Then
                    bffound = True
                Else
                    bffound = False
                End If
            Catch ex As ArgumentException
                Return Nothing
            End Try

            If bffound Then
                _検索Index = ix
                ' A hit on tab 0 is returned only if the rounding-setting search also finds
                ' something. Hits on other tabs are marked finished and returned straight away.
                If vmResult.タブIndex = 0 Then
                    ' The rounding search gets the field _検索キー, not the local key that was wrapped
                    ' in *. If it finds nothing, this hit counts as finished and the scan goes on.
                    Dim Vm端数処理 = Get端数処理設定項目検索結果(_検索キー, _TreeViewModel計算設定端数処理)
                    If Vm端数処理 Is Nothing Then
                        _検索完了Index = ix
                        Continue For
                    Else
                        ' _検索完了Index is not advanced here, so the next call examines this same
                        ' item again. This lets the rounding search move on while the tree hit
                        ' stays selected.
                        RaiseEvent 端数処理設定検索表示(Vm端数処理, Nothing)
                        Return vmResult
                    End If
                Else
                    _検索完了Index = ix
                    Return vmResult
                End If
            End If
        Next
        ' Marking the whole list as done makes every later call return Nothing at the bounds check
        ' until 計算設定項目検索リセット is called.
        _検索完了Index = _keisanKomokuKensakuSource.Count - 1
        Return Nothing
    End Function


#Region "端数処理処理詳細設定"

    Public Property Current計算設定端数処理詳細設定項目名 As String
        Set(value As String)
            _Current計算設定端数処理詳細設定項目名 = value
        End Set
        Get
            Return _Current計算設定端数処理詳細設定項目名
        End Get
    End Property

    Public ReadOnly Property Current端数処理詳細設定内訳_区分階層レベル As String
        Get
            Return _端数処理詳細設定内訳_区分階層レベル
        End Get
    End Property

    Public Property Current端数処理階層TreeViewModel As TreeViewModel_計算設定_端数処理
        Set(value As TreeViewModel_計算設定_端数処理)
            _Current端数処理階層TreeViewModel = value
        End Set
        Get
            Return _Current端数処理階層TreeViewModel
        End Get
    End Property


    ''' <summary>
    ''' Does nothing when given Nothing. The 設定対象項目 of the node decides which rows of
    ''' _KeisanSettei_MeisaiCollection become the current detail collection, and which notifications
    ''' and events are raised.
    ''' </summary>
    Public Sub Set計算設定端数処理項目(tv計算設定 As TreeViewModel_計算設定_端数処理)
        If tv計算設定 IsNot Nothing Then
            _計算設定単独設定項目名 = tv計算設定.設定対象項目
            Me.Current端数処理階層TreeViewModel = tv計算設定
            ' その他 only records the item name and node. 内訳レベル設定 only refreshes the level list, and
            ' the detail collection is left as it was.
            Select Case tv計算設定.設定対象項目
                Case "その他"
                Case "内訳レベル設定"
                    OnPropertyChanged(NameOf(内訳階層レベルCollection))
                ' Both spellings of the week-off correction map to the single 設定区分 週休２日の補正端数処理.
                ' Only その他端数処理 reaches the inner Case Else.
                Case "その他端数処理", "資材単価端数処理", "週休２日の補正端数処理", "週休２日補正端数処理"
                    Dim strid As String = tv計算設定.設定ID
                    Dim KeisanSettei_Meisai_Collection As IEnumerable(Of Row_KeisanSettei_Meisai)
                    Select Case tv計算設定.設定対象項目
                        Case "資材単価端数処理"
                            KeisanSettei_Meisai_Collection = _KeisanSettei_MeisaiCollection.Where(Function(a) (a.設定区分 = "資材単価端数処理"))
                        Case "週休２日の補正端数処理", "週休２日補正端数処理"
                            KeisanSettei_Meisai_Collection = _KeisanSettei_MeisaiCollection.Where(Function(a) (a.設定区分 = "週休２日の補正端数処理"))
                        Case Else
                            ' The 基礎単価、損料単価 明細_単価_端数処理 row is left out of the その他 list.
                            KeisanSettei_Meisai_Collection = _KeisanSettei_MeisaiCollection.Where(Function(a) (a.設定区分 = "端数処理その他")).Where(Function(a) a.名称_ID <> "基礎単価、損料単価 明細_単価_端数処理")
                    End Select

                    ' The old collection is emptied and unhooked before it is replaced, so edits
                    ' to the discarded rows no longer reach the change handler.
                    If _Current端数処理個別詳細設定Collection IsNot Nothing Then
                        _Current端数処理個別詳細設定Collection.Clear()
                        RemoveHandler _Current端数処理個別詳細設定Collection.ItemPropertyChanged, AddressOf _Current端数処理個別詳細設定Collection_ItemPropertyChanged
                    End If

                    _Current端数処理個別詳細設定Collection = New SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of Row_KeisanSettei_Meisai)(KeisanSettei_Meisai_Collection.ToList)
                    ' Removing before adding keeps exactly one subscription on the new collection.
                    ' Removing a handler that is not attached does nothing.
                    RemoveHandler _Current端数処理個別詳細設定Collection.ItemPropertyChanged, AddressOf _Current端数処理個別詳細設定Collection_ItemPropertyChanged
                    AddHandler _Current端数処理個別詳細設定Collection.ItemPropertyChanged, AddressOf _Current端数処理個別詳細設定Collection_ItemPropertyChanged

                    OnPropertyChanged(NameOf(Current端数処理個別詳細設定Collection))

                    ' The aggregation label is cleared because these categories have no sample
                    ' detail row to take it from.
                    _Current端数処理詳細設定明細集計区分 = ""
                    OnPropertyChanged(NameOf(Current端数処理詳細設定明細集計区分))
                    OnPropertyChanged(NameOf(Current端数処理詳細設定表題明細))
                    OnPropertyChanged("Current端数処理詳細設定項目名")
                    RaiseEvent CurrentHasuSyoriMeisaiChanged(tv計算設定, New CurrentHasuSyoriMeisaiChangedEventArgs(tv計算設定))
                    RaiseEvent Current端数処理詳細設定CollectionChanged(Me, New EventArgs)

                    OnPropertyChanged(NameOf(端数処理後数値))
                ' This branch only notifies the base-unit-price rounding collection and raises its
                ' event. The current detail collection stays as it was.
                Case "基礎単価端数処理", "単価端数処理"
                    Dim strid As String = tv計算設定.設定ID
                    Dim KeisanSettei_Meisai_KisoTanka = _KeisanSettei_MeisaiCollection.Where(Function(a) (a.設定区分 = "基礎単価端数処理"))
                    OnPropertyChanged("基礎単価端数処理設定Collection")

                    RaiseEvent 基礎単価端数処理設定CollectionChanged(Me, New EventArgs)
                Case Else
                    Dim strid As String = tv計算設定.設定ID
                    Dim KeisanSettei_Meisai_Collection As IEnumerable(Of Row_KeisanSettei_Meisai)
                    ' For a unit-price ID that is not 明細種類別, the matching rows are the rental
                    ' variant of the ID. For example, B_明細_単価 looks up B_賃料_明細_単価. Replace changes
                    ' every occurrence in the ID.
                    If strid.Contains("明細_単価") Then
                        If tv計算設定.明細区分 = "明細種類別" Then
                            '明細種類別の場合のみ(単価設定値が他と異なる場合あり)
                            KeisanSettei_Meisai_Collection = _KeisanSettei_MeisaiCollection.Where(Function(a) a.明細区分 = tv計算設定.明細区分)
                        Else
                            Dim strReplaceid = strid.Replace("明細_単価", "賃料_明細_単価")
                            KeisanSettei_Meisai_Collection = _KeisanSettei_MeisaiCollection.Where(Function(a) (a.設定ID = strReplaceid))
                        End If
                    Else
                        KeisanSettei_Meisai_Collection = _KeisanSettei_MeisaiCollection.Where(Function(a) (a.設定ID = strid))
                    End If

                    If _Current端数処理個別詳細設定Collection IsNot Nothing Then
                        _Current端数処理個別詳細設定Collection.Clear()
                    End If

                    _Current端数処理個別詳細設定Collection = New SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of Row_KeisanSettei_Meisai)(KeisanSettei_Meisai_Collection.ToList)
                    RemoveHandler _Current端数処理個別詳細設定Collection.ItemPropertyChanged, AddressOf _Current端数処理個別詳細設定Collection_ItemPropertyChanged
                    AddHandler _Current端数処理個別詳細設定Collection.ItemPropertyChanged, AddressOf _Current端数処理個別詳細設定Collection_ItemPropertyChanged

                    OnPropertyChanged(NameOf(Current端数処理個別詳細設定Collection))
                    OnPropertyChanged(NameOf(Current端数処理詳細設定表題明細))
                    OnPropertyChanged("Current端数処理詳細設定項目名")

                    明細種類ColumnVisible = False
                    Dim row明細サンプル As Row_CyokoMeisai
                    ' The detail-type column starts hidden and is shown only for the 明細種類別 and
                    ' 数量率端数処理 parents. The sample row chosen here drives the title and detail
                    ' preview.
                    If tv計算設定.親明細区分 = "B3" Then
                        row明細サンプル = 明細サンプル.Where(Function(a) a.明細区分 = "B" AndAlso a.標準コード = "B3K").FirstOrDefault

                    ElseIf tv計算設定.親明細区分 = "明細種類別" Then
                        明細種類ColumnVisible = True
                        row明細サンプル = 明細サンプル.Where(Function(a) a.明細種類 = tv計算設定.内訳種類).FirstOrDefault

                    ElseIf tv計算設定.親明細区分 = "数量率端数処理" Then   ' 項目が代価表の場合は明細種類別のカラムを表示する
                        明細種類ColumnVisible = True
                        row明細サンプル = 明細サンプル.Where(Function(a) a.明細種類 = "代価表").FirstOrDefault

                    Else
                        row明細サンプル = 明細サンプル.Where(Function(a) (a.明細区分 = tv計算設定.明細区分)).FirstOrDefault
                    End If

                    ' If no sample row is found, _Current明細サンプル and the aggregation label keep
                    ' their earlier values. The events below are still raised.
                    If row明細サンプル IsNot Nothing Then
                        _Current明細サンプル = row明細サンプル
                        OnPropertyChanged(NameOf(Current計算設定_端数処理_表題))
                        OnPropertyChanged(NameOf(Current計算設定_端数処理_明細詳細))
                        If tv計算設定.親明細区分 = "明細種類別" Then
                            _Current端数処理詳細設定明細集計区分 = row明細サンプル.明細種類
                        ElseIf tv計算設定.親明細区分 = "数量率端数処理" Then
                            _Current端数処理詳細設定明細集計区分 = ""
                        ElseIf strid = "複合単価表_表題_単位当たり" Then
                            _Current端数処理詳細設定明細集計区分 = "複合単価表"
                        Else
                            _Current端数処理詳細設定明細集計区分 = row明細サンプル.明細区分名称
                        End If

                        OnPropertyChanged(NameOf(Current端数処理詳細設定明細集計区分))
                    End If
                    RaiseEvent CurrentHasuSyoriMeisaiChanged(tv計算設定, New CurrentHasuSyoriMeisaiChangedEventArgs(tv計算設定))
                    RaiseEvent Current端数処理詳細設定CollectionChanged(Me, New EventArgs)

                    OnPropertyChanged(NameOf(端数処理後数値))
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Opens the single-item rounding settings by building 設定ID as &lt;detail type&gt;_&lt;item
    ''' name&gt; and loading the matching rows. The whole body is skipped when there is no settings
    ''' collection or Row明細種類 is empty. The item name and detail Type are stored in either case.
    ''' </summary>
    Public Sub 計算設定単独詳細設定画面Show(Row明細種類 As String, 項目名 As String)
        Dim strid As String
        _計算設定単独設定項目名 = 項目名
        _Current端数処理詳細設定明細区分 = Current計算設定_端数処理設定_明細Type
        If _KeisanSettei_MeisaiCollection IsNot Nothing AndAlso Not String.IsNullOrEmpty(Row明細種類) Then
            Dim 内訳階層レベル As Integer
            ' The level label starts with 経費 or 直工. The matching hierarchy level is rendered in
            ' full-width digits: with _含右大_N階層 and level 3 it reads "レベル２まで", and without that
            ' suffix it reads "レベル３以降". Level 0 gives 対象内訳無し or 全ての内訳 instead.
            If Row明細種類.Contains("内訳") Then
                If Row明細種類.Contains("共通仮設費") Then
                    _端数処理詳細設定内訳_区分階層レベル = "経費"
                    内訳階層レベル = 共通仮設費階層レベル
                Else
                    _端数処理詳細設定内訳_区分階層レベル = "直工"
                    内訳階層レベル = 直工階層レベル
                End If
                If Row明細種類.Contains("_含右大_N階層") Then
                    If 内訳階層レベル = 0 Then
                        _端数処理詳細設定内訳_区分階層レベル &= "　対象内訳無し"
                    Else
                        _端数処理詳細設定内訳_区分階層レベル &= $"　レベル{StrConv(内訳階層レベル - 1, VbStrConv.Wide, 0)}まで"
                    End If
                Else
                    If 内訳階層レベル = 0 Then
                        _端数処理詳細設定内訳_区分階層レベル &= String.Format("　全ての内訳　", StrConv(内訳階層レベル, VbStrConv.Wide, 0))
                    Else
                        _端数処理詳細設定内訳_区分階層レベル &= $"　レベル{StrConv(内訳階層レベル, VbStrConv.Wide, 0)}以降"
                    End If
                End If

            Else
                _端数処理詳細設定内訳_区分階層レベル = ""
            End If

            ' For quantity rounding, a type starting with 標準単価表 loses 標準, so it shares the 単価表
            ' setting ID.
            If Row明細種類.StartsWith("標準単価表") And 項目名 = 端数処理設定対象.明細_数量.ToString("F") Then Row明細種類 = Row明細種類.Replace("標準", "")
            ' For unit price and title total, any 内訳 type collapses to 内訳, and other types are cut
            ' at the first underscore. For example, 代価表_X with item 明細_単価 gives the ID 代価表_明細_単価.
            Select Case 項目名
                Case 端数処理設定対象.明細_単価.ToString("F")
                    If Row明細種類.Contains("内訳") Then
                        Row明細種類 = "内訳"
                    Else
                        If Row明細種類.Contains("_") Then
                            Row明細種類 = Row明細種類.Split("_")(0)
                        End If
                    End If
                Case 端数処理設定対象.表題_合計.ToString("F")
                    If Row明細種類.Contains("内訳") Then
                        Row明細種類 = "内訳"
                    Else
                        If Row明細種類.Contains("_") Then
                            Row明細種類 = Row明細種類.Split("_")(0)
                        End If
                    End If
            End Select
            strid = Row明細種類 & "_" & 項目名
            Dim KeisanSettei_Meisai_Collection = _KeisanSettei_MeisaiCollection.Where(Function(a) (a.設定ID = strid))
            If _Current端数処理個別詳細設定Collection IsNot Nothing Then
                _Current端数処理個別詳細設定Collection.Clear()
            End If

            _Current端数処理個別詳細設定Collection = New SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of Row_KeisanSettei_Meisai)(KeisanSettei_Meisai_Collection.ToList)
            RemoveHandler _Current端数処理個別詳細設定Collection.ItemPropertyChanged, AddressOf _Current端数処理個別詳細設定Collection_ItemPropertyChanged
            AddHandler _Current端数処理個別詳細設定Collection.ItemPropertyChanged, AddressOf _Current端数処理個別詳細設定Collection_ItemPropertyChanged

            OnPropertyChanged(NameOf(Current端数処理個別詳細設定Collection))
            RaiseEvent Current端数処理詳細設定CollectionChanged(Me, New EventArgs)
            ' A zero preview input is replaced with 1234.56, so the rounded preview value always
            ' has something to show.
            If 端数処理前数値 = 0 Then
                端数処理前数値 = 1234.56D
            End If
            OnPropertyChanged(NameOf(端数処理後数値))
            OnPropertyChanged("Current端数処理詳細設定項目名")
            OnPropertyChanged(NameOf(Current端数処理詳細設定表題明細))
            OnPropertyChanged(NameOf(Current端数処理詳細設定明細区分))
            OnPropertyChanged(NameOf(Current端数処理詳細設定内訳_区分階層レベル))
            OnPropertyChanged(NameOf(Current端数処理詳細設定明細集計区分))

        End If
    End Sub
#End Region

    ''' <summary>
    ''' Built on first access and cached. Later reads return the same tree, so the flattened search
    ''' list built from it stays consistent.
    ''' </summary>
    Public ReadOnly Property 計算設定項目分類TreeViewRoot As TreeViewModel_KeisanSettei_Komoku
        Get
            If _計算設定項目分類TreeViewRoot Is Nothing Then
                _計算設定項目分類TreeViewRoot = GetTreeViewModelKeisanSetteiKoumoku()
            End If
            Return _計算設定項目分類TreeViewRoot
        End Get
    End Property


End Class
