Imports H2Classes.Model

Namespace H2Classes.ViewModel

    ''' <summary>
    ''' The unit-price kinds (単価種類) and unit-price tables (単価名) every window shares: the lists
    ''' Application.Current.Properties("lst_tankasyurui") / ("lst_tankaname"), or lists handed in.
    ''' </summary>
    Public Class ViewModel_Tanka

        Public _lstTankaName As List(Of Row_TankaName)
        Public _lstTankaSyurui As List(Of Row_TankaSyurui)

        Public Sub New()
            _lstTankaName = If(TryCast(AppProperty("lst_tankaname"), List(Of Row_TankaName)), New List(Of Row_TankaName))
            _lstTankaSyurui = If(TryCast(AppProperty("lst_tankasyurui"), List(Of Row_TankaSyurui)), New List(Of Row_TankaSyurui))
        End Sub

        Public Sub New(ByVal lstTankaName As List(Of Row_TankaName), ByVal lstTankaSyurui As List(Of Row_TankaSyurui))
            _lstTankaName = If(lstTankaName, New List(Of Row_TankaName))
            _lstTankaSyurui = If(lstTankaSyurui, New List(Of Row_TankaSyurui))
        End Sub

        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
        Private Shared Function AppProperty(ByVal key As String) As Object
            If System.Windows.Application.Current Is Nothing Then Return Nothing
            Return System.Windows.Application.Current.Properties(key)
        End Function

        ''' <summary>Of each unit-price table (kind, class, region), only the newest month (TableName_年月).</summary>
        Public Function GetList_TankaName_最新地区のみ() As List(Of Row_TankaName)
            Return _lstTankaName.GroupBy(Function(n) String.Join(vbTab, n.TankaSyuruiNo, n.TableName_単価区分_文字, n.TableName_地区コード)).
                                 Select(Function(g) g.OrderByDescending(Function(n) n.TableName_年月).First()).ToList()
        End Function

        ''' <summary>The unit-price kind of the number; False when the list has none.</summary>
        Public Function GetRow_TankaSyurui_From_TankaSyuruiNo(ByRef row As Row_TankaSyurui, ByVal lstTankaSyurui As List(Of Row_TankaSyurui), ByVal intTankaSyuruiNo As Integer) As Boolean
            row = If(lstTankaSyurui, _lstTankaSyurui).FirstOrDefault(Function(s) s.TankaSyuruiNo = intTankaSyuruiNo)
            Return row IsNot Nothing
        End Function

        ''' <summary>The unit-price kind of the table (its 基準テーブル); False when the table or kind is unknown.</summary>
        Public Function GetRow_TankaSyurui_From_TankaTable(ByRef row As Row_TankaSyurui, ByVal lstTankaSyurui As List(Of Row_TankaSyurui), ByVal strTankaKijyunTable As String) As Boolean
            Dim n As Row_TankaName = _lstTankaName.FirstOrDefault(Function(x) x.TankaKijyunTable = strTankaKijyunTable)
            If n Is Nothing Then
                row = Nothing
                Return False
            End If
            Return GetRow_TankaSyurui_From_TankaSyuruiNo(row, lstTankaSyurui, n.TankaSyuruiNo)
        End Function

        ''' <summary>The first table kind of a kind's table list (separated by "," or ";").</summary>
        Public Function GetFirst_TableSyurui(ByRef strFirst As String, ByVal strTableSyurui As String) As Boolean
            If String.IsNullOrWhiteSpace(strTableSyurui) Then Return False
            strFirst = strTableSyurui.Split(New Char() {","c, ";"c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) s.Trim()).FirstOrDefault()
            Return Not String.IsNullOrEmpty(strFirst)
        End Function

        ''' <summary>The unit-price kinds for a combo box.</summary>
        Public Function get_TankaSyurui_ComboList(ByVal intDisplay As Integer) As List(Of Row_TankaSyurui)
            Return _lstTankaSyurui.ToList()
        End Function

        ''' <summary>The priority table of one ranked price table set by Add_DataSet_Yuusenjyun_Tanka (rank 1 only).</summary>
        Private _dic優先順 As Dictionary(Of String, Integer)
        Private _vmKiso As ViewModel_KisoTanka

        ''' <summary>
        ''' Makes the ranked price table strSpec ("基準テーブル:" or "基準テーブル:単価名", as in T031 M100-M119) the
        ''' priority table of this view model: its basic prices are loaded into a DataSet
        ''' ("dataset_hyoujyun_kisotanka" &amp; number) unless loaded already. intDataSetNo gets the DataSet number,
        ''' intIndex the index of the table in the list of unit-price names. False when the table is not in the list.
        ''' </summary>
        Public Function Add_DataSet_Yuusenjyun_Tanka(ByVal strSpec As String, ByVal int使用中DataSetNo As Integer, ByRef intDataSetNo As Integer, ByRef intIndex As Integer) As Boolean
            If String.IsNullOrEmpty(strSpec) Then Return False
            intIndex = _lstTankaName.FindIndex(Function(n) (n.TankaKijyunTable & ":" & n.TankaName).StartsWith(strSpec))
            If intIndex < 0 Then Return False
            _vmKiso = New ViewModel_KisoTanka With {.lstTankaName = _lstTankaName}
            ' The next free DataSet number; the numbers in use (int使用中DataSetNo among them) are kept.
            Dim count As Integer = 0
            While _vmKiso.FindDataSet.Invoke(_vmKiso.DataSetPropertyPrefix & count.ToString()) IsNot Nothing
                count += 1
            End While
            _dic優先順 = New Dictionary(Of String, Integer)
            Dim lst As New List(Of String) From {_lstTankaName(intIndex).TankaKijyunTable & ":" & _lstTankaName(intIndex).TankaName}
            If Not _vmKiso.Add_DataSet_Yuusenjyun_Tanka(0, lst, _dic優先順, New Dictionary(Of String, Integer), count) Then Return False
            If Not _dic優先順.ContainsKey(ViewModel_Yuusenjyun_Tanka.Key(0, 1)) Then Return False
            intDataSetNo = _dic優先順(ViewModel_Yuusenjyun_Tanka.Key(0, 1))
            Return True
        End Function

        ''' <summary>
        ''' The basic price of the code in the priority table set by Add_DataSet_Yuusenjyun_Tanka: int種別 1 (standard
        ''' basic price, T110), the DataSet number and the row index; blnFound tells that the code was found.
        ''' False when no priority table was set.
        ''' </summary>
        Public Function Get_Yuusenjyun_Tanka(ByVal 設計書ID As Integer, ByVal 積算ID As Integer, ByVal strKubun As String, ByVal strCode As String,
                                             ByRef int種別 As Integer, ByRef intDataSetNo As Integer, ByRef intDataIndex As Integer, ByRef blnFound As Boolean) As Boolean
            If _vmKiso Is Nothing OrElse _dic優先順 Is Nothing Then Return False
            Dim rank As Integer
            blnFound = _vmKiso.Find_Yuusenjyun_Tanka(_dic優先順, 0, strCode, rank, intDataSetNo, intDataIndex)
            int種別 = If(blnFound, 1, 0)
            Return True
        End Function

        ''' <summary>True when a basic-price table of the standard (基準) name is in the list with permission (権限).</summary>
        Public Function get権限_基礎(ByVal str基準 As String, ByVal str単価名 As String, ByVal blnAll As Boolean) As Boolean
            Return 権限(str基準, str単価名)
        End Function

        ''' <summary>True when a rental-price table of the standard (基準) name is in the list with permission (権限).</summary>
        Public Function get権限_損料(ByVal str基準 As String, ByVal str単価名 As String, ByVal blnAll As Boolean) As Boolean
            Return 権限(str基準, str単価名)
        End Function

        Private Function 権限(ByVal str基準 As String, ByVal str単価名 As String) As Boolean
            If String.IsNullOrEmpty(str基準) Then Return False
            Return _lstTankaName.Any(Function(n) n.権限 AndAlso If(n.TankaKijyunTable, "").Replace("_", "").Contains(str基準) AndAlso
                                         (String.IsNullOrEmpty(str単価名) OrElse n.TankaName = str単価名))
        End Function


        ''' <summary>Narrows the unit-price tables to the price class (TableName_単価区分_文字) when one is given; str県コード is kept by the caller's own filter.</summary>
        Public Sub GetList_TankaName_Where地区対応表(ByRef lst As IEnumerable(Of Row_TankaName), ByVal str単価区分_文字 As String, ByVal str県コード As String)
            If lst Is Nothing OrElse String.IsNullOrEmpty(str単価区分_文字) Then Return
            lst = lst.Where(Function(n) n.TableName_単価区分_文字 = str単価区分_文字).ToList
        End Sub

        ''' <summary>
        ''' The standard table name (TankaKijyunTable) of a table kind: that of the newest unit-price table whose name is
        ''' the kind or starts with it and "_"; the kind itself when no table is listed.
        ''' </summary>
        Public Function Convert_TableName_To_KijyunName(ByVal strTableName As String) As String
            Dim n = _lstTankaName.Where(Function(x) x.TableName = strTableName OrElse (x.TableName IsNot Nothing AndAlso x.TableName.StartsWith(strTableName & "_"))).
                                  OrderByDescending(Function(x) x.TableName_年月).FirstOrDefault()
            Return If(n Is Nothing OrElse String.IsNullOrEmpty(n.TankaKijyunTable), strTableName, n.TankaKijyunTable)
        End Function

        ''' <summary>
        ''' The unit-price tables of a kind for a combo box: in the district (地区コード starting with str単価地区) when one
        ''' is given and, with a unit-price date (yyyyMM), published by then; one entry per standard table, newest first.
        ''' The table the row is set to now stays in the list. str採用 is not used to choose.
        ''' </summary>
        Public Function get_TankaName_ComboList(ByVal intTankaSyurui As Integer, ByVal str単価地区 As String, ByVal str採用 As String,
                                                ByVal int単価適用日 As Integer, ByVal row現在設定 As row_単価詳細設定) As List(Of Row_TankaName)
            Dim lst = _lstTankaName.Where(Function(x) x.TankaSyuruiNo = intTankaSyurui)
            Dim current As Row_TankaName = Nothing
            If row現在設定 IsNot Nothing AndAlso Not String.IsNullOrEmpty(row現在設定.TankaKijyunTable) Then
                current = lst.FirstOrDefault(Function(x) x.TankaKijyunTable = row現在設定.TankaKijyunTable)
            End If
            If Not String.IsNullOrEmpty(str単価地区) Then lst = lst.Where(Function(x) x.TableName_地区コード IsNot Nothing AndAlso x.TableName_地区コード.StartsWith(str単価地区))
            If int単価適用日 > 0 Then lst = lst.Where(Function(x) x.TableName_年月 <= int単価適用日)
            Dim ret = lst.OrderByDescending(Function(x) x.TableName_年月).GroupBy(Function(x) x.TankaKijyunTable).Select(Function(g) g.First()).ToList()
            If current IsNot Nothing AndAlso Not ret.Any(Function(x) x.TankaKijyunTable = current.TankaKijyunTable) Then ret.Insert(0, current)
            Return ret
        End Function

    End Class

End Namespace
