Imports System.Collections.ObjectModel
Imports H2Classes.Model
Imports SkClasses.Common.SkStringMath

Namespace H2Classes.ViewModel

    ''' <summary>
    ''' The orderer masters (発注者マスター). An orderer is a design-number record of the standard
    ''' (T130/T131, numbers from 10000000, HyoujyunUser "0") or user masters (T230/T231, numbers above
    ''' 20000000, "Z"): its name is A008_初期値名称, its unit-price tables by rank are the T131/T231
    ''' M100-M119 / M150-M159 texts ("基準テーブル:単価名") of its estimate row (積算No 0), its
    ''' calculation-setting rule that row's A029_A_予備1 (which 002's Set_HaccyuusyaMaster_To_KeisanSettei
    ''' reads into the calculation setting's Rule), its other settings (rules, chosen masters, display setting,
    ''' parameter-center setting...) items of that row's M900_M_予備9 parameter text (設定項目), and
    ''' it sits in the orderer hierarchy
    ''' (T146/T246 rows of design number 2: カウントNo, 親No, 行, A010 = the orderer's number).
    ''' The lists of correspondence tables and five-day-week corrections are T400 list data.
    ''' </summary>
    Public Class ViewModel_Haccyuusya

        Public Const 発注者_標準開始No As Integer = 10000000
        Public Const 発注者_ユーザー開始No As Integer = 20000000
        Public Const 階層_設計書No As Integer = 2

        Public _clt発注者マスター As New ObservableCollection(Of row_HaccyuusyaMaster)
        Public Property _dsHyoujyun As DataSet_Hyoujyun
        Public Property _dsUser As DataSet_User
        Public Property _dsSonota As DataSet_Sonota
        Public Property _dmHyoujyun As DataManager_Hyoujyun
        Public Property _dmUser As DataManager_User

        ''' <summary>True once something of the masters was changed on screen (変更機能).</summary>
        Public Property IsChanged As Boolean

        Public Sub New()
            _dsHyoujyun = If(TryCast(AppProperty("dataset_hyoujyun"), DataSet_Hyoujyun), New DataSet_Hyoujyun)
            _dsUser = If(TryCast(AppProperty("dataset_user"), DataSet_User), New DataSet_User)
            _dsSonota = If(TryCast(AppProperty("dataset_sonota"), DataSet_Sonota), New DataSet_Sonota)
            _dmHyoujyun = New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)
            _dmUser = New DataManager_User(Global_Variable.CS_User)
        End Sub

        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
        Private Shared Function AppProperty(ByVal key As String) As Object
            If System.Windows.Application.Current Is Nothing Then Return Nothing
            Return System.Windows.Application.Current.Properties(key)
        End Function

        Public Sub 変更機能(ByVal blnChanged As Boolean)
            IsChanged = blnChanged
        End Sub

#Region "Hierarchy"
        ''' <summary>Loads the standard orderer hierarchy (T146, design number 2) when it is not in the DataSet yet.</summary>
        Public Function Fill_Kaisou() As Boolean
            If _dsHyoujyun.T146.Any(Function(r) r.L000_設計書No = 階層_設計書No) Then Return True
            Return _dmHyoujyun.T146_Fill_L000(_dsHyoujyun, 階層_設計書No, False)
        End Function

        ''' <summary>Loads the user orderer hierarchy (T246, design number 2) when it is not in the DataSet yet.</summary>
        Public Function Fill_UserKaisou() As Boolean
            If _dsUser.T246.Any(Function(r) r.L000_設計書No = 階層_設計書No) Then Return True
            Return _dmUser.T246_Fill_L000(_dsUser, 階層_設計書No, False)
        End Function
#End Region

#Region "Masters"
        ''' <summary>Reads every orderer master (standard, then user) into _clt発注者マスター.</summary>
        Public Function Get_clt発注者マスター() As Boolean
            Try
                _clt発注者マスター.Clear()
                Fill_Kaisou()
                Fill_UserKaisou()
                Dim lstT130 As New List(Of DataSet_Hyoujyun.T130Row)
                If _dmHyoujyun.GetList_T130_AND_OVER_L000_UNDER_L000(_dsHyoujyun, lstT130, 発注者_標準開始No, 発注者_ユーザー開始No) Then
                    For Each r In lstT130.OrderBy(Function(a) a.L000_設計書No)
                        Dim t131 As DataSet_Hyoujyun.T131Row = Nothing
                        _dmHyoujyun.GetRow_T131_L000_L001(_dsHyoujyun, t131, r.L000_設計書No, 0)
                        _clt発注者マスター.Add(ToMaster(r, t131, "0", _dsHyoujyun.T146))
                    Next
                End If
                Dim lstT230 As New List(Of DataSet_User.T230Row)
                If _dmUser.GetList_T230_AND_OVER_L000_UNDER_L000(_dsUser, lstT230, 発注者_ユーザー開始No, Integer.MaxValue) Then
                    For Each r In lstT230.OrderBy(Function(a) a.L000_設計書No)
                        Dim t231 As DataSet_User.T231Row = Nothing
                        _dmUser.GetRow_T231_L000_L001(_dsUser, t231, r.L000_設計書No, 0)
                        _clt発注者マスター.Add(ToMaster(r, t231, "Z", _dsUser.T246))
                    Next
                End If
                IsChanged = False
                Return True
            Catch ex As Exception
                Trace.WriteLine(ex.ToString())
                Return False
            End Try
        End Function

        Private Shared Function Text(ByVal r As DataRow, ByVal column As String) As String
            If r Is Nothing OrElse Not r.Table.Columns.Contains(column) OrElse r.IsNull(column) Then Return ""
            Return CStr(r(column))
        End Function

        Private Function ToMaster(ByVal title As DataRow, ByVal sekisan As DataRow, ByVal hyoujyunUser As String, ByVal kaisou As DataTable) As row_HaccyuusyaMaster
            Dim m As New row_HaccyuusyaMaster
            Dim no As Integer = CInt(title("L000_設計書No"))
            m.ID = no.ToString()
            m.Name = Text(title, "A008_初期値名称")
            m.HyoujyunUser = hyoujyunUser
            m.Kaisou_HyoujyunUser = hyoujyunUser
            Dim k As DataRow = kaisou.Rows.Cast(Of DataRow)().FirstOrDefault(Function(x) x.RowState <> DataRowState.Deleted AndAlso
                                    Not x.IsNull("L000_設計書No") AndAlso CInt(x("L000_設計書No")) = 階層_設計書No AndAlso Text(x, KaisouIdColumn(kaisou)) = m.ID)
            If k IsNot Nothing Then
                m.Kaisou_ID = Text(k, "L001_カウントNo")
                m.Kaisou_ParentID = Text(k, "L002_親No")
                If Not k.IsNull("L003_行") Then m.Kaisou_Order = CInt(k("L003_行"))
            End If
            If sekisan IsNot Nothing Then
                For i As Integer = 1 To 20
                    SetRank(m, "Kiso", i, Text(sekisan, RankColumn(sekisan.Table, 99 + i)))
                Next
                For i As Integer = 1 To 10
                    SetRank(m, "Sonryou", i, Text(sekisan, RankColumn(sekisan.Table, 149 + i)))
                Next
                If Not sekisan.IsNull("A029_A_予備1") Then m.KeisanSetteiRule = CStr(sekisan("A029_A_予備1"))
                Dim sk As New SkStringData
                For Each kv In SkStringData.PrmToDictionary(Text(sekisan, "M900_M_予備9"))
                    Dim p = 設定項目.FirstOrDefault(Function(x) x.Name = kv.Key)
                    If p IsNot Nothing Then p.SetValue(m, sk.KeywordHenkanToWord(kv.Value), Nothing)
                Next
            End If
            Return m
        End Function

        ''' <summary>
        ''' The settings kept as items of the M900_M_予備9 text: every text property of the orderer but its
        ''' ID, name and hierarchy place (T230/T246), its calculation-setting rule (A029_A_予備1) and its
        ''' ranked price tables (M100-M159).
        ''' </summary>
        Private Shared ReadOnly 設定項目 As List(Of System.Reflection.PropertyInfo) =
            GetType(row_HaccyuusyaMaster).GetProperties().Where(Function(p) p.PropertyType Is GetType(String) AndAlso p.CanRead AndAlso p.CanWrite AndAlso
                p.GetIndexParameters().Length = 0 AndAlso Not {"ID", "ID2", "Name", "HyoujyunUser", "Kaisou_ID", "Kaisou_ParentID", "Kaisou_HyoujyunUser", "KeisanSetteiRule"}.Contains(p.Name) AndAlso
                Not System.Text.RegularExpressions.Regex.IsMatch(p.Name, "^(Kiso|Sonryou)\d\d")).ToList()

        ''' <summary>The column of a rank (M100_基礎単価01位 ...) by its number.</summary>
        Private Shared Function RankColumn(ByVal table As DataTable, ByVal no As Integer) As String
            Return table.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName).FirstOrDefault(Function(c) c.StartsWith("M" & no.ToString("000") & "_"))
        End Function

        Private Shared Function KaisouIdColumn(ByVal kaisou As DataTable) As String
            Dim c = kaisou.Columns.Cast(Of DataColumn)().FirstOrDefault(Function(x) x.ColumnName.StartsWith("A010_"))
            Return If(c Is Nothing, "A010", c.ColumnName)
        End Function

        ''' <summary>Sets Kiso01TankaKijyunTable/Kiso01TankaName ... from a "基準テーブル:単価名" text.</summary>
        Private Shared Sub SetRank(ByVal m As row_HaccyuusyaMaster, ByVal kind As String, ByVal rank As Integer, ByVal spec As String)
            If String.IsNullOrEmpty(spec) Then Return
            Dim p As Integer = spec.IndexOf(":"c)
            CallByName(m, kind & rank.ToString("00") & "TankaKijyunTable", CallType.Set, If(p < 0, "", spec.Substring(0, p)))
            CallByName(m, kind & rank.ToString("00") & "TankaName", CallType.Set, If(p < 0, spec, spec.Substring(p + 1)))
        End Sub

        ''' <summary>"基準テーブル:単価名" of a rank, "" when neither is set.</summary>
        Private Shared Function GetRank(ByVal m As row_HaccyuusyaMaster, ByVal kind As String, ByVal rank As Integer) As String
            Dim t As String = CStr(CallByName(m, kind & rank.ToString("00") & "TankaKijyunTable", CallType.Get))
            Dim n As String = CStr(CallByName(m, kind & rank.ToString("00") & "TankaName", CallType.Get))
            Return If(String.IsNullOrEmpty(t) AndAlso String.IsNullOrEmpty(n), "", t & ":" & n)
        End Function

        ''' <summary>Saves the user orderers on screen (ApplyChanges) to the user database.</summary>
        Public Function UpdateDatabase() As Boolean
            Try
                ApplyChanges()
                If Not (_dmUser.T230_Update(_dsUser) AndAlso _dmUser.T231_Update(_dsUser) AndAlso _dmUser.T246_Update(_dsUser)) Then Return False
                IsChanged = False
                Return True
            Catch ex As Exception
                Trace.WriteLine(ex.ToString())
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Writes the user orderers on screen into the user DataSet: the name into the T230 title, the
        ''' place into the T246 hierarchy row, the ranked price tables, the calculation-setting rule (A029) and
        ''' the settings (設定項目) into the estimate row (T231, 積算No 0); rows a new orderer lacks are added.
        ''' </summary>
        Public Sub ApplyChanges()
            Dim sk As New SkStringData
            For Each m In _clt発注者マスター.Where(Function(x) x.HyoujyunUser = "Z")
                Dim no As Integer
                If Not Integer.TryParse(m.ID, no) Then Continue For
                Dim title = _dsUser.T230.FirstOrDefault(Function(r) r.RowState <> DataRowState.Deleted AndAlso r.L000_設計書No = no)
                If title Is Nothing Then
                    title = _dsUser.T230.NewT230Row()
                    title.L000_設計書No = no
                    _dsUser.T230.AddT230Row(title)
                End If
                If title.IsA008_初期値名称Null OrElse title.A008_初期値名称 <> m.Name Then title.A008_初期値名称 = m.Name
                Dim idCol As String = KaisouIdColumn(_dsUser.T246)
                Dim k = _dsUser.T246.FirstOrDefault(Function(r) r.RowState <> DataRowState.Deleted AndAlso r.L000_設計書No = 階層_設計書No AndAlso Text(r, idCol) = m.ID)
                If k Is Nothing AndAlso Not String.IsNullOrEmpty(m.Kaisou_ID) Then
                    k = _dsUser.T246.NewT246Row()
                    k.L000_設計書No = 階層_設計書No
                    k(idCol) = m.ID
                    _dsUser.T246.AddT246Row(k)
                End If
                If k IsNot Nothing Then
                    If Not String.IsNullOrEmpty(m.Kaisou_ID) Then k.L001_カウントNo = CInt(m.Kaisou_ID)
                    If Not String.IsNullOrEmpty(m.Kaisou_ParentID) Then k.L002_親No = CInt(m.Kaisou_ParentID)
                    k.L003_行 = m.Kaisou_Order
                    k.L004_0階層1明細 = 1
                End If
                Dim s As DataSet_User.T231Row = Nothing
                If Not _dmUser.GetRow_T231_L000_L001(_dsUser, s, no, 0) Then
                    s = _dsUser.T231.NewT231Row()
                    s.L000_設計書No = no
                    s.L001_積算No = 0
                    _dsUser.T231.AddT231Row(s)
                End If
                For i As Integer = 1 To 20
                    s(RankColumn(s.Table, 99 + i)) = GetRank(m, "Kiso", i)
                Next
                For i As Integer = 1 To 10
                    s(RankColumn(s.Table, 149 + i)) = GetRank(m, "Sonryou", i)
                Next
                s("A029_A_予備1") = If(CObj(m.KeisanSetteiRule), DBNull.Value)
                Dim prm As String = Text(s, "M900_M_予備9")
                Dim had = SkStringData.PrmToDictionary(prm)
                For Each p In 設定項目
                    Dim v As String = CStr(p.GetValue(m, Nothing))
                    If v IsNot Nothing OrElse had.ContainsKey(p.Name) Then prm = sk.PrmSet(prm, p.Name & "=" & sk.KeywordHenkanToKey(v))
                Next
                s.M900_M_予備9 = prm
            Next
        End Sub
