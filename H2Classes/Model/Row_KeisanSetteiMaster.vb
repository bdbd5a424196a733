Namespace H2Classes.Model

    ''' <summary>A calculation-settings master (計算設定マスター: T130/T230 title with its T131/T231 estimate row): who owns it (標準 "0" / ユーザー), its design number and names.</summary>
    <Global.System.Serializable()>
    Public Class Row_KeisanSetteiMaster
        Inherits Row_Select_Base

        Public Property L000_設計書No As Integer
        Public Property 元L000_設計書No As Integer
        Public Property 元HyoujyunUser As String
        Public Property 名称 As String
        Public Property 表示名称 As String
        Public Property 更新日 As Date
        Public Property 経費区分_絞込キーワード As String
        Public Property 週休補正区分 As String
        Public Property リンク元計算設定名 As String
        Public Property カスタマイズされている As Boolean
        Public Property Is代理店data As Boolean
        Public Property Can強制編集Mode As Boolean
        Public Property CanUserEditable As Boolean
        Public Property IsNewKeisanSetteiMaster As Boolean
        Public Property 抽出タイトル As String
        Public Property IsReferenced As Boolean
        Public Property Row_T030_設計書 As Row_T030_設計書
        Public Property Row_T031_設計書_積算 As Row_T031_設計書_積算

        ''' <summary>True when a display name is set.</summary>
        Public ReadOnly Property Has表示名称 As Boolean
            Get
                Return Not String.IsNullOrEmpty(表示名称)
            End Get
        End Property

    End Class

End Namespace
