Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports H2Classes.Model

Namespace H2Classes.ViewModel

    ''' <summary>
    ''' One settings group of the parameter centre (パラメータセンタ設定グループ, e.g. 施工パッケージ設定, 直工機能設定):
    ''' the item templates of the group and one row (Row_Settei_Base) per item with its value.
    ''' Templates are T400 list entries of kind (A000_名称_区分) "パラメータセンタ設定テンプレート" whose section
    ''' (A001_セクション) is the group name; A010_リストデータ is the item id (名称_ID), M900 holds the item's
    ''' parameters (名称, 分類１, 設定Type, 初期値, 設定レベル, 表示区分, 表示プログラム区分, ユーザー編集不可,
    ''' DataVersion, 最大文字数, 説明) and M010_備考 its choices (設定値Item).
    ''' A group's values are saved as one-line JSON {名称_ID: 設定値} (dicserialize level 0); the full save value also holds the items' data
    ''' versions under "DataVersion".
    ''' </summary>
    Public Class ViewModel_施工パッケージ設定
        Implements INotifyPropertyChanged

        Public Const 設定テンプレート区分 As String = "パラメータセンタ設定テンプレート"
        Public Const 設定レベル_明細種類 As String = "明細種類"
        Private Const KeyDataVersion As String = "DataVersion"
        Private Const Keyタイヤ損耗費引継 As String = "タイヤ損耗費引継"

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        ''' <summary>Raised after the rows were rebuilt (Load施工パッケージ設定).</summary>
        Public Event 施工パッケージ設定CollectionChanged As EventHandler

        Private ReadOnly skDic As New SkClasses.Common.Dictionary
        ''' <summary>Saved values that no template of the group names; kept so that saving loses nothing.</summary>
        Private ReadOnly _dic他の設定 As New Dictionary(Of String, Object)

        Public Sub New()
            Me.New("施工パッケージ設定")
        End Sub

        Public Sub New(ByVal str設定グループ名 As String)
            設定グループ名 = str設定グループ名
        End Sub

        Public Property 設定グループ名 As String
        ''' <summary>The level the values are edited at (システム, 発注者, 積算, 明細種類, ...).</summary>
        Public Property 設定レベル As String = ""
        Public Property IsReadOnly As Boolean
        Public Property 施工パッケージ設定テンプレートCollection As New ObservableCollection(Of SetteiTemplate)
        Public Property 施工パッケージ設定Collection As New ObservableCollection(Of Row_Settei_Base)
        ''' <summary>Choice lists per 名称_ID that replace the template's choices.</summary>
        Public Property 設定項目ComboItemリスト As New Dictionary(Of String, Object)
        ''' <summary>Ids of the items the user does not see.</summary>
        Public Property 非表示設定項目リスト As New List(Of String)
        ''' <summary>The item editor the window attaches (it exposes ParameterStringBuilderUC).</summary>
        Public Property ItemSettei_ViewModel As Object

        Private _施工パッケージ設定グループ説明 As String = ""
        Public Property 施工パッケージ設定グループ説明 As String
            Get
                Return _施工パッケージ設定グループ説明
            End Get
            Set(value As String)
                _施工パッケージ設定グループ説明 = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("施工パッケージ設定グループ説明"))
            End Set
        End Property

