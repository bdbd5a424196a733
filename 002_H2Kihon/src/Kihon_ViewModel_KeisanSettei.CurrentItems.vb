' Holds the current-selection state of the calculation settings view model: the sample detail row,
' the selected settings item with its tab and sub-tab indexes, the rounding detail type and the
' search key. It raises PropertyChanged so that bound views re-read the derived read-only
' properties, which are recomputed from these fields on each get. Setting Current明細サンプル or
' Current計算設定項目 updates Current計算設定_端数処理設定_明細Type and then notifies 表題, 明細詳細 and related names.
' Tab selection works in both directions through the item tree's タブIndex. Two private builders
' fill _TreeViewModel計算設定端数処理 with a flat node list, pass it with a root to
' CreatTreeViewModel計算設定端数処理Kaiso, and then store that root.
Imports System.Collections.ObjectModel
Imports H2Classes.Model
Imports SkClasses.WPF.Collections

Partial Public Class Kihon_ViewModel_KeisanSettei
        Implements System.ComponentModel.INotifyPropertyChanged, IDisposable

#Region "Event"

    ''' <summary>
    ''' Raised at the end of every Current明細サンプル set, after its property notifications, even when
    ''' nothing else changed.
    ''' </summary>
    Public Event Current端数処理明細サンプルCollectionChanged As Current端数処理明細サンプルCollectionChangedEventHandler

#End Region

#Region "Field"

    ''' <summary>
    ''' Backing field read directly by 設定明細区分 and 内訳レベル表示. Assigning it without going through the
    ''' setter skips the clearing and the notifications.
    ''' </summary>
    Protected _Current明細サンプル As Row_CyokoMeisai
    Protected _Current計算設定項目 As TreeViewModel_KeisanSettei_Komoku
    ''' <summary>
    ''' Backing field of Current端数処理明細区分, despite the different name.
    ''' </summary>
    Protected _Current端数処理明細種類 As String
    Private _明細種類ColumnVisible As Boolean
    ''' <summary>
    ''' Holds the sample's 明細区分名称 when set from Current明細サンプル, but the item's 明細区分 code when set
    ''' from Current計算設定項目. Each setter compares against the form it writes.
    ''' </summary>
    Private _Current計算設定_端数処理設定_明細Type As String
    Private _TreeViewModel_KeisanSetteiKomoku As TreeViewModel_KeisanSettei_Komoku
    Protected _CurrentTreeViewModel_KeisanSetteiKomoku As TreeViewModel_KeisanSettei_Komoku
    Protected _検索キー As String
    Protected _内訳レベル明細サンプルCollection As ObservableCollection(Of Row_CyokoMeisai_KaisoLevel)
    Protected _TreeViewModel計算設定端数処理 As List(Of TreeViewModel_計算設定_端数処理)
    Private _TreeViewModel計算設定端数処理Root As TreeViewModel_計算設定_端数処理
    ''' <summary>
    ''' Reset to -1 whenever 計算設定項目検索キー changes, together with the 端数処理 variant below.
    ''' </summary>
    Protected _検索完了Index As Integer ' 検索終了時のIndex
    Protected _検索完了Index_端数処理 As Integer ' 検索終了時のIndex
    ''' <summary>
    ''' Searched by the Current計算設定TabIndex setter. When it is Nothing, changing the tab selects no
    ''' item.
    ''' </summary>
    Protected _計算設定項目分類TreeViewRoot As TreeViewModel_KeisanSettei_Komoku ' 計算設定_項目分類名称 にバインドしているTree_View
    ''' <summary>
    ''' Chooses which amount nodes CreatTreeViewModel計算設定端数処理_明細 builds: "A" gives three,
    ''' "B"/"C"/"J" give two, and any other value gives one.
    ''' </summary>
    Protected _明細プロパティ設定明細区分 As String '明細プロパティをコントロールするための工事区分
    ''' <summary>
    ''' Reset to -1 together with the other search positions when the search key changes.
    ''' </summary>
    Private _KensakuRow As Integer
    ''' <summary>計算設定の検索を実行するとき、項目名がキーとなる辞書</summary>
    ''' <remarks>検索完了の項目かどうかの判定に使っている</remarks>
    Private _dicKensakuCount As Dictionary(Of String, Integer)
    ''' <summary>現在の計算設定_工種マスタの一つの項目について設定のすべてを格納する
    ''' <para>計算設定項目検索キー検索の際に使っている</para>
    ''' </summary>
    Private _lstItemAll As List(Of Row_Settei_Base)

