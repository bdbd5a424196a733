' When the project's _MyType is not "Empty", this module adds the WPF members of the My namespace:
' the running application cast to the project's Application class, plus Computer, User, Log and
' Windows. The last four each come from their own ThreadSafeObjectProvider through GetInstance.
' My.Windows is a MyWindows object whose per-window properties the compiler generates from the
' MyGroupCollection attribute. Reads of those properties go through Create__Instance__, and
' assigning Nothing goes through Dispose__Instance__.
#If _MyType <> "Empty" Then

Namespace My
    ''' <summary>
    ''' Module used to define the properties that are available in the My Namespace for WPF specific app types.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Module MyWpfExtension
        ''' <summary>
        ''' The getters below never build these objects themselves; each one always goes through its
        ''' provider's GetInstance.
        ''' </summary>
        Private s_Computer As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Devices.Computer)
        Private s_User As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.ApplicationServices.User)
        ' s_Windows is made on first use (WindowsHolder), so My.Computer/User/Log work where WPF types cannot load.
        Private NotInheritable Class WindowsHolder
            Friend Shared ReadOnly s_Windows As New ThreadSafeObjectProvider(Of MyWindows)
        End Class
        Private s_Log As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Logging.Log)


        ''' <summary>
        ''' Returns information about the current application.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
        Friend ReadOnly Property Application() As Global.H2.Maintenance.Application
            Get
                ' CType to the project's own Application class throws InvalidCastException if the
                ' running WPF application is of another class, and yields Nothing while
                ' Application.Current is Nothing.
                Return CType(Global.System.Windows.Application.Current, Global.H2.Maintenance.Application)
            End Get
        End Property

        ''' <summary>
        ''' Returns information about the host computer.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
        Friend ReadOnly Property Computer() As Global.Microsoft.VisualBasic.Devices.Computer
            Get
                Return s_Computer.GetInstance()
            End Get
        End Property

        ''' <summary>
        ''' Returns information for the current Web user.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
        Friend ReadOnly Property User() As Global.Microsoft.VisualBasic.ApplicationServices.User
            Get
                Return s_User.GetInstance()
            End Get
        End Property

        ''' <summary>
        ''' Returns application log.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
        Friend ReadOnly Property Log() As Global.Microsoft.VisualBasic.Logging.Log
            Get
                Return s_Log.GetInstance()
            End Get
        End Property

        ''' <summary>
        ''' Provides access to WPF windows defined in this application.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
        Friend ReadOnly Property Windows() As MyWindows
            <Global.System.Diagnostics.DebuggerHidden()>
            Get
                Return WindowsHolder.s_Windows.GetInstance()
            End Get
        End Property

        ''' <summary>
        ''' EditorBrowsable Never keeps this class out of IntelliSense; MyGroupCollection names
        ''' Window as the base type and the create and dispose methods wired into each generated
        ''' property.
        ''' </summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
        <Global.Microsoft.VisualBasic.MyGroupCollection("System.Windows.Window", "Create__Instance__", "Dispose__Instance__", "My.MyWpfExtenstionModule.Windows")>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1812:AvoidUninstantiatedInternalClasses")>
        Friend NotInheritable Class MyWindows

            ''' <summary>
            ''' ThreadStatic gives each thread its own table, which starts as Nothing, so
            ''' Create__Instance__ must check for Nothing before use; it records window types under
            ''' construction on this thread.
            ''' </summary>
            <Global.System.ThreadStatic()>
            Private Shared s_WindowBeingCreated As Global.System.Collections.Hashtable

            <Global.System.Diagnostics.DebuggerHidden()>
            Private Shared Function Create__Instance__(Of T As {New, Global.System.Windows.Window})(ByVal Instance As T) As T
                ' Only a Nothing field causes construction; otherwise the stored window is
                ' returned, so repeated reads of, say, a MainWindow property yield one object.
                If Instance Is Nothing Then
                    If s_WindowBeingCreated IsNot Nothing Then
                        ' If T's constructor reads its own My.Windows property, the field is still
                        ' Nothing and the key is still present, so this throws instead of
                        ' recursing into New T() without end.
                        If s_WindowBeingCreated.ContainsKey(GetType(T)) Then
                            Throw New Global.System.InvalidOperationException("The window cannot be accessed via My.Windows from the Window constructor.")
                        End If
                    Else
                        s_WindowBeingCreated = New Global.System.Collections.Hashtable
                    End If
                    ' The mark must exist before New T() runs so that a reentrant read hits the
                    ' check above.
                    s_WindowBeingCreated.Add(GetType(T), Nothing)
                    Try
                        Return New T()
                    Finally
                        ' Runs even when the constructor throws, so a later read can try again
                        ' instead of failing the reentrancy check.
                        s_WindowBeingCreated.Remove(GetType(T))
                    End Try
                Else
                    Return Instance
                End If
            End Function

            <Global.System.Diagnostics.DebuggerHidden()>
            Private Sub Dispose__Instance__(Of T As Global.System.Windows.Window)(ByRef instance As T)
                ' Only clears the caller's stored reference; the next read of that property builds
                ' a new window.
                instance = Nothing
            End Sub

            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
            <Global.System.Diagnostics.DebuggerHidden()>
            Public Sub New()
                MyBase.New()
            End Sub

            ''' <summary>
            ''' Equals
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
            Public Overrides Function Equals(ByVal o As Object) As Boolean
                ' This override and the ones below only defer to Object; they exist so
                ' EditorBrowsable Never can hide them from the My.Windows member list.
                Return MyBase.Equals(o)
            End Function

            ''' <summary>
            ''' GetHashCode
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
            Public Overrides Function GetHashCode() As Integer
                Return MyBase.GetHashCode()
            End Function

            ''' <summary>
            ''' GetType
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
            Friend Overloads Function [GetType]() As Global.System.Type
                ' Overloads hides Object.GetType for calls made through MyWindows.
                Return GetType(MyWindows)
            End Function

            ''' <summary>
            ''' ToString
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
            Public Overrides Function ToString() As String
                Return MyBase.ToString()
            End Function
        End Class
    End Module

End Namespace

#End If
