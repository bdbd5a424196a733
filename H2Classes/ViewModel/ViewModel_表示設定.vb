Imports H2Classes.Model
Imports SkClasses.Common.SkStringMath

Namespace H2Classes.ViewModel

    ''' <summary>
    ''' Display settings (表示設定): which basic-price levels, unit-price tables and construction-package
    ''' editions may be shown. The choices of each kind (基礎単価表示, 単価表表示, 施工パッケージ表示) are T400
    ''' list data (A000_名称_区分 = the kind, A010_リストデータ = the text saved in the database, L003_行 = order).
    ''' </summary>
    Public Class ViewModel_表示設定

        Public Property _dsSonota As DataSet_Sonota

        Public Sub New()
            _dsSonota = TryCast(AppProperty("dataset_sonota"), DataSet_Sonota)
        End Sub

        Public Sub New(ByVal dsSonota As DataSet_Sonota)
            _dsSonota = dsSonota
        End Sub

        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
        Private Shared Function AppProperty(ByVal key As String) As Object
            If System.Windows.Application.Current Is Nothing Then Return Nothing
            Return System.Windows.Application.Current.Properties(key)
        End Function

        ''' <summary>
        ''' Adds to lst表示設定 one unchecked row (priority 999) per choice of the kinds, in list order.
        ''' str絞り込み条件 keeps only choices whose parameters (M900) contain it; lst県コード keeps only
        ''' choices without a 県コード parameter or naming one of the codes.
        ''' </summary>
        Public Function get表示設定(ByRef lst表示設定 As List(Of Row_表示設定), ByVal lst区分 As List(Of String), ByVal str絞り込み条件 As String, ByVal lst県コード As List(Of Integer)) As Boolean
            Try
                If _dsSonota Is Nothing Then _dsSonota = New DataSet_Sonota
                If _dsSonota.T400.Count = 0 Then
                    Dim dm As New DataManager_Sonota(Global_Variable.CS_Sonota)
                    dm.T400_Fill(_dsSonota)
                End If
                If lst表示設定 Is Nothing Then lst表示設定 = New List(Of Row_表示設定)
                Dim sk As New SkStringData
                For Each kubun In lst区分
                    Dim k As String = kubun
                    For Each r In _dsSonota.T400.Where(Function(x) x.RowState <> DataRowState.Deleted AndAlso Not x.IsA000_名称_区分Null AndAlso x.A000_名称_区分 = k AndAlso Not x.IsA010_リストデータNull).
                                                 OrderBy(Function(x) If(x.IsL003_行Null, 0, x.L003_行))
                        Dim prm As String = If(r.IsM900_M_予備1Null, "", r.M900_M_予備1)
                        If Not String.IsNullOrEmpty(str絞り込み条件) AndAlso Not prm.Contains(str絞り込み条件) Then Continue For
                        Dim ken As String = sk.PrmGet(prm, "県コード")
                        If lst県コード IsNot Nothing AndAlso lst県コード.Count > 0 AndAlso Not String.IsNullOrEmpty(ken) Then
                            If Not ken.Split(","c).Any(Function(c) lst県コード.Contains(CInt(Val(c)))) Then Continue For
                        End If
                        lst表示設定.Add(New Row_表示設定 With {.区分 = k, .DB保存文字 = r.A010_リストデータ, .表示_非表示 = False, .優先度 = 999})
                    Next
                Next
                Return True
            Catch ex As Exception
                Trace.WriteLine(ex.ToString())
                Return False
            End Try
        End Function

    End Class

End Namespace
