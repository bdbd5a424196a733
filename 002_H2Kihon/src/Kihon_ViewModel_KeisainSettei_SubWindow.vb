' Backs a sub-window for editing the calculation settings of one detail row, identified by
' design-book No, estimate No and hierarchy ID. The constructor takes the shared DataSet_Sonota
' from application properties. It then loads the matching U040 row, turns it into a settings
' header whose entries hold the 労務費一括割増 and 明細ユーザー集計区分 values, and caches the T430/T400 rows that
' feed the two selection lists. The Selected properties read and write those header entries by
' name, the ItemSource properties hold lists built by the Get…Items functions, and Save明細行計算設定
' persists the header.
Imports System.Collections.ObjectModel
Imports System.Windows

Imports SkClasses
Imports SkClasses.Extensions
Imports SkClasses.Extensions.Collections
Imports SkClasses.WPF.Collections
Imports SkClasses.Common
Imports SkClasses.Functions

Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2.Master
Imports H2.Select
Public Class Kihon_ViewModel_KeisainSettei_SubWindow
    Inherits Kihon_ViewModel_KeisanSettei

    Private _lstT430 As New List(Of DataSet_Sonota.T430Row)
    ''' <summary>
    ''' Wraps the header's entry list; it is assigned only together with
    ''' _Row_KeisanSettei_Header_明細行, so the property getters treat Nothing here as "no header
    ''' loaded".
    ''' </summary>
    Private _Collection_Row_KeisanSettei_Meisai_明細行 As ItemPropertyChangedObservableCollection(Of Row_KeisanSettei_Meisai)
    ''' <summary>
    ''' 計算設定画面
    ''' </summary>
    ''' <remarks></remarks>
#Region "ViewModel"

    ''' <summary>
    ''' Loads nothing, so both Selected getters return Nothing until a header is set up.
    ''' </summary>
    Public Sub New()

    End Sub
    Public Property 設計書ID As Integer
    Public Property 積算No As Integer
    Public Property 階層ID As Integer

    ''' <summary>
    ''' The three-argument constructor sets 単価表 recalculation on and 設計書 recalculation off.
    ''' </summary>
    Public Property Is設計書再計算 As Boolean
    Public Property Is単価表再計算 As Boolean


    '----------------------------------------------------------------
    '明細行内の計算設定用の初期化
    'SekkeisyoNo：設計書No、SekisanNo:積算No
    '----------------------------------------------------------------
    Public Sub New(ByVal SekkeisyoNo As Integer, ByVal SekisanNo As Integer, ByVal MeisaiID As Integer)
        設計書ID = SekkeisyoNo
        積算No = SekisanNo
        階層ID = MeisaiID
        Me.Is単価表再計算 = True
        Me.Is設計書再計算 = False
        ' When the application holds no "dataset_sonota" entry, the TryCast yields Nothing and
        ' neither the header nor the cached T430/T400 lists are loaded.
        Me._dataset_Sonota = TryCast(Application.Current.Properties("dataset_sonota"), DataSet_Sonota)

        If Me._dataset_Sonota Is Nothing = False Then
            Me.Get明細行計算設定_Sagyo(SekkeisyoNo, SekisanNo, MeisaiID)
            ' Runs whether or not a header was found, so the list sources are cached even when the
            ' U040 lookup returns False.
            Me.T430ToSetteiItem()
        End If

    End Sub
    Dim _Hacyusya As String
    ''' <summary>
    ''' Runs the three-argument constructor first, so _Hacyusya is assigned only after loading has
    ''' finished.
    ''' </summary>
    Public Sub New(ByVal SekkeisyoNo As Integer, ByVal SekisanNo As Integer, ByVal MeisaiID As Integer, ByVal Hacyusya As String)
        Me.New(SekkeisyoNo, SekisanNo, MeisaiID)
        _Hacyusya = Hacyusya
    End Sub


    ''' <summary>
    ''' Returns True only when a U040 row matches all three keys and the built header has at least
    ''' one entry. Only then are the header and its observable wrapper replaced; on False the
    ''' earlier state stays.
    ''' </summary>
    Public Function Get明細行計算設定_Sagyo(ByVal L000_SekkeiNo As Integer, ByVal L001_SekisanNo As Integer, ByVal L002_MeisaiID As Integer) As Boolean
        Dim mn As New DataManager_Sagyo(Global_Variable.CS_Sagyo)
        Dim ds冒頭 As New DataSet_Sagyo()
        ' Fills by design-book No only; the estimate No and hierarchy ID are matched in memory on
        ' the next line, and the first match wins.
        mn.U040_FillBy_L000(ds冒頭, L000_SekkeiNo)
        Dim Rowrr = ds冒頭.U040.Where(Function(a As DataSet_Sagyo.U040Row) a.L001_積算No = L001_SekisanNo AndAlso a.L002_階層ID = L002_MeisaiID).FirstOrDefault
        If Rowrr Is Nothing Then
            Return False
        End If

        Dim Row_Header = Me.GetRow_KeisanSettei_Header_明細行(Rowrr)

        ' GetRow_KeisanSettei_Header_明細行 returns Nothing when it catches an exception, which this
        ' check turns into False.
        If Row_Header Is Nothing = False AndAlso Row_Header.Row_KeisanSettei_Meisai1 Is Nothing = False AndAlso
                                                 Row_Header.Row_KeisanSettei_Meisai1.Count <> 0 Then
            _Row_KeisanSettei_Header_明細行 = Row_Header
            Me._Collection_Row_KeisanSettei_Meisai_明細行 = New SkClasses.WPF.Collections.ItemPropertyChangedObservableCollection(Of Row_KeisanSettei_Meisai)(Row_Header.Row_KeisanSettei_Meisai1)
            Return True
        Else
            Return False
        End If
    End Function

    Dim _Row_KeisanSettei_Header_明細行 As Row_KeisanSettei_Header
    Public ReadOnly Property Header明細 As Row_KeisanSettei_Header
        Get
            Return _Row_KeisanSettei_Header_明細行
        End Get
    End Property

    Property DataPropertyString As String

    ''' <summary>
    ''' On success, whatever errMsg holds after the save call is exposed through DataPropertyString;
    ''' on failure nothing is stored and False is returned.
    ''' </summary>
    Public Function Save明細行計算設定() As Boolean
        Dim mn As New KeisanSettei_LoadAndSave
        Dim errMsg As String = ""
        If mn.Keisansetei_Hozon_Main(errMsg, _Row_KeisanSettei_Header_明細行) Then
            Me.DataPropertyString = errMsg
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Builds the header from a U040 row and ensures it has entries for 労務費一括割増 and 明細ユーザー集計区分,
    ''' seeding each from the row's column (empty string when the column is null). Any exception
    ''' yields Nothing.
    ''' </summary>
    Private Function GetRow_KeisanSettei_Header_明細行(ByVal RowU040 As DataSet_Sagyo.U040Row) As Row_KeisanSettei_Header
        Dim Row_Header As New Row_KeisanSettei_Header()
        Dim errmsg As String = ""
        Dim Meisai_lst As New List(Of Row_KeisanSettei_Meisai)
        Try

            ' errmsg is still empty here, so this branch is the one taken and the header keys are
            ' copied straight from the U040 row.
            If String.IsNullOrWhiteSpace(errmsg) Then
                With Row_Header
                    .設計書No = RowU040.L000_設計書No
                    .積算No = RowU040.L001_積算No
                    .階層ID = RowU040.L002_階層ID

                End With
            Else
                Dim loadsave As New KeisanSettei_LoadAndSave
                If loadsave.Keisansetei_Read_Main(errmsg, Row_Header) = False Then
                    Return Row_Header
                End If
            End If
            If Row_Header.Row_KeisanSettei_Meisai1 Is Nothing Then
                Row_Header.Row_KeisanSettei_Meisai1 = New List(Of Row_KeisanSettei_Meisai)
            End If
            ' Only i = 0 and i = 1 add entries; each adds one only when the name lookup finds
            ' none, so repeated calls never duplicate an entry.
            For i As Integer = 0 To 10
                Dim Row_Meisai As Row_KeisanSettei_Meisai = Nothing
                Select Case i
                    Case 0
                        Row_Meisai = Me.Get計算設定明細("労務費一括割増", Row_Header.Row_KeisanSettei_Meisai1)
                        If Row_Meisai Is Nothing Then
                            Row_Meisai = New Row_KeisanSettei_Meisai()
                            With Row_Meisai
                                .名称_ID = "労務費一括割増"
                                If RowU040.IsM033_労務費一括割増Null Then
                                    .設定値 = ""
                                Else
                                    .設定値 = RowU040.M033_労務費一括割増
                                End If

                            End With
                            Row_Header.Row_KeisanSettei_Meisai1.Add(Row_Meisai)
                        End If
                    Case 1
                        Row_Meisai = Me.Get計算設定明細("明細ユーザー集計区分", Row_Header.Row_KeisanSettei_Meisai1)
                        If Row_Meisai Is Nothing Then
                            Row_Meisai = New Row_KeisanSettei_Meisai()
                            With Row_Meisai
                                .名称_ID = "明細ユーザー集計区分"
                                If RowU040.IsA040_明細ユーザー集計区分Null Then
                                    .設定値 = ""
                                Else
                                    .設定値 = RowU040.A040_明細ユーザー集計区分
                                End If

                            End With
                            Row_Header.Row_KeisanSettei_Meisai1.Add(Row_Meisai)
                        End If
                    Case 2

                    Case 3

                    Case 4

                End Select

            Next

        Catch ex As Exception
            Return Nothing

        End Try

        Return Row_Header
    End Function
    '----------------------------------------------------------------

#Region "計算設定に出力する項目セット労務補正"

    ''' <summary>
    ''' 計算設定項目
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Selected労務一括補正 As String
        Set(ByVal value As String)
            ' Writes into the header's entry list, not the observable wrapper. PropertyChanged is
            ' raised only when the entry exists, so a value with no matching entry is dropped
            ' silently.
            Dim Row_L_Meisai As Row_KeisanSettei_Meisai = Me.Get計算設定明細("労務費一括割増", _Row_KeisanSettei_Header_明細行.Row_KeisanSettei_Meisai1)
            If Row_L_Meisai Is Nothing = False Then
                Row_L_Meisai.設定値 = value
                OnPropertyChanged("Selected労務一括補正")
            End If
        End Set
        Get
            ' The wrapper is checked rather than the header because both are assigned together in
            ' Get明細行計算設定_Sagyo.
            If _Collection_Row_KeisanSettei_Meisai_明細行 Is Nothing Then Return Nothing
            Dim Row_JYOBUN As Row_KeisanSettei_Meisai = Me.Get計算設定明細("労務費一括割増", _Row_KeisanSettei_Header_明細行.Row_KeisanSettei_Meisai1)
            If Row_JYOBUN Is Nothing Then
                Return Nothing
            End If
            Return Row_JYOBUN.設定値
        End Get
    End Property
    Public Property Selected明細ユーザー集計区分 As String
        Set(ByVal value As String)
            ' Same pattern as Selected労務一括補正, keyed on "明細ユーザー集計区分".
            Dim Row_L_Meisai As Row_KeisanSettei_Meisai = Me.Get計算設定明細("明細ユーザー集計区分", _Row_KeisanSettei_Header_明細行.Row_KeisanSettei_Meisai1)
            If Row_L_Meisai Is Nothing = False Then
                Row_L_Meisai.設定値 = value
                OnPropertyChanged("Selected明細ユーザー集計区分")
            End If
        End Set
        Get
            If _Collection_Row_KeisanSettei_Meisai_明細行 Is Nothing Then Return Nothing
            Dim Row_JYOBUN As Row_KeisanSettei_Meisai = Me.Get計算設定明細("明細ユーザー集計区分", _Row_KeisanSettei_Header_明細行.Row_KeisanSettei_Meisai1)
            If Row_JYOBUN Is Nothing Then
                Return Nothing
            End If
            Return Row_JYOBUN.設定値
        End Get
    End Property

    Private _労務費一括割増ItemSource As Dictionary(Of String, String)
    Public Property 労務費一括割増ItemSource As Dictionary(Of String, String)
        Set(value As Dictionary(Of String, String))
            ' Raising the Selected notification after replacing the items makes a bound selector
            ' re-read its selected value against the new list.
            _労務費一括割増ItemSource = value
            OnPropertyChanged("労務費一括割増ItemSource")
            OnPropertyChanged("Selected労務一括補正")
        End Set
        Get
            Return _労務費一括割増ItemSource
        End Get
    End Property
    ''' <summary>
    ''' 明細ユーザー集計区分
    ''' </summary>
    ''' <remarks></remarks>
    Private _明細ユーザー集計区分ItemSource As List(Of String)

    Public Property 明細ユーザー集計区分ItemSource As List(Of String)
        Set(value As List(Of String))
            _明細ユーザー集計区分ItemSource = value
            OnPropertyChanged("明細ユーザー集計区分ItemSource")
            OnPropertyChanged("Selected明細ユーザー集計区分")
        End Set
        Get
            Return _明細ユーザー集計区分ItemSource
        End Get
    End Property
#End Region

#End Region

#Region "計算設定画面　項目追加        "

#Region "水替対象"
    Private _水替明細ItemSource As List(Of String), _水替対象ItemSource As List(Of String)

#End Region

#End Region
    Private Sub T430ToSetteiItem()


        If Me._dataset_Sonota Is Nothing = False Then
            ' Like with a pattern containing no wildcard characters matches the literal text only.
            ' Ordering by L003_行 decides which row wins when Get労務費一括割増Items meets duplicate keys.
            Me._lst_Row_T430_Roumu = Me._dataset_Sonota.T430.Where(Function(a) a.A000_区分 Like "労務費一括割増").OrderBy(Function(a) a.L003_行).ToList

            ' The filter text uses half-width katakana, unlike the full-width name used for the
            ' header entry.
            Me._lst_Row_T400_Syobunhi = Me._dataset_Sonota.T400.Where(Function(a) a.A000_名称_区分 = "明細ﾕｰｻﾞｰ集計区分").OrderBy(Function(a) a.L003_行).ToList

        End If
    End Sub
    Private _lst_Row_T430_Roumu As List(Of DataSet_Sonota.T430Row)
    Private _lst_Row_T400_Syobunhi As List(Of DataSet_Sonota.T400Row)


    ''' <summary>
    ''' Maps each T430 row's A010_関数 to its A011_フォーマット for rows without an M900 setting, or whose
    ''' setting passes the prefecture check. A later row overwrites an earlier one with the same
    ''' key, e.g. rows 1→"a" and 2→"a" with formats "x" and "y" leave "a"→"y". It relies on the list
    ''' cached by T430ToSetteiItem.
    ''' </summary>
    Public Function Get労務費一括割増Items(ByVal str県別仕様区分 As String) As Dictionary(Of String, String)
        Dim keyValues = New Dictionary(Of String, String)
        For Each Row_T430 In _lst_Row_T430_Roumu
            If Row_T430.IsM900_M_予備1Null OrElse リスト表示判定県別仕様区分(Row_T430.M900_M_予備1, str県別仕様区分) Then
                If keyValues.ContainsKey(Row_T430.A010_関数) Then
                    keyValues(Row_T430.A010_関数) = Row_T430.A011_フォーマット
                Else
                    keyValues.Add(Row_T430.A010_関数, Row_T430.A011_フォーマット)
                End If
            End If
        Next
        Return keyValues
    End Function

    ''' <summary>
    ''' Rebuilds the cached T400 list without ordering, replacing the ordered list set by
    ''' T430ToSetteiItem. The result always starts with "設定しない".
    ''' </summary>
    Public Function Get明細ユーザー集計区分Items(ByVal ProgramKubun As Integer) As List(Of String)
        Dim lst_リストデータ = New List(Of String)
        Me._lst_Row_T400_Syobunhi = Me._dataset_Sonota.T400.Where(Function(a) a.A000_名称_区分 = "明細ﾕｰｻﾞｰ集計区分").ToList
        lst_リストデータ.Add("設定しない")
        For Each Row_T400 In _lst_Row_T400_Syobunhi
            ' A ProgramKubun of -1 keeps only rows whose L003_行 is 1 or less.
            If ProgramKubun = -1 AndAlso Row_T400.L003_行 > 1 Then
                Continue For
            End If
            If Row_T400.IsA010_リストデータNull = False AndAlso String.IsNullOrWhiteSpace(Row_T400.A010_リストデータ) = False Then
                If Row_T400.IsM900_M_予備1Null OrElse リスト表示判定(Row_T400.M900_M_予備1, ProgramKubun) Then
                    ' Skips duplicates, so a value found on several rows appears once, in
                    ' first-seen order.
                    If lst_リストデータ.Contains(Row_T400.A010_リストデータ) = False Then
                        lst_リストデータ.Add(Row_T400.A010_リストデータ)
                    End If
                End If
            End If
        Next
        Return lst_リストデータ
    End Function

    ''' <summary>
    ''' Same filtering as Get明細ユーザー集計区分Items, but the category is matched with Like, so Kubun may
    ''' carry wildcard characters such as * or ?. The local list shadows the cached field, which is
    ''' left untouched.
    ''' </summary>
    Public Function GetT400リストItems(ByVal ProgramKubun As Integer, ByVal Kubun As String) As List(Of String)
        Dim lst_リストデータ = New List(Of String)

        Dim _lst_Row_T400_Syobunhi = _dataset_Sonota.T400.Where(Function(a) a.A000_名称_区分 Like Kubun).ToList
        lst_リストデータ.Add("設定しない")
        For Each Row_T400 In _lst_Row_T400_Syobunhi
            If ProgramKubun = -1 AndAlso Row_T400.L003_行 > 1 Then
                Continue For
            End If
            If Row_T400.IsA010_リストデータNull = False AndAlso String.IsNullOrWhiteSpace(Row_T400.A010_リストデータ) = False Then
                If Row_T400.IsM900_M_予備1Null OrElse リスト表示判定(Row_T400.M900_M_予備1, ProgramKubun) Then
                    If lst_リストデータ.Contains(Row_T400.A010_リストデータ) = False Then
                        lst_リストデータ.Add(Row_T400.A010_リストデータ)
                    End If
                End If
            End If
        Next
        Return lst_リストデータ
    End Function

    ''' <summary>
    ''' ｺﾝﾎﾞﾎﾞｯｸｽのアイテムに表示するリストのデータを書いてます
    ''' </summary>
    ''' <returns></returns>
    Private Function リスト表示判定(ByVal M900 As String, ByVal ProgramKubun As Integer) As Boolean
        Dim a As New SkStringMath.SkStringData()
        ' Reads the "ﾘｽﾄ表示ﾌﾟﾛｸﾞﾗﾑ区分" value from the M900 text via PrmGet; a blank result means the
        ' item is always shown.
        Dim str表示項目 = a.PrmGet(M900, "ﾘｽﾄ表示ﾌﾟﾛｸﾞﾗﾑ区分")
        If String.IsNullOrWhiteSpace(str表示項目) Then
            Return True
        End If
        Dim strs = str表示項目.Split(","c)
        If strs.Length > 0 Then
            ' The first comma-separated token picks the mode. "+" lists the program kinds to show,
            ' "-" lists those to hide, and any other token hides the item. For example, "+,1,3"
            ' shows for 3 and hides for 2, while "-,1,3" hides for 3 and shows for 2.
            Select Case strs(0)
                Case "+"
                    If strs.Contains(ProgramKubun.ToString) Then
                        Return True
                    Else
                        Return False
                    End If
                Case "-"
                    If strs.Contains(ProgramKubun.ToString) Then
                        Return False
                    Else
                        Return True
                    End If
                Case Else
                    Return False
            End Select

        Else
            Return False
        End If


    End Function
    ''' <summary>
    ''' 労務一括割増用
    ''' </summary>
    ''' <returns></returns>
    Private Function リスト表示判定県別仕様区分(ByVal M900 As String, ByVal Kubun As String) As Boolean
        Dim a As New SkStringMath.SkStringData()
        ' Same rule as リスト表示判定, but it reads "ﾘｽﾄ表示県別仕様区分" and compares the prefecture code as
        ' text.
        Dim str表示項目 = a.PrmGet(M900, "ﾘｽﾄ表示県別仕様区分")
        If String.IsNullOrWhiteSpace(str表示項目) Then
            Return True
        End If
        Dim strs = str表示項目.Split(","c)
        If strs.Length > 0 Then
            Select Case strs(0)
                Case "+"
                    ' A blank Kubun never matches, so it hides the item under "+" and shows it
                    ' under "-".
                    If String.IsNullOrWhiteSpace(Kubun) = False AndAlso strs.Contains(Kubun) Then
                        Return True
                    Else
                        Return False
                    End If
                Case "-"
                    If String.IsNullOrWhiteSpace(Kubun) = False AndAlso strs.Contains(Kubun) Then
                        Return False
                    Else
                        Return True
                    End If
                Case Else
                    Return False
            End Select

        Else
            Return False
        End If


    End Function

    ''' <summary>
    ''' 計算設定項目を呼び出し以降は、
    ''' 計算設定項目詳細を含む、
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Function GetKeisanSetteiKoumokuList() As System.Collections.Generic.List(Of Row_KeisanSettei_Koumoku)
        ' Returns a flat tree in which each entry points at its parent through 親ID. The root has
        ' ID 1 and parent -1, and child IDs are the parent ID times 100 plus a serial, e.g.
        ' 1401–1408 under 14. タブIndex picks the tab each entry belongs to.
        Dim KoumokuList As New List(Of Row_KeisanSettei_Koumoku)

        Dim Row_Koumoku As New Row_KeisanSettei_Koumoku With {.タブIndex = -1, .項目名 = "計算設定", .ID = 1, .親ID = -1}
        Dim koumoku_list As New ObservableCollection(Of Row_KeisanSettei_Koumoku)
        KoumokuList.Add(Row_Koumoku)
        With KoumokuList
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 0, .項目名 = "端数処理設定", .ID = 10, .親ID = 1})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 0, .項目名 = "明細_数量", .ID = 1010, .親ID = 10})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 0, .項目名 = "明細_単価", .ID = 1011, .親ID = 10})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 0, .項目名 = "明細_金額", .ID = 1012, .親ID = 10})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 0, .項目名 = "単位当り金額", .ID = 1013, .親ID = 10})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 0, .項目名 = "共通", .ID = 1014, .親ID = 10})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 0, .項目名 = "その他", .ID = 1015, .親ID = 10})

            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 2, .項目名 = "率掛け処理", .ID = 11, .親ID = 1})
            ' Carries the 区分 "労務補正" on tab 3; it has no child entries, unlike 基礎単価補正 and 損料単価補正.
            Dim Row_Koumoku_10 As New Row_KeisanSettei_Koumoku With {.タブIndex = 3, .項目名 = "労務費一括割増", .区分 = "労務補正", .ID = 12, .親ID = 1}
            .Add(Row_Koumoku_10)
            Dim Row_Koumoku_13 As New Row_KeisanSettei_Koumoku With {.タブIndex = 4, .項目名 = "基礎単価補正", .区分 = "補正設定②", .ID = 14, .親ID = 1}
            .Add(Row_Koumoku_13)
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 4, .項目名 = "稼動状態補正", .区分 = "補正設定②", .ID = 1401, .親ID = 14})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 4, .項目名 = "賃料地域補正", .区分 = "補正設定②", .ID = 1402, .親ID = 14})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 4, .項目名 = "長期貸与補正", .区分 = "補正設定②", .ID = 1403, .親ID = 14})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 4, .項目名 = "賃料夜間割増率", .区分 = "補正設定②", .ID = 1404, .親ID = 14})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 4, .項目名 = "賃料休日割増率", .区分 = "補正設定②", .ID = 1405, .親ID = 14})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 4, .項目名 = "冬期補正", .区分 = "補正設定②", .ID = 1406, .親ID = 14})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 4, .項目名 = "通勤補正", .区分 = "補正設定②", .ID = 1407, .親ID = 14})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 4, .項目名 = "機械賃貸長期割引", .区分 = "補正設定②", .ID = 1408, .親ID = 14})
            ' Sits on tab 1 although it is added after the tab 4 entries, so list order does not
            ' follow tab order.
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 1, .項目名 = "集計端数処理設定", .区分 = "集計端数処理", .ID = 15, .親ID = 1})
            ' The variable name ends in 15 while the entry's ID is 16; the children below use 親ID
            ' 16.
            Dim Row_Koumoku_15 As New Row_KeisanSettei_Koumoku With {.タブIndex = 4, .項目名 = "損料単価補正", .区分 = "補正設定②", .ID = 16, .親ID = 1}
            .Add(Row_Koumoku_15)
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 4, .項目名 = "風浪海域補正", .区分 = "補正設定②", .ID = 1601, .親ID = 16})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 4, .項目名 = "豪雪地域補正", .区分 = "補正設定②", .ID = 1602, .親ID = 16})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 4, .項目名 = "交替制作業補正", .区分 = "補正設定②", .ID = 1603, .親ID = 16})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 4, .項目名 = "組合せ機械補正", .区分 = "補正設定②", .ID = 1604, .親ID = 16})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 4, .項目名 = "公害補正", .区分 = "補正設定②", .ID = 1605, .親ID = 16})
            .Add(New Row_KeisanSettei_Koumoku With {.タブIndex = 4, .項目名 = "現場条件補正", .区分 = "補正設定②", .ID = 1606, .親ID = 16})


        End With

        Return KoumokuList
    End Function

End Class
