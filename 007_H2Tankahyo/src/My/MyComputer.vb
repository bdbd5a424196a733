Namespace My
    ''' <summary>
    ''' My.Computer for this part (MyType Custom makes none): the part calls
    ''' My.Computer.FileSystem.CreateDirectory (GI_App: the per-program log folder under TEMP\CalvaNor).
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module MyComputerExtension
        Private ReadOnly s_Computer As New Global.System.Lazy(Of Global.Microsoft.VisualBasic.Devices.Computer)(Function() New Global.Microsoft.VisualBasic.Devices.Computer())

        Friend ReadOnly Property Computer() As Global.Microsoft.VisualBasic.Devices.Computer
            Get
                Return s_Computer.Value
            End Get
        End Property
    End Module
End Namespace