#Region "テンプレート"

        ''' <summary>Reads the group's item templates from the T400 list data.</summary>
        Public Sub Creat施工パッケージ設定テンプレートCollection()
            Dim ds As New DataSet_Sonota
            Dim dm As New DataManager_Sonota(Global_Variable.CS_Sonota)
            dm.T400_Fill(ds)
            Creat施工パッケージ設定テンプレートCollection(ds)
        End Sub

        ''' <summary>Reads the group's item templates from T400 list data already loaded.</summary>
        Public Sub Creat施工パッケージ設定テンプレートCollection(ByVal ds As DataSet_Sonota)
            Dim sk As New SkClasses.Common.SkStringMath.SkStringData
            Dim coll As New ObservableCollection(Of SetteiTemplate)
            For Each r In ds.T400.Where(Function(x) x.RowState <> DataRowState.Deleted AndAlso Not x.IsA000_名称_区分Null AndAlso x.A000_名称_区分 = 設定テンプレート区分 AndAlso
                                            Not x.IsA001_セクションNull AndAlso x.A001_セクション = 設定グループ名 AndAlso Not x.IsA010_リストデータNull).
                                     OrderBy(Function(x) If(x.IsL003_行Null, 0, x.L003_行))
                Dim prm As String = If(r.IsM900_M_予備1Null, "", r.M900_M_予備1)
                Dim t As New SetteiTemplate With {
                    .設定グループ名 = 設定グループ名,
                    .名称_ID = r.A010_リストデータ,
                    .名称 = sk.PrmGet(prm, "名称"),
                    .分類１ = sk.PrmGet(prm, "分類１"),
                    .設定Type = sk.PrmGet(prm, "設定Type"),
                    .初期値 = sk.PrmGet(prm, "初期値"),
                    .設定値Item = If(r.IsM010_備考Null, "", r.M010_備考),
                    .設定レベル = sk.PrmGet(prm, "設定レベル"),
                    .表示プログラム区分 = sk.PrmGet(prm, "表示プログラム区分"),
                    .DataVersion = sk.PrmGet(prm, "DataVersion"),
                    .最大文字数 = CInt(Val(sk.PrmGet(prm, "最大文字数"))),
                    .説明 = sk.PrmGet(prm, "説明")}
                Dim kubun As Row_SetteiBase_表示モード
                If [Enum].TryParse(sk.PrmGet(prm, "表示区分"), kubun) Then t.表示区分 = kubun
                Dim henshu As Row_SetteiBase_編集モード
                If [Enum].TryParse(sk.PrmGet(prm, "ユーザー編集不可"), henshu) Then t.ユーザー編集不可 = henshu
                If String.IsNullOrEmpty(t.名称) Then t.名称 = t.名称_ID
                coll.Add(t)
            Next
            施工パッケージ設定テンプレートCollection = coll
        End Sub

        Public Function Get施工パッケージ設定テンプレート(ByVal str名称_ID As String) As SetteiTemplate
            Return 施工パッケージ設定テンプレートCollection.FirstOrDefault(Function(t) t.名称_ID = str名称_ID)
        End Function

#End Region

