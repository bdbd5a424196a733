Imports H2Classes.Model

Namespace H2Classes.ViewModel

    ''' <summary>
    ''' The estimate settings of a calculation-settings master (計算設定マスタ): the T131 (standard) or
    ''' T231 (user) row of its design number, as a Row_T031_設計書_積算 model (the same columns as a
    ''' design document's T031 row).
    ''' </summary>
    Public Class ViewModel_T031_設計書_積算_Master_標準

        Public Property 設計書No As Integer
        Public Property _dsHyoujyun As DataSet_Hyoujyun
        Public Property _dsUser As DataSet_User

        Public Sub New(ByVal int設計書No As Integer)
            設計書No = int設計書No
        End Sub

        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
        Private Shared Function AppProperty(ByVal key As String) As Object
            If System.Windows.Application.Current Is Nothing Then Return Nothing
            Return System.Windows.Application.Current.Properties(key)
        End Function

        ''' <summary>The master's estimate row (積算No 0) as a model; False when the master has none.</summary>
        Public Function SetT031_設計書_積算From計算設定マスタ(ByVal master As Row_KeisanSetteiMaster, ByRef row As Row_T031_設計書_積算) As Boolean
            Try
                Dim dr As DataRow = Nothing
                If master.HyoujyunUser = "0" Then
                    If _dsHyoujyun Is Nothing Then _dsHyoujyun = If(TryCast(AppProperty("dataset_hyoujyun"), DataSet_Hyoujyun), New DataSet_Hyoujyun)
                    Dim r As DataSet_Hyoujyun.T131Row = Nothing
                    If New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun).GetRow_T131_L000_L001(_dsHyoujyun, r, 設計書No, 0) Then dr = r
                Else
                    If _dsUser Is Nothing Then _dsUser = If(TryCast(AppProperty("dataset_user"), DataSet_User), New DataSet_User)
                    Dim r As DataSet_User.T231Row = Nothing
                    If New DataManager_User(Global_Variable.CS_User).GetRow_T231_L000_L001(_dsUser, r, 設計書No, 0) Then dr = r
                End If
                If dr Is Nothing Then Return False
                row = ViewModel_T031_設計書_積算.ToModel(dr)
                Return True
            Catch ex As Exception
                Trace.WriteLine(ex.ToString())
                Return False
            End Try
        End Function

    End Class

End Namespace
