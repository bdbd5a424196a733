' Supplies the My.Application, My.Computer, My.User, My.Log and My.Windows shortcuts for a WPF
' project. Computer, User and Log each come from a ThreadSafeObjectProvider field that builds its
' object on first GetInstance. Windows sits behind a nested holder class, so its provider is
' created only when My.Windows is first read. Through the MyGroupCollection attribute, each Window
' subclass gets a generated property that calls Create__Instance__ when its backing field is
' Nothing and calls Dispose__Instance__ when the field is cleared.
Imports H2.[Select]

#If _MyType <> "Empty" Then

Namespace My
    ''' <summary>
    ''' Module used to define the properties that are available in the My Namespace for WPF projects.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Module MyWpfExtension
        Private s_Computer As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Devices.Computer)
        Private s_User As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.ApplicationServices.User)
        ''' <summary>Made on first use, so My.Computer / My.User work where WPF is absent.</summary>
        Private NotInheritable Class WindowsHolder
            Friend Shared ReadOnly s_Windows As New ThreadSafeObjectProvider(Of MyWindows)
        End Class
        Private s_Log As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Logging.Log)

        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Application() As Application
            Get
                ' Casts the running WPF application to this project's Application class. When no
                ' application is running, the result is Nothing, and an application of another
                ' type makes the cast throw.
                Return CType(Global.System.Windows.Application.Current, Application)
            End Get
        End Property
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Computer() As Global.Microsoft.VisualBasic.Devices.Computer
            Get
                Return s_Computer.GetInstance()
            End Get
        End Property
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property User() As Global.Microsoft.VisualBasic.ApplicationServices.User
            Get
                Return s_User.GetInstance()
            End Get
        End Property
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Log() As Global.Microsoft.VisualBasic.Logging.Log
            Get
                Return s_Log.GetInstance()
            End Get
        End Property
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Windows() As MyWindows
            <Global.System.Diagnostics.DebuggerHidden()> _
            Get
                Return WindowsHolder.s_Windows.GetInstance()
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
        <Global.Microsoft.VisualBasic.MyGroupCollection("System.Windows.Window", "Create__Instance__", "Dispose__Instance__", "My.MyWpfExtenstionModule.Windows")> _
        Friend NotInheritable Class MyWindows

            <Global.System.Diagnostics.DebuggerHidden()> _
            Private Shared Function Create__Instance__(Of T As {New, Global.System.Windows.Window}) _
                                                       (ByVal instance As T) As T
                ' An existing instance is returned unchanged, so repeated reads of one window
                ' property give the same window until it is disposed.
                If instance Is Nothing Then
                    If s_WindowBeingCreated IsNot Nothing Then
                        ' If T is already listed, T's own constructor has reached back into
                        ' My.Windows for T, and building another T would recurse without end.
                        ' Failing fast stops that: a Select_View constructor that reads
                        ' My.Windows.Select_View lands here on the second call.
                        If s_WindowBeingCreated.ContainsKey(GetType(T)) Then
                            Throw New _
                                  Global.System.InvalidOperationException( _
                                     "The window cannot be accessed via My.Windows from the Window constructor.")
                        End If
                    Else
                        ' The field is ThreadStatic, so each thread gets its own table, created on
                        ' first need.
                        s_WindowBeingCreated = New Global.System.Collections.Hashtable
                    End If
                    ' T is marked before New T runs, so the check above can see it during the
                    ' constructor.
                    s_WindowBeingCreated.Add(GetType(T), Nothing)
                    Try
                        Return New T
                    Finally
                        ' This runs even when the constructor throws, so a failed build does not
                        ' leave T marked and block later attempts.
                        s_WindowBeingCreated.Remove(GetType(T))
                    End Try
                Else
                    Return instance
                End If
            End Function

            <Global.System.ThreadStatic()> _
            Private Shared s_WindowBeingCreated As Global.System.Collections.Hashtable

            <Global.System.Diagnostics.DebuggerHidden()> _
            Private Sub Dispose__Instance__(Of T As Global.System.Windows.Window)(ByRef instance As T)
                ' Clearing the caller's backing field by reference makes the next read build a new
                ' window; the old window is not closed here.
                instance = Nothing
            End Sub


            <Global.System.Diagnostics.DebuggerHidden()> _
            <Global.System.ComponentModel.EditorBrowsable( _
              Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Sub New()
                MyBase.New()
            End Sub

            ''' <summary>
            ''' These overrides only forward to the base members and are hidden from IntelliSense,
            ''' which keeps the My.Windows member list limited to window properties.
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function Equals(ByVal o As Object) As Boolean
                Return MyBase.Equals(o)
            End Function
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function GetHashCode() As Integer
                Return MyBase.GetHashCode
            End Function
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Friend Overloads Function [GetType]() As Global.System.Type
                Return GetType(MyWindows)
            End Function
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function ToString() As String
                Return MyBase.ToString
            End Function



            ' The window properties (My.Windows.Select_View …) are made by the compiler from the
            ' MyGroupCollection attribute, so none is written here.
        End Class
    End Module
End Namespace

#End If
