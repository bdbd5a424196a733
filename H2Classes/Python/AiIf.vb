Namespace H2Classes.Python
    ''' <summary>
    ''' The link to the AI unit-price helper (used when Global_Variable.IsAiTest is set): one per process
    ''' (Instance). It is handed the unit-price file the search wrote (基礎単価_AI用.txt) and keeps its path
    ''' for the helper. Written from its caller (006 Select_ViewModel_Base).
    ''' </summary>
    Public NotInheritable Class AiIf
        Private Shared ReadOnly _instance As New AiIf

        Public Shared ReadOnly Property Instance As AiIf
            Get
                Return _instance
            End Get
        End Property

        Private Sub New()
        End Sub

        ''' <summary>The unit-price file handed to the helper; Nothing until one was set.</summary>
        Public ReadOnly Property MasterFilePath As String

        ''' <summary>Keeps the path of an existing unit-price file; False (path unchanged) when the file is missing.</summary>
        Public Function SetMasterFilePath(ByVal path As String) As Boolean
            If String.IsNullOrEmpty(path) OrElse Not IO.File.Exists(path) Then Return False
            _MasterFilePath = path
            Return True
        End Function
    End Class
End Namespace