#Region "設定値の読込・保存"

        ''' <summary>Builds one row per template; a saved value (the text the save value methods give) replaces the initial value.</summary>
        Public Sub Load施工パッケージ設定(ByVal str設定 As String)
            Dim dic As New Dictionary(Of String, Object)
            If Not String.IsNullOrWhiteSpace(str設定) Then dic = skDic.JsonDeserialize(str設定)
            Dim dicVer As Dictionary(Of String, Object) = Nothing
            If dic.ContainsKey(KeyDataVersion) Then dicVer = TryCast(dic(KeyDataVersion), Dictionary(Of String, Object))

            Dim coll As New ObservableCollection(Of Row_Settei_Base)
            For Each t In 施工パッケージ設定テンプレートCollection
                Dim row As New Row_Settei_Base With {
                    .名称_ID = t.名称_ID, .名称 = t.名称, .分類１ = t.分類１, .説明 = t.説明,
                    .表示区分 = t.表示区分, .表示プログラム区分 = t.表示プログラム区分, .初期値DataVersion = t.DataVersion}
                If dic.ContainsKey(t.名称_ID) AndAlso Not TypeOf dic(t.名称_ID) Is Dictionary(Of String, Object) Then
                    row.設定値 = If(dic(t.名称_ID), "").ToString()
                    row.DataVersion = If(dicVer IsNot Nothing AndAlso dicVer.ContainsKey(t.名称_ID), CStr(dicVer(t.名称_ID)), "")
                Else
                    row.設定値 = t.初期値
                    row.DataVersion = t.DataVersion
                End If
                coll.Add(row)
            Next
            _dic他の設定.Clear()
            For Each kv In dic
                If kv.Key <> KeyDataVersion AndAlso Not coll.Any(Function(r) r.名称_ID = kv.Key) Then _dic他の設定(kv.Key) = kv.Value
            Next
            施工パッケージ設定Collection = coll
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("施工パッケージ設定Collection"))
            RaiseEvent 施工パッケージ設定CollectionChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Every item's value with the items' data versions (JSON).</summary>
        Public Function Get施工パッケージ設定値SaveValue() As String
            Dim dic = 設定値Dictionary(True, False)
            Dim dicVer As New Dictionary(Of String, Object)
            For Each r In 施工パッケージ設定Collection
                If Not String.IsNullOrEmpty(r.DataVersion) Then dicVer(r.名称_ID) = r.DataVersion
            Next
            If dicVer.Count > 0 Then dic(KeyDataVersion) = dicVer
            Return Serialize(dic)
        End Function

        ''' <summary>
        ''' The items' values only (JSON {名称_ID: 設定値}). bln初期値も含める: also items still at their template's
        ''' initial value; bln空白を除く: leave out blank values.
        ''' </summary>
        Public Function Get施工パッケージ設定値Only設定項目SaveValue(Optional ByVal bln初期値も含める As Boolean = False, Optional ByVal bln空白を除く As Boolean = False) As String
            Return Serialize(設定値Dictionary(bln初期値も含める, bln空白を除く))
        End Function

        Private Function 設定値Dictionary(ByVal bln初期値も含める As Boolean, ByVal bln空白を除く As Boolean) As Dictionary(Of String, Object)
            Dim dic As New Dictionary(Of String, Object)(_dic他の設定)
            For Each r In 施工パッケージ設定Collection
                If bln空白を除く AndAlso String.IsNullOrWhiteSpace(r.設定値) Then Continue For
                If Not bln初期値も含める Then
                    Dim t = Get施工パッケージ設定テンプレート(r.名称_ID)
                    If t IsNot Nothing AndAlso t.初期値 = r.設定値 Then Continue For
                End If
                dic(r.名称_ID) = r.設定値
            Next
            Return dic
        End Function

        ''' <summary>The part strKey of a parameter-centre setting (JSON): a group's JSON, or the plain value.</summary>
        Public Function Getパラメータセンタ設定Sub設定(ByVal strPrm As String, ByVal strKey As String) As String
            If String.IsNullOrWhiteSpace(strPrm) Then Return ""
            Dim dic = skDic.JsonDeserialize(strPrm)
            If Not dic.ContainsKey(strKey) OrElse dic(strKey) Is Nothing Then Return ""
            Dim sub設定 = TryCast(dic(strKey), Dictionary(Of String, Object))
            If sub設定 IsNot Nothing Then Return Serialize(sub設定)
            Return dic(strKey).ToString()
        End Function

        ''' <summary>The parameter-centre setting strPrm with its part strKey replaced by strData (a group's JSON or a plain value).</summary>
        Public Function Setパラメータセンタ設定Sub設定(ByVal strPrm As String, ByVal strKey As String, ByVal strData As String) As String
            Dim dic As New Dictionary(Of String, Object)
            If Not String.IsNullOrWhiteSpace(strPrm) Then dic = skDic.JsonDeserialize(strPrm)
            If Not String.IsNullOrWhiteSpace(strData) AndAlso strData.TrimStart().StartsWith("{") Then
                dic(strKey) = skDic.JsonDeserialize(strData)
            Else
                dic(strKey) = strData
            End If
            Return Serialize(dic)
        End Function

#End Region

#Region "項目"

        Public Function Get設定(ByVal str名称_ID As String) As Row_Settei_Base
            Return 施工パッケージ設定Collection.FirstOrDefault(Function(r) r.名称_ID = str名称_ID)
        End Function

        Public Sub Add非表示設定項目キーID(ByVal str名称_ID As String)
            If Not 非表示設定項目リスト.Contains(str名称_ID) Then 非表示設定項目リスト.Add(str名称_ID)
        End Sub

        ''' <summary>Sets the item タイヤ損耗費引継 (carry the tyre wear cost over) to あり / なし.</summary>
        Public Sub Setタイヤ損耗費引継ぎ(ByVal bln引継ぐ As Boolean)
            Dim row = Get設定(Keyタイヤ損耗費引継)
            If row IsNot Nothing Then row.設定値 = If(bln引継ぐ, "あり", "なし")
        End Sub

        ''' <summary>Whether the item タイヤ損耗費引継 is あり.</summary>
        Public ReadOnly Property タイヤ損耗費引継 As Boolean
            Get
                Dim row = Get設定(Keyタイヤ損耗費引継)
                Return row IsNot Nothing AndAlso row.設定値 = "あり"
            End Get
        End Property

        ''' <summary>Shows the description of the item named str名称.</summary>
        Public Sub 施工パッケージ設定グループ説明Update(ByVal str名称 As String)
            Dim row = 施工パッケージ設定Collection.FirstOrDefault(Function(r) r.名称 = str名称)
            施工パッケージ設定グループ説明 = If(row Is Nothing, "", row.説明)
        End Sub

        ''' <summary>
        ''' How many items the settings window shows for a program kind and mode: mode 1 (complete) shows all;
        ''' otherwise the display kind (表示区分) must suit the program kind and the program list
        ''' (表示プログラム区分: ids; with "-", the ids that do not show it) must let it through.
        ''' </summary>
        Public Function Get表示設定CountFor設定レベル(ByVal intProgram_Kubu As Integer, Optional ByVal intProgram_Mode As Integer = 0) As Integer
            If intProgram_Mode = 1 Then Return 施工パッケージ設定テンプレートCollection.Count
            Dim kinds As Row_SetteiBase_表示モード()
            Select Case intProgram_Kubu
                Case 3, 9, 15, 18
                    kinds = {Row_SetteiBase_表示モード.ALL, Row_SetteiBase_表示モード.住支だけ表示, Row_SetteiBase_表示モード.表示しない}
                Case Else
                    kinds = {Row_SetteiBase_表示モード.完全のみ, Row_SetteiBase_表示モード.完全だけ表示, Row_SetteiBase_表示モード.表示しない}
            End Select
            Return 施工パッケージ設定テンプレートCollection.Where(Function(t) kinds.Contains(t.表示区分) AndAlso 表示プログラム(t.表示プログラム区分, intProgram_Kubu)).Count()
        End Function

        Private Shared Function 表示プログラム(ByVal str表示プログラム区分 As String, ByVal intProgram_Kubu As Integer) As Boolean
            If String.IsNullOrWhiteSpace(str表示プログラム区分) Then Return True
            Dim key As String = "," & intProgram_Kubu & ","
            Dim s As String = "," & str表示プログラム区分.Trim() & ","
            If s.Contains("-") Then Return Not s.Contains(key)
            Return s.Contains(key)
        End Function

        ''' <summary>The rows whose id, label, value or description contain the keyword (hidden items only when blnAll).</summary>
        Public Function Kensaku(ByVal strKeyWord As String, ByVal blnAll As Boolean, ByRef lst As List(Of Row_Settei_Base)) As Boolean
            lst = New List(Of Row_Settei_Base)
            If String.IsNullOrEmpty(strKeyWord) Then Return False
            For Each r In 施工パッケージ設定Collection
                If Not blnAll AndAlso (非表示設定項目リスト.Contains(r.名称_ID) OrElse r.表示区分 = Row_SetteiBase_表示モード.表示しない) Then Continue For
                If {r.名称_ID, r.名称, r.設定値, r.説明}.Any(Function(s) s IsNot Nothing AndAlso s.Contains(strKeyWord)) Then lst.Add(r)
            Next
            Return lst.Count > 0
        End Function

#End Region

        ''' <summary>The stored form of a settings dictionary: one-line JSON (dicserialize level 0, line breaks as "[J改行]").</summary>
        Private Function Serialize(ByVal dic As Dictionary(Of String, Object)) As String
            Dim str As String = ""
            skDic.dicserialize(0, dic, str)
            Return str
        End Function

    End Class

End Namespace
