' Manages the breakdown-table level settings for 直工 and 共通仮設費 in the calculation-settings view
' model, and keeps the rounding tree nodes' labels and visibility in step with those levels. Level
' values live as strings in the 設定値 of rows in _KeisanSettei_MeisaiCollection, found by 名称_ID.
' They can change through the 直工階層レベル/共通仮設費階層レベル setters or through the rows themselves. Row edits
' only reach 内訳レベルChanged once 内訳階層レベルCollection has been read, because that getter attaches the
' handler. The part also filters list entries by an M900 parameter, loads rounding choices from
' T400, and builds a tree from T116.
Imports H2Classes.Model
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports SkClasses.Model.Collections
Imports SkClasses.Common
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF.Collections
Imports SkClasses.WPF.Manager

Partial Public Class Kihon_ViewModel_KeisanSettei
    Implements INotifyPropertyChanged, IDisposable

#Region "メンバー"
    ''' <summary>
    ''' Created once, on first read of 明細サンプル; later changes to the replacement dictionary or
    ''' 明細種類リスト do not rebuild it.
    ''' </summary>
    Protected _明細サンプル As CyokoMeisais
    ''' <summary>
    ''' Nothing means no name has been set; the getter then returns placeholder text instead.
    ''' </summary>
    Protected _計算設定名称 As String
    Protected _IsReadOnly As Boolean
    ''' <summary>
    ''' The row selected in the level list; its setter refreshes the dependent _説明 and _名称
    ''' properties.
    ''' </summary>
    Protected _Current内訳階層レベル明細 As Row_KeisanSettei_Meisai
    ''' <summary>
    ''' Rounding tree nodes relabelled whenever a level changes; the "まで" node is hidden at level 0.
    ''' Each update is skipped while the まで field of its group is Nothing.
    ''' </summary>
    Private _tvm_計算設定_端数処理_直工内訳Nまで As TreeViewModel_計算設定_端数処理
    Private _tvm_計算設定_端数処理_直工内訳N以降 As TreeViewModel_計算設定_端数処理
    Private _tvm_計算設定_端数処理_共通仮設費内訳Nまで As TreeViewModel_計算設定_端数処理
    Private _tvm_計算設定_端数処理_共通仮設費内訳N以降 As TreeViewModel_計算設定_端数処理
    ''' <summary>
    ''' Passed to CyokoMeisais when the sample details are first built.
    ''' </summary>
    Private _dic明細種類名称置換 As Dictionary(Of String, String)
