Imports SkClasses.Model.Collections

Namespace H2Classes.Model

    ''' <summary>
    ''' One folder of the design-document picker (T090 row of 区分 0) as a tree node: its カウントNo
    ''' (ID), 親No (ParentID), 行 (Line), 棚名 (Text), the T090 row (Item) and its control bits (制御).
    ''' </summary>
    Public Class Row_T090_設計書階層名
        Inherits TreeView_Model

        Public Property 制御 As Byte

        Public Sub New()
        End Sub

        Public Sub New(ByVal HyoujyunUser As String, ByVal ID As String, ByVal ParentID As String, ByVal Line As Integer, ByVal Level As Integer,
                       ByVal Expand As Boolean, ByVal Text As String, ByVal Item As Object, ByVal 制御 As Byte, ByVal Background_ColorCode As String)
            MyBase.New(HyoujyunUser, ID, ParentID, Line, Level, Expand, Text, Item, Nothing, True, Background_ColorCode)
            Me.制御 = 制御
        End Sub

        ''' <summary>Adds the folders of the list whose parent is this folder (by line), and theirs below them; level is this folder's level.</summary>
        Public Sub ChildNodeAdd(ByVal lst As IEnumerable(Of Row_T090_設計書階層名), ByVal level As Integer)
            _Level = level
            For Each c In lst.Where(Function(x) x IsNot Me AndAlso x._ParentID = Me._ID).OrderBy(Function(x) x._Line)
                c.ChildNodeAdd(lst, level + 1)
                Children.Add(c)
            Next
        End Sub

    End Class

End Namespace
