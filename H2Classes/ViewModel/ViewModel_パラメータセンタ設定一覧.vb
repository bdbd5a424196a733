Imports H2Classes.Model

Namespace H2Classes.ViewModel

    ''' <summary>
    ''' The parameter-centre settings (パラメータセンタ設定): one ViewModel_施工パッケージ設定 per settings group.
    ''' A setting text is JSON {設定グループ名: {名称_ID: 設定値}}; it is stored at several levels (システム: the
    ''' environment settings, 発注者: T030_M900, 積算: T031_M900_M_予備8 "パラメータセンタ設定", 明細), and an item
    ''' takes its value from the most specific level its template allows that holds one.
    ''' </summary>
    Public Class ViewModel_パラメータセンタ設定一覧

        ''' <summary>The levels, most specific first (the priority order of an item's value).</summary>
        Private Shared ReadOnly 設定レベル優先順All As String() = {"明細", "積算", "発注者", "システム"}

        Private ReadOnly _dicGroup As New Dictionary(Of String, ViewModel_施工パッケージ設定)
        Private ReadOnly skDic As New SkClasses.Common.Dictionary
        Private _設定レベル As String = ""
        Private _検索位置 As Integer = -1

        Public Sub New()
            For Each g In 設定グループ名一覧_ALL
                _dicGroup(g) = New ViewModel_施工パッケージ設定(g)
            Next
        End Sub

#Region "設定グループ"

        ''' <summary>Every settings group (the group names the setting texts use as keys).</summary>
        Public ReadOnly Property 設定グループ名一覧_ALL As String()
            Get
                Return {"施工パッケージ設定", "積み上げ条件自動設定", "自動計上設定", "設計書明細自動判定設定", "設計書比較設定", "直工機能設定",
                        "検索機能設定", "単価表機能設定", "基礎単価機能設定", "損料単価機能設定", "経費機能設定", "内訳表機能設定", "印刷等出力機能設定",
                        "基本入力設定", "自動読込設定", "テーブルパラメータ", "システム", "明細プロパティ"}
            End Get
        End Property

        ''' <summary>The groups that have item templates.</summary>
        Public ReadOnly Property 設定グループ名一覧 As String()
            Get
                Return 設定グループ名一覧_ALL.Where(Function(g) _dicGroup(g).施工パッケージ設定テンプレートCollection.Count > 0).ToArray()
            End Get
        End Property

        ''' <summary>The groups with an item that may be set at the level ("" or "全て": every group with items).</summary>
        Public Function 設定グループ名一覧_設定レベル別(ByVal str設定レベル As String) As String()
            Return 設定グループ名一覧.Where(Function(g) Exists設定グループ名For設定レベル別(str設定レベル, g)).ToArray()
        End Function

        ''' <summary>Whether the group (any group when str設定グループ名 is "") has an item that may be set at the level.</summary>
        Public Function Exists設定グループ名For設定レベル別(ByVal str設定レベル As String, ByVal str設定グループ名 As String) As Boolean
            Dim groups = If(String.IsNullOrEmpty(str設定グループ名), 設定グループ名一覧_ALL, {str設定グループ名})
            Return groups.Where(Function(g) _dicGroup.ContainsKey(g)).
                          Any(Function(g) _dicGroup(g).施工パッケージ設定テンプレートCollection.Any(Function(t) レベル該当(t, str設定レベル)))
        End Function

        Private Shared Function レベル該当(ByVal t As SetteiTemplate, ByVal str設定レベル As String) As Boolean
            If String.IsNullOrEmpty(str設定レベル) OrElse str設定レベル = "全て" Then Return True
            If String.IsNullOrWhiteSpace(t.設定レベル) Then Return True
            Return t.設定レベル.Split(","c).Select(Function(s) s.Trim).Contains(str設定レベル)
        End Function

        ''' <summary>The group's view model (str設定レベル is not used to choose it).</summary>
        Public Function GetViewModel_施工パッケージ設定(ByVal str設定レベル As String, ByVal str設定グループ名 As String) As ViewModel_施工パッケージ設定
            Return Get各ViewModel施工パッケージ設定(str設定グループ名)
        End Function

        Public Function Get各ViewModel施工パッケージ設定(ByVal str設定グループ名 As String) As ViewModel_施工パッケージ設定
            Dim vm As ViewModel_施工パッケージ設定 = Nothing
            _dicGroup.TryGetValue(str設定グループ名, vm)
            Return vm
        End Function

        ''' <summary>The level the settings were loaded for.</summary>
        Public Function Get設定レベル() As String
            Return _設定レベル
        End Function

        Public ReadOnly Property ViewModel_施工パッケージ設定 As ViewModel_施工パッケージ設定
            Get
                Return _dicGroup("施工パッケージ設定")
            End Get
        End Property
        Public ReadOnly Property ViewModel_積み上げ条件自動設定 As ViewModel_施工パッケージ設定
            Get
                Return _dicGroup("積み上げ条件自動設定")
            End Get
        End Property
        Public ReadOnly Property ViewModel_自動計上設定 As ViewModel_施工パッケージ設定
            Get
                Return _dicGroup("自動計上設定")
            End Get
        End Property
        Public ReadOnly Property ViewModel_設計書明細自動判定設定 As ViewModel_施工パッケージ設定
            Get
                Return _dicGroup("設計書明細自動判定設定")
            End Get
        End Property
        Public ReadOnly Property ViewModel_設計書比較設定 As ViewModel_施工パッケージ設定
            Get
                Return _dicGroup("設計書比較設定")
            End Get
        End Property
        Public ReadOnly Property ViewModel_直工機能設定 As ViewModel_施工パッケージ設定
            Get
                Return _dicGroup("直工機能設定")
            End Get
        End Property
        Public ReadOnly Property ViewModel_基礎単価検索設定 As ViewModel_施工パッケージ設定
            Get
                Return _dicGroup("検索機能設定")
            End Get
        End Property
        Public ReadOnly Property ViewModel_単価表機能設定 As ViewModel_施工パッケージ設定
            Get
                Return _dicGroup("単価表機能設定")
            End Get
        End Property
        Public ReadOnly Property ViewModel_基礎単価機能設定 As ViewModel_施工パッケージ設定
            Get
                Return _dicGroup("基礎単価機能設定")
            End Get
        End Property
        Public ReadOnly Property ViewModel_損料単価機能設定 As ViewModel_施工パッケージ設定
            Get
                Return _dicGroup("損料単価機能設定")
            End Get
        End Property
        Public ReadOnly Property ViewModel_経費機能設定 As ViewModel_施工パッケージ設定
            Get
                Return _dicGroup("経費機能設定")
            End Get
        End Property
        Public ReadOnly Property ViewModel_内訳表機能設定 As ViewModel_施工パッケージ設定
            Get
                Return _dicGroup("内訳表機能設定")
            End Get
        End Property
        Public ReadOnly Property ViewModel_印刷等出力機能設定 As ViewModel_施工パッケージ設定
            Get
                Return _dicGroup("印刷等出力機能設定")
            End Get
        End Property
        Public ReadOnly Property ViewModel_基本入力設定 As ViewModel_施工パッケージ設定
            Get
                Return _dicGroup("基本入力設定")
            End Get
        End Property
        Public ReadOnly Property ViewModel_自動読込設定 As ViewModel_施工パッケージ設定
            Get
                Return _dicGroup("自動読込設定")
            End Get
        End Property
        Public ReadOnly Property ViewModel_テーブルパラメータ As ViewModel_施工パッケージ設定
            Get
                Return _dicGroup("テーブルパラメータ")
            End Get
        End Property
        Public ReadOnly Property ViewModel_システム As ViewModel_施工パッケージ設定
            Get
                Return _dicGroup("システム")
            End Get
        End Property
        Public ReadOnly Property ViewModel_明細プロパティ As ViewModel_施工パッケージ設定
            Get
                Return _dicGroup("明細プロパティ")
            End Get
        End Property

#End Region

#Region "読込・保存"

        ''' <summary>Reads every group's templates and its values from a setting text.</summary>
        Public Sub Loadパラメータセンタ設定(ByVal str設定 As String)
            Loadパラメータセンタ設定_設定レベル別(str設定, "")
        End Sub

        ''' <summary>Reads the templates and values of the groups that have items at the level ("" or "全て": all).</summary>
        Public Sub Loadパラメータセンタ設定_設定レベル別(ByVal str設定 As String, ByVal str設定レベル As String)
            _設定レベル = If(str設定レベル, "")
            Dim ds As New DataSet_Sonota
            Dim dm As New DataManager_Sonota(Global_Variable.CS_Sonota)
            dm.T400_Fill(ds)
            Dim dic As New Dictionary(Of String, Object)
            If Not String.IsNullOrWhiteSpace(str設定) Then dic = skDic.JsonDeserialize(str設定)
            For Each g In 設定グループ名一覧_ALL
                Dim vm = _dicGroup(g)
                vm.Creat施工パッケージ設定テンプレートCollection(ds)
                If Not Exists設定グループ名For設定レベル別(_設定レベル, g) Then
                    vm.施工パッケージ設定テンプレートCollection.Clear()
                End If
                vm.設定レベル = _設定レベル
                Dim sub設定 = If(dic.ContainsKey(g), TryCast(dic(g), Dictionary(Of String, Object)), Nothing)
                vm.Load施工パッケージ設定(If(sub設定 Is Nothing, "", Serialize(sub設定)))
            Next
        End Sub

        ''' <summary>Loads str設定 for the level and gives the value of one item of a group; False when the group has no such item.</summary>
        Public Function Get設定値(ByVal str設定 As String, ByVal str設定グループ名 As String, ByVal str名称_ID As String, ByRef str設定値 As String, ByVal str設定レベル As String) As Boolean
            Loadパラメータセンタ設定_設定レベル別(str設定, str設定レベル)
            Dim vm = Get各ViewModel施工パッケージ設定(str設定グループ名)
            Dim row = If(vm Is Nothing, Nothing, vm.Get設定(str名称_ID))
            If row Is Nothing Then Return False
            str設定値 = row.設定値
            Return True
        End Function

        ''' <summary>Every group's save value (JSON {group: values}).</summary>
        Public Function Get施工パッケージ設定値SaveValue() As String
            Return Serialize(GroupDictionary(Function(vm) vm.Get施工パッケージ設定値SaveValue()))
        End Function

        ''' <summary>Every group's values only (see ViewModel_施工パッケージ設定.Get施工パッケージ設定値Only設定項目SaveValue).</summary>
        Public Function Get施工パッケージ設定値Only設定項目SaveValue(Optional ByVal bln初期値も含める As Boolean = False, Optional ByVal bln空白を除く As Boolean = False) As String
            Return Serialize(GroupDictionary(Function(vm) vm.Get施工パッケージ設定値Only設定項目SaveValue(bln初期値も含める, bln空白を除く)))
        End Function

        Private Function GroupDictionary(ByVal save As Func(Of ViewModel_施工パッケージ設定, String)) As Dictionary(Of String, Object)
            Dim dic As New Dictionary(Of String, Object)
            For Each g In 設定グループ名一覧_ALL
                Dim sub設定 = skDic.JsonDeserialize(save(_dicGroup(g)))
                If sub設定.Count > 0 Then dic(g) = sub設定
            Next
            Return dic
        End Function

        ''' <summary>Values saved at an older data version than their template give way to the template's initial value.</summary>
        Public Sub Updateパラメータセンタ設定値AllByDataVersion()
            For Each vm In _dicGroup.Values
                For Each row In vm.施工パッケージ設定Collection
                    Dim t = vm.Get施工パッケージ設定テンプレート(row.名称_ID)
                    If t Is Nothing Then Continue For
                    Dim v = t.GetDataVersionChecked設定値(row.設定値, row.DataVersion)
                    If v <> row.設定値 Then
                        row.設定値 = v
                        row.DataVersion = t.DataVersion
                    End If
                Next
            Next
        End Sub

#End Region

#Region "設定レベル優先順"

        ''' <summary>The levels ("設定_明細", "設定_積算", "設定_発注者", "設定_システム") an item may take its value from, highest priority first.</summary>
        Public Function Get設定レベル優先順(ByVal str設定グループ名 As String, ByVal str名称_ID As String) As List(Of String)
            Dim vm = Get各ViewModel施工パッケージ設定(str設定グループ名)
            Dim t = If(vm Is Nothing, Nothing, vm.Get施工パッケージ設定テンプレート(str名称_ID))
            Return 設定レベル優先順All.Where(Function(l) t Is Nothing OrElse レベル該当(t, l)).Select(Function(l) "設定_" & l).ToList()
        End Function

        Public Function Get設定レベル優先順ToString(ByVal str設定グループ名 As String, ByVal str名称_ID As String) As String
            Return String.Join(">", Get設定レベル優先順(str設定グループ名, str名称_ID).Select(Function(s) s.Replace("設定_", "")))
        End Function

        ''' <summary>The levels an item of the group may be set at, as shown in the list ("全て" when the template names none).</summary>
        Public Function Get設定表示レベル_設定グループ別(ByVal str設定レベル As String, ByVal str設定グループ名 As String) As String
            If String.IsNullOrWhiteSpace(str設定レベル) Then Return "全て"
            Return str設定レベル
        End Function

        ''' <summary>
        ''' The value of one item (dicPrm "種類" = group, "設定項目名" = 名称_ID) from the setting texts given under
        ''' "設定_明細", "設定_積算", "設定_発注者", "設定_システム": the first level in priority order that holds it,
        ''' else the template's initial value.
        ''' </summary>
        Public Function Getパラメータセンタ設定値優先ForParameterStringBuilder(ByVal dicPrm As Dictionary(Of String, Object)) As String
            Dim g As String = If(dicPrm.ContainsKey("種類"), CStr(dicPrm("種類")), "")
            Dim id As String = If(dicPrm.ContainsKey("設定項目名"), CStr(dicPrm("設定項目名")), "")
            Dim values = 優先設定値(dicPrm, g)
            If values.ContainsKey(id) Then Return values(id)
            Return ""
        End Function

        ''' <summary>
        ''' For every group, the adopted values of its items (see Getパラメータセンタ設定値優先ForParameterStringBuilder),
        ''' put into dicPrm as "Dic_" &amp; group (a dicserialize text). lst is left as given.
        ''' </summary>
        Public Sub Getパラメータセンタ設定値優先_AllForParameterStringBuilder(ByRef dicPrm As Dictionary(Of String, Object), ByRef lst As List(Of H2Classes_Classes.PropertyCenter))
            If 設定グループ名一覧.Length = 0 Then Loadパラメータセンタ設定("")
            For Each g In 設定グループ名一覧
                Dim dic As New Dictionary(Of String, Object)
                For Each kv In 優先設定値(dicPrm, g)
                    dic(kv.Key) = kv.Value
                Next
                Dim str As String = ""
                skDic.dicserialize(0, dic, str)
                dicPrm("Dic_" & g) = str
            Next
        End Sub

        Private Function 優先設定値(ByVal dicPrm As Dictionary(Of String, Object), ByVal str設定グループ名 As String) As Dictionary(Of String, String)
            If 設定グループ名一覧.Length = 0 Then Loadパラメータセンタ設定("")
            Dim ret As New Dictionary(Of String, String)
            Dim vm = Get各ViewModel施工パッケージ設定(str設定グループ名)
            If vm Is Nothing Then Return ret
            Dim levels As New Dictionary(Of String, Dictionary(Of String, Object))
            For Each l In 設定レベル優先順All
                Dim key = "設定_" & l
                Dim s As String = If(dicPrm.ContainsKey(key) AndAlso dicPrm(key) IsNot Nothing, dicPrm(key).ToString(), "")
                Dim dic As Dictionary(Of String, Object) = Nothing
                If Not String.IsNullOrWhiteSpace(s) Then
                    Dim all = skDic.JsonDeserialize(s)
                    If all.ContainsKey(str設定グループ名) Then dic = TryCast(all(str設定グループ名), Dictionary(Of String, Object))
                End If
                levels(key) = dic
            Next
            For Each t In vm.施工パッケージ設定テンプレートCollection
                Dim v As String = t.初期値
                For Each key In Get設定レベル優先順(str設定グループ名, t.名称_ID)
                    Dim dic = levels(key)
                    If dic IsNot Nothing AndAlso dic.ContainsKey(t.名称_ID) AndAlso dic(t.名称_ID) IsNot Nothing Then
                        v = dic(t.名称_ID).ToString()
                        Exit For
                    End If
                Next
                ret(t.名称_ID) = v
            Next
            Return ret
        End Function