#End Region
#Region "メソッド"
    ''' <summary>
    ''' M900のﾘｽﾄ表示パラメータから、区分がリストに表示されるかどうかを判定する
    ''' </summary>
    Private Function リスト表示判定(M900 As String, Kubun As String, リスト区分 As リスト表示区分) As Boolean
        Dim v_SkStringData As New SkStringData
        Dim 区分名 As String
        ' Picks which M900 parameter key to read; any other category is always shown.
        Select Case リスト区分
            Case リスト表示区分.県別仕様区分
                区分名 = v_SkStringData.PrmGet(M900, "ﾘｽﾄ表示県別仕様区分")
            Case リスト表示区分.プログラム区分
                区分名 = v_SkStringData.PrmGet(M900, "ﾘｽﾄ表示ﾌﾟﾛｸﾞﾗﾑ区分")
            Case リスト表示区分.Index
                区分名 = v_SkStringData.PrmGet(M900, "ﾘｽﾄ表示Index")
            Case Else
                Return True
        End Select

        ' A missing or blank parameter means no restriction, so the entry is shown.
        If String.IsNullOrWhiteSpace(区分名) Then Return True
        ' The parameter is a comma list whose first element is the mode, "+" for include or "-"
        ' for exclude, followed by the values.
        Dim m As String() = 区分名.Split(","c)
        If m.Length > 0 Then
            Select Case m(0)
                ' Include mode: e.g. "+,3,5" with Kubun "5" gives True, with Kubun "7" gives
                ' False.
                Case "+"
                    If Not String.IsNullOrWhiteSpace(Kubun) Then
                        If m.Contains(Kubun) Then
                            Return True
                        End If
                    End If
                    ' For the program category, Kubun "18" is treated as a match when the list
                    ' contains "3", e.g. "+,3" with Kubun "18" gives True.
                    If リスト区分 = リスト表示区分.プログラム区分 AndAlso
                        Not String.IsNullOrWhiteSpace(Kubun) AndAlso
                            Kubun = "18" AndAlso m.Contains("3") Then
                        Return True
                    End If

                    Return False
                ' Exclude mode: e.g. "-,3" with Kubun "3" or "18" (program category) gives False,
                ' with Kubun "5" gives True.
                Case "-"
                    If Not String.IsNullOrWhiteSpace(Kubun) Then
                        If m.Contains(Kubun) Then
                            Return False
                        End If
                    End If
                    If リスト区分 = リスト表示区分.プログラム区分 AndAlso
                    Not String.IsNullOrWhiteSpace(Kubun) AndAlso
                        Kubun = "18" AndAlso m.Contains("3") Then
                        Return False
                    End If
                    Return True
                ' An unrecognised mode marker hides the entry.
                Case Else
                    Return False
            End Select
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' T400から端数処理（有効桁）の選択リストを取得する
    ''' </summary>
    Public Function Get_端数処理選択リストFromT400() As List(Of Row_T400)
        Dim L_T400a As New List(Of DataSet_Sonota.T400Row)
        Dim L_T400 As New List(Of Row_T400)
        Dim dm As New DataManager_Sonota(Global_Variable.CS_Sonota)
        ' Fills L_T400a with the T400 rows of the "端数処理（有効桁）" group from the shared
        ' _dataset_Sonota.
        dm.GetList_T400_A000(_dataset_Sonota, L_T400a, "端数処理（有効桁）")

        Dim idx As Integer = 0
        If L_T400a.Count > 0 Then
            ' Each row is wrapped in order; no matching rows give an empty list, not Nothing.
            For Each item As DataSet_Sonota.T400Row In L_T400a
                L_T400.Add(New Row_T400(item))
                idx += 1
            Next
        End If
        Return L_T400
    End Function

    ''' <summary>
    ''' Result goes out through tv_Model; True on success, False after logging any exception thrown
    ''' inside the Try.
    ''' </summary>
    Public Function Get_KeisanSettei_Tree(ByRef tv_Model As IEnumerable(Of TreeView_Model)) As Boolean

        Try
            Dim qTree As IEnumerable(Of TreeView_Model)

            Dim v_dataset_sonota As H2Classes.Model.DataSet_Sonota
            ' The datasets come from Application.Current.Properties; a missing or mistyped entry
            ' throws and ends in the False path.
            v_dataset_sonota = CType(Application.Current.Properties.Item("dataset_sonota"), DataSet_Sonota)

            Dim rows_a = New List(Of Row_T436)
            Dim DM436 = New H2Classes.Model.DataManager_Sonota(Global_Variable.CS_Sonota)
            DM436.Get_T436_L000(v_dataset_sonota, rows_a, 1) '内訳の種類  見出し 1 内訳表示しない

            Dim v_DataSet_Hyoujyun = CType(Application.Current.Properties.Item("dataset_hyoujyun"), DataSet_Hyoujyun)
            Dim DM_H = New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)
            ' Both date bounds are the same fixed date, so T116 holds the rows valid on that
            ' single day.
            DM_H.T116_Fill_L000_L004_AND_UNDER_D000_AND_ORVER_D001(v_DataSet_Hyoujyun, 0, 0, New Date(2013, 4, 1), New Date(2013, 4, 1))
            ' Each T116 row becomes a node with カウントNo as ID, 親No as parent and 行 as line order.
            qTree = From item In v_DataSet_Hyoujyun.T116
                    Select New TreeView_Model(item.L001_カウントNo, item.L002_親No, item.L003_行, 0, 0, item.M010_階層名_機械運転明細50Byte以内, "", item)

            ' Keeps only nodes whose parent is 0 or 2, ordered by line. The query is deferred, so
            ' it runs when the caller enumerates tv_Model, outside this Try.
            tv_Model = (From item In qTree
                        Where (item._ParentID = 0) Or (item._ParentID = 2)
                        Order By item._Line
                       ).Select(Of TreeView_Model)(Function(item)
                                                       Return item
                                                   End Function)

            Return True

        Catch ex As Exception
            ' Logged as a warning with event ID 1 to both the event log and the file log.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' ｶｰｿﾙが移動した時
    ''' </summary>
    Public Function SetKeisanSettei() As Boolean
        Try
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

#End Region
#Region "Property"

#Region "プロパティ"

    ''' <summary>
    ''' Rounding rows; WithEvents lets handlers in other parts of the class subscribe to its events.
    ''' </summary>
    Protected Friend WithEvents _KeisanSettei_HasusyoriCollection As ItemPropertyChangedObservableCollection(Of row_KeisanSettei_HasuSyori)

    ''' <summary>
    ''' Settings rows searched by 名称_ID; each level lookup uses the first match.
    ''' </summary>
    Protected Friend WithEvents _KeisanSettei_MeisaiCollection As ItemPropertyChangedObservableCollection(Of Row_KeisanSettei_Meisai)


    Public Property IsReadOnly As Boolean
        Get
            Return _IsReadOnly
        End Get
        Set(ByVal value As Boolean)

            ' Notifies on every set, even when the value is unchanged.
            _IsReadOnly = value
            Me.OnPropertyChanged("IsReadOnly")
        End Set
    End Property

    Public Property 歩掛年月日 As Date
        Get
            Return _歩掛年月日
        End Get
        Set(value As Date)
            ' No change notification is raised, so bound views do not refresh on this set.
            _歩掛年月日 = value
        End Set
    End Property

    ''' <summary>
    ''' 伝票摘要などのXamlが動作するため，明細に表示するサンプルの値はコード内に用意
    ''' </summary>
    Public ReadOnly Property 明細サンプル As CyokoMeisais
        Get
            If _明細サンプル Is Nothing Then
                _明細サンプル = New CyokoMeisais(_dic明細種類名称置換, Not String.IsNullOrWhiteSpace(Me.明細種類リスト))
            End If
            Return _明細サンプル
        End Get
    End Property

    Public Property 計算設定名称 As String
        Get
            If _計算設定名称 Is Nothing Then
                Return "ここに計算設定名称を表示する。"
            Else
                Return _計算設定名称
            End If
        End Get
        Set(ByVal value As String)
            _計算設定名称 = value
        End Set
    End Property

    ''' <summary>
    ''' Subscribed to the 直工 and 共通仮設費 level rows by 内訳階層レベルCollection; reacts only to 設定値 changes.
    ''' </summary>
    Private Sub 内訳レベルChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs)
        Dim v_Row_KeisanSettei_Meisai = TryCast(sender, Row_KeisanSettei_Meisai)
        If v_Row_KeisanSettei_Meisai IsNot Nothing Then
            If e.PropertyName = "設定値" Then

                Select Case v_Row_KeisanSettei_Meisai.名称_ID
                    Case "直工_内訳表_階層数"
                        If _tvm_計算設定_端数処理_直工内訳Nまで Is Nothing Then Exit Select
                        Dim level As Integer = v_Row_KeisanSettei_Meisai.Get設定値ToInteger
                        If level = 0 Then
                            ' These format strings have no placeholder, so the level argument has
                            ' no effect; at level 0 the labels are fixed text and the まで node is
                            ' hidden.
                            _tvm_計算設定_端数処理_直工内訳Nまで.名称更新(String.Format("対象内訳無し" & " （設定　直１）", level - 1))
                            _tvm_計算設定_端数処理_直工内訳N以降.名称更新(String.Format("全ての内訳　" & " （設定　直２）", level))
                            _tvm_計算設定_端数処理_直工内訳Nまで._Visible = False
                        Else
                            _tvm_計算設定_端数処理_直工内訳Nまで.名称更新(String.Format("レベル{0}まで" & " （設定　直１）", level - 1))
                            _tvm_計算設定_端数処理_直工内訳N以降.名称更新(String.Format("レベル{0}以降" & " （設定　直２）", level))
                            _tvm_計算設定_端数処理_直工内訳Nまで._Visible = True

                        End If

                    Case "共通仮設費_内訳表_階層数"
                        If _tvm_計算設定_端数処理_共通仮設費内訳Nまで Is Nothing Then Exit Select
                        Dim level As Integer = v_Row_KeisanSettei_Meisai.Get設定値ToInteger
                        If level = 0 Then
                            _tvm_計算設定_端数処理_共通仮設費内訳Nまで.名称更新(String.Format("対象内訳無し" & " （設定　間１）", level - 1))
                            _tvm_計算設定_端数処理_共通仮設費内訳N以降.名称更新(String.Format("全ての内訳　" & " （設定　間２）", level))
                            _tvm_計算設定_端数処理_共通仮設費内訳Nまで._Visible = False
                        Else
                            _tvm_計算設定_端数処理_共通仮設費内訳Nまで.名称更新(String.Format("レベル{0}まで" & " （設定　間１）", level - 1))
                            _tvm_計算設定_端数処理_共通仮設費内訳N以降.名称更新(String.Format("レベル{0}以降" & " （設定　間２）", level))
                            _tvm_計算設定_端数処理_共通仮設費内訳Nまで._Visible = True
                        End If

                End Select

                ' Raised after any 設定値 change on a subscribed row, whichever case ran.
                OnPropertyChanged("内訳レベル表示")
                RaiseEvent 内訳レベル明細サンプルCollectionChanged(Me, New EventArgs)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a new collection on every read. It holds at most the one level row whose 名称_ID equals
    ''' Current端数処理階層TreeViewModel.設定ID, and is empty when no node is current.
    ''' </summary>
    Public ReadOnly Property 内訳階層レベルCollection As ObservableCollection(Of Row_KeisanSettei_Meisai)
        Get
            If _KeisanSettei_MeisaiCollection Is Nothing Then Return Nothing
            Dim qcol = New ObservableCollection(Of Row_KeisanSettei_Meisai)
            Dim rowC = (From item In _KeisanSettei_MeisaiCollection
                        Where item.名称_ID = "直工_内訳表_階層数").FirstOrDefault
            Dim rowH = (From item In _KeisanSettei_MeisaiCollection
                        Where item.名称_ID = "共通仮設費_内訳表_階層数").FirstOrDefault
            If rowC IsNot Nothing Then
                ' Removing before adding keeps exactly one subscription per row, however often
                ' this getter is read.
                RemoveHandler rowC.PropertyChanged, AddressOf 内訳レベルChanged
                AddHandler rowC.PropertyChanged, AddressOf 内訳レベルChanged
                If Current端数処理階層TreeViewModel IsNot Nothing Then
                    If Current端数処理階層TreeViewModel.設定ID = "直工_内訳表_階層数" Then
                        qcol.Add(rowC)
                    End If
                End If

            End If
            If rowH IsNot Nothing Then
                RemoveHandler rowH.PropertyChanged, AddressOf 内訳レベルChanged
                AddHandler rowH.PropertyChanged, AddressOf 内訳レベルChanged
                If Current端数処理階層TreeViewModel IsNot Nothing Then
                    If Current端数処理階層TreeViewModel.設定ID = "共通仮設費_内訳表_階層数" Then
                        qcol.Add(rowH)
                    End If
                End If
            End If

            Return qcol
        End Get
    End Property

    Public Property 直工階層レベル As Integer
        Get
            ' Returns 0 when the collection or row is missing or 設定値 is not an integer, e.g. "abc"
            ' gives 0.
            If _KeisanSettei_MeisaiCollection Is Nothing Then Return 0
            Dim row = (From item In _KeisanSettei_MeisaiCollection
                       Where item.名称_ID = "直工_内訳表_階層数").FirstOrDefault
            If row Is Nothing Then Return 0

            Dim lvl As Integer
            If Integer.TryParse(row.設定値, lvl) Then
                Return lvl
            Else
                Return 0
            End If

        End Get
        Set(value As Integer)
            If _KeisanSettei_MeisaiCollection Is Nothing Then Exit Property
            Dim row = (From item In _KeisanSettei_MeisaiCollection
                       Where item.名称_ID = "直工_内訳表_階層数").FirstOrDefault
            If row Is Nothing Then Exit Property
            ' Stores the level as text in the row, then updates the labels directly, as
            ' 内訳レベルChanged does.
            row.設定値 = value.ToString
            OnPropertyChanged("内訳レベル表示")
            If _tvm_計算設定_端数処理_直工内訳Nまで IsNot Nothing Then
                If value = 0 Then
                    _tvm_計算設定_端数処理_直工内訳Nまで.名称更新("対象内訳無し" & " （設定　直１）")
                    _tvm_計算設定_端数処理_直工内訳N以降.名称更新("全ての内訳　" & " （設定　直２）")
                    _tvm_計算設定_端数処理_直工内訳Nまで._Visible = False
                Else
                    _tvm_計算設定_端数処理_直工内訳Nまで.名称更新(String.Format("レベル{0}まで" & " （設定　直１）", value - 1))
                    _tvm_計算設定_端数処理_直工内訳N以降.名称更新(String.Format("レベル{0}以降" & " （設定　直２）", value))
                    _tvm_計算設定_端数処理_直工内訳Nまで._Visible = True
                End If
            End If
            RaiseEvent 内訳レベル明細サンプルCollectionChanged(Me, New EventArgs)
        End Set
    End Property

    ''' <summary>
    ''' Same rules as 直工階層レベル, applied to the 共通仮設費 row and its "間" labels.
    ''' </summary>
    Public Property 共通仮設費階層レベル As Integer
        Get
            If _KeisanSettei_MeisaiCollection Is Nothing Then Return 0
            Dim row = (From item In _KeisanSettei_MeisaiCollection
                       Where item.名称_ID = "共通仮設費_内訳表_階層数").FirstOrDefault
            If row Is Nothing Then Return 0
            Dim lvl As Integer
            If Integer.TryParse(row.設定値, lvl) Then
                Return lvl
            Else
                Return 0
            End If

        End Get
        Set(value As Integer)
            If _KeisanSettei_MeisaiCollection Is Nothing Then Exit Property
            Dim row = (From item In _KeisanSettei_MeisaiCollection
                       Where item.名称_ID = "共通仮設費_内訳表_階層数").FirstOrDefault
            If row Is Nothing Then Exit Property
            row.設定値 = value.ToString
            OnPropertyChanged("内訳レベル表示")
            If _tvm_計算設定_端数処理_共通仮設費内訳Nまで IsNot Nothing Then
                If value = 0 Then
                    _tvm_計算設定_端数処理_共通仮設費内訳Nまで.名称更新("対象内訳無し" & " （設定　間１）")
                    _tvm_計算設定_端数処理_共通仮設費内訳N以降.名称更新("全ての内訳　" & " （設定　間２）")
                    _tvm_計算設定_端数処理_共通仮設費内訳Nまで._Visible = False
                Else
                    _tvm_計算設定_端数処理_共通仮設費内訳Nまで.名称更新(String.Format("レベル{0}まで" & " （設定　間１）", value - 1))
                    _tvm_計算設定_端数処理_共通仮設費内訳N以降.名称更新(String.Format("レベル{0}以降" & " （設定　間２）", value))
                    _tvm_計算設定_端数処理_共通仮設費内訳Nまで._Visible = True
                End If
            End If
            RaiseEvent 内訳レベル明細サンプルCollectionChanged(Me, New EventArgs)
        End Set
    End Property
    Public Property Current内訳階層レベル明細 As Row_KeisanSettei_Meisai
        Get
            Return _Current内訳階層レベル明細
        End Get
        Set(ByVal value As Row_KeisanSettei_Meisai)
            ' Only the derived description and name are notified; this property itself raises no
            ' change.
            _Current内訳階層レベル明細 = value
            OnPropertyChanged("Current内訳階層レベル明細_説明")
            OnPropertyChanged("Current内訳階層レベル明細_名称")
        End Set
    End Property

    Public ReadOnly Property Current内訳階層レベル明細_説明 As String
        Get
            ' May pass Nothing when no row is selected.
            Return Get計算設定説明(_Current内訳階層レベル明細)
        End Get
    End Property
    Public ReadOnly Property Current内訳階層レベル明細_名称 As String
        Get
            ' With no selection, returns an empty name rather than Nothing.
            If _Current内訳階層レベル明細 Is Nothing Then
                Return ""
            Else
                Return _Current内訳階層レベル明細.名称
            End If

        End Get
    End Property

#End Region

#End Region

End Class
