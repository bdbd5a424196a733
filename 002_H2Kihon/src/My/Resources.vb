Namespace My.Resources
    ''' <summary>
    ''' The part's images (My.Resources.Warning …) that ResourceManager and the 単価詳細設定 warning turn into WPF
    ''' images. The art of the first commit is missing, so each is a blank (transparent) image of the size its
    ''' name gives (16 px where the name gives none), as part 001's My.Resources does.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Private Function Blank(ByVal intSize As Integer) As Global.System.Drawing.Bitmap
            Return New Global.System.Drawing.Bitmap(intSize, intSize)
        End Function

        Private Function BlankIcon(ByVal intSize As Integer) As Global.System.Drawing.Icon
            Return Global.System.Drawing.Icon.FromHandle(Blank(intSize).GetHicon())
        End Function

        Friend ReadOnly Property Warning As Global.System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        Friend ReadOnly Property _109_AllAnnotations_RedWarning_256 As Global.System.Drawing.Bitmap
            Get
                Return Blank(256)
            End Get
        End Property
        Friend ReadOnly Property cab As Global.System.Drawing.Icon
            Get
                Return BlankIcon(16)
            End Get
        End Property
        Friend ReadOnly Property delete_16x As Global.System.Drawing.Icon
            Get
                Return BlankIcon(16)
            End Get
        End Property
        Friend ReadOnly Property search4printer As Global.System.Drawing.Icon
            Get
                Return BlankIcon(16)
            End Get
        End Property
    End Module
End Namespace
