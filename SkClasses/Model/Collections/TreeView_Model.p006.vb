Namespace SkClasses.Model.Collections
    Partial Public Class TreeView_Model
        ''' <summary>The display order of the node among its siblings (006 sorts the unit-price hierarchy by it; 99999 = unlisted).</summary>
        Public Property order As Integer

        ''' <summary>A node with no children yet, shown or hidden (Visible) and with a background colour code (006 client tree).</summary>
        Public Sub New(ByVal HyoujyunUser As String, ByVal ID As String, ByVal ParentID As String, ByVal Line As Integer, ByVal Level As Integer,
                       ByVal Expand As Boolean, ByVal Text As String, ByVal Item As Object,
                       ByVal Visible As Boolean, ByVal Background_ColorCode As String)
            Me.New(HyoujyunUser, ID, ParentID, Line, Level, Expand, Text, Item, Nothing, Visible, Background_ColorCode)
        End Sub
    End Class
End Namespace
