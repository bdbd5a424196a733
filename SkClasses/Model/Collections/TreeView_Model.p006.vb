Namespace SkClasses.Model.Collections
    Partial Public Class TreeView_Model
        ''' <summary>The display order of the node among its siblings (006 sorts the unit-price hierarchy by it; 99999 = unlisted).</summary>
        Public Property order As Integer
    End Class
End Namespace