#End Region

#Region "Property"

    Public Property Current明細サンプル As Row_CyokoMeisai
        Set(ByVal value As Row_CyokoMeisai)
            ' Set to True when the rounding views must be cleared and re-notified for a sample
            ' whose type name is unchanged.
            Dim iswork As Boolean = False
            Dim c As Row_CyokoMeisai = _Current明細サンプル
            _Current明細サンプル = value

            ' A Nothing sample, or one with an empty 明細区分, skips all cascading. Only 内訳明細Visibilty
            ' and the changed event still fire.
            If value IsNot Nothing AndAlso String.IsNullOrEmpty(value.明細区分) = False Then
                ' The same type name as the current rounding type refreshes only for "A" samples,
                ' and only when the cost side or the level band changes. Other kinds with an
                ' unchanged name refresh nothing.
                If Me.Current計算設定_端数処理設定_明細Type = value.明細区分名称 Then
                    If value.明細区分 = "A" Then
                        iswork = False
                        ' The first sample, with no previous one, always forces a refresh.
                        If c Is Nothing OrElse value Is Nothing Then
                            iswork = True
                        ElseIf c IsNot Nothing AndAlso c.Is共通仮設費 <> value.Is共通仮設費 Then
                            iswork = True
                        Else
                            Dim intKaisoLevel As Integer = 0
                            If value.Is共通仮設費 Then
                                intKaisoLevel = Me.共通仮設費階層レベル
                            Else
                                intKaisoLevel = Me.直工階層レベル
                            End If
                            ' Refreshes only when the sample crosses the threshold. Example with
                            ' 直工階層レベル = 3: previous level 4 and new level 2 refreshes; previous 2
                            ' and new 3 does not, since both are ≤ 3. This matches the まで/以降 split
                            ' in 内訳レベル表示.
                            If c.階層レベル > intKaisoLevel AndAlso value.階層レベル <= intKaisoLevel Then
                                iswork = True
                            ElseIf c.階層レベル <= intKaisoLevel AndAlso value.階層レベル > intKaisoLevel Then
                                iswork = True
                            End If
                        End If

                        If iswork = True Then
                            ' The per-item detailed settings belong to the previous band, so they
                            ' are emptied before the dependent properties are re-read.
                            If Me._Current端数処理個別詳細設定Collection IsNot Nothing Then
                                Me._Current端数処理個別詳細設定Collection.Clear()
                                OnPropertyChanged("Current端数処理個別詳細設定Collection")
                            End If
                            OnPropertyChanged("Current計算設定_端数処理_表題")
                            OnPropertyChanged("Current計算設定_端数処理_明細詳細")
                            OnPropertyChanged("Current計算設定_端数処理設定_明細Type")
                            OnPropertyChanged("Current計算設定_端数処理_設定明細区分")
                            OnPropertyChanged("内訳レベル表示")
                        End If
                    End If
                Else
                    ' A different type name always clears the detailed settings. The new name is
                    ' stored before the notifications so that the getters see it.
                    If Me._Current端数処理個別詳細設定Collection IsNot Nothing Then
                        Me._Current端数処理個別詳細設定Collection.Clear()
                        OnPropertyChanged("Current端数処理個別詳細設定Collection")
                    End If
                    Me.Current計算設定_端数処理設定_明細Type = value.明細区分名称
                    OnPropertyChanged("Current計算設定_端数処理_表題")
                    OnPropertyChanged("Current計算設定_端数処理_明細詳細")
                    OnPropertyChanged("Current計算設定_端数処理設定_明細Type")
                    OnPropertyChanged("Current計算設定_端数処理_設定明細区分")
                    OnPropertyChanged("内訳レベル表示")
                End If
            End If

            ' Raised on every set, whether or not the branches above ran.
            OnPropertyChanged("内訳明細Visibilty")
            RaiseEvent Current端数処理明細サンプルCollectionChanged(Me, New System.EventArgs())
        End Set
        Get

            Return Me._Current明細サンプル
        End Get
    End Property

    Public Property Current計算設定TabIndex As Integer
        Set(ByVal value As Integer)
            ' Acts only on a real change. Each matching child goes through the Current計算設定項目
            ' setter, which itself records the tab and raises Current計算設定TabIndex. If several
            ' children share the index, the last one stays current.
            If _Current計算設定TabIndex <> value Then
                If Me._計算設定項目分類TreeViewRoot IsNot Nothing Then
                    For Each itm In Me._計算設定項目分類TreeViewRoot.Children
                        If itm Is Nothing Then Continue For
                        If itm.タブIndex = value Then
                            Me.Current計算設定項目 = itm
                            itm.IsSelected = True
                        End If
                    Next
                End If
                _Current計算設定TabIndex = value
            End If
        End Set
        Get
            Return _Current計算設定TabIndex
        End Get
    End Property

    ''' <summary>
    ''' 計算設定項目選択時のサブタブIndex
    ''' </summary>
    Public Property Current計算設定SubTabIndex As Integer
        Set(ByVal value As Integer)
            ' Notifies on every assignment, even when the value is unchanged.
            _Current計算設定SubTabIndex = value
            OnPropertyChanged("Current計算設定SubTabIndex")
        End Set
        Get
            Return _Current計算設定SubTabIndex
        End Get
    End Property

    Public Property Current計算設定項目 As TreeViewModel_KeisanSettei_Komoku
        Set(ByVal value As TreeViewModel_KeisanSettei_Komoku)
            ' The value is dereferenced below, so callers must pass a non-Nothing item.
            _Current計算設定項目 = value
            If Me._Current計算設定TabIndex = value.タブIndex Then
                ' On the same tab, the sub-tab is forced to 6 only for the "施工パッケージ設定" item on tab
                ' 17, and not when sub-tab 1 is open. Example: sub-tab 3 becomes 6, while sub-tab
                ' 1 stays.
                If value.タブIndex = 17 AndAlso _Current計算設定SubTabIndex <> 1 AndAlso value.項目名 = "施工パッケージ設定" Then
                    _Current計算設定SubTabIndex = 6
                    OnPropertyChanged("Current計算設定SubTabIndex")
                End If
            Else
                ' The tab field is written directly rather than through the property, so the
                ' TabIndex setter's tree search is not re-entered.
                _Current計算設定TabIndex = value.タブIndex
                If value.タブIndex = 17 Then
                    ' On tab 17, only "施工パッケージ設定" switches the sub-tab. Other items keep the
                    ' previous sub-tab, but the notification still fires.
                    Select Case value.項目名
                        Case "施工パッケージ設定"
                            _Current計算設定SubTabIndex = 6
                    End Select
                    OnPropertyChanged("Current計算設定SubTabIndex")
                End If
                OnPropertyChanged("Current計算設定TabIndex")
            End If

            ' Only tab-0 items that carry a 明細区分 change the rounding type, and only when it
            ' differs. 設定明細区分 and 内訳レベル表示 are not re-notified here.
            If value.タブIndex = 0 AndAlso Not String.IsNullOrEmpty(value.明細区分) AndAlso Me.Current計算設定_端数処理設定_明細Type <> value.明細区分 Then
                Me.Current計算設定_端数処理設定_明細Type = value.明細区分
                OnPropertyChanged("Current計算設定_端数処理_表題")
                OnPropertyChanged("Current計算設定_端数処理_明細詳細")
                OnPropertyChanged("Current計算設定_端数処理設定_明細Type")
            End If
        End Set
        Get
            Return _Current計算設定項目
        End Get
    End Property

    ''' <summary>
    ''' 計算設定_端数処理
    ''' </summary>
    Public Property Current端数処理明細区分 As String
        Set(ByVal value As String)
            ' Notifies the filtered collection on every set, even for the same value.
            _Current端数処理明細種類 = value
            OnPropertyChanged("Current明細端数処理設定Collection")
        End Set
        Get
            Return _Current端数処理明細種類
        End Get
    End Property

    Public ReadOnly Property Current明細端数処理設定Collection() As ItemPropertyChangedObservableCollection(Of row_KeisanSettei_HasuSyori)
        Get
            ' Each read builds a new collection from _KeisanSettei_HasusyoriCollection, leaving
            ' out rows named "明細集計". It returns Nothing when the source has not been loaded.
            If Me._KeisanSettei_HasusyoriCollection Is Nothing Then
                Return Nothing
            Else
                Dim lst As IEnumerable(Of row_KeisanSettei_HasuSyori) = Me._KeisanSettei_HasusyoriCollection.Where(Function(row) row.名称 <> "明細集計")
                If Current端数処理明細区分 IsNot Nothing Then
                    lst = lst.Where(Function(row) row.名称 <> "明細集計")
                End If
                Return New ItemPropertyChangedObservableCollection(Of row_KeisanSettei_HasuSyori)(lst.ToList)
            End If
        End Get
    End Property

    Public ReadOnly Property Current計算設定_端数処理_設定明細区分() As String
        Get
            ' Returns an empty label when there is no sample or its 明細区分 is empty. Only "A"
            ' samples get a 経費 or 直接工事費 suffix, chosen by Is共通仮設費.
            If Me._Current明細サンプル Is Nothing Then Return ""
            If String.IsNullOrEmpty(Me._Current明細サンプル.明細区分) Then Return ""
            If Me._Current明細サンプル.明細区分 = "A" Then
                If Me._Current明細サンプル.Is共通仮設費 Then
                    Return Me._Current明細サンプル.明細区分名称 & "（経費）"
                Else
                    Return Me._Current明細サンプル.明細区分名称 & "（直接工事費） "
                End If
            Else
                Return Me._Current明細サンプル.明細区分名称
            End If
        End Get
    End Property

    ''' <summary>
    ''' Raises no PropertyChanged, so bound views do not see a later change unless it is notified
    ''' elsewhere.
    ''' </summary>
    Public Property 明細種類ColumnVisible As Boolean
        Get
            Return _明細種類ColumnVisible
        End Get
        Set(value As Boolean)
            _明細種類ColumnVisible = value
        End Set
    End Property

    ''' <summary>
    ''' Raises no notification itself. Both setters that write it raise "Current計算設定_端数処理設定_明細Type"
    ''' afterwards.
    ''' </summary>
    Public Property Current計算設定_端数処理設定_明細Type As String
        Get
            Return _Current計算設定_端数処理設定_明細Type
        End Get
        Set(value As String)
            _Current計算設定_端数処理設定_明細Type = value
        End Set
    End Property


    Public ReadOnly Property Current計算設定_端数処理_表題() As List(Of Row_CyokoMeisai)
        Get
            ' A Nothing rounding type yields Nothing, which 明細詳細 treats as having nothing to show.
            If Me.Current計算設定_端数処理設定_明細Type Is Nothing Then
                Return Nothing
            Else
                ' Creates _明細サンプル lazily as a side effect of the first read with a type set,
                ' although the returned list does not use it.
                If Me._明細サンプル Is Nothing Then
                    Me._明細サンプル = New CyokoMeisais(Me._dic明細種類名称置換, Not String.IsNullOrWhiteSpace(Me.明細種類リスト))
                End If
                '------------------------------------------------------------------
                ' なぜか（工事の個数分）表示されてしまう最終的にはすべてのサンプルで置換するので
                ' 今現在表示されているもの以外は表示を無くす
                Dim dmy As New List(Of Row_CyokoMeisai)
                If Me.Current明細サンプル IsNot Nothing Then
                    dmy.Add(Me.Current明細サンプル)
                End If
                ' A new list on every read, holding zero or one row: the current sample.
                Return dmy
            End If
        End Get
    End Property

    Public ReadOnly Property Current計算設定_端数処理_明細詳細() As ItemPropertyChangedObservableCollection(Of Row_CyokoMeisai)
        Get
            ' Nothing when there is no type or no current sample. Otherwise it is the current
            ' sample's ChildrenMeisai.
            If Me.Current計算設定_端数処理_表題 Is Nothing OrElse Me.Current計算設定_端数処理_表題.Count = 0 Then
                Return Nothing
            End If
            Return Me.Current計算設定_端数処理_表題.FirstOrDefault.ChildrenMeisai
        End Get
    End Property

    Public ReadOnly Property 内訳レベル表示 As String
        Get
            ' Only "A" samples get a band label. Example with 直工階層レベル = 3: level 2 gives "レベル2まで"
            ' and level 4 gives "レベル3以降". With a threshold of 0, level 0 gives "対象内訳無し" and deeper
            ' levels give "全ての内訳".
            If Me._Current明細サンプル Is Nothing Then Return ""
            If Me._Current明細サンプル.明細区分 = "A" Then

                Dim intKaisoLevel As Integer
                If Me._Current明細サンプル.Is共通仮設費 Then
                    intKaisoLevel = Me.共通仮設費階層レベル
                Else
                    intKaisoLevel = Me.直工階層レベル
                End If
                If Me._Current明細サンプル.階層レベル <= intKaisoLevel Then
                    If intKaisoLevel = 0 Then
                        Return String.Format("対象内訳無し", intKaisoLevel - 1)
                    Else
                        Return String.Format("レベル{0}まで", intKaisoLevel - 1)
                    End If
                Else
                    If intKaisoLevel = 0 Then
                        Return String.Format("全ての内訳　", intKaisoLevel)
                    Else
                        Return String.Format("レベル{0}以降", intKaisoLevel)
                    End If
                End If
            Else
                Return ""
            End If
        End Get
    End Property

    Public Property TreeViewModel_KeisanSetteiKomoku As TreeViewModel_KeisanSettei_Komoku
        Set(ByVal value As TreeViewModel_KeisanSettei_Komoku)
            _TreeViewModel_KeisanSetteiKomoku = value
        End Set
        Get
            Return _TreeViewModel_KeisanSetteiKomoku
        End Get
    End Property

    Public Property CurrentTreeViewModel_KeisanSetteiKomoku As TreeViewModel_KeisanSettei_Komoku
        Set(ByVal value As TreeViewModel_KeisanSettei_Komoku)
            ' Changing the current classification node refreshes both the index and the correction
            ' settings collection bound to it.
            _CurrentTreeViewModel_KeisanSetteiKomoku = value
            OnPropertyChanged("Current計算設定項目分類Index")
            OnPropertyChanged("Current計算設定補正_分類別設定Collection")
        End Set
        Get
            Return _CurrentTreeViewModel_KeisanSetteiKomoku
        End Get
    End Property

    Public Property Current計算設定項目分類Index As Integer
        Set(ByVal value As Integer)
            ' Requires TreeViewModel_KeisanSetteiKomoku to be set. Every child with a matching
            ' タブIndex is selected, and the last match becomes the current node.
            For Each itm In Me.TreeViewModel_KeisanSetteiKomoku.Children
                If itm Is Nothing Then Continue For
                If itm.タブIndex = value Then
                    Me.CurrentTreeViewModel_KeisanSetteiKomoku = itm
                    itm.IsSelected = True
                End If
            Next
        End Set
        Get
            ' Reports the tab of Current計算設定項目, not of the node chosen by the setter. It returns 0
            ' when no item is selected.
            If Current計算設定項目 IsNot Nothing Then
                Return Current計算設定項目.タブIndex
            Else
                Return 0
            End If
        End Get
    End Property


    Public ReadOnly Property Current計算設定端数処理Index As Integer
        Get
            ' Maps tab-0 item names to rounding sub-indexes 0–5, e.g. "明細_金額" gives 2. Any other
            ' tab or name leaves the field untouched, so the previously computed index is
            ' returned.
            If Me.Current計算設定項目 IsNot Nothing Then
                If Me.Current計算設定項目.タブIndex = 0 Then
                    Select Case Me.Current計算設定項目.項目名
                        Case "明細_数量"
                            _Current計算設定端数処理Index = 0
                        Case "明細_単価"
                            _Current計算設定端数処理Index = 1
                        Case "明細_金額"
                            _Current計算設定端数処理Index = 2
                        Case "単位当り金額"
                            _Current計算設定端数処理Index = 3
                        Case "共通"
                            _Current計算設定端数処理Index = 4
                        Case "その他"
                            _Current計算設定端数処理Index = 5
                    End Select
                End If
            End If

            Return _Current計算設定端数処理Index
        End Get
    End Property

    Public Property 計算設定項目検索キー As String
        Set
            ' Re-entering the same key keeps the current search position, so repeated searches can
            ' continue from it.
            If _検索キー = Value Then
                Exit Property
            End If

            ' A new key restarts the search: all positions go back to -1 and the cached item list
            ' is dropped and set to Nothing. The count dictionary is emptied but its instance is
            ' kept.
            _検索キー = Value
            _検索Index = -1
            _検索完了Index = -1
            _KensakuRow = -1

            If Me._lstItemAll IsNot Nothing Then
                Me._lstItemAll.Clear()
                Me._lstItemAll = Nothing
            End If
            If Me._dicKensakuCount IsNot Nothing Then
                Me._dicKensakuCount.Clear()
            End If
            OnPropertyChanged("計算設定項目検索タイトル")

            _検索Index_端数処理 = -1
            _検索完了Index_端数処理 = -1
        End Set
        Get
            Return _検索キー
        End Get
    End Property

    Public ReadOnly Property 内訳レベル明細サンプルCollection As ObservableCollection(Of Row_CyokoMeisai_KaisoLevel)
        Get
            ' Built once from the fixed sample list; later reads return the same instance.
            If Me._内訳レベル明細サンプルCollection Is Nothing Then
                Me._内訳レベル明細サンプルCollection = New ObservableCollection(Of Row_CyokoMeisai_KaisoLevel)(Get内訳レベル明細サンプルList())
            End If
            Return _内訳レベル明細サンプルCollection
        End Get
    End Property

    ''' <summary>
    ''' Returns fixed sample rows that illustrate the level hierarchy: a direct-cost branch with
    ''' levels 0–5 and a 共通仮設費 branch with levels 0–5. All rows are "A" except the level-5 掘削積込 row,
    ''' which is "B".
    ''' </summary>
    Private Function Get内訳レベル明細サンプルList() As List(Of Row_CyokoMeisai_KaisoLevel)
        Dim li As New List(Of Row_CyokoMeisai_KaisoLevel)
        With li
            .Add(New Row_CyokoMeisai_KaisoLevel With {.名称 = "直接工事費", .階層レベル = 0, .Is共通仮設費 = False, .明細区分 = "A"})
            .Add(New Row_CyokoMeisai_KaisoLevel With {.名称 = "道路改良", .階層レベル = 1, .Is共通仮設費 = False, .明細区分 = "A"})
            .Add(New Row_CyokoMeisai_KaisoLevel With {.名称 = "道路土工", .階層レベル = 2, .Is共通仮設費 = False, .明細区分 = "A"})
            .Add(New Row_CyokoMeisai_KaisoLevel With {.名称 = "掘削工", .階層レベル = 3, .Is共通仮設費 = False, .明細区分 = "A"})
            .Add(New Row_CyokoMeisai_KaisoLevel With {.名称 = "掘削", .階層レベル = 4, .Is共通仮設費 = False, .明細区分 = "A"})
            .Add(New Row_CyokoMeisai_KaisoLevel With {.名称 = "掘削積込", .階層レベル = 5, .Is共通仮設費 = False, .明細区分 = "B"})
            .Add(New Row_CyokoMeisai_KaisoLevel With {.名称 = "残土処理工", .階層レベル = 3, .Is共通仮設費 = False, .明細区分 = "A"})
            .Add(New Row_CyokoMeisai_KaisoLevel With {.名称 = "土砂等運搬", .階層レベル = 4, .Is共通仮設費 = False, .明細区分 = "A"})
            .Add(New Row_CyokoMeisai_KaisoLevel With {.名称 = "・・・", .階層レベル = 5, .Is共通仮設費 = False, .明細区分 = "A"})
            .Add(New Row_CyokoMeisai_KaisoLevel With {.名称 = "間接費", .階層レベル = 0, .Is共通仮設費 = True, .明細区分 = "A"})
            .Add(New Row_CyokoMeisai_KaisoLevel With {.名称 = "運搬積上", .階層レベル = 1, .Is共通仮設費 = True, .明細区分 = "A"})
            .Add(New Row_CyokoMeisai_KaisoLevel With {.名称 = "運搬費", .階層レベル = 2, .Is共通仮設費 = True, .明細区分 = "A"})
            .Add(New Row_CyokoMeisai_KaisoLevel With {.名称 = "・・・", .階層レベル = 3, .Is共通仮設費 = True, .明細区分 = "A"})
            .Add(New Row_CyokoMeisai_KaisoLevel With {.名称 = "・・・", .階層レベル = 4, .Is共通仮設費 = True, .明細区分 = "A"})
            .Add(New Row_CyokoMeisai_KaisoLevel With {.名称 = "・・・", .階層レベル = 5, .Is共通仮設費 = True, .明細区分 = "A"})

        End With
        Return li
    End Function

    Public ReadOnly Property ViewModel_T030_設計書 As H2Classes.ViewModel.ViewModel_T030_設計書
        Get
            Return Me._vm_T030_設計書
        End Get
    End Property

    Public ReadOnly Property ViewModel_T031_設計書_積算 As H2Classes.ViewModel.ViewModel_T031_設計書_積算
        Get
            Return Me._vm_T031_設計書_積算
        End Get
    End Property

    Public ReadOnly Property 選択された計算設定マスタ As Row_Select_Base
        Get
            Return Me._計算設定マスタ
        End Get
    End Property

    ''' <summary>
    ''' Exposes the flat node list filled by the two builders below. It is Nothing until one of them
    ''' has run.
    ''' </summary>
    Public ReadOnly Property TreeViewModel計算設定端数処理 As List(Of TreeViewModel_計算設定_端数処理)
        Get
            Return Me._TreeViewModel計算設定端数処理
        End Get
    End Property

    ''' <summary>
    ''' TreeViewのRootは不可視のNodeなので
    ''' 第一レベルは、TreeView_計算設定_分類.Children[0]
    ''' </summary>
    Public ReadOnly Property TreeViewModel計算設定端数処理Root As TreeViewModel_計算設定_端数処理
        Get
            Return Me._TreeViewModel計算設定端数処理Root
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the node list in place, reusing the existing instance. Unlike the 明細種類別 builder, it
    ''' does not add the root to the list.
    ''' </summary>
    Private Sub CreatTreeViewModel計算設定端数処理_明細()

        Dim rtn As New TreeViewModel_計算設定_端数処理
        If Me._TreeViewModel計算設定端数処理 Is Nothing Then
            Me._TreeViewModel計算設定端数処理 = New List(Of TreeViewModel_計算設定_端数処理)
        Else
            Me._TreeViewModel計算設定端数処理.Clear()
        End If

        Dim root As New TreeViewModel_計算設定_端数処理("", "0", "-1", 1, -1, False, "端数処理設定", Nothing, "明細プロパティ", False, "", "", "", "", "")

        Try
            With Me._TreeViewModel計算設定端数処理
                Dim aryStr() As String = {"種目", "科目", "中科目", "細目", "別紙明細"}
                Dim aryKingaku() As String = {"明細_単価", "明細_金額", "表題_単位当たり", "表題_合計金額", "表題_金額", "数量率", "単価率"}
                Dim int工事 As Integer = 0
                Dim int金額 As Integer = 0
                Dim intSta As Integer
                Dim intEnd As Integer
                ' Example for "A": int金額 runs from 1 to 3, adding 明細_金額, 表題_単位当たり and 表題_合計金額 with
                ' the strings "801"–"803" and sort values 2–4.
                Select Case Me._明細プロパティ設定明細区分
                    Case "A" '工事の場合
                        intSta = 1
                        intEnd = 3
                    Case "B", "C", "J" '役務/リ-スの場合
                        intSta = 1
                        intEnd = 2
                    Case Else '上記以外の場合
                        intSta = 1
                        intEnd = 1
                End Select
                For int金額 = intSta To intEnd
                    .Add(New TreeViewModel_計算設定_端数処理("", "8" & int工事 & int金額, "0", int金額 + 1, 1, False, aryKingaku(int金額), Nothing, "明細種類別", False, "", "", "", aryKingaku(int金額), aryKingaku(int金額)) With {.内訳種類 = "明細プロパティ"})
                Next
                ' The "901" node goes after the amount nodes at sort value intEnd + 2, e.g. 5 for
                ' "A". Any other 明細区分 gets no such node.
                Select Case Me._明細プロパティ設定明細区分
                    Case "A", "B", "C", "J"
                        .Add(New TreeViewModel_計算設定_端数処理("", "901", "0", intEnd + 2, 1, False, "諸雑費処理設定等", Nothing, "", False, "", "", "", "その他", ""))
                End Select
            End With

            ' The root is stored only after the hierarchy has been built from the list.
            Me.CreatTreeViewModel計算設定端数処理Kaiso(root, Me._TreeViewModel計算設定端数処理)
            Me._TreeViewModel計算設定端数処理Root = root
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 明細種類別の端数処理用TreeViewModelを返す。<br/>
    ''' ・工事-端数処理(積上)<br/>
    ''' ・種目-端数処理(積上)<br/>
    ''' ・科目-端数処理(積上)<br/>
    ''' ・中科目-端数処理(積上)<br/>
    ''' ・細目-端数処理(積上)<br/>
    ''' ・別紙明細-端数処理(積上)<br/>
    ''' ・一式代価表-端数処理(積上)<br/>
    ''' </summary>
    Private Sub CreatTreeViewModel計算設定端数処理_明細種類別()

        ' Clears and refills the same list, with the root as its first entry, followed by one
        ' group per type.
        If Me._TreeViewModel計算設定端数処理 Is Nothing Then
            Me._TreeViewModel計算設定端数処理 = New List(Of TreeViewModel_計算設定_端数処理)
        Else
            Me._TreeViewModel計算設定端数処理.Clear()
        End If

        With Me._TreeViewModel計算設定端数処理
            Dim root As New TreeViewModel_計算設定_端数処理("", "0", "-1", 1, -1, False, "端数処理設定", Nothing, "明細種類別", False, "", "", "", "", "")
            .Add(root)

            Dim aryStr() As String = {"工事", "種目", "科目", "中科目", "細目", "別紙明細", "代価表"}
            Dim aryKingaku() As String = {"明細_単価", "明細_金額", "表題_単位当たり", "表題_金額"}
            Dim cn As String
            ' Seven types, cnt 0–6. Each type node is "8" & cnt, e.g. "84" for 細目, with children
            ' "8" & cnt & k under it.
            For cnt As Integer = 0 To 6
                cn = aryStr(cnt)
                ' cn starts as the base name. It is used as the label only when Get明細種類置換え名称
                ' returns True, while 内訳種類 always keeps the base name.
                If Get明細種類置換え名称(aryStr(cnt), cn) Then
                    .Add(New TreeViewModel_計算設定_端数処理("", "8" & cnt, "0", cnt + 1, 0, False, cn, Nothing, "明細種類別", False, "", "", "", "明細種類別", "") With {.内訳種類 = aryStr(cnt)})
                Else
                    .Add(New TreeViewModel_計算設定_端数処理("", "8" & cnt, "0", cnt + 1, 0, False, aryStr(cnt), Nothing, "明細種類別", False, "", "", "", "明細種類別", "") With {.内訳種類 = aryStr(cnt)})
                End If

                ' k = 1 and 2 take 明細_金額 and 表題_単位当たり from aryKingaku. The last argument joins the
                ' type and the amount name, e.g. "細目_明細_金額".
                For k As Integer = 1 To 2
                    .Add(New TreeViewModel_計算設定_端数処理("", "8" & cnt & k, "8" & cnt, k + 1, 1, False, aryKingaku(k), Nothing, "明細種類別", False, "", "", "", aryKingaku(k), $"{aryStr(cnt)}_{aryKingaku(k)}") With {.内訳種類 = aryStr(cnt)})
                Next
                ' Only 細目 and 別紙明細 get a "x3" 明細_単価 node, e.g. "843", at sort value 4.
                Select Case cnt
                    Case 4, 5
                        .Add(New TreeViewModel_計算設定_端数処理("", "8" & cnt & 3, "8" & cnt, 4, 1, False, "明細_単価", Nothing, "明細種類別", False, "", "", "", "明細_単価", $"{aryStr(cnt)}_明細_単価") With {.内訳種類 = aryStr(cnt)})
                End Select
                ' 細目, 別紙明細 and 代価表 also get a "x5" 基礎単価・損料単価 node at sort value 6. So cnt = 4
                ' yields the strings "84", "841", "842", "843" and "845".
                Select Case cnt
                    Case 4, 5, 6
                        .Add(New TreeViewModel_計算設定_端数処理("", "8" & cnt & 5, "8" & cnt, 6, 1, False, "基礎単価・損料単価", Nothing, "明細種類別", False, "", "", "", "基礎単価・損料単価", $"{aryStr(cnt)}_基礎単価・損料単価") With {.内訳種類 = aryStr(cnt)})
                End Select
            Next
            Me.CreatTreeViewModel計算設定端数処理Kaiso(root, Me._TreeViewModel計算設定端数処理)
            Me._TreeViewModel計算設定端数処理Root = root
        End With
    End Sub

#End Region

End Class
