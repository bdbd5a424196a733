Imports H2.[Select]

#If _MyType <> "Empty" Then

Namespace My
    ''' <summary>
    ''' Module used to define the properties that are available in the My Namespace for WPF projects.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Module MyWpfExtension
        ''' <summary>
        ''' Each provider hands out one instance per thread, created on first use, so these objects
        ''' are never shared across threads.
        ''' </summary>
        Private s_Computer As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Devices.Computer)
        Private s_User As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.ApplicationServices.User)
        Private s_Windows As New ThreadSafeObjectProvider(Of MyWindows)
        Private s_Log As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Logging.Log)

        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Application() As Application
            Get
                ' Throws InvalidCastException if the running Application is of another class.
                ' Gives Nothing when no WPF Application exists yet.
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
                Return s_Windows.GetInstance()
            End Get
        End Property

        ''' <summary>
        ''' The attribute names the factory and disposal methods that each window property below
        ''' calls on read and on clear.
        ''' </summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
        <Global.Microsoft.VisualBasic.MyGroupCollection("System.Windows.Window", "Create__Instance__", "Dispose__Instance__", "My.MyWpfExtenstionModule.Windows")> _
        Friend NotInheritable Class MyWindows

            <Global.System.Diagnostics.DebuggerHidden()> _
            Private Shared Function Create__Instance__(Of T As {New, Global.System.Windows.Window}) _
                                                       (ByVal instance As T) As T
                ' Returns the cached window if there is one, so every read after the first gives
                ' the same object until it is cleared.
                If instance Is Nothing Then
                    ' If this window type is already in the table, its constructor is reading its
                    ' own My.Windows property. Throwing stops endless recursion.
                    If s_WindowBeingCreated IsNot Nothing Then
                        If s_WindowBeingCreated.ContainsKey(GetType(T)) Then
                            Throw New _
                                  Global.System.InvalidOperationException( _
                                     "The window cannot be accessed via My.Windows from the Window constructor.")
                        End If
                    Else
                        s_WindowBeingCreated = New Global.System.Collections.Hashtable
                    End If
                    s_WindowBeingCreated.Add(GetType(T), Nothing)
                    Return New T
                Else
                    Return instance
                End If
            End Function

            ''' <summary>
            ''' ThreadStatic gives each thread its own table, which starts as Nothing on every
            ''' thread. That is why it is created on demand above.
            ''' </summary>
            <Global.System.ThreadStatic()> _
            Private Shared s_WindowBeingCreated As Global.System.Collections.Hashtable

            <Global.System.Diagnostics.DebuggerHidden()> _
            Private Sub Dispose__Instance__(Of T As Global.System.Windows.Window)(ByRef instance As T)
                instance = Nothing
            End Sub


            <Global.System.Diagnostics.DebuggerHidden()> _
            <Global.System.ComponentModel.EditorBrowsable( _
              Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Sub New()
                MyBase.New()
            End Sub

            ''' <summary>
            ''' These members only forward to the base. The attribute keeps them out of
            ''' IntelliSense, so My.Windows lists just the window properties.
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
            Friend Overloads Function GetType() As Global.System.Type
                Return GetType(MyWindows)
            End Function
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function ToString() As String
                Return MyBase.ToString
            End Function



            ''' <summary>
            ''' Reading creates the window on first use and caches it in the field. Setting accepts
            ''' only Nothing, which drops the cache so that the next read builds a new window. For
            ''' example, after My.Windows.Select_View = Nothing, the next read returns a fresh
            ''' Select_View.
            ''' </summary>
            Public Property Select_View() As Select_View
                Get
                    Me.m_Select_View = Create__Instance__(Of Select_View)(Me.m_Select_View)
                    Return Me.m_Select_View
                End Get
                Set(ByVal value As Select_View)
                    ' Assigning the instance already held is a no-op, even though it is not
                    ' Nothing.
                    If (value Is Me.m_Select_View) Then Return
                    ' Any other non-Nothing value throws, so a window cannot be swapped in from
                    ' outside.
                    If (value IsNot Nothing) Then
                        Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Me.m_Select_View)
                End Set
            End Property
            ''' <summary>
            ''' The field is public but hidden from IntelliSense. Writing it directly skips the
            ''' Nothing-only check in the setter.
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_Select_View As Select_View


            ''' <summary>
            ''' Same create-on-read, clear-on-Nothing behaviour as Select_View.
            ''' </summary>
            Public Property Select_View_Dummy() As Select_View_Dummy
                Get
                    Me.m_Select_View_Dummy = Create__Instance__(Of Select_View_Dummy)(Me.m_Select_View_Dummy)
                    Return Me.m_Select_View_Dummy
                End Get
                Set(ByVal value As Select_View_Dummy)
                    If (value Is Me.m_Select_View_Dummy) Then Return
                    If (value IsNot Nothing) Then
                        Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Me.m_Select_View_Dummy)
                End Set
            End Property
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_Select_View_Dummy As Select_View_Dummy


            Public Property Select_View_Files() As Select_View_Files
                Get
                    Me.m_Select_View_Files = Create__Instance__(Of Select_View_Files)(Me.m_Select_View_Files)
                    Return Me.m_Select_View_Files
                End Get
                Set(ByVal value As Select_View_Files)
                    If (value Is Me.m_Select_View_Files) Then Return
                    If (value IsNot Nothing) Then
                        Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Me.m_Select_View_Files)
                End Set
            End Property
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_Select_View_Files As Select_View_Files


            Public Property Select_View_ListBox() As Select_View_ListBox
                Get
                    Me.m_Select_View_ListBox = Create__Instance__(Of Select_View_ListBox)(Me.m_Select_View_ListBox)
                    Return Me.m_Select_View_ListBox
                End Get
                Set(ByVal value As Select_View_ListBox)
                    If (value Is Me.m_Select_View_ListBox) Then Return
                    If (value IsNot Nothing) Then
                        Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Me.m_Select_View_ListBox)
                End Set
            End Property
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_Select_View_ListBox As Select_View_ListBox


            ''' <summary>
            ''' The property name, field name and type name must all match the window class exactly,
            ''' including the Japanese part.
            ''' </summary>
            Public Property Select_View_xaml_マスター() As Select_View_xaml_マスター
                Get
                    Me.m_Select_View_xaml_マスター = Create__Instance__(Of Select_View_xaml_マスター)(Me.m_Select_View_xaml_マスター)
                    Return Me.m_Select_View_xaml_マスター
                End Get
                Set(ByVal value As Select_View_xaml_マスター)
                    If (value Is Me.m_Select_View_xaml_マスター) Then Return
                    If (value IsNot Nothing) Then
                        Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Me.m_Select_View_xaml_マスター)
                End Set
            End Property
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_Select_View_xaml_マスター As Select_View_xaml_マスター


            Public Property Select_View_xaml_単独選択画面() As Select_View_xaml_単独選択画面
                Get
                    Me.m_Select_View_xaml_単独選択画面 = Create__Instance__(Of Select_View_xaml_単独選択画面)(Me.m_Select_View_xaml_単独選択画面)
                    Return Me.m_Select_View_xaml_単独選択画面
                End Get
                Set(ByVal value As Select_View_xaml_単独選択画面)
                    If (value Is Me.m_Select_View_xaml_単独選択画面) Then Return
                    If (value IsNot Nothing) Then
                        Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Me.m_Select_View_xaml_単独選択画面)
                End Set
            End Property
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_Select_View_xaml_単独選択画面 As Select_View_xaml_単独選択画面


            Public Property Select_View_xaml_基礎単価() As Select_View_xaml_基礎単価
                Get
                    Me.m_Select_View_xaml_基礎単価 = Create__Instance__(Of Select_View_xaml_基礎単価)(Me.m_Select_View_xaml_基礎単価)
                    Return Me.m_Select_View_xaml_基礎単価
                End Get
                Set(ByVal value As Select_View_xaml_基礎単価)
                    If (value Is Me.m_Select_View_xaml_基礎単価) Then Return
                    If (value IsNot Nothing) Then
                        Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Me.m_Select_View_xaml_基礎単価)
                End Set
            End Property
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_Select_View_xaml_基礎単価 As Select_View_xaml_基礎単価


            Public Property Select_View_xaml_設計書() As Select_View_xaml_設計書
                Get
                    Me.m_Select_View_xaml_設計書 = Create__Instance__(Of Select_View_xaml_設計書)(Me.m_Select_View_xaml_設計書)
                    Return Me.m_Select_View_xaml_設計書
                End Get
                Set(ByVal value As Select_View_xaml_設計書)
                    If (value Is Me.m_Select_View_xaml_設計書) Then Return
                    If (value IsNot Nothing) Then
                        Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Me.m_Select_View_xaml_設計書)
                End Set
            End Property
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_Select_View_xaml_設計書 As Select_View_xaml_設計書

            Public Property Select_View_一覧定義Viewer() As Select_View_一覧定義Viewer
                Get
                    Me.m_Select_View_一覧定義Viewer = Create__Instance__(Of Select_View_一覧定義Viewer)(Me.m_Select_View_一覧定義Viewer)
                    Return Me.m_Select_View_一覧定義Viewer
                End Get
                Set(ByVal value As Select_View_一覧定義Viewer)
                    If (value Is Me.m_Select_View_一覧定義Viewer) Then Return
                    If (value IsNot Nothing) Then
                        Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Me.m_Select_View_一覧定義Viewer)
                End Set
            End Property
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_Select_View_一覧定義Viewer As Select_View_一覧定義Viewer

            Public Property Select_View_検索() As Select_View_検索
                Get
                    Me.m_Select_View_検索 = Create__Instance__(Of Select_View_検索)(Me.m_Select_View_検索)
                    Return Me.m_Select_View_検索
                End Get
                Set(ByVal value As Select_View_検索)
                    If (value Is Me.m_Select_View_検索) Then Return
                    If (value IsNot Nothing) Then
                        Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Me.m_Select_View_検索)
                End Set
            End Property
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_Select_View_検索 As Select_View_検索

            Public Property Select_View_計算設定比較() As Select_View_計算設定比較
                Get
                    Me.m_Select_View_計算設定比較 = Create__Instance__(Of Select_View_計算設定比較)(Me.m_Select_View_計算設定比較)
                    Return Me.m_Select_View_計算設定比較
                End Get
                Set(ByVal value As Select_View_計算設定比較)
                    If (value Is Me.m_Select_View_計算設定比較) Then Return
                    If (value IsNot Nothing) Then
                        Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                    End If
                    Me.Dispose__Instance__(Me.m_Select_View_計算設定比較)
                End Set
            End Property
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_Select_View_計算設定比較 As Select_View_計算設定比較


        End Class
    End Module
End Namespace

#End If
