Option Strict Off
Option Explicit On

Imports SkClasses.Common.SkStringMath

''' <summary>
''' Columns of a base price's T010 record that H2_ViewModelClass.MitsumoriChikan matches codes against (A113, A310) and no file held:
''' read from the record the entry stands for (H2_SP_Yobidashi.gdicT010 under dicNo); "" when there is none.
''' </summary>
Partial Public Class KisoTanka

    Private Function T010項目(ByVal strKey As String) As String
        If String.IsNullOrWhiteSpace(dicNo) OrElse Not H2_SP_Yobidashi.gdicT010.ContainsKey(dicNo) Then Return ""
        Return New SkStringData().PrmGet(H2_SP_Yobidashi.gdicT010(dicNo), strKey, vbTab)
    End Function

    ''' <summary>T010 column A113 of this base price.</summary>
    Public ReadOnly Property A113 As String
        Get
            Return T010項目("A113")
        End Get
    End Property

    ''' <summary>T010 column A310 of this base price.</summary>
    Public ReadOnly Property A310 As String
        Get
            Return T010項目("A310")
        End Get
    End Property

End Class
