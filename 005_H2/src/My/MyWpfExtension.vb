#If _MyType <> "Empty" Then

Namespace My
    ''' <summary>
    ''' My.Application, My.Computer, My.User and My.Log for this WPF program (MyType Custom), after the Visual
    ''' Studio WPF template. The program's window properties are made by the compiler, so none is written here.
    ''' My.Application is the running WPF Application: H2.Sekisan.Application when the program runs, the host's
    ''' System.Windows.Application when a COM class (VB6_Innsatu / VB6_Kihon) made one.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Module MyWpfExtension
        ''' <summary>
        ''' These three providers belong to the module, so My.Computer, My.User and My.Log each keep
        ''' one provider, and ThreadSafeObjectProvider makes a separate instance for each thread on
        ''' its first GetInstance call.
        ''' </summary>
        Private ReadOnly s_Computer As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Devices.Computer)
        Private ReadOnly s_User As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.ApplicationServices.User)
        Private ReadOnly s_Log As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Logging.Log)

        ''' <summary>The window provider is made on first use, so My.Computer / My.User work where WPF is absent.</summary>
        Private NotInheritable Class WindowsHolder
            Friend Shared ReadOnly Provider As New ThreadSafeObjectProvider(Of MyWindows)
        End Class

        Friend ReadOnly Property Application() As Global.System.Windows.Application
            Get
                ' Application.Current is whatever WPF Application object exists in the process, so
                ' this is Nothing until one has been created.
                Return Global.System.Windows.Application.Current
            End Get
        End Property

        Friend ReadOnly Property Computer() As Global.Microsoft.VisualBasic.Devices.Computer
            Get
                Return s_Computer.GetInstance()
            End Get
        End Property

        Friend ReadOnly Property User() As Global.Microsoft.VisualBasic.ApplicationServices.User
            Get
                Return s_User.GetInstance()
            End Get
        End Property

        Friend ReadOnly Property Log() As Global.Microsoft.VisualBasic.Logging.Log
            Get
                Return s_Log.GetInstance()
            End Get
        End Property

        Friend ReadOnly Property Windows() As MyWindows
            <Global.System.Diagnostics.DebuggerHidden()>
            Get
                ' As with the other providers, each thread gets its own MyWindows.
                Return WindowsHolder.Provider.GetInstance()
            End Get
        End Property

        ''' <summary>
        ''' The attribute groups every System.Windows.Window type under My.Windows: reading an entry
        ''' goes through Create__Instance__, and setting it goes through Dispose__Instance__.
        ''' </summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
        <Global.Microsoft.VisualBasic.MyGroupCollection("System.Windows.Window", "Create__Instance__", "Dispose__Instance__", "My.MyWpfExtension.Windows")>
        Friend NotInheritable Class MyWindows

            ''' <summary>
            ''' A window already held is returned as it is. Otherwise a new T is built while its
            ''' type is recorded as under construction on this thread. For example, if Window1's
            ''' constructor reads My.Windows.Window1, the entry is still Nothing and the type is
            ''' already recorded, so the read throws instead of recursing without end.
            ''' </summary>
            <Global.System.Diagnostics.DebuggerHidden()>
            Private Shared Function Create__Instance__(Of T As {New, Global.System.Windows.Window})(ByVal instance As T) As T
                If instance Is Nothing Then
                    If s_WindowBeingCreated IsNot Nothing Then
                        If s_WindowBeingCreated.ContainsKey(GetType(T)) Then
                            Throw New Global.System.InvalidOperationException("The window cannot be accessed via My.Windows from the Window constructor.")
                        End If
                    Else
                        ' The table is made on first need, because a ThreadStatic field's
                        ' initializer would run on only one thread.
                        s_WindowBeingCreated = New Global.System.Collections.Hashtable
                    End If
                    s_WindowBeingCreated.Add(GetType(T), Nothing)
                    Try
                        Return New T
                    Finally
                        ' Finally removes the type even when the constructor throws, so a later
                        ' attempt isn't taken for recursion.
                        s_WindowBeingCreated.Remove(GetType(T))
                    End Try
                Else
                    Return instance
                End If
            End Function

            ''' <summary>
            ''' Each thread has its own table, so windows built on different threads at the same
            ''' time don't trip each other's check.
            ''' </summary>
            <Global.System.ThreadStatic()>
            Private Shared s_WindowBeingCreated As Global.System.Collections.Hashtable

            <Global.System.Diagnostics.DebuggerHidden()>
            Private Sub Dispose__Instance__(Of T As Global.System.Windows.Window)(ByRef instance As T)
                ' Only the reference is dropped, so the window itself is not closed here.
                instance = Nothing
            End Sub

            <Global.System.Diagnostics.DebuggerHidden()>
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)>
            Public Sub New()
                MyBase.New()
            End Sub
        End Class
    End Module
End Namespace

#End If
