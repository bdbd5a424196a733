Namespace My
    ''' <summary>
    ''' My.Computer for an assembly built with MyType Custom, which makes none: 001 (work, preview and settings
    ''' folders), 007 and SkClasses (003's SkXmlSerializer) call My.Computer.FileSystem.CreateDirectory; 007 and
    ''' SkClasses link this file.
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