#End Region

#Region "Lists (T400)"
        ''' <summary>The T400 list entries of a kind (A000_名称_区分), loading T400 when it is empty.</summary>
        Private Function ListOf(ByVal kind As String) As List(Of DataSet_Sonota.T400Row)
            If _dsSonota.T400.Count = 0 Then
                Dim dm As New DataManager_Sonota(Global_Variable.CS_Sonota)
                dm.T400_Fill(_dsSonota)
            End If
            Return _dsSonota.T400.Where(Function(r) r.RowState <> DataRowState.Deleted AndAlso Not r.IsA000_名称_区分Null AndAlso r.A000_名称_区分 = kind AndAlso Not r.IsA010_リストデータNull).
                                OrderBy(Function(r) If(r.IsL003_行Null, 0, r.L003_行)).ToList()
        End Function

        ''' <summary>The 歩掛年月 correspondence tables (all when str対応表名 is empty, else that one).</summary>
        Public Function Get_lst歩掛年月対応表(ByVal str対応表名 As String) As List(Of Global_Const_発注者マスター.歩掛年月対応表)
            Return ListOf("歩掛年月対応表").Where(Function(r) String.IsNullOrEmpty(str対応表名) OrElse r.A010_リストデータ = str対応表名).
                   Select(Function(r) New Global_Const_発注者マスター.歩掛年月対応表 With {.対応表名 = r.A010_リストデータ}).ToList()
        End Function

        Public Function Get_lst単価適用日対応表(ByVal str対応表名 As String) As List(Of Global_Const_発注者マスター.単価適用日対応表)
            Return ListOf("単価適用日対応表").Where(Function(r) String.IsNullOrEmpty(str対応表名) OrElse r.A010_リストデータ = str対応表名).
                   Select(Function(r) New Global_Const_発注者マスター.単価適用日対応表 With {.対応表名 = r.A010_リストデータ}).ToList()
        End Function

        Public Function Get_lst地区対応表(ByVal str対応表名 As String) As List(Of Global_Const_発注者マスター.地区対応表)
            Return ListOf("地区対応表").Where(Function(r) String.IsNullOrEmpty(str対応表名) OrElse r.A010_リストデータ = str対応表名).
                   Select(Function(r) New Global_Const_発注者マスター.地区対応表 With {.対応表名 = r.A010_リストデータ}).ToList()
        End Function

        ''' <summary>
        ''' The five-day-week corrections (週休補正) of a kind (e.g. 国交省): T400 entries "週休補正" whose
        ''' M900 parameters name the kind (種類), the period (開始/終了, yyyy/MM/dd) containing the
        ''' labour-estimate date and, when given, the prefecture code (県コード).
        ''' </summary>
        Public Function Get_lst週休補正(ByVal str種類 As String, ByVal dat歩掛年月日 As Date, ByVal str表示するフラグ As String, ByVal str県コード As String) As List(Of Global_Const_発注者マスター.週休補正)
            Dim sk As New SkStringData
            Dim lst As New List(Of Global_Const_発注者マスター.週休補正)
            For Each r In ListOf("週休補正")
                Dim prm As String = If(r.IsM900_M_予備1Null, "", r.M900_M_予備1)
                Dim kind As String = sk.PrmGet(prm, "種類")
                If Not String.IsNullOrEmpty(kind) AndAlso kind <> str種類 Then Continue For
                Dim d As Date
                If Date.TryParse(sk.PrmGet(prm, "開始"), d) AndAlso dat歩掛年月日 < d Then Continue For
                If Date.TryParse(sk.PrmGet(prm, "終了"), d) AndAlso dat歩掛年月日 > d Then Continue For
                Dim ken As String = sk.PrmGet(prm, "県コード")
                If Not String.IsNullOrEmpty(ken) AndAlso Not String.IsNullOrEmpty(str県コード) AndAlso Not ken.Split(","c).Contains(str県コード) Then Continue For
                lst.Add(New Global_Const_発注者マスター.週休補正 With {
                        .ID = If(r.IsL003_行Null, 0, r.L003_行), .Name = r.A010_リストデータ, .DisplayLabel = r.A010_リストデータ,
                        .週休補正区分 = sk.PrmGet(prm, Global.DORVEVIA.Maintenance.週休補正.週休補正区分),
                        .階層 = sk.PrmGet(prm, Global.DORVEVIA.Maintenance.週休補正.階層),
                        .週休補正係数Dictionary = Global.DORVEVIA.Maintenance.週休補正.Generate週休補正係数Dictionary(prm)})
            Next
            Return lst
        End Function

        ''' <summary>
        ''' Another name of a district for a prefecture (T400 entries "地区別名": A010_リストデータ = the name, M900
        ''' parameters 県コード and 地区コード); "" when there is none.
        ''' </summary>
        Public Function Get_地区別名(ByVal str県コード As String, ByVal str地区コード As String) As String
            Dim sk As New SkStringData
            For Each r In ListOf("地区別名")
                Dim prm As String = If(r.IsM900_M_予備1Null, "", r.M900_M_予備1)
                Dim ken As String = sk.PrmGet(prm, "県コード")
                If Not String.IsNullOrEmpty(ken) AndAlso ken <> CStr(str県コード) Then Continue For
                If sk.PrmGet(prm, "地区コード") = CStr(str地区コード) Then Return r.A010_リストデータ
            Next
            Return ""
        End Function

        ''' <summary>
        ''' The 歩掛年月日 period the orderer's rule gives for a unit-price date (yyyyMM): the licensed 歩掛年月日 in force
        ''' on that date (ViewModel_歩掛年月日), its start and end, its 歩掛年度 and its place in the list. False when the
        ''' rule is blank or "画面指定" (chosen on screen) or no licensed date fits.
        ''' </summary>
        Public Function Get歩掛年月日_開始日_終了日_Fromルール(ByVal str歩掛年度ルール As String, ByVal str表示設定_ルール As String, ByVal strKeyWord As String,
                                                     ByVal int単価適用日 As Integer, ByVal str歩掛年度 As String,
                                                     ByRef dat開始日 As Date, ByRef dat終了日 As Date, ByRef str歩掛年度_表示 As String, ByRef intSortIndex As Integer) As Boolean
            If String.IsNullOrWhiteSpace(str歩掛年度ルール) OrElse str歩掛年度ルール = "画面指定" Then Return False
            Dim vm As New ViewModel_歩掛年月日
            Dim row As Row_歩掛年月日 = Nothing
            Dim str工種別 As String = ""
            If Not vm.ルールによる歩掛年月日の取得(row, str歩掛年度, str歩掛年度ルール, "", int単価適用日, str表示設定_ルール,
                                           Not String.IsNullOrEmpty(str歩掛年度), 0, str工種別, strKeyWord) Then Return False
            dat開始日 = row.歩掛年月日_開始年月日
            dat終了日 = row.歩掛年月日_終了年月日
            str歩掛年度_表示 = row.歩掛年度
            intSortIndex = vm.lst歩掛年月日全て.FindIndex(Function(r) r.歩掛年月日 = row.歩掛年月日)
            Return True
        End Function
#End Region

    End Class

End Namespace
