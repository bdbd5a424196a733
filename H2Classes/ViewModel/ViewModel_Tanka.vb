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
        Public Function GetRow_TankaSyurui_From_TankaSyuruiNo(ByRef row As Row_TankaSyurui, ByVal lstTankaSyurui As List(Of Row_TankaSyurui), ByVal strTankaSyuruiNo As String) As Boolean
            row = If(lstTankaSyurui, _lstTankaSyurui).FirstOrDefault(Function(s) s.TankaSyuruiNo = strTankaSyuruiNo)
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

    End Class

End Namespace