#End Region

#Region "検索"

        ''' <summary>
        ''' The next item (after the last one found) whose id, label, value or description contains the keyword;
        ''' with flg設定Only明細 only items that may be set at the 明細種類 level.
        ''' </summary>
        Public Function KeyWordKensaku(ByVal strKeyWord As String, ByVal flg設定Only明細 As Boolean, ByRef str設定グループ名 As String,
                                       ByRef row As Row_Settei_Base, ByRef strMessage As String) As Boolean
            str設定グループ名 = ""
            row = Nothing
            strMessage = ""
            If String.IsNullOrEmpty(strKeyWord) Then
                strMessage = "検索キーワードを入力してください。"
                Return False
            End If
            Dim hits As New List(Of Tuple(Of String, Row_Settei_Base))
            For Each g In 設定グループ名一覧
                Dim vm = _dicGroup(g)
                Dim lst As List(Of Row_Settei_Base) = Nothing
                vm.Kensaku(strKeyWord, False, lst)
                For Each r In lst
                    Dim t = vm.Get施工パッケージ設定テンプレート(r.名称_ID)
                    If flg設定Only明細 AndAlso (t Is Nothing OrElse Not レベル該当(t, ViewModel_施工パッケージ設定.設定レベル_明細種類)) Then Continue For
                    hits.Add(Tuple.Create(g, r))
                Next
            Next
            If hits.Count = 0 Then Return True
            _検索位置 = (_検索位置 + 1) Mod hits.Count
            str設定グループ名 = hits(_検索位置).Item1
            row = hits(_検索位置).Item2
            Return True
        End Function

        Public Sub KensakuClear()
            _検索位置 = -1
        End Sub

#End Region

        ''' <summary>The stored form of a settings dictionary: one-line JSON (dicserialize level 0, line breaks as "[J改行]").</summary>
        Private Function Serialize(ByVal dic As Dictionary(Of String, Object)) As String
            Dim str As String = ""
            skDic.dicserialize(0, dic, str)
            Return str
        End Function

    End Class

End Namespace
