Imports System.Collections.ObjectModel
Imports H2Classes.Model

Namespace H2Classes.ViewModel

    Partial Public Class Kihon_ViewModel_単価詳細設定

        ''' <summary>
        ''' The unit-price patterns (単価パターン): orderer masters that carry a 単価パターンID, as part 002's
        ''' 旧単価パターン読込 makes them from old design documents (name, ranked tables, 歩掛年度, keyword).
        ''' </summary>
        Private Shared Function 単価パターン一覧() As List(Of row_HaccyuusyaMaster)
            Dim vm As New ViewModel_Haccyuusya
            If Not vm.Get_clt発注者マスター() Then Return New List(Of row_HaccyuusyaMaster)
            Return vm._clt発注者マスター.Where(Function(r) Not String.IsNullOrEmpty(r.単価パターンID)).ToList()
        End Function

        ''' <summary>The pattern's ranked tables into both collections, its 歩掛年度 as a labour-estimate date.</summary>
        Private Shared Sub 単価パターン適用(ByVal pattern As row_HaccyuusyaMaster,
                                     ByRef clt単価詳細設定_基礎 As ObservableCollection(Of row_単価詳細設定),
                                     ByRef clt単価詳細設定_損料 As ObservableCollection(Of row_単価詳細設定),
                                     ByRef dat歩掛年月日 As Date)
            Dim tmp As New Kihon_ViewModel_単価詳細設定
            tmp.get_clt単価詳細設定_From発注者マスター(pattern)
            clt単価詳細設定_基礎.Clear()
            For Each r In tmp._clt単価詳細設定_基礎
                clt単価詳細設定_基礎.Add(r)
            Next
            clt単価詳細設定_損料.Clear()
            For Each r In tmp._clt単価詳細設定_損料
                clt単価詳細設定_損料.Add(r)
            Next
            Dim vm歩掛 As New ViewModel_歩掛年月日
            vm歩掛.getItemsSource()
            Dim hit As Row_歩掛年月日 = vm歩掛.lst歩掛年月日全て.Where(Function(a) a.歩掛年度 = pattern.歩掛年度).OrderByDescending(Function(a) a.歩掛年月日).FirstOrDefault()
            If hit IsNot Nothing Then dat歩掛年月日 = hit.歩掛年月日
        End Sub

        ''' <summary>
        ''' Applies the unit-price pattern of the orderer (its keyword) whose reference-rank table is published for
        ''' the unit-price month (yyyyMM) in the price region: both collections take the pattern's ranked tables;
        ''' str単価パターン名称 and dat歩掛年月日 get its name and labour-estimate date. False, collections untouched,
        ''' when no pattern fits. dat単価パターン更新日 is left as it is: the masters carry no update date.
        ''' Written from its callers (002 d 単価詳細設定の更新, 歩掛年月日_Newボタンを出すか否か).
        ''' </summary>
        Public Function 単価パターンによる単価詳細設定の更新(ByVal clt単価詳細設定_基礎 As ObservableCollection(Of row_単価詳細設定),
                                                  ByVal clt単価詳細設定_損料 As ObservableCollection(Of row_単価詳細設定),
                                                  ByVal strKeyWord_発注者 As String, ByVal int単価適用日 As Integer, ByVal str単価区分ID As String,
                                                  ByRef str単価パターン名称 As String, ByRef dat単価パターン更新日 As Date, ByRef dat歩掛年月日 As Date) As Boolean
            If String.IsNullOrEmpty(strKeyWord_発注者) OrElse int単価適用日 <= 0 Then Return False
            Dim names As List(Of Row_TankaName) = Tanka()._lstTankaName
            For Each p In 単価パターン一覧().Where(Function(r) r.KeyWord = strKeyWord_発注者)
                Dim table As String = p.get基準_TankaKijyunTable()
                If names.Any(Function(n) n.TankaKijyunTable = table AndAlso n.TableName_年月 = int単価適用日 AndAlso
                                             (String.IsNullOrEmpty(str単価区分ID) OrElse n.TableName_地区コード = str単価区分ID)) Then
                    単価パターン適用(p, clt単価詳細設定_基礎, clt単価詳細設定_損料, dat歩掛年月日)
                    str単価パターン名称 = p.Name
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' The same rule in the form the labour-estimate year rule calls it (002 Kihon_View.ValidationInfo Validation_Info_歩掛年月日):
        ''' dat歩掛適用開始日 gets the pattern's labour-estimate date. str適用開始年月 is left as it is and
        ''' dic_DocumentTypeID_to_H2年度版 is not consulted: the pattern names its 歩掛年度 itself. (The map is taken as Object so
        ''' that a call with Nothing in the last two places still finds the form above.)
        ''' </summary>
        Public Function 単価パターンによる単価詳細設定の更新(ByVal clt単価詳細設定_基礎 As ObservableCollection(Of row_単価詳細設定),
                                                  ByVal clt単価詳細設定_損料 As ObservableCollection(Of row_単価詳細設定),
                                                  ByVal strKeyWord_発注者 As String, ByVal int単価適用日 As Integer, ByVal str単価区分ID As String,
                                                  ByRef str適用開始年月 As String, ByRef dat歩掛適用開始日 As Date,
                                                  ByVal dic_DocumentTypeID_to_H2年度版 As Object) As Boolean
            Dim str単価パターン名称 As String = ""
            Return 単価パターンによる単価詳細設定の更新(clt単価詳細設定_基礎, clt単価詳細設定_損料, strKeyWord_発注者, int単価適用日, str単価区分ID,
                                           str単価パターン名称, Nothing, dat歩掛適用開始日)
        End Function

        ''' <summary>
        ''' Applies the unit-price pattern of the name (an estimate's T031_A015_単価パターン名称) to both collections and
        ''' gives its labour-estimate date. False, collections untouched, when no pattern has that name.
        ''' dat単価パターン更新日 is left as it is (see above). Written from its caller (002 Kihon_ViewModel 単価パターンによる単価詳細設定の更新と保存).
        ''' </summary>
        Public Function 単価パターン名による単価詳細設定の更新(ByRef clt単価詳細設定_基礎 As ObservableCollection(Of row_単価詳細設定),
                                                   ByRef clt単価詳細設定_損料 As ObservableCollection(Of row_単価詳細設定),
                                                   ByVal str単価パターン名称 As String, ByRef dat単価パターン更新日 As Date, ByRef dat歩掛年月日 As Date) As Boolean
            If String.IsNullOrEmpty(str単価パターン名称) Then Return False
            Dim p As row_HaccyuusyaMaster = 単価パターン一覧().FirstOrDefault(Function(r) r.Name = str単価パターン名称)
            If p Is Nothing Then Return False
            単価パターン適用(p, clt単価詳細設定_基礎, clt単価詳細設定_損料, dat歩掛年月日)
            Return True
        End Function

    End Class

End Namespace
