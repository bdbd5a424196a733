Namespace H2Classes.Model

    ''' <summary>One line of the multiple-design-document table (複数設計書): a child document and its estimate.</summary>
    <Global.System.Serializable()>
    Partial Public Class Row_複数設計書

        Public Property 工事費番号 As String
        Public Property 工事費名 As String
        Public Property グループ名 As String
        Public Property 経費区分_階層標準ユーザー As String
        Public Property 経費区分_階層ID As String
        Public Property 経費区分_区分 As String
        Public Property 経費区分_タイプ As String
        Public Property 経費区分_標準ユーザー As String
        Public Property 経費区分_ID As String
        Public Property 経費区分名 As String
        ''' <summary>
        ''' These two dates are plain Date, not Nullable, so an unset one reads as Date.MinValue
        ''' rather than Nothing.
        ''' </summary>
        Public Property 経費区分マスター_対象年月日 As Date
        Public Property 経費区分マスター_更新日 As Date
        Public Property 経費区分マスター_更新番号 As String
        Public Property 計算設定_標準ユーザー As String
        Public Property 計算設定_ID As String

        ''' <summary>The calculation-settings master of this line.</summary>
        Public Function get計算設定マスター() As Row_KeisanSetteiMaster
            ' Builds a new master object on each call from the two stored settings fields, using
            ' the ID as the Name as well since no name is kept here. Edits to the result do not
            ' flow back into this line.
            Return New Row_KeisanSetteiMaster With {.ID = 計算設定_ID, .Name = 計算設定_ID, .HyoujyunUser = 計算設定_標準ユーザー}
        End Function

    End Class

End Namespace
