Imports H2Classes.Model

Namespace H2Classes.ViewModel

    ''' <summary>
    ''' Overhead classifications (経費区分マスター) of an estimate master row (T131 standard / T231 user):
    ''' the row's 経費区分 ID, 区分, 標準ユーザー and Type, with the name (名称 and 規格) of the
    ''' classification valid on the labour-estimate date (T164 / T264, 経費区分標準ID = the ID).
    ''' </summary>
    Public Class ViewModel_Keihikubun

        ''' <summary>
        ''' The labour-estimate date. Both lookups pass it twice to the T164/T264 list query, once
        ''' for the D000 argument and once for the D001 argument.
        ''' </summary>
        Public Property 歩掛年月日 As Date
        Public Property _dsHyoujyun As DataSet_Hyoujyun
        Public Property _dsUser As DataSet_User

        Public Sub New(ByVal dat歩掛年月日 As Date)
            歩掛年月日 = dat歩掛年月日
            ' If no DataSet is stored under the key, or no WPF application is running (AppProperty
            ' then returns Nothing), the field gets an empty DataSet. So neither DataSet field is
            ' ever Nothing.
            _dsHyoujyun = If(TryCast(AppProperty("dataset_hyoujyun"), DataSet_Hyoujyun), New DataSet_Hyoujyun)
            _dsUser = If(TryCast(AppProperty("dataset_user"), DataSet_User), New DataSet_User)
        End Sub

        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
        Private Shared Function AppProperty(ByVal key As String) As Object
            If System.Windows.Application.Current Is Nothing Then Return Nothing
            Return System.Windows.Application.Current.Properties(key)
        End Function

        Private Shared Function Text(ByVal r As DataRow, ByVal column As String) As String
            ' A missing row, a missing column and a DBNull all read as "". Callers can therefore
            ' test against "" instead of checking for null.
            If r Is Nothing OrElse Not r.Table.Columns.Contains(column) OrElse r.IsNull(column) Then Return ""
            Return CStr(r(column))
        End Function

        Private Shared Sub FromSekisan(ByVal row As Row_KeihikubunMaster, ByVal dr As DataRow, ByVal hyoujyunUser As String)
            row.ID = Text(dr, "A001_経費区分ID")
            row.Kubun = Text(dr, "A006_経費区分区分")
            ' An empty A007 falls back to the caller's default: "0" for standard T131 rows and "Z"
            ' for user T231 rows.
            row.HyoujyunUser = If(Text(dr, "A007_経費区分標準ユーザー") = "", hyoujyunUser, Text(dr, "A007_経費区分標準ユーザー"))
            row.Type = Text(dr, "A008_経費区分Type")
        End Sub

        Private Shared Function NameOf経費(ByVal rows As IEnumerable(Of DataRow), ByVal id As String) As String
            ' The first row whose A004 equals the ID is used, and any later rows with the same ID
            ' are ignored.
            Dim r As DataRow = rows.FirstOrDefault(Function(x) Text(x, "A004_経費区分標準ID") = id)
            ' Nothing, rather than "", tells the callers that no row matched, so they leave
            ' row.Name as it was.
            If r Is Nothing Then Return Nothing
            Dim s As String = Text(r, "A011_名称")
            ' 規格 goes on a second line after 名称. For example, 名称 "A" with 規格 "B" gives "A",
            ' vbCrLf, "B", while an empty 規格 gives just "A".
            If Text(r, "A012_規格") <> "" Then s &= vbCrLf & Text(r, "A012_規格")
            Return s
        End Function

        ''' <summary>The classification of a standard estimate master row (T131); False when the row names none.</summary>
        Public Function getRow_KeihikubunMaster_From_HaccyusyaMaster_標準(ByRef row As Row_KeihikubunMaster, ByVal dr As DataSet_Hyoujyun.T131Row) As Boolean
            If dr Is Nothing Then Return False
            ' A row passed in as Nothing is created here and returned to the caller through ByRef.
            If row Is Nothing Then row = New Row_KeihikubunMaster
            FromSekisan(row, dr, "0")
            ' The fields are already copied at this point, so a False result can still leave
            ' Kubun, HyoujyunUser and Type filled.
            If row.ID = "" Then Return False
            Dim lst As New List(Of DataSet_Hyoujyun.T164Row)
            Dim dm As New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)
            ' If the query returns False, the method still returns True with the name left unset.
            If dm.GetList_T164_L000_AND_UNDER_D000_AND_ORVER_D001(_dsHyoujyun, lst, 0, 歩掛年月日, 歩掛年月日) Then
                Dim n As String = NameOf経費(lst.Cast(Of DataRow)(), row.ID)
                If n IsNot Nothing Then row.Name = n
            End If
            ' True only means the row carried an ID. It does not mean a name was found for it.
            Return True
        End Function

        ''' <summary>The classification of a user estimate master row (T231); False when the row names none.</summary>
        Public Function getRow_KeihikubunMaster_From_HaccyusyaMaster_ユーザー(ByRef row As Row_KeihikubunMaster, ByVal dr As DataSet_User.T231Row) As Boolean
            If dr Is Nothing Then Return False
            If row Is Nothing Then row = New Row_KeihikubunMaster
            FromSekisan(row, dr, "Z")
            If row.ID = "" Then Return False
            Dim lst As New List(Of DataSet_User.T264Row)
            Dim dm As New DataManager_User(Global_Variable.CS_User)
            ' Same lookup as the standard method, but in the user DataSet's T264 rows.
            If dm.GetList_T264_L000_AND_UNDER_D000_AND_ORVER_D001(_dsUser, lst, 0, 歩掛年月日, 歩掛年月日) Then
                Dim n As String = NameOf経費(lst.Cast(Of DataRow)(), row.ID)
                If n IsNot Nothing Then row.Name = n
            End If
            Return True
        End Function

    End Class

End Namespace
