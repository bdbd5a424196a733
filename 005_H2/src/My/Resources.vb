Namespace My.Resources
    ''' <summary>
    ''' The program's bitmaps (My.Resources.Close_13 …) used by H2.Sekisan.ResourceManager for the splash and
    ''' start-up menu of program kind 13. They ship as embedded PNG files in My/Resources; the art of the
    ''' first commit is missing, so these are blank placeholders of the windows' sizes.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Private Function Load(ByVal name As String) As Global.System.Drawing.Bitmap
            Dim asm = GetType(Resources).Assembly
            Using s = asm.GetManifestResourceStream("H2.Sekisan.Resources." & name & ".png")
                If s Is Nothing Then Return Nothing
                Using b As New Global.System.Drawing.Bitmap(s)
                    Return New Global.System.Drawing.Bitmap(b)
                End Using
            End Using
        End Function

        Friend ReadOnly Property Close_13 As Global.System.Drawing.Bitmap
            Get
                Return Load("Close_13")
            End Get
        End Property
        Friend ReadOnly Property Mainte_13 As Global.System.Drawing.Bitmap
            Get
                Return Load("Mainte_13")
            End Get
        End Property
        Friend ReadOnly Property MyPage_13 As Global.System.Drawing.Bitmap
            Get
                Return Load("MyPage_13")
            End Get
        End Property
        Friend ReadOnly Property Sekisan_13 As Global.System.Drawing.Bitmap
            Get
                Return Load("Sekisan_13")
            End Get
        End Property
        Friend ReadOnly Property SplashScreen_13 As Global.System.Drawing.Bitmap
            Get
                Return Load("SplashScreen_13")
            End Get
        End Property
        Friend ReadOnly Property StartUp_Menu_13 As Global.System.Drawing.Bitmap
            Get
                Return Load("StartUp_Menu_13")
            End Get
        End Property
    End Module
End Namespace
