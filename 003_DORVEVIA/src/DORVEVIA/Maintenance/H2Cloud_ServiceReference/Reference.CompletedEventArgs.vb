' Carries the outcome of asynchronous service calls to the code that handles their completion.
' Each class takes the object array returned by a finished call, along with its error,
' cancellation flag and caller state, and passes the last three to AsyncCompletedEventArgs. Result
' may only be read once the call is over: it first calls RaiseExceptionIfNecessary, so a failed or
' cancelled call surfaces as an exception instead of a value. Only element 0 of the array is read,
' and it is converted to the type each class exposes. The classes share no state with each other,
' and each instance keeps only its own array reference.
Option Strict On
Option Explicit On


Namespace DORVEVIA.Maintenance.H2Cloud_ServiceReference
    
    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over this class's constructor and property, so
    ''' stepping from a completion handler stays in the handler.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class GetDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the values passed in by the caller. Only index 0 is ever read, and any further
        ''' elements are ignored.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' results may be Nothing or empty when exception is set or cancelled is True, because
        ''' Result throws before touching the array in those cases. Otherwise it needs at least one
        ''' element, or reading Result throws IndexOutOfRangeException (or NullReferenceException
        ''' for Nothing).
        ''' </summary>
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The field keeps the same array the caller passed, so later changes to its elements
            ' by the caller are visible through Result.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Throws TargetInvocationException wrapping the stored exception when one was
                ' given, or else InvalidOperationException when cancelled is True. The error check
                ' comes first, so a call that both failed and was cancelled reports the error.
                Me.RaiseExceptionIfNecessary
                ' Under Option Strict this CType from Object goes through the Visual Basic string
                ' conversion. A stored Nothing yields Nothing, and a non-string such as the
                ' Integer 5 comes back as the text "5" instead of failing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class GetDataUsingDataContractCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' exception, cancelled and userState are handed to the base class unchanged, which exposes
        ''' them as Error, Cancelled and UserState for handlers to test before reading Result.
        ''' </summary>
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CompositeType
            Get
                ' The check repeats on every read, so a handler that reads Result twice after a
                ' failed call throws twice. Testing Error or Cancelled first avoids the exception
                ' entirely.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),CompositeType)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class GetT_項目別ファイル構成情報CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Collections.Generic.List(Of T_項目別ファイル構成情報)
            Get
                Me.RaiseExceptionIfNecessary
                ' List is a reference type, so this is a plain cast. results = {Nothing} with no
                ' error returns Nothing rather than an empty list, so callers that iterate it need
                ' a null check. An element of any other type throws InvalidCastException here, not
                ' in the constructor.
                Return CType(Me.results(0),System.Collections.Generic.List(Of T_項目別ファイル構成情報))
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class GetT_FileListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Collections.Generic.List(Of String)
            Get
                Me.RaiseExceptionIfNecessary
                ' The cast needs exactly List(Of String). A List(Of Object) that happens to hold
                ' only strings still throws InvalidCastException.
                Return CType(Me.results(0),System.Collections.Generic.List(Of String))
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class GetDownloadServerFileInfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Set once in the constructor and never replaced, since Result has no setter. The array
        ''' can change only through the reference the caller kept.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Collections.Generic.List(Of T_ファイル情報)
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Collections.Generic.List(Of T_ファイル情報))
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class Update_T_FilePathCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Collections.Generic.Dictionary(Of String, String)
            Get
                Me.RaiseExceptionIfNecessary
                ' The cast returns the same dictionary instance stored in the array. Entries a
                ' reader adds or removes are therefore seen by every other reader of this Result.
                Return CType(Me.results(0),System.Collections.Generic.Dictionary(Of String, String))
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class Get_DownLoadFileListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' userState reaches handlers as UserState and lets a handler match this completion to the
        ''' call that started it.
        ''' </summary>
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Collections.Generic.List(Of DownLoadFile)
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Collections.Generic.List(Of DownLoadFile))
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class Get_DownLoadFileList_forClientCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Several classes here expose List(Of DownLoadFile) in exactly the same way. They are
        ''' still distinct types, so code shared by their handlers must go through
        ''' AsyncCompletedEventArgs or take the list itself.
        ''' </summary>
        Public ReadOnly Property Result() As System.Collections.Generic.List(Of DownLoadFile)
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Collections.Generic.List(Of DownLoadFile))
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class Get_DownLoadFileList_forCDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Collections.Generic.List(Of DownLoadFile)
            Get
                ' If cancelled is True and exception is Nothing, this throws
                ' InvalidOperationException. A cancelled request therefore never yields a list,
                ' not even an empty one.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Collections.Generic.List(Of DownLoadFile))
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class Get_DownLoadFileList_forCD_ShinkiCDModeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Passing exception here is what makes Error non-Nothing. It is not thrown at
            ' construction, only later when Result is read.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Collections.Generic.List(Of DownLoadFile)
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Collections.Generic.List(Of DownLoadFile))
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class Get_DownLoadFileList_ByCyumonID_forCD_ShinkiCDModeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The array is not checked at construction. A wrong length or element type shows up
            ' only when Result is first read.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Collections.Generic.List(Of DownLoadFile)
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Collections.Generic.List(Of DownLoadFile))
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class Get_DownLoadFileList_TypeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Collections.Generic.List(Of DownLoadFile)
            Get
                Me.RaiseExceptionIfNecessary
                ' An empty list in element 0 is returned as is. An empty result and a missing one
                ' (Nothing) therefore remain distinguishable to the caller.
                Return CType(Me.results(0),System.Collections.Generic.List(Of DownLoadFile))
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class Get_ListTestCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Collections.Generic.List(Of String)
            Get
                Me.RaiseExceptionIfNecessary
                ' Elements past index 0 are dropped. For example, results = {listA, listB} returns
                ' listA.
                Return CType(Me.results(0),System.Collections.Generic.List(Of String))
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class Get_CyumonID_ByHaspIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' The Integer conversion goes through the Visual Basic runtime. A stored Nothing
                ' becomes 0, a stored string such as "17" becomes 17, and text that is not a
                ' number throws InvalidCastException.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class Get_DownLoadProtectFile_forClientCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Because only the reference is kept, an instance holds no copy of the result object.
            ' Whatever the array's element points to at read time is what Result returns.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As DownLoadProtectFile
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),DownLoadProtectFile)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class Get_ProtectIDs_forCDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Like every class here, the array is private and reached only through Result, so callers
        ''' cannot read it past the error and cancellation check.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Collections.Generic.List(Of ProtectIDList)
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Collections.Generic.List(Of ProtectIDList))
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class Update_T_DownloadServerFileInfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' Nothing in element 0 reads as 0 here, so a caller cannot tell a missing value
                ' from a genuine zero.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class VersionNotificationCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' The Boolean conversion turns Nothing into False, and a stored number into True
                ' when non-zero. For example, 1 gives True and 0 gives False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class Update_T_DownloadServerFileInfoWithVerCheckCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Collections.Generic.List(Of KoshinFileResult)
            Get
                Me.RaiseExceptionIfNecessary
                ' The returned list is the same instance held in the array. Sorting or filtering
                ' it in a handler changes what later reads of Result return.
                Return CType(Me.results(0),System.Collections.Generic.List(Of KoshinFileResult))
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class Delete_T_DownloadServerFileInfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' This has the same element type as the update result above, so both completions can be
        ''' handled by one routine that takes List(Of KoshinFileResult).
        ''' </summary>
        Public ReadOnly Property Result() As System.Collections.Generic.List(Of KoshinFileResult)
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Collections.Generic.List(Of KoshinFileResult))
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class GetProtectInfoByKoyukeyWithLicenseUsedCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ProtectInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' When no error or cancellation was recorded, the value in element 0 is returned
                ' through a cast to ProtectInfo. An element of an unrelated type fails here with
                ' InvalidCastException.
                Return CType(Me.results(0),ProtectInfo)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class GetProtectInfoByKoyukeyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ProtectInfo
            Get
                ' Three classes in this file return ProtectInfo the same way. Only the class name
                ' tells a handler which request completed.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ProtectInfo)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class TourokuKoyukeyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' The arguments follow the same order as the base constructor's parameters, preceded by
        ''' the results array: results, then exception, cancelled and userState.
        ''' </summary>
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ProtectInfo
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ProtectInfo)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class ReleaseProtectByKoyukeyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Nullable(Of Boolean)
            Get
                Me.RaiseExceptionIfNecessary
                ' Unlike the plain Boolean result, Nothing here stays Nothing (HasValue False).
                ' All three outcomes survive: True, False and no value.
                Return CType(Me.results(0),System.Nullable(Of Boolean))
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class CheckCloudLicenseOnlineCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' A call that completed normally is expected to pass exception as Nothing and cancelled as
        ''' False. Only then does Result get past the check and read the array.
        ''' </summary>
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' For example, results = {Nothing} with no error returns 0, while results = {3}
                ' returns 3. As with the other Integer results, a missing value and zero look the
                ' same.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class

End Namespace
