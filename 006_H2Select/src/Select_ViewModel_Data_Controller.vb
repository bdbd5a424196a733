''' <summary>
''' 選択画面のviewModel_Dataは共用できないので、コントローラーが状態に応じて使い分ける。
''' </summary>
''' <remarks></remarks>
Public Class Select_ViewModel_Data_Controller
    ''' <summary>
    ''' Each field starts as a fresh instance, and setSelect_ViewModel_Data can only replace it with
    ''' an instance of the same type, so the properties below always have an object to read or
    ''' write.
    ''' </summary>
    Public _select_ViewModel_Data_基礎単価 As New Select_ViewModel_Data_基礎単価
    Public _select_ViewModel_Data_単価表 As New Select_ViewModel_Data_単価表
    Public _select_ViewModel_Data_単価表_機械運転 As New Select_ViewModel_Data_単価表_機械運転
    Public _select_ViewModel_Data_損料単価 As New Select_ViewModel_Data_損料単価

    ''' <summary>
    ''' The runtime type of the argument picks which field is replaced; an argument of any other
    ''' type, or Nothing, leaves every field unchanged. The new instance keeps its own 設計書ID, 積算ID,
    ''' 歩掛年月日 and T030_設計書インスタンス, so set those properties again afterwards if all four instances
    ''' must agree.
    ''' </summary>
    Public Sub setSelect_ViewModel_Data(viewModel_Data As Select_ViewModel_Base)
        '指定されたインスタンスを、既にあるインスタンスに上書きする。

        If True = TypeOf (viewModel_Data) Is Select_ViewModel_Data_基礎単価 Then
            Me._select_ViewModel_Data_基礎単価 = viewModel_Data
        ElseIf True = TypeOf (viewModel_Data) Is Select_ViewModel_Data_単価表 Then
            Me._select_ViewModel_Data_単価表 = viewModel_Data
        ElseIf True = TypeOf (viewModel_Data) Is Select_ViewModel_Data_単価表_機械運転 Then
            Me._select_ViewModel_Data_単価表_機械運転 = viewModel_Data
        ElseIf True = TypeOf (viewModel_Data) Is Select_ViewModel_Data_損料単価 Then
            Me._select_ViewModel_Data_損料単価 = viewModel_Data
        End If

    End Sub

    ''' <summary>
    ''' Reads selected発注者マスター from the argument itself, not from the stored field of the same type,
    ''' and returns Nothing for any other type.
    ''' </summary>
    Public Function getSelected発注者マスター(viewModel_Data As Select_ViewModel_Base) As H2Classes.Model.row_HaccyuusyaMaster

        If True = TypeOf (viewModel_Data) Is Select_ViewModel_Data_基礎単価 Then
            Return CType(viewModel_Data, Select_ViewModel_Data_基礎単価).selected発注者マスター
        ElseIf True = TypeOf (viewModel_Data) Is Select_ViewModel_Data_単価表 Then
            Return CType(viewModel_Data, Select_ViewModel_Data_単価表).selected発注者マスター
        ElseIf True = TypeOf (viewModel_Data) Is Select_ViewModel_Data_単価表_機械運転 Then
            Return CType(viewModel_Data, Select_ViewModel_Data_単価表_機械運転).selected発注者マスター
        ElseIf True = TypeOf (viewModel_Data) Is Select_ViewModel_Data_損料単価 Then
            Return CType(viewModel_Data, Select_ViewModel_Data_損料単価).selected発注者マスター
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' The getter reads only the 基礎単価 instance while the setter writes all four, so the other
    ''' instances match the value read back only after it is set through this controller; 積算ID,
    ''' 歩掛年月日 and T030_設計書インスタンス follow the same rule.
    ''' </summary>
    Public Property 設計書ID As String
        Get
            Return Me._select_ViewModel_Data_基礎単価.設計書ID
        End Get
        Set(value As String)
            Me._select_ViewModel_Data_基礎単価.設計書ID = value
            Me._select_ViewModel_Data_単価表.設計書ID = value
            Me._select_ViewModel_Data_単価表_機械運転.設計書ID = value
            Me._select_ViewModel_Data_損料単価.設計書ID = value
        End Set
    End Property
    Public Property 積算ID As String
        Get
            Return Me._select_ViewModel_Data_基礎単価.積算ID
        End Get
        Set(value As String)
            Me._select_ViewModel_Data_基礎単価.積算ID = value

            Me._select_ViewModel_Data_単価表.積算ID = value
            Me._select_ViewModel_Data_単価表_機械運転.積算ID = value
            Me._select_ViewModel_Data_損料単価.積算ID = value
        End Set
    End Property

    Public Property 歩掛年月日 As Date
        Get
            Return Me._select_ViewModel_Data_基礎単価.歩掛年月日
        End Get
        Set(value As Date)
            Me._select_ViewModel_Data_基礎単価.歩掛年月日 = value

            Me._select_ViewModel_Data_単価表.歩掛年月日 = value
            Me._select_ViewModel_Data_単価表_機械運転.歩掛年月日 = value
            Me._select_ViewModel_Data_損料単価.歩掛年月日 = value
        End Set
    End Property

    Public Property T030_設計書インスタンス As H2Classes.ViewModel.ViewModel_T030_設計書
        Get
            Return Me._select_ViewModel_Data_基礎単価.T030_設計書インスタンス
        End Get
        Set(value As H2Classes.ViewModel.ViewModel_T030_設計書)
            Me._select_ViewModel_Data_基礎単価.T030_設計書インスタンス = value

            Me._select_ViewModel_Data_単価表.T030_設計書インスタンス = value
            Me._select_ViewModel_Data_単価表_機械運転.T030_設計書インスタンス = value
            Me._select_ViewModel_Data_損料単価.T030_設計書インスタンス = value
        End Set
    End Property

End Class
