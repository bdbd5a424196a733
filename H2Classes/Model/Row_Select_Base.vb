Namespace H2Classes.Model

    ''' <summary>One item of a selection list (master, hierarchy node or search result) as the selection windows show it: ID, name and its place in the hierarchy (Kaisou_*).</summary>
    <Global.System.Serializable()>
    Public Class Row_Select_Base

        Public Property ID As String
        Public Property ID2 As String
        Public Property Name As String
        Public Property Kikaku As String
        Public Property 単位 As String
        Public Property HyoujyunUser As String
        Public Property Kaisou_ID As String
        Public Property Kaisou_ParentID As String
        Public Property Kaisou_HyoujyunUser As String
        Public Property Kaisou_Order As Integer
        Public Property KeyWord As String
        Public Property Kubun As String
        Public Property Type As String
        Public Property Memo As String
        Public Property Comments As String
        Public Property Rule As String
        Public Property Children As New List(Of Row_Select_Base)
        Public Property obj As Object

    End Class

End Namespace
